' Loads several fixed-layout binary files into the shared ProjectState arrays, one Shared function
' per file group, each building its file path from a StringTable key through PathBuilder and
' reading fields with RecordReader at byte positions. The BinTable, LedgerTable and PalletTable
' readers share one layout: a header of 6-byte slots, one per layer, holding an entry count and a
' starting record offset, followed by fixed-size records from byte 513 onward. A header count of
' 8224 is zeroed and written back into that file's header. The paired and token readers instead
' fill four-dimensional grids indexed by row, column, layer and side, locating each record through
' RecordReader.GetRecordNumber. Every reader depends on LayerCount, and the grid readers also on
' GridSizeX and GridSizeY, being set beforehand; a True result means a path was built and no
' caught exception occurred, not that a file was found.
Option Strict Off
Option Explicit On

Namespace App.Resources

    Partial Public Class BinaryModelReader

        '************************************************
        '　一次テーブルファイルのロード
        '       引数　  : なし
        '       戻り値　: 処理結果
        '************************************************
        Public Shared Function ReadPrimaryTable() As Boolean
            Dim result As Boolean = False
            Dim filePath As String
            Dim offsets() As Long
            Dim header As Catalog.Gauge
            Dim maxColumns As Integer = 100
            ' The arrays are cleared to single-element size first, so a missing path or missing
            ' file leaves BinTable and BinCounts empty rather than holding data from an earlier
            ' load.
            ReDim ProjectState.BinTable(0, 0)
            ReDim ProjectState.BinCounts(0)
            ReDim offsets(0)
            filePath = PathBuilder.BuildPath(StringTable.GetText070())
            ' Only an empty path yields False; a path naming a file that does not exist still
            ' reaches the True result below, with the cleared arrays.
            If filePath <> "" Then
                If Dir(filePath, FileAttribute.Normal) <> "" Then
                    ' Rows run from 0 to LayerCount + 1, so every layer, including the two extra
                    ' rows, gets a header slot and a table row; 100 columns is the starting width,
                    ' widened below if any layer holds more entries.
                    ReDim ProjectState.BinTable(ProjectState.LayerCount + 1, maxColumns)
                    ReDim ProjectState.BinCounts(ProjectState.LayerCount + 1)
                    ReDim offsets(ProjectState.LayerCount + 1)
                    Dim fileNo As Integer = FreeFile()
                    FileOpen(fileNo, filePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                    Dim maxCount As Integer = 0
                    Dim rowCount As Integer
                    Dim headerPos As Long
                    Dim i, j As Integer
                    Dim writePos As Long
                    Dim shortValue As Short
                    Dim intValue As Integer
                    Dim recordPos As Long
                    Dim k As Integer
                    For i = 0 To ProjectState.LayerCount + 1
                        ' Header slots are 6 bytes apart starting at byte 1, which matches the
                        ' 2-byte Short plus 4-byte Integer written back below: layer 0 starts at
                        ' byte 1 and layer 2 at byte 13. The count is read before the offset from
                        ' the same position variable, so these two reads must stay in slot order.
                        headerPos = i * 6L + 1L
                        header.Count1 = RecordReader.ReadInt32(fileNo, headerPos)
                        header.Stamp = RecordReader.ReadInt64(fileNo, headerPos)
                        ProjectState.BinCounts(i) = header.Count1
                        offsets(i) = header.Stamp
                        If maxCount < ProjectState.BinCounts(i) Then
                            maxCount = ProjectState.BinCounts(i)
                        End If
                    Next
                    ' The column width is rounded up to the smallest multiple of 100 that is at
                    ' least the largest count. A largest count of 250 steps through 100, 200 and
                    ' 300, while any largest count up to 100 keeps the width at 100.
                    maxColumns = 100
                    Do While maxColumns < maxCount
                        maxColumns = maxColumns + 100
                    Loop
                    rowCount = ProjectState.LayerCount + 1
                    ' The table is reallocated only when it must be wider. No records have been
                    ' read yet, so clearing it here loses nothing.
                    If maxColumns > 100 Then
                        ReDim ProjectState.BinTable(rowCount, maxColumns)
                    End If
                    For j = 0 To ProjectState.LayerCount + 1
                        ' A header count of exactly 8224 is treated as no entries. The count is
                        ' zeroed in memory, and the slot is rewritten in the file as a Short zero
                        ' followed by the offset as an Integer, so later loads read 0. CInt raises
                        ' an OverflowException if the stored offset is outside the Integer range.
                        If ProjectState.BinCounts(j) = 8224 Then
                            ProjectState.BinCounts(j) = 0
                            header.Count1 = ProjectState.BinCounts(j)
                            header.Stamp = offsets(j)
                            writePos = j * 6L + 1L
                            shortValue = CShort(header.Count1)
                            FilePut(fileNo, shortValue, writePos)
                            writePos = writePos + 2L
                            intValue = CInt(header.Stamp)
                            FilePut(fileNo, intValue, writePos)
                            writePos = writePos + 4L
                        End If
                        ' Entries go into columns 1 to the count, leaving column 0 unused, and a
                        ' count of 0 or less skips the layer. Because the width was raised to
                        ' cover the largest count, k never passes the column bound.
                        For k = 1 To ProjectState.BinCounts(j)
                            ' Records are 96 bytes and start after a 512-byte block, using 1-based
                            ' file positions and a 1-based offset. With offset 1, k = 1 gives 512
                            ' + 0 + 1 = 513, and k = 3 gives 512 + 2 * 96 + 1 = 705, so a layer's
                            ' records are contiguous from its offset.
                            recordPos = 512L + (offsets(j) + k - 2L) * 96L + 1L
                            ' The field reads below all share recordPos and follow the record's
                            ' field order, so inserting or reordering one read shifts every later
                            ' field. Text fields are read at fixed widths (32, 1, 1, 1 and 13
                            ' characters here) and trimmed with Native.TrimEdges.
                            ProjectState.BinTable(j, k).Text1 = Native.TrimEdges(RecordReader.ReadText(fileNo, 32, recordPos, True))
                            ProjectState.BinTable(j, k).Count1 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count2 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Measure1 = RecordReader.ReadSingle(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Measure2 = RecordReader.ReadSingle(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count3 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count4 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Measure3 = RecordReader.ReadSingle(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Measure4 = RecordReader.ReadSingle(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count5 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count6 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count7 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count8 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count9 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Text2 = Native.TrimEdges(RecordReader.ReadText(fileNo, 1, recordPos, True))
                            ProjectState.BinTable(j, k).Count10 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count11 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Text3 = Native.TrimEdges(RecordReader.ReadText(fileNo, 1, recordPos, True))
                            ProjectState.BinTable(j, k).Count12 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Count13 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.BinTable(j, k).Text4 = Native.TrimEdges(RecordReader.ReadText(fileNo, 1, recordPos, True))
                            ProjectState.BinTable(j, k).Measure5 = RecordReader.ReadSingle(fileNo, recordPos)
                            ' The two single characters are trimmed as strings and then turned
                            ' back into Char values with CChar.
                            ProjectState.BinTable(j, k).Initial1 = CChar(Native.TrimEdges(CStr(RecordReader.ReadChar(fileNo, recordPos))))
                            ProjectState.BinTable(j, k).Initial2 = CChar(Native.TrimEdges(CStr(RecordReader.ReadChar(fileNo, recordPos))))
                            ProjectState.BinTable(j, k).Text5 = Native.TrimEdges(RecordReader.ReadText(fileNo, 13, recordPos, True))
                        Next
                    Next
                    ' The file is closed here, on the only path that opened it.
                    FileClose(fileNo)
                End If
                ' The result is set whether or not the file existed, and ValidatePath then
                ' receives the same StringTable key that was used to build the path.
                result = True
                PathBuilder.ValidatePath(StringTable.GetText070())
            End If
            Return result
        End Function

        '************************************************
        '　二次テーブルファイルのロード
        '       引数　  : なし
        '       戻り値　: 処理結果
        '************************************************
        Public Shared Function ReadSecondaryTable() As Boolean
            Dim result As Boolean
            Dim filePath As String = ""
            Dim header As Catalog.Gauge
            result = False
            Dim maxCount As Integer = 1
            ' The ledger arrays are cleared first, so without a path or file they hold no leftover
            ' entries from an earlier load.
            ReDim ProjectState.LedgerTable(0, 0)
            ReDim ProjectState.LedgerCounts(0)
            Dim offsets(0) As Long
            filePath = PathBuilder.BuildPath(StringTable.GetText069())
            If filePath <> "" Then
                If Dir(filePath, FileAttribute.Normal) <> "" Then
                    ' This one-column size is temporary; the table is reallocated below once the
                    ' largest count in the header is known.
                    ReDim ProjectState.LedgerTable(ProjectState.LayerCount + 1, maxCount)
                    ReDim ProjectState.LedgerCounts(ProjectState.LayerCount + 1)
                    ReDim offsets(ProjectState.LayerCount + 1)
                    Dim fileNo As Integer = FreeFile()
                    FileOpen(fileNo, filePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                    ' maxCount restarts at 0 so it tracks only the counts read from this file's
                    ' header, not the earlier placeholder of 1.
                    maxCount = 0
                    Dim rowCount As Integer
                    Dim headerPos As Long
                    Dim i, j As Integer
                    Dim writePos As Long
                    Dim shortValue As Short
                    Dim intValue As Integer
                    Dim recordPos As Long
                    Dim k, m As Integer
                    For i = 0 To ProjectState.LayerCount + 1
                        headerPos = i * 6L + 1L
                        ' The header uses the same 6-byte slots as the primary table: a count,
                        ' then the starting record offset for layer i.
                        header.Count1 = RecordReader.ReadInt32(fileNo, headerPos)
                        header.Stamp = RecordReader.ReadInt64(fileNo, headerPos)
                        ProjectState.LedgerCounts(i) = header.Count1
                        offsets(i) = header.Stamp
                        If maxCount < ProjectState.LedgerCounts(i) Then
                            maxCount = ProjectState.LedgerCounts(i)
                        End If
                    Next
                    rowCount = 0
                    rowCount = ProjectState.LayerCount + 1
                    ' Unlike the primary table, the columns are sized exactly to the largest
                    ' count, with no rounding. If every count is 0, the table has only column 0.
                    ReDim ProjectState.LedgerTable(rowCount, maxCount)
                    For j = 0 To ProjectState.LayerCount + 1
                        ' A count of 8224 is zeroed and written back to the header slot in the
                        ' same way as in ReadPrimaryTable.
                        If ProjectState.LedgerCounts(j) = 8224 Then
                            ProjectState.LedgerCounts(j) = 0
                            header.Count1 = ProjectState.LedgerCounts(j)
                            header.Stamp = offsets(j)
                            writePos = j * 6L + 1L
                            shortValue = CShort(header.Count1)
                            FilePut(fileNo, shortValue, writePos)
                            writePos = writePos + 2L
                            intValue = CInt(header.Stamp)
                            FilePut(fileNo, intValue, writePos)
                            writePos = writePos + 4L
                        End If
                        For k = 1 To ProjectState.LedgerCounts(j)
                            ' Records here are 160 bytes after the 512-byte block. With offset 4
                            ' and k = 2, the position is 512 + 4 * 160 + 1 = 1153.
                            recordPos = 512L + (offsets(j) + k - 2L) * 160L + 1L
                            ' Initialize runs before any field is assigned, so the values read
                            ' from the file overwrite whatever it sets, including the Items
                            ' entries filled in the loop below.
                            ProjectState.LedgerTable(j, k).Initialize()
                            ProjectState.LedgerTable(j, k).Text1 = Native.TrimEdges(RecordReader.ReadText(fileNo, 32, recordPos, True))
                            ProjectState.LedgerTable(j, k).Count1 = RecordReader.ReadInt32(fileNo, recordPos)
                            ' Eight sub-items follow the name and the first count. Each is stored
                            ' as two integers then two singles, and they fill Items(1) to Items(8)
                            ' in file order.
                            For m = 1 To 8
                                ProjectState.LedgerTable(j, k).Items(m).Count1 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.LedgerTable(j, k).Items(m).Count2 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.LedgerTable(j, k).Items(m).Measure1 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.LedgerTable(j, k).Items(m).Measure2 = RecordReader.ReadSingle(fileNo, recordPos)
                            Next
                            ' After the sub-items come a one-character text, three counts and a
                            ' 21-character text, which close the record.
                            ProjectState.LedgerTable(j, k).Text2 = Native.TrimEdges(RecordReader.ReadText(fileNo, 1, recordPos, True))
                            ProjectState.LedgerTable(j, k).Count2 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.LedgerTable(j, k).Count3 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.LedgerTable(j, k).Count4 = RecordReader.ReadInt32(fileNo, recordPos)
                            ProjectState.LedgerTable(j, k).Text3 = Native.TrimEdges(RecordReader.ReadText(fileNo, 21, recordPos, True))
                        Next
                    Next
                    FileClose(fileNo)
                End If
                result = True
                PathBuilder.ValidatePath(StringTable.GetText069())
            End If
            Return result
        End Function

        '************************************************
        '　対テーブルファイルのロード
        '       引数　  : なし
        '       戻り値　: 処理結果
        '************************************************
        Public Shared Function ReadPairedTables() As Boolean
            Dim result As Boolean = False
            Dim hasError As Boolean
            Dim optionPath As String
            Dim slipPath As String = ""
            optionPath = ""
            Dim slipFileNo As Integer = 0
            Dim side As Integer
            Dim optionFileNo As Integer = 0
            hasError = False
            ' Both grids are cleared before anything is opened, so an empty slip path or a missing
            ' slip file leaves them at single-element size.
            ReDim ProjectState.SlipGrid(0, 0, 0, 0)
            ReDim ProjectState.OptionGrid(0, 0, 0, 0)
            slipPath = PathBuilder.BuildPath(StringTable.GetText067())
            optionPath = PathBuilder.BuildPath(StringTable.GetText068())
            ' Only the slip path is checked for emptiness. An empty slip path returns False
            ' without opening either file or calling ValidatePath.
            If slipPath <> "" Then
                Try
                    ' Each file is opened only if it exists. A file number left at 0 marks a file
                    ' that was not opened, because FreeFile never returns 0, and both the reading
                    ' code and the Finally block test for that.
                    If Dir(slipPath, FileAttribute.Normal) <> "" Then
                        slipFileNo = FreeFile()
                        FileOpen(slipFileNo, slipPath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                    End If
                    If Dir(optionPath, FileAttribute.Normal) <> "" Then
                        optionFileNo = FreeFile()
                        FileOpen(optionFileNo, optionPath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                    End If
                    ' Without the slip file nothing is read and result still becomes True. The
                    ' option grid is sized alongside the slip grid even when its own file is
                    ' missing, so its entries then keep their default values.
                    If slipFileNo > 0 Then
                        ReDim ProjectState.SlipGrid(ProjectState.GridSizeX + 1, ProjectState.GridSizeY + 1, ProjectState.LayerCount + 1, 1)
                        ReDim ProjectState.OptionGrid(ProjectState.GridSizeX + 1, ProjectState.GridSizeY + 1, ProjectState.LayerCount + 1, 1)
                        Dim row, col, layer As Integer
                        Dim slipPos, optionPos, slipPos2, optionPos2 As Long
                        ' Every layer from 0 to LayerCount + 1 is read, once for side 0 and once
                        ' for side 1.
                        For layer = 0 To ProjectState.LayerCount + 1
                            side = 0
                            ' Side 0 covers columns 1 to GridSizeY + 1 and every row from 0, so
                            ' cells in column 0 on this side are never read.
                            For col = 1 To ProjectState.GridSizeY + 1
                                For row = 0 To ProjectState.GridSizeX + 1
                                    ' Slip records are 128 bytes with no leading block, addressed
                                    ' by the 1-based number from GetRecordNumber. Record 3 starts
                                    ' at (3 - 1) * 128 + 1 = 257.
                                    slipPos = (RecordReader.GetRecordNumber(row, col, layer, side) - 1L) * 128L + 1L
                                    ProjectState.SlipGrid(row, col, layer, side).Text1 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 32, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Text2 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 32, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Text3 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure1 = RecordReader.ReadSingle(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Text4 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Count1 = RecordReader.ReadInt32(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Count2 = RecordReader.ReadInt32(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Text5 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Count3 = RecordReader.ReadInt32(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Count4 = RecordReader.ReadInt32(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Measure2 = RecordReader.ReadSingle(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Text6 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Text7 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure3 = RecordReader.ReadSingle(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Text8 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure4 = RecordReader.ReadSingle(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Text9 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure5 = RecordReader.ReadSingle(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Text10 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure6 = RecordReader.ReadSingle(slipFileNo, slipPos)
                                    ProjectState.SlipGrid(row, col, layer, side).Text11 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 24, slipPos, True))
                                    ' The option file is read at the same record number but with
                                    ' 8-byte records, so record 3 starts at byte 17. It is read
                                    ' only inside the slip loop, so it is never loaded when the
                                    ' slip file is absent.
                                    If optionFileNo > 0 Then
                                        optionPos = (RecordReader.GetRecordNumber(row, col, layer, side) - 1L) * 8L + 1L
                                        ProjectState.OptionGrid(row, col, layer, side).Count1 = RecordReader.ReadInt32(optionFileNo, optionPos)
                                        ProjectState.OptionGrid(row, col, layer, side).Count2 = RecordReader.ReadInt32(optionFileNo, optionPos)
                                        ProjectState.OptionGrid(row, col, layer, side).Text1 = Native.TrimEdges(RecordReader.ReadText(optionFileNo, 4, optionPos, True))
                                    End If
                                Next
                            Next
                            side = 1
                            ' Side 1 swaps which index starts at 1: rows 1 to GridSizeX + 1 and
                            ' every column from 0, so row 0 on this side is never read. The field
                            ' list is the same as for side 0.
                            For row = 1 To ProjectState.GridSizeX + 1
                                For col = 0 To ProjectState.GridSizeY + 1
                                    slipPos2 = (RecordReader.GetRecordNumber(row, col, layer, side) - 1L) * 128L + 1L
                                    ProjectState.SlipGrid(row, col, layer, side).Text1 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 32, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Text2 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 32, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Text3 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure1 = RecordReader.ReadSingle(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Text4 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Count1 = RecordReader.ReadInt32(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Count2 = RecordReader.ReadInt32(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Text5 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Count3 = RecordReader.ReadInt32(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Count4 = RecordReader.ReadInt32(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Measure2 = RecordReader.ReadSingle(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Text6 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Text7 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure3 = RecordReader.ReadSingle(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Text8 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure4 = RecordReader.ReadSingle(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Text9 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure5 = RecordReader.ReadSingle(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Text10 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 1, slipPos2, True))
                                    ProjectState.SlipGrid(row, col, layer, side).Measure6 = RecordReader.ReadSingle(slipFileNo, slipPos2)
                                    ProjectState.SlipGrid(row, col, layer, side).Text11 = Native.TrimEdges(RecordReader.ReadText(slipFileNo, 24, slipPos2, True))
                                    If optionFileNo > 0 Then
                                        optionPos2 = (RecordReader.GetRecordNumber(row, col, layer, side) - 1L) * 8L + 1L
                                        ProjectState.OptionGrid(row, col, layer, side).Count1 = RecordReader.ReadInt32(optionFileNo, optionPos2)
                                        ProjectState.OptionGrid(row, col, layer, side).Count2 = RecordReader.ReadInt32(optionFileNo, optionPos2)
                                        ProjectState.OptionGrid(row, col, layer, side).Text1 = Native.TrimEdges(RecordReader.ReadText(optionFileNo, 4, optionPos2, True))
                                    End If
                                Next
                            Next
                        Next
                    End If
                    ' This is reached only when no exception occurred. Any exception skips it,
                    ' leaving result False.
                    result = True
                Catch ex As Exception
                    hasError = True
                Finally
                    ' The Finally block closes whichever files were opened, whether reading
                    ' finished or threw.
                    If slipFileNo > 0 Then
                        FileClose(slipFileNo)
                    End If
                    If optionFileNo > 0 Then
                        FileClose(optionFileNo)
                    End If
                End Try
                ' ValidatePath runs for both keys after the Try, whether loading succeeded, failed
                ' or found no files.
                PathBuilder.ValidatePath(StringTable.GetText067())
                PathBuilder.ValidatePath(StringTable.GetText068())
            End If
            Return result
        End Function

        '************************************************
        '　三次テーブルファイルのロード
        '       引数　  : なし
        '       戻り値　: 処理結果
        '************************************************
        Public Shared Function ReadTertiaryTable() As Boolean
            ' fileNo starts at 0, so the Finally block only closes a file that was actually
            ' opened.
            Dim fileNo As Integer
            Dim result As Boolean = False
            ' The whole load, including clearing the arrays and building the path, sits inside the
            ' Try, so an exception raised before result is set leads to a return value of False.
            Try
                Dim filePath As String = ""
                Dim header As Catalog.Gauge = Nothing
                Dim maxCount As Integer = 1
                ReDim ProjectState.PalletTable(0, 0)
                ReDim ProjectState.PalletCounts(0)
                Dim offsets(0) As Long
                filePath = PathBuilder.BuildPath(StringTable.GetText066())
                If filePath <> "" Then
                    If Dir(filePath, FileAttribute.Normal) <> "" Then
                        ' As in the secondary reader, this one-column size is replaced once the
                        ' largest header count is known.
                        ReDim ProjectState.PalletTable(ProjectState.LayerCount + 1, maxCount)
                        ReDim ProjectState.PalletCounts(ProjectState.LayerCount + 1)
                        ReDim offsets(ProjectState.LayerCount + 1)
                        fileNo = FreeFile()
                        FileOpen(fileNo, filePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                        maxCount = 0
                        Dim rowCount As Integer
                        Dim headerPos As Long
                        Dim i, j As Integer
                        Dim writePos As Long
                        Dim shortValue As Short
                        Dim intValue As Integer
                        Dim recordPos As Long
                        Dim k As Integer
                        For i = 0 To ProjectState.LayerCount + 1
                            headerPos = i * 6L + 1L
                            header.Count1 = RecordReader.ReadInt32(fileNo, headerPos)
                            header.Stamp = RecordReader.ReadInt64(fileNo, headerPos)
                            ProjectState.PalletCounts(i) = header.Count1
                            offsets(i) = header.Stamp
                            If maxCount < ProjectState.PalletCounts(i) Then
                                maxCount = ProjectState.PalletCounts(i)
                            End If
                        Next
                        rowCount = 0
                        rowCount = ProjectState.LayerCount + 1
                        ' The columns are sized exactly to the largest count, so column 0 is the
                        ' only column when every count is 0.
                        ReDim ProjectState.PalletTable(rowCount, maxCount)
                        For j = 0 To ProjectState.LayerCount + 1
                            ' A count of 8224 is zeroed and written back to the header slot, as in
                            ' the other table readers.
                            If ProjectState.PalletCounts(j) = 8224 Then
                                ProjectState.PalletCounts(j) = 0
                                header.Count1 = ProjectState.PalletCounts(j)
                                header.Stamp = offsets(j)
                                writePos = j * 6L + 1L
                                shortValue = CShort(header.Count1)
                                FilePut(fileNo, shortValue, writePos)
                                writePos = writePos + 2L
                                intValue = CInt(header.Stamp)
                                FilePut(fileNo, intValue, writePos)
                                writePos = writePos + 4L
                            End If
                            For k = 1 To ProjectState.PalletCounts(j)
                                ' Records are 128 bytes after the 512-byte block. With offset 2
                                ' and k = 1, the position is 512 + 1 * 128 + 1 = 641.
                                recordPos = 512L + (offsets(j) + k - 2L) * 128L + 1L
                                ' The field order is two 32-character texts, then counts and
                                ' singles, then alternating one-character texts and singles,
                                ' ending with a 21-character text.
                                ProjectState.PalletTable(j, k).Text1 = Native.TrimEdges(RecordReader.ReadText(fileNo, 32, recordPos, True))
                                ProjectState.PalletTable(j, k).Text2 = Native.TrimEdges(RecordReader.ReadText(fileNo, 32, recordPos, True))
                                ProjectState.PalletTable(j, k).Count1 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Count2 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Measure1 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Measure2 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Count3 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Count4 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Measure3 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Measure4 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Count5 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Count6 = RecordReader.ReadInt32(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Text3 = Native.TrimEdges(RecordReader.ReadText(fileNo, 1, recordPos, True))
                                ProjectState.PalletTable(j, k).Measure5 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Text4 = Native.TrimEdges(RecordReader.ReadText(fileNo, 1, recordPos, True))
                                ProjectState.PalletTable(j, k).Measure6 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Text5 = Native.TrimEdges(RecordReader.ReadText(fileNo, 1, recordPos, True))
                                ProjectState.PalletTable(j, k).Measure7 = RecordReader.ReadSingle(fileNo, recordPos)
                                ProjectState.PalletTable(j, k).Text6 = Native.TrimEdges(RecordReader.ReadText(fileNo, 21, recordPos, True))
                            Next
                        Next
                        FileClose(fileNo)
                        ' Clearing fileNo after the close stops the Finally block from closing the
                        ' same file number a second time.
                        fileNo = 0
                    End If
                    result = True
                    PathBuilder.ValidatePath(StringTable.GetText066())
                End If
            Catch ex As Exception
                ' A caught exception is not rethrown. result stays False if the exception came
                ' before the load finished, or True if it came from ValidatePath.
                Dim errorMessage As String = ""
            Finally
                If fileNo > 0 Then
                    FileClose(fileNo)
                End If
            End Try
            Return result
        End Function

        '************************************************
        '　四次テーブルファイルのロード
        '       引数　  : なし
        '       戻り値　: 処理結果
        '************************************************
        Public Shared Function ReadQuaternaryTable() As Boolean
            Dim result As Boolean = False
            Dim hasError As Boolean
            Dim filePath As String = ""
            Dim fileNo As Integer = 0
            Dim side As Integer
            hasError = False
            ' TokenGrid is sized before the path is checked, so it holds default entries at full
            ' size even when the path is empty or the file is missing. Its layer bound is
            ' LayerCount, not LayerCount + 1 as in the other grids.
            ReDim ProjectState.TokenGrid(ProjectState.GridSizeX + 1, ProjectState.GridSizeY + 1, ProjectState.LayerCount, 1)
            filePath = PathBuilder.BuildPath(StringTable.GetText065())
            If filePath <> "" Then
                Try
                    If Dir(filePath, FileAttribute.Normal) <> "" Then
                        fileNo = FreeFile()
                        FileOpen(fileNo, filePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                    End If
                    ' Reading happens only when the file was opened; otherwise the grid keeps its
                    ' defaults and result still becomes True.
                    If fileNo > 0 Then
                        Dim row, col, layer As Integer
                        Dim recordPos, recordPos2 As Long
                        ' Only layers 1 to LayerCount are read, so layer 0 keeps its default
                        ' entries.
                        For layer = 1 To ProjectState.LayerCount
                            side = 0
                            ' Both sides read rows and columns starting from 1, so row 0 and
                            ' column 0 are never filled from the file.
                            For col = 1 To ProjectState.GridSizeY + 1
                                For row = 1 To ProjectState.GridSizeX + 1
                                    ' Records are 96 bytes, addressed by GetRecordNumber with no
                                    ' leading block. Record 5 starts at (5 - 1) * 96 + 1 = 385.
                                    recordPos = (RecordReader.GetRecordNumber(row, col, layer, side) - 1L) * 96L + 1L
                                    With ProjectState.TokenGrid(row, col, layer, side)
                                        ' The field order is a 32-character text, four counts,
                                        ' twelve singles, then an 8-character text, read through
                                        ' the shared recordPos.
                                        .Text1 = Native.TrimEdges(RecordReader.ReadText(fileNo, 32, recordPos, True))
                                        .Count1 = RecordReader.ReadInt32(fileNo, recordPos)
                                        .Count2 = RecordReader.ReadInt32(fileNo, recordPos)
                                        .Count3 = RecordReader.ReadInt32(fileNo, recordPos)
                                        .Count4 = RecordReader.ReadInt32(fileNo, recordPos)
                                        .Measure1 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure2 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure3 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure4 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure5 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure6 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure7 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure8 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure9 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure10 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure11 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Measure12 = RecordReader.ReadSingle(fileNo, recordPos)
                                        .Text2 = Native.TrimEdges(RecordReader.ReadText(fileNo, 8, recordPos, True))
                                    End With
                                Next
                            Next
                            ' Side 1 uses the same index ranges and the same record layout as side
                            ' 0; only the record number from GetRecordNumber differs.
                            side = 1
                            For col = 1 To ProjectState.GridSizeY + 1
                                For row = 1 To ProjectState.GridSizeX + 1
                                    recordPos2 = (RecordReader.GetRecordNumber(row, col, layer, side) - 1L) * 96L + 1L
                                    With ProjectState.TokenGrid(row, col, layer, side)
                                        .Text1 = Native.TrimEdges(RecordReader.ReadText(fileNo, 32, recordPos2, True))
                                        .Count1 = RecordReader.ReadInt32(fileNo, recordPos2)
                                        .Count2 = RecordReader.ReadInt32(fileNo, recordPos2)
                                        .Count3 = RecordReader.ReadInt32(fileNo, recordPos2)
                                        .Count4 = RecordReader.ReadInt32(fileNo, recordPos2)
                                        .Measure1 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure2 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure3 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure4 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure5 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure6 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure7 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure8 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure9 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure10 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure11 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Measure12 = RecordReader.ReadSingle(fileNo, recordPos2)
                                        .Text2 = Native.TrimEdges(RecordReader.ReadText(fileNo, 8, recordPos2, True))
                                    End With
                                Next
                            Next
                        Next
                    End If
                    ' result becomes True only if no exception was thrown while opening or
                    ' reading.
                    result = True
                Catch ex As Exception
                    hasError = True
                Finally
                    ' The Finally block closes the file whether the reads completed or threw.
                    If fileNo > 0 Then
                        FileClose(fileNo)
                    End If
                End Try
                ' ValidatePath runs after a failure or a missing file too, but not when the path
                ' is empty.
                PathBuilder.ValidatePath(StringTable.GetText065())
            End If
            Return result
        End Function

    End Class

End Namespace
