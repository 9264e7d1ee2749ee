' Turns structural data into labels and flags for member output. A brace helper reads edge
' midpoints of a polygon's solids and the shared SCH settings, and sets ByRef flags that choose
' the leader side. Two helpers map rebar material codes to grade names, one by exact letter and
' one by prefix. Column naming runs in two steps: GetSType_Column picks a TekkotsuShape from the
' pattern code, the CFT flag and whether Hx is zero. GetProfileName_Column then formats the
' section dimensions for that shape, and NoType yields an empty name. The brace and shape helpers
' read the form-wide SIRCADdata, so it must be loaded before they run.
Imports C1.C1Excel

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits Form

    'ブレースの斜め吹き出し
    Private Sub GetShashiraTekotuON_OFF_L(ByVal PolyRec As Integer, ByVal Tpat As String, ByRef T1 As Boolean, ByRef T2 As Boolean, ByRef T3 As Boolean, ByRef T4 As Boolean, ByRef T5 As Boolean, ByRef T6 As Boolean, ByRef YR As Double, ByRef YL As Double, ByRef YD As Double, ByRef YU As Double, ByRef SS As Integer)
        ' Flags are only ever set to True, never cleared, so the caller must reset T1 to T6 before
        ' each call. Each call sets one of T5 or T6, plus one of T3 or T4 (X branch) or one of T1
        ' or T2 (Y branch). The Tpat passed in is overwritten from SCS.Dan(1) before it is used.
        Dim msokX As String, msokY As String, Tname As String
        Dim Pos As Integer
        Dim SolidNum As Integer
        Dim SolidCnt As Integer

        '最初に杭の外周のソリッドのON/OFFを求める
        Dim Ey As Double = 0.0, Ey2 As Double = 0.0, Exy As Double = 0.0, E0 As Double = 0.0, Enw As Double = 0.0, Ene As Double = 0.0, Ez As Double = 0.0, Ey4 As Double = 0.0
        Dim Ey1 As Double = 0.0, E0y As Double = 0.0, Eny As Double = 0.0, Ex1 As Double = 0.0, E04 As Double = 0.0, En4 As Double = 0.0

        ' SolidNum is the polygon's solid count. It is needed to place the block range at the end
        ' of the solid list when SS is not 1.
        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        Dim Pno As Integer = 0
        Pos = 0
        Tname = ""
        ' SS = 1 takes the TPat/TXKEI pair of Dan(1), and any other SS takes BPAT/BXKEI. Tname
        ' later decides between the X and Y branches.
        If SS = 1 Then
            Tpat = SIRCADdata.SCS.Dan(1).TPat
            Tname = SIRCADdata.SCS.Dan(1).TXKEI
        Else
            Tpat = SIRCADdata.SCS.Dan(1).BPAT
            Tname = SIRCADdata.SCS.Dan(1).BXKEI
        End If
        '鉄骨形状ごとのソリッド数
        Select Case Tpat
            ' A pattern not listed here leaves SolidCnt at 0.
            Case "H"
                SolidCnt = 3
            Case "B"
                SolidCnt = 4
            Case "T"
                SolidCnt = 5
            Case "C"
                SolidCnt = 7
            Case "L"
                SolidCnt = 5
            Case "LX"
                SolidCnt = 4
            Case "LY"
                SolidCnt = 4
            Case "P"
                SolidCnt = 2
        End Select
        ' The range [Pno, Pos] covers the first SolidCnt solids or the last ones. Example:
        ' SolidNum 10, Tpat "B", SolidCnt 4. SS = 1 gives 1..4, and any other SS gives Pno 7, Pos
        ' 10. With SolidCnt 0 and SS not 1, Pno becomes SolidNum + 1.
        If SS = 1 Then
            Pno = 1
            Pos = SolidCnt
        Else
            Pno = SolidNum - SolidCnt + 1
            Pos = SolidNum
        End If
        msokX = ""
        msokY = ""
        '最初に外周軸ソリッドの外形寸法を求める
        Dim Ax1 As Double, Ax2 As Double, Ax3 As Double, Ax4 As Double
        Dim Ay1 As Double, Ay2 As Double, Ay3 As Double, Ay4 As Double
        ' The corner points always come from solids 1, 2 and 4, whatever SS is. The polygon must
        ' therefore hold at least four solids, with vertex indexes up to 4 in solids 2 and 4.
        Ax1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).X
        Ay1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).Y
        Ax2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).X
        Ay2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).Y
        Ax3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).X
        Ay3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).Y
        Ax4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).X
        Ay4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).Y
        Dim x3 As Double, y3 As Double, x4 As Double, y4 As Double
        x3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(4).XYZ(3).X
        y3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(4).XYZ(3).Y
        x4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(4).XYZ(4).X
        y4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(4).XYZ(4).Y
        ' Each pair is an edge midpoint: (Ey, Ey2) from solid 1 vertices 1–2, (Exy, E0) from solid
        ' 2 vertices 3–4, and (Enw, Ene) from solid 4 vertices 3–4. Ey, Exy and Enw hold X values,
        ' and the others hold Y. Example: vertices (0,0) and (100,0) give the midpoint (50,0).
        Ey = (Ax1 + Ax2) / 2
        Ey2 = (Ay1 + Ay2) / 2
        Exy = (Ax3 + Ax4) / 2
        E0 = (Ay3 + Ay4) / 2
        Enw = (x3 + x4) / 2
        Ene = (y3 + y4) / 2
        With SIRCADdata.SCH
            ' Only the exact names H, BH and HY take the X branch, which uses FXLCR and T3 to T6.
            ' Every other Tname, including an empty one, takes the Y branch, which uses FYLCR and
            ' T1, T2, T5, T6. T5 and T6 are shared by both branches.
            If Tname = "H" Or Tname = "BH" Or Tname = "HY" Then
                msokX = .FXLCR
                '集まりの要素は顧客の設定項目を使う
                '吹き出し表示のための処理
                If msokX = "-" Then
                    T6 = True
                Else
                    T5 = True
                End If
                ' The first two midpoints go in as a line and the third as a point. Only the sign
                ' of G is tested. G = 0 counts as not positive and sets T3.
                Dim G As Double = CalcFigure.LinePointDist(Ey, Ey2, Exy, E0, Enw, Ene)
                If G > 0.0 Then 'カスガイは符号をマイナスとする
                    '右側
                    T4 = True
                Else
                    '左側
                    T3 = True
                End If
            Else
                ' Mirrors the X branch using the Y-side setting FYLCR.
                msokY = .FYLCR
                '集まりの要素は顧客の設定項目を使う
                '吹き出し表示のための処理
                If msokY = "-" Then
                    T6 = True
                Else
                    T5 = True
                End If
                ' The same sign test as the X branch. Zero falls to the else branch and sets T1.
                Dim G As Double = CalcFigure.LinePointDist(Ey, Ey2, Exy, E0, Enw, Ene)
                If G > 0.0 Then 'カスガイは符号をマイナスとする
                    '右側
                    T2 = True
                Else
                    '左側
                    T1 = True
                End If
            End If
        End With

    End Sub

    '補強筋
    Private Function GetRebarName(ByVal mat As String) As String
        ' Matches one exact, case-sensitive letter. Only A to K, Q, X, Y and Z are mapped.
        ' Lowercase letters, longer codes, empty input and any other letter return "".
        Dim RebarName As String = ""

        If mat = "A" Then
            RebarName = "SR235"
        ElseIf mat = "B" Then
            RebarName = "SRR235"
        ElseIf mat = "C" Then
            RebarName = "SR295"
        ElseIf mat = "D" Then
            RebarName = "SD235"
        ElseIf mat = "E" Then
            RebarName = "SDR235"
        ElseIf mat = "F" Then
            RebarName = "SD295A"
        ElseIf mat = "G" Then
            RebarName = "SD295B"
        ElseIf mat = "H" Then
            RebarName = "SDR295"
        ElseIf mat = "I" Then
            RebarName = "SD345"
        ElseIf mat = "J" Then
            RebarName = "SDR345"
        ElseIf mat = "K" Then
            RebarName = "SD390"
        ElseIf mat = "Q" Then
            RebarName = "SD490"
        ElseIf mat = "X" Then
            RebarName = "SPR1"
        ElseIf mat = "Y" Then
            RebarName = "SPR2"
        ElseIf mat = "Z" Then
            RebarName = "SPR3"
        End If
        Return RebarName

    End Function

    Private Function GetRebarNameKoukyoudo(ByVal mat As String) As String
        ' Matches on the leading characters and the first test that passes wins, so the order of
        ' the branches matters. A Nothing mat throws, because StartsWith is called on it directly.
        Dim RebarName As String = ""

        ' H is tested first, so "HU" or any other code starting with H returns HIDEC.
        If mat.StartsWith("H") Then
            RebarName = "HIDEC"
        ElseIf mat.StartsWith("K") Then
            RebarName = "SBPDN"
        ElseIf mat.StartsWith("R") Then
            RebarName = "SBPDN"
        ElseIf mat.StartsWith("S") Then
            RebarName = "KSS"
        ElseIf mat.StartsWith("U") Then
            ' The UH test sits inside the U branch because "UH" also starts with U. For example,
            ' "UH10" gives UHY and "U10" gives SBPD.
            If mat.StartsWith("UH") Then
                RebarName = "UHY"
            Else
                RebarName = "SBPD"
            End If
        Else
            ' An empty code or any other first letter returns an empty name.
            RebarName = ""
        End If

        Return RebarName

    End Function

    '柱の鉄骨タイプを得る
    Private Function GetProfileName_Column(ByVal Hx As Single, ByVal Bx As Single, ByVal twx As Single, ByVal tfx As Single, _
            ByVal Hy As Single, ByVal By As Single, ByVal twy As Single, ByVal tfy As Single, _
            tShape As ScadPolyStructure.TekkotsuShape) As String
        ' {n,3} and {n,4} right-align a value in a field at least 3 or 4 characters wide. Longer
        ' values are not cut off. Heights and widths are rounded to whole numbers with "0", and
        ' thicknesses get one decimal with F1. Example: Box_x with 300, 300, 12, 19 gives
        ' "…(X)300*300*12.0*19.0", and Hx = 75 is padded to " 75". A shape with no branch here,
        ' such as NoType, returns "".
        Dim bname As String = ""
        If tShape = ScadPolyStructure.TekkotsuShape.Box_x Then
            bname = String.Format("SSC鉄骨柱-角型鋼管(X){0,3}*{1,3}*{2,4}*{3,4}", _
                                     Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Box_y Then
            bname = String.Format("SSC鉄骨柱-角型鋼管(Y){0,3}*{1,3}*{2,4}*{3,4}",
                         Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Box_CFT_x Then
            bname = String.Format("SSC鉄骨柱-角型鋼管(CFT)(X){0,3}*{1,3}*{2,4}*{3,4}", _
                                     Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Box_CFT_y Then
            bname = String.Format("SSC鉄骨柱-角型鋼管(CFT)(Y){0,3}*{1,3}*{2,4}*{3,4}", _
                                     Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Pipe Then
            ' Pipe names use only Hx and twx. Bx, tfx and all Y values do not appear in the name.
            bname = String.Format("SSC鉄骨柱-鋼管{0,3}*{1,4}", _
                                       Hx.ToString("0"), twx.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Pipe_CFT Then
            bname = String.Format("SSC鉄骨柱-鋼管(CFT){0,3}*{1,4}", _
                                       Hx.ToString("0"), twx.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Hx Then
            bname = String.Format("SSC鉄骨柱-H形鋼(X){0,3}*{1,3}*{2,4}*{3,4}", _
                                   Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Hy Then
            bname = String.Format("SSC鉄骨柱-H形鋼(Y){0,3}*{1,3}*{2,4}*{3,4}", _
                                   Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Cross Then
            ' Two-section shapes append eight values, the X group (Hx, Bx, twx, tfx) followed by
            ' the Y group.
            bname = String.Format("SSC鉄骨柱-クロスH(X){0,3}*{1,3}*{2,4}*{3,4} (Y){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                        Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.TU Then
            bname = String.Format("SSC鉄骨柱-XH+UT(X){0,3}*{1,3}*{2,4}*{3,4} (Y){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                        Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.TD Then
            bname = String.Format("SSC鉄骨柱-XH+DT(X){0,3}*{1,3}*{2,4}*{3,4} (Y){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                        Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.TL Then
            ' TL and TR are the only shapes that write the Y group first, labelled (Y), with the X
            ' group after it.
            bname = String.Format("SSC鉄骨柱-YH+LT(Y){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"), _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.TR Then
            bname = String.Format("SSC鉄骨柱-YH+RT(Y){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"), _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LXRU Then
            ' Every remaining combined shape writes the X values first and the Y values second.
            ' Each keeps its own fixed label text in front.
            bname = String.Format("SSC鉄骨柱-RT+UT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LXRD Then
            bname = String.Format("SSC鉄骨柱-RT+DT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LXLU Then
            bname = String.Format("SSC鉄骨柱-LT+UT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LXLD Then
            bname = String.Format("SSC鉄骨柱-LT+DT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LYUR Then
            bname = String.Format("SSC鉄骨柱-UT+RT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LYDR Then
            bname = String.Format("SSC鉄骨柱-DT+RT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LYUL Then
            bname = String.Format("SSC鉄骨柱-UT+LT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LYDL Then
            bname = String.Format("SSC鉄骨柱-DT+LT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHXRU Then
            bname = String.Format("SSC鉄骨柱-XHR+UT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHXRD Then
            bname = String.Format("SSC鉄骨柱-XHR+DT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHXLU Then
            bname = String.Format("SSC鉄骨柱-XHL+UT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHXLD Then
            bname = String.Format("SSC鉄骨柱-XHL+DT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHYUR Then
            bname = String.Format("SSC鉄骨柱-YHU+RT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHYDR Then
            bname = String.Format("SSC鉄骨柱-YHD+RT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHYUL Then
            bname = String.Format("SSC鉄骨柱-YHU+LT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        ElseIf tShape = ScadPolyStructure.TekkotsuShape.LHYDL Then
            bname = String.Format("SSC鉄骨柱-YHD+LT(X){0,3}*{1,3}*{2,4}*{3,4} (X){4,3}*{5,3}*{6,4}*{7,4}", _
                           Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"), _
                           Hy.ToString("0"), By.ToString("0"), twy.ToString("F1"), tfy.ToString("F1"))
        End If
        ' Empty if no branch matched; the caller receives "" rather than Nothing.
        Return bname
    End Function
    ''' <summary>
    ''' Picks the shape used by GetProfileName_Column. For H and B patterns, Hx = 0 selects the Y
    ''' variant and any non-zero Hx selects the X variant. Example: SCPat "B", CFT "1" and Hx 0 give
    ''' Box_CFT_y.
    ''' </summary>
    Private Function GetSType_Column(ByVal SCPat As String, ByVal Typex As String, ByVal Typey As String, ByVal Hx As Single) As ScadPolyStructure.TekkotsuShape

        If SCPat = "H" Then
            If Hx = 0 Then
                Return ScadPolyStructure.TekkotsuShape.Hy
            Else
                Return ScadPolyStructure.TekkotsuShape.Hx
            End If
        ElseIf SCPat = "B" Then
            ' The CFT flag is read from Dan(0), not from a parameter. Only the exact string "1"
            ' selects the CFT shapes.
            If SIRCADdata.SCS.Dan(0).CFT = "1" Then
                If Hx = 0 Then
                    Return ScadPolyStructure.TekkotsuShape.Box_CFT_y
                Else
                    Return ScadPolyStructure.TekkotsuShape.Box_CFT_x
                End If
            Else
                If Hx = 0 Then
                    Return ScadPolyStructure.TekkotsuShape.Box_y
                Else
                    Return ScadPolyStructure.TekkotsuShape.Box_x
                End If
            End If
        ElseIf SCPat = "P" Then
            ' Pipes have no X/Y variant, so Hx is not consulted here.
            If SIRCADdata.SCS.Dan(0).CFT = "1" Then
                Return ScadPolyStructure.TekkotsuShape.Pipe_CFT
            Else
                Return ScadPolyStructure.TekkotsuShape.Pipe
            End If
        ElseIf SCPat = "T" Then
        ElseIf Typex = "BT" Or Typex = "CT" Then
        ElseIf SCPat = "LY" Then
        End If
        ' Every other input reaches this line, including SCPat "T", "LY" and Typex "BT" or "CT".
        ' GetProfileName_Column turns the resulting NoType into an empty name.
        Return ScadPolyStructure.TekkotsuShape.NoType

    End Function

End Class
End Namespace
