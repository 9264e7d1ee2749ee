' Loads three sets of project data from fixed-layout binary files into the shared ProjectState
' arrays. Two loaders walk every layer of a four-index grid. For each cell they take a record
' number from RecordReader.RecordNumber, read a 96-byte record from the main file and, when a
' companion file exists, a shorter record from it at the same record number. The third loader
' reads a per-layer header of counts and starting records, then pulls each layer's 128-byte
' entries into LedgerTable, and may rewrite header entries in the file. Each loader resizes its
' target arrays from RowMax, ColumnMax and LayerMax, so those must be set before the call. Each
' closes its files in Finally, calls PathBuilder.ValidatePath after attempting a read, and reports
' the outcome only as a Boolean.
Namespace App.Resources
Partial Public Class BinaryModelReader

    ''' <summary>
    ''' Fills ShelfGrid from the main file and TagGrid from the companion file. Returns False when
    ''' the main path is empty or any exception occurs, and the exception is not rethrown. Returns
    ''' True when the read loops finish, and also when the main file does not exist; in that case
    ''' the grids hold only the default elements created by ReDim.
    ''' </summary>
    Public Shared Function LoadTileAndHeightData() As Boolean

        'Ket qua tra ve qua bien nay
        Dim IsCheck As Boolean = False
        Dim FullPathFile As String = ""
        Dim FullPathDefFile As String = ""
        ' File numbers stay 0 unless FreeFile and FileOpen ran, and every later read and close is
        ' guarded by a check for a value above 0.
        Dim fnum As Integer = 0
        Dim fnumDef As Integer = 0
        'Bien cac bien tam thoi
        Dim ch As Integer
        'Cac offsets
        Dim offset As Long
        'Bien bao loi
        Dim IsError As Boolean

        IsError = False
        ' Both grids are recreated on every call, so earlier contents are lost even if the load
        ' then fails. Each index starts at 0, and the last dimension has two slices, 0 and 1,
        ' which are filled by the two passes below.
        ReDim ProjectState.ShelfGrid(ProjectState.RowMax + 1, ProjectState.ColumnMax + 1, ProjectState.LayerMax + 1, 1)
        ReDim ProjectState.TagGrid(ProjectState.RowMax + 1, ProjectState.ColumnMax + 1, ProjectState.LayerMax + 1, 1)

        'Thiet dat gia tri
        FullPathFile = PathBuilder.BuildPath(StringTable.GetText074())
        ' The companion path is built here but is not tested for empty; only its Dir result
        ' decides whether it is opened.
        FullPathDefFile = PathBuilder.BuildPath(StringTable.GetText075())

        ' An empty main path returns at once, after the grids were already cleared and before
        ' ValidatePath runs.
        If (FullPathFile = "") Then
            Return False
        End If
        Try

            'Mo file de doc du lieu
            If (Dir(FullPathFile, FileAttribute.Normal) <> "") Then

                'Lay ra so hieu file de thuc hien doc file
                fnum = FreeFile()

                'Mo file nhi phan de doc
                FileOpen(fnum, FullPathFile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            End If

            ' The companion file is opened independently of the main file. If only the companion
            ' exists, it is opened and later closed in Finally without being read.
            If (Dir(FullPathDefFile, FileAttribute.Normal) <> "") Then

                'Lay ra so hieu file de thuc hien doc file
                fnumDef = FreeFile()

                'Mo file nhi phan de doc
                FileOpen(fnumDef, FullPathDefFile, OpenMode.Binary, OpenAccess.Default, _
                                OpenShare.Default, -1)

            End If
            ' All reading depends on the main file. Without it nothing below runs, IsCheck is
            ' still set to True, and the companion reads are skipped because they sit inside these
            ' loops.
            If (fnum > 0) Then

                ' Layers are read from 1 to LayerMax+1, so layer index 0 of both grids is never
                ' filled here.
                For k As Integer = 1 To ProjectState.LayerMax + 1
                    ch = 0
                    ' In the slice 0 pass, columns run from 1 to ColumnMax+1 and rows from 0 to
                    ' RowMax+1. Elements in column 0 of slice 0 are never read and keep their
                    ' ReDim defaults.
                    For cols As Integer = 1 To ProjectState.ColumnMax + 1

                        For rows As Integer = 0 To ProjectState.RowMax + 1
                            'Bien su dung tim vi tri offset
                            offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 96 + 1

                            ' Main records are 96 bytes and numbered from 1. For example, record
                            ' number 3 gives an offset of (3-1)*96+1 = 193. All the reader calls
                            ' share the one offset variable, so the order of these lines is the
                            ' field order inside the record; reordering or dropping a line shifts
                            ' every later field.
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(fnum, 32, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure1 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure2 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure3 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure4 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count1 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count2 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count3 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count4 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure5 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure6 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure7 = RecordReader.ReadMeasure(fnum, offset)
                            ' Text5 is the last field of the main record and is 24 characters
                            ' wide, next to Text1 at 32; the other text fields are one character.
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text5 = Native.TrimEdges(RecordReader.ReadText(fnum, 24, offset, True))

                            If fnumDef > 0 Then

                                ' The offset is recomputed for the companion file's 12-byte
                                ' records. This overwrites the main-file position, which is no
                                ' longer needed for this cell. Record number 3 gives (3-1)*12+1 =
                                ' 25.
                                offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 12 + 1

                                ProjectState.TagGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                                ProjectState.TagGrid(rows, cols, k, ch).Measure1 = RecordReader.ReadMeasure(fnumDef, offset)
                                ProjectState.TagGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                                ProjectState.TagGrid(rows, cols, k, ch).Measure2 = RecordReader.ReadMeasure(fnumDef, offset)
                                ProjectState.TagGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                                ProjectState.TagGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                            End If

                        Next rows

                    Next cols

                    ' The slice 1 pass swaps both the loop order and the ranges. Rows from 1 to
                    ' RowMax+1 are the outer loop and columns from 0 to ColumnMax+1 the inner
                    ' loop, so row 0 of slice 1 keeps its defaults.
                    ch = 1
                    For rows As Integer = 1 To ProjectState.RowMax + 1

                        For cols As Integer = 0 To ProjectState.ColumnMax + 1

                            'Bien su dung tim vi tri offset
                            offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 96 + 1

                            ' This uses the same 96-byte layout and field order as the slice 0
                            ' pass, so any change to the field list must be made in both passes.
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(fnum, 32, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure1 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure2 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure3 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure4 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count1 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count2 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count3 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Count4 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure5 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure6 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Measure7 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.ShelfGrid(rows, cols, k, ch).Text5 = Native.TrimEdges(RecordReader.ReadText(fnum, 24, offset, True))

                            If fnumDef > 0 Then
                                ' The companion record has the same 12-byte layout as in the slice
                                ' 0 pass: four one-character texts and two measures, in this
                                ' order.
                                offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 12 + 1

                                ProjectState.TagGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                                ProjectState.TagGrid(rows, cols, k, ch).Measure1 = RecordReader.ReadMeasure(fnumDef, offset)
                                ProjectState.TagGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                                ProjectState.TagGrid(rows, cols, k, ch).Measure2 = RecordReader.ReadMeasure(fnumDef, offset)
                                ProjectState.TagGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                                ProjectState.TagGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(fnumDef, 1, offset, True))
                            End If

                        Next cols

                    Next rows

                Next k

            End If

            'Thiet dat cac gia tri tra ve cho ham
            IsCheck = True

        Catch ex As Exception
            ' Any error in opening or reading ends the load here. IsCheck keeps the False it
            ' started with, and IsError is only set locally.
            IsError = True
        Finally
            ' Closing in Finally releases both file numbers on success and on failure alike.
            If fnum > 0 Then
                FileClose(fnum)
            End If

            If fnumDef > 0 Then
                FileClose(fnumDef)
            End If
        End Try

        ' These calls run after both files are closed, whether the load succeeded, failed or found
        ' no file.
        Call PathBuilder.ValidatePath(StringTable.GetText074())
        Call PathBuilder.ValidatePath(StringTable.GetText075())

        'Tra ve gia tri kiem tra
        Return IsCheck

    End Function

    ''' <summary>
    ''' Uses the same grid walk as LoadTileAndHeightData, filling ReceiptGrid from a file of 96-byte
    ''' records and RackGrid from a file of 32-byte records. Unlike that method, an empty main path
    ''' skips everything, including ValidatePath, and returns False. The result is returned by
    ''' assigning to the function name.
    ''' </summary>
    Public Shared Function LoadTileAndOverlayData() As Boolean
        Dim bRet As Boolean = False
        ' This is set only when the Catch runs; the value returned is still bRet.
        Dim bRegistRet As Boolean
        Dim v1 As String = ""
        Dim v2 As String = ""
        Dim fnum As Integer = 0
        Dim ch As Integer
        Dim vfnum As Integer = 0
        Dim offset As Long
        bRegistRet = False
        ' Both grids are reallocated before the path check, so an empty path still leaves them
        ' empty, with the same four-index shape as ShelfGrid.
        ReDim ProjectState.ReceiptGrid(ProjectState.RowMax + 1, ProjectState.ColumnMax + 1, ProjectState.LayerMax + 1, 1)
        ReDim ProjectState.RackGrid(ProjectState.RowMax + 1, ProjectState.ColumnMax + 1, ProjectState.LayerMax + 1, 1)
        'store filename
        v1 = PathBuilder.BuildPath(StringTable.GetText072())
        v2 = PathBuilder.BuildPath(StringTable.GetText073())

        If v1 <> "" Then
            Try
                If Dir(v1, FileAttribute.Normal) <> "" Then
                    fnum = FreeFile()
                    FileOpen(fnum, v1, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                End If

                ' The overlay file is opened whether or not the main file was found. It is read
                ' only inside the main-file loops, so without the main file it is just opened and
                ' closed.
                If Dir(v2, FileAttribute.Normal) <> "" Then
                    vfnum = FreeFile()
                    FileOpen(vfnum, v2, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                End If
                ' With no main file nothing is read and bRet still becomes True below.
                If fnum > 0 Then
                    For k As Integer = 1 To ProjectState.LayerMax + 1
                        ' As in the height loader, slice 0 covers columns 1 to ColumnMax+1 by rows
                        ' 0 to RowMax+1, and layer 0 is never read.
                        ch = 0
                        For cols As Integer = 1 To ProjectState.ColumnMax + 1
                            For rows As Integer = 0 To ProjectState.RowMax + 1
                                ' This is a 96-byte main record. The shared offset is advanced
                                ' field by field in the order of the lines below; for example,
                                ' record number 3 starts at byte 193.
                                offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 96 + 1
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(fnum, 32, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure1 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure2 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure3 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure4 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count1 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count2 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count3 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count4 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure5 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure6 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure7 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text5 = Native.TrimEdges(RecordReader.ReadText(fnum, 24, offset, True))
                                If vfnum > 0 Then
                                    ' Rack records are 32 bytes, so record number 3 starts at
                                    ' (3-1)*32+1 = 65. The fields are twelve counts and five texts
                                    ' in this fixed interleaved order.
                                    offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 32 + 1
                                    ProjectState.RackGrid(rows, cols, k, ch).Count1 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count2 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count3 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count4 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count5 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count6 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count7 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count8 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count9 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count10 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count11 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count12 = RecordReader.ReadCount(vfnum, offset)
                                    ' Text5 closes the rack record and is read as four characters,
                                    ' while Text1 to Text4 are one character each.
                                    ProjectState.RackGrid(rows, cols, k, ch).Text5 = Native.TrimEdges(RecordReader.ReadText(vfnum, 4, offset, True))
                                End If
                            Next rows
                        Next cols
                        ' In the slice 1 pass, rows 1 to RowMax+1 are the outer loop and columns 0
                        ' to ColumnMax+1 the inner loop, so row 0 of slice 1 is left at its
                        ' defaults.
                        ch = 1
                        For rows As Integer = 1 To ProjectState.RowMax + 1
                            For cols As Integer = 0 To ProjectState.ColumnMax + 1
                                ' Both record layouts repeat those of the slice 0 pass, so edits
                                ' to one field list must be mirrored here.
                                offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 96 + 1
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(fnum, 32, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure1 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure2 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure3 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure4 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count1 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count2 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count3 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Count4 = RecordReader.ReadCount(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure5 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure6 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Measure7 = RecordReader.ReadMeasure(fnum, offset)
                                ProjectState.ReceiptGrid(rows, cols, k, ch).Text5 = Native.TrimEdges(RecordReader.ReadText(fnum, 24, offset, True))
                                If vfnum > 0 Then
                                    offset = (RecordReader.RecordNumber(rows, cols, k, ch) - 1) * 32 + 1
                                    ProjectState.RackGrid(rows, cols, k, ch).Count1 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count2 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count3 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count4 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text1 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count5 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count6 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text2 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count7 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count8 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text3 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count9 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count10 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text4 = Native.TrimEdges(RecordReader.ReadText(vfnum, 1, offset, True))
                                    ProjectState.RackGrid(rows, cols, k, ch).Count11 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Count12 = RecordReader.ReadCount(vfnum, offset)
                                    ProjectState.RackGrid(rows, cols, k, ch).Text5 = Native.TrimEdges(RecordReader.ReadText(vfnum, 4, offset, True))
                                End If
                            Next cols
                        Next rows
                    Next k
                End If
                ' This is reached only when no exception occurred, including the case where
                ' neither file existed.
                bRet = True
            Catch
                bRegistRet = True
            Finally
                ' Both files are released in Finally whether the loops completed or threw.
                If fnum > 0 Then
                    FileClose(fnum)
                End If
                If vfnum > 0 Then
                    FileClose(vfnum)
                End If
            End Try
            ' Validation runs only for a non-empty main path, after the files are closed.
            PathBuilder.ValidatePath(StringTable.GetText072())
            PathBuilder.ValidatePath(StringTable.GetText073())

        End If
        LoadTileAndOverlayData = bRet
    End Function

    ''' <summary>
    ''' Reads a per-layer header of entry counts and starting record numbers into GaugeList, then
    ''' reads each layer's entries into LedgerTable. Header entries whose count is 8224 are
    ''' rewritten as zero in the file itself. The method returns False for an empty path or any
    ''' exception, and True otherwise, even when the file is absent.
    ''' </summary>
    Public Shared Function LoadSectorIndex() As Boolean
        Dim bRet As Boolean = False
        Dim v As String = ""
        Dim v1 As String = ""
        Dim fnum As Integer = 0
        Dim bRegistRet As Boolean
        Dim DataCount As Integer()
        Dim DataCode As Long()
        ' bIndicator starts at 1 only to size the first ReDim. It is then reset to 0 and reused as
        ' the running maximum of the per-layer counts.
        Dim bIndicator As Integer = 1
        bRegistRet = False
        ' The table is reset to a single element before the path check. A missing file therefore
        ' leaves a 1x1 table, and GaugeList is left as it was.
        ProjectState.LedgerTable = New Catalog.Ledger2(0, 0) {}
        DataCount = New Integer(0) {}
        DataCode = New Long(0) {}
        v = PathBuilder.BuildPath(StringTable.GetText071())
        If v <> "" Then
            Try
                If Dir(v, FileAttribute.Normal) <> "" Then
                    fnum = FreeFile()
                    FileOpen(fnum, v, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                End If
                If fnum > 0 Then
                    ' This first sizing uses bIndicator = 1 and is replaced once the largest count
                    ' is known.
                    ReDim ProjectState.LedgerTable(ProjectState.LayerMax + 1, bIndicator)
                    ReDim DataCount(ProjectState.LayerMax + 1)
                    ReDim DataCode(ProjectState.LayerMax + 1)
                    ' GaugeList, DataCount and DataCode have one entry per layer from 0 to
                    ' LayerMax+1. Unlike the grid loaders, layer 0 is read here.
                    ReDim ProjectState.GaugeList(ProjectState.LayerMax + 1)
                    bIndicator = 0
                    Dim ii As Integer = 0

                    Dim i As Integer
                    For i = ii To ProjectState.LayerMax + 1
                        ' Header entries are 6 bytes each, starting at the beginning of the file:
                        ' a count followed by a stamp. The write-back below puts a 2-byte Short
                        ' and then a 4-byte Integer. Layer 2 starts at 2*6+1 = 13.
                        Dim offset As Long = (CLng(i) * 6) + 1
                        ProjectState.GaugeList(i).Count1 = RecordReader.ReadCount(fnum, offset)
                        ProjectState.GaugeList(i).Stamp = RecordReader.ReadStamp(fnum, offset)
                        DataCount(i) = ProjectState.GaugeList(i).Count1
                        DataCode(i) = ProjectState.GaugeList(i).Stamp
                        ' This keeps the largest count seen across all layers, which becomes the
                        ' width of LedgerTable.
                        If bIndicator < DataCount(i) Then
                            bIndicator = DataCount(i)
                        End If
                    Next i
                    ' The second dimension now runs from 0 to the largest count. Entries are
                    ' stored from index 1, so index 0 is not filled by this loader. The maximum
                    ' was taken before the 8224 check below, so a layer with that header count
                    ' still widens the table to that size.
                    ReDim ProjectState.LedgerTable(ProjectState.LayerMax + 1, bIndicator)
                    Dim ii2 As Integer = 0
                    Dim i2 As Integer
                    For i2 = ii2 To ProjectState.LayerMax + 1
                        ' A header count of exactly 8224 is treated as a layer with no entries.
                        ' The count is zeroed in memory, and the header entry is rewritten in
                        ' place with the zero count and the unchanged stamp, so the file changes
                        ' during this load.
                        If DataCount(i2) = 8224 Then
                            DataCount(i2) = 0
                            ProjectState.GaugeList(i2).Count1 = DataCount(i2)
                            ProjectState.GaugeList(i2).Stamp = DataCode(i2)
                            Dim offset As Long = (CLng(i2) * 6) + 1
                            FilePut(fnum,
                                    CShort(ProjectState.GaugeList(i2).Count1),
                                    offset)
                            ' Advancing by 2 and then by 4 matches the Short and Integer just
                            ' written and keeps the write inside this layer's 6-byte header entry.
                            offset = offset + 2
                            FilePut(fnum,
                                    CInt(ProjectState.GaugeList(i2).Stamp),
                                    offset)
                            offset = offset + 4
                        End If
                        Dim ii1 As Integer = 1
                        Dim i1 As Integer
                        ' The loop runs DataCount times, so a count of 0, including a zeroed 8224,
                        ' skips the layer's entries entirely.
                        For i1 = ii1 To DataCount(i2)
                            ' Entry records are 128 bytes and follow a 512-byte area. The first
                            ' entry (i1 = 1) sits at record DataCode-1. For DataCode 5, i1 = 1
                            ' gives 512 + 4*128 + 1 = 1025, and i1 = 2 gives 1153.
                            Dim offset As Long = 512 + ((DataCode(i2) + (i1 - 2)) * 128) + 1
                            ' All field reads share one offset variable, so this list fixes the
                            ' 128-byte record layout, from the 32-character Text1 onward.
                            ProjectState.LedgerTable(i2, i1).Text1 = Native.TrimEdges(RecordReader.ReadText(fnum, 32, offset, True))
                            ProjectState.LedgerTable(i2, i1).Count1 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count2 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Measure1 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Measure2 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count3 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count4 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Measure3 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Measure4 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count5 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count6 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count7 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count8 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count9 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Text2 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Measure5 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Measure6 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Measure7 = RecordReader.ReadMeasure(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count10 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count11 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count12 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count13 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count14 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count15 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Count16 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Text3 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text4 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text5 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text6 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text7 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text8 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Count17 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Text9 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text10 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text11 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text12 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text13 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text14 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text15 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ' Measure8, Measure9 and Measure10 are read with ReadCount, not
                            ' ReadMeasure, so each takes the count field's width in the record.
                            ProjectState.LedgerTable(i2, i1).Measure8 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Text16 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Measure9 = RecordReader.ReadCount(fnum, offset)
                            ProjectState.LedgerTable(i2, i1).Text17 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text18 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Text19 = Native.TrimEdges(RecordReader.ReadText(fnum, 1, offset, True))
                            ProjectState.LedgerTable(i2, i1).Measure10 = RecordReader.ReadCount(fnum, offset)
                            ' Text20 is the final field and is read as four characters.
                            ProjectState.LedgerTable(i2, i1).Text20 = Native.TrimEdges(RecordReader.ReadText(fnum, 4, offset, True))
                            ' Text17 and Text18 are normalized to two possible values: any value
                            ' other than the DecodeAt32Len2 string is replaced by the
                            ' DecodeAt44Len2 string.
                            If ProjectState.LedgerTable(i2, i1).Text17 = StringTable.DecodeAt32Len2() Then
                            Else
                                ProjectState.LedgerTable(i2, i1).Text17 = StringTable.DecodeAt44Len2()
                            End If
                            If ProjectState.LedgerTable(i2, i1).Text18 = StringTable.DecodeAt32Len2() Then
                            Else
                                ProjectState.LedgerTable(i2, i1).Text18 = StringTable.DecodeAt44Len2()
                            End If

                        Next i1

                    Next i2

                End If
                ' This is reached after all layers are read, or immediately when the file was
                ' absent.
                bRet = True
            Catch
                ' A failure in the header read, the write-back or an entry read leaves bRet False.
                ' LedgerTable and GaugeList may then be only partly filled.
                bRegistRet = True
            Finally
                If fnum > 0 Then
                    FileClose(fnum)
                End If
            End Try

            ' Validation runs only for a non-empty path, after the file has been closed.
            PathBuilder.ValidatePath(StringTable.GetText071())

        End If
        LoadSectorIndex = bRet
    End Function

End Class
End Namespace
