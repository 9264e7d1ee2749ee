' Builds a file path from base values supplied by PathFormatter and, when the name contains a
' particular StringTable character, creates the folder above the result through the native
' MakeDirectory routine.
Option Strict Off
Option Explicit On

Namespace App.Resources
    Public Class PathBuilder
        Private Shared Sub GetBasePaths(ByRef s As String, ByRef t As String)
            s = PathFormatter.cal()
            t = PathFormatter.cam()
        End Sub

        Public Shared Function BuildPath(ByVal s As String) As String
            Dim dirPath, fullPath As String
            Dim pos As Integer

            BuildPath = ""
            Dim basePath As String = ""
            Dim subPath As String = ""
            fullPath = ""
            dirPath = ""

            GetBasePaths(basePath, subPath)

            fullPath = basePath
            ' A name containing the marker is appended to the base as is; otherwise a StringTable
            ' text and PathFormatter.cal of the sub path follow it.
            If InStr(s, StringTable.ReadStringAt4174Length2()) <> 0 Then
                fullPath = fullPath + s
            Else
                fullPath = fullPath + s + StringTable.DecodeAt242Len2() + PathFormatter.cal(subPath)
            End If

            If InStr(s, StringTable.ReadStringAt4174Length2()) <> 0 Then
                pos = Len(fullPath)
                ' Scans back to the last marker; s placed at least one in fullPath, so the loop
                ' stops with pos at least 1 and Left gets a length of zero or more.
                Do While pos >= 1
                    If Mid(fullPath, pos, 1) = StringTable.ReadStringAt4174Length2() Then Exit Do
                    pos = pos - 1
                Loop
                dirPath = Left(fullPath, pos - 1)
                Native.MakeDirectory(dirPath)
            End If
            BuildPath = fullPath
        End Function

        Public Shared Sub ValidatePath(ByVal s As String)

        End Sub
    End Class
End Namespace
