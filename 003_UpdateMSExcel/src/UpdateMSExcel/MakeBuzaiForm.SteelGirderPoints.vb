' Builds the end points and the three-part cross-section data of a steel girder polygon, and fills
' haunch lengths that are zero or negative from the polygon's solid geometry. GetSHariPoint shifts
' the polygon's start and end coordinates by the Revit origin and may pull them onto column
' centres from SHashiraHaitiArray. It then writes left, centre and right section entries into
' Danmen from SIRCADdata.SGS and SGH, and derives KatamotiFlag and strOCI. CheckHaunch reads the
' PointFlag of solids 2, 5 and 8 through CheckPointFlag to find haunch solids, then sets SGS.LLL
' or SGS.RLL with CalcHaunchLength. All of them share SIRCADdata's current SGS and SGH, so a
' length set by CheckHaunch reaches Danmen(1).Length and Danmen(3).Length only if CheckHaunch runs
' before GetSHariPoint on the same data.
#Region "Imports statements"

Imports UpdateMSExcel.ExcelUtility
Imports GlobalSettings = UpdateMSExcel.Commons

#End Region

Namespace UpdateMSExcel

    Partial Public Class MakeBuzaiForm
        Inherits System.Windows.Forms.Form

        '######################################################################################################################################################

#Region "SubRoutine"

        '　　機能：梁ポリゴンの始端・終端座標と断面情報を求める
        '　　引数：出力座標  Lx,Ly,Lz,Rx,Ry,Rz
        '　　　　：出力      KatamotiFlag   "+","0","-"
        '　　返値：無し
        Private Sub GetSHariPoint(ByVal PolyRec As Integer, _
                            ByRef Lx As Double, _
                            ByRef Ly As Double, _
                            ByRef Lz As Double, _
                            ByRef Rx As Double, _
                            ByRef Ry As Double, _
                            ByRef Rz As Double, _
                            ByVal ZZ As Integer, _
                            ByRef strOCI As String, _
                            ByRef KatamotiFlag As String, _
                            Optional ByRef Danmen() As SHariDanmenStructure = Nothing, _
                            Optional ByVal KobetuFlag As Boolean = False)
            ' Danmen is indexed 1 to 3 throughout, with 1 built from the SGS L fields, 2 from the
            ' C fields and 3 from the R fields, so the caller must pass an array with at least
            ' four elements. CountHaiti ends up as the number of three-solid groups in the
            ' polygon.
            Dim CountHaiti As Integer
            Dim Ansx As Double
            Dim Ansy As Double
            Dim Ansz As Double

            ' Each coordinate is the polygon's stored start (SinS*) or end (SinE*) value plus the
            ' matching Revit origin component run through ConvertTool.inch2mm. This puts L (girder
            ' start) and R (girder end) in the same frame; later steps may replace them with
            ' points taken from column centres.
            Lx = SIRCADdata.PolygonArrayNew(PolyRec).SinSx + ConvertTool.inch2mm(Commons.RevitOriginX)
            Ly = SIRCADdata.PolygonArrayNew(PolyRec).SinSy + ConvertTool.inch2mm(Commons.RevitOriginY)
            Lz = SIRCADdata.PolygonArrayNew(PolyRec).SinSz + ConvertTool.inch2mm(Commons.RevitOriginZ)
            Rx = SIRCADdata.PolygonArrayNew(PolyRec).SinEx + ConvertTool.inch2mm(Commons.RevitOriginX)
            Ry = SIRCADdata.PolygonArrayNew(PolyRec).SinEy + ConvertTool.inch2mm(Commons.RevitOriginY)
            Rz = SIRCADdata.PolygonArrayNew(PolyRec).SinEz + ConvertTool.inch2mm(Commons.RevitOriginZ)
            Dim hi As Integer = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec

            'CountHaiti:ソリッドの個数

            Dim h23 As Integer
            Dim ENX As Integer
            Dim ENY As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim STX As Integer
            Dim STY As Integer
            Dim ei As Integer
            Dim ej As Integer

            ' Column snapping runs only for polygons whose StaFile is not "SCGSTA" and whose
            ' LineID is not 3202. Otherwise Lx..Rz keep their origin-shifted values, and SGS and
            ' SGH are read below as they already stand.
            If SIRCADdata.PolygonArrayNew(PolyRec).StaFile <> "SCGSTA" _
                     And SIRCADdata.PolygonArrayNew(PolyRec).LineID <> 3202 Then
                ' STX, STY, ENX and ENY are read from SIRCADdata.SGH right after this call, and k
                ' is compared as k - 1 against the column Z. Both therefore depend on what this
                ' call leaves behind.
                ScadTool.AGhiRec(hi, i, j, k, CountHaiti)
                STX = SIRCADdata.SGH.STX
                STY = SIRCADdata.SGH.STY
                ENX = SIRCADdata.SGH.ENX
                ENY = SIRCADdata.SGH.ENY
                ' With no column array yet, a single default element is created. The search loops
                ' are then skipped, because they sit in the Else branch.
                If SHashiraHaitiArray Is Nothing Then
                    ReDim Preserve SHashiraHaitiArray(0)
                Else
                    ' An element 0 whose bottom and top centre coordinates are all zero is taken
                    ' as "no column data", and the whole snapping step is skipped.
                    If SHashiraHaitiArray(0).CBx = 0 And _
                        SHashiraHaitiArray(0).CBy = 0 And _
                            SHashiraHaitiArray(0).CBz = 0 And _
                                SHashiraHaitiArray(0).CTx = 0 And _
                                    SHashiraHaitiArray(0).CTy = 0 And _
                                        SHashiraHaitiArray(0).CTz = 0 Then
                        GoTo HashiraCheckEnd
                    End If
                    ' Looks for the first column placed at the girder's start grid (STX, STY) on
                    ' level k - 1. CalcVertical drops the column's top centre (CTx, CTy) onto the
                    ' line L-R in plan, and CalcZpoint gives the Z for that plan point along the
                    ' girder. The result then replaces the start point.
                    For h23 = 0 To UBound(SHashiraHaitiArray)
                        If SHashiraHaitiArray(h23).X = STX And _
                            SHashiraHaitiArray(h23).Y = STY And _
                                SHashiraHaitiArray(h23).Z = k - 1 Then

                            Call CalcFigure.CalcVertical(SHashiraHaitiArray(h23).CTx, SHashiraHaitiArray(h23).CTy, Lx, Ly, Rx, Ry, Ansx, Ansy)
                            ' Here the end point is passed first, whereas the end-side loop passes
                            ' the start point first.
                            Call CalcFigure.CalcZpoint(Rx, Ry, Rz, Lx, Ly, Lz, Ansx, Ansy, Ansz)
                            Lx = Ansx
                            Ly = Ansy
                            Lz = Ansz


                            Exit For
                        End If
                    Next
                    '終端
                    For h23 = 0 To UBound(SHashiraHaitiArray)
                        If SHashiraHaitiArray(h23).X = ENX And _
                            SHashiraHaitiArray(h23).Y = ENY And _
                                SHashiraHaitiArray(h23).Z = k - 1 Then
                            'X,YがENX,ENY Zが通り芯座標と等しい場所に柱があればその中心座標を調べて
                            '中心座標をその柱に対して垂直に伸ばした線と梁軸の交点を採る
                            Call CalcFigure.CalcVertical(SHashiraHaitiArray(h23).CTx, SHashiraHaitiArray(h23).CTy, Lx, Ly, Rx, Ry, Ansx, Ansy)
                            Call CalcFigure.CalcZpoint(Lx, Ly, Lz, Rx, Ry, Rz, Ansx, Ansy, Ansz)
                            Rx = Ansx
                            Ry = Ansy
                            Rz = Ansz

                            Exit For
                        End If
                    Next
                End If
            End If
