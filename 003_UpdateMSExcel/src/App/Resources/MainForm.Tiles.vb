Namespace App.Resources
    Partial Public Class MainForm
        Inherits Form

        ''' <summary>
        ''' Returns the distance between the midpoint of points 3 and 4 and the midpoint of points 7
        ''' and 8 of one segment. For example, points (0,0,0) and (2,0,0) give the midpoint (1,0,0).
        ''' The result is 0 when the joint or segment index is past the end of its array, or when
        ''' the segment has 7 or fewer points.
        ''' </summary>
        Private Function ComputeCellHeight(ByVal jointIndex As Integer, ByVal segmentIndex As Integer) As Single
            If ProjectState.JointArray.Length > jointIndex Then
                If ProjectState.JointArray(jointIndex).Segments.Length > segmentIndex Then
                    If ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points.Length > 7 Then
                        Dim m1x As Double = 0
                        Dim m1y As Double = 0
                        Dim m1z As Double = 0
                        Dim m2x As Double = 0
                        Dim m2y As Double = 0
                        Dim m2z As Double = 0

                        m1x = (ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(3).X + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(4).X) / 2
                        m1y = (ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(3).Y + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(4).Y) / 2
                        m1z = (ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(3).Z + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(4).Z) / 2

                        m2x = (ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(7).X + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(8).X) / 2
                        m2y = (ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(7).Y + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(8).Y) / 2
                        m2z = (ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(7).Z + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(8).Z) / 2
                        ' The Double distance is narrowed to Single here.
                        ComputeCellHeight = CSng(Geometry.Distance(m1x, m1y, m1z, m2x, m2y, m2z))
                    Else
                        ComputeCellHeight = 0
                    End If
                Else
                    ComputeCellHeight = 0
                End If
            Else
                ComputeCellHeight = 0
            End If
        End Function

        ''' <summary>
        ''' Fills the current member's start and end widths from segment heights, only for joints
        ''' with more than 3 segments. A width is filled only when it is zero or negative and its
        ''' code is in kinds, so a positive width is never overwritten.
        ''' </summary>
        Private Sub ApplyGridRules(ByVal jointIndex As Integer)
            Try
                Dim startOk As Boolean = True
                Dim startSegment As Integer
                Dim endOk As Boolean = True
                startSegment = 0
                Dim endSegment As Integer = 0
                Dim kinds As String() = {StringTable.DecodeAt158Len2(), _
                                         StringTable.DecodeAt9560Len4(), _
                                         StringTable.DecodeAt8734Len4(), _
                                         StringTable.DecodeAt10288Len4(), _
                                         StringTable.DecodeAt4Len2()}
                If ProjectState.JointArray(jointIndex).SegmentCount <= 3 Then Exit Sub

                ' Joints with 6 or 9 segments are probed at every third segment. Other counts
                ' leave both segment indexes at 0 and both flags True.
                If ProjectState.JointArray(jointIndex).SegmentCount = 6 Then
                    FindEdgeSegments(jointIndex, 2, startOk, endOk, startSegment, endSegment)
                    FindEdgeSegments(jointIndex, 5, startOk, endOk, startSegment, endSegment)
                ElseIf ProjectState.JointArray(jointIndex).SegmentCount = 9 Then
                    FindEdgeSegments(jointIndex, 2, startOk, endOk, startSegment, endSegment)
                    FindEdgeSegments(jointIndex, 5, startOk, endOk, startSegment, endSegment)
                    FindEdgeSegments(jointIndex, 8, startOk, endOk, startSegment, endSegment)
                End If

                ' VB And evaluates all three operands, and the width is set only when all three
                ' are true.
                If ProjectState.CurrentMember.StartWidth <= 0 And kinds.Contains(ProjectState.CurrentMember.StartCode) And startOk Then ProjectState.CurrentMember.StartWidth = ComputeCellHeight(jointIndex, startSegment)
                If ProjectState.CurrentMember.EndWidth <= 0 And kinds.Contains(ProjectState.CurrentMember.EndCode) And endOk Then ProjectState.CurrentMember.EndWidth = ComputeCellHeight(jointIndex, endSegment)

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Checks whether the grid, block or panel cells of a joint are free, and sets
        ''' CurrentGridCell, CurrentBlock or CurrentPanel on the way. Free cells and the two exempt
        ''' groups return True. Occupied cells mark the member from the joint's table as placed and
        ''' give it a tag and step label. False is returned only when a cell is occupied and the
        ''' table name matches neither member table.
        ''' </summary>
        Private Function TryPlaceTile(ByRef jointIndex As Integer) As Boolean
            Dim value1, value2 As Double
            Dim smallDetail, occupied As Boolean
            Dim code As Long
            Dim endX, endY, endZ As Double
            Dim rowEnd, columnEnd As Integer
            Dim groupName As String
            Dim level As Integer
            Dim kindName As String
            Dim position, orientation, blockX, blockY, layer As Integer
            Dim gridUsed As Boolean
            Dim sourceKind As Byte
            Dim jointId As Integer
            Dim result As Boolean = False
            Dim detailCode As Long
            Dim segmentCount As Integer
            Dim layerName As String = ""
            jointId = ProjectState.JointArray(jointIndex).Id
            segmentCount = ProjectState.JointArray(jointIndex).SegmentCount
            code = ProjectState.JointArray(jointIndex).Code
            kindName = ProjectState.JointArray(jointIndex).KindName
            position = ProjectState.JointArray(jointIndex).Position
            Dim tableName As String = ProjectState.JointArray(jointIndex).TableName
            Dim tableIndex As Integer = ProjectState.JointArray(jointIndex).TableIndex
            level = ProjectState.JointArray(jointIndex).Level
            groupName = ProjectState.JointArray(jointIndex).GroupName
            value1 = ProjectState.JointArray(jointIndex).Value1
            value2 = ProjectState.JointArray(jointIndex).Value2
            Dim startX As Double = ProjectState.JointArray(jointIndex).StartX
            Dim startY As Double = ProjectState.JointArray(jointIndex).StartY
            Dim startZ As Double = ProjectState.JointArray(jointIndex).StartZ
            endX = ProjectState.JointArray(jointIndex).EndX
            endY = ProjectState.JointArray(jointIndex).EndY
            endZ = ProjectState.JointArray(jointIndex).EndZ
            detailCode = ProjectState.JointArray(jointIndex).DetailCode
            Dim rowStart, columnStart As Integer
            Dim stepName As String
            Dim stepKind As Matrix.Step
            Dim row, column As Integer
            Dim splitFlag As Boolean = False
            Dim scanLayer, lastPos, groupIndex As Integer
            Dim spanX, spanY As Double
            Dim foundOffset, firstPos, foundGroup As Integer
            Dim blockSpanX, blockSpanY As Double
            Dim shelfRow, shelfColumn As Byte
            Dim unit As Records.Unit
            Dim shelf As Records.Shelf
            Dim panelSpanX, panelSpanY As Double
            Dim linkIndex As Integer
            Select Case groupName
                ' Joints in these two groups skip the occupancy check and are always accepted.
                Case StringTable.DecodeAt17060Len8(), StringTable.DecodeAt16986Len8()
                    result = True
                Case Else
                    blockX = 0
                    blockY = 0
                    layer = 0
                    orientation = 0
                    gridUsed = False
                    occupied = False
                    rowStart = 0
                    columnStart = 0
                    rowEnd = 0
                    columnEnd = 0
                    sourceKind = 0
                    smallDetail = False
                    Select Case Native.TrimEdges(kindName)
                        Case StringTable.DecodeAt16888Len14()
                            foundGroup = 0
                            foundOffset = 0
                            groupIndex = 0
                            firstPos = 0
                            lastPos = 0
                            ' Positions are numbered from 1 across all groups in order, and this
                            ' finds the group holding the position and the offset within it. With
                            ' counts 3, 0 and 2 for groups 1 to 3, position 5 falls in group 3 at
                            ' offset 2.
                            For groupIndex = 1 To UBound(ProjectState.GridCounts, 1)
                                If ProjectState.GridCounts(groupIndex) > 0 Then
                                    firstPos = lastPos + 1
                                Else
                                    ' An empty group keeps firstPos equal to lastPos, so it adds
                                    ' no new positions.
                                    firstPos = lastPos
                                End If
                                lastPos = lastPos + ProjectState.GridCounts(groupIndex)
                                If firstPos <= position And position <= lastPos Then
                                    foundGroup = groupIndex
                                    foundOffset = position - firstPos + 1
                                    Exit For
                                End If
                            Next
                            ' A position past the last group leaves group and offset at 0, so
                            ' GridCells(0, 0) is read.
                            layer = foundGroup
                            spanX = endX - startX
                            spanY = endY - startY
                            ' A tie between the two spans gives orientation 0.
                            If spanX >= spanY Then
                                orientation = 0
                            Else
                                orientation = 1
                            End If
                            gridUsed = True
                            ProjectState.CurrentGridCell = ProjectState.GridCells(layer, foundOffset)
                            rowStart = ProjectState.CurrentGridCell.RowStart
                            rowEnd = ProjectState.CurrentGridCell.RowEnd
                            columnStart = ProjectState.CurrentGridCell.ColumnStart
                            columnEnd = ProjectState.CurrentGridCell.ColumnEnd
                            ' A For loop whose start is above its end runs zero times. Reversed
                            ' bounds are swapped so every cell in the range is checked.
                            If rowStart > rowEnd Then
                                rowStart = ProjectState.CurrentGridCell.RowEnd
                                rowEnd = ProjectState.CurrentGridCell.RowStart
                            End If
                            If columnStart > columnEnd Then
                                columnStart = ProjectState.CurrentGridCell.ColumnEnd
                                columnEnd = ProjectState.CurrentGridCell.ColumnStart
                            End If
                            sourceKind = 1
                        Case StringTable.DecodeAt856Len14()
                            If detailCode <= 10000 Then
                                smallDetail = True
                            End If
                            IndexHelper.SplitPosition(position, blockX, blockY, layer)
                            blockSpanX = endX - startX
                            blockSpanY = endY - startY
                            If blockSpanX >= blockSpanY Then
                                orientation = 0
                            Else
                                orientation = 1
                            End If
                            ProjectState.CurrentBlock = ProjectState.Blocks(blockX, blockY, layer)
                            rowStart = ProjectState.CurrentBlock.RowStart
                            rowEnd = ProjectState.CurrentBlock.RowEnd
                            columnStart = ProjectState.CurrentBlock.ColumnStart
                            columnEnd = ProjectState.CurrentBlock.ColumnEnd
                            If rowStart > rowEnd Then
                                rowStart = ProjectState.CurrentBlock.RowEnd
                                rowEnd = ProjectState.CurrentBlock.RowStart
                            End If
                            If columnStart > columnEnd Then
                                columnStart = ProjectState.CurrentBlock.ColumnEnd
                                columnEnd = ProjectState.CurrentBlock.ColumnStart
                            End If
                            sourceKind = 2
                            Try
                                ' Both marks are reset before the lookup. A block with no matching
                                ' shelf, or a code that fails to convert, therefore ends with '0'
                                ' in both.
                                ProjectState.CurrentBlock.Mark1 = "0"c
                                ProjectState.CurrentBlock.Mark2 = "0"c
                                If detailCode > 10000 Then
                                    ' Codes above 10000 hold the row and column after subtracting
                                    ' 10000, with the row stored one higher: 10305 gives 305, so
                                    ' row 3 - 1 = 2 and column 5. A row part of 0, as in 10005, or
                                    ' a row above 255 makes CByte raise OverflowException. The
                                    ' Catch below then leaves both marks at '0'.
                                    shelfRow = CByte((detailCode - 10000) \ 100 - 1)
                                    shelfColumn = CByte((detailCode - 10000) Mod 100)
                                Else
                                    ' Codes up to 10000 use the other order: the hundreds give the
                                    ' column, and the last two digits minus one give the row. For
                                    ' example, 412 gives column 4 and row 11. Codes such as 400 or
                                    ' 0 give row -1, which makes CByte overflow.
                                    shelfColumn = CByte(detailCode \ 100)
                                    shelfRow = CByte(detailCode Mod 100 - 1)
                                End If
                                For Each unit In ProjectState.Units
                                    If unit.Text1 = ProjectState.CurrentBlock.Name Then
                                        For Each shelf In unit.Gs
                                            If detailCode > 0 Then
                                                If detailCode > 10000 Then
                                                    If shelf.Text2 = StringTable.DecodeAt26Len2() And shelf.Count2 = shelfRow And shelf.Count1 = shelfColumn Then
                                                        ' CChar keeps only the first character of each text.
                                                        ProjectState.CurrentBlock.Mark1 = CChar(shelf.Text4)
                                                        ProjectState.CurrentBlock.Mark2 = CChar(shelf.Text5)
                                                        ' Exit For leaves only the shelf loop. Later units
                                                        ' with the same name are still searched, and a later
                                                        ' match overwrites the marks.
                                                        Exit For
                                                    End If
                                                Else
                                                    If shelf.Text2 = StringTable.DecodeAt610Len2() And shelf.Count2 = shelfRow And shelf.Count1 = shelfColumn Then
                                                        ProjectState.CurrentBlock.Mark1 = CChar(shelf.Text4)
                                                        ProjectState.CurrentBlock.Mark2 = CChar(shelf.Text5)
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                        Case StringTable.DecodeAt148Len16()
                            IndexHelper.SplitPosition(position, blockX, blockY, layer, orientation)
                            panelSpanX = endX - startX
                            panelSpanY = endY - startY
                            ' Any orientation that SplitPosition returned is replaced by this span
                            ' test before Panels is indexed.
                            If panelSpanX >= panelSpanY Then
                                orientation = 0
                            Else
                                orientation = 1
                            End If
                            ProjectState.CurrentPanel = ProjectState.Panels(blockX, blockY, layer, orientation)
                            rowStart = ProjectState.CurrentPanel.RowStart
                            columnStart = ProjectState.CurrentPanel.ColumnStart
                            rowEnd = ProjectState.CurrentPanel.RowEnd
                            columnEnd = ProjectState.CurrentPanel.ColumnEnd
                            If rowStart > rowEnd Then
                                rowStart = ProjectState.CurrentPanel.RowEnd
                                rowEnd = ProjectState.CurrentPanel.RowStart
                            End If
                            If columnStart > columnEnd Then
                                columnStart = ProjectState.CurrentPanel.ColumnEnd
                                columnEnd = ProjectState.CurrentPanel.ColumnStart
                            End If
                            sourceKind = 3
                    End Select
                    ' A kind that matches no Case leaves layer and all bounds at 0. Only cell (0,
                    ' 0) on layer 0 is then checked.
                    layerName = ProjectState.DetailModel.LayerNames(layer)
                    row = 0
                    column = 0
                    scanLayer = layer
                    ' The scan stops at the first occupied cell. Both Exit For lines are needed
                    ' because Exit For leaves only the innermost loop.
                    For row = rowStart To rowEnd
                        For column = columnStart To columnEnd
                            If IndexHelper.IsOccupied(row, column, scanLayer, ProjectState.Occupancy) Then
                                occupied = True
                            End If
                            If occupied Then Exit For
                        Next
                        If occupied Then Exit For
                    Next
                    If Not occupied Then
                        result = True
                    Else
                        Select Case Native.TrimEdges(tableName)
                            Case StringTable.DecodeAt17568Len12()
                                ProjectState.CurrentMember = ProjectState.PrimaryMembers(tableIndex)
                                AppSettings.LastError = StringTable.DecodeAt378Len6()
                            Case StringTable.DecodeAt17500Len12()
                                ProjectState.CurrentMember = ProjectState.SecondaryMembers(tableIndex)
                                AppSettings.LastError = StringTable.DecodeAt6732Len6()
                            ' A table name that matches neither member table returns False with no
                            ' member marked and LastError unchanged.
                            Case Else
                                Return result
                        End Select
                        ProjectState.CurrentMember.IsPlaced = True
                        ' Links are searched from index 1, and only the first link for this joint
                        ' sets the Tag. If no link matches, the Tag keeps its old value.
                        For linkIndex = 1 To UBound(ProjectState.Links)
                            If ProjectState.Links(linkIndex).JointIndex = jointIndex Then
                                ProjectState.CurrentMember.Tag = StringTable.DecodeAt18376Len4() & ProjectState.Links(linkIndex).Number
                                Exit For
                            End If
                        Next
                        stepKind = 0
                        stepName = ProjectState.CurrentMember.StepName
                        ' A member still holding this default step name gets one chosen from its
                        ' kind. Block kinds with a detail code above 10000 take the same step name
                        ' as grid kinds.
                        If stepName = StringTable.DecodeAt4Len2() Then
                            Select Case Native.TrimEdges(kindName)
                                Case StringTable.DecodeAt16888Len14()
                                    stepName = StringTable.DecodeAt14496Len4()
                                Case StringTable.DecodeAt856Len14()
                                    If detailCode > 10000 Then
                                        stepName = StringTable.DecodeAt14496Len4()
                                    Else
                                        stepName = StringTable.DecodeAt17840Len4()
                                    End If
                                Case StringTable.DecodeAt148Len16()
                                    stepName = StringTable.DecodeAt17840Len4()
                            End Select
                        End If
                        ' The two names chosen above map to Step11 and Step10 in ClassifyKind.
                        stepKind = ClassifyKind(stepName)
                        ' splitFlag is always False in this method.
                        ProjectState.CurrentMember.StepText = BuildStepLabel(ProjectState.CurrentMember.Param1, ProjectState.CurrentMember.Param2, ProjectState.CurrentMember.Param3, ProjectState.CurrentMember.Param4, splitFlag, stepKind)
                        ProjectState.CurrentMember.State = -1
                        result = True
                    End If
            End Select
            Return result
        End Function

        ''' <summary>
        ''' Maps a step name to a Matrix.Step. Any name not listed gives Step1.
        ''' </summary>
        Private Function ClassifyKind(ByVal kind As String) As Matrix.Step
            If kind = StringTable.DecodeAt152Len2() Or kind = StringTable.DecodeAt122Len2() Then
                Return Matrix.Step.Step4
            End If
            If kind = StringTable.DecodeAt266Len2() Or kind = StringTable.DecodeAt8086Len2() Then
                Return Matrix.Step.Step8
            End If
            If kind = StringTable.DecodeAt17840Len4() Then
                Return Matrix.Step.Step10
            End If
            If kind = StringTable.DecodeAt14496Len4() Then
                Return Matrix.Step.Step11
            End If
            Return Matrix.Step.Step1
        End Function

        ''' <summary>
        ''' Checks the frame or block region of a joint and sets CurrentProfile from the joint's
        ''' table index. Returns True whether or not a cell is occupied. When a cell is occupied, it
        ''' shows two progress messages around the step calls.
        ''' </summary>
        Private Function TryFillTileRegion(ByRef jointIndex As Integer) As Boolean
            Dim value1, value2 As Double
            Dim occupied As Boolean
            Dim code As Long
            Dim endX, endY, endZ As Double
            Dim groupName As String
            Dim level As Integer
            Dim kindName As String
            Dim position, subIndex, blockX, blockY, layer, jointId As Integer
            Dim result As Boolean = False
            Dim segmentCount As Integer
            Dim layerName As String = ""
            jointId = ProjectState.JointArray(jointIndex).Id
            segmentCount = ProjectState.JointArray(jointIndex).SegmentCount
            code = ProjectState.JointArray(jointIndex).Code
            kindName = ProjectState.JointArray(jointIndex).KindName
            position = ProjectState.JointArray(jointIndex).Position
            Dim tableName As String = ProjectState.JointArray(jointIndex).TableName
            Dim tableIndex As Integer = ProjectState.JointArray(jointIndex).TableIndex
            value1 = ProjectState.JointArray(jointIndex).Value1
            level = ProjectState.JointArray(jointIndex).Level
            groupName = ProjectState.JointArray(jointIndex).GroupName
            value2 = ProjectState.JointArray(jointIndex).Value2
            Dim startX As Double = ProjectState.JointArray(jointIndex).StartX
            Dim startY As Double = ProjectState.JointArray(jointIndex).StartY
            Dim startZ As Double = ProjectState.JointArray(jointIndex).StartZ
            endX = ProjectState.JointArray(jointIndex).EndX
            endY = ProjectState.JointArray(jointIndex).EndY
            endZ = ProjectState.JointArray(jointIndex).EndZ
            blockX = 0
            blockY = 0
            layer = 0
            subIndex = 0
            ' Frame kinds copy the frame bounds into CurrentBlock, so the scan below reads them
            ' from there.
            If kindName = StringTable.DecodeAt754Len14() Then
                IndexHelper.SplitPosition(kindName, position, layer, subIndex)
                ProjectState.CurrentFrame = ProjectState.Frames(layer, position)
                ProjectState.CurrentBlock.RowStart = ProjectState.CurrentFrame.RowStart
                ProjectState.CurrentBlock.ColumnStart = ProjectState.CurrentFrame.ColumnStart
                ProjectState.CurrentBlock.RowEnd = ProjectState.CurrentFrame.RowEnd
                ProjectState.CurrentBlock.ColumnEnd = ProjectState.CurrentFrame.ColumnEnd
            Else
                IndexHelper.SplitPosition(position, blockX, blockY, layer)
                ProjectState.CurrentBlock = ProjectState.Blocks(blockX, blockY, layer)
            End If
            ' AverageBorderPoints reads CurrentProfile.ShapeCode, so the profile must be set
            ' before that runs.
            ProjectState.CurrentProfile = ProjectState.Profiles(tableIndex)
            Dim row As Integer = 0
            Dim column As Integer = 0
            Dim scanLayer As Integer = layer
            occupied = False
            ' Bounds are used as stored. A start above its end makes the loop run zero times, and
            ' the region then counts as free.
            For row = ProjectState.CurrentBlock.RowStart To ProjectState.CurrentBlock.RowEnd
                For column = ProjectState.CurrentBlock.ColumnStart To ProjectState.CurrentBlock.ColumnEnd
                    If IndexHelper.IsOccupied(row, column, scanLayer, ProjectState.Occupancy) Then
                        occupied = True
                    End If
                    If occupied Then Exit For
                Next
                If occupied Then Exit For
            Next
            If Not occupied Then
                result = True
            Else
                layerName = ProjectState.DetailModel.LayerNames(scanLayer)
                AppSettings.LastError = StringTable.DecodeAt11004Len8()
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Visible = True
                Me.GuageLbl2.Text = StringTable.DecodeAt10930Len50()
                ' Refresh repaints the label at once, and DoEvents lets queued messages run, so
                ' the text shows before the step starts. DoEvents can also run other event
                ' handlers of this form in the meantime.
                Me.GuageLbl2.Refresh()
                Application.DoEvents()
                ShowStepOverlay(jointIndex, layer)
                Me.GuageLbl2.Visible = False
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Refresh()
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Visible = True
                Me.GuageLbl2.Text = StringTable.DecodeAt10368Len48()
                Me.GuageLbl2.Refresh()
                Application.DoEvents()
                RefreshStepView(jointIndex, layer)
                Me.GuageLbl2.Visible = False
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Refresh()
                result = True
            End If
            Return result
        End Function

        Private Sub RefreshStepView(ByVal jointIndex As Integer, ByVal layer As Integer)
        End Sub

        Private Sub ShowStepOverlay(ByVal jointIndex As Integer, ByVal layer As Integer)
        End Sub

        ''' <summary>
        ''' Averages points 1 to 4 of every segment into the first end and points 5 to 8 into the
        ''' second, then adds the model origin. Two shape codes instead take points 1 and 2 of
        ''' segment 1 as they are.
        ''' </summary>
        Private Sub AverageBorderPoints(ByVal jointIndex As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, _
                                        ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double)
            Dim pointIndex, divisor, segmentIndex, spare As Integer
            Dim segmentCount As Integer = ProjectState.JointArray(jointIndex).SegmentCount
            segmentIndex = 0
            pointIndex = 0
            divisor = 0
            Select Case ProjectState.CurrentProfile.ShapeCode
                Case StringTable.DecodeAt158Len2(), StringTable.DecodeAt9560Len4(), StringTable.DecodeAt228Len2()
                    divisor = 12
                Case StringTable.DecodeAt152Len2()
                    divisor = 16
                Case StringTable.DecodeAt618Len2()
                    divisor = 8
                Case StringTable.DecodeAt9606Len4()
                    divisor = 16
                Case StringTable.DecodeAt9574Len4()
                    divisor = 24
                Case StringTable.DecodeAt4Len2()
                    divisor = 20
            End Select
            spare = 0
            Select Case ProjectState.CurrentProfile.ShapeCode
                Case StringTable.DecodeAt14Len2(), StringTable.DecodeAt266Len2()
                    x1 = ProjectState.JointArray(jointIndex).Segments(1).Points(1).X
                    y1 = ProjectState.JointArray(jointIndex).Segments(1).Points(1).Y
                    z1 = ProjectState.JointArray(jointIndex).Segments(1).Points(1).Z
                    x2 = ProjectState.JointArray(jointIndex).Segments(1).Points(2).X
                    y2 = ProjectState.JointArray(jointIndex).Segments(1).Points(2).Y
                    z2 = ProjectState.JointArray(jointIndex).Segments(1).Points(2).Z
                Case Else
                    segmentIndex = 0
                    For segmentIndex = 1 To segmentCount
                        For pointIndex = 1 To 4
                            ' Sums are added onto the incoming ByRef values. Callers must pass
                            ' zeros to get a plain average.
                            x1 = x1 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).X
                            y1 = y1 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Y
                            z1 = z1 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Z
                        Next
                        For pointIndex = 5 To 8
                            x2 = x2 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).X
                            y2 = y2 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Y
                            z2 = z2 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Z
                        Next
                    Next
                    ' The sums are divided by the shape's divisor. This equals the number of
                    ' points summed when it is four times the segment count, so 3 segments give 12
                    ' points per end. A shape code that matches no Case leaves divisor 0, and
                    ' Double division then yields Infinity or NaN rather than an exception.
                    x1 = x1 / divisor
                    y1 = y1 / divisor
                    z1 = z1 / divisor
                    x2 = x2 / divisor
                    y2 = y2 / divisor
                    z2 = z2 / divisor
            End Select
            ' The origin offset is added in both branches and after the division, so it is never
            ' divided by the divisor.
            x1 = x1 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            y1 = y1 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            z1 = z1 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
            x2 = x2 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            y2 = y2 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            z2 = z2 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        End Sub

        ''' <summary>
        ''' Checks the opening or area region of a joint. When a cell is occupied, it records the
        ''' current pack in Cache.Layouts under the layer name and group name. Returns True in both
        ''' cases.
        ''' </summary>
        Private Function TryRegisterLayout(ByRef jointIndex As Integer) As Boolean
            Dim value1, value2 As Double
            Dim occupied As Boolean
            Dim code As Long
            Dim endX, endY, endZ As Double
            Dim groupName As String
            Dim level As Integer
            Dim kindName As String
            Dim position, subIndex, blockX, blockY, layer, jointId As Integer
            Dim result As Boolean = False
            Dim segmentCount As Integer
            Dim layerName As String = ""
            jointId = ProjectState.JointArray(jointIndex).Id
            segmentCount = ProjectState.JointArray(jointIndex).SegmentCount
            code = ProjectState.JointArray(jointIndex).Code
            kindName = ProjectState.JointArray(jointIndex).KindName
            position = ProjectState.JointArray(jointIndex).Position
            Dim tableName As String = ProjectState.JointArray(jointIndex).TableName
            Dim tableIndex As Integer = ProjectState.JointArray(jointIndex).TableIndex
            value1 = ProjectState.JointArray(jointIndex).Value1
            level = ProjectState.JointArray(jointIndex).Level
            groupName = ProjectState.JointArray(jointIndex).GroupName
            value2 = ProjectState.JointArray(jointIndex).Value2
            Dim startX As Double = ProjectState.JointArray(jointIndex).StartX
            Dim startY As Double = ProjectState.JointArray(jointIndex).StartY
            Dim startZ As Double = ProjectState.JointArray(jointIndex).StartZ
            endX = ProjectState.JointArray(jointIndex).EndX
            endY = ProjectState.JointArray(jointIndex).EndY
            endZ = ProjectState.JointArray(jointIndex).EndZ
            blockX = 0
            blockY = 0
            layer = 0
            subIndex = 0
            If kindName = StringTable.DecodeAt16692Len12() Then
                IndexHelper.SplitPosition(kindName, position, layer, subIndex)
                ProjectState.CurrentOpening = ProjectState.Openings(layer, position)
                ProjectState.CurrentArea.RowStart = ProjectState.CurrentOpening.RowStart
                ProjectState.CurrentArea.ColumnStart = ProjectState.CurrentOpening.ColumnStart
                ProjectState.CurrentArea.RowEnd = ProjectState.CurrentOpening.RowEnd
                ProjectState.CurrentArea.ColumnEnd = ProjectState.CurrentOpening.ColumnEnd
            Else
                IndexHelper.SplitPosition(position, blockX, blockY, layer, subIndex)
                ProjectState.CurrentArea = ProjectState.Areas(blockX, blockY, layer, subIndex)
            End If
            ' AverageCellPoints reads CurrentPack.Text2 and Text3, so the pack is set here first.
            ProjectState.CurrentPack = ProjectState.Packs(tableIndex)
            occupied = False
            Dim row, column As Integer
            Dim packs As Dictionary(Of String, Records.Pack)
            For row = ProjectState.CurrentArea.RowStart To ProjectState.CurrentArea.RowEnd
                For column = ProjectState.CurrentArea.ColumnStart To ProjectState.CurrentArea.ColumnEnd
                    If IndexHelper.IsOccupied(row, column, layer, ProjectState.Occupancy) Then
                        occupied = True
                    End If
                    If occupied Then Exit For
                Next
                If occupied Then Exit For
            Next
            If Not occupied Then
                result = True
            Else
                layerName = ProjectState.DetailModel.LayerNames(layer)
                ' Only the first pack recorded for a layer and group is kept, and later ones with
                ' the same names are ignored. A Nothing layer or group name makes ContainsKey or
                ' Add raise ArgumentNullException.
                If Cache.Layouts.ContainsKey(layerName) Then
                    If Not Cache.Layouts(layerName).ContainsKey(groupName) Then
                        Cache.Layouts(layerName).Add(groupName, ProjectState.CurrentPack)
                    End If
                Else
                    packs = New Dictionary(Of String, Records.Pack)
                    packs.Add(groupName, ProjectState.CurrentPack)
                    Cache.Layouts.Add(layerName, packs)
                End If
                result = True
            End If
            Return result
        End Function

        Private Sub PrepareStep(ByVal jointIndex As Integer, ByVal layer As Integer)
        End Sub

        Private Sub ResetStep(ByVal jointIndex As Integer, ByVal layer As Integer)
        End Sub

        ''' <summary>
        ''' Works like AverageBorderPoints but is driven by CurrentPack and can split the segments
        ''' into two members. Segments in the first half give points 1 and 2, and the remaining
        ''' segments give points 3 and 4.
        ''' </summary>
        Private Sub AverageCellPoints(ByVal jointIndex As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, _
                                      ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, _
                                      ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, _
                                      ByRef x4 As Double, ByRef y4 As Double, ByRef z4 As Double, _
                                      ByRef split As Boolean)
            Dim firstHalf, pointIndex, divisor, segmentIndex, otherSegment, lastSegment As Integer
            Dim segmentCount As Integer = ProjectState.JointArray(jointIndex).SegmentCount
            lastSegment = segmentCount
            segmentIndex = 0
            pointIndex = 0
            divisor = 0
            Select Case ProjectState.CurrentPack.Text3
                Case StringTable.DecodeAt158Len2(), StringTable.DecodeAt9560Len4(), StringTable.DecodeAt228Len2()
                    divisor = 12
                Case StringTable.DecodeAt152Len2()
                    divisor = 16
                Case StringTable.DecodeAt618Len2()
                    divisor = 8
                Case StringTable.DecodeAt9606Len4()
                    divisor = 16
                Case StringTable.DecodeAt9574Len4()
                    divisor = 24
                Case StringTable.DecodeAt4Len2()
                    divisor = 20
            End Select
            ' These two codes keep all segments in one piece. Any other code splits them.
            Select Case ProjectState.CurrentPack.Text2
                Case StringTable.DecodeAt618Len2(), StringTable.DecodeAt14Len2()
                    split = False
                    firstHalf = segmentCount
                Case Else
                    split = True
                    ' CInt rounds halves to even. With 5 segments, 2 go to the first half and 3 to
                    ' the second; with 7 segments, 4 go to the first half and 3 to the second.
                    firstHalf = CInt(segmentCount / 2)
            End Select
            otherSegment = 0
            Select Case ProjectState.CurrentPack.Text3
                Case StringTable.DecodeAt14Len2(), StringTable.DecodeAt266Len2()
                    ' For these two codes, points 1 and 2 are taken as they are, without
                    ' averaging. Segment 1 supplies the first pair, and segment 2 or 3 supplies
                    ' the second pair when split.
                    If ProjectState.CurrentPack.Text3 = StringTable.DecodeAt14Len2() Then
                        otherSegment = 2
                    Else
                        otherSegment = 3
                    End If
                    x1 = ProjectState.JointArray(jointIndex).Segments(1).Points(1).X
                    y1 = ProjectState.JointArray(jointIndex).Segments(1).Points(1).Y
                    z1 = ProjectState.JointArray(jointIndex).Segments(1).Points(1).Z
                    x2 = ProjectState.JointArray(jointIndex).Segments(1).Points(2).X
                    y2 = ProjectState.JointArray(jointIndex).Segments(1).Points(2).Y
                    z2 = ProjectState.JointArray(jointIndex).Segments(1).Points(2).Z
                    If split Then
                        x3 = ProjectState.JointArray(jointIndex).Segments(otherSegment).Points(1).X
                        y3 = ProjectState.JointArray(jointIndex).Segments(otherSegment).Points(1).Y
                        z3 = ProjectState.JointArray(jointIndex).Segments(otherSegment).Points(1).Z
                        x4 = ProjectState.JointArray(jointIndex).Segments(otherSegment).Points(2).X
                        y4 = ProjectState.JointArray(jointIndex).Segments(otherSegment).Points(2).Y
                        z4 = ProjectState.JointArray(jointIndex).Segments(otherSegment).Points(2).Z
                    End If
                Case Else
                    segmentIndex = 0
                    For segmentIndex = 1 To firstHalf
                        For pointIndex = 1 To 4
                            x1 = x1 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).X
                            y1 = y1 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Y
                            z1 = z1 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Z
                        Next
                        For pointIndex = 5 To 8
                            x2 = x2 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).X
                            y2 = y2 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Y
                            z2 = z2 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Z
                        Next
                    Next
                    x1 = x1 / divisor
                    y1 = y1 / divisor
                    z1 = z1 / divisor
                    x2 = x2 / divisor
                    y2 = y2 / divisor
                    z2 = z2 / divisor
                    If split Then
                        segmentIndex = 0
                        ' The second half runs from firstHalf + 1 to the last segment and uses the
                        ' same divisor as the first. With 6 segments, each half sums 3 segments,
                        ' or 12 points per end.
                        For segmentIndex = firstHalf + 1 To lastSegment
                            For pointIndex = 1 To 4
                                x3 = x3 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).X
                                y3 = y3 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Y
                                z3 = z3 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Z
                            Next
                            For pointIndex = 5 To 8
                                x4 = x4 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).X
                                y4 = y4 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Y
                                z4 = z4 + ProjectState.JointArray(jointIndex).Segments(segmentIndex).Points(pointIndex).Z
                            Next
                        Next
                        x3 = x3 / divisor
                        y3 = y3 / divisor
                        z3 = z3 / divisor
                        x4 = x4 / divisor
                        y4 = y4 / divisor
                        z4 = z4 / divisor
                    End If
            End Select
            x1 = x1 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            y1 = y1 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            z1 = z1 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
            x2 = x2 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            y2 = y2 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            z2 = z2 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
            ' Points 3 and 4 get the origin added even when split is False. In that case they
            ' return the origin offset plus whatever was passed in.
            x3 = x3 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            y3 = y3 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            z3 = z3 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
            x4 = x4 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            y4 = y4 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            z4 = z4 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        End Sub

        ''' <summary>
        ''' Checks the ledger items or block cells of a joint. When a cell is occupied, it selects a
        ''' fitting or plate by the joint's table and tags the current fitting. A table name that
        ''' matches neither returns False.
        ''' </summary>
        Private Function TryApplyFrame(ByRef jointIndex As Integer) As Boolean
            Dim value1, value2 As Double
            Dim occupied As Boolean
            Dim code As Long
            Dim endX, endY, endZ As Double
            Dim groupName As String
            Dim level As Integer
            Dim kindName As String
            Dim position, blockX, blockY, layer, jointId As Integer
            Dim result As Boolean = False
            Dim segmentCount As Integer
            Dim layerName As String = ""
            jointId = ProjectState.JointArray(jointIndex).Id
            segmentCount = ProjectState.JointArray(jointIndex).SegmentCount
            code = ProjectState.JointArray(jointIndex).Code
            kindName = ProjectState.JointArray(jointIndex).KindName
            position = ProjectState.JointArray(jointIndex).Position
            Dim tableName As String = ProjectState.JointArray(jointIndex).TableName
            Dim tableIndex As Integer = ProjectState.JointArray(jointIndex).TableIndex
            value1 = ProjectState.JointArray(jointIndex).Value1
            level = ProjectState.JointArray(jointIndex).Level
            groupName = ProjectState.JointArray(jointIndex).GroupName
            value2 = ProjectState.JointArray(jointIndex).Value2
            Dim startX As Double = ProjectState.JointArray(jointIndex).StartX
            Dim startY As Double = ProjectState.JointArray(jointIndex).StartY
            Dim startZ As Double = ProjectState.JointArray(jointIndex).StartZ
            endX = ProjectState.JointArray(jointIndex).EndX
            endY = ProjectState.JointArray(jointIndex).EndY
            endZ = ProjectState.JointArray(jointIndex).EndZ
            blockX = 0
            blockY = 0
            layer = 0
            ' A new Ledger is set first, so a non-ledger joint does not leave the previous ledger
            ' current.
            ProjectState.CurrentLedger = New Catalog.Ledger()
            occupied = False
            Dim lastPos, groupIndex, foundOffset, firstPos, itemRow, itemColumn, scanLayer, foundGroup As Integer
            Dim rowEnd, columnEnd, rowStart, columnStart, blockLayer, row, column, linkIndex As Integer
            Select Case kindName
                Case StringTable.DecodeAt9554Len14()
                    foundGroup = 0
                    foundOffset = 0
                    groupIndex = 0
                    firstPos = 0
                    lastPos = 0
                    ' Ledger groups are searched from index 0, while grid groups start at index 1.
                    For groupIndex = 0 To UBound(ProjectState.LedgerCounts, 1)
                        If ProjectState.LedgerCounts(groupIndex) > 0 Then
                            firstPos = lastPos + 1
                        Else
                            firstPos = lastPos
                        End If
                        lastPos = lastPos + ProjectState.LedgerCounts(groupIndex)
                        If firstPos <= position And position <= lastPos Then
                            foundGroup = groupIndex
                            foundOffset = position - firstPos + 1
                            Exit For
                        End If
                    Next
                    layer = foundGroup
                    ProjectState.CurrentLedger = ProjectState.Ledgers(layer, foundOffset)
                    itemRow = 0
                    itemColumn = 0
                    scanLayer = layer
                    ' Only the listed item cells, 1 to Count1, are checked, not a rectangle.
                    For groupIndex = 1 To ProjectState.CurrentLedger.Count1
                        itemRow = ProjectState.CurrentLedger.Items(groupIndex).Row
                        itemColumn = ProjectState.CurrentLedger.Items(groupIndex).Column
                        If IndexHelper.IsOccupied(itemRow, itemColumn, scanLayer, ProjectState.Occupancy) Then
                            occupied = True
                        End If
                        If occupied Then Exit For
                    Next
                Case Else
                    IndexHelper.SplitPosition(position, blockX, blockY, layer)
                    ProjectState.CurrentBlock = ProjectState.Blocks(blockX, blockY, layer)
                    rowStart = ProjectState.CurrentBlock.RowStart
                    columnStart = ProjectState.CurrentBlock.ColumnStart
                    rowEnd = ProjectState.CurrentBlock.RowEnd
                    columnEnd = ProjectState.CurrentBlock.ColumnEnd
                    If rowStart > rowEnd Then
                        rowStart = ProjectState.CurrentBlock.RowEnd
                        rowEnd = ProjectState.CurrentBlock.RowStart
                    End If
                    If columnStart > columnEnd Then
                        columnStart = ProjectState.CurrentBlock.ColumnEnd
                        columnEnd = ProjectState.CurrentBlock.ColumnStart
                    End If
                    blockLayer = layer
                    For row = rowStart To rowEnd
                        For column = columnStart To columnEnd
                            If IndexHelper.IsOccupied(row, column, blockLayer, ProjectState.Occupancy) Then
                                occupied = True
                            End If
                            If occupied Then Exit For
                        Next
                        If occupied Then Exit For
                    Next
            End Select
            If Not occupied Then
                result = True
            Else
                layerName = ProjectState.DetailModel.LayerNames(layer)
                Select Case Native.TrimEdges(tableName)
                    Case StringTable.DecodeAt9362Len12()
                        ProjectState.CurrentFitting = ProjectState.Fittings(tableIndex)
                    Case StringTable.DecodeAt9226Len14()
                        ProjectState.CurrentPlate = ProjectState.Plates(tableIndex)
                        ' The plate case selects no fitting. It writes the plate name into the
                        ' fitting that is already current.
                        ProjectState.CurrentFitting.PlateName = ProjectState.CurrentPlate.Name
                    Case Else
                        Return result
                End Select
                For linkIndex = 1 To UBound(ProjectState.Links)
                    If ProjectState.Links(linkIndex).JointIndex = jointIndex Then
                        ' The tag goes on CurrentFitting in both the fitting case and the plate
                        ' case.
                        ProjectState.CurrentFitting.Tag = StringTable.DecodeAt18376Len4() & ProjectState.Links(linkIndex).Number
                        Exit For
                    End If
                Next
                result = True
            End If
            Return result
        End Function

        Private Function IsCellBlocked(ByVal row As Integer, ByVal column As Integer) As Boolean
            Dim blocked As Boolean = False
            Return blocked
        End Function

        Private Sub ApplyNamedRule(ByVal jointIndex As Integer, ByVal layer As Integer, ByVal ruleName As String)
        End Sub
    End Class
End Namespace
