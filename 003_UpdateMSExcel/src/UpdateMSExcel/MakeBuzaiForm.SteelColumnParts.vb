' Works out, for one record of PolygonArrayNew, which of four flags (T1 to T4) apply and by how
' much (Y1 to Y4), by comparing centre points of groups of stacked solids. Each solid is read as
' eight vertices: 1 to 4 feed the "Bot" sums and 5 to 8 feed the "Top" sums. SS picks the pattern
' from SCS.Dan(1) and whether the band of solids is taken from the start or the end of the list. A
' pattern of "T" takes the first path; otherwise the Tpat argument selects the "C", "LX" or "LY"
' path, and CalcFigure supplies the distance and crossing-point helpers. Results return only
' through the ByRef arguments, and only the "T" path clears all eight first, so anything a path
' does not set keeps the caller's value.
Option Strict Off
Option Explicit On
Imports C1.C1Excel
Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    'ون²¸”Œنگeد‚جfƒ^ƒTƒCƒY‚ح“ü—ح’l‚إگ”’l‰»‚·‚é
    Private Sub GetShashiraTekotuON_OFF(ByVal PolyRec As Integer, ByVal Tpat As String, ByRef T1 As Boolean, ByRef T2 As Boolean, ByRef T3 As Boolean, ByRef T4 As Boolean, ByRef Y1 As Double, ByRef Y2 As Double, ByRef Y3 As Double, ByRef Y4 As Double, ByRef SS As Integer)

        Dim AllTopW As Double
        Dim AllTopH As Double
        Dim AllTopL As Double
        Dim AllBotW As Double
        Dim AllBotH As Double
        Dim AllBotL As Double
        Dim Top1W As Double
        Dim Top1H As Double
        Dim Top1L As Double
        Dim Bot1W As Double
        Dim Bot1H As Double
        Dim Bot1L As Double
        Dim Top2W As Double
        Dim Top2H As Double
        Dim Top2L As Double
        Dim Bot2W As Double
        Dim Bot2H As Double
        Dim Bot2L As Double
        Dim DanKosu As Integer
        Dim Pat As String
        Dim KosaKosu As Integer
        Dim XHani As Integer
        Dim Dankai As Integer
        Dim j As Integer
        Dim l As Integer
        ' SolidNum is read only when SS is not 1, where it places the band at the end of the solid
        ' list.
        Dim SolidNum As Integer = PolygonArrayNew(PolyRec).SolidNum

        ' The group sums below add vertex coordinates onto these values, so they must start at
        ' zero or every averaged centre would be shifted.
        AllTopW = 0
        AllTopH = 0
        AllTopL = 0
        AllBotW = 0
        AllBotH = 0
        AllBotL = 0
        Top1W = 0
        Top1H = 0
        Top1L = 0
        Bot1W = 0
        Bot1H = 0
        Bot1L = 0
        Top2W = 0
        Top2H = 0
        Top2L = 0
        Bot2W = 0
        Bot2H = 0
        Bot2L = 0

        l = 0
        Pat = ""
        ' SS = 1 reads TPat and any other SS reads BPAT, both from the first entry of SCS.Dan; SS
        ' itself is only read here and below, never written.
        If SS = 1 Then
            Pat = SCS.Dan(1).TPat
        Else
            Pat = SCS.Dan(1).BPAT
        End If

        ' Dankai is the number of solids in the band, for example 5 for "T" and 7 for "C". A
        ' pattern not listed here leaves Dankai at 0.
        Select Case Pat
            Case "H"
                DanKosu = 12
                Dankai = 3
            Case "B"
                DanKosu = 16
                Dankai = 4
            Case "T"
                DanKosu = 20
                Dankai = 5
            Case "C"
                DanKosu = 28
                Dankai = 7
            Case "L"
                DanKosu = 20
                Dankai = 5
            Case "LX"
                DanKosu = 16
                Dankai = 4
            Case "LY"
                DanKosu = 16
                Dankai = 4
            Case "P"
                DanKosu = 2
                Dankai = 2
        End Select

        XHani = 0
        KosaKosu = 0

        ' Example: SolidNum 20 and Pat "T" (Dankai 5) give the range 16 to 20, the last five
        ' solids, when SS is not 1; with SS = 1 the range is 1 to 5.
        If SS = 1 Then
            XHani = 1
            KosaKosu = Dankai
        Else
            XHani = SolidNum - Dankai + 1
            KosaKosu = SolidNum
        End If

        ' This test uses Pat from SCS, while the ElseIf branches test the Tpat argument, so when
        ' Pat is "T" the Tpat branches are never reached whatever Tpat holds.
        If Pat = "T" Then
            ' ƒeپ[ƒp[Œٍ
            For j = XHani To KosaKosu - 2
                For l = 5 To 8
                    Top1W = Top1W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    Top1H = Top1H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    Top1L = Top1L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                Next l
                For l = 1 To 4
                    Bot1W = Bot1W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    Bot1H = Bot1H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    Bot1L = Bot1L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                Next l
            Next j
            ' 12 is three solids times four vertices, turning the sums into the mean top and
            ' bottom centre of the group; the divisor is fixed, so it matches the loop only when
            ' the loop covers three solids, as it does with Dankai 5.
            Top1W = Top1W / 12 : Top1H = Top1H / 12 : Top1L = Top1L / 12
            Bot1W = Bot1W / 12 : Bot1H = Bot1H / 12 : Bot1L = Bot1L / 12

            ' A single pass over the last solid of the band; its four bottom and four top vertices
            ' are averaged with the divisor 4 below.
            For j = KosaKosu To KosaKosu
                For l = 5 To 8
                    Top2W = Top2W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    Top2H = Top2H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    Top2L = Top2L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                Next l
                For l = 1 To 4
                    Bot2W = Bot2W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    Bot2H = Bot2H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    Bot2L = Bot2L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                Next l
            Next j
            Top2W = Top2W / 4 : Top2H = Top2H / 4 : Top2L = Top2L / 4
            Bot2W = Bot2W / 4 : Bot2H = Bot2H / 4 : Bot2L = Bot2L / 4

            ' Only this path resets all eight outputs before setting them; the other paths leave
            ' untouched outputs as the caller passed them.
            T1 = False : T2 = False
            T3 = False : T4 = False
            Y1 = 0 : Y2 = 0
            Y3 = 0 : Y4 = 0

            Dim P1X As Double
            Dim P1Y As Double
            Dim P2X As Double
            Dim P2Y As Double
            Dim P3X As Double
            Dim P3Y As Double
            Dim P4X As Double
            Dim P4Y As Double
            Dim Mid1X As Double
            Dim Mid1Y As Double
            Dim Mid2X As Double
            Dim Mid2Y As Double

            ' These points come from solids 1 and 2 by fixed index, so even when SS selects the
            ' end of the list the reference line is still built from the start of it.
            P1X = PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).X
            P2X = PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).X
            P1Y = PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).Y
            P2Y = PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).Y
            P3X = PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).X
            P4X = PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).X
            P3Y = PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).Y
            P4Y = PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).Y

            ' Mid1 is the midpoint of solid 1's vertices 1 and 2, Mid2 that of solid 2's vertices
            ' 3 and 4; the Mid1-Mid2 segment is the reference line handed to CalcVertical.
            Mid1X = (P1X + P2X) / 2
            Mid1Y = (P1Y + P2Y) / 2
            Mid2X = (P3X + P4X) / 2
            Mid2Y = (P3Y + P4Y) / 2
            'í†ِ—ع“_‰؛/’†گS/چ¶ڈم//ˆت“®—تŒvژZ(•K‚¸Y+‚ـγY-)
            If InStr(SCS.Dan(1).BXKEI, "H") <> 0 Then
                ' H Œ`
                If Bot1H <= Bot2H Then
                    ' Bot1H at or below Bot2H sets T3, otherwise T4. In both cases Y3 first holds
                    ' only the X difference Bot2W - Bot1W, which later supplies just the sign.
                    T3 = True
                    Y3 = -(Bot1W - Bot2W)
                Else
                    T4 = True
                    Y3 = -(Bot1W - Bot2W)
                End If
                ' CrossX and CrossY are filled by CalcVertical from the single-solid centre
                ' (Bot2W, Bot2H) and the Mid1-Mid2 line; Dist is then measured from that point to
                ' the group centre (Bot1W, Bot1H).
                Dim CrossX As Double
                Dim CrossY As Double
                ' ƒeپ[ƒp[Œ`گ¬کH
                CrossX = 0 : CrossY = 0
                Call CalcFigure.CalcVertical(Bot2W, Bot2H, Mid1X, Mid1Y, Mid2X, Mid2Y, CrossX, CrossY)
                Dim Dist As Double
                ' ƒeپ[ƒp[Œ`گ¬ٹç‚ç‚ج‹——£
                Dist = CalcFigure.PointPointDist(CrossX, CrossY, Bot1W, Bot1H)
                ' Y3 keeps the sign of the X difference and takes Dist as its size. Example: Bot1W
                ' 100 and Bot2W 130 give 30, so Y3 = +Dist; Bot1W 150 gives -20, so Y3 = -Dist.
                ' Equal widths give 0, which falls to the positive branch.
                If Y3 < 0 Then
                    Y3 = Dist * -1
                Else
                    Y3 = Dist
                End If
            Else ' B Œ`

                ' The axes swap relative to the "H" case: the X comparison picks T2 when Bot1W
                ' exceeds Bot2W and T1 otherwise, and the height difference Bot2H - Bot1H goes
                ' into Y1.
                If Bot1W > Bot2W Then
                    T2 = True
                    Y1 = -(Bot1H - Bot2H)
                Else
                    T1 = True
                    Y1 = -(Bot1H - Bot2H)
                End If
                Dim CrossX As Double
                Dim CrossY As Double
                CrossX = 0 : CrossY = 0
                ' Same crossing-point and distance step as the "H" case; Y1 keeps the sign of the
                ' height difference and takes Dist as its size, with a zero difference counted as
                ' positive.
                Call CalcFigure.CalcVertical(Bot2W, Bot2H, Mid1X, Mid1Y, Mid2X, Mid2Y, CrossX, CrossY)
                Dim Dist As Double
                Dist = CalcFigure.PointPointDist(CrossX, CrossY, Bot1W, Bot1H)
                If Y1 < 0 Then
                    Y1 = Dist * -1
                Else
                    Y1 = Dist
                End If
            End If

        ElseIf Tpat = "C" Then
            ' For "C" the overall bottom centre is the middle of the bounding box of every bottom
            ' vertex in the band, not the mean of the vertices. This path sets no T flag.
            Dim BotMaxX As Double
            Dim BotMaxY As Double
            Dim BotMinX As Double
            Dim BotMinY As Double
            Dim TopMaxX As Double
            Dim TopMaxY As Double
            Dim TopMinX As Double
            Dim TopMinY As Double
            Dim WorkX As Double
            Dim WorkY As Double

            BotMaxX = 0 : BotMaxY = 0
            BotMinX = 0 : BotMinY = 0
            TopMaxX = 0 : TopMaxY = 0
            TopMinX = 0 : TopMinY = 0
            WorkX = 0 : WorkY = 0

            'ƒRپ[ƒiپ[Œ`گ¬ٹç‚ç
            For j = XHani To KosaKosu
                ' The maximum is seeded from vertex 1 of the first solid rather than from 0, so a
                ' band lying wholly at negative coordinates still yields its true maximum.
                If j = XHani Then BotMaxX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(1).X
                If j = XHani Then BotMaxY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(1).Y
                For l = 1 To 4
                    WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    If BotMaxX <= WorkX Then
                        BotMaxX = WorkX
                    End If
                    WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    If BotMaxY <= WorkY Then
                        BotMaxY = WorkY
                    End If
                    ' Z values are summed during the maximum pass only, so each bottom vertex is
                    ' counted once.
                    AllBotL = AllBotL + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                Next l
            Next j
            For j = XHani To KosaKosu
                If j = XHani Then
                    ' The minimum is seeded from the finished maximum, so any smaller vertex
                    ' replaces it; this loop has to run after the maximum loop.
                    BotMinX = BotMaxX
                End If
                If j = XHani Then
                    BotMinY = BotMaxY
                End If
                For l = 1 To 4
                    WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    If BotMinX > WorkX Then
                        BotMinX = WorkX
                    End If
                    WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    If BotMinY > WorkY Then
                        BotMinY = WorkY
                    End If
                Next l
            Next j
            For j = XHani To KosaKosu
                If j = XHani Then TopMaxX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(5).X
                If j = XHani Then TopMaxY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(5).Y
                For l = 5 To 8
                    WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    If TopMaxX <= WorkX Then
                        TopMaxX = WorkX
                    End If
                    WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    If TopMaxY <= WorkY Then
                        TopMaxY = WorkY
                    End If
                    AllTopL = AllTopL + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                Next l
            Next j
            For j = XHani To KosaKosu
                If j = XHani Then
                    TopMinX = TopMaxX
                End If
                If j = XHani Then
                    TopMinY = TopMaxY
                End If
                For l = 5 To 8
                    WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                    If TopMinX > WorkX Then
                        TopMinX = WorkX
                    End If
                    WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                    If TopMinY > WorkY Then
                        TopMinY = WorkY
                    End If
                Next l
            Next j
            ' Example: bottom X values spanning 100 to 400 give AllBotW 250, however the other
            ' points lie between.
            AllBotW = (BotMaxX + BotMinX) / 2
            AllBotH = (BotMaxY + BotMinY) / 2
            ' 28 is seven solids times four vertices, the band size Dankai gives for pattern "C";
            ' the divisor is fixed and does not follow the actual range length.
            AllBotL = AllBotL / 28
            AllTopW = (TopMaxX + TopMinX) / 2
            AllTopH = (TopMaxY + TopMinY) / 2
            AllTopL = AllTopL / 28

            ' With TOSI "X" or empty, the first three solids are averaged as group 1 and solids
            ' XHani + 3 to XHani + 6 are bounded as group 2. Any other TOSI swaps roles: solids
            ' XHani + 3 to XHani + 5 are averaged and the remaining four are bounded.
            If SCS.Dan(1).TOSI = "X" Or SCS.Dan(1).TOSI = "" Then  '’’Œ`‚جڈêچ‡
                ' ƒeپ[ƒp[Œٍ
                For j = XHani To XHani + 2
                    For l = 1 To 4
                        Bot1W = Bot1W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        Bot1H = Bot1H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        Bot1L = Bot1L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                    Next l
                    For l = 5 To 8
                        Top1W = Top1W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        Top1H = Top1H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        Top1L = Top1L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                    Next l
                Next j
                Top1W = Top1W / 12 : Top1H = Top1H / 12 : Top1L = Top1L / 12
                Bot1W = Bot1W / 12 : Bot1H = Bot1H / 12 : Bot1L = Bot1L / 12

                BotMaxX = 0 : BotMaxY = 0
                BotMinX = 0 : BotMinY = 0
                TopMaxX = 0 : TopMaxY = 0
                TopMinX = 0 : TopMinY = 0
                WorkX = 0 : WorkY = 0
                ' AllBotL and AllTopL still hold totals from the whole-band loops; clearing them
                ' keeps those totals out of Bot2L and Top2L.
                AllBotL = 0 : AllTopL = 0
                ' Four solids, XHani + 3 to XHani + 6, so the Z sums are divided by 16, four
                ' solids times four vertices.
                For j = XHani + 3 To XHani + 6
                    If j = XHani + 3 Then BotMaxX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(1).X
                    If j = XHani + 3 Then BotMaxY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(1).Y
                    For l = 1 To 4
                        WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        If BotMaxX <= WorkX Then
                            BotMaxX = WorkX
                        End If
                        WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        If BotMaxY <= WorkY Then
                            BotMaxY = WorkY
                        End If
                        AllBotL = AllBotL + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                    Next l
                Next j
                For j = XHani + 3 To XHani + 6
                    If j = XHani + 3 Then BotMinX = BotMaxX
                    If j = XHani + 3 Then BotMinY = BotMaxY
                    For l = 1 To 4
                        WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        If BotMinX > WorkX Then
                            BotMinX = WorkX
                        End If
                        WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        If BotMinY > WorkY Then
                            BotMinY = WorkY
                        End If
                    Next l
                Next j
                For j = XHani + 3 To XHani + 6
                    If j = XHani + 3 Then TopMaxX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(5).X
                    If j = XHani + 3 Then TopMaxY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(5).Y
                    For l = 5 To 8
                        WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        If TopMaxX <= WorkX Then
                            TopMaxX = WorkX
                        End If
                        WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        If TopMaxY <= WorkY Then
                            TopMaxY = WorkY
                        End If
                        AllTopL = AllTopL + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                    Next l
                Next j
                For j = XHani + 3 To XHani + 6
                    If j = XHani + 3 Then TopMinX = TopMaxX
                    If j = XHani + 3 Then TopMinY = TopMaxY
                    For l = 5 To 8
                        WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        If TopMinX > WorkX Then
                            TopMinX = WorkX
                        End If
                        WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        If TopMinY > WorkY Then
                            TopMinY = WorkY
                        End If
                    Next l
                Next j
                Bot2W = (BotMaxX + BotMinX) / 2
                Bot2H = (BotMaxY + BotMinY) / 2
                Bot2L = AllBotL / 16
                Top2W = (TopMaxX + TopMinX) / 2
                Top2H = (TopMaxY + TopMinY) / 2
                Top2L = AllTopL / 16

                ' ƒeپ[ƒp[—p‚ج‚‚آپ@”۰•ھ‚¸‚êŒں“¢
                Y1 = 0 : Y2 = 0
                Y3 = 0 : Y4 = 0

                ' Each offset is a group centre minus the overall box centre: Y1 and Y2 in Y, Y3
                ' and Y4 in X. Example: AllBotH 500 and Bot2H 520 give Y1 = 20. Here Y1 and Y3
                ' come from the bounded group and Y2 and Y4 from the averaged first three solids.
                Y1 = -(AllBotH - Bot2H)
                Y2 = -(AllBotH - Bot1H)
                Y3 = -(AllBotW - Bot2W)
                Y4 = -(AllBotW - Bot1W)
            Else
                ' Three solids, XHani + 3 to XHani + 5, so the sums are divided by 12 below.
                For j = XHani + 3 To XHani + 5
                    For l = 1 To 4
                        Bot1W = Bot1W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        Bot1H = Bot1H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        Bot1L = Bot1L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                    Next l
                    For l = 5 To 8
                        Top1W = Top1W + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                        Top1H = Top1H + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                        Top1L = Top1L + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                    Next l
                Next j
                Top1W = Top1W / 12 : Top1H = Top1H / 12 : Top1L = Top1L / 12
                Bot1W = Bot1W / 12 : Bot1H = Bot1H / 12 : Bot1L = Bot1L / 12

                BotMaxX = 0 : BotMaxY = 0
                BotMinX = 0 : BotMinY = 0
                TopMaxX = 0 : TopMaxY = 0
                TopMinX = 0 : TopMinY = 0
                WorkX = 0 : WorkY = 0
                ' Cleared for the same reason as in the other TOSI branch: the whole-band Z totals
                ' must not carry into this group's averages.
                AllBotL = 0 : AllTopL = 0
                For j = XHani To KosaKosu
                    ' Solids XHani + 3 to XHani + 5 are skipped. These are the three solids averaged
                    ' above, which leaves the first three and the seventh in the bounding box.
                    If j <> XHani + 3 AndAlso j <> XHani + 4 AndAlso j <> XHani + 5 Then
                        ' Seeding at XHani works because XHani is never one of the skipped solids.
                        If j = XHani Then BotMaxX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(1).X
                        If j = XHani Then BotMaxY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(1).Y
                        For l = 1 To 4
                            WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                            If BotMaxX <= WorkX Then
                                BotMaxX = WorkX
                            End If
                            WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                            If BotMaxY <= WorkY Then
                                BotMaxY = WorkY
                            End If
                            AllBotL = AllBotL + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                        Next l
                    End If
                Next j
                ' The skip list matches the maximum loop; the two loops have to exclude the same
                ' solids, or the box would mix vertices from both groups.
                For j = XHani To KosaKosu
                    If j <> XHani + 3 AndAlso j <> XHani + 4 AndAlso j <> XHani + 5 Then
                        If j = XHani Then BotMinX = BotMaxX
                        If j = XHani Then BotMinY = BotMaxY
                        For l = 1 To 4
                            WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                            If BotMinX > WorkX Then
                                BotMinX = WorkX
                            End If
                            WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                            If BotMinY > WorkY Then
                                BotMinY = WorkY
                            End If
                        Next l
                    End If
                Next j
                For j = XHani To KosaKosu
                    If j <> XHani + 3 AndAlso j <> XHani + 4 AndAlso j <> XHani + 5 Then
                        If j = XHani Then TopMaxX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(5).X
                        If j = XHani Then TopMaxY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(5).Y
                        For l = 5 To 8
                            WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                            If TopMaxX <= WorkX Then
                                TopMaxX = WorkX
                            End If
                            WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                            If TopMaxY <= WorkY Then
                                TopMaxY = WorkY
                            End If
                            AllTopL = AllTopL + PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Z
                        Next l
                    End If
                Next j
                For j = XHani To KosaKosu
                    If j <> XHani + 3 AndAlso j <> XHani + 4 AndAlso j <> XHani + 5 Then
                        If j = XHani Then TopMinX = TopMaxX
                        If j = XHani Then TopMinY = TopMaxY
                        For l = 5 To 8
                            WorkX = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).X
                            If TopMinX > WorkX Then
                                TopMinX = WorkX
                            End If
                            WorkY = PolygonArrayNew(PolyRec).SolidN(j).XYZ(l).Y
                            If TopMinY > WorkY Then
                                TopMinY = WorkY
                            End If
                        Next l
                    End If
                Next j
                ' The divisor 16 fits because skipping three of the seven solids leaves four.
                Bot2W = (BotMaxX + BotMinX) / 2
                Bot2H = (BotMaxY + BotMinY) / 2
                Bot2L = AllBotL / 16
                Top2W = (TopMaxX + TopMinX) / 2
                Top2H = (TopMaxY + TopMinY) / 2
                Top2L = AllTopL / 16

                ' ƒeپ[ƒp[—p‚ج‚‚آپ@”۰•ھ‚¸‚êŒں“¢
                Y1 = 0 : Y2 = 0
                Y3 = 0 : Y4 = 0

                ' Bot1 is now the averaged group of solids XHani + 3 to XHani + 5, so in both TOSI
                ' cases Y1 and Y3 track the group that contains those three solids and Y2 and Y4
                ' track the other group.
                Y1 = -(AllBotH - Bot1H)
                Y2 = -(AllBotH - Bot2H)
                Y3 = -(AllBotW - Bot1W)
                Y4 = -(AllBotW - Bot2W)
            End If
        ElseIf Tpat = "LX" Then
            'ڈc“ٌ‚ـ‚ت—p‘—Ê
            Dim LCR As String = SCH.FXLCR
            ' The edge endpoints come from solids 1, 2 and 3 by fixed index, independent of SS and
            ' of the band range.
            Dim px1 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).X 'ڈم‘w(1)
            Dim py1 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).Y
            Dim px2 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).X
            Dim py2 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).Y
            Dim px3 As Double = PolygonArrayNew(PolyRec).SolidN(2).XYZ(1).X '‰؛‘w(2)
            Dim py3 As Double = PolygonArrayNew(PolyRec).SolidN(2).XYZ(1).Y
            Dim px4 As Double = PolygonArrayNew(PolyRec).SolidN(2).XYZ(2).X
            Dim py4 As Double = PolygonArrayNew(PolyRec).SolidN(2).XYZ(2).Y
            Dim px5 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).X 'ڈم‘w(3)
            Dim py5 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).Y
            Dim px6 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).X
            Dim py6 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).Y
            Dim px7 As Double 'ڈم‚¢‚تپ¨‰؛، ‰؛‚¢‚تپ¨ڈم
            Dim py7 As Double
            Dim px8 As Double
            Dim py8 As Double
            Dim px9 As Double
            Dim py9 As Double
            Dim rad As Double
            ' p7, p8 and p9 are the midpoints of three edges. LinePointDist takes the line p7-p8
            ' and the point p9, and only the sign of its result is used below.
            px7 = (px1 + px2) / 2 : py7 = (py1 + py2) / 2
            px8 = (px3 + px4) / 2 : py8 = (py3 + py4) / 2
            px9 = (px5 + px6) / 2 : py9 = (py5 + py6) / 2
            rad = CalcFigure.LinePointDist(px7, py7, px8, py8, px9, py9)

            ' LCR "-" sets T2 and any other value sets T1. A positive rad then sets T3 or T4, with
            ' the pairing reversed between the two cases, and a zero rad counts as not positive.
            ' One of T1/T2 and one of T3/T4 become True; no flag is cleared and Y1 to Y4 are left
            ' unchanged.
            If LCR = "-" Then
                T2 = True
                If rad > 0 Then
                    T3 = True
                Else
                    T4 = True
                End If
            Else
                T1 = True
                If rad > 0 Then
                    T4 = True
                Else
                    T3 = True
                End If
            End If

        ElseIf Tpat = "LY" Then
            'ڈc“ٌ‚ـ‚ت—p‘—Ê
            Dim LCR As String = SCH.FYLCR
            ' This branch mirrors "LX": the line runs through the midpoints of solid 3 (vertices
            ' 3, 4) and solid 4 (vertices 1, 2), the test point is the midpoint of solid 1's
            ' vertices 3 and 4, and FYLCR replaces FXLCR.
            Dim px1 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).X
            Dim py1 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).Y
            Dim px2 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).X
            Dim py2 As Double = PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).Y
            Dim px3 As Double = PolygonArrayNew(PolyRec).SolidN(4).XYZ(1).X
            Dim py3 As Double = PolygonArrayNew(PolyRec).SolidN(4).XYZ(1).Y
            Dim px4 As Double = PolygonArrayNew(PolyRec).SolidN(4).XYZ(2).X
            Dim py4 As Double = PolygonArrayNew(PolyRec).SolidN(4).XYZ(2).Y
            Dim px5 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).X
            Dim py5 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).Y
            Dim px6 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).X
            Dim py6 As Double = PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).Y
            Dim px7 As Double
            Dim py7 As Double
            Dim px8 As Double
            Dim py8 As Double
            Dim px9 As Double
            Dim py9 As Double
            Dim rad As Double
            px7 = (px1 + px2) / 2 : py7 = (py1 + py2) / 2
            px8 = (px3 + px4) / 2 : py8 = (py3 + py4) / 2
            px9 = (px5 + px6) / 2 : py9 = (py5 + py6) / 2
            rad = CalcFigure.LinePointDist(px7, py7, px8, py8, px9, py9)

            ' Here LCR chooses between T4 and T3 and the sign of rad chooses between T2 and T1, so
            ' the two flag pairs swap roles compared with "LX". A zero rad again takes the
            ' not-positive branch.
            If LCR = "-" Then
                T4 = True
                If rad > 0 Then
                    T2 = True
                Else
                    T1 = True
                End If
            Else
                T3 = True
                If rad > 0 Then
                    T1 = True
                Else
                    T2 = True
                End If
            End If
        End If


    End Sub
End Class
End Namespace
