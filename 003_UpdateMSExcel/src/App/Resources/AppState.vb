' Keeps program-wide settings and working values as public shared fields, so every part of the
' program reads and writes one common copy without creating an instance.
Option Strict Off
Option Explicit On

Namespace App.Resources
    Public Class AppState
        ''' <summary>
        ''' Only CurrentLine, Prefix and Verbose get explicit starting values; the rest start at
        ''' zero, False or Nothing, so the arrays must be assigned before they are indexed.
        ''' </summary>
        Public Shared CurrentLine As Integer = 0
        Public Shared ConfigPath As String
        Public Shared Prefix As String = ""
        Public Shared RetryCount As Integer
        Public Shared MaxRetries As Integer
        Public Shared Timeout As Integer
        Public Shared Index As Integer
        Public Shared Counter As Integer
        Public Shared Offset As Integer
        Public Shared Width As Integer
        Public Shared Mode As Matrix.Timeline
        Public Shared Verbose As Boolean = False
        Public Shared Flags As Integer
        Public Shared TotalBytes As Long
        Public Shared Lines() As String

        Public Shared IsEnabled As Boolean
        Public Shared LogPath As String
        Public Shared UserName As String
        Public Shared Items() As String
        Public Shared Names() As String
        Public Shared Keys() As String
        Public Shared IsDirty As Boolean
        Public Shared Status As Integer
        Public Shared Level As Integer
        Public Shared IsReady As Boolean
    End Class
End Namespace
