' Files one joint record from ProjectState.JointArray as a group under its category name in Cache,
' and computes averaged end coordinates for that joint's segments. The two registration functions
' decode the joint's position into area, zone and category indices, either directly or through the
' poly index list. They then set the shared ProjectState.Current* fields and skip joints that
' ActiveFilter rejects. Joints that pass get a title and caption on the current group, which is
' then added to Cache.GroupsByCategory under the joint key. ComputeAverages reads
' ProjectState.CurrentGroup and ProjectState.CurrentLayout, so those must already describe the
' same joint, as they do after RegisterEntry. It returns two averaged points plus a level, shifted
' by the configured origin.
Namespace App.Resources
    Partial Public Class MainForm
        Inherits Form

        ''' <summary>
        ''' 部材情報からグループを作成し、分類別に登録する
        ''' </summary>
        ''' <param name="intNo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function RegisterEntry(ByRef intNo As Integer) As Boolean
            ' Registers joint intNo through the area/zone/category split of its Position. Both
            ' branches below return True, so the result does not tell a caller whether a group was
            ' actually added.
            Dim dblWeight, dblSize As Double
            Dim blnEnabled As Boolean
            Dim lngCode As Long
            Dim dblPosX, dblPosY, dblPosZ As Double
            Dim strKey As String
            Dim intFlag As Integer
            Dim strKind As String
            Dim intPosition, intArea, intZone, intCategory, intId As Integer
            Dim blnRet As Boolean = False
            Dim intSegmentCount As Integer
            Dim strCategory As String = ""

            ' intNo must be a valid index into JointArray. Of the fields read here, Position,
            ' TemplateIndex and Key decide which tables are consulted and under which key the
            ' group is filed.
            intId = ProjectState.JointArray(intNo).Id
            intSegmentCount = ProjectState.JointArray(intNo).SegmentCount
            lngCode = ProjectState.JointArray(intNo).Code
            strKind = ProjectState.JointArray(intNo).Kind
            intPosition = ProjectState.JointArray(intNo).Position
            Dim strLabel As String = ProjectState.JointArray(intNo).Label
            Dim intTemplate As Integer = ProjectState.JointArray(intNo).TemplateIndex
            dblWeight = ProjectState.JointArray(intNo).Weight
            intFlag = ProjectState.JointArray(intNo).Flag
            strKey = ProjectState.JointArray(intNo).Key
            dblSize = ProjectState.JointArray(intNo).Size
            Dim dblDirX As Double = ProjectState.JointArray(intNo).DirX
            Dim dblDirY As Double = ProjectState.JointArray(intNo).DirY
            Dim dblDirZ As Double = ProjectState.JointArray(intNo).DirZ
            dblPosX = ProjectState.JointArray(intNo).PosX
            dblPosY = ProjectState.JointArray(intNo).PosY
            dblPosZ = ProjectState.JointArray(intNo).PosZ
            Dim stepKind As Matrix.Step = Nothing
            ' The indices start from zero before SplitIndex receives them, so they hold a defined
            ' value going into that call.
            intArea = 0
            intZone = 0
            intCategory = 0

            ' The three decoded indices select the layout and profile from the same
            ' three-dimensional tables. TemplateIndex separately picks the group template, and
            ' these shared Current* fields are what ComputeAverages reads later.
            IndexHelper.SplitIndex(intPosition, intArea, intZone, intCategory)
            ProjectState.CurrentLayout = ProjectState.LayoutTable(intArea, intZone, intCategory)
            ProjectState.CurrentProfile = ProjectState.ProfileTable(intArea, intZone, intCategory)
            ProjectState.CurrentGroup = ProjectState.GroupTemplates(intTemplate)

            blnEnabled = False
            ' The filter is checked with the decoded indices. A rejected joint leaves Cache
            ' untouched but still yields True.
            If IndexHelper.IsActive(intArea, intZone, intCategory, ProjectState.ActiveFilter) Then
                blnEnabled = True
            End If

            If Not blnEnabled Then
                blnRet = True
            Else
                ' The category name becomes the outer key of GroupsByCategory.
                ' Cache.EnsureCategory is given both the name and the index before anything is
                ' filed.
                strCategory = ProjectState.DetailModel.CategoryNames(intCategory)
                Cache.EnsureCategory(strCategory, intCategory)
                ' The title is cleared first, so a joint with no numbering row gets an empty title
                ' instead of whatever the template held from an earlier joint.
                ProjectState.CurrentGroup.Title = ""

                Dim intIdx As Integer
                Dim dicGroups As Dictionary(Of String, Records.Group)

                ' Linear search from index 1 for the first numbering row whose JointNo matches.
                ' The title becomes a fixed StringTable prefix followed by that row's Number. For
                ' example, if rows 3 and 7 both name this joint, only row 3 is used because of
                ' Exit For.
                For intIdx = 1 To UBound(ProjectState.Numbering, 1)
                    If ProjectState.Numbering(intIdx).JointNo = intNo Then
                        ProjectState.CurrentGroup.Title = CStr(StringTable.DecodeAt18376Len4()) & ProjectState.Numbering(intIdx).Number
                        Exit For
                    End If
                Next

                ' Only the first entry of the group drives the result. Its end type, end subtype,
                ' pattern and angle are classified, and that classification is passed to
                ' BuildCaption along with the angle, length and three low/high pairs.
                stepKind = ClassifyPattern(ProjectState.CurrentGroup.Entries(1).EndType, ProjectState.CurrentGroup.Entries(1).EndSubType, ProjectState.CurrentGroup.Entries(1).Pattern, ProjectState.CurrentGroup.Entries(1).Angle)
                ProjectState.CurrentGroup.Caption = BuildCaption(ProjectState.CurrentGroup.Entries(1).Angle, ProjectState.CurrentGroup.Entries(1).Length, ProjectState.CurrentGroup.Entries(1).Low1, ProjectState.CurrentGroup.Entries(1).High1, ProjectState.CurrentGroup.Entries(1).Low2, ProjectState.CurrentGroup.Entries(1).High2, ProjectState.CurrentGroup.Entries(1).Low3, ProjectState.CurrentGroup.Entries(1).High3, stepKind)

                ' The cache is two levels deep: category name, then joint key, then group. The
                ' first group stored for a key wins. A later joint with the same key in the same
                ' category is ignored, not overwritten.
                If Cache.GroupsByCategory.ContainsKey(strCategory) Then
                    If Not Cache.GroupsByCategory(strCategory).ContainsKey(strKey) Then
                        Cache.GroupsByCategory(strCategory).Add(strKey, ProjectState.CurrentGroup)
                    End If
                Else
                    dicGroups = New Dictionary(Of String, Records.Group)
                    dicGroups.Add(strKey, ProjectState.CurrentGroup)
                    Cache.GroupsByCategory.Add(strCategory, dicGroups)
                End If

                ' KeyIndex maps a formatted string of category name, area name and zone name to
                ' the joint key. As above, only the first joint for a given category/area/zone
                ' combination is recorded.
                If Cache.KeyIndex.ContainsKey(String.Format(CStr(StringTable.DecodeAt8028Len22()), strCategory, ProjectState.DetailModel.AreaNames(intArea), ProjectState.DetailModel.ZoneNames(intZone))) Then
                Else
                    Cache.KeyIndex.Add(String.Format(CStr(StringTable.DecodeAt8028Len22()), strCategory, ProjectState.DetailModel.AreaNames(intArea), ProjectState.DetailModel.ZoneNames(intZone)), strKey)
                End If

                ' Reached only after the group and key index are filed, but it has the same value
                ' as the filtered-out path.
                blnRet = True
            End If

            Return blnRet
        End Function

        ''' <summary>
        ''' 部材情報からグループを作成し、分類別に登録する（位置番号から分類を求める）
        ''' </summary>
        ''' <param name="intNo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function RegisterEntryByIndex(ByRef intNo As Integer) As Boolean
            ' Same flow as RegisterEntry, with three differences. Templates come from
            ' AltGroupTemplates. The category index can come from the poly index list. Neither
            ' CurrentLayout, CurrentProfile, Cache.EnsureCategory nor KeyIndex is touched here.
            Dim dblWeight, dblSize As Double
            Dim blnEnabled As Boolean
            Dim lngCode As Long
            Dim dblPosX, dblPosY, dblPosZ As Double
            Dim strKey As String
            Dim intFlag, intSub As Integer
            Dim strKind As String
            Dim intPosition, intArea, intZone, intCategory, intId As Integer
            Dim blnRet As Boolean = False
            Dim intPolyPos, intPoly As Integer
            Dim dblWork As Double
            Dim intSegmentCount As Integer
            Dim strCategory As String = ""

            intId = ProjectState.JointArray(intNo).Id
            intSegmentCount = ProjectState.JointArray(intNo).SegmentCount
            lngCode = ProjectState.JointArray(intNo).Code
            strKind = ProjectState.JointArray(intNo).Kind
            intPosition = ProjectState.JointArray(intNo).Position
            Dim strLabel As String = ProjectState.JointArray(intNo).Label
            Dim intTemplate As Integer = ProjectState.JointArray(intNo).TemplateIndex
            dblWeight = ProjectState.JointArray(intNo).Weight
            intFlag = ProjectState.JointArray(intNo).Flag
            strKey = ProjectState.JointArray(intNo).Key
            dblSize = ProjectState.JointArray(intNo).Size
            Dim dblDirX As Double = ProjectState.JointArray(intNo).DirX
            Dim dblDirY As Double = ProjectState.JointArray(intNo).DirY
            Dim dblDirZ As Double = ProjectState.JointArray(intNo).DirZ
            dblPosX = ProjectState.JointArray(intNo).PosX
            dblPosY = ProjectState.JointArray(intNo).PosY
            dblPosZ = ProjectState.JointArray(intNo).PosZ
            Dim stepKind As Matrix.Step = Nothing
            ' The indices and poly position start at zero. If the poly search below finds no
            ' range, intPoly and intPolyPos stay 0, and PolyTable(0, 0) is read.
            intArea = 0
            intZone = 0
            intCategory = 0
            intSub = 0
            dblWork = 0
            intPoly = 0
            intPolyPos = 0

            Dim intTotal, intLoop, intFirst, intIdx As Integer
            Dim dicGroups As Dictionary(Of String, Records.Group)

            ' The trimmed kind is compared with one StringTable value. Other kinds locate their
            ' poly through the running counts in PolyIndexList, while the matching kind decodes
            ' the position with SplitIndexEx.
            If Native.TrimEdges(strKind) <> CStr(StringTable.DecodeAt148Len16()) Then
                intLoop = 0
                intFirst = 0
                intTotal = 0
                ' Each PolyIndexList entry is the number of positions owned by that poly, and the
                ' running total turns the counts into consecutive 1-based ranges. With counts 3,
                ' 0, 2: poly 1 covers 1..3; poly 2 gets the empty range 3..3, which position 3
                ' never reaches because poly 1 matched first; poly 3 covers 4..5. So position 5
                ' gives intPoly 3 and intPolyPos 2.
                For intLoop = 1 To UBound(ProjectState.PolyIndexList, 1)
                    If ProjectState.PolyIndexList(intLoop) > 0 Then
                        intFirst = intTotal + 1
                    Else
                        intFirst = intTotal
                    End If
                    intTotal = intTotal + ProjectState.PolyIndexList(intLoop)
                    If intFirst <= intPosition And intPosition <= intTotal Then
                        intPoly = intLoop
                        intPolyPos = intPosition - intFirst + 1
                        Exit For
                    End If
                Next
                ' The poly record found supplies the area and zone. intCategory stays 0 in this
                ' branch, and intPoly serves as the category index from here on.
                ProjectState.CurrentPoly = ProjectState.PolyTable(intPoly, intPolyPos)
                ProjectState.CurrentGroup = ProjectState.AltGroupTemplates(intTemplate)
                intArea = ProjectState.CurrentPoly.AreaIndex
                intZone = ProjectState.CurrentPoly.ZoneIndex
            Else
                ' SplitIndexEx also returns a sub index. The category is copied into intPoly so
                ' both branches end with the category index in the same variable.
                IndexHelper.SplitIndexEx(intPosition, intArea, intZone, intCategory, intSub)
                intPoly = intCategory
                ProjectState.CurrentGroup = ProjectState.AltGroupTemplates(intTemplate)
            End If

            blnEnabled = False
            ' The filter receives intPoly in the category slot. A rejected joint returns True
            ' without touching Cache.
            If IndexHelper.IsActive(intArea, intZone, intPoly, ProjectState.ActiveFilter) Then
                blnEnabled = True
            End If

            If Not blnEnabled Then
                blnRet = True
            Else
                ' The category name comes from intPoly, whichever branch produced it.
                strCategory = ProjectState.DetailModel.CategoryNames(intPoly)
                ProjectState.CurrentGroup.Title = ""

                ' Same first-match numbering search as in RegisterEntry: a fixed prefix plus the
                ' first matching Number, or an empty title.
                For intIdx = 1 To UBound(ProjectState.Numbering, 1)
                    If ProjectState.Numbering(intIdx).JointNo = intNo Then
                        ProjectState.CurrentGroup.Title = CStr(StringTable.DecodeAt18376Len4()) & ProjectState.Numbering(intIdx).Number
                        Exit For
                    End If
                Next

                ' Caption building again uses only the first entry of the group, as in
                ' RegisterEntry.
                stepKind = ClassifyPattern(ProjectState.CurrentGroup.Entries(1).EndType, ProjectState.CurrentGroup.Entries(1).EndSubType, ProjectState.CurrentGroup.Entries(1).Pattern, ProjectState.CurrentGroup.Entries(1).Angle)
                ProjectState.CurrentGroup.Caption = BuildCaption(ProjectState.CurrentGroup.Entries(1).Angle, ProjectState.CurrentGroup.Entries(1).Length, ProjectState.CurrentGroup.Entries(1).Low1, ProjectState.CurrentGroup.Entries(1).High1, ProjectState.CurrentGroup.Entries(1).Low2, ProjectState.CurrentGroup.Entries(1).High2, ProjectState.CurrentGroup.Entries(1).Low3, ProjectState.CurrentGroup.Entries(1).High3, stepKind)

                ' Same first-wins two-level filing as in RegisterEntry. No KeyIndex entry is made
                ' on this path.
                If Cache.GroupsByCategory.ContainsKey(strCategory) Then
                    If Not Cache.GroupsByCategory(strCategory).ContainsKey(strKey) Then
                        Cache.GroupsByCategory(strCategory).Add(strKey, ProjectState.CurrentGroup)
                    End If
                Else
                    dicGroups = New Dictionary(Of String, Records.Group)
                    dicGroups.Add(strKey, ProjectState.CurrentGroup)
                    Cache.GroupsByCategory.Add(strCategory, dicGroups)
                End If

                blnRet = True
            End If

            Return blnRet
        End Function

        Private Sub SetBoundsLegacy(ByVal intNo As Integer, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intRight As Integer, ByRef dblValue As Double, ByVal intMode As Integer)
        End Sub

        Private Sub SetBoundsExtended(ByVal intNo As Integer, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intRight As Integer, ByVal intBottom As Integer, ByVal dblValue As Double, ByVal intMode As Integer)
        End Sub

        ''' <summary>
        ''' 端部の座標平均を求め、原点補正を加える
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ComputeAverages(ByVal intNo As Integer, ByRef dblX1 As Double, ByRef dblX2 As Double, ByRef dblY1 As Double, ByRef dblY2 As Double, ByRef dblZ1 As Double, ByRef dblZ2 As Double, ByRef dblLevel As Double, ByVal intSide As Integer)
            ' Computes two averaged points for one end of joint intNo: intSide 1 means the start,
            ' any other value the end. Point 1 (X1, Y1, Z1) is built from corner points 1-4 of
            ' each segment, and point 2 (X2, Y2, Z2) from points 5-8. The end type decides how
            ' many segments are used and whether X/Y are means, edge midpoints, a computed centre
            ' or a bounding-box centre.
            Dim dblWork01, dblWork02, dblWork03, dblWork04, dblWork05, dblWork06, dblWork07, dblWork08, dblWork09, dblWork10, dblWork11, dblWork12 As Double
            Dim intEnd As Integer
            Dim strSubType As String
            Dim intPt, intDivisor, intSeg, intCount As Integer
            ' SegmentCount places the window of segments at the end side. With fewer segments than
            ' the type needs, intStart below would fall to zero or less.
            Dim intSegmentCount As Integer = ProjectState.JointArray(intNo).SegmentCount
            dblWork07 = 0
            dblWork09 = 0
            dblWork11 = 0
            dblWork01 = 0
            dblWork03 = 0
            dblWork05 = 0
            dblWork08 = 0
            dblWork10 = 0
            dblWork12 = 0
            dblWork02 = 0
            dblWork04 = 0
            dblWork06 = 0
            Dim intStart As Integer
            Dim strType As String = ""
            intStart = 0
            intEnd = 0
            strSubType = ""

            ' The start side uses the start type and subtype of the group's first entry; every
            ' other intSide uses the end type and subtype.
            If intSide = 1 Then
                strType = ProjectState.CurrentGroup.Entries(1).StartType
                strSubType = ProjectState.CurrentGroup.Entries(1).StartSubType
            Else
                strType = ProjectState.CurrentGroup.Entries(1).EndType
                strSubType = ProjectState.CurrentGroup.Entries(1).EndSubType
            End If

            Dim dblAcc01, dblAcc02, dblAcc03, dblAcc04, dblAcc05, dblAcc06, dblAcc07, dblAcc08, dblAcc09, dblAcc10 As Double
            Dim dblAMidX, dblAMidY, dblA1X, dblA2X, dblA1Y, dblA2Y As Double
            Dim dblBMidX, dblBMidY, dblB3X, dblB4X, dblB3Y, dblB4Y As Double
            Dim dblCMidX, dblCMidY, dblC3X, dblC4X, dblC3Y, dblC4Y As Double
            Dim dblDMidX, dblDMidY, dblD1X, dblD2X, dblD1Y, dblD2Y As Double
            Dim dblP1aX, dblP1bX, dblP1aY, dblP1bY, dblM1X, dblM1Y As Double
            Dim dblP2aX, dblP2bX, dblP2aY, dblP2bY, dblM2X, dblM2Y As Double
            Dim dblP3aX, dblP3bX, dblP3aY, dblP3bY, dblM3X, dblM3Y As Double
            Dim dblWorkX, dblCenterX, dblWorkY, dblCenterY As Double
            Dim dblMaxX1, dblMaxY1, dblMaxX2, dblMaxY2, dblMinX1, dblMinY1, dblMinX2, dblMinY2, dblCurX, dblCurY As Double

            ' intCount is how many segments from the chosen end are used. intDivisor is usually 4
            ' points times that count, for example 3 segments give 12. A type matching no case
            ' leaves both at 0; then no branch below runs, and only the origin offset lands in the
            ' outputs.
            Select Case strType
                Case CStr(StringTable.DecodeAt158Len2())
                    intDivisor = 12
                    intCount = 3
                Case CStr(StringTable.DecodeAt152Len2())
                    intDivisor = 16
                    intCount = 4
                Case CStr(StringTable.DecodeAt16Len2())
                    intDivisor = 20
                    intCount = 5
                Case CStr(StringTable.DecodeAt4Len2())
                    intDivisor = 28
                    intCount = 7
                Case CStr(StringTable.DecodeAt618Len2())
                    intDivisor = 20
                    intCount = 5
                Case CStr(StringTable.DecodeAt15718Len4())
                    intDivisor = 16
                    intCount = 4
                Case CStr(StringTable.DecodeAt15656Len4())
                    intDivisor = 16
                    intCount = 4
                Case CStr(StringTable.DecodeAt266Len2())
                    intDivisor = 2
                    intCount = 2
            End Select

            ' On the start side the window is segments 1..intCount. Otherwise it is the last
            ' intCount segments: SegmentCount 10 and intCount 3 give segments 8..10.
            If intSide = 1 Then
                intStart = 1
                intEnd = intCount
            Else
                intStart = intSegmentCount - intCount + 1
                intEnd = intSegmentCount
            End If

            ' The ByRef outputs are zeroed because every branch accumulates into them with +=.
            intPt = 0
            dblX1 = 0
            dblY1 = 0
            dblZ1 = 0
            dblX2 = 0
            dblY2 = 0
            dblZ2 = 0

            ' For the first two types, each output is the plain mean of its corner coordinates.
            ' With 3 segments, 12 values of X from points 1-4 are summed and divided by 12.
            If strType = CStr(StringTable.DecodeAt158Len2()) Or strType = CStr(StringTable.DecodeAt152Len2()) Then
                For intSeg = intStart To intEnd
                    For intPt = 1 To 4
                        dblX1 = dblX1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        dblY1 = dblY1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        dblZ1 = dblZ1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                    For intPt = 5 To 8
                        dblX2 = dblX2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        dblY2 = dblY2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        dblZ2 = dblZ2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                Next
                dblX1 = dblX1 / intDivisor
                dblY1 = dblY1 / intDivisor
                dblZ1 = dblZ1 / intDivisor
                dblX2 = dblX2 / intDivisor
                dblY2 = dblY2 / intDivisor
                dblZ2 = dblZ2 / intDivisor

            ElseIf strType = CStr(StringTable.DecodeAt266Len2()) Then
                ' This type sums point 1 and point 2 over the two-segment window. Dividing by 2
                ' gives the mean of each point across those two segments.
                For intSeg = intStart To intEnd
                    dblX1 = dblX1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(1).X
                    dblY1 = dblY1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(1).Y
                    dblZ1 = dblZ1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(1).Z
                    dblX2 = dblX2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(2).X
                    dblY2 = dblY2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(2).Y
                    dblZ2 = dblZ2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(2).Z
                Next
                dblX2 = dblX2 / 2
                dblY2 = dblY2 / 2
                dblZ2 = dblZ2 / 2
                dblX1 = dblX1 / 2
                dblY1 = dblY1 / 2
                dblZ1 = dblZ1 / 2

            ElseIf strType = CStr(StringTable.DecodeAt16Len2()) Then
                ' Only the first intCount minus 2 segments of the window are summed, which is 3 of
                ' the 5. The fixed divisor 12 (3 segments times 4 points) is used instead of
                ' intDivisor, so the result is the mean of those three segments.
                For intSeg = intStart To intEnd - 2
                    For intPt = 1 To 4
                        dblX1 = dblX1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        dblY1 = dblY1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        dblZ1 = dblZ1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                    For intPt = 5 To 8
                        dblX2 = dblX2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        dblY2 = dblY2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        dblZ2 = dblZ2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                Next
                dblX2 = dblX2 / 12
                dblY2 = dblY2 / 12
                dblZ2 = dblZ2 / 12
                dblX1 = dblX1 / 12
                dblY1 = dblY1 / 12
                dblZ1 = dblZ1 / 12

            ElseIf strType = CStr(StringTable.DecodeAt618Len2()) Then
                ' In this type Z is averaged over the first three segments of the window. X and Y
                ' are not averaged; they are one edge midpoint copied into both output points.
                dblX2 = 0
                dblY2 = 0
                dblZ2 = 0
                dblX1 = 0
                dblY1 = 0
                dblZ1 = 0
                dblAcc01 = 0
                dblAcc02 = 0
                dblAcc05 = 0
                dblAcc06 = 0
                dblAcc03 = 0
                dblAcc04 = 0
                dblAcc07 = 0
                dblAcc08 = 0
                dblAcc09 = 0
                dblAcc10 = 0
                For intSeg = intStart To intEnd - 2
                    For intPt = 1 To 4
                        dblZ1 = dblZ1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                    For intPt = 5 To 8
                        dblZ2 = dblZ2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                Next

                ' For the four listed subtypes, the start mark of CurrentLayout picks the edge. A
                ' matching mark takes the midpoint of points 1-2 of segment 1; otherwise points
                ' 3-4 of segment 2 are used.
                If strSubType = CStr(StringTable.DecodeAt158Len2()) Or strSubType = CStr(StringTable.DecodeAt9560Len4()) Or strSubType = CStr(StringTable.DecodeAt10288Len4()) Or strSubType = CStr(StringTable.DecodeAt15558Len4()) Then
                    If ProjectState.CurrentLayout.StartMark = CStr(StringTable.DecodeAt12Len2()) Then
                        dblA1X = ProjectState.JointArray(intNo).Segments(1).Points(1).X
                        dblA1Y = ProjectState.JointArray(intNo).Segments(1).Points(1).Y
                        dblA2X = ProjectState.JointArray(intNo).Segments(1).Points(2).X
                        dblA2Y = ProjectState.JointArray(intNo).Segments(1).Points(2).Y
                        dblAMidX = (dblA1X + dblA2X) / 2
                        dblAMidY = (dblA1Y + dblA2Y) / 2
                        dblX1 = dblAMidX
                        dblX2 = dblAMidX
                        dblY1 = dblAMidY
                        dblY2 = dblAMidY
                    Else
                        dblB3X = ProjectState.JointArray(intNo).Segments(2).Points(3).X
                        dblB3Y = ProjectState.JointArray(intNo).Segments(2).Points(3).Y
                        dblB4X = ProjectState.JointArray(intNo).Segments(2).Points(4).X
                        dblB4Y = ProjectState.JointArray(intNo).Segments(2).Points(4).Y
                        dblBMidX = (dblB3X + dblB4X) / 2
                        dblBMidY = (dblB3Y + dblB4Y) / 2
                        dblX1 = dblBMidX
                        dblX2 = dblBMidX
                        dblY1 = dblBMidY
                        dblY2 = dblBMidY
                    End If
                ElseIf ProjectState.CurrentLayout.EndMark = CStr(StringTable.DecodeAt12Len2()) Then
                    dblC3X = ProjectState.JointArray(intNo).Segments(2).Points(3).X
                    dblC3Y = ProjectState.JointArray(intNo).Segments(2).Points(3).Y
                    dblC4X = ProjectState.JointArray(intNo).Segments(2).Points(4).X
                    dblC4Y = ProjectState.JointArray(intNo).Segments(2).Points(4).Y
                    dblCMidX = (dblC3X + dblC4X) / 2
                    dblCMidY = (dblC3Y + dblC4Y) / 2
                    dblX1 = dblCMidX
                    dblX2 = dblCMidX
                    dblY1 = dblCMidY
                    dblY2 = dblCMidY
                Else
                    dblD1X = ProjectState.JointArray(intNo).Segments(1).Points(1).X
                    dblD1Y = ProjectState.JointArray(intNo).Segments(1).Points(1).Y
                    dblD2X = ProjectState.JointArray(intNo).Segments(1).Points(2).X
                    dblD2Y = ProjectState.JointArray(intNo).Segments(1).Points(2).Y
                    dblDMidX = (dblD1X + dblD2X) / 2
                    dblDMidY = (dblD1Y + dblD2Y) / 2
                    dblX1 = dblDMidX
                    dblX2 = dblDMidX
                    dblY1 = dblDMidY
                    dblY2 = dblDMidY
                End If
                ' 12 is 3 segments times 4 points, matching the three-segment Z loop above.
                dblZ1 = dblZ1 / 12
                dblZ2 = dblZ2 / 12

            ElseIf strType = CStr(StringTable.DecodeAt15718Len4()) Or strType = CStr(StringTable.DecodeAt15656Len4()) Then
                ' For these two types, X and Y come from the midpoints of points 3-4 on segments
                ' 1, 2 and 3, counted from segment 1 regardless of side. The three midpoints go to
                ' Geometry.CircumCenter, and its result becomes X and Y of both outputs.
                dblWorkX = 0
                dblWorkY = 0
                dblCenterX = 0
                dblCenterY = 0
                dblP1aX = ProjectState.JointArray(intNo).Segments(1).Points(3).X
                dblP1aY = ProjectState.JointArray(intNo).Segments(1).Points(3).Y
                dblP1bX = ProjectState.JointArray(intNo).Segments(1).Points(4).X
                dblP1bY = ProjectState.JointArray(intNo).Segments(1).Points(4).Y
                dblP2aX = ProjectState.JointArray(intNo).Segments(2).Points(3).X
                dblP2aY = ProjectState.JointArray(intNo).Segments(2).Points(3).Y
                dblP2bX = ProjectState.JointArray(intNo).Segments(2).Points(4).X
                dblP2bY = ProjectState.JointArray(intNo).Segments(2).Points(4).Y
                dblP3aX = ProjectState.JointArray(intNo).Segments(3).Points(3).X
                dblP3aY = ProjectState.JointArray(intNo).Segments(3).Points(3).Y
                dblP3bX = ProjectState.JointArray(intNo).Segments(3).Points(4).X
                dblP3bY = ProjectState.JointArray(intNo).Segments(3).Points(4).Y
                dblM1X = (dblP1aX + dblP1bX) / 2
                dblM1Y = (dblP1aY + dblP1bY) / 2
                dblM2X = (dblP2aX + dblP2bX) / 2
                dblM2Y = (dblP2aY + dblP2bY) / 2
                dblM3X = (dblP3aX + dblP3bX) / 2
                dblM3Y = (dblP3aY + dblP3bY) / 2
                Geometry.CircumCenter(dblM3X, dblM3Y, dblM1X, dblM1Y, dblM2X, dblM2Y, dblCenterX, dblCenterY)
                ' Z uses only the first two segments of the window, so the 8 values are divided by
                ' 8 below. The 16 set as intDivisor for these types is not applied.
                For intSeg = intStart To intStart + 1
                    For intPt = 1 To 4
                        dblZ1 = dblZ1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                Next
                For intSeg = intStart To intStart + 1
                    For intPt = 5 To 8
                        dblZ2 = dblZ2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                Next
                dblX1 = dblCenterX
                dblY1 = dblCenterY
                dblZ1 = dblZ1 / 8
                dblX2 = dblCenterX
                dblY2 = dblCenterY
                dblZ2 = dblZ2 / 8

            ElseIf strType = CStr(StringTable.DecodeAt4Len2()) Then
                ' For this type, X and Y are the centre of the bounding box of the corner points
                ' over all 7 segments, while Z stays the mean of 28 values. For X values 0, 4 and
                ' 10 the box centre is 5, whereas the mean would be about 4.67.
                dblMaxX1 = 0
                dblMaxY1 = 0
                dblMinX1 = 0
                dblMinY1 = 0
                dblMaxX2 = 0
                dblMaxY2 = 0
                dblMinX2 = 0
                dblMinY2 = 0
                dblCurX = 0
                dblCurY = 0
                ' Maxima start from point 1 of the first segment. The <= test moves the running
                ' maximum only when a value is at least as large, which gives the same result as
                ' <.
                For intSeg = intStart To intEnd
                    If intSeg = intStart Then
                        dblMaxX1 = ProjectState.JointArray(intNo).Segments(intSeg).Points(1).X
                    End If
                    If intSeg = intStart Then
                        dblMaxY1 = ProjectState.JointArray(intNo).Segments(intSeg).Points(1).Y
                    End If
                    For intPt = 1 To 4
                        dblCurX = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        If dblMaxX1 <= dblCurX Then
                            dblMaxX1 = dblCurX
                        End If
                        dblCurY = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        If dblMaxY1 <= dblCurY Then
                            dblMaxY1 = dblCurY
                        End If
                        dblZ1 = dblZ1 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                Next
                ' Minima start from the finished maxima and only decrease, so they end at the true
                ' minimum over the same points.
                For intSeg = intStart To intEnd
                    If intSeg = intStart Then
                        dblMinX1 = dblMaxX1
                    End If
                    If intSeg = intStart Then
                        dblMinY1 = dblMaxY1
                    End If
                    For intPt = 1 To 4
                        dblCurX = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        If dblMinX1 > dblCurX Then
                            dblMinX1 = dblCurX
                        End If
                        dblCurY = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        If dblMinY1 > dblCurY Then
                            dblMinY1 = dblCurY
                        End If
                    Next
                Next
                ' The same max/min pass is repeated for points 5-8, seeded from point 5 of the
                ' first segment, for the second output point.
                For intSeg = intStart To intEnd
                    If intSeg = intStart Then
                        dblMaxX2 = ProjectState.JointArray(intNo).Segments(intSeg).Points(5).X
                    End If
                    If intSeg = intStart Then
                        dblMaxY2 = ProjectState.JointArray(intNo).Segments(intSeg).Points(5).Y
                    End If
                    For intPt = 5 To 8
                        dblCurX = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        If dblMaxX2 <= dblCurX Then
                            dblMaxX2 = dblCurX
                        End If
                        dblCurY = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        If dblMaxY2 <= dblCurY Then
                            dblMaxY2 = dblCurY
                        End If
                        dblZ2 = dblZ2 + ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Z
                    Next
                Next
                For intSeg = intStart To intEnd
                    If intSeg = intStart Then
                        dblMinX2 = dblMaxX2
                    End If
                    If intSeg = intStart Then
                        dblMinY2 = dblMaxY2
                    End If
                    For intPt = 5 To 8
                        dblCurX = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).X
                        If dblMinX2 > dblCurX Then
                            dblMinX2 = dblCurX
                        End If
                        dblCurY = ProjectState.JointArray(intNo).Segments(intSeg).Points(intPt).Y
                        If dblMinY2 > dblCurY Then
                            dblMinY2 = dblCurY
                        End If
                    Next
                Next
                ' Each X and Y output is halfway between the extremes. Z is divided by 28, which
                ' is 7 segments times 4 points.
                dblX1 = (dblMaxX1 + dblMinX1) / 2
                dblY1 = (dblMaxY1 + dblMinY1) / 2
                dblZ1 = dblZ1 / 28
                dblX2 = (dblMaxX2 + dblMinX2) / 2
                dblY2 = (dblMaxY2 + dblMinY2) / 2
                dblZ2 = dblZ2 / 28
            End If

            ' The level comes from the current layout's elevation for every type. AppSettings
            ' origin values are converted from feet to millimetres and added to both points, so
            ' the outputs are offset by the origin even when no type branch ran.
            dblLevel = ProjectState.CurrentLayout.Elevation
            dblX1 = dblX1 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            dblY1 = dblY1 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            dblZ1 = dblZ1 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
            dblX2 = dblX2 + UnitConverter.FeetToMillimeters(AppSettings.OriginX)
            dblY2 = dblY2 + UnitConverter.FeetToMillimeters(AppSettings.OriginY)
            dblZ2 = dblZ2 + UnitConverter.FeetToMillimeters(AppSettings.OriginZ)
        End Sub

    End Class
End Namespace
