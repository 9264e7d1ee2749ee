Namespace UpdateMSExcel
Public Class SIRCADReadFile
    ''' <summary>One mark conversion: on floor Z, the SIRCAD mark sirFugo stands for orgFugo.</summary>
    Public Structure subReadLogFileStructure
        Public Z As String
        Public sirFugo As String
        Public orgFugo As String
    End Structure

    ''' <summary>The conversions of each member kind, from index 1.</summary>
    Public Structure ReadLogFileStructure
        Public FFF() As subReadLogFileStructure
        Public CCC() As subReadLogFileStructure
        Public GGG() As subReadLogFileStructure
        Public CGG() As subReadLogFileStructure
        Public FGG() As subReadLogFileStructure
        Public CFG() As subReadLogFileStructure
        Public BBB() As subReadLogFileStructure
        Public CBB() As subReadLogFileStructure
        Public FBB() As subReadLogFileStructure
        Public CFB() As subReadLogFileStructure
        Public WALL() As subReadLogFileStructure
        Public SLAB() As subReadLogFileStructure
        Public VBRA() As subReadLogFileStructure
        Public BRAC() As subReadLogFileStructure
    End Structure
End Class

Public Class SIRCADReadlogFile
    ''' <summary>
    ''' Reads the job's mark-conversion log (FUGOLOG) into Commons.ConvFugo. Each line is
    ''' "kind,Z,sirFugo,orgFugo", the kind being FFF, CCC, GGG, ... as in ReadLogFileStructure.
    ''' Returns False when the job has no log.
    ''' </summary>
    Public Shared Function ReadLogFile() As Boolean
        Dim log As New SIRCADReadFile.ReadLogFileStructure
        ' Each kind's position in this array is the index of its list, and it must match the
        ' assignments to log further down, so adding a kind means changing both places.
        Dim kinds() As String = {"FFF", "CCC", "GGG", "CGG", "FGG", "CFG", "BBB", "CBB", "FBB", "CFB", "WALL", "SLAB", "VBRA", "BRAC"}
        Dim lists(kinds.Length - 1) As List(Of SIRCADReadFile.subReadLogFileStructure)
        For k As Integer = 0 To kinds.Length - 1
            ' Each list starts with one empty record, so parsed entries land from index 1. With no
            ' log, or no line of a kind, that kind's array holds only this empty record (length 1)
            ' and is never Nothing.
            lists(k) = New List(Of SIRCADReadFile.subReadLogFileStructure) From {New SIRCADReadFile.subReadLogFileStructure}
        Next
        Dim fname As String = DataIO.ReadIn("FUGOLOG")
        ' When the file is missing no line is read, yet every array is still built and ConvFugo is
        ' still replaced, so the conversions of a previous job do not survive.
        Dim found As Boolean = IO.File.Exists(fname)
        If found Then
            For Each line As String In IO.File.ReadAllLines(fname)
                ' Split gives at least one field even for an empty line, so f(0) can be read
                ' before the length check. A value containing a comma would shift the later
                ' fields.
                Dim f() As String = line.Split(","c)
                ' Matching is exact and case-sensitive after trimming, and an unknown kind gives
                ' -1, which drops the line. For example " WALL , 3F, W1 ,W1A" gives k = 10 and the
                ' record Z "3F", sirFugo "W1", orgFugo "W1A"; fields after the fourth are ignored.
                Dim k As Integer = Array.IndexOf(kinds, f(0).Trim())
                If f.Length >= 4 AndAlso k >= 0 Then
                    lists(k).Add(New SIRCADReadFile.subReadLogFileStructure With {.Z = f(1).Trim(), .sirFugo = f(2).Trim(), .orgFugo = f(3).Trim()})
                End If
            Next
        End If
        log.FFF = lists(0).ToArray() : log.CCC = lists(1).ToArray() : log.GGG = lists(2).ToArray()
        log.CGG = lists(3).ToArray() : log.FGG = lists(4).ToArray() : log.CFG = lists(5).ToArray()
        log.BBB = lists(6).ToArray() : log.CBB = lists(7).ToArray() : log.FBB = lists(8).ToArray()
        log.CFB = lists(9).ToArray() : log.WALL = lists(10).ToArray() : log.SLAB = lists(11).ToArray()
        log.VBRA = lists(12).ToArray() : log.BRAC = lists(13).ToArray()
        Commons.ConvFugo = log
        Return found
    End Function
End Class
End Namespace
