' Turns joint entries into section records and three-cell layouts. LoadRecord resolves a joint's
' span or bay into ProjectState.CurrentSpan, copies a section record from one of four tables into
' CurrentRecord, fills defaults and a tag label, and files the record in Cache by level and mark
' name. ApplyGeometry shifts the joint's ends by the project origin, may move them onto cached
' segment points, and spreads CurrentRecord's measures over three Cell entries before writing them
' back. It reads CurrentSpan and CurrentRecord, so these must hold the same joint's values when it
' runs. TryAddCandidate checks area and zone sources against the occupancy map before loading a
' record from four other tables.
Namespace App.Resources
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub ReserveSlot(ByVal column As Integer, ByVal row As Integer, ByVal level As Integer, ByVal direction As Integer, ByRef slotIndex As Integer, ByVal exclusive As Boolean)
    End Sub


    Private Sub ApplyBlockOptions(ByVal profile As Records.Profile, ByVal column As Integer, ByVal row As Integer, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal level As Integer, ByVal enabled As Boolean, Optional ByVal mode As Integer = 0)

    End Sub


    ''' <summary>
    ''' Gives the two end points of a joint's first segment, shifted by the project origin, and an
    ''' angle. With PointMode -1 the segment holds two explicit points and the angle is 0. Otherwise
    ''' the segment must hold at least eight points: the start is the mean of points 1 to 4 and the
    ''' end is the mean of points 5 to 8.
    ''' </summary>
    Private Sub ComputeAverageCoordinates(ByVal index As Integer, ByRef startX As Double, ByRef endX As Double, ByRef startY As Double, ByRef endY As Double, ByRef startZ As Double, ByRef endZ As Double, ByRef angle As Double)

        ' PointMode -1 takes points 1 and 2 directly as start and end. Any other value uses the
        ' averaged eight-point form below.
        If (JointArray(index).Segments(1).PointMode = -1) Then
            startX = JointArray(index).Segments(1).Points(1).X
            startY = JointArray(index).Segments(1).Points(1).Y
            startZ = JointArray(index).Segments(1).Points(1).Z
            endX = JointArray(index).Segments(1).Points(2).X
            endY = JointArray(index).Segments(1).Points(2).Y
            endZ = JointArray(index).Segments(1).Points(2).Z
            angle = 0.0
        Else
            Dim point As Integer = 0
            startX = 0.0
            startY = 0.0
            startZ = 0.0

            ' Sums points 1 to 4 and divides by 4. For example, X values 0, 100, 100 and 0 give
            ' startX = 200 / 4 = 50.
            For point = 1 To 4 Step 1
                startX = startX + JointArray(index).Segments(1).Points(point).X
                startY = startY + JointArray(index).Segments(1).Points(point).Y
                startZ = startZ + JointArray(index).Segments(1).Points(point).Z
            Next point

            startX /= 4.0
            startY /= 4.0
            startZ /= 4.0

            endX = 0.0
            endY = 0.0
            endZ = 0.0

            ' Points 5 to 8 are averaged the same way to give the end point.
            For point = 5 To 8 Step 1
                endX = endX + JointArray(index).Segments(1).Points(point).X
                endY = endY + JointArray(index).Segments(1).Points(point).Y
                endZ = endZ + JointArray(index).Segments(1).Points(point).Z
            Next point

            endX /= 4.0
            endY /= 4.0
            endZ /= 4.0
            ' The angle comes only from points 1 and 2 in plan (X and Y), not from the averaged
            ' ends, so Z has no effect on it.
            angle = Geometry.PlanAngle(JointArray(index).Segments(1).Points(1).X, JointArray(index).Segments(1).Points(1).Y, JointArray(index).Segments(1).Points(2).X, JointArray(index).Segments(1).Points(2).Y)
        End If

        ' AppSettings.OriginX, OriginY and OriginZ pass through UnitConverter.FeetToMillimeters
        ' before they are added. Both branches get the same shift, so the offset is applied
        ' exactly once per call.
        startX = startX + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
        startY = startY + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
        startZ = startZ + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        endX = endX + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
        endY = endY + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
        endZ = endZ + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
    End Sub

    ''' <summary>
    ''' Returns True once a section record has been loaded into CurrentRecord and cached. It returns
    ''' False only when the trimmed section kind matches none of the four table strings. By then
    ''' CurrentSpan, or CurrentBay and the copied span fields, have already been updated for this
    ''' joint.
    ''' </summary>
    Private Function LoadRecord(ByRef index As Integer, ByVal force As Boolean) As Boolean

        Dim factor As Double
        Dim length As Double
        Dim sourceId As Long
        Dim endX As Double
        Dim endY As Double
        Dim endZ As Double
        Dim markName As String
        Dim grade As Integer
        Dim sourceKind As String
        Dim sourceIndex As Integer
        Dim direction As Integer
        Dim bayIndex As Integer
        Dim column As Integer
        Dim row As Integer
        Dim level As Integer
        Dim elementCode As Integer
        Dim result As Boolean = False
        Dim segmentCount As Integer
        Dim levelName As String = ""
        Dim i As Integer

        elementCode = ProjectState.JointArray(index).ElementCode
        segmentCount = ProjectState.JointArray(index).SegmentCount
        sourceId = ProjectState.JointArray(index).SourceId
        sourceKind = ProjectState.JointArray(index).SourceKind
        sourceIndex = ProjectState.JointArray(index).SourceIndex
        Dim sectionKind As String = ProjectState.JointArray(index).SectionKind
        Dim sectionIndex As Integer = ProjectState.JointArray(index).SectionIndex
        factor = ProjectState.JointArray(index).Factor
        grade = ProjectState.JointArray(index).Grade
        markName = ProjectState.JointArray(index).MarkName
        length = ProjectState.JointArray(index).Length
        Dim startX As Double = ProjectState.JointArray(index).StartX
        Dim startY As Double = ProjectState.JointArray(index).StartY
        Dim startZ As Double = ProjectState.JointArray(index).StartZ
        endX = ProjectState.JointArray(index).EndX
        endY = ProjectState.JointArray(index).EndY
        endZ = ProjectState.JointArray(index).EndZ
        column = 0
        row = 0
        level = 0
        direction = 0
        bayIndex = 0


        ' Only a sourceKind equal to the DecodeAt3478Len12 string counts as a span.
        ' DecodeSpanIndex unpacks sourceIndex into grid column, row, level and direction, and
        ' these four values index the Spans and SpanDetails arrays.
        If sourceKind = StringTable.DecodeAt3478Len12() Then
            IndexHelper.DecodeSpanIndex(sourceIndex, column, row, level, direction)
            ProjectState.CurrentSpan = ProjectState.Spans(column, row, level, direction)
            ProjectState.CurrentSpanDetail = ProjectState.SpanDetails(column, row, level, direction)
        Else
            ' DecodeBayIndex sets only level and bayIndex. On this path column, row and direction
            ' stay 0, so Count3 is set to 0 further down.
            IndexHelper.DecodeBayIndex(sourceKind, sourceIndex, level, bayIndex)
            ProjectState.CurrentBay = ProjectState.Bays(level, bayIndex)
            ' The bay path copies only the grid ends and end scales into CurrentSpan, and clears
            ' Camber, which ApplyGeometry reads. Its other fields keep whatever the previous span
            ' left there.
            ProjectState.CurrentSpan.Id = ProjectState.CurrentBay.Id
            ProjectState.CurrentSpan.Camber = 0.0
            ProjectState.CurrentSpan.StartColumn = ProjectState.CurrentBay.StartColumn
            ProjectState.CurrentSpan.StartRow = ProjectState.CurrentBay.StartRow
            ProjectState.CurrentSpan.EndColumn = ProjectState.CurrentBay.EndColumn
            ProjectState.CurrentSpan.EndRow = ProjectState.CurrentBay.EndRow
            ProjectState.CurrentSpan.StartScale = ProjectState.CurrentBay.StartScale
            ProjectState.CurrentSpan.EndScale = ProjectState.CurrentBay.EndScale
        End If


        ' Spaces are trimmed from the section kind before matching. Each of the four kinds selects
        ' its own section table by sectionIndex and writes its own string into
        ' AppSettings.LastError. Any other kind jumps to Done and returns False before
        ' CurrentRecord or the caches are touched.
        Select Case Native.TrimEdges(sectionKind)
            Case StringTable.DecodeAt18190Len12()
                ProjectState.CurrentRecord = ProjectState.SectionTable1(sectionIndex)
                AppSettings.LastError = StringTable.DecodeAt3478Len6()
            Case StringTable.DecodeAt18056Len12()
                ProjectState.CurrentRecord = ProjectState.SectionTable2(sectionIndex)
                AppSettings.LastError = StringTable.DecodeAt9076Len6()
            Case StringTable.DecodeAt17824Len12()
                ProjectState.CurrentRecord = ProjectState.SectionTable3(sectionIndex)
                AppSettings.LastError = StringTable.DecodeAt9012Len6()
            Case StringTable.DecodeAt17514Len12()
                ProjectState.CurrentRecord = ProjectState.SectionTable4(sectionIndex)
                AppSettings.LastError = StringTable.DecodeAt7808Len6()


            Case Else
                GoTo Done
        End Select
        ' A zero in Measure1 to Measure6 is replaced with 9999. This means that in ApplyGeometry a
        ' record with none of these values set has all three pairs equal and falls into the
        ' single-cell case. Measure7 and Measure8 are not defaulted here, because ApplyGeometry
        ' derives them from the span length.
        If ProjectState.CurrentRecord.Measure3 = 0.0! Then ProjectState.CurrentRecord.Measure3 = 9999.0!
        If ProjectState.CurrentRecord.Measure4 = 0.0! Then ProjectState.CurrentRecord.Measure4 = 9999.0!
        If ProjectState.CurrentRecord.Measure1 = 0.0! Then ProjectState.CurrentRecord.Measure1 = 9999.0!
        If ProjectState.CurrentRecord.Measure2 = 0.0! Then ProjectState.CurrentRecord.Measure2 = 9999.0!
        If ProjectState.CurrentRecord.Measure5 = 0.0! Then ProjectState.CurrentRecord.Measure5 = 9999.0!
        If ProjectState.CurrentRecord.Measure6 = 0.0! Then ProjectState.CurrentRecord.Measure6 = 9999.0!
        ' The level comes from the span or bay decode above, so the bay path also names its level
        ' through DetailModel.LevelNames.
        levelName = ProjectState.DetailModel.LevelNames(level)

        ' Count3 carries the decoded direction, and Enabled is cleared. TryAddCandidate sets these
        ' to -1 and True, which tells records from the two paths apart.
        ProjectState.CurrentRecord.Count3 = direction
        ProjectState.CurrentRecord.Enabled = False
        Cache.RegisterLevel(levelName, level)
        ' Tags are scanned from index 1, and the first tag whose JointIndex equals this joint sets
        ' Text15 to a prefix string followed by the tag number. With no matching tag, Text15 keeps
        ' the value that came from the section table.
        For i = 1 To UBound(ProjectState.Tags, 1)

            If ProjectState.Tags(i).JointIndex = index Then
                ProjectState.CurrentRecord.Text15 = StringTable.DecodeAt18376Len4() & ProjectState.Tags(i).Number
                Exit For
            End If

        Next i

        ' Text18 is resolved from the joint's LabelKey together with the record's own Text7, so
        ' Text7 must already hold the table's value at this point.
        ProjectState.CurrentRecord.Text17 = MapSymbol(ProjectState.JointArray(index).Symbol)
        ProjectState.CurrentRecord.Text18 = ResolveLabel(ProjectState.JointArray(index).LabelKey, ProjectState.CurrentRecord.Text7)


        ' RecordsByLevel maps level name to mark name to record. The first record stored for a
        ' mark on a level wins, and later joints with the same mark on that level are silently
        ' ignored. A level seen for the first time gets a new inner dictionary that holds this
        ' record.
        If Cache.RecordsByLevel.ContainsKey(levelName) Then
            If Cache.RecordsByLevel(levelName).ContainsKey(markName) = False Then
                Cache.RecordsByLevel(levelName).Add(markName, ProjectState.CurrentRecord)

            End If
        Else
            Dim levelRecords As New Dictionary(Of String, Records.Record)
            levelRecords.Add(markName, ProjectState.CurrentRecord)
            Cache.RecordsByLevel.Add(levelName, levelRecords)

        End If

        ' The second and fourth section kinds skip span marks. For all other kinds, a key is
        ' formatted from the level name and the grid names of CurrentSpan's start and end columns
        ' and rows, and is mapped to the mark name if the key is not already present. On the bay
        ' path these grid fields came from the bay.
        If (Native.TrimEdges(sectionKind) = StringTable.DecodeAt18056Len12() Or Native.TrimEdges(sectionKind) = StringTable.DecodeAt17514Len12()) Then
        Else
            If Cache.SpanMarks.ContainsKey(String.Format(StringTable.DecodeAt12424Len38(), levelName, ProjectState.DetailModel.ColumnNames(ProjectState.CurrentSpan.StartColumn), ProjectState.DetailModel.ColumnNames(ProjectState.CurrentSpan.EndColumn), ProjectState.DetailModel.RowNames(ProjectState.CurrentSpan.StartRow), ProjectState.DetailModel.RowNames(ProjectState.CurrentSpan.EndRow))) = False Then
                Cache.SpanMarks.Add(String.Format(StringTable.DecodeAt12424Len38(), levelName, ProjectState.DetailModel.ColumnNames(ProjectState.CurrentSpan.StartColumn), ProjectState.DetailModel.ColumnNames(ProjectState.CurrentSpan.EndColumn), ProjectState.DetailModel.RowNames(ProjectState.CurrentSpan.StartRow), ProjectState.DetailModel.RowNames(ProjectState.CurrentSpan.EndRow)), markName)
            End If
        End If

        ' Reached only after a table matched, so True always means CurrentRecord holds a section
        ' record for this joint.
        result = True
