' Computes the two end points and up to three cross-section segments (left haunch, centre, right
' haunch) of one RC girder taken from a polygon record, and returns them through the ByRef
' arguments. It first moves the ends onto nearby column positions from RCHashiraHaitiArray when a
' match is found. It then decodes each solid's PointFlag into segment flags that mark Danmen
' entries visible, and fills haunch lengths when they are missing. For one-stage girders it checks
' the neighbouring girders in SIRCADdata.RGhai to classify each end as continuing or free. It
' writes the chosen sizes and lengths back into the shared SIRCADdata.RGS, so later readers of RGS
' see values ordered by start and end.
Option Explicit On
Imports C1.C1Excel
Imports CS_Input_Module

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form


#Region "柱配置情報の取込み"
    '*******************************************************************************
    '　機能：　柱の節点情報の取込み
    '　引数:   PolyRec　：　ポリゴン配列のレコードポインタ
    '       　 Lx,Ly,Lz : 柱配置寸法（左）
    '          Rx,Ry,Rz : 柱配置寸法（右）
    '　　　　　ZZ       :  階
    '　　　　　strOCI   :  『OCI』：外内柱、『OCO』：外外柱、『ICI』:内内柱、『ICO』：内外柱
    '         KatamotiFlag : 片持ち梁のスタンス情報
    '　　　　　Danmen() : 柱の断面情報（戻り値）
    '　　　　　KobetuFlag : True の時　断面は　個別情報で作成
    '                       False   の時　断面は　標準情報で作成　（戻り値）
    '　戻り値:   なし
    '********************************************************************************
    Private Sub GetRcHariPoint(ByVal PolyRec As Integer, ByRef Lx As Double, ByRef Ly As Double, ByRef Lz As Double, ByRef Rx As Double, ByRef Ry As Double, ByRef Rz As Double, ByVal ZZ As Integer, ByRef strOCI As String, ByRef KatamotiFlag As String,
                                Optional ByRef Danmen() As HariDanmenStructure = Nothing, Optional ByVal KobetuFlag As Boolean = False)

        Dim HaiRec As Integer         '梁IDレコード番号

        Dim TStartX As Integer        '雑節点モードの始端IDのＸ座標
        Dim TStartY As Integer        '雑節点モードの始端IDのＹ座標
        Dim TEndX As Integer          '雑節点モードの終端IDのＸ座標
        Dim TEndY As Integer          '雑節点モードの終端IDのＹ座標
        Dim X As Integer
        Dim Y As Integer
        Dim Z As Integer
        ' Flag1 and Flag2 record whether the start or end matched a column entry one storey below
        ' (Z - 1); only when it did not is the same-storey entry tried as a fallback.
        Dim Flag1 As Boolean = False        '中心点t=2の処理完了フラグ
        Dim Flag2 As Boolean = False        '中心点t=3の処理完了フラグ 
        Dim t As Integer              'ポインタ（ｔ）
        Dim CalcX As Double           '交点位置（Ｘ座標）
        Dim CalcY As Double           '交点位置（Ｙ座標）
        Dim CalcZ As Double           '交点位置（Ｚ座標）

        Dim BasX1 As Integer
        Dim BasY1 As Integer
        Dim BasX2 As Integer
        Dim BasY2 As Integer
        Dim BasZ As Integer
        Dim dir As Integer          '方向
        Dim DanmCnt As Integer     '断面数

        Dim Va_haiti As Boolean
        Dim Va_haiti2 As Boolean

        Dim LLL As Double

        Dim HariL As Double         '梁長さ

        Dim FigN As Integer          '図形件数
        Dim TY As Integer
        Dim LeftFlag As Integer
        Dim CenterFlag As Integer
        Dim RightFlag As Integer
        Dim KataType As Integer

        ' strOCI stays empty unless the one-stage girder block near the end of this method
        ' classifies the girder.
        strOCI = ""
        '節点位置(X,Y,Z) posX1 位置はＲＣ梁の中心位置
        Lx = SIRCADdata.PolygonArrayNew(PolyRec).SinSx + ConvertTool.inch2mm(Commons.RevitOriginX)
        Ly = SIRCADdata.PolygonArrayNew(PolyRec).SinSy + ConvertTool.inch2mm(Commons.RevitOriginY)
        Lz = SIRCADdata.PolygonArrayNew(PolyRec).SinSz + ConvertTool.inch2mm(Commons.RevitOriginZ)

        Rx = SIRCADdata.PolygonArrayNew(PolyRec).SinEx + ConvertTool.inch2mm(Commons.RevitOriginX)
        Ry = SIRCADdata.PolygonArrayNew(PolyRec).SinEy + ConvertTool.inch2mm(Commons.RevitOriginY)
        Rz = SIRCADdata.PolygonArrayNew(PolyRec).SinEz + ConvertTool.inch2mm(Commons.RevitOriginZ)

        '梁レコード番号
        HaiRec = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec
        ' And binds tighter than AndAlso, so this reads (not CGGSTA And not CFGSTA) AndAlso LineID
        ' <> 2302; when it is false, no end point is moved and the section set-up starts at Jump1.
        If SIRCADdata.PolygonArrayNew(PolyRec).StaFile <> "CGGSTA" And SIRCADdata.PolygonArrayNew(PolyRec).StaFile <> "CFGSTA" AndAlso SIRCADdata.PolygonArrayNew(PolyRec).LineID <> 2302 Then
            ' Z, passed here, is the storey used to match column entries below; dir is set again
            ' later from the grid indices, so its value here is not used for the girder direction.
            ScadTool.AGhiRec(HaiRec, X, Y, Z, dir)
            ' The grid indices of the start and end are compared with the X and Y of each column
            ' entry to find the columns at the girder's ends.
            TStartX = SIRCADdata.RGH.STX

            TStartY = SIRCADdata.RGH.STY
            TEndX = SIRCADdata.RGH.ENX
            TEndY = SIRCADdata.RGH.ENY
            'Rc梁中心にハイチをおこなう場合
            If RCHashiraHaitiArray Is Nothing Then
                'データなし
                ReDim RCHashiraHaitiArray(0)
            Else
                'ダミーデータのときはスキップ
                If RCHashiraHaitiArray(0).CBx = 0.0 And RCHashiraHaitiArray(0).CBy = 0.0 And RCHashiraHaitiArray(0).CBz = 0.0 And
                    RCHashiraHaitiArray(0).CTx = 0.0 And RCHashiraHaitiArray(0).CTy = 0.0 And RCHashiraHaitiArray(0).CTz = 0.0 Then
                    ' When element 0 has all six column coordinates at zero, the array is treated
                    ' as holding no data: both snaps are skipped, but the section set-up at Jump1
                    ' still runs.
                    GoTo Jump1
                End If

                '検索　始端側、始端の中心、終端間
                For t = 0 To UBound(RCHashiraHaitiArray)
                    '始端の始端Z-1　 （２つ梁があるところの場合）
                    If RCHashiraHaitiArray(t).X = TStartX And
                       RCHashiraHaitiArray(t).Y = TStartY And
                       RCHashiraHaitiArray(t).Z = Z - 1 Then
                        '２場所　ハイチ（中心部の計算）
                        CalcFigure.CalcVertical(RCHashiraHaitiArray(t).CTx, RCHashiraHaitiArray(t).CTy, Lx, Ly, Rx, Ry, CalcX, CalcY)
                        ' The end point is passed first and the start point second here, the
                        ' reverse of the end-side calls below; CalcX and CalcY come from
                        ' CalcVertical on the line just above.
                        CalcFigure.CalcZpoint(Rx, Ry, Rz, Lx, Ly, Lz, CalcX, CalcY, CalcZ)
                        ' The start point is replaced in place, so the end-side searches below
                        ' work from the moved start.
                        Lx = CalcX
                        Ly = CalcY
                        Lz = CalcZ

                        Flag1 = True '中心点t=2のハイチ完了フラグ
                        Exit For

                    End If
                Next
                '見つかっていなければ　始端の始端
                If Flag1 = False Then
                    ' Fallback for the start: a column entry on the same storey Z, using its CB
                    ' coordinates instead of CT.
                    For t = 0 To UBound(RCHashiraHaitiArray)
                        '始端の始端Z(間にスラブがない場合）
                        If RCHashiraHaitiArray(t).X = TStartX And
                           RCHashiraHaitiArray(t).Y = TStartY And
                           RCHashiraHaitiArray(t).Z = Z Then
                            '１場所　ハイチ
                            CalcFigure.CalcVertical(RCHashiraHaitiArray(t).CBx, RCHashiraHaitiArray(t).CBy, Lx, Ly, Rx, Ry, CalcX, CalcY)
                            ' Same argument order as the Z - 1 case above, with the end point
                            ' first.
                            CalcFigure.CalcZpoint(Rx, Ry, Rz, Lx, Ly, Lz, CalcX, CalcY, CalcZ)
                            Lx = CalcX
                            Ly = CalcY
                            Lz = CalcZ

                            Exit For
                        End If
                    Next
                End If
                '終端の終端
                For t = 0 To UBound(RCHashiraHaitiArray)
                    ' The end is searched independently of the start and can match a different
                    ' storey from the start.
                    If RCHashiraHaitiArray(t).X = TEndX And
                       RCHashiraHaitiArray(t).Y = TEndY And
                       RCHashiraHaitiArray(t).Z = Z - 1 Then
                        '２場所　ハイチ（中心部の計算）
                        CalcFigure.CalcVertical(RCHashiraHaitiArray(t).CTx, RCHashiraHaitiArray(t).CTy, Lx, Ly, Rx, Ry, CalcX, CalcY)
                        ' The start point, possibly already moved above, is passed first here.
                        CalcFigure.CalcZpoint(Lx, Ly, Lz, Rx, Ry, Rz, CalcX, CalcY, CalcZ)
                        Rx = CalcX
                        Ry = CalcY
                        Rz = CalcZ

                        Flag2 = True '中心点t=3のハイチ完了フラグ
                        Exit For
                    End If
                Next
                '見つかっていなければ
                If Flag2 = False Then
                    ' Fallback for the end: the same-storey entry and its CB coordinates, tried
                    ' only when no Z - 1 entry matched.
                    For t = 0 To UBound(RCHashiraHaitiArray)
                        If RCHashiraHaitiArray(t).X = TEndX And
                           RCHashiraHaitiArray(t).Y = TEndY And
                           RCHashiraHaitiArray(t).Z = Z Then
                            '１場所　ハイチ
                            CalcFigure.CalcVertical(RCHashiraHaitiArray(t).CBx, RCHashiraHaitiArray(t).CBy, Lx, Ly, Rx, Ry, CalcX, CalcY)
                            CalcFigure.CalcZpoint(Lx, Ly, Lz, Rx, Ry, Rz, CalcX, CalcY, CalcZ)
                            Rx = CalcX
                            Ry = CalcY
                            Rz = CalcZ
                            Exit For
                        End If
                    Next
                End If
            End If

        End If
