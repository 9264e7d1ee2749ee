' Builds the full path of a job data file from the data folder and job name supplied by BasicTool.
' When the caller passes a sub-path, it also creates the folder that will contain the file. ReadIn
' only returns that path and opens nothing.
Option Strict Off
Option Explicit On
Namespace UpdateMSExcel
Public Class DataIO
    '-- XLT読込み,VBデータ形式 --'
    Private Shared Sub AccessJob(ByRef Path As String, ByRef Job As String)
        Path = BasicTool.DataPath()
        Job = BasicTool.JobName()
    End Sub
    Public Shared Function ReadIn(ByVal File As String) As String
        Dim Path As String = "", Job As String = "", Job_Path As String = ""
        Dim Index As Integer = 0
        Call AccessJob(Path, Job)
        Job_Path = Path
        ' A name containing a backslash is used as a path under the data folder and keeps its own
        ' extension. A bare name gets the job's extension appended.
        If InStr(File, "\") <> 0 Then
            Job_Path = Job_Path & File
        Else
            Job_Path = Job_Path & File & "." & BasicTool.JobExtension(Job)
        End If
        If InStr(File, "\") <> 0 Then
            Index = Len(Job_Path)
            Do While Index >= 1
                If Mid(Job_Path, Index, 1) = "\" Then Exit Do
                Index = Index - 1
            Loop
            ' Index stops on the last backslash, so Left(Job_Path, Index - 1) is the containing
            ' folder without its trailing separator.
            Call MyboxLib.MakeDirectory(Left(Job_Path, Index - 1))
        End If
        ReadIn = Job_Path
    End Function
    '-- 将来のため --'
    Public Shared Sub ReadOut(ByVal File As String)
    End Sub
End Class
End Namespace
