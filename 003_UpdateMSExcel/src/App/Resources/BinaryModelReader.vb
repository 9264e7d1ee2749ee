' Loads fixed-length binary record files into grids held on ProjectState. Tile, surface and height
' blocks each use a main file of 64-byte cell records plus an optional companion file. Sector
' blocks use one file of 96-byte records, and route records use a per-layer header table followed
' by 64-byte records. Each loader sizes its arrays from ProjectState.GridColumns, GridRows and
' GridLayers, so those must be set before any loader runs. File names come from StringTable
' through PathBuilder.BuildPath, and cell positions come from RecordReader.CellIndex. Each loader
' closes what it opened and then calls PathBuilder.ValidatePath on the same name texts.
Option Strict Off
Option Explicit On

Namespace App.Resources
Partial Public Class BinaryModelReader

    Private Shared _loadCount As Integer

    ''' <summary>
    ''' Rebuilds TileGrid from the main tile file and TileGridAlt from its companion file. It
    ''' returns False only when the built main path is empty or a read throws. A main file that is
    ''' not on disk still yields True, with both grids freshly cleared by the ReDim. A missing
    ''' companion file leaves TileGridAlt at default values.
    ''' </summary>
    Public Shared Function LoadTileBlocks() As Boolean
        Dim result As Boolean = False
        Dim hadError As Boolean

        Dim extraPath As String
        Dim mainPath As String = ""
        extraPath = ""

        Dim mainFile As Integer = 0
        Dim extraFile As Integer = 0

        hadError = False

        ' The grids are reset before the path check, so even a False result leaves them emptied at
        ' the new size. Bounds run 0..GridColumns+1, 0..GridRows+1 and 0..GridLayers, but the
        ' loops below start every index at 1, so row, column and layer 0 keep default values.
        ReDim ProjectState.TileGrid(ProjectState.GridColumns + 1, ProjectState.GridRows + 1, ProjectState.GridLayers)
        ReDim ProjectState.TileGridAlt(ProjectState.GridColumns + 1, ProjectState.GridRows + 1, ProjectState.GridLayers)

        ' These built paths are used only for opening. ValidatePath further down is given the raw
        ' StringTable texts instead.
        mainPath = PathBuilder.BuildPath(StringTable.GetText082())
        extraPath = PathBuilder.BuildPath(StringTable.GetText083())

        ' An empty built path skips opening, reading and ValidatePath, and result stays False.
        If mainPath <> "" Then

            Try

                ' Dir returns an empty string when no normal file matches. In that case mainFile
                ' stays 0, no reading happens, and the Finally block's test also sees 0 and skips
                ' closing.
                If Dir(mainPath, FileAttribute.Normal) <> "" Then
                    mainFile = FreeFile()
                    FileOpen(mainFile, mainPath, OpenMode.Binary)
                End If

                ' The companion file is opened whether or not the main one was found. It is read
                ' only inside the main loop, so it goes unused when the main file is absent.
                If Dir(extraPath, FileAttribute.Normal) <> "" Then
                    extraFile = FreeFile()
                    FileOpen(extraFile, extraPath, OpenMode.Binary)
                End If

                If mainFile > 0 Then

                    ' Every cell is read layer by layer, including the extra row GridRows+1 and
                    ' the extra column GridColumns+1.
                    For layer As Integer = 1 To ProjectState.GridLayers
                        For row As Integer = 1 To ProjectState.GridRows + 1
                            For col As Integer = 1 To ProjectState.GridColumns + 1

                                ' Binary-mode positions are 1-based, so a cell's record starts at
                                ' (CellIndex-1)*64+1; a CellIndex of 3 gives byte 129. The same
                                ' mainPos is handed to every read of this record, so these calls
                                ' must stay in this order to match the field order in the file.
                                Dim mainPos As Long = (RecordReader.CellIndex(col, row, layer) - 1L) * 64L + 1L
                                ' Text fields have fixed widths here (32, 1, 1 and 8 characters)
                                ' and each passes through Native.TrimEdges after reading.
                                ProjectState.TileGrid(col, row, layer).Text1 = Native.TrimEdges(RecordReader.ReadText(mainFile, 32, mainPos, True))
                                ProjectState.TileGrid(col, row, layer).Text2 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, mainPos, True))
                                ProjectState.TileGrid(col, row, layer).Measure1 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.TileGrid(col, row, layer).Measure2 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.TileGrid(col, row, layer).Measure3 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.TileGrid(col, row, layer).Text3 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, mainPos, True))
                                ProjectState.TileGrid(col, row, layer).Measure4 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.TileGrid(col, row, layer).Count1 = RecordReader.ReadInteger(mainFile, mainPos)
                                ProjectState.TileGrid(col, row, layer).Measure5 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.TileGrid(col, row, layer).Text4 = Native.TrimEdges(RecordReader.ReadText(mainFile, 8, mainPos, True))

                                ' Companion records are 32 bytes wide and use the same CellIndex,
                                ' so both files must share one cell numbering. A CellIndex of 3
                                ' starts at byte 65 here.
                                If extraFile > 0 Then
                                    Dim extraPos As Long = (RecordReader.CellIndex(col, row, layer) - 1L) * 32L + 1L

                                    ProjectState.TileGridAlt(col, row, layer).Count1 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Count2 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Count3 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Count4 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Text1 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.TileGridAlt(col, row, layer).Count5 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Count6 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Text2 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.TileGridAlt(col, row, layer).Count7 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Count8 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Text3 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.TileGridAlt(col, row, layer).Count9 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Count10 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Text4 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.TileGridAlt(col, row, layer).Count11 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Count12 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.TileGridAlt(col, row, layer).Text5 = Native.TrimEdges(RecordReader.ReadText(extraFile, 4, extraPos, True))
                                End If
                            Next
                        Next
                    Next

                End If

                ' Reached when the main file was read in full or was not on disk at all.
                result = True

            Catch ex As Exception

                hadError = True

            Finally

                ' Runs after success and after an exception, so a failed read does not leave a
                ' file number open. The >0 tests skip files that were never opened.
                If mainFile > 0 Then FileClose(mainFile)
                If extraFile > 0 Then FileClose(extraFile)

            End Try

            ' Called after the Try whether or not reading succeeded, with the same StringTable
            ' texts that named the two files.
            PathBuilder.ValidatePath(StringTable.GetText082())
            PathBuilder.ValidatePath(StringTable.GetText083())

        End If

        ' True means the read finished or there was no main file to read. It does not say whether
        ' data was found.
        Return result
    End Function

    ''' <summary>
    ''' Follows the same flow as LoadTileBlocks but fills SurfaceGrid and SurfaceGridAlt. It uses
    ''' the surface name texts and a different field layout in each record.
    ''' </summary>
    Public Shared Function LoadSurfaceBlocks() As Boolean
        Dim result As Boolean = False
        Dim hadError As Boolean

        Dim mainPath As String = ""
        Dim extraPath As String = ""
        Dim mainFile As Integer = 0
        Dim extraFile As Integer = 0

        hadError = False

        ' Both surface grids are reset before the path is checked, so callers always get grids of
        ' the current size, filled or not.
        ReDim ProjectState.SurfaceGrid(ProjectState.GridColumns + 1, ProjectState.GridRows + 1, ProjectState.GridLayers)
        ReDim ProjectState.SurfaceGridAlt(ProjectState.GridColumns + 1, ProjectState.GridRows + 1, ProjectState.GridLayers)

        mainPath = PathBuilder.BuildPath(StringTable.GetText080())
        extraPath = PathBuilder.BuildPath(StringTable.GetText081())

        If mainPath <> "" Then

            Try

                ' An absent main file leaves mainFile at 0, and the method then returns True with
                ' empty grids.
                If Dir(mainPath, FileAttribute.Normal) <> "" Then
                    mainFile = FreeFile()
                    FileOpen(mainFile, mainPath, OpenMode.Binary)
                End If

                If Dir(extraPath, FileAttribute.Normal) <> "" Then
                    extraFile = FreeFile()
                    FileOpen(extraFile, extraPath, OpenMode.Binary)
                End If

                If mainFile > 0 Then

                    For layer As Integer = 1 To ProjectState.GridLayers
                        For row As Integer = 1 To ProjectState.GridRows + 1
                            For col As Integer = 1 To ProjectState.GridColumns + 1

                                ' Main records are 64 bytes wide, so a CellIndex of 10 starts at
                                ' (10-1)*64+1 = 577.
                                Dim mainPos As Long = (RecordReader.CellIndex(col, row, layer) - 1L) * 64L + 1L
                                ' In this record the text fields are 32, 1, 1 and 6 characters
                                ' wide, with six numbers interleaved among them in this exact
                                ' order.
                                With ProjectState.SurfaceGrid(col, row, layer)
                                    .Text1 = Native.TrimEdges(RecordReader.ReadText(mainFile, 32, mainPos, True))
                                    .Measure1 = RecordReader.ReadNumber(mainFile, mainPos)
                                    .Measure2 = RecordReader.ReadNumber(mainFile, mainPos)
                                    .Text2 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, mainPos, True))
                                    .Measure3 = RecordReader.ReadNumber(mainFile, mainPos)
                                    .Text3 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, mainPos, True))
                                    .Measure4 = RecordReader.ReadNumber(mainFile, mainPos)
                                    .Measure5 = RecordReader.ReadNumber(mainFile, mainPos)
                                    .Measure6 = RecordReader.ReadNumber(mainFile, mainPos)
                                    .Text4 = Native.TrimEdges(RecordReader.ReadText(mainFile, 6, mainPos, True))
                                End With

                                If extraFile > 0 Then

                                    ' Surface companion records are only 8 bytes wide. A CellIndex
                                    ' of 10 starts at (10-1)*8+1 = 73.
                                    Dim extraPos As Long = (RecordReader.CellIndex(col, row, layer) - 1L) * 8L + 1L
                                    ' Holds one number between single-character texts. The read
                                    ' order here must match the companion layout.
                                    With ProjectState.SurfaceGridAlt(col, row, layer)
                                        .Text1 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                        .Measure1 = RecordReader.ReadNumber(extraFile, extraPos)
                                        .Text2 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                        .Text3 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                        .Text4 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    End With

                                End If

                            Next
                        Next
                    Next

                End If

                ' Reached when reading finished or when there was no main file to read.
                result = True

            Catch ex As Exception

                hadError = True

            Finally

                ' Closing happens here for both outcomes. Only handles that were actually opened
                ' are closed.
                If mainFile > 0 Then FileClose(mainFile)
                If extraFile > 0 Then FileClose(extraFile)

            End Try

            ' Validation is given the raw name texts and runs whether or not the Try succeeded.
            PathBuilder.ValidatePath(StringTable.GetText080())
            PathBuilder.ValidatePath(StringTable.GetText081())

        End If

        Return result
    End Function

    ''' <summary>
    ''' Follows the same flow for PolyCellGrid and PolyCellGridAlt, reading the height name texts.
    ''' Its companion layout adds a thirteenth count and ends in a two-character text.
    ''' </summary>
    Public Shared Function LoadHeightBlocks() As Boolean
        Dim result As Boolean = False
        Dim hadError As Boolean

        Dim extraPath As String
        Dim mainPath As String = ""
        extraPath = ""

        Dim mainFile As Integer = 0
        Dim extraFile As Integer = 0

        hadError = False

        ' Reset before the path check, so a False result or a missing file still leaves both grids
        ' empty at the current size.
        ReDim ProjectState.PolyCellGrid(ProjectState.GridColumns + 1, ProjectState.GridRows + 1, ProjectState.GridLayers)
        ReDim ProjectState.PolyCellGridAlt(ProjectState.GridColumns + 1, ProjectState.GridRows + 1, ProjectState.GridLayers)

        mainPath = PathBuilder.BuildPath(StringTable.GetText078())
        extraPath = PathBuilder.BuildPath(StringTable.GetText079())

        If mainPath <> "" Then

            Try

                If Dir(mainPath, FileAttribute.Normal) <> "" Then
                    mainFile = FreeFile()
                    FileOpen(mainFile, mainPath, OpenMode.Binary)
                End If

                If Dir(extraPath, FileAttribute.Normal) <> "" Then
                    extraFile = FreeFile()
                    FileOpen(extraFile, extraPath, OpenMode.Binary)
                End If

                If mainFile > 0 Then

                    For layer As Integer = 1 To ProjectState.GridLayers
                        For row As Integer = 1 To ProjectState.GridRows + 1
                            For col As Integer = 1 To ProjectState.GridColumns + 1

                                ' Same 64-byte main record spacing as the other block files; a
                                ' CellIndex of 2 starts at byte 65.
                                Dim mainPos As Long = (RecordReader.CellIndex(col, row, layer) - 1L) * 64L + 1L
                                ProjectState.PolyCellGrid(col, row, layer).Text1 = Native.TrimEdges(RecordReader.ReadText(mainFile, 32, mainPos, True))
                                ProjectState.PolyCellGrid(col, row, layer).Text2 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, mainPos, True))
                                ProjectState.PolyCellGrid(col, row, layer).Measure1 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.PolyCellGrid(col, row, layer).Measure2 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.PolyCellGrid(col, row, layer).Measure3 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.PolyCellGrid(col, row, layer).Measure4 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.PolyCellGrid(col, row, layer).Text3 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, mainPos, True))
                                ' Text4 is two characters wide, unlike the single-character texts
                                ' around it, and Text5 at the end is eight.
                                ProjectState.PolyCellGrid(col, row, layer).Text4 = Native.TrimEdges(RecordReader.ReadText(mainFile, 2, mainPos, True))
                                ProjectState.PolyCellGrid(col, row, layer).Measure5 = RecordReader.ReadNumber(mainFile, mainPos)
                                ProjectState.PolyCellGrid(col, row, layer).Text5 = Native.TrimEdges(RecordReader.ReadText(mainFile, 8, mainPos, True))

                                If extraFile > 0 Then
                                    ' Companion records are 32 bytes wide, addressed by the same
                                    ' CellIndex as the main file.
                                    Dim extraPos As Long = (RecordReader.CellIndex(col, row, layer) - 1L) * 32L + 1L
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count1 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count2 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count3 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count4 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Text1 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count5 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count6 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Text2 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count7 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count8 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Text3 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count9 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count10 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Text4 = Native.TrimEdges(RecordReader.ReadText(extraFile, 1, extraPos, True))
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count11 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count12 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Count13 = RecordReader.ReadInteger(extraFile, extraPos)
                                    ProjectState.PolyCellGridAlt(col, row, layer).Text5 = Native.TrimEdges(RecordReader.ReadText(extraFile, 2, extraPos, True))
                                    ' A Count13 read as 8224 is stored as 0, so callers see zero
                                    ' rather than that raw value. All other counts are kept as
                                    ' read.
                                    If ProjectState.PolyCellGridAlt(col, row, layer).Count13 = 8224 Then ProjectState.PolyCellGridAlt(col, row, layer).Count13 = 0
                                End If

                            Next
                        Next
                    Next

                End If

                ' Also set when the main file was not on disk, so True does not mean data was
                ' loaded.
                result = True

            Catch ex As Exception

                hadError = True

            Finally

                ' Each file is closed only if its number was set, for both the normal and the
                ' exception path.
                If mainFile > 0 Then FileClose(mainFile)
                If extraFile > 0 Then FileClose(extraFile)

            End Try

            ' Validation uses the raw height name texts and runs after any outcome of the Try.
            PathBuilder.ValidatePath(StringTable.GetText078())
            PathBuilder.ValidatePath(StringTable.GetText079())

        End If

        Return result
    End Function

    ''' <summary>
    ''' Loads SectorGrid, a two-dimensional grid with one 96-byte record per column and row, from a
    ''' single file with no companion. Unlike the other grid loaders, SectorGrid is sized to the
    ''' full grid only when the file is opened. The result is still True when the file is not on
    ''' disk.
    ''' </summary>
    Public Shared Function LoadSectorBlocks() As Boolean
        Dim layer As Integer
        Dim result As Boolean = False
        Dim hadError As Boolean

        Dim mainPath As String = ""
        Dim mainFile As Integer = 0

        hadError = False

        ' Cleared to a single element before the path check, so an empty path or a missing file
        ' leaves SectorGrid at bounds (0,0).
        ReDim ProjectState.SectorGrid(0, 0)

        mainPath = PathBuilder.BuildPath(StringTable.GetText077())

        If mainPath <> "" Then

            Try

                If Dir(mainPath, FileAttribute.Normal) <> "" Then
                    mainFile = FreeFile()
                    FileOpen(mainFile, mainPath, OpenMode.Binary)
                End If

                If mainFile > 0 Then

                    ' Sized here, after the file is open, so the full bounds only appear when
                    ' sector data was actually read.
                    ReDim ProjectState.SectorGrid(ProjectState.GridColumns + 1, ProjectState.GridRows + 1)

                    For row As Integer = 1 To ProjectState.GridRows + 1
                        For col As Integer = 1 To ProjectState.GridColumns + 1

                            ' layer is declared but never assigned in this method, so CellIndex
                            ' always receives 0 for it. Records are 96 bytes wide, so a CellIndex
                            ' of 4 starts at (4-1)*96+1 = 289.
                            Dim mainPos As Long = (RecordReader.CellIndex(col, row, layer) - 1L) * 96L + 1L
                            ProjectState.SectorGrid(col, row).Text1 = Native.TrimEdges(RecordReader.ReadText(mainFile, 32, mainPos, True))
                            ProjectState.SectorGrid(col, row).Text2 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, mainPos, True))
                            ProjectState.SectorGrid(col, row).Measure1 = RecordReader.ReadNumber(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Measure2 = RecordReader.ReadNumber(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Measure3 = RecordReader.ReadNumber(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count1 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Measure4 = RecordReader.ReadNumber(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Measure5 = RecordReader.ReadNumber(mainFile, mainPos)
                            ' Text3 is nine characters wide. Ten integers follow in order from
                            ' Count2 to Count11, and then an eight-character text.
                            ProjectState.SectorGrid(col, row).Text3 = Native.TrimEdges(RecordReader.ReadText(mainFile, 9, mainPos, True))
                            ProjectState.SectorGrid(col, row).Count2 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count3 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count4 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count5 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count6 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count7 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count8 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count9 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count10 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Count11 = RecordReader.ReadInteger(mainFile, mainPos)
                            ProjectState.SectorGrid(col, row).Text4 = Native.TrimEdges(RecordReader.ReadText(mainFile, 8, mainPos, True))

                            ' Five counts treat 0 as unset and fall back to
                            ' ProjectState.PolyModel.DefaultLevel, so that value must already be
                            ' in place when this loader runs. A stored nonzero value is kept as it
                            ' is.
                            If ProjectState.SectorGrid(col, row).Count10 = 0 Then ProjectState.SectorGrid(col, row).Count10 = ProjectState.PolyModel.DefaultLevel
                            If ProjectState.SectorGrid(col, row).Count8 = 0 Then ProjectState.SectorGrid(col, row).Count8 = ProjectState.PolyModel.DefaultLevel
                            If ProjectState.SectorGrid(col, row).Count7 = 0 Then ProjectState.SectorGrid(col, row).Count7 = ProjectState.PolyModel.DefaultLevel
                            If ProjectState.SectorGrid(col, row).Count9 = 0 Then ProjectState.SectorGrid(col, row).Count9 = ProjectState.PolyModel.DefaultLevel
                            If ProjectState.SectorGrid(col, row).Count11 = 0 Then ProjectState.SectorGrid(col, row).Count11 = ProjectState.PolyModel.DefaultLevel

                        Next
                    Next

                End If

                ' Also reached when the file was absent, in which case SectorGrid stays at (0,0).
                result = True

            Catch ex As Exception

                hadError = True

            Finally

                ' There is only one file here, so only mainFile needs closing.
                If mainFile > 0 Then FileClose(mainFile)

            End Try

            ' Validation is given the raw sector name text after any outcome.
            PathBuilder.ValidatePath(StringTable.GetText077())

        End If

        Return result
    End Function

    ''' <summary>
    ''' Loads RouteGrid from a file that starts with one six-byte header entry per layer, 0 through
    ''' GridLayers, holding that layer's record count and starting record number. The 64-byte route
    ''' records begin at byte 513. PolyIndexList keeps each layer's count, which tells callers how
    ''' many RouteGrid entries per layer are filled.
    ''' </summary>
    Public Shared Function LoadRouteRecords() As Boolean
        Dim gauge As Catalog.Gauge
        Dim result As Boolean = False
        Dim hadError As Boolean

        Dim mainPath As String = ""
        Dim mainFile As Integer = 0

        hadError = False

        ' routeIndex first tracks the largest per-layer count. It starts at 1 so RouteGrid always
        ' has at least one route slot, and it is later reused as the inner loop counter.
        Dim routeIndex As Integer = 1

        ' These first sizes are what callers see if the path is empty or the file is absent.
        ReDim ProjectState.RouteGrid(ProjectState.GridLayers, routeIndex)
        ReDim ProjectState.PolyIndexList(ProjectState.GridLayers)

        ' Each layer's starting record number from the header is held here until the second pass.
        Dim offsets(ProjectState.GridLayers) As Long

        mainPath = PathBuilder.BuildPath(StringTable.GetText076())

        If mainPath <> "" Then

            Try

                If Dir(mainPath, FileAttribute.Normal) <> "" Then
                    mainFile = FreeFile()
                    FileOpen(mainFile, mainPath, OpenMode.Binary)
                End If

                If mainFile > 0 Then

                    Dim layer As Integer
                    Dim headerPos As Long
                    Dim recordPos As Long

                    ' Unlike the grid loaders, this loop includes layer 0.
                    For layer = 0 To ProjectState.GridLayers
                        ' Header entries are six bytes each, so layer 2's entry starts at byte 13.
                        ' The count is read first, then the raw start value, from the same
                        ' position.
                        headerPos = layer * 6L + 1L
                        gauge.Count1 = RecordReader.ReadInteger(mainFile, headerPos)
                        ' Val reads the leading numeric part of the raw value and yields 0 when
                        ' there is none. CLng then turns it into a whole record number.
                        gauge.Stamp = CLng(Val(RecordReader.ReadRaw(mainFile, headerPos)))

                        ProjectState.PolyIndexList(layer) = gauge.Count1
                        offsets(layer) = gauge.Stamp
                        ' After this pass, routeIndex holds the largest count over all layers, or
                        ' 1 if no count is higher.
                        If routeIndex < ProjectState.PolyIndexList(layer) Then routeIndex = ProjectState.PolyIndexList(layer)
                    Next

                    ' The second dimension now fits the largest count. The first runs to
                    ' GridLayers+1, one past the last layer filled below.
                    ReDim ProjectState.RouteGrid(ProjectState.GridLayers + 1, routeIndex)

                    For layer = 0 To ProjectState.GridLayers
                        ' A layer whose count is 0 or negative reads no records.
                        For routeIndex = 1 To ProjectState.PolyIndexList(layer)
                            ' Records start after a 512-byte header area, and the stored start
                            ' number is 1-based. With offset 5 and routeIndex 3 the record starts
                            ' at 512 + (5+3-2)*64 + 1 = 897; offset 1 with routeIndex 1 gives byte
                            ' 513.
                            recordPos = 512L + (offsets(layer) + routeIndex - 2L) * 64L + 1L
                            ProjectState.RouteGrid(layer, routeIndex).Text1 = Native.TrimEdges(RecordReader.ReadText(mainFile, 32, recordPos, True))
                            ProjectState.RouteGrid(layer, routeIndex).Count1 = RecordReader.ReadInteger(mainFile, recordPos)
                            ProjectState.RouteGrid(layer, routeIndex).Count2 = RecordReader.ReadInteger(mainFile, recordPos)
                            ProjectState.RouteGrid(layer, routeIndex).Measure1 = RecordReader.ReadNumber(mainFile, recordPos)
                            ProjectState.RouteGrid(layer, routeIndex).Measure2 = RecordReader.ReadNumber(mainFile, recordPos)
                            ProjectState.RouteGrid(layer, routeIndex).Measure3 = RecordReader.ReadNumber(mainFile, recordPos)
                            ProjectState.RouteGrid(layer, routeIndex).Text2 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, recordPos, True))
                            ProjectState.RouteGrid(layer, routeIndex).Text3 = Native.TrimEdges(RecordReader.ReadText(mainFile, 1, recordPos, True))
                            ' Each record is read in order as a 32-character text, two integers,
                            ' three numbers, and then texts of 1, 1 and 14 characters.
                            ProjectState.RouteGrid(layer, routeIndex).Text4 = Native.TrimEdges(RecordReader.ReadText(mainFile, 14, recordPos, True))
                        Next
                    Next

                End If

                ' Also reached when the route file is not on disk, leaving the preliminary sizes
                ' in place.
                result = True

            Catch ex As Exception

                hadError = True

            Finally

                ' The route file is closed only if it was opened, for success and failure alike.
                If mainFile > 0 Then FileClose(mainFile)

            End Try

            ' Validation uses the raw route name text and runs after any outcome of the Try.
            PathBuilder.ValidatePath(StringTable.GetText076())

        End If

        ' False only when the built path was empty or reading threw an exception.
        Return result
    End Function

End Class
End Namespace