Done:
        Return result
    End Function

    Private Sub ReserveDetailSlot(ByVal index As Integer, ByVal level As Integer, ByVal isStart As Boolean, ByVal isEnd As Boolean, ByVal startColumn As Integer, ByVal startRow As Integer, ByVal endColumn As Integer, ByVal endRow As Integer)

    End Sub


    Private Sub ReleaseSlot(ByVal index As Integer, ByVal level As Integer, ByVal isStart As Boolean, ByVal isEnd As Boolean)

    End Sub


    ''' <summary>
    ''' Computes the joint's shifted end points, may move them onto cached segment points, and lays
    ''' out cells 1 to 3 from CurrentRecord's measures and CurrentSpan's scales. cells must be
    ''' passed with at least indices 1 through 3, because every path writes them. layoutCode stays
    ''' empty unless the neighbour layout branch near the end runs. That branch also writes the cell
    ''' values back into CurrentRecord.
    ''' </summary>
    Private Sub ApplyGeometry(ByVal index As Integer, ByRef startX As Double, ByRef startY As Double, ByRef startZ As Double, ByRef endX As Double, ByRef endY As Double, ByRef endZ As Double, ByVal level As Integer, ByRef layoutCode As String, ByRef segmentKind As String, Optional ByRef cells() As Cell = Nothing, Optional ByVal swapParts As Boolean = False)
        Dim direction As Integer
        Dim column As Integer
        Dim row As Integer
        Dim spanLevel As Integer
        Dim projX As Double
        Dim projY As Double
        Dim projZ As Double
        layoutCode = ""

        ' The same origin shift as in ComputeAverageCoordinates, applied to the joint's stored
        ' start and end coordinates.
        startX = JointArray(index).StartX + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
        startY = JointArray(index).StartY + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
        startZ = JointArray(index).StartZ + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        endX = JointArray(index).EndX + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
        endY = JointArray(index).EndY + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
        endZ = JointArray(index).EndZ + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        Dim hasPrevious As Boolean
        Dim spanEndColumn As Integer
        Dim spanEndRow As Integer
        Dim endLevel As Integer
        Dim endColumn As Integer
        Dim endRow As Integer
        Dim spanLength As Double
        Dim sourceIndex As Integer = JointArray(index).SourceIndex
        Dim sameColumn As Integer
        Dim i As Integer
        Dim hasLeft As Boolean
        Dim startMatched As Boolean = False
        Dim endMatched As Boolean = False
        Dim hasRight As Boolean
        Dim segmentCount As Integer
        Dim spanStartColumn As Integer
        Dim spanStartRow As Integer
        Dim startLevel As Integer
        Dim startColumn As Integer
        Dim startRow As Integer
        Dim hasNext As Boolean
        Dim tens As Integer
        Dim code As Integer
        Dim family As Integer
        Dim cellIndex As Integer
        Dim segment As Integer
        Dim part As Integer
        Dim share As Double
        ' Snapping to cached segments is skipped for the second and fourth section kinds and for
        ' element code 2302. For those joints the ends stay at their shifted stored positions.
        If (JointArray(index).SectionKind <> StringTable.DecodeAt18056Len12() And JointArray(index).SectionKind <> StringTable.DecodeAt17514Len12() AndAlso JointArray(index).ElementCode <> 2302) Then

            ' Only spanLevel is taken from the decoded index. The grid ends come from CurrentSpan,
            ' which LoadRecord must have set for this same joint.
            IndexHelper.DecodeSpanIndex(sourceIndex, column, row, spanLevel, direction)
            startColumn = ProjectState.CurrentSpan.StartColumn
            startRow = ProjectState.CurrentSpan.StartRow
            endColumn = ProjectState.CurrentSpan.EndColumn
            endRow = ProjectState.CurrentSpan.EndRow
            ' On the first call the cache does not exist yet. It is created with one default entry
            ' and snapping is skipped. Later calls then reach the all-zero test below.
            If IsNothing(_cachedSegments) Then
                ReDim _cachedSegments(0)
                GoTo skip
            End If

            ' A first entry whose extents and scales are all zero is treated as an empty cache,
            ' and no snapping is done.
            If _cachedSegments(0).MinX = 0.0 And _cachedSegments(0).MinY = 0.0 And _cachedSegments(0).MaxX = 0.0 And _cachedSegments(0).MaxY = 0.0 And _cachedSegments(0).ScaleX = 0.0 And _cachedSegments(0).ScaleY = 0.0 Then
                GoTo skip
            End If


            ' To fix the start, a segment at the start grid point one level below (Zoom =
            ' spanLevel - 1) is tried first, using its MaxY and ScaleX pair. The eight-argument
            ' ProjectPoint returns plan coordinates from that pair and the current ends. The
            ' nine-argument overload then fills projZ along the end-to-start line, and the result
            ' replaces the start.
            For i = 0 To UBound(_cachedSegments, 1) Step 1

                If _cachedSegments(i).Left = startColumn And _cachedSegments(i).Top = startRow And _cachedSegments(i).Zoom = spanLevel - 1 Then

                    Geometry.ProjectPoint(_cachedSegments(i).MaxY, _cachedSegments(i).ScaleX, startX, startY, endX, endY, projX, projY)
                    Geometry.ProjectPoint(endX, endY, endZ, startX, startY, startZ, projX, projY, projZ)
                    startX = projX
                    startY = projY
                    startZ = projZ
                    startMatched = True
                    Exit For
                End If

            Next i


            ' Only when no lower-level segment matched does it try a segment at the same level,
            ' using that segment's MinX and MinY pair instead.
            If startMatched = False Then
                For i = 0 To UBound(_cachedSegments, 1) Step 1

                    If _cachedSegments(i).Left = startColumn And _cachedSegments(i).Top = startRow And _cachedSegments(i).Zoom = spanLevel Then
                        Geometry.ProjectPoint(_cachedSegments(i).MinX, _cachedSegments(i).MinY, startX, startY, endX, endY, projX, projY)
                        Geometry.ProjectPoint(endX, endY, endZ, startX, startY, startZ, projX, projY, projZ)
                        startX = projX
                        startY = projY
                        startZ = projZ
                        Exit For
                    End If

                Next i
            End If


            ' The end is fixed the same way, but after the start has been replaced. The end
            ' projections therefore use the new start point, and swapping the order of these two
            ' stages would change the results.
            For i = 0 To UBound(_cachedSegments, 1) Step 1

                If _cachedSegments(i).Left = endColumn And _cachedSegments(i).Top = endRow And _cachedSegments(i).Zoom = spanLevel - 1 Then
                    Geometry.ProjectPoint(_cachedSegments(i).MaxY, _cachedSegments(i).ScaleX, startX, startY, endX, endY, projX, projY)
                    Geometry.ProjectPoint(startX, startY, startZ, endX, endY, endZ, projX, projY, projZ)
                    endX = projX
                    endY = projY
                    endZ = projZ
                    endMatched = True
                    Exit For

                End If

            Next i
            If endMatched = False Then
                For i = 0 To UBound(_cachedSegments, 1) Step 1

                    If _cachedSegments(i).Left = endColumn And _cachedSegments(i).Top = endRow And _cachedSegments(i).Zoom = spanLevel Then
                        Geometry.ProjectPoint(_cachedSegments(i).MinX, _cachedSegments(i).MinY, startX, startY, endX, endY, projX, projY)
                        Geometry.ProjectPoint(startX, startY, startZ, endX, endY, endZ, projX, projY, projZ)
                        endX = projX
                        endY = projY
                        endZ = projZ

                        Exit For
                    End If

                Next i
            End If


skip:
        End If

        ' Before any segment is read, all three cells are hidden and filled. Cell 1 uses Measure3
        ' and Measure4 for both of its pairs and has rotation 0. Cell 2 uses Measure1/2 then
        ' Measure3/4 with rotation Measure7. Cell 3 uses Measure3/4 then Measure5/6 with rotation
        ' Measure8. Measure7 and Measure8 may still be zero at this point, because their
        ' span-based defaults are filled in later.
        cells(1).Angle = ProjectState.CurrentRecord.Measure3
        cells(1).OffsetX = ProjectState.CurrentRecord.Measure4
        cells(1).OffsetY = ProjectState.CurrentRecord.Measure3
        cells(1).ScaleX = ProjectState.CurrentRecord.Measure4
        cells(1).Rotation = 0.0
        cells(1).IsVisible = False
        cells(2).Angle = ProjectState.CurrentRecord.Measure1
        cells(2).OffsetX = ProjectState.CurrentRecord.Measure2
        cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
        cells(2).ScaleX = ProjectState.CurrentRecord.Measure4
        cells(2).Rotation = ProjectState.CurrentRecord.Measure7
        cells(2).IsVisible = False
        cells(3).Angle = ProjectState.CurrentRecord.Measure3
        cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
        cells(3).OffsetY = ProjectState.CurrentRecord.Measure5
        cells(3).ScaleX = ProjectState.CurrentRecord.Measure6
        cells(3).Rotation = ProjectState.CurrentRecord.Measure8
        cells(3).IsVisible = False

        ' Each segment code is split into decimal digits: thousands give family, hundreds give the
        ' cell, and units give the part. For example, 2213 gives family 2, cell 2 and part 3.
        ' Family 2 then moves cell 2 to cell 3, which shows cell 3 with EndScale and Measure3 to
        ' Measure6. segmentKind starts at the default string, and the last segment whose family is
        ' 1 or 2 decides its final value.
        segmentCount = JointArray(index).SegmentCount
        segmentKind = StringTable.DecodeAt32Len2()
        For segment = 1 To segmentCount Step 1
            code = CInt(JointArray(index).Segments(segment).Code)
            family = code \ 1000
            cellIndex = code \ 100 Mod 10
            tens = code \ 10 Mod 10
            part = code Mod 10
            ' With swapParts the cell comes from the part digit instead, with 1 and 2 swapped and
            ' 3 kept. The chosen index must fall within cells, since it is used directly below.
            If (swapParts) Then

                cellIndex = part

                If part = 2 Then
                    cellIndex = 1
                End If

                If part = 1 Then
                    cellIndex = 2
                End If

            End If
            If (family = 1) Then
                segmentKind = StringTable.DecodeAt18Len2()
            ElseIf (family = 2) Then
                segmentKind = StringTable.DecodeAt12Len2()
                If cellIndex = 2 Then
                    cellIndex = 3
                End If
            End If

            ' A joint with a single segment and a non-zero family always uses cell 2. This
            ' overrides the family 2 move to cell 3.
            If (family > 0 And JointArray(index).SegmentCount = 1) Then
                cellIndex = 2
            End If

            cells(cellIndex).IsVisible = True

            ' Only cells 2 and 3 get a ScaleY, taken from the span's start and end scales. Cell
            ' 1's ScaleY is left as passed in.
            Select Case cellIndex
                Case 2
                    cells(cellIndex).ScaleY = ProjectState.CurrentSpan.StartScale
                Case 3
                    cells(cellIndex).ScaleY = ProjectState.CurrentSpan.EndScale
            End Select

            ' The part digit picks the measure set for the chosen cell, with the same pairings as
            ' the initial fill. A part outside 1 to 3 leaves the initial values in place.
            Select Case part
                Case 1
                    cells(cellIndex).Angle = ProjectState.CurrentRecord.Measure1
                    cells(cellIndex).OffsetX = ProjectState.CurrentRecord.Measure2
                    cells(cellIndex).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(cellIndex).ScaleX = ProjectState.CurrentRecord.Measure4
                Case 2
                    cells(cellIndex).Angle = ProjectState.CurrentRecord.Measure3
                    cells(cellIndex).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(cellIndex).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(cellIndex).ScaleX = ProjectState.CurrentRecord.Measure4
                Case 3
                    cells(cellIndex).Angle = ProjectState.CurrentRecord.Measure3
                    cells(cellIndex).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(cellIndex).OffsetY = ProjectState.CurrentRecord.Measure5
                    cells(cellIndex).ScaleX = ProjectState.CurrentRecord.Measure6
            End Select


        Next segment
        ' When all three pairs are equal (Measure1 = Measure3 = Measure5 and Measure2 = Measure4 =
        ' Measure6), the result collapses to cell 1 alone with the default segmentKind. A record
        ' whose six measures were all zero, and so all became 9999, always ends up here.
        If (ProjectState.CurrentRecord.Measure3 = ProjectState.CurrentRecord.Measure1 And ProjectState.CurrentRecord.Measure3 = ProjectState.CurrentRecord.Measure5) AndAlso (ProjectState.CurrentRecord.Measure4 = ProjectState.CurrentRecord.Measure2 And ProjectState.CurrentRecord.Measure4 = ProjectState.CurrentRecord.Measure6) Then
            segmentKind = StringTable.DecodeAt32Len2()
            cells(1).IsVisible = True
            cells(2).IsVisible = False
            cells(3).IsVisible = False

        End If

        ' For the DecodeAt618Len2 label with the default kind, cell 2 takes over cell 1's current
        ' values, and cell 1 is reset to Measure3 and Measure4. Visibility is not changed.
        If ProjectState.CurrentRecord.Label = StringTable.DecodeAt618Len2() And segmentKind = StringTable.DecodeAt32Len2() Then
            cells(2).Angle = cells(1).Angle
            cells(2).OffsetX = cells(1).OffsetX
            cells(2).OffsetY = cells(1).OffsetY
            cells(2).ScaleX = cells(1).ScaleX
            cells(1).Angle = ProjectState.CurrentRecord.Measure3
            cells(1).OffsetX = ProjectState.CurrentRecord.Measure4
            cells(1).OffsetY = ProjectState.CurrentRecord.Measure3
            cells(1).ScaleX = ProjectState.CurrentRecord.Measure4

        End If


        ' For the DecodeAt132Len2 label with a non-default kind, the result collapses to cell 1
        ' when Measure7 and Measure8 are both zero. This test runs before those two measures get
        ' their span-based defaults.
        If (ProjectState.CurrentRecord.Label = StringTable.DecodeAt132Len2() And segmentKind <> StringTable.DecodeAt32Len2()) AndAlso (ProjectState.CurrentRecord.Measure7 = 0.0 And ProjectState.CurrentRecord.Measure8 = 0.0) Then

            cells(1).Angle = ProjectState.CurrentRecord.Measure3
            cells(1).OffsetX = ProjectState.CurrentRecord.Measure4
            cells(1).OffsetY = ProjectState.CurrentRecord.Measure3
            cells(1).ScaleX = ProjectState.CurrentRecord.Measure4
            cells(1).IsVisible = True
            cells(2).IsVisible = False
            cells(3).IsVisible = False
        End If

        ' The straight 3-D distance between the ends, after any snapping.
        spanLength = Math.Sqrt(((startX - endX) * (startX - endX)) + ((startY - endY) * (startY - endY)) + ((startZ - endZ) * (startZ - endZ)))
        ' With no camber, and with any label except DecodeAt150Len2, a zero Measure7 or Measure8
        ' becomes a quarter of the span. For example, an 8000 span gives 2000 each. Bays always
        ' reach this point with camber 0, because LoadRecord clears it.
        If (ProjectState.CurrentSpan.Camber = 0.0 AndAlso ProjectState.CurrentRecord.Label <> StringTable.DecodeAt150Len2()) Then

            If (ProjectState.CurrentRecord.Measure7 = 0.0) Then ProjectState.CurrentRecord.Measure7 = spanLength / 4.0

            If (ProjectState.CurrentRecord.Measure8 = 0.0) Then ProjectState.CurrentRecord.Measure8 = spanLength / 4.0

        End If

        ' When both values are positive and together reach the span (within 1e-5), the span is
        ' split in their ratio and 100 is taken from each side. For example, span 6000 with 4000
        ' and 2000 gives share 4000, so Measure7 = 3900 and Measure8 = 1900. The quarter defaults
        ' add up to only half the span and never trigger this.
        If (ProjectState.CurrentSpan.Camber = 0.0 And ProjectState.CurrentRecord.Measure7 > 0.0 And ProjectState.CurrentRecord.Measure8 > 0.0 And ProjectState.CurrentRecord.Measure7 + ProjectState.CurrentRecord.Measure8 - spanLength > -0.00001) Then
            share = spanLength * ProjectState.CurrentRecord.Measure7 / (ProjectState.CurrentRecord.Measure7 + ProjectState.CurrentRecord.Measure8)
            ProjectState.CurrentRecord.Measure7 = share - 100.0
            ProjectState.CurrentRecord.Measure8 = spanLength - share - 100.0
        End If

        spanStartColumn = ProjectState.CurrentSpan.StartColumn
        spanStartRow = ProjectState.CurrentSpan.StartRow
        startLevel = level
        spanEndColumn = ProjectState.CurrentSpan.EndColumn
        spanEndRow = ProjectState.CurrentSpan.EndRow
        endLevel = level
        sameColumn = 0
        hasNext = False
        hasPrevious = False
        hasLeft = False
        hasRight = False

        ' sameColumn also serves as the fourth (direction) index of every neighbour lookup below.
        ' A span that runs along one column looks up direction 1, and any other span looks up
        ' direction 0.
        If (spanStartColumn = spanEndColumn) Then
            sameColumn = 1
        Else
            sameColumn = 0
        End If

        ' The neighbour layout runs only for the default segmentKind with one of two labels. In
        ' any other case CurrentRecord keeps the measures set above, and only its Measure7 and
        ' Measure8 may have changed.
        If (segmentKind = StringTable.DecodeAt32Len2() AndAlso (ProjectState.CurrentRecord.Label = StringTable.DecodeAt386Len2() Or ProjectState.CurrentRecord.Label = StringTable.DecodeAt36Len2())) Then
            If sameColumn = 1 Then

                ' For a span ending on the last grid line (RowCount + 1), only a previous span,
                ' the one starting one row earlier, can exist. A neighbour counts as absent when
                ' its four grid fields are all zero. This end-edge test is checked before the
                ' first-row test.
                If spanEndRow = ProjectState.RowCount + 1 Then

                    If (ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).EndRow = 0) Then
                        hasNext = False
                        hasPrevious = False
                    Else

                        hasNext = False
                        hasPrevious = True
                    End If


                Else
                    ' A span starting on row 1 can only have a next span, found at its own end
                    ' grid point. Interior spans check both the previous and the next span.
                    If (spanStartRow = 1) Then

                        If (ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).EndRow = 0) Then
                            hasNext = False
                            hasPrevious = False
                        Else

                            hasNext = True
                            hasPrevious = False
                        End If
                    Else


                        If (ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanStartColumn, spanStartRow - 1, level, sameColumn).EndRow = 0) Then

                            hasPrevious = False
                        Else

                            hasPrevious = True
                        End If

                        If (ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanEndColumn, spanEndRow, level, sameColumn).EndRow = 0) Then

                            hasNext = False
                        Else

                            hasNext = True
                        End If

                    End If
                End If

                ' Each of the four neighbour combinations stores its own layoutCode string. A
                ' previous span makes cell 2 start with Measure5/6, and a missing next span makes
                ' cell 3 end with Measure1/2.
                If hasPrevious = True And hasNext = True Then
                    layoutCode = StringTable.DecodeAt17310Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure5
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure6
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure5
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure6

                    cells(2).Rotation = ProjectState.CurrentRecord.Measure7
                    cells(3).Rotation = ProjectState.CurrentRecord.Measure7

                ElseIf hasPrevious = True And hasNext = False Then
                    layoutCode = StringTable.DecodeAt17242Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure5
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure6
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure1
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure2

                ElseIf hasPrevious = False And hasNext = True Then
                    layoutCode = StringTable.DecodeAt17220Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure1
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure2
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure5
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure6
                    cells(2).Rotation = ProjectState.CurrentRecord.Measure7
                    cells(3).Rotation = ProjectState.CurrentRecord.Measure8

                ElseIf hasPrevious = False And hasNext = False Then
                    layoutCode = StringTable.DecodeAt17182Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure1
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure2
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure1
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure2

                End If

            Else
                ' Spans not along a column look for a right neighbour at the end column and a left
                ' neighbour one column before the start, both on the start row. Here the
                ' first-column test comes before the last-column (ColumnCount + 1) test.
                If spanStartColumn = 1 Then

                    If (ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).EndRow = 0) Then
                        hasLeft = False
                        hasRight = False
                    Else

                        hasLeft = False
                        hasRight = True
                    End If


                ElseIf spanEndColumn = ProjectState.ColumnCount + 1 Then

                    If (ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).EndRow = 0) Then
                        hasLeft = False
                        hasRight = False
                    Else

                        hasLeft = True
                        hasRight = False
                    End If

                Else

                    If (ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanEndColumn, spanStartRow, level, sameColumn).EndRow = 0) Then

                        hasRight = False
                    Else

                        hasRight = True
                    End If

                    If (ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).StartColumn = 0 And ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).StartRow = 0 And ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).EndColumn = 0 And ProjectState.Spans(spanStartColumn - 1, spanStartRow, level, sameColumn).EndRow = 0) Then
                        hasLeft = False
                    Else

                        hasLeft = True
                    End If

                End If

                ' The cell pairings match the column case, but the rotations differ. Both
                ' neighbours give both cells Measure8, and a left-only neighbour gives Measure8
                ' and Measure7.
                If hasLeft = True And hasRight = True Then
                    layoutCode = StringTable.DecodeAt17310Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure5
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure6
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure5
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure6

                    cells(2).Rotation = ProjectState.CurrentRecord.Measure8
                    cells(3).Rotation = ProjectState.CurrentRecord.Measure8

                ElseIf hasLeft = True And hasRight = False Then
                    layoutCode = StringTable.DecodeAt17242Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure5
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure6
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure1
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure2
                    cells(2).Rotation = ProjectState.CurrentRecord.Measure8
                    cells(3).Rotation = ProjectState.CurrentRecord.Measure7

                ElseIf hasLeft = False And hasRight = True Then
                    layoutCode = StringTable.DecodeAt17220Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure1
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure2
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure5
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure6
                    cells(2).Rotation = ProjectState.CurrentRecord.Measure7
                    cells(3).Rotation = ProjectState.CurrentRecord.Measure8

                ElseIf hasLeft = False And hasRight = False Then
                    layoutCode = StringTable.DecodeAt17182Len6()

                    cells(2).Angle = ProjectState.CurrentRecord.Measure1
                    cells(2).OffsetX = ProjectState.CurrentRecord.Measure2
                    cells(2).OffsetY = ProjectState.CurrentRecord.Measure3
                    cells(2).ScaleX = ProjectState.CurrentRecord.Measure4

                    cells(3).Angle = ProjectState.CurrentRecord.Measure3
                    cells(3).OffsetX = ProjectState.CurrentRecord.Measure4
                    cells(3).OffsetY = ProjectState.CurrentRecord.Measure1
                    cells(3).ScaleX = ProjectState.CurrentRecord.Measure2
                    cells(2).Rotation = ProjectState.CurrentRecord.Measure7
                    cells(3).Rotation = ProjectState.CurrentRecord.Measure7

                End If


            End If

            ' The values are written back in cell order, so fields assigned more than once keep
            ' the last write. Measure3 and Measure4 end as cell 3's Angle and OffsetX, Measure1
            ' and Measure2 come from cell 2, and Measure5 and Measure6 from cell 3's OffsetY and
            ' ScaleX. Measure7 and Measure8 come from the rotations of cells 2 and 3.
            ProjectState.CurrentRecord.Measure3 = cells(1).Angle
            ProjectState.CurrentRecord.Measure4 = cells(1).OffsetX
            ProjectState.CurrentRecord.Measure3 = cells(1).OffsetY
            ProjectState.CurrentRecord.Measure4 = cells(1).ScaleX
            cells(1).Rotation = 0.0

            ProjectState.CurrentRecord.Measure1 = cells(2).Angle
            ProjectState.CurrentRecord.Measure2 = cells(2).OffsetX
            ProjectState.CurrentRecord.Measure3 = cells(2).OffsetY
            ProjectState.CurrentRecord.Measure4 = cells(2).ScaleX
            ProjectState.CurrentRecord.Measure7 = cells(2).Rotation

            ProjectState.CurrentRecord.Measure3 = cells(3).Angle
            ProjectState.CurrentRecord.Measure4 = cells(3).OffsetX
            ProjectState.CurrentRecord.Measure5 = cells(3).OffsetY
            ProjectState.CurrentRecord.Measure6 = cells(3).ScaleX
            ProjectState.CurrentRecord.Measure8 = cells(3).Rotation

        End If

    End Sub

    ''' <summary>
    ''' Returns True in three cases: for the two skipped mark names, when no grid point in the
    ''' source rectangle is occupied, and after loading a record. It returns False only when a point
    ''' is occupied and the section kind matches none of the four tables. So True does not always
    ''' mean CurrentRecord was replaced.
    ''' </summary>
    Private Function TryAddCandidate(ByRef index As Integer, ByVal force As Boolean) As Boolean

        Dim factor As Double
        Dim length As Double
        Dim found As Boolean
        Dim sourceId As Long
        Dim endX As Double
        Dim endY As Double
        Dim endZ As Double
        Dim lastColumn As Integer
        Dim lastRow As Integer
        Dim markName As String
        Dim grade As Integer
        Dim sourceKind As String
        Dim sourceIndex As Integer
        Dim direction As Integer
        Dim column As Integer
        Dim row As Integer
        Dim level As Integer
        Dim isZone As Boolean
        Dim elementCode As Integer
        Dim result As Boolean = False
        Dim segmentCount As Integer
        Dim levelName As String = ""

        elementCode = ProjectState.JointArray(index).ElementCode
        segmentCount = ProjectState.JointArray(index).SegmentCount
        sourceId = ProjectState.JointArray(index).SourceId
        sourceKind = ProjectState.JointArray(index).SourceKind
        sourceIndex = ProjectState.JointArray(index).SourceIndex
        Dim sectionKind As String = ProjectState.JointArray(index).SectionKind
        Dim sectionIndex As Integer = ProjectState.JointArray(index).SectionIndex
        factor = ProjectState.JointArray(index).Factor
        grade = ProjectState.JointArray(index).Grade
        markName = ProjectState.JointArray(index).MarkName
        length = ProjectState.JointArray(index).Length
        Dim startX As Double = ProjectState.JointArray(index).StartX
        Dim startY As Double = ProjectState.JointArray(index).StartY
        Dim startZ As Double = ProjectState.JointArray(index).StartZ
        endX = ProjectState.JointArray(index).EndX
        endY = ProjectState.JointArray(index).EndY
        endZ = ProjectState.JointArray(index).EndZ

        Dim firstColumn As Integer
        Dim firstRow As Integer
        Dim scanColumn As Integer
        Dim scanRow As Integer
        Dim scanLevel As Integer
        Dim spanX As Double
        Dim spanY As Double
        Dim total As Integer
        Dim zone As Integer
        Dim zoneX As Double
        Dim zoneY As Double
        Dim zoneIndex As Integer
        Dim first As Integer
        Dim zoneLevel As Integer
        Dim i As Integer

        If markName = StringTable.DecodeAt17060Len8() OrElse markName = StringTable.DecodeAt16986Len8() Then
            result = True
        Else
            column = 0
            row = 0
            level = 0
            direction = 0
            isZone = False
            found = False
            ' The rectangle defaults to the CurrentArea left by an earlier call. That default is
            ' used when sourceKind is neither the area string nor the zone string.
            firstColumn = ProjectState.CurrentArea.StartColumn
            firstRow = ProjectState.CurrentArea.StartRow
            lastColumn = ProjectState.CurrentArea.EndColumn
            lastRow = ProjectState.CurrentArea.EndRow

            ' For area sources, DecodeAreaIndex gives column, row and level, and the matching area
            ' replaces CurrentArea. Its corners are then ordered so that each loop below runs
            ' upward.
            If sourceKind = StringTable.DecodeAt856Len14() Then
                IndexHelper.DecodeAreaIndex(sourceIndex, column, row, level)
                spanX = endX - startX
                spanY = endY - startY
                If spanX >= spanY Then
                    direction = 0
                Else
                    direction = 1
                End If
                ProjectState.CurrentArea = ProjectState.Areas(column, row, level)
                firstColumn = ProjectState.CurrentArea.StartColumn
                firstRow = ProjectState.CurrentArea.StartRow
                lastColumn = ProjectState.CurrentArea.EndColumn
                lastRow = ProjectState.CurrentArea.EndRow
                ' Reversed corners are swapped. For example, start column 5 and end column 2 give
                ' a scan over columns 2 to 5.
                If firstColumn > lastColumn Then
                    firstColumn = ProjectState.CurrentArea.EndColumn
                    lastColumn = ProjectState.CurrentArea.StartColumn
                End If
                If firstRow > lastRow Then
                    firstRow = ProjectState.CurrentArea.EndRow
                    lastRow = ProjectState.CurrentArea.StartRow
                End If
            ElseIf sourceKind = StringTable.DecodeAt16888Len14() Then
                zoneLevel = 0
                zoneIndex = 0
                zone = 0
                first = 0
                total = 0
                ' A zone sourceIndex counts zones across all levels, with ZoneCounts giving the
                ' number on each level. For example, counts 3, 0 and 2 with sourceIndex 5 give
                ' ranges 1-3, none, and 4-5, so the result is level 3, zone 5 - 4 + 1 = 2. If no
                ' range matches, level and zoneIndex stay 0.
                For zone = 1 To UBound(ProjectState.ZoneCounts, 1)
                    If ProjectState.ZoneCounts(zone) > 0 Then
                        first = total + 1
                    Else
                        first = total
                    End If
                    total = total + ProjectState.ZoneCounts(zone)
                    If first <= sourceIndex And sourceIndex <= total Then
                        zoneLevel = zone
                        zoneIndex = sourceIndex - first + 1
                        Exit For
                    End If
                Next zone
                level = zoneLevel
                zoneX = endX - startX
                zoneY = endY - startY
                If zoneX >= zoneY Then
                    direction = 0
                Else
                    direction = 1
                End If
                isZone = True
                ProjectState.CurrentZone = ProjectState.Zones(level, zoneIndex)
                firstColumn = ProjectState.CurrentZone.StartColumn
                firstRow = ProjectState.CurrentZone.StartRow
                lastColumn = ProjectState.CurrentZone.EndColumn
                lastRow = ProjectState.CurrentZone.EndRow
                If firstColumn > lastColumn Then
                    firstColumn = ProjectState.CurrentZone.EndColumn
                    lastColumn = ProjectState.CurrentZone.StartColumn
                End If
                If firstRow > lastRow Then
                    firstRow = ProjectState.CurrentZone.EndRow
                    lastRow = ProjectState.CurrentZone.StartRow
                End If
            End If

            levelName = ProjectState.DetailModel.LevelNames(level)
            scanColumn = 0
            scanRow = 0
            scanLevel = level
            ' Scans every grid point in the inclusive rectangle at the source level and leaves
            ' both loops at the first occupied point.
            For scanColumn = firstColumn To lastColumn
                For scanRow = firstRow To lastRow
                    If IndexHelper.IsOccupied(scanColumn, scanRow, scanLevel, ProjectState.OccupancyMap) Then
                        found = True
                    End If
                    If found Then
                        Exit For
                    End If
                Next scanRow
                If found Then
                    Exit For
                End If
            Next scanColumn

            ' With no occupied point the method succeeds without loading a record, and
            ' CurrentRecord keeps its previous contents.
            If Not found Then
                result = True
            Else
                ' Like LoadRecord's lookup, but using section tables 5 to 8 and their own strings
                ' for LastError. Any unmatched kind jumps to Done and returns False.
                Select Case Native.TrimEdges(sectionKind)
                    Case StringTable.DecodeAt16708Len12()
                        ProjectState.CurrentRecord = ProjectState.SectionTable5(sectionIndex)
                        AppSettings.LastError = StringTable.DecodeAt378Len6()
                    Case StringTable.DecodeAt16436Len12()
                        ProjectState.CurrentRecord = ProjectState.SectionTable6(sectionIndex)
                        AppSettings.LastError = StringTable.DecodeAt6732Len6()
                    Case StringTable.DecodeAt16142Len12()
                        ProjectState.CurrentRecord = ProjectState.SectionTable7(sectionIndex)
                        AppSettings.LastError = StringTable.DecodeAt16078Len6()
                    Case StringTable.DecodeAt16056Len12()
                        ProjectState.CurrentRecord = ProjectState.SectionTable8(sectionIndex)
                        AppSettings.LastError = StringTable.DecodeAt8494Len6()
                    Case Else
                        GoTo Done
                End Select
                ' Count3 -1 and Enabled True set these records apart from those loaded by
                ' LoadRecord. Unlike LoadRecord, this path adds nothing to Cache.
                ProjectState.CurrentRecord.Count3 = -1
                ProjectState.CurrentRecord.Enabled = True
                ' Uses the same first-match tag lookup as LoadRecord, giving the same Text15
                ' prefix and number.
                For i = 1 To UBound(ProjectState.Tags, 1)
                    If ProjectState.Tags(i).JointIndex = index Then
                        ProjectState.CurrentRecord.Text15 = StringTable.DecodeAt18376Len4() & ProjectState.Tags(i).Number
                        Exit For
                    End If
                Next i
                result = True
            End If
        End If
Done:
        Return result
    End Function


End Class
End Namespace