Jump1:
        ' Default segments: Danmen(1) is uniform at the centre size with zero length, Danmen(2)
        ' runs from the left size to the centre over LLL, and Danmen(3) runs from the centre to
        ' the right size over RLL. All three start hidden, and the caller must pass an array that
        ' has indices 1 to 3.
        Danmen(1).LBB = SIRCADdata.RGS.CBB
        Danmen(1).LDD = SIRCADdata.RGS.CDD
        Danmen(1).RBB = SIRCADdata.RGS.CBB
        Danmen(1).RDD = SIRCADdata.RGS.CDD
        Danmen(1).Length = 0.0
        Danmen(1).Visible = False
        Danmen(2).LBB = SIRCADdata.RGS.LBB
        Danmen(2).LDD = SIRCADdata.RGS.LDD
        Danmen(2).RBB = SIRCADdata.RGS.CBB
        Danmen(2).RDD = SIRCADdata.RGS.CDD
        Danmen(2).Length = SIRCADdata.RGS.LLL
        Danmen(2).Visible = False
        Danmen(3).LBB = SIRCADdata.RGS.CBB
        Danmen(3).LDD = SIRCADdata.RGS.CDD
        Danmen(3).RBB = SIRCADdata.RGS.RBB
        Danmen(3).RDD = SIRCADdata.RGS.RDD
        Danmen(3).Length = SIRCADdata.RGS.RLL
        Danmen(3).Visible = False

        '面数の取り出し
        DanmCnt = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        ' KatamotiFlag changes only for a figure whose LeftFlag is 1 or 2, so the last such figure
        ' decides the value.
        KatamotiFlag = "0"
        '面数分の図形件数
        For FigN = 1 To DanmCnt
            ' PointFlag is read as four decimal digits. For example, 1302 gives LeftFlag 1,
            ' CenterFlag 3, RightFlag 0 and KataType 2. RightFlag is decoded but never used in
            ' this method.
            TY = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(FigN).PointFlag        ' YY&"000"
            '計算用
            LeftFlag = TY \ 1000
            CenterFlag = (TY \ 100) Mod 10
            RightFlag = (TY \ 10) Mod 10
            KataType = TY Mod 10

            If (KobetuFlag = True) Then
                '個別梁伏図で出力する場合
                CenterFlag = KataType
                If KataType = 2 Then CenterFlag = 1
                If KataType = 1 Then CenterFlag = 2
            End If

            '片持カテゴリ情報設定処理
            If LeftFlag = 1 Then
                KatamotiFlag = "+"
            ElseIf LeftFlag = 2 Then
                KatamotiFlag = "-"
                If CenterFlag = 2 Then CenterFlag = 3  '表示を伸ばし側にする
            End If

            '梁レコード件数が１件　（片持ち処理）
            If LeftFlag > 0 And SIRCADdata.PolygonArrayNew(PolyRec).SolidNum = 1 Then
                'スタンス情報をセットした時は　強制的に、スタンス情報を使用する
                CenterFlag = 2
            End If

            ' CenterFlag indexes Danmen directly, so Danmen needs an element at that index. Any
            ' decoded digit 0 to 9 is possible here.
            Danmen(CenterFlag).Visible = True

            ' Only segments 2 and 3 take an offset, from the left and right values of RGH; segment
            ' 1 keeps whatever Yori it already had.
            Select Case CenterFlag
                Case 2
                    Danmen(CenterFlag).Yori = SIRCADdata.RGH.LSUIHEI
                Case 3
                    Danmen(CenterFlag).Yori = SIRCADdata.RGH.RSUIHEI
            End Select

            '外内大
            Select Case KataType
                ' KataType 1 makes the chosen segment a left-to-centre taper, 2 makes it uniform
                ' at the centre size, and 3 a centre-to-right taper. Any other value leaves the
                ' sizes set at Jump1.
                Case 1
                    Danmen(CenterFlag).LBB = SIRCADdata.RGS.LBB
                    Danmen(CenterFlag).LDD = SIRCADdata.RGS.LDD
                    Danmen(CenterFlag).RBB = SIRCADdata.RGS.CBB
                    Danmen(CenterFlag).RDD = SIRCADdata.RGS.CDD

                Case 2
                    '単位距離で取得
                    Danmen(CenterFlag).LBB = SIRCADdata.RGS.CBB
                    Danmen(CenterFlag).LDD = SIRCADdata.RGS.CDD
                    Danmen(CenterFlag).RBB = SIRCADdata.RGS.CBB
                    Danmen(CenterFlag).RDD = SIRCADdata.RGS.CDD

                Case 3
                    Danmen(CenterFlag).LBB = SIRCADdata.RGS.CBB
                    Danmen(CenterFlag).LDD = SIRCADdata.RGS.CDD
                    Danmen(CenterFlag).RBB = SIRCADdata.RGS.RBB
                    Danmen(CenterFlag).RDD = SIRCADdata.RGS.RDD

            End Select

        Next FigN

        '会所の設定
        If SIRCADdata.RGS.CBB = SIRCADdata.RGS.LBB And
            SIRCADdata.RGS.CBB = SIRCADdata.RGS.RBB Then
            ' When the left, centre and right sizes are all equal, the girder counts as uniform.
            ' The cantilever flag is cleared and only Danmen(1) is shown, whatever the loop
            ' decided.
            If SIRCADdata.RGS.CDD = SIRCADdata.RGS.LDD And
                SIRCADdata.RGS.CDD = SIRCADdata.RGS.RDD Then
                KatamotiFlag = "0"  '片持ち梁のチェック
                Danmen(1).Visible = True    '片持ちテスト
                Danmen(2).Visible = False
                Danmen(3).Visible = False
            End If
        End If

        ' For type "L" without a cantilever, Danmen(2) takes over Danmen(1)'s current sizes, which
        ' the loop may have changed when CenterFlag was 1. Danmen(1) is then reset to the uniform
        ' centre size.
        If SIRCADdata.RGS.Type = "L" And KatamotiFlag = "0" Then
            Danmen(2).LBB = Danmen(1).LBB
            Danmen(2).LDD = Danmen(1).LDD
            Danmen(2).RBB = Danmen(1).RBB
            Danmen(2).RDD = Danmen(1).RDD
            Danmen(1).LBB = SIRCADdata.RGS.CBB
            Danmen(1).LDD = SIRCADdata.RGS.CDD
            Danmen(1).RBB = SIRCADdata.RGS.CBB
            Danmen(1).RDD = SIRCADdata.RGS.CDD
        End If

        ' This parses as (type "E" And cantilever) AndAlso (LLL = 0 And RLL = 0). A cantilever of
        ' that type with no haunch lengths becomes a single visible uniform segment.
        If SIRCADdata.RGS.Type = "E" And KatamotiFlag <> "0" AndAlso
            SIRCADdata.RGS.LLL = 0.0 And SIRCADdata.RGS.RLL = 0.0 Then
            Danmen(1).LBB = SIRCADdata.RGS.CBB
            Danmen(1).LDD = SIRCADdata.RGS.CDD
            Danmen(1).RBB = SIRCADdata.RGS.CBB
            Danmen(1).RDD = SIRCADdata.RGS.CDD
            Danmen(1).Visible = True
            Danmen(2).Visible = False
            Danmen(3).Visible = False
        End If

        ' HariL is the 3D distance between the ends after any column snapping above.
        HariL = Math.Sqrt((Lx - Rx) * (Lx - Rx) + (Ly - Ry) * (Ly - Ry) + (Lz - Rz) * (Lz - Rz))
        ' Missing haunch lengths default to a quarter of the span each, unless DELNG is nonzero or
        ' the type is "A". For example, HariL 8000 gives 2000 and 2000. These writes change the
        ' shared RGS.
        If SIRCADdata.RGH.DELNG = 0 And SIRCADdata.RGS.Type <> "A" Then
            If SIRCADdata.RGS.LLL = 0.0 Then SIRCADdata.RGS.LLL = HariL / 4.0
            If SIRCADdata.RGS.RLL = 0.0 Then SIRCADdata.RGS.RLL = HariL / 4.0
        End If
        ' When the two haunches together reach or exceed the span (1e-5 tolerance), the span is
        ' split in their ratio and 100 is taken from each part. For example, HariL 6000, LLL 4000
        ' and RLL 2000 give LLL 3900 and RLL 1900. Quarter defaults never trigger this, since they
        ' sum to half the span.
        If SIRCADdata.RGH.DELNG = 0 And SIRCADdata.RGS.LLL > 0.0 And SIRCADdata.RGS.RLL > 0.0 _
         And SIRCADdata.RGS.LLL + SIRCADdata.RGS.RLL - HariL > -0.00001 Then
            'ALCを設けている場合
            LLL = HariL * SIRCADdata.RGS.LLL / (SIRCADdata.RGS.LLL + SIRCADdata.RGS.RLL)
            ' Danmen(2).Length and Danmen(3).Length were copied at Jump1 and keep the earlier
            ' values unless the one-stage block below assigns them again.
            SIRCADdata.RGS.LLL = LLL - 100
            SIRCADdata.RGS.RLL = HariL - LLL - 100
        End If

        '始端位置(X) 位置はＲＣ梁の始末位置
        BasX1 = SIRCADdata.RGH.STX
        '始端位置(Y)
        BasY1 = SIRCADdata.RGH.STY
        '始端位置(Z)
        BasZ = ZZ
        '終端位置(X)
        BasX2 = SIRCADdata.RGH.ENX
        '終端位置(Y)
        BasY2 = SIRCADdata.RGH.ENY
        '終端位置(Z)
        BasZ = ZZ

        ' The direction comes only from the grid indices: an equal start and end X means the
        ' girder runs along Y (dir 1), otherwise along X (dir 0).
        dir = 0

        '小梁は無い
        Va_haiti = False
        ' Va_haiti2 is set when a girder continues beyond the start side, and Va_haiti when one
        ' continues beyond the end side. A neighbour slot in RGhai whose STX, STY, ENX and ENY are
        ' all zero counts as no girder.
        Va_haiti2 = False

        '梁の配置方向(X方向）
        If BasX1 = BasX2 Then
            'Y方向
            dir = 1
        Else
            'X方向
            dir = 0
        End If

        ' Only one-stage girders (type "O" or "3") with no cantilever are classified. For any
        ' other girder, strOCI stays empty and RGS sizes are not rewritten.
        If (KatamotiFlag = "0" And SIRCADdata.RGS.Type = "O") Or _
           (KatamotiFlag = "0" And SIRCADdata.RGS.Type = "3") Then
            '一段梁の時

            If dir = 1 Then
                'Y方向
                If BasY2 = SIRCADdata.Nspy + 1 Then
                    ' The end lies on the last Y grid line (Nspy + 1), so only the slot before the
                    ' start (BasY1 - 1) is checked, and only Va_haiti2 can become True.
                    If SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti = False
                        Va_haiti2 = False
                    Else
                        '露出です
                        Va_haiti = False
                        Va_haiti2 = True
                    End If
                ElseIf BasY1 = 1 Then
                    If SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti = False
                        Va_haiti2 = False
                    Else
                        '露出です
                        Va_haiti = True
                        Va_haiti2 = False
                    End If
                Else
                    ' Interior girder: the slot before the start and the slot at the end index are
                    ' checked separately.
                    If SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX1, BasY1 - 1, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti2 = False
                    Else
                        '露出です
                        Va_haiti2 = True
                    End If
                    If SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY2, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti = False
                    Else
                        '露出です
                        Va_haiti = True
                    End If
                End If
                ' The flags select the code. Both ends continuing gives "ICI", only the start
                ' "ICO", only the end "OCI", and neither "OCO". A continuing end takes the
                ' right-side size and RLL, and a free end takes the left-side size and LLL.
                If Va_haiti2 = True And Va_haiti = True Then
                    strOCI = "ICI"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.RBB
                    Danmen(2).LDD = SIRCADdata.RGS.RDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.RBB
                    Danmen(3).RDD = SIRCADdata.RGS.RDD
                    ' These lengths use LLL and RLL after the defaulting and scaling above.
                    Danmen(2).Length = SIRCADdata.RGS.RLL
                    Danmen(3).Length = SIRCADdata.RGS.RLL
                ElseIf Va_haiti2 = True And Va_haiti = False Then
                    strOCI = "ICO"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.RBB
                    Danmen(2).LDD = SIRCADdata.RGS.RDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.LBB
                    Danmen(3).RDD = SIRCADdata.RGS.LDD
                    Danmen(2).Length = SIRCADdata.RGS.RLL
                    Danmen(3).Length = SIRCADdata.RGS.LLL
                ElseIf Va_haiti2 = False And Va_haiti = True Then
                    strOCI = "OCI"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.LBB
                    Danmen(2).LDD = SIRCADdata.RGS.LDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.RBB
                    Danmen(3).RDD = SIRCADdata.RGS.RDD
                    Danmen(2).Length = SIRCADdata.RGS.LLL
                    Danmen(3).Length = SIRCADdata.RGS.RLL
                ElseIf Va_haiti2 = False And Va_haiti = False Then
                    strOCI = "OCO"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.LBB
                    Danmen(2).LDD = SIRCADdata.RGS.LDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.LBB
                    Danmen(3).RDD = SIRCADdata.RGS.LDD
                    Danmen(2).Length = SIRCADdata.RGS.LLL
                    Danmen(3).Length = SIRCADdata.RGS.LLL
                End If

            Else
                'X方向
                If BasX1 = 1 Then
                    If SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti = False
                        Va_haiti2 = False
                    Else
                        '露出です
                        Va_haiti = True
                        Va_haiti2 = False
                    End If
                ElseIf BasX2 = SIRCADdata.Nspx + 1 Then
                    If SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti = False
                        Va_haiti2 = False
                    Else
                        '露出です
                        Va_haiti = False
                        Va_haiti2 = True
                    End If
                Else
                    ' Interior X girder: both neighbour slots are checked.
                    If SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX2, BasY1, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti = False
                    Else
                        '露出です
                        Va_haiti = True
                    End If
                    If SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).STX = 0.0 And _
                       SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).STY = 0.0 And _
                       SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).ENX = 0.0 And _
                       SIRCADdata.RGhai(BasX1 - 1, BasY1, ZZ, dir).ENY = 0.0 Then
                        '末端です
                        Va_haiti2 = False
                    Else
                        '露出です
                        Va_haiti2 = True
                    End If
                End If
                ' Same classification and section choice as for the Y direction.
                If Va_haiti2 = True And Va_haiti = True Then
                    strOCI = "ICI"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.RBB
                    Danmen(2).LDD = SIRCADdata.RGS.RDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.RBB
                    Danmen(3).RDD = SIRCADdata.RGS.RDD
                    Danmen(2).Length = SIRCADdata.RGS.RLL
                    Danmen(3).Length = SIRCADdata.RGS.RLL
                ElseIf Va_haiti2 = True And Va_haiti = False Then
                    strOCI = "ICO"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.RBB
                    Danmen(2).LDD = SIRCADdata.RGS.RDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.LBB
                    Danmen(3).RDD = SIRCADdata.RGS.LDD
                    Danmen(2).Length = SIRCADdata.RGS.RLL
                    Danmen(3).Length = SIRCADdata.RGS.LLL
                ElseIf Va_haiti2 = False And Va_haiti = True Then
                    strOCI = "OCI"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.LBB
                    Danmen(2).LDD = SIRCADdata.RGS.LDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.RBB
                    Danmen(3).RDD = SIRCADdata.RGS.RDD
                    Danmen(2).Length = SIRCADdata.RGS.LLL
                    Danmen(3).Length = SIRCADdata.RGS.RLL
                ElseIf Va_haiti2 = False And Va_haiti = False Then
                    strOCI = "OCO"
                    '始端のリセット
                    Danmen(2).LBB = SIRCADdata.RGS.LBB
                    Danmen(2).LDD = SIRCADdata.RGS.LDD
                    Danmen(2).RBB = SIRCADdata.RGS.CBB
                    Danmen(2).RDD = SIRCADdata.RGS.CDD
                    Danmen(3).LBB = SIRCADdata.RGS.CBB
                    Danmen(3).LDD = SIRCADdata.RGS.CDD
                    Danmen(3).RBB = SIRCADdata.RGS.LBB
                    Danmen(3).RDD = SIRCADdata.RGS.LDD
                    Danmen(2).Length = SIRCADdata.RGS.LLL
                    Danmen(3).Length = SIRCADdata.RGS.LLL
                End If

            End If
            ' Writes the chosen segments back into the shared RGS, so LBB, LDD and LLL now
            ' describe the start side, and RBB, RDD and RLL the end side. CBB and CDD are written
            ' three times, so only the last write, from Danmen(3).LBB and LDD, remains. Every
            ' branch above set those to the centre size.
            SIRCADdata.RGS.CBB = Danmen(1).LBB
            SIRCADdata.RGS.CDD = Danmen(1).LDD
            SIRCADdata.RGS.CBB = Danmen(1).RBB
            SIRCADdata.RGS.CDD = Danmen(1).RDD
            Danmen(1).Length = 0.0
            SIRCADdata.RGS.LBB = Danmen(2).LBB
            SIRCADdata.RGS.LDD = Danmen(2).LDD
            SIRCADdata.RGS.CBB = Danmen(2).RBB
            SIRCADdata.RGS.CDD = Danmen(2).RDD
            ' The start haunch length becomes Danmen(2).Length, which is RLL for a continuing
            ' start and LLL for a free one.
            SIRCADdata.RGS.LLL = Danmen(2).Length
            SIRCADdata.RGS.CBB = Danmen(3).LBB
            SIRCADdata.RGS.CDD = Danmen(3).LDD
            SIRCADdata.RGS.RBB = Danmen(3).RBB
            SIRCADdata.RGS.RDD = Danmen(3).RDD
            ' RLL becomes Danmen(3).Length, which in the "ICO" and "OCO" cases is the former LLL.
            SIRCADdata.RGS.RLL = Danmen(3).Length

        End If

    End Sub
#End Region

End Class
End Namespace
