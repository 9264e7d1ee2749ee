' Declares numeric limit constants and entry points into a native library, and adds string helpers
' for cutting to a byte budget, splitting at a separator, trimming edge characters and taking text
' before a marker. The helpers share no state; three compare against characters returned by
' StringTable, and TruncateToByteLimit counts bytes with an encoding named by StringTable.
Option Strict Off
Option Explicit On

Namespace App.Resources
    Public Class Native
        Public Const MaxSingle As Single = 3.402823E+38F
        Public Const MaxInt32 As Long = 2147483647
        Public Const MaxInt16 As Integer = 32767
        Public Declare Function ChrType Lib "MyboxLib.dll" Alias "ChrType" (ByRef p0 As String) As Boolean
        Public Const MaxDouble As Double = 1.79769313486231E+308
        Public Declare Sub ErrorMessage Lib "MyboxLib.dll" Alias "ErrorMessage" (ByRef p0 As String, ByRef p1 As String)
        Public Declare Sub MakeDirectory Lib "MyboxLib.dll" Alias "MakeDirectory" (ByRef p0 As String)
        Public Declare Sub WarningMessage Lib "MyboxLib.dll" Alias "WarningMessage" (ByRef p0 As String, ByRef p1 As String)
        Public Shared Ratio As Double
        Public Declare Function BitOperation Lib "MyboxLib.dll" Alias "BitOperation" (ByRef p0 As Object, ByVal p1 As Integer, ByVal p2 As Integer) As Boolean
        Public Declare Function GetFileVerInfo Lib "MyboxLib.dll" Alias "GetFileVerInfo" (ByRef p0 As String, ByRef p1 As Object) As Boolean
        Public Declare Function HiWord Lib "MyboxLib.dll" Alias "HiWord" (ByVal p0 As Object) As Integer
        Public Declare Function LoWord Lib "MyboxLib.dll" Alias "LoWord" (ByVal p0 As Object) As Integer
        Public Declare Sub SetHiWord Lib "MyboxLib.dll" Alias "SetHiWord" (ByVal p0 As Integer, ByRef p1 As Object)
        Public Declare Sub SetLoWord Lib "MyboxLib.dll" Alias "SetLoWord" (ByVal p0 As Integer, ByRef p1 As Object)
        Public Declare Sub Str2Byte Lib "MyboxLib.dll" Alias "Str2Byte" (ByRef p0 As String, ByRef p1 As Object, ByVal p2 As Integer)
        ''' <summary>
        ''' Auto lets the runtime pick ANSI or Unicode string marshaling, while the declarations
        ''' without it marshal strings as ANSI.
        ''' </summary>
        Public Declare Auto Sub SwapStruct Lib "MyboxLib.dll" Alias "SwapStruct" (ByRef p0 As Object, ByRef p1 As Object, ByVal p2 As Integer)

        ''' <summary>
        ''' Appends characters while the running byte total stays within t and stops at the first
        ''' that would exceed it, so the result is a prefix of s. Example: t = 3 with characters
        ''' costing 1, 2 and 2 bytes keeps the first two.
        ''' </summary>
        Public Shared Function TruncateToByteLimit(ByVal s As String, ByVal t As Integer) As String
            Dim s0, s1 As String
            Dim Y, ctr, cnt As Integer

            TruncateToByteLimit = ""
            s0 = ""
            s1 = ""
            ctr = 0
            Y = 0
            cnt = 0

            For Y = 1 To Len(s)
                s0 = Mid(s, Y, 1)
                s1 = s0
                ' GetEncoding runs for every character and throws if the runtime does not
                ' recognize the name.
                cnt = System.Text.Encoding.GetEncoding(StringTable.ReadSegment5992()).GetByteCount(s1.ToString())
                If ctr + cnt > t Then
                    Exit For
                Else
                    TruncateToByteLimit = TruncateToByteLimit + s0
                    ctr = ctr + cnt
                End If
            Next Y
        End Function

        ''' <summary>
        ''' Returns the text before the first match of t and, through ByRef s, sets s to what
        ''' follows the match's first character: s = "ab,cd", t = "," returns "ab" and leaves "cd".
        ''' With no match, s is returned and left unchanged.
        ''' </summary>
        Public Shared Function CutAfterSeparator(ByRef s As String, ByVal t As String) As String
            Dim s0 As String
            Dim tmpString As String = s
            s0 = ""
            If InStr(tmpString, t) <> 0 Then
                s0 = Mid(tmpString, InStr(tmpString, t) + 1)
                tmpString = Left(tmpString, InStr(tmpString, t) - 1)
                s = s0
            End If
            CutAfterSeparator = tmpString
        End Function

        Public Shared Function TrimEdges(ByVal s As String) As String
            Dim s0 As String
            Dim tmpString As String

            ' 입력된 문자열에서 앞 및 뒤에 있는 공백(space, tab, LF, enter)을 제거한다.
            tmpString = s
            s0 = ""

            ' Passes repeat until one changes nothing, since Trim and the character loops can each
            ' expose edges the other removes.
            Do
                ' 문자열 앞에 있는 공백을 제거한다.
                s0 = tmpString
                tmpString = Trim(tmpString)

                ' space 문자 혹은 tab 문자를 제거한다.
                Do While Left(tmpString, 1) = StringTable.ReadSegment15866() Or Left(tmpString, 1) = StringTable.ReadSegment15722()
                    tmpString = Mid(tmpString, 2)
                Loop

                ' 문자열 뒤에 있는 공백을 제거한다.
                Do While Right(tmpString, 1) = StringTable.ReadSegment15866() Or Right(tmpString, 1) = StringTable.ReadSegment15722()
                    tmpString = Left(tmpString, Len(tmpString) - 1)
                Loop
            Loop While s0 <> tmpString

            TrimEdges = tmpString
        End Function

        Public Shared Function GetLastSegment(ByVal s As String) As String
            Dim s0 As String, n As Integer

            ' Appending the marker guarantees InStr finds one, so n is never negative and input
            ' without a marker comes back whole; s is ByVal, so the caller's string is untouched.
            s = s + StringTable.ReadSegment15866()

            n = InStr(s, StringTable.ReadSegment15866()) - 1
            s0 = Left(s, n)
            GetLastSegment = s0
        End Function
    End Class
End Namespace
