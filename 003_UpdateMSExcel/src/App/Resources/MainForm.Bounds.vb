' Resolves, for each entry in ProjectState.JointArray, the grid cell it sits in and the card
' record that describes it, then registers that card per sheet in Cache and builds the three-slot
' arrCells description of its ends and middle. ApplyEntry picks the cell and card. SetBounds and
' SetAltBounds load the shared "current" cell records for a grid position. FindIndex and
' FindAltIndex look up cards or records by key and layer. ResolveCell uses those four to test the
' cells before and after the current one, then swaps or copies card fields. ApplyOffsets shifts
' and trims coordinates and fills arrCells. Every method talks through the shared ProjectState
' "Current" fields, so each call overwrites what the previous one left, which is why ResolveCell
' saves and restores them around its probes.
Option Explicit On
Namespace App.Resources
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Loads entry intIdx, sets udtExcelCurrent (and on one branch udtTR_Current) to its cell, sets
    ''' udtCardCurrent from the card table chosen by its point id, fills derived card fields, and
    ''' records the card in Cache.CardsBySheet and the cell range in Cache.CellKeys. It returns
    ''' False, before any cache is touched, when the trimmed point id matches neither accepted
    ''' value, and True otherwise. intIdx is passed ByRef but is only read.
    ''' </summary>
    Private Function ApplyEntry(ByRef intIdx As Integer) As Boolean
        Dim dblCritical As Double, dblOffset As Double
        Dim lngCellId As Long
        Dim dblEndX As Double, dblEndY As Double, dblEndZ As Double
        Dim strCriticalText As String
        Dim intSheetIdx As Integer
        Dim strTimeKey As String
        Dim intCycle As Integer, intCellBorder As Integer, intPointTypeIdx As Integer, intRow As Integer, intCol As Integer, intLayer As Integer, intReportId As Integer
        Dim booResult As Boolean = False
        Dim intFontSize As Integer, intUnitId As Integer
        Dim strSheetName As String = ""

        ' Takes a snapshot of the entry's fields. TimeKey, Cycle, PointId, ParameterId and
        ' CriticalText are the ones that steer the lookups and cache keys below.
        intReportId = ProjectState.JointArray(intIdx).ReportId
        intUnitId = ProjectState.JointArray(intIdx).UnitId
        lngCellId = ProjectState.JointArray(intIdx).CellId
        strTimeKey = ProjectState.JointArray(intIdx).TimeKey
        intCycle = ProjectState.JointArray(intIdx).Cycle
        Dim strPointId As String = ProjectState.JointArray(intIdx).PointId
        Dim intParameterId As Integer = ProjectState.JointArray(intIdx).ParameterId
        dblCritical = ProjectState.JointArray(intIdx).CriticalValue
        intSheetIdx = ProjectState.JointArray(intIdx).SheetIndex
        strCriticalText = ProjectState.JointArray(intIdx).CriticalText
        dblOffset = ProjectState.JointArray(intIdx).Offset
        Dim dblStartX As Double = ProjectState.JointArray(intIdx).StartX
        Dim dblStartY As Double = ProjectState.JointArray(intIdx).StartY
        Dim dblStartZ As Double = ProjectState.JointArray(intIdx).StartZ
        dblEndX = ProjectState.JointArray(intIdx).EndX
        dblEndY = ProjectState.JointArray(intIdx).EndY
        dblEndZ = ProjectState.JointArray(intIdx).EndZ
        ' The indices start at zero, so whichever IndexHelper.LocateIndices overload runs, the
        ' values it is not given stay 0. intCellBorder in particular stays 0 on the Else branch,
        ' and it later picks the Text5 rewrite and is stored in the card's Count1. Likewise
        ' intPointTypeIdx stays 0 on the first branch.
        intRow = 0
        intCol = 0
        intLayer = 0
        intCellBorder = 0
        intPointTypeIdx = 0
        ' When the time key equals this table string, the cycle yields a row, column, layer and
        ' border, and both current records come straight from the four-index cell tables.
        ' Otherwise the key and cycle yield a layer and point-type index into udtExcelValue, and
        ' udtTR_Current keeps whatever the previous caller left in it.
        If strTimeKey = CStr(StringTable.DecodeAt4444Len12()) Then
            IndexHelper.LocateIndices(intCycle, intRow, intCol, intLayer, intCellBorder)
            ProjectState.udtExcelCurrent = ProjectState.udtExcelCllvalue(intRow, intCol, intLayer, intCellBorder)
            ProjectState.udtTR_Current = ProjectState.udtTR_Cllvalue(intRow, intCol, intLayer, intCellBorder)
        Else
            IndexHelper.LocateIndices(strTimeKey, intCycle, intLayer, intPointTypeIdx)
            ProjectState.udtExcelValueCurrent = ProjectState.udtExcelValue(intLayer, intPointTypeIdx)
            ' Converts the per-layer value record into the same Count/Measure layout the
            ' four-index tables use. Count1/Count2 are the range's start row and column and
            ' Count3/Count4 its end. ResolveCell, ApplyOffsets and the CellKeys entry below all
            ' read them in that sense.
            With ProjectState.udtExcelCurrent
                .Text1 = ProjectState.udtExcelValueCurrent.CellName
                .Count1 = ProjectState.udtExcelValueCurrent.Row
                .Count2 = ProjectState.udtExcelValueCurrent.Column
                .Count3 = ProjectState.udtExcelValueCurrent.MergeRow
                .Count4 = ProjectState.udtExcelValueCurrent.MergeColumn
                .Measure2 = ProjectState.udtExcelValueCurrent.Border
                .Measure3 = ProjectState.udtExcelValueCurrent.Transparency
            End With
        End If
        ' Starts at 1 and gains one for each of udtTR_Current.Text1 and Text2 that equals the same
        ' table string, giving 1, 2 or 3. For example, if only Text2 matches, the result is 2.
        intFontSize = 1
        If ProjectState.udtTR_Current.Text1 = CStr(StringTable.DecodeAt44Len2()) Then intFontSize = intFontSize + 1
        If ProjectState.udtTR_Current.Text2 = CStr(StringTable.DecodeAt44Len2()) Then intFontSize = intFontSize + 1

        Dim strExtendedPointId As String
        Dim stepKind As Matrix.Step
        Dim intScan As Integer
        Dim dictCards As Dictionary(Of String, Records.Card)
        ' The trimmed point id selects the card table, either udtCards or udtAltCards, indexed by
        ' ParameterId. It also sets AppSettings.LastError to a matching table string. Any other id
        ' leaves through Case Else with False, so neither cache gets an entry for it.
        Select Case Native.TrimEdges(strPointId)
            Case CStr(StringTable.DecodeAt18096Len12())
                ProjectState.udtCardCurrent = ProjectState.udtCards(intParameterId)
                AppSettings.LastError = CStr(StringTable.DecodeAt3478Len6())
            Case CStr(StringTable.DecodeAt18026Len12())
                ProjectState.udtCardCurrent = ProjectState.udtAltCards(intParameterId)
                AppSettings.LastError = CStr(StringTable.DecodeAt9076Len6())
            Case Else
                Return booResult
        End Select
        ' intLayer comes from whichever LocateIndices branch ran, so the sheet name, and with it
        ' the CardsBySheet and CellKeys keys, follow the entry's layer.
        strSheetName = ProjectState.DetailModel.SheetNames(intLayer)
        Cache.RegisterSheet(strSheetName, intLayer)
        ' Scans udtEntryLinks from index 1, so slot 0 is never examined, and stops at the first
        ' link whose EntryIndex is this entry. Its Number, after a fixed prefix, becomes Text11.
        ' When no link matches, Text11 keeps whatever the card already held.
        For intScan = 1 To UBound(ProjectState.udtEntryLinks)
            If ProjectState.udtEntryLinks(intScan).EntryIndex = intIdx Then
                ProjectState.udtCardCurrent.Text11 = CStr(StringTable.DecodeAt18376Len4()) & CStr(ProjectState.udtEntryLinks(intScan).Number)
                Exit For
            End If
        Next
        ' The card's Text5 is copied into a local and may be replaced here. Only the local
        ' changes, and only the local reaches ClassifyKind; the card's Text5 itself is not
        ' rewritten.
        stepKind = Nothing
        strExtendedPointId = ProjectState.udtCardCurrent.Text5
        ' Only one Text5 value is rewritten; every other value passes through unchanged. It
        ' becomes one of two codes, chosen by intCellBorder and by whether udtExcelCurrent.Text2
        ' equals a second table string. Border 1 with a match gives the first code and border 1
        ' without a match gives the second; any other border reverses this. For example, border 0
        ' with a matching Text2 gives the second code, the one from DecodeAt14496Len4.
        Select Case strExtendedPointId
            Case CStr(StringTable.DecodeAt4Len2())
                If intCellBorder = 1 Then
                    If ProjectState.udtExcelCurrent.Text2 = CStr(StringTable.DecodeAt14Len2()) Then
                        strExtendedPointId = CStr(StringTable.DecodeAt17840Len4())
                    Else
                        strExtendedPointId = CStr(StringTable.DecodeAt14496Len4())
                    End If
                Else
                    If ProjectState.udtExcelCurrent.Text2 = CStr(StringTable.DecodeAt14Len2()) Then
                        strExtendedPointId = CStr(StringTable.DecodeAt14496Len4())
                    Else
                        strExtendedPointId = CStr(StringTable.DecodeAt17840Len4())
                    End If
                End If
        End Select

        ' ClassifyKind turns the possibly rewritten id into a Matrix.Step. That step, together
        ' with card Measure5 to Measure8, is what UF_udtGetVBSValueID uses to produce Text12.
        stepKind = ClassifyKind(strExtendedPointId)
        ProjectState.udtCardCurrent.Text12 = UF_udtGetVBSValueID(ProjectState.udtCardCurrent.Measure5, ProjectState.udtCardCurrent.Measure6, ProjectState.udtCardCurrent.Measure7, ProjectState.udtCardCurrent.Measure8, False, stepKind)
        ProjectState.udtCardCurrent.Count1 = intCellBorder
        ProjectState.udtCardCurrent.Enabled = False

        ' CardsBySheet is a two-level map from sheet name to critical text to card. The first card
        ' stored for a given sheet and critical text stays; later entries with the same pair are
        ' ignored rather than replacing it. A sheet seen for the first time gets a new inner
        ' dictionary holding just this card.
        If Cache.CardsBySheet.ContainsKey(strSheetName) Then
            If Not Cache.CardsBySheet(strSheetName).ContainsKey(strCriticalText) Then
                Cache.CardsBySheet(strSheetName).Add(strCriticalText, ProjectState.udtCardCurrent)
            End If
        Else
            dictCards = New Dictionary(Of String, Records.Card)
            dictCards.Add(strCriticalText, ProjectState.udtCardCurrent)
            Cache.CardsBySheet.Add(strSheetName, dictCards)
        End If

        ' Entries with the alternate point id register no cell key. For the others the key is
        ' built from the sheet name, the row labels of Count1 and Count3 and the column labels of
        ' Count2 and Count4, so Count1 to Count4 must be valid indexes into RowLabels and
        ' ColumnLabels. As with the cards, the first critical text stored for a key stays.
        If strPointId <> CStr(StringTable.DecodeAt18026Len12()) Then
            If Not Cache.CellKeys.ContainsKey(String.Format(CStr(StringTable.DecodeAt12424Len38()), strSheetName, ProjectState.DetailModel.RowLabels(ProjectState.udtExcelCurrent.Count1), ProjectState.DetailModel.RowLabels(ProjectState.udtExcelCurrent.Count3), ProjectState.DetailModel.ColumnLabels(ProjectState.udtExcelCurrent.Count2), ProjectState.DetailModel.ColumnLabels(ProjectState.udtExcelCurrent.Count4))) Then
                Cache.CellKeys.Add(String.Format(CStr(StringTable.DecodeAt12424Len38()), strSheetName, ProjectState.DetailModel.RowLabels(ProjectState.udtExcelCurrent.Count1), ProjectState.DetailModel.RowLabels(ProjectState.udtExcelCurrent.Count3), ProjectState.DetailModel.ColumnLabels(ProjectState.udtExcelCurrent.Count2), ProjectState.DetailModel.ColumnLabels(ProjectState.udtExcelCurrent.Count4)), strCriticalText)
            End If
        End If

        ' Reached by both accepted point ids, whether or not either cache gained an entry.
        booResult = True
        Return booResult
    End Function

    ''' <summary>
    ''' Loads udtExcelCurrent and udtTR_Current for one grid position. For direction 0, row must be
    ''' in 0..RowCount+1 and column in 1..ColumnCount+1; direction 1 allows row 1..RowCount+1 and
    ''' column 0..ColumnCount+1. Other directions skip both checks. Layer must be between 1 and
    ''' LayerCount+1. For example, direction 1 with row 0 is rejected, while direction 0, row 0,
    ''' column 3, layer 2 loads entry (0,3,2,0).
    ''' </summary>
    Private Sub SetBounds(ByVal intRow As Integer, ByVal intCol As Integer, ByVal intLayer As Integer, ByVal intDirection As Integer)
        ' Resetting to entry (0,0,0,0) first means every rejected position, including a layer
        ' below 1, leaves callers with that default record. FindIndex then searches using the
        ' default record's Text1 and Measure5.
        ProjectState.udtExcelCurrent = ProjectState.udtExcelCllvalue(0, 0, 0, 0)
        ProjectState.udtTR_Current = ProjectState.udtTR_Cllvalue(0, 0, 0, 0)
        If intDirection = 0 Then
            If intRow < 0 Then Exit Sub
            If ProjectState.intRowCount + 1 < intRow Then Exit Sub
            If intCol < 1 Then Exit Sub
            If ProjectState.intColumnCount + 1 < intCol Then Exit Sub
        End If
        If intDirection = 1 Then
            If intRow < 1 Then Exit Sub
            If ProjectState.intRowCount + 1 < intRow Then Exit Sub
            If intCol < 0 Then Exit Sub
            If ProjectState.intColumnCount + 1 < intCol Then Exit Sub
        End If
        If intLayer >= 1 Then
            If ProjectState.intLayerCount + 1 < intLayer Then Exit Sub
            ProjectState.udtExcelCurrent = ProjectState.udtExcelCllvalue(intRow, intCol, intLayer, intDirection)
            ProjectState.udtTR_Current = ProjectState.udtTR_Cllvalue(intRow, intCol, intLayer, intDirection)
        End If
    End Sub

    ''' <summary>
    ''' Finds the card whose key equals strKey and has a non-zero map entry in intLayer, sets
    ''' udtCardCurrent to it and returns its index. udtExcelCurrent.Measure5 chooses the table: zero
    ''' uses udtCardIndex/udtCards, anything else the alternate pair, so SetBounds must run first.
    ''' With no match it returns 0 and leaves udtCardCurrent at udtCards(0), even on the alternate
    ''' branch.
    ''' </summary>
    Private Function FindIndex(ByVal intLayer As Integer, ByVal strKey As String) As Integer
        Dim intResult As Integer = 0
        ProjectState.udtCardCurrent = ProjectState.udtCards(0)
        Dim intScan As Integer, intScanAlt As Integer
        If ProjectState.udtExcelCurrent.Measure5 = 0 Then
            ' Scans key positions 1 through the length of Map's second dimension, taking the first
            ' position whose key matches and whose layer entry is non-zero. The map value is the
            ' index into the card table.
            For intScan = 1 To CInt(ProjectState.udtCardIndex.Map.GetLongLength(1))
                If ProjectState.udtCardIndex.Keys(intScan) = strKey AndAlso ProjectState.udtCardIndex.Map(intLayer, intScan) <> 0 Then
                    intResult = ProjectState.udtCardIndex.Map(intLayer, intScan)
                    ProjectState.udtCardCurrent = ProjectState.udtCards(intResult)
                    Exit For
                End If
            Next
        Else
            For intScanAlt = 1 To CInt(ProjectState.udtAltCardIndex.Map.GetLongLength(1))
                If ProjectState.udtAltCardIndex.Keys(intScanAlt) = strKey AndAlso ProjectState.udtAltCardIndex.Map(intLayer, intScanAlt) <> 0 Then
                    intResult = ProjectState.udtAltCardIndex.Map(intLayer, intScanAlt)
                    ProjectState.udtCardCurrent = ProjectState.udtAltCards(intResult)
                    Exit For
                End If
            Next
        End If
        Return intResult
    End Function

    ''' <summary>
    ''' Same bounds rules as SetBounds, but this loads the receipt and rack records. Every rejected
    ''' position leaves both at their (0,0,0,0) entries, which FindAltIndex then reads.
    ''' </summary>
    Private Sub SetAltBounds(ByVal intRow As Integer, ByVal intCol As Integer, ByVal intLayer As Integer, ByVal intDirection As Integer)
        ProjectState.udtReceiptCurrent.Text1 = ""
        ProjectState.udtReceiptCurrent = ProjectState.udtReceiptCllvalue(0, 0, 0, 0)
        ProjectState.udtRackCurrent = ProjectState.udtRackCllvalue(0, 0, 0, 0)
        If intDirection = 0 Then
            If intRow < 0 Then Exit Sub
            If ProjectState.intRowCount + 1 < intRow Then Exit Sub
            If intCol < 1 Then Exit Sub
            If ProjectState.intColumnCount + 1 < intCol Then Exit Sub
        End If
        If intDirection = 1 Then
            If intRow < 1 Then Exit Sub
            If ProjectState.intRowCount + 1 < intRow Then Exit Sub
            If intCol < 0 Then Exit Sub
            If ProjectState.intColumnCount + 1 < intCol Then Exit Sub
        End If
        If intLayer >= 1 Then
            If ProjectState.intLayerCount + 1 < intLayer Then Exit Sub
            ProjectState.udtReceiptCurrent = ProjectState.udtReceiptCllvalue(intRow, intCol, intLayer, intDirection)
            ProjectState.udtRackCurrent = ProjectState.udtRackCllvalue(intRow, intCol, intLayer, intDirection)
        End If
    End Sub

    ''' <summary>
    ''' Finds a record for strKey, sets udtRecordCurrent and returns its index, with 0 meaning none.
    ''' udtReceiptCurrent.Measure5 chooses the tables, so SetAltBounds must run first. Each branch
    ''' searches a linked index first and falls back to the plain index only when the linked search
    ''' returns 0. On a total miss udtRecordCurrent may be left at a linked table's entry 0 if the
    ''' linked search hit a key but returned 0; otherwise it stays at udtRecords(0).
    ''' </summary>
    Private Function FindAltIndex(ByVal intLayer As Integer, ByVal strKey As String) As Integer
        Dim intResult As Integer = 0
        ProjectState.udtRecordCurrent = ProjectState.udtRecords(0)
        Dim intScan1 As Integer, intScan2 As Integer, intScan3 As Integer, intScan4 As Integer
        If ProjectState.udtReceiptCurrent.Measure5 = 0 Then
            For intScan1 = 1 To CInt(ProjectState.udtLinkedRecordIndex.Map.GetLongLength(1))
                ' A linked hit is accepted on Map row 1, but the value returned comes from row
                ' intLayer. If that entry is 0, intResult stays 0, udtRecordCurrent has already
                ' been set to udtLinkedRecords(0), and the plain index is searched next.
                If ProjectState.udtLinkedRecordIndex.Keys(intScan1) = strKey AndAlso ProjectState.udtLinkedRecordIndex.Map(1, intScan1) <> 0 Then
                    intResult = ProjectState.udtLinkedRecordIndex.Map(intLayer, intScan1)
                    ProjectState.udtRecordCurrent = ProjectState.udtLinkedRecords(intResult)
                    Exit For
                End If
            Next
            If intResult = 0 Then
                For intScan2 = 1 To CInt(ProjectState.udtRecordIndex.Map.GetLongLength(1))
                    If ProjectState.udtRecordIndex.Keys(intScan2) = strKey AndAlso ProjectState.udtRecordIndex.Map(intLayer, intScan2) <> 0 Then
                        intResult = ProjectState.udtRecordIndex.Map(intLayer, intScan2)
                        ProjectState.udtRecordCurrent = ProjectState.udtRecords(intResult)
                        Exit For
                    End If
                Next
            End If
        Else
            ' On this branch the alternate linked index is checked and read on Map row 1 for every
            ' layer. Only the fallback below uses intLayer.
            For intScan3 = 1 To CInt(ProjectState.udtAltLinkedRecordIndex.Map.GetLongLength(1))
                If ProjectState.udtAltLinkedRecordIndex.Keys(intScan3) = strKey AndAlso ProjectState.udtAltLinkedRecordIndex.Map(1, intScan3) <> 0 Then
                    intResult = ProjectState.udtAltLinkedRecordIndex.Map(1, intScan3)
                    ProjectState.udtRecordCurrent = ProjectState.udtAltLinkedRecords(intResult)
                    Exit For
                End If
            Next
            If intResult = 0 Then
                For intScan4 = 1 To CInt(ProjectState.udtAltRecordIndex.Map.GetLongLength(1))
                    If ProjectState.udtAltRecordIndex.Keys(intScan4) = strKey AndAlso ProjectState.udtAltRecordIndex.Map(intLayer, intScan4) <> 0 Then
                        intResult = ProjectState.udtAltRecordIndex.Map(intLayer, intScan4)
                        ProjectState.udtRecordCurrent = ProjectState.udtAltRecords(intResult)
                        Exit For
                    End If
                Next
            End If
        End If
        Return intResult
    End Function

    ''' <summary>
    ''' Decides how the current card's two end groups should relate, from whether the cells before
    ''' and after the current cell along intDirection also carry cards or records. It expects every
    ''' ProjectState "Current" record to describe the cell being resolved. It probes with
    ''' SetBounds/FindIndex and SetAltBounds/FindAltIndex, restores all six records, then picks mode
    ''' 0 to 3 and swaps or copies fields within udtCardCurrent.
    ''' </summary>
    Private Sub ResolveCell(ByVal intLayer As Integer, ByVal intDirection As Integer)
        Dim blnPrev As Boolean, blnNext As Boolean, blnOnce As Boolean
        Dim intMode As Integer
        Dim udtRack As Catalog.Rack
        Dim udtReceipt As Catalog.Receipt2
        Dim intAltIdx As Integer
        Dim udtRecord As Records.Record
        Dim udtShelf As Catalog.Shelf2
        Dim udtTag As Catalog.Tag
        Dim intIdx As Integer
        Dim udtCard As Records.Card

        ' The probes below overwrite all six current records. Without these copies, and the
        ' restore after the loop, the final field changes would land on whichever card the last
        ' probe left current.
        udtCard = ProjectState.udtCardCurrent
        udtShelf = ProjectState.udtExcelCurrent
        udtTag = ProjectState.udtTR_Current
        udtRecord = ProjectState.udtRecordCurrent
        udtReceipt = ProjectState.udtReceiptCurrent
        udtRack = ProjectState.udtRackCurrent
        intMode = 0
        blnOnce = True
        blnPrev = False
        blnNext = False
        ' blnOnce makes the body run at most once. Exit Do is just an early jump to the restore,
        ' with both neighbour flags still False.
        Do While blnOnce
            ' Probing happens only for cards whose Text2 equals this table string, and only when
            ' the cell's Measure5 is exactly zero; a positive or negative value leaves at once.
            ' Cards with any other Text2 skip probing and end up in mode 0.
            If ProjectState.udtCardCurrent.Text2 = CStr(StringTable.DecodeAt386Len2()) Then
                If ProjectState.udtExcelCurrent.Measure5 > 0 Then
                    intMode = 1
                    Exit Do
                End If
                If ProjectState.udtExcelCurrent.Measure5 < 0 Then Exit Do
                Dim intMergeRow As Integer
                Dim intRow As Integer = ProjectState.udtExcelCurrent.Count1
                Dim intMergeCol As Integer
                Dim intCol As Integer = ProjectState.udtExcelCurrent.Count2
                blnPrev = False
                intMergeRow = ProjectState.udtExcelCurrent.Count3
                intMergeCol = ProjectState.udtExcelCurrent.Count4
                blnNext = False
                ' Direction 0 works along rows. The previous neighbour is row Count1-1 in the same
                ' column, and the next is the cell at (Count3, Count4). Starting at row 1 or
                ' earlier means no previous; Count3 at or beyond RowCount+1 means no next. For
                ' example, Count1=4, Count3=6 and RowCount=10 probe row 3 and the cell at row 6.
                If intDirection = 0 Then
                    If intRow <= 1 Then
                        blnPrev = False
                    Else
                        ' A neighbour counts only if its Text1 key finds a card with FindIndex and
                        ' that neighbour's Measure5 is zero. If no card is found, the
                        ' receipt/record tables are tried with the receipt's Text1 under the same
                        ' zero-Measure5 rule. FindIndex never returns a negative number, so the
                        ' ElseIf covers every miss.
                        SetBounds(intRow - 1, intCol, intLayer, intDirection)
                        intIdx = FindIndex(intLayer, Native.TrimEdges(ProjectState.udtExcelCurrent.Text1))
                        If intIdx > 0 Then
                            blnPrev = True
                            If ProjectState.udtExcelCurrent.Measure5 <> 0 Then
                                blnPrev = False
                            End If
                        ElseIf intIdx = 0 Then
                            SetAltBounds(intRow - 1, intCol, intLayer, intDirection)
                            intAltIdx = FindAltIndex(intLayer, Native.TrimEdges(ProjectState.udtReceiptCurrent.Text1))
                            If intAltIdx = 0 Then
                                blnPrev = False
                            ElseIf intAltIdx > 0 Then
                                blnPrev = True
                                If ProjectState.udtReceiptCurrent.Measure5 <> 0 Then
                                    blnPrev = False
                                End If
                            End If
                        End If
                    End If
                    If intMergeRow >= ProjectState.intRowCount + 1 Then
                        blnNext = False
                    Else
                        ' The next neighbour is probed at the range's end corner (Count3, Count4)
                        ' with the same two-stage card-then-record test used for the previous
                        ' neighbour.
                        SetBounds(intMergeRow, intMergeCol, intLayer, intDirection)
                        intIdx = FindIndex(intLayer, Native.TrimEdges(ProjectState.udtExcelCurrent.Text1))
                        If intIdx > 0 Then
                            blnNext = True
                            If ProjectState.udtExcelCurrent.Measure5 <> 0 Then
                                blnNext = False
                            End If
                        ElseIf intIdx = 0 Then
                            SetAltBounds(intMergeRow, intMergeCol, intLayer, intDirection)
                            intAltIdx = FindAltIndex(intLayer, Native.TrimEdges(ProjectState.udtReceiptCurrent.Text1))
                            If intAltIdx = 0 Then
                                blnNext = False
                            ElseIf intAltIdx > 0 Then
                                blnNext = True
                                If ProjectState.udtReceiptCurrent.Measure5 <> 0 Then
                                    blnNext = False
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Any direction other than 0 works along columns. The previous neighbour is
                    ' column Count2-1 in the same row, the next is again (Count3, Count4), and the
                    ' limits are column 1 and ColumnCount+1.
                    If intCol <= 1 Then
                        blnPrev = False
                    Else
                        SetBounds(intRow, intCol - 1, intLayer, intDirection)
                        intIdx = FindIndex(intLayer, Native.TrimEdges(ProjectState.udtExcelCurrent.Text1))
                        If intIdx > 0 Then
                            blnPrev = True
                            If ProjectState.udtExcelCurrent.Measure5 <> 0 Then
                                blnPrev = False
                            End If
                        ElseIf intIdx = 0 Then
                            SetAltBounds(intRow, intCol - 1, intLayer, intDirection)
                            intAltIdx = FindAltIndex(intLayer, Native.TrimEdges(ProjectState.udtReceiptCurrent.Text1))
                            If intAltIdx = 0 Then
                                blnPrev = False
                            ElseIf intAltIdx > 0 Then
                                blnPrev = True
                                If ProjectState.udtReceiptCurrent.Measure5 <> 0 Then
                                    blnPrev = False
                                End If
                            End If
                        End If
                    End If
                    If intMergeCol >= ProjectState.intColumnCount + 1 Then
                        blnNext = False
                    Else
                        SetBounds(intMergeRow, intMergeCol, intLayer, intDirection)
                        intIdx = FindIndex(intLayer, Native.TrimEdges(ProjectState.udtExcelCurrent.Text1))
                        If intIdx > 0 Then
                            blnNext = True
                            If ProjectState.udtExcelCurrent.Measure5 <> 0 Then
                                blnNext = False
                            End If
                        ElseIf intIdx = 0 Then
                            SetAltBounds(intMergeRow, intMergeCol, intLayer, intDirection)
                            intAltIdx = FindAltIndex(intLayer, Native.TrimEdges(ProjectState.udtReceiptCurrent.Text1))
                            If intAltIdx = 0 Then
                                blnNext = False
                            ElseIf intAltIdx > 0 Then
                                blnNext = True
                                If ProjectState.udtReceiptCurrent.Measure5 <> 0 Then
                                    blnNext = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            blnOnce = False
        Loop

        ' Puts back every record the probes replaced, so the flags and mode below act on the
        ' original cell and card.
        ProjectState.udtCardCurrent = udtCard
        ProjectState.udtExcelCurrent = udtShelf
        ProjectState.udtTR_Current = udtTag
        ProjectState.udtRecordCurrent = udtRecord
        ProjectState.udtReceiptCurrent = udtReceipt
        ProjectState.udtRackCurrent = udtRack
        intMode = 0
        ' A neighbour that was not found is still treated as present when the cell's udtTR_Current
        ' Measure1 (for the previous side) or Measure2 (for the next side) is zero or negative.
        If Not blnPrev AndAlso ProjectState.udtTR_Current.Measure1 <= 0 Then
            blnPrev = True
        End If
        If Not blnNext AndAlso ProjectState.udtTR_Current.Measure2 <= 0 Then
            blnNext = True
        End If
        ' Flag combinations map to modes: next only gives 0, previous only gives 1, both give 2
        ' and neither gives 3. A card with a different Text2 always gets mode 0, which changes
        ' nothing.
        If ProjectState.udtCardCurrent.Text2 = CStr(StringTable.DecodeAt386Len2()) Then
            If Not blnPrev AndAlso blnNext Then
                intMode = 0
            End If
            If blnPrev AndAlso Not blnNext Then
                intMode = 1
            End If
            If blnPrev AndAlso blnNext Then
                intMode = 2
            End If
            If Not blnPrev AndAlso Not blnNext Then
                intMode = 3
            End If
        Else
            intMode = 0
        End If

        ' Mode 1 exchanges the first end group (Text3, Text4, Measure1–4, 13, 15, 16, 21) with the
        ' second (Text7, Text8, Measure9–12, 14, 19, 20, 23), field by field. Every source value
        ' is read through udtSwap, taken before any assignment, so the first half's writes do not
        ' feed the second half.
        If intMode = 1 Then
            Dim udtSwap As Records.Card
            udtSwap = ProjectState.udtCardCurrent
            ProjectState.udtCardCurrent.Text3 = udtSwap.Text7
            ProjectState.udtCardCurrent.Measure1 = udtSwap.Measure9
            ProjectState.udtCardCurrent.Measure2 = udtSwap.Measure10
            ProjectState.udtCardCurrent.Measure3 = udtSwap.Measure11
            ProjectState.udtCardCurrent.Measure4 = udtSwap.Measure12
            ProjectState.udtCardCurrent.Measure21 = udtSwap.Measure23
            ProjectState.udtCardCurrent.Text4 = udtSwap.Text8
            ProjectState.udtCardCurrent.Measure15 = udtSwap.Measure19
            ProjectState.udtCardCurrent.Measure16 = udtSwap.Measure20
            ProjectState.udtCardCurrent.Measure13 = udtSwap.Measure14
            ProjectState.udtCardCurrent.Text7 = udtSwap.Text3
            ProjectState.udtCardCurrent.Measure9 = udtSwap.Measure1
            ProjectState.udtCardCurrent.Measure10 = udtSwap.Measure2
            ProjectState.udtCardCurrent.Measure11 = udtSwap.Measure3
            ProjectState.udtCardCurrent.Measure12 = udtSwap.Measure4
            ProjectState.udtCardCurrent.Measure23 = udtSwap.Measure21
            ProjectState.udtCardCurrent.Text8 = udtSwap.Text4
            ProjectState.udtCardCurrent.Measure19 = udtSwap.Measure15
            ProjectState.udtCardCurrent.Measure20 = udtSwap.Measure16
            ProjectState.udtCardCurrent.Measure14 = udtSwap.Measure13
            udtSwap = Nothing
        End If
        ' Mode 2 copies the second group over the first, so both ends carry the second group's
        ' values. Mode 3 below does the reverse.
        If intMode = 2 Then
            ProjectState.udtCardCurrent.Text3 = ProjectState.udtCardCurrent.Text7
            ProjectState.udtCardCurrent.Measure1 = ProjectState.udtCardCurrent.Measure9
            ProjectState.udtCardCurrent.Measure2 = ProjectState.udtCardCurrent.Measure10
            ProjectState.udtCardCurrent.Measure3 = ProjectState.udtCardCurrent.Measure11
            ProjectState.udtCardCurrent.Measure4 = ProjectState.udtCardCurrent.Measure12
            ProjectState.udtCardCurrent.Measure21 = ProjectState.udtCardCurrent.Measure23
            ProjectState.udtCardCurrent.Text4 = ProjectState.udtCardCurrent.Text8
            ProjectState.udtCardCurrent.Measure15 = ProjectState.udtCardCurrent.Measure19
            ProjectState.udtCardCurrent.Measure16 = ProjectState.udtCardCurrent.Measure20
            ProjectState.udtCardCurrent.Measure13 = ProjectState.udtCardCurrent.Measure14
        End If
        If intMode = 3 Then
            ProjectState.udtCardCurrent.Text7 = ProjectState.udtCardCurrent.Text3
            ProjectState.udtCardCurrent.Measure9 = ProjectState.udtCardCurrent.Measure1
            ProjectState.udtCardCurrent.Measure10 = ProjectState.udtCardCurrent.Measure2
            ProjectState.udtCardCurrent.Measure11 = ProjectState.udtCardCurrent.Measure3
            ProjectState.udtCardCurrent.Measure12 = ProjectState.udtCardCurrent.Measure4
            ProjectState.udtCardCurrent.Measure23 = ProjectState.udtCardCurrent.Measure21
            ProjectState.udtCardCurrent.Text8 = ProjectState.udtCardCurrent.Text4
            ProjectState.udtCardCurrent.Measure19 = ProjectState.udtCardCurrent.Measure15
            ProjectState.udtCardCurrent.Measure20 = ProjectState.udtCardCurrent.Measure16
            ProjectState.udtCardCurrent.Measure14 = ProjectState.udtCardCurrent.Measure13
        End If
    End Sub

    Private Sub ReserveSlot(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnApply As Boolean, ByVal bytMode As Byte, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer)
    End Sub

    Private Sub ReserveFlags(ByVal intRow As Integer, ByVal intCol As Integer, ByVal blnFirst As Boolean, ByVal blnSecond As Boolean)
    End Sub

    ''' <summary>
    ''' Returns the entry's start and end points, shifted by the project origin and, when a stored
    ''' slot matches, projected. It then fills arrCells(1) to arrCells(3) from udtCardCurrent and
    ''' udtExcelCurrent, sets strSide from the sign of udtExcelCurrent.Measure5 and, for
    ''' three-segment entries, strJoin from neighbouring grid cells. It relies on the current card
    ''' and cell already being set. arrCells must hold indexes 1 to 3; index 0 is not touched.
    ''' </summary>
    Private Sub ApplyOffsets(ByVal intIdx As Integer, ByRef dblStartX As Double, ByRef dblStartY As Double, ByRef dblStartZ As Double, ByRef dblEndX As Double, ByRef dblEndY As Double, ByRef dblEndZ As Double, ByVal intGridLayer As Integer, ByRef strJoin As String, ByRef strSide As String, Optional ByRef arrCells As Cell2() = Nothing, Optional ByVal blnFlag As Boolean = False)
        Dim intDirection As Integer, intRow As Integer, intCol As Integer, intLayer As Integer
        Dim dblPointX As Double, dblPointY As Double, dblPointZ As Double

        ' The AppSettings origin values pass through UnitConverter.FeetToMillimeters before being
        ' added to both endpoints. These shifted values are what the slot projection below starts
        ' from.
        dblStartX = ProjectState.JointArray(intIdx).StartX + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
        dblStartY = ProjectState.JointArray(intIdx).StartY + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
        dblStartZ = ProjectState.JointArray(intIdx).StartZ + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        dblEndX = ProjectState.JointArray(intIdx).EndX + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
        dblEndY = ProjectState.JointArray(intIdx).EndY + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
        dblEndZ = ProjectState.JointArray(intIdx).EndZ + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        Dim intSegmentCount As Integer
        Dim blnPrevCol As Boolean
        Dim intMergeRow As Integer, intMergeCol As Integer, intMergeLayer As Integer, intEndRow As Integer, intEndCol As Integer
        Dim intCycle As Integer = ProjectState.JointArray(intIdx).Cycle
        Dim intSameRow As Integer, intSlot As Integer
        Dim blnPrevRow As Boolean, blnNextRow As Boolean
        Dim intSeg As Integer, intSegLimit As Integer, intCellRow As Integer, intCellCol As Integer, intCellLayer As Integer, intStartRow As Integer, intStartCol As Integer
        Dim blnNextCol As Boolean
        Dim intKindRaw As Integer, intKind As Integer

        ' Slot trimming is skipped for the alternate point id and for report id 3202. For those
        ' entries the endpoints keep just the origin shift.
        If ProjectState.JointArray(intIdx).PointId <> CStr(StringTable.DecodeAt18026Len12()) AndAlso ProjectState.JointArray(intIdx).ReportId <> 3202 Then
            ' Only intLayer from this call is used here; the range's start and end cells come from
            ' udtExcelCurrent's Count fields.
            IndexHelper.LocateIndices(intCycle, intRow, intCol, intLayer, intDirection)
            intStartRow = ProjectState.udtExcelCurrent.Count1
            intStartCol = ProjectState.udtExcelCurrent.Count2
            intEndRow = ProjectState.udtExcelCurrent.Count3
            intEndCol = ProjectState.udtExcelCurrent.Count4
            ' A missing slot array is created with one element, and nothing is trimmed on that
            ' call. Slots are searched only when slot 0 has at least one non-zero MinX, MinY,
            ' MaxX, MaxY, ScaleX or ScaleY.
            If _cellSlots Is Nothing Then
                ReDim _cellSlots(0)
            ElseIf Not (_cellSlots(0).MinX = 0 And _cellSlots(0).MinY = 0 And _cellSlots(0).MaxX = 0 And _cellSlots(0).MaxY = 0 And _cellSlots(0).ScaleX = 0 And _cellSlots(0).ScaleY = 0) Then
                ' The first slot whose Left and Top equal the range's start row and column, and
                ' whose Zoom equals intLayer-1, replaces the start point. The loop below does the
                ' same for the end cell.
                For intSlot = 0 To UBound(_cellSlots)
                    If _cellSlots(intSlot).Left = intStartRow And _cellSlots(intSlot).Top = intStartCol And _cellSlots(intSlot).Zoom = intLayer - 1 Then
                        ' Only the three-coordinate results are stored. That call receives the end
                        ' point before the start point, and its output becomes the new start; the
                        ' end-point loop passes them the other way round.
                        Geometry.ProjectPoint(_cellSlots(intSlot).MaxY, _cellSlots(intSlot).ScaleX, dblStartX, dblStartY, dblEndX, dblEndY, dblPointX, dblPointY)
                        Geometry.ProjectPoint(dblEndX, dblEndY, dblEndZ, dblStartX, dblStartY, dblStartZ, dblPointX, dblPointY, dblPointZ)
                        dblStartX = dblPointX
                        dblStartY = dblPointY
                        dblStartZ = dblPointZ
                        Exit For
                    End If
                Next
                For intSlot = 0 To UBound(_cellSlots)
                    If _cellSlots(intSlot).Left = intEndRow And _cellSlots(intSlot).Top = intEndCol And _cellSlots(intSlot).Zoom = intLayer - 1 Then
                        Geometry.ProjectPoint(_cellSlots(intSlot).MaxY, _cellSlots(intSlot).ScaleX, dblStartX, dblStartY, dblEndX, dblEndY, dblPointX, dblPointY)
                        Geometry.ProjectPoint(dblStartX, dblStartY, dblStartZ, dblEndX, dblEndY, dblEndZ, dblPointX, dblPointY, dblPointZ)
                        dblEndX = dblPointX
                        dblEndY = dblPointY
                        dblEndZ = dblPointZ
                        Exit For
                    End If
                Next
            End If
        End If

        ' Default loading puts the first end group in cell 1 (Text3, Measure1–4, 21, End
        ' Measure13, Start cell Measure2) and the second in cell 3 (Text7, Measure9–12, 23, End
        ' Measure14, Start cell Measure3). Cell 2 gets the Measure5/6 range and Text5. All three
        ' start disabled, and the segment loop decides which are used.
        arrCells(2).Minimum = ProjectState.udtCardCurrent.Measure5
        arrCells(2).Maximum = ProjectState.udtCardCurrent.Measure6
        arrCells(2).Origin = ProjectState.udtCardCurrent.Measure4
        arrCells(2).Step = ProjectState.udtCardCurrent.Measure3
        arrCells(2).Tension = ProjectState.udtCardCurrent.Measure22
        arrCells(2).Lower = ProjectState.udtCardCurrent.Measure5
        arrCells(2).Upper = ProjectState.udtCardCurrent.Measure6
        arrCells(2).Deviation = ProjectState.udtCardCurrent.Measure12
        arrCells(2).Mean = ProjectState.udtCardCurrent.Measure11
        arrCells(2).Weight = ProjectState.udtCardCurrent.Measure22
        arrCells(2).IsEnabled = False
        arrCells(2).Label = ProjectState.udtCardCurrent.Text5
        arrCells(1).Minimum = ProjectState.udtCardCurrent.Measure1
        arrCells(1).Maximum = ProjectState.udtCardCurrent.Measure2
        arrCells(1).Origin = ProjectState.udtCardCurrent.Measure4
        arrCells(1).Step = ProjectState.udtCardCurrent.Measure3
        arrCells(1).Tension = ProjectState.udtCardCurrent.Measure21
        arrCells(1).Lower = ProjectState.udtCardCurrent.Measure5
        arrCells(1).Upper = ProjectState.udtCardCurrent.Measure6
        arrCells(1).Deviation = ProjectState.udtCardCurrent.Measure4
        arrCells(1).Mean = ProjectState.udtCardCurrent.Measure3
        arrCells(1).Weight = ProjectState.udtCardCurrent.Measure21
        arrCells(1).End = ProjectState.udtCardCurrent.Measure13
        arrCells(1).Start = ProjectState.udtExcelCurrent.Measure2
        arrCells(1).IsEnabled = False
        arrCells(1).Label = ProjectState.udtCardCurrent.Text3
        arrCells(3).Minimum = ProjectState.udtCardCurrent.Measure5
        arrCells(3).Maximum = ProjectState.udtCardCurrent.Measure6
        arrCells(3).Origin = ProjectState.udtCardCurrent.Measure12
        arrCells(3).Step = ProjectState.udtCardCurrent.Measure11
        arrCells(3).Tension = ProjectState.udtCardCurrent.Measure23
        arrCells(3).Lower = ProjectState.udtCardCurrent.Measure9
        arrCells(3).Upper = ProjectState.udtCardCurrent.Measure10
        arrCells(3).Deviation = ProjectState.udtCardCurrent.Measure12
        arrCells(3).Mean = ProjectState.udtCardCurrent.Measure11
        arrCells(3).Weight = ProjectState.udtCardCurrent.Measure23
        arrCells(3).End = ProjectState.udtCardCurrent.Measure14
        arrCells(3).Start = ProjectState.udtExcelCurrent.Measure3
        arrCells(3).IsEnabled = False
        arrCells(3).Label = ProjectState.udtCardCurrent.Text7
        ' Visits segments 1, 4, 7 and so on up to UnitId, and each visited segment's Position
        ' chooses a cell, with 0 meaning cell 2. For example, UnitId 9 visits 1, 4 and 7, giving
        ' intSegmentCount 3. The count grows for every visited segment, enabled or not.
        intSegmentCount = 0
        intSegLimit = ProjectState.JointArray(intIdx).UnitId
        For intSeg = 1 To intSegLimit Step 3
            intKindRaw = CInt(ProjectState.JointArray(intIdx).Segments(intSeg).Position)
            intKind = intKindRaw
            If intKind = 0 Then
                intKind = 2
            End If
            ' No cell is enabled when Text5, Text3 or Text7 equals this table string. An enabled
            ' cell 1 or 3 takes the other group's cell Measure as Start, swapped from the
            ' defaults, and cell 2 switches its Origin and Step to Measure8 and Measure7.
            If Not (ProjectState.udtCardCurrent.Text5 = CStr(StringTable.DecodeAt266Len2()) Or ProjectState.udtCardCurrent.Text3 = CStr(StringTable.DecodeAt266Len2()) Or ProjectState.udtCardCurrent.Text7 = CStr(StringTable.DecodeAt266Len2())) Then
                arrCells(intKind).IsEnabled = True
                Select Case intKind
                    Case 1
                        arrCells(intKind).Start = ProjectState.udtExcelCurrent.Measure3
                    Case 3
                        arrCells(intKind).Start = ProjectState.udtExcelCurrent.Measure2
                End Select
                Select Case intKind
                    Case 1
                        arrCells(intKind).Minimum = ProjectState.udtCardCurrent.Measure1
                        arrCells(intKind).Maximum = ProjectState.udtCardCurrent.Measure2
                        arrCells(intKind).Origin = ProjectState.udtCardCurrent.Measure4
                        arrCells(intKind).Step = ProjectState.udtCardCurrent.Measure3
                        arrCells(intKind).Tension = ProjectState.udtCardCurrent.Measure21
                    Case 2
                        arrCells(intKind).Minimum = ProjectState.udtCardCurrent.Measure5
                        arrCells(intKind).Maximum = ProjectState.udtCardCurrent.Measure6
                        arrCells(intKind).Origin = ProjectState.udtCardCurrent.Measure8
                        arrCells(intKind).Step = ProjectState.udtCardCurrent.Measure7
                        arrCells(intKind).Tension = ProjectState.udtCardCurrent.Measure22
                    Case 3
                        arrCells(intKind).Minimum = ProjectState.udtCardCurrent.Measure9
                        arrCells(intKind).Maximum = ProjectState.udtCardCurrent.Measure10
                        arrCells(intKind).Origin = ProjectState.udtCardCurrent.Measure12
                        arrCells(intKind).Step = ProjectState.udtCardCurrent.Measure11
                        arrCells(intKind).Tension = ProjectState.udtCardCurrent.Measure23
                End Select
            End If
            intSegmentCount = intSegmentCount + 1
        Next

        ' When all three groups share the same minimum, maximum, step, origin and tension, and
        ' both end lengths Measure13 and Measure14 are zero, only the middle cell is enabled,
        ' whatever the segments said.
        If (ProjectState.udtCardCurrent.Measure5 = ProjectState.udtCardCurrent.Measure1 And ProjectState.udtCardCurrent.Measure5 = ProjectState.udtCardCurrent.Measure9) AndAlso (ProjectState.udtCardCurrent.Measure6 = ProjectState.udtCardCurrent.Measure2 And ProjectState.udtCardCurrent.Measure6 = ProjectState.udtCardCurrent.Measure10) AndAlso (ProjectState.udtCardCurrent.Measure7 = ProjectState.udtCardCurrent.Measure3 And ProjectState.udtCardCurrent.Measure7 = ProjectState.udtCardCurrent.Measure11) AndAlso (ProjectState.udtCardCurrent.Measure8 = ProjectState.udtCardCurrent.Measure4 And ProjectState.udtCardCurrent.Measure8 = ProjectState.udtCardCurrent.Measure12) AndAlso (ProjectState.udtCardCurrent.Measure22 = ProjectState.udtCardCurrent.Measure21 And ProjectState.udtCardCurrent.Measure22 = ProjectState.udtCardCurrent.Measure23) AndAlso ProjectState.udtCardCurrent.Measure13 = 0 AndAlso ProjectState.udtCardCurrent.Measure14 = 0 Then
            arrCells(1).IsEnabled = False
            arrCells(3).IsEnabled = False
            arrCells(2).IsEnabled = True
        End If

        ' The sign of udtExcelCurrent.Measure5 picks one of three side codes. With exactly two
        ' segments, a positive value turns cell 3 into a copy of the middle group, with End equal
        ' to half of |Measure5| minus cell 1's End; a negative value does the same for cell 1. For
        ' example, Measure5 -500 with cell 3 End 100 gives cell 1 End 200.
        strSide = CStr(StringTable.DecodeAt32Len2())
        If ProjectState.udtExcelCurrent.Measure5 = 0 Then
            strSide = CStr(StringTable.DecodeAt32Len2())
        ElseIf ProjectState.udtExcelCurrent.Measure5 > 0 Then
            strSide = CStr(StringTable.DecodeAt18Len2())
            If intSegmentCount = 2 Then
                arrCells(3).Maximum = ProjectState.udtCardCurrent.Measure6
                arrCells(3).Minimum = ProjectState.udtCardCurrent.Measure5
                arrCells(3).Origin = ProjectState.udtCardCurrent.Measure8
                arrCells(3).Step = ProjectState.udtCardCurrent.Measure7
                arrCells(3).Tension = ProjectState.udtCardCurrent.Measure22
                arrCells(3).End = (Math.Abs(ProjectState.udtExcelCurrent.Measure5) - arrCells(1).End) / 2
            End If
        Else
            strSide = CStr(StringTable.DecodeAt12Len2())
            If intSegmentCount = 2 Then
                arrCells(1).Maximum = ProjectState.udtCardCurrent.Measure6
                arrCells(1).Minimum = ProjectState.udtCardCurrent.Measure5
                arrCells(1).Origin = ProjectState.udtCardCurrent.Measure8
                arrCells(1).Step = ProjectState.udtCardCurrent.Measure7
                arrCells(1).Tension = ProjectState.udtCardCurrent.Measure22
                arrCells(1).End = (Math.Abs(ProjectState.udtExcelCurrent.Measure5) - arrCells(3).End) / 2
            End If
        End If

        ' Reads the range's start and end cells for the neighbour test below. Both are looked up
        ' in the grid layer passed by the caller, not the one LocateIndices returned.
        intCellRow = ProjectState.udtExcelCurrent.Count1
        intCellCol = ProjectState.udtExcelCurrent.Count2
        intCellLayer = intGridLayer
        intMergeRow = ProjectState.udtExcelCurrent.Count3
        intMergeCol = ProjectState.udtExcelCurrent.Count4
        intMergeLayer = intGridLayer
        intSameRow = 0
        blnNextCol = False
        blnPrevCol = False
        blnPrevRow = False
        blnNextRow = False
        ' strJoin stays empty unless the entry has exactly three segments and a qualifying Text2.
        strJoin = ""
        ' intSameRow is 1 when the range starts and ends on one row. It also serves as the fourth
        ' index into udtExcelCllvalue, so same-row ranges read the direction-1 tables.
        If intCellRow = intMergeRow Then
            intSameRow = 1
        Else
            intSameRow = 0
        End If
        If intSegmentCount = 3 AndAlso (ProjectState.udtCardCurrent.Text2 = CStr(StringTable.DecodeAt386Len2()) Or ProjectState.udtCardCurrent.Text2 = CStr(StringTable.DecodeAt36Len2())) Then
            If intSameRow = 1 Then
                ' Along a row, a neighbour exists when its Count1 to Count4 are not all zero. The
                ' previous neighbour is column Count2-1; the next is the cell at (Count3, Count4).
                ' A range ending at ColumnCount+1 checks only the previous side, and one starting
                ' at column 1 checks only the next. The first test wins when both hold.
                If intMergeCol = ProjectState.intColumnCount + 1 Then
                    If ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count4 = 0 Then
                        blnNextCol = False
                        blnPrevCol = False
                    Else
                        blnNextCol = False
                        blnPrevCol = True
                    End If
                ElseIf intCellCol = 1 Then
                    If ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count4 = 0 Then
                        blnNextCol = False
                        blnPrevCol = False
                    Else
                        blnNextCol = True
                        blnPrevCol = False
                    End If
                Else
                    If ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intCellRow, intCellCol - 1, intGridLayer, intSameRow).Count4 = 0 Then
                        blnPrevCol = False
                    Else
                        blnPrevCol = True
                    End If
                    If ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intMergeCol, intGridLayer, intSameRow).Count4 = 0 Then
                        blnNextCol = False
                    Else
                        blnNextCol = True
                    End If
                End If
                ' Column flags map to the four join codes in this order: both, previous only,
                ' neither, next only.
                If blnPrevCol And blnNextCol Then
                    strJoin = CStr(StringTable.DecodeAt17310Len6())
                ElseIf blnPrevCol And Not blnNextCol Then
                    strJoin = CStr(StringTable.DecodeAt17242Len6())
                ElseIf Not blnPrevCol And Not blnNextCol Then
                    strJoin = CStr(StringTable.DecodeAt17182Len6())
                ElseIf Not blnPrevCol And blnNextCol Then
                    strJoin = CStr(StringTable.DecodeAt17220Len6())
                End If
            Else
                ' Across rows, the previous neighbour is row Count1-1 and the next is (Count3,
                ' Count2), using the start column. Starting at row 1 checks only the next side,
                ' and ending at RowCount+1 checks only the previous.
                If intCellRow = 1 Then
                    If ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count4 = 0 Then
                        blnPrevRow = False
                        blnNextRow = False
                    Else
                        blnPrevRow = False
                        blnNextRow = True
                    End If
                ElseIf intMergeRow = ProjectState.intRowCount + 1 Then
                    If ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count4 = 0 Then
                        blnPrevRow = False
                        blnNextRow = False
                    Else
                        blnPrevRow = True
                        blnNextRow = False
                    End If
                Else
                    If ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intMergeRow, intCellCol, intGridLayer, intSameRow).Count4 = 0 Then
                        blnNextRow = False
                    Else
                        blnNextRow = True
                    End If
                    If ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count1 = 0 And ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count2 = 0 And ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count3 = 0 And ProjectState.udtExcelCllvalue(intCellRow - 1, intCellCol, intGridLayer, intSameRow).Count4 = 0 Then
                        blnPrevRow = False
                    Else
                        blnPrevRow = True
                    End If
                End If
                ' The row mapping pairs next-only with the code that previous-only gets in the
                ' column case, and previous-only with the code for next-only there.
                If blnNextRow And blnPrevRow Then
                    strJoin = CStr(StringTable.DecodeAt17310Len6())
                ElseIf Not blnPrevRow And blnNextRow Then
                    strJoin = CStr(StringTable.DecodeAt17242Len6())
                ElseIf Not blnPrevRow And Not blnNextRow Then
                    strJoin = CStr(StringTable.DecodeAt17182Len6())
                ElseIf blnPrevRow And Not blnNextRow Then
                    strJoin = CStr(StringTable.DecodeAt17220Len6())
                End If
            End If
            ' With both neighbours, cell 1 takes the second group as well, so both ends match. The
            ' second code exchanges the groups between cells 1 and 3. Neither neighbour gives cell
            ' 3 the first group. The fourth code leaves arrCells as loaded.
            If strJoin = CStr(StringTable.DecodeAt17310Len6()) Then
                arrCells(1).Label = ProjectState.udtCardCurrent.Text7
                arrCells(1).Minimum = ProjectState.udtCardCurrent.Measure9
                arrCells(1).Maximum = ProjectState.udtCardCurrent.Measure10
                arrCells(1).Origin = ProjectState.udtCardCurrent.Measure12
                arrCells(1).Step = ProjectState.udtCardCurrent.Measure11
                arrCells(1).Tension = ProjectState.udtCardCurrent.Measure23
                arrCells(1).End = ProjectState.udtCardCurrent.Measure14
                arrCells(1).Start = ProjectState.udtExcelCurrent.Measure3
            ElseIf strJoin = CStr(StringTable.DecodeAt17242Len6()) Then
                arrCells(1).Label = ProjectState.udtCardCurrent.Text7
                arrCells(1).Minimum = ProjectState.udtCardCurrent.Measure9
                arrCells(1).Maximum = ProjectState.udtCardCurrent.Measure10
                arrCells(1).Origin = ProjectState.udtCardCurrent.Measure12
                arrCells(1).Step = ProjectState.udtCardCurrent.Measure11
                arrCells(1).Tension = ProjectState.udtCardCurrent.Measure23
                arrCells(1).End = ProjectState.udtCardCurrent.Measure14
                arrCells(1).Start = ProjectState.udtExcelCurrent.Measure3
                arrCells(3).Label = ProjectState.udtCardCurrent.Text3
                arrCells(3).Minimum = ProjectState.udtCardCurrent.Measure1
                arrCells(3).Maximum = ProjectState.udtCardCurrent.Measure2
                arrCells(3).Origin = ProjectState.udtCardCurrent.Measure4
                arrCells(3).Step = ProjectState.udtCardCurrent.Measure3
                arrCells(3).Tension = ProjectState.udtCardCurrent.Measure21
                arrCells(3).End = ProjectState.udtCardCurrent.Measure13
                arrCells(3).Start = ProjectState.udtExcelCurrent.Measure2
            ElseIf strJoin = CStr(StringTable.DecodeAt17182Len6()) Then
                arrCells(3).Label = ProjectState.udtCardCurrent.Text3
                arrCells(3).Minimum = ProjectState.udtCardCurrent.Measure1
                arrCells(3).Maximum = ProjectState.udtCardCurrent.Measure2
                arrCells(3).Origin = ProjectState.udtCardCurrent.Measure4
                arrCells(3).Step = ProjectState.udtCardCurrent.Measure3
                arrCells(3).Tension = ProjectState.udtCardCurrent.Measure21
                arrCells(3).End = ProjectState.udtCardCurrent.Measure13
                arrCells(3).Start = ProjectState.udtExcelCurrent.Measure2
            ElseIf Not blnPrevRow And blnNextRow Then
                strJoin = CStr(StringTable.DecodeAt17220Len6())
            End If
        End If
    End Sub

End Class
End Namespace
