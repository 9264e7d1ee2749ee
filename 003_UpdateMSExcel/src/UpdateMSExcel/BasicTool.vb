Namespace UpdateMSExcel
''' <summary>
''' Job paths and small string helpers used by the readers and the builders.
''' </summary>
Public Class BasicTool

    ''' <summary>The job's data folder, ending in "\".</summary>
    Public Shared Function DataPath() As String
        Return SIRCADdata.JobDataPath
    End Function

    Public Shared Function JobName() As String
        Return SIRCADdata.JobName
    End Function

    ''' <summary>
    ''' The extension of the job's data files: the job folder's own extension, the part of its name
    ''' after Job and ".". The folder C:\Jobs\A1.job holds KEI001.job.
    ''' </summary>
    Public Shared Function JobExtension(ByVal Job As String) As String
        Dim folder As String = Left(DataPath(), Len(DataPath()) - 1)
        folder = Mid(folder, InStrRev(folder, "\") + 1)
        Return Mid(folder, Len(Job) + 2)
    End Function

    ''' <summary>Frees the COM objects that a failed read left behind.</summary>
    Public Shared Sub ReleaseCom()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>Turns full-width letters, digits, signs and spaces into their narrow forms.</summary>
    Public Shared Function MyStrConvNarrow(ByVal s As String) As String
        Dim chars() As Char = s.ToCharArray()
        For i As Integer = 0 To chars.Length - 1
            If chars(i) >= ChrW(&HFF01) AndAlso chars(i) <= ChrW(&HFF5E) Then
                chars(i) = ChrW(AscW(chars(i)) - &HFEE0)
            ElseIf chars(i) = ChrW(&H3000) Then
                chars(i) = " "c
            End If
        Next
        Return New String(chars)
    End Function

    Public Shared Function Right(ByVal s As String, ByVal n As Integer) As String
        Return Strings.Right(s, n)
    End Function
End Class
End Namespace
