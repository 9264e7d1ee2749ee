' Stand-in for ArchiCAD's link program AC21UEVBLnk.exe. The real one drives ArchiCAD, a CAD host
' that is not rebuilt here; this one only does what lets the program's own code run:
'   F6/<temp file>,<CSV folder>\,<CSV base name>  writes, as the temp file's last line, the path of
'       the job folder beside the CSV that bears its base name (<base>.<ext>), as ArchiCAD would
'       have exported it; the file is left empty when there is no such folder.
'   S5/<job data path>/... and S7/<job data path>/...  leave the job's files as they are.
Imports System
Imports System.IO

Namespace AC21UEVBLnk
    Public Module Program
        Public Function Main(ByVal args As String()) As Integer
            Dim command As String = String.Join(" ", args).Trim()
            If Not command.StartsWith("F6/") Then Return 0
            Dim parts As String() = command.Substring(3).Split(","c)
            If parts.Length < 3 Then Return 1
            Dim jobPath As String = ""
            If Directory.Exists(parts(1)) Then
                For Each folder As String In Directory.GetDirectories(parts(1), parts(2) & ".*")
                    jobPath = parts(1) & Path.GetFileName(folder)
                    Exit For
                Next
            End If
            File.WriteAllText(parts(0), If(jobPath = "", "", jobPath & Environment.NewLine))
            Return 0
        End Function
    End Module
End Namespace
