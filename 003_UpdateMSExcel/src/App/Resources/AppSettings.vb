' Holds process-wide settings and status flags as Shared fields, so all code reads and writes one
' copy; AppTitle is read by both ReportExporter.RunExport and ReportWriter.ConfirmAndShowReport.
Option Strict Off

Namespace App.Resources
Public Class AppSettings

    Friend Shared AppTitle As String = StringTable.DecodeAt17994Len32()
    Friend Shared ReportFolder As String = StringTable.DecodeAt17994Len32()
    Public Shared ConfirmOnExit As Boolean
    Public Shared LastError As String
    Public Shared OriginX As Double = 0
    Public Shared OriginY As Double = 0
    Public Shared OriginZ As Double = 0
    Public Shared ReportStyle As Tables.Buckets
    Public Shared Comment As String = ""

    Public Shared IsLoaded As Boolean
    Public Shared IsDirty As Boolean
    Public Shared IsReadOnly As Boolean


End Class
End Namespace