HashiraCheckEnd:


            ' Defaults before any solid is read; every entry starts hidden. Entry 2 takes the
            ' centre height, width and fillet, with the L and R flange and web thicknesses at its
            ' two ends. Entry 1 has the L section at its left end and the centre height and width
            ' at its right end. Entry 3 has the centre height and width at its left end and the R
            ' section at its right end. Each entry carries its own length, Yori and KouzaiType.
            Danmen(2).LHH = SIRCADdata.SGS.CHH
            Danmen(2).LBB = SIRCADdata.SGS.CBB
            Danmen(2).LTF = SIRCADdata.SGS.LTF
            Danmen(2).LTW = SIRCADdata.SGS.LTW
            Danmen(2).LRR = SIRCADdata.SGS.CRR

            Danmen(2).RHH = SIRCADdata.SGS.CHH
            Danmen(2).RBB = SIRCADdata.SGS.CBB
            Danmen(2).RTF = SIRCADdata.SGS.RTF
            Danmen(2).RTW = SIRCADdata.SGS.RTW
            Danmen(2).RRR = SIRCADdata.SGS.CRR
            Danmen(2).Visible = False
            Danmen(2).KouzaiType = SIRCADdata.SGS.CTP

            Danmen(1).LHH = SIRCADdata.SGS.LHH
            Danmen(1).LBB = SIRCADdata.SGS.LBB
            Danmen(1).LTF = SIRCADdata.SGS.LTF
            Danmen(1).LTW = SIRCADdata.SGS.LTW
            Danmen(1).LRR = SIRCADdata.SGS.LRR

            Danmen(1).RHH = SIRCADdata.SGS.CHH
            Danmen(1).RBB = SIRCADdata.SGS.CBB
            Danmen(1).RTF = SIRCADdata.SGS.LTF
            Danmen(1).RTW = SIRCADdata.SGS.LTW
            Danmen(1).RRR = SIRCADdata.SGS.LRR
            Danmen(1).Length = SIRCADdata.SGS.LLL
            Danmen(1).Yori = SIRCADdata.SGH.LSUIHEI
            Danmen(1).Visible = False
            Danmen(1).KouzaiType = SIRCADdata.SGS.LTP

            Danmen(3).LHH = SIRCADdata.SGS.CHH
            Danmen(3).LBB = SIRCADdata.SGS.CBB
            Danmen(3).LTF = SIRCADdata.SGS.RTF
            Danmen(3).LTW = SIRCADdata.SGS.RTW
            Danmen(3).LRR = SIRCADdata.SGS.RRR

            Danmen(3).RHH = SIRCADdata.SGS.RHH
            Danmen(3).RBB = SIRCADdata.SGS.RBB
            Danmen(3).RTF = SIRCADdata.SGS.RTF
            Danmen(3).RTW = SIRCADdata.SGS.RTW
            Danmen(3).RRR = SIRCADdata.SGS.RRR
            Danmen(3).Length = SIRCADdata.SGS.RLL
            Danmen(3).Yori = SIRCADdata.SGH.RSUIHEI

            Danmen(3).Visible = False
            Danmen(3).KouzaiType = SIRCADdata.SGS.RTP
            ' Solids come in groups of three, and each group's middle solid (ej + 1) carries the
            ' PointFlag that picks the Danmen entry. For example, SolidNum 9 gives ej = 1, 4, 7,
            ' reads solids 2, 5 and 8, and ends with CountHaiti = 3; SolidNum 6 gives CountHaiti =
            ' 2.
            CountHaiti = 0
            ei = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
            For ej = 1 To ei Step 3
                CountHaiti = CountHaiti + 1
                ' The flag is used directly as a Danmen index, so it must lie within Danmen's
                ' bounds. A flag of 0 is mapped to the centre entry 2.
                Dim nResLeftRightOrCenter As Integer = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(ej + 1).PointFlag
                Dim nLeftRightOrCenter As Integer
                nLeftRightOrCenter = nResLeftRightOrCenter
                If (nLeftRightOrCenter = 0) Then
                    nLeftRightOrCenter = 2
                End If
                ' When any of the three section types is "P", no entry is made visible, but
                ' CountHaiti has already been incremented for this group.
                If SIRCADdata.SGS.CTP = "P" Or SIRCADdata.SGS.LTP = "P" Or SIRCADdata.SGS.RTP = "P" Then Continue For  'ej

                Danmen(nLeftRightOrCenter).Visible = True

                ' A visible end entry gets the opposite side's Yori: entry 1 takes RSUIHEI and
                ' entry 3 takes LSUIHEI, the reverse of the defaults set above.
                Select Case nLeftRightOrCenter

                    Case 1
                        Danmen(nLeftRightOrCenter).Yori = SIRCADdata.SGH.RSUIHEI
                    Case 3
                        Danmen(nLeftRightOrCenter).Yori = SIRCADdata.SGH.LSUIHEI
                End Select

                ' Only the left-end section values of the visible entry are refreshed. Entry 2 now
                ' takes CTF and CTW instead of its LTF and LTW defaults, and the right-end values
                ' keep their defaults.
                Select Case nLeftRightOrCenter

                    Case 1
                        Danmen(nLeftRightOrCenter).LHH = SIRCADdata.SGS.LHH
                        Danmen(nLeftRightOrCenter).LBB = SIRCADdata.SGS.LBB
                        Danmen(nLeftRightOrCenter).LTF = SIRCADdata.SGS.LTF
                        Danmen(nLeftRightOrCenter).LTW = SIRCADdata.SGS.LTW
                        Danmen(nLeftRightOrCenter).LRR = SIRCADdata.SGS.LRR

                    Case 2
                        Danmen(nLeftRightOrCenter).LHH = SIRCADdata.SGS.CHH
                        Danmen(nLeftRightOrCenter).LBB = SIRCADdata.SGS.CBB
                        Danmen(nLeftRightOrCenter).LTF = SIRCADdata.SGS.CTF
                        Danmen(nLeftRightOrCenter).LTW = SIRCADdata.SGS.CTW
                        Danmen(nLeftRightOrCenter).LRR = SIRCADdata.SGS.CRR

                    Case 3
                        Danmen(nLeftRightOrCenter).LHH = SIRCADdata.SGS.RHH
                        Danmen(nLeftRightOrCenter).LBB = SIRCADdata.SGS.RBB
                        Danmen(nLeftRightOrCenter).LTF = SIRCADdata.SGS.RTF
                        Danmen(nLeftRightOrCenter).LTW = SIRCADdata.SGS.RTW
                        Danmen(nLeftRightOrCenter).LRR = SIRCADdata.SGS.RRR
                End Select
            Next

            ' A uniform girder collapses to its centre piece. If height, width, web, flange and
            ' fillet all match across C, L and R, and both LLL and RLL are 0, entries 1 and 3 are
            ' hidden and entry 2 is shown. This overrides the loop above, including the "P" case.
            If SIRCADdata.SGS.CHH = SIRCADdata.SGS.LHH And SIRCADdata.SGS.CHH = SIRCADdata.SGS.RHH Then
                If SIRCADdata.SGS.CBB = SIRCADdata.SGS.LBB And SIRCADdata.SGS.CBB = SIRCADdata.SGS.RBB Then
                    If SIRCADdata.SGS.CTW = SIRCADdata.SGS.LTW And SIRCADdata.SGS.CTW = SIRCADdata.SGS.RTW Then
                        If SIRCADdata.SGS.CTF = SIRCADdata.SGS.LTF And SIRCADdata.SGS.CTF = SIRCADdata.SGS.RTF Then
                            If SIRCADdata.SGS.CRR = SIRCADdata.SGS.LRR And SIRCADdata.SGS.CRR = SIRCADdata.SGS.RRR Then
                                If SIRCADdata.SGS.LLL = 0 Then
                                    If SIRCADdata.SGS.RLL = 0 Then
                                        Danmen(1).Visible = False
                                        Danmen(3).Visible = False
                                        Danmen(2).Visible = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' KatamotiFlag follows the sign of SGH.DELNG: "0" for zero, "+" for positive and "-"
            ' for negative.
            KatamotiFlag = "0"
            If SIRCADdata.SGH.DELNG = 0 Then
                KatamotiFlag = "0"
            Else
                If SIRCADdata.SGH.DELNG > 0 Then
                    KatamotiFlag = "+"

                    ' With two solid groups and a positive DELNG, entry 3's left end takes the
                    ' centre section, and its length is half of what remains after entry 1. For
                    ' example, DELNG 600 and Danmen(1).Length 200 give (600 - 200) / 2 = 200.
                    If CountHaiti = 2 Then
                        Danmen(3).LBB = SIRCADdata.SGS.CBB
                        Danmen(3).LHH = SIRCADdata.SGS.CHH
                        Danmen(3).LTF = SIRCADdata.SGS.CTF
                        Danmen(3).LTW = SIRCADdata.SGS.CTW
                        Danmen(3).LRR = SIRCADdata.SGS.CRR
                        Danmen(3).Length = (Math.Abs(SIRCADdata.SGH.DELNG) - Danmen(1).Length) / 2
                    End If
                Else
                    KatamotiFlag = "-"

                    ' The negative case mirrors this on entry 1, using entry 3's length. For
                    ' example, DELNG -600 and Danmen(3).Length 100 give (600 - 100) / 2 = 250.
                    If CountHaiti = 2 Then
                        Danmen(1).LBB = SIRCADdata.SGS.CBB
                        Danmen(1).LHH = SIRCADdata.SGS.CHH
                        Danmen(1).LTF = SIRCADdata.SGS.CTF
                        Danmen(1).LTW = SIRCADdata.SGS.CTW
                        Danmen(1).LRR = SIRCADdata.SGS.CRR
                        Danmen(1).Length = (Math.Abs(SIRCADdata.SGH.DELNG) - Danmen(3).Length) / 2
                    End If
                End If

            End If

            STX = SIRCADdata.SGH.STX
            STY = SIRCADdata.SGH.STY
            Dim ST_Z As Integer
            ST_Z = ZZ
            ENX = SIRCADdata.SGH.ENX
            ENY = SIRCADdata.SGH.ENY
            Dim EN_Z As Integer
            EN_Z = ZZ

            Dim Ntxy As Integer
            Dim LArighaiti As Boolean
            Dim RArighaiti As Boolean
            Dim LSKBhaiti As Boolean
            Dim RSKBhaiti As Boolean
            ' strOCI stays empty unless the polygon has three solid groups and SGS.Type is "O" or
            ' "3".
            strOCI = ""
            '梁左右に配置柱があるか
            If STX = ENX Then
                Ntxy = 1    '梁X通り(X変わらない)=1
            Else
                Ntxy = 0    '梁Y通り(Y変わらない)=0
            End If
            If CountHaiti = 3 Then
                If SIRCADdata.SGS.Type = "O" Or SIRCADdata.SGS.Type = "3" Then
                    If Ntxy = 1 Then '梁X通り　上下の配置
                        If ENY = SIRCADdata.Nspy + 1 Then   '終端が最大通り
                            ' An SGhai entry whose STX, STY, ENX and ENY are all 0 counts as
                            ' empty. At the last Y grid (ENY = Nspy + 1), only the entry at STY -
                            ' 1 is checked, and a hit there can only set LSKBhaiti.
                            If SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).ENY = 0 Then
                                LArighaiti = False  '左上に配置柱がない
                                LSKBhaiti = False   '左下に配置柱がない
                            Else
                                LArighaiti = False  '左上に配置柱がない
                                LSKBhaiti = True    '左下に配置柱がある
                            End If

                        Else
                            ' At the first grid (STY = 1) there is no STY - 1 entry to read. Only
                            ' the entry at (ENX, ENY) is checked, and a hit there can only set
                            ' LArighaiti.
                            If STY = 1 Then         '始点がY通り番号=1の場合

                                If SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).ENY = 0 Then
                                    LArighaiti = False  '左上に配置柱がない
                                    LSKBhaiti = False   '左下に配置柱がない
                                Else
                                    LArighaiti = True   '左上に配置柱がある
                                    LSKBhaiti = False   '左下に配置柱がない
                                End If
                            Else
                                ' Between the ends, both neighbours are checked: the entry at STY
                                ' - 1 decides LSKBhaiti, and the entry at (ENX, ENY) decides
                                ' LArighaiti.
                                If SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(STX, STY - 1, ZZ, Ntxy).ENY = 0 Then
                                    LSKBhaiti = False   '左下に配置柱がない
                                Else
                                    LSKBhaiti = True    '左下に配置柱がある
                                End If
                                If SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(ENX, ENY, ZZ, Ntxy).ENY = 0 Then
                                    LArighaiti = False  '左上に配置柱がない
                                Else
                                    LArighaiti = True   '左上に配置柱がある
                                End If
                            End If
                        End If
                        ' The first letter is "I" when LSKBhaiti is True and "O" otherwise; the
                        ' last letter follows LArighaiti the same way. For example, with only the
                        ' upper neighbour present the result is "OCI".
                        If LSKBhaiti = True And LArighaiti = True Then
                            strOCI = "ICI"
                        ElseIf LSKBhaiti = True And LArighaiti = False Then
                            strOCI = "ICO"
                        ElseIf LSKBhaiti = False And LArighaiti = False Then
                            strOCI = "OCO"
                        ElseIf LSKBhaiti = False And LArighaiti = True Then
                            strOCI = "OCI"
                        End If
                    Else
                        '梁Y通り　左右の配置
                        If STX = 1 Then
                            ' For a girder along Y the same scheme runs on X. At STX = 1, only the
                            ' entry at (ENX, STY) is read, and it sets RArighaiti. At the last X
                            ' grid (ENX = Nspx + 1), only the entry at STX - 1 is read, and it
                            ' sets RSKBhaiti. Otherwise both entries are read.
                            If SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).ENY = 0 Then
                                RArighaiti = False   '右上に配置柱がない
                                RSKBhaiti = False   '右下に配置柱がない
                            Else
                                RArighaiti = True    '右上に配置柱がある
                                RSKBhaiti = False   '右下に配置柱がない
                            End If
                        Else
                            If ENX = SIRCADdata.Nspx + 1 Then
                                If SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).ENY = 0 Then
                                    RArighaiti = False   '右上に配置柱がない
                                    RSKBhaiti = False   '右下に配置柱がない
                                Else
                                    RArighaiti = False   '右上に配置柱がない
                                    RSKBhaiti = True    '右下に配置柱がある
                                End If
                            Else
                                If SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(ENX, STY, ZZ, Ntxy).ENY = 0 Then
                                    RArighaiti = False   '右上に配置柱がない
                                Else
                                    RArighaiti = True    '右上に配置柱がある
                                End If
                                If SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).STX = 0 And SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).STY = 0 And SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).ENX = 0 And SIRCADdata.SGhai(STX - 1, STY, ZZ, Ntxy).ENY = 0 Then
                                    RSKBhaiti = False   '右下に配置柱がない
                                Else
                                    RSKBhaiti = True    '右下に配置柱がある
                                End If
                            End If
                        End If
                        ' Same letter order as above, with RSKBhaiti giving the first letter and
                        ' RArighaiti the last.
                        If RArighaiti = True And RSKBhaiti = True Then
                            strOCI = "ICI"
                        ElseIf RSKBhaiti = True And RArighaiti = False Then
                            strOCI = "ICO"
                        ElseIf RSKBhaiti = False And RArighaiti = False Then
                            strOCI = "OCO"
                        ElseIf RSKBhaiti = False And RArighaiti = True Then
                            strOCI = "OCI"
                        End If
                    End If
                    '配置柱図形を削る
                    If strOCI = "ICI" Then
                        ' Entry 1 defaults to the L side and entry 3 to the R side. "ICI" makes
                        ' entry 1 a copy of the R side as well, "ICO" swaps the sides of entries 1
                        ' and 3, "OCO" makes entry 3 a copy of the L side, and "OCI" leaves the
                        ' defaults. Only the left-end values, length, Yori and KouzaiType are
                        ' rewritten.
                        Danmen(1).KouzaiType = SIRCADdata.SGS.RTP
                        Danmen(1).LHH = SIRCADdata.SGS.RHH
                        Danmen(1).LBB = SIRCADdata.SGS.RBB
                        Danmen(1).LTF = SIRCADdata.SGS.RTF
                        Danmen(1).LTW = SIRCADdata.SGS.RTW
                        Danmen(1).LRR = SIRCADdata.SGS.RRR
                        Danmen(1).Length = SIRCADdata.SGS.RLL
                        Danmen(1).Yori = SIRCADdata.SGH.RSUIHEI
                    ElseIf strOCI = "ICO" Then
                        Danmen(1).KouzaiType = SIRCADdata.SGS.RTP
                        Danmen(1).LHH = SIRCADdata.SGS.RHH
                        Danmen(1).LBB = SIRCADdata.SGS.RBB
                        Danmen(1).LTF = SIRCADdata.SGS.RTF
                        Danmen(1).LTW = SIRCADdata.SGS.RTW
                        Danmen(1).LRR = SIRCADdata.SGS.RRR
                        Danmen(1).Length = SIRCADdata.SGS.RLL
                        Danmen(1).Yori = SIRCADdata.SGH.RSUIHEI

                        Danmen(3).KouzaiType = SIRCADdata.SGS.LTP
                        Danmen(3).LHH = SIRCADdata.SGS.LHH
                        Danmen(3).LBB = SIRCADdata.SGS.LBB
                        Danmen(3).LTF = SIRCADdata.SGS.LTF
                        Danmen(3).LTW = SIRCADdata.SGS.LTW
                        Danmen(3).LRR = SIRCADdata.SGS.LRR
                        Danmen(3).Length = SIRCADdata.SGS.LLL
                        Danmen(3).Yori = SIRCADdata.SGH.LSUIHEI

                    ElseIf strOCI = "OCO" Then
                        Danmen(3).KouzaiType = SIRCADdata.SGS.LTP
                        Danmen(3).LHH = SIRCADdata.SGS.LHH
                        Danmen(3).LBB = SIRCADdata.SGS.LBB
                        Danmen(3).LTF = SIRCADdata.SGS.LTF
                        Danmen(3).LTW = SIRCADdata.SGS.LTW
                        Danmen(3).LRR = SIRCADdata.SGS.LRR
                        Danmen(3).Length = SIRCADdata.SGS.LLL
                        Danmen(3).Yori = SIRCADdata.SGH.LSUIHEI

                    ElseIf RSKBhaiti = False And RArighaiti = True Then
                        strOCI = "OCI"
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the distance between the midpoint of vertices 3 and 4 and the midpoint of
        ''' vertices 7 and 8 of the given solid. For example, midpoints (0, 0, 0) and (300, 400, 0)
        ''' give 500. When any of the three length checks fails it returns 0, and CheckHaunch stores
        ''' that 0 as the length.
        ''' </summary>
        Private Function CalcHaunchLength(ByVal PolyRec As Integer, _
                                          ByVal HaunchIndex As Integer) As Single
            If SIRCADdata.PolygonArrayNew.Length > PolyRec Then
                If SIRCADdata.PolygonArrayNew(PolyRec).SolidN.Length > HaunchIndex Then
                    If SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ.Length > 7 Then
                        Dim NewTskLength As Single = CalcFigure.PointPointDist3D((SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(3).X + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(4).X) / 2, (SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(3).Y + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(4).Y) / 2, (SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(3).Z + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(4).Z) / 2, (SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(7).X + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(8).X) / 2, (SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(7).Y + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(8).Y) / 2, (SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(7).Z + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(HaunchIndex).XYZ(8).Z) / 2)
                        Return NewTskLength
                    End If
                End If
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Fills SGS.LLL and SGS.RLL from solid geometry when they are zero or negative and the
        ''' matching end type is one of the haunch types listed below. Any exception is caught and
        ''' discarded, which leaves the lengths as they were at that point.
        ''' </summary>
        Private Sub CheckHaunch(ByVal PolyRec As Integer)
            Try
                Dim LeftHaunchAndBasicBaseKinkResult As Boolean = False
                Dim RightHaunchAndBasicBaseKinkResult As Boolean = False
                Dim LeftHaunchIndex As Integer = 0
                Dim RightHaunchIndex As Integer = 0
                Dim Haunchs As String() = New String() {"H", "BH", "SH", "HY", "C"}
                'ポリゴンにハンチキンク、基礎キンクポイントが存在するかチェックする
                If SIRCADdata.PolygonArrayNew(PolyRec).SolidNum <= 3 Then Exit Sub
                ' The middle solid of each group (2, 5, 8) is checked, matching the ej + 1 solids
                ' that GetSHariPoint reads. If two groups report the same side, the later call
                ' overwrites the index; for example, solids 2 and 8 both ending in "1" leave
                ' LeftHaunchIndex = 8.
                If SIRCADdata.PolygonArrayNew(PolyRec).SolidNum = 6 Then
                    '左ハンチがある場合
                    CheckPointFlag(PolyRec, 2, LeftHaunchAndBasicBaseKinkResult, RightHaunchAndBasicBaseKinkResult, LeftHaunchIndex, RightHaunchIndex)
                    '右ハンチがある場合
                    CheckPointFlag(PolyRec, 5, LeftHaunchAndBasicBaseKinkResult, RightHaunchAndBasicBaseKinkResult, LeftHaunchIndex, RightHaunchIndex)
                ElseIf SIRCADdata.PolygonArrayNew(PolyRec).SolidNum = 9 Then
                    '左ハンチがある場合
                    CheckPointFlag(PolyRec, 2, LeftHaunchAndBasicBaseKinkResult, RightHaunchAndBasicBaseKinkResult, LeftHaunchIndex, RightHaunchIndex)
                    '右ハンチがある場合
                    CheckPointFlag(PolyRec, 5, LeftHaunchAndBasicBaseKinkResult, RightHaunchAndBasicBaseKinkResult, LeftHaunchIndex, RightHaunchIndex)
                    'センターハンチがある場合
                    CheckPointFlag(PolyRec, 8, LeftHaunchAndBasicBaseKinkResult, RightHaunchAndBasicBaseKinkResult, LeftHaunchIndex, RightHaunchIndex)
                End If
                ' All three conditions are evaluated, because And does not short-circuit. Contains
                ' matches the type string exactly against "H", "BH", "SH", "HY" and "C".
                If SIRCADdata.SGS.LLL <= 0 And Haunchs.Contains(SIRCADdata.SGS.LTP) And LeftHaunchAndBasicBaseKinkResult = True Then  'LTP = ハンチタイプ
                    '左ハンチがあり、梁長または柱中心間距離が無い場合 
                    SIRCADdata.SGS.LLL = CalcHaunchLength(PolyRec, LeftHaunchIndex)
                End If
                If SIRCADdata.SGS.RLL <= 0 And Haunchs.Contains(SIRCADdata.SGS.RTP) And RightHaunchAndBasicBaseKinkResult = True Then  'RTP = ハンチタイプ
                    '右ハンチがあり、梁長または柱中心間距離が無い場合 
                    SIRCADdata.SGS.RLL = CalcHaunchLength(PolyRec, RightHaunchIndex)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Updates only the side the flag points to. Flags and indices set by earlier calls stay
        ''' until another call for the same side replaces them.
        ''' </summary>
        Private Sub CheckPointFlag(ByVal PolyRec As Integer, _
                                   ByVal SolidN As Integer, _
                                   ByRef HaunchLFlg As Boolean, _
                                   ByRef HaunchRFlg As Boolean, _
                                   ByRef HaunchLIndex As Integer, _
                                   ByRef HaunchRIndex As Integer)
            ' PointFlag is rounded by CInt and turned into text, and the character returned by
            ' BasicTool.Right decides the side. "1" marks a left haunch, "3" a right one, and "2"
            ' or any other value changes nothing. For example, 21.0 becomes "21" and sets the left
            ' flag with this solid's index. CInt rounds half to even, so 2.5 becomes "2".
            Dim PointFlag As Double = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidN).PointFlag
            Dim PF As String = CInt(PointFlag).ToString
            If BasicTool.Right(PF, 1) = "1" Then
                HaunchLFlg = True
                HaunchLIndex = SolidN
            ElseIf BasicTool.Right(PF, 1) = "2" Then
                Exit Sub
            ElseIf BasicTool.Right(PF, 1) = "3" Then
                HaunchRFlg = True
                HaunchRIndex = SolidN
            End If
        End Sub


#End Region

    End Class
End Namespace
