' Turns one steel girder polygon record from the SIRCAD data into a section entry for the Excel
' output. MakeSHari reads the record, picks the placement and section tables by file name, fixes
' the channel direction and profile name, and files the section by floor and mark and by grid
' span. The helpers share state through the SIRCADdata fields SGH, SGJ, SGS, RGH, RGF and RGS.
' SetSGhaiData and SetRGhaiData load a neighbouring span's placement data, and SetSGstaData and
' SetRGstaData then find that span's section by its mark. CheckSGOutIn uses these helpers to probe
' the spans on either side, then restores the original fields and rewrites the left and right end
' section data. Because the helpers overwrite the shared fields, a caller must save what it still
' needs before calling them, as CheckSGOutIn does.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Color

Imports ClassLibrary1
Imports System.Math
Imports C1.C1Excel
Imports ShapeStructure
Imports System.Collections.Generic


Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 鉄骨外風梁を作成する
    ''' </summary>
    Private Function MakeSHari(ByRef PolyRec As Integer) As Boolean
        ' Starts as False, so every early exit reports that no entry was made. Only the full path
        ' to the end sets True.
        MakeSHari = False
        Dim St As String = ""
        Dim X1, X2, Y1, Y2, Z1, Z2 As Double
        Dim Buzai1, Buzai2 As Double
        Dim FgName As String
        Dim FgID As Integer
        Dim Hazai As String
        Dim HaiRec, StartX As Integer
        Dim LineID As Integer
        Dim SakuzuFlag As Long

        Dim SolidNum As Integer
        Dim StaFile As String
        Dim StaRec As Integer

        Dim KeyX, KeyY, KeyZ, KeyHo, KeyNo As Integer

        'クライアントデータ配列より該当番号（PolyRec）のデータを取得
        'ラインID
        LineID = SIRCADdata.PolygonArrayNew(PolyRec).LineID
        ' SolidNum, SakuzuFlag, Buzai1, Buzai2, FgID and the core end points are read here, but
        ' this method's own steps below do not use them.
        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum '立体のみの要素の場合は０　立体要素の場合は立体の種類により０でない値が入る
        '作図フラグ
        SakuzuFlag = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag

        'ハイのデータ（SIRCADからダウンロードしたハイのデータ)
        'ハイの構成ファイル名
        Hazai = SIRCADdata.PolygonArrayNew(PolyRec).HaiFile
        'ハイレコード
        HaiRec = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec

        'STAのデータ（SIRCADからダウンロードした２次元断面データ)
        'STAの定義されているファイル
        StaFile = SIRCADdata.PolygonArrayNew(PolyRec).StaFile
        'STAのレコード
        StaRec = SIRCADdata.PolygonArrayNew(PolyRec).StaRec

        '部材1
        Buzai1 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai1
        '符号ID
        FgID = SIRCADdata.PolygonArrayNew(PolyRec).FgoID
        '符号名
        FgName = SIRCADdata.PolygonArrayNew(PolyRec).FgoName
        '部材2
        Buzai2 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai2

        '芯の始点
        X1 = SIRCADdata.PolygonArrayNew(PolyRec).SinSx
        Y1 = SIRCADdata.PolygonArrayNew(PolyRec).SinSy
        Z1 = SIRCADdata.PolygonArrayNew(PolyRec).SinSz
        '芯の終点
        X2 = SIRCADdata.PolygonArrayNew(PolyRec).SinEx
        Y2 = SIRCADdata.PolygonArrayNew(PolyRec).SinEy
        Z2 = SIRCADdata.PolygonArrayNew(PolyRec).SinEz

        ' The keys start at 0, so any key the chosen lookup does not fill stays 0. KeyHo is passed
        ' only on the SGGHAI branch, so on the other branch it stays 0 unless something else sets
        ' it, and that 0 drives the channel direction and Hoko later.
        KeyX = 0
        KeyY = 0
        KeyZ = 0
        KeyHo = 0
        KeyNo = 0

        'ハイデータの取得
        'SGG＊＊＊？
        If Hazai = "SGGHAI" Then
            '大梁＊＊＊。G
            ScadTool.AGhiRec(HaiRec, KeyX, KeyY, KeyZ, KeyHo)
            ' SGH and SGJ are both taken from the same four-key cell, so the placement and joint
            ' data describe the same span.
            SIRCADdata.SGH = SIRCADdata.SGhai(KeyX, KeyY, KeyZ, KeyHo)
            SIRCADdata.SGJ = SIRCADdata.SGjoi(KeyX, KeyY, KeyZ, KeyHo)


        Else    'それ以外＊＊？
            '小梁？
            ScadTool.AIndNodeTN(Hazai, HaiRec, KeyZ, KeyNo)
            ' On this branch only the mark, the grid start and end indices and the two level
            ' values are copied into SGH. Its other fields keep whatever an earlier call left
            ' there, and SGJ is not reassigned, so the joint checks below read the previous SGJ.
            SIRCADdata.GGTH = SIRCADdata.GGThai(KeyZ, KeyNo)   '通り芯のハイのデータ外力計算の結果が入っている

            SIRCADdata.SGH.FUGO = SIRCADdata.GGTH.Fugo
            SIRCADdata.SGH.STX = SIRCADdata.GGTH.STX
            SIRCADdata.SGH.STY = SIRCADdata.GGTH.STY
            SIRCADdata.SGH.ENX = SIRCADdata.GGTH.ENX
            SIRCADdata.SGH.ENY = SIRCADdata.GGTH.ENY
            SIRCADdata.SGH.LSUIHEI = SIRCADdata.GGTH.LSUIHEI
            SIRCADdata.SGH.RSUIHEI = SIRCADdata.GGTH.RSUIHEI
        End If

        'ジョイントデータのチェック　元は８！
        StartX = 1   'こうなる！！！！！！！！！！！！！！
        ' Each end flagged "1" in the joint data adds one, so StartX is 1, 2 or 3. For example,
        ' JOLF = "1" and JORF = "1" gives 3.
        If SIRCADdata.SGJ.JOLF = "1" Then StartX = StartX + 1
        If SIRCADdata.SGJ.JORF = "1" Then StartX = StartX + 1

        '2次元データの取得
        '通り芯
        If MyboxLib.NoSpc(StaFile) = "SGGSTA" Then
            SIRCADdata.SGS = SIRCADdata.SGGsta(StaRec)
            Commons.BuzaiFlag = "GGG"
            '通り芯でない
        ElseIf MyboxLib.NoSpc(StaFile) = "SCGSTA" Then
            SIRCADdata.SGS = SIRCADdata.SCGsta(StaRec)
            Commons.BuzaiFlag = "CGG"
        Else
            Exit Function
        End If
        '階名
        St = SIRCADdata.Tnam.Z(KeyZ)
        ExcelData.AddFloor_Dictionary_Kai(St, KeyZ)

        'コンクリート強度
        For ad As Integer = 1 To UBound(SIRCADdata.MaterialArray_Conc, 1)
            If SIRCADdata.MaterialArray_Conc(ad).PolyRec = PolyRec Then
                SIRCADdata.SGS.FC = "Fc" & CStr(SIRCADdata.MaterialArray_Conc(ad).ConcFC)
                Exit For
            End If
        Next


        Dim Type As ScadPolyStructure.TekkotsuShape = ScadPolyStructure.TekkotsuShape.NoType
        Dim ProType As String = SIRCADdata.SGS.CTP
        ' A "C" section is narrowed to "CL" or "CR" from KeyHo and Osae, and the rule flips with
        ' direction. KeyHo = 1 with Osae "R" gives "CL", while KeyHo = 0 with Osae "R" gives "CR".
        ' Any other profile code passes through unchanged.
        If (ProType = "C") Then
            If (KeyHo = 1) Then
                If SIRCADdata.SGH.Osae = "R" Then
                    ProType = "CL"
                Else
                    ProType = "CR"
                End If
            Else
                If SIRCADdata.SGH.Osae = "R" Then
                    ProType = "CR"
                Else
                    ProType = "CL"
                End If
            End If
        End If

        ' The shape type must be set before the profile name is built, because the name builder
        ' receives it as its last argument.
        Type = GetSType_Girder(ProType)

        'プロファイル名
        SIRCADdata.SGS.ProfileName = GetProfileName_Girder(SIRCADdata.SGS.CHH, _
                                        SIRCADdata.SGS.CBB, _
                                          SIRCADdata.SGS.CTW, _
                                              SIRCADdata.SGS.CTF, _
                                                 False, _
                                                      Type)
        '方向
        SIRCADdata.SGS.Hoko = KeyHo
        '梁かどうか
        SIRCADdata.SGS.IsBeam = False


        ' Entries are keyed first by floor name and then by mark. The first section stored for a
        ' floor and mark wins, and later records with the same pair are skipped without updating
        ' it.
        If ExcelData.SS3Datas_Girder_S.ContainsKey(St) Then
            If ExcelData.SS3Datas_Girder_S(St).ContainsKey(FgName) Then

            Else
                ExcelData.SS3Datas_Girder_S(St).Add(FgName, SIRCADdata.SGS)

            End If
        Else
            ' The first record for a new floor creates that floor's inner dictionary holding just
            ' this mark.
            Dim dic As New Dictionary(Of String, ScadSTAStructure.SGxSTA)
            dic.Add(FgName, SIRCADdata.SGS)

            ExcelData.SS3Datas_Girder_S.Add(St, dic)
        End If

        '小梁じゃない
        If Not MyboxLib.NoSpc(StaFile) = "SCGSTA" Then

            '通り芯
            If ExcelData.SS3Datas_Girder_Grid.ContainsKey(String.Format("{0}-{1}-{2}-{3}-{4}", St, SIRCADdata.Tnam.X(SIRCADdata.SGH.STX), SIRCADdata.Tnam.X(SIRCADdata.SGH.ENX), _
                                          SIRCADdata.Tnam.Y(SIRCADdata.SGH.STY), SIRCADdata.Tnam.Y(SIRCADdata.SGH.ENY))) = False Then
                ' The key joins the floor name and the grid names of the start X, end X, start Y
                ' and end Y indices with hyphens. The first mark stored for a span is kept.
                ExcelData.SS3Datas_Girder_Grid.Add(String.Format("{0}-{1}-{2}-{3}-{4}", St, SIRCADdata.Tnam.X(SIRCADdata.SGH.STX), SIRCADdata.Tnam.X(SIRCADdata.SGH.ENX), _
                                          SIRCADdata.Tnam.Y(SIRCADdata.SGH.STY), SIRCADdata.Tnam.Y(SIRCADdata.SGH.ENY)), FgName)
            End If
        End If


        MakeSHari = True

    End Function

    '*********************************************************************************************************************************
    'セットされているハイのデータを変数にセット
    '　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　2010/09/11　ADD START
    '*********************************************************************************************************************************
    Private Sub SetSGhaiData(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal h As Integer)

        ' Both fields are reset to the 0 cell first, so every early exit below leaves SGH and SGJ
        ' holding the 0 entry instead of a stale neighbour.
        SIRCADdata.SGH = SIRCADdata.SGhai(0, 0, 0, 0)
        SIRCADdata.SGJ = SIRCADdata.SGjoi(0, 0, 0, 0)

        ' For direction 0, x may be 0 but y must be at least 1. For direction 1, it is the other
        ' way round. Both upper bounds are span count + 1, so with Nspx = 4, x may go up to 5. Any
        ' other h skips the x and y checks, and only z is tested.
        If h = 0 Then
            If x < 0 Then Exit Sub
            If SIRCADdata.Nspx + 1 < x Then Exit Sub
            If y < 1 Then Exit Sub
            If SIRCADdata.Nspy + 1 < y Then Exit Sub
        End If

        If h = 1 Then
            If x < 1 Then Exit Sub
            If SIRCADdata.Nspx + 1 < x Then Exit Sub
            If y < 0 Then Exit Sub
            If SIRCADdata.Nspy + 1 < y Then Exit Sub
        End If

        If z < 1 Then Exit Sub
        If SIRCADdata.Nspz + 1 < z Then Exit Sub

        SIRCADdata.SGH = SIRCADdata.SGhai(x, y, z, h)
        SIRCADdata.SGJ = SIRCADdata.SGjoi(x, y, z, h)
    End Sub
    '*********************************************************************************************************************************
    'ハイデータのFGOに対応するSTA番号を写像したSTAデータを返す
    '　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　2010/09/11　ADD START
    '*********************************************************************************************************************************
    Private Function SetSGstaData(ByVal z As Integer, ByVal Fgo As String) As Integer
        ' A return value of 0 means no section was found, and SGS is then left at the 0 record of
        ' SGGsta.
        SetSGstaData = 0
        SIRCADdata.SGS = SIRCADdata.SGGsta(0)

        ' DELNG selects the table: 0 searches the SGG pointer table, and any other value searches
        ' the SCG table. Within a table, the first column whose mark matches and whose record for
        ' floor z is nonzero supplies the record number.
        If SIRCADdata.SGH.DELNG = 0 Then
            For j As Integer = 1 To SIRCADdata.SGGpoi.Rec.GetLongLength(1)
                If SIRCADdata.SGGpoi.Fugo(j) = Fgo Then
                    If SIRCADdata.SGGpoi.Rec(z, j) = 0 Then Continue For
                    SetSGstaData = SIRCADdata.SGGpoi.Rec(z, j)
                    SIRCADdata.SGS = SIRCADdata.SGGsta(SetSGstaData)
                    Exit For
                End If
            Next
        Else
            For j As Integer = 1 To SIRCADdata.SCGpoi.Rec.GetLongLength(1)
                If SIRCADdata.SCGpoi.Fugo(j) = Fgo Then
                    If SIRCADdata.SCGpoi.Rec(z, j) = 0 Then Continue For
                    SetSGstaData = SIRCADdata.SCGpoi.Rec(z, j)
                    SIRCADdata.SGS = SIRCADdata.SCGsta(SetSGstaData)
                    Exit For
                End If
            Next
        End If
    End Function
    '*********************************************************************************************************************************
    'セットされているハイのデータを変数にセット
    '　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　2010/09/11　ADD START
    '*********************************************************************************************************************************
    Private Sub SetRGhaiData(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal h As Integer)

        ' The 0 cell of RGhai replaces RGH on the next line, so the FUGO reset is overwritten at
        ' once. Either way, an early exit leaves the 0 entries in RGH and RGF.
        SIRCADdata.RGH.FUGO = ""
        SIRCADdata.RGH = SIRCADdata.RGhai(0, 0, 0, 0)
        SIRCADdata.RGF = SIRCADdata.RGfks(0, 0, 0, 0)

        ' These range checks match SetSGhaiData: for direction 0, x ≥ 0 and y ≥ 1; for direction
        ' 1, x ≥ 1 and y ≥ 0; z runs from 1 to Nspz + 1.
        If h = 0 Then
            If x < 0 Then Exit Sub
            If SIRCADdata.Nspx + 1 < x Then Exit Sub
            If y < 1 Then Exit Sub
            If SIRCADdata.Nspy + 1 < y Then Exit Sub
        End If

        If h = 1 Then
            If x < 1 Then Exit Sub
            If SIRCADdata.Nspx + 1 < x Then Exit Sub
            If y < 0 Then Exit Sub
            If SIRCADdata.Nspy + 1 < y Then Exit Sub
        End If

        If z < 1 Then Exit Sub
        If SIRCADdata.Nspz + 1 < z Then Exit Sub

        SIRCADdata.RGH = SIRCADdata.RGhai(x, y, z, h)
        SIRCADdata.RGF = SIRCADdata.RGfks(x, y, z, h)
    End Sub
    '*********************************************************************************************************************************
    'ハイデータのFGOに対応するSTA番号を写像したSTAデータを返す
    '　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　2010/09/11　ADD START
    '*********************************************************************************************************************************
    Private Function SetRGstaData(ByVal z As Integer, ByVal Fgo As String) As Integer
        ' A return value of 0 means neither table in the chosen pair had a usable record, and RGS
        ' is then left at GGGsta(0).
        SetRGstaData = 0
        SIRCADdata.RGS = SIRCADdata.GGGsta(0)

        If SIRCADdata.RGH.DELNG = 0 Then '大梁柱
            '＊＊＊図符なし梁 FGGSTA　を検索
            For j As Integer = 1 To SIRCADdata.FGGpoi.Rec.GetLongLength(1)
                If SIRCADdata.FGGpoi.Fugo(j) = Fgo Then
                    If SIRCADdata.FGGpoi.Rec(z, j) = 0 Then Continue For
                    SetRGstaData = SIRCADdata.FGGpoi.Rec(z, j)
                    SIRCADdata.RGS = SIRCADdata.FGGsta(SetRGstaData)
                    Exit For
                End If
            Next

            ' The GGG table is searched only when the FGG search found nothing, so an FGG match
            ' always takes priority.
            If SetRGstaData = 0 Then
                '鉄骨図符なし梁　GGGSTA を探す
                For j As Integer = 1 To SIRCADdata.GGGpoi.Rec.GetLongLength(1)
                    If SIRCADdata.GGGpoi.Fugo(j) = Fgo Then
                        If SIRCADdata.GGGpoi.Rec(z, j) = 0 Then Continue For
                        SetRGstaData = SIRCADdata.GGGpoi.Rec(z, j)
                        SIRCADdata.RGS = SIRCADdata.GGGsta(SetRGstaData)
                        Exit For
                    End If
                Next
            End If


        Else                '小梁？

            '＊＊＊図符なし梁 CFGSTA　を検索
            For j As Integer = 1 To SIRCADdata.CFGpoi.Rec.GetLongLength(1)
                If SIRCADdata.CFGpoi.Fugo(j) = Fgo Then
                    ' This search reads row 1 of the CFG pointer table rather than row z, while
                    ' the CGG fallback below uses row z.
                    If SIRCADdata.CFGpoi.Rec(1, j) = 0 Then Continue For
                    SetRGstaData = SIRCADdata.CFGpoi.Rec(1, j)
                    SIRCADdata.RGS = SIRCADdata.CFGsta(SetRGstaData)
                    Exit For
                End If
            Next

            ' When the CFG table gives no record, the CGG table is tried with the same first-match
            ' rule.
            If SetRGstaData = 0 Then
                '鉄骨図符なし梁　CGGSTA を探す
                For j As Integer = 1 To SIRCADdata.CGGpoi.Rec.GetLongLength(1)
                    If SIRCADdata.CGGpoi.Fugo(j) = Fgo Then
                        If SIRCADdata.CGGpoi.Rec(z, j) = 0 Then Continue For
                        SetRGstaData = SIRCADdata.CGGpoi.Rec(z, j)
                        SIRCADdata.RGS = SIRCADdata.CGGsta(SetRGstaData)
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    '*********************************************************************************************************************************
    '外側か内側かの判定
    '　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　2010/09/11　ADD START
    '*********************************************************************************************************************************
    Private Sub CheckSGOutIn(ByVal z As Integer, ByVal Ho As Integer)

        '大梁柱は縦に-2して、小梁柱は横に-2して、同じ高さの大梁鉄骨があるか？

        '大梁鉄骨が検索された時

        ' JOLL JORL <= 0d      梁の端部が接続部よりも下に延びないと駄目である
        ' → 内側の梁

        Dim iRet As Integer
        Dim Se1 As ScadSTAStructure.SGxSTA
        Dim Sha1 As ScadHAIStructure.SGxHAITI
        Dim Sj1 As ScadHAIStructure.SGxJOINT
        Dim Se2 As ScadSTAStructure.RGxSTA
        Dim Sha2 As ScadHAIStructure.RGxHAITI
        Dim FK2 As ScadHAIStructure.RGxFUKASHI

        Se1 = New ScadSTAStructure.SGxSTA
        Sha1 = New ScadHAIStructure.SGxHAITI
        Sj1 = New ScadHAIStructure.SGxJOINT

        Se2 = New ScadSTAStructure.RGxSTA
        Sha2 = New ScadHAIStructure.RGxHAITI
        FK2 = New ScadHAIStructure.RGxFUKASHI

        ' The current section, placement, joint and neighbour fields are kept here because the
        ' neighbour probes below overwrite all six shared fields. They are written back before the
        ' final decision.
        Se1 = SIRCADdata.SGS
        Sha1 = SIRCADdata.SGH
        Sj1 = SIRCADdata.SGJ
        Se2 = SIRCADdata.RGS
        Sha2 = SIRCADdata.RGH
        FK2 = SIRCADdata.RGF

        iRet = 0

        '繰り返し
        Dim flg As Boolean

        Dim Bbu, Bcu As Boolean


        flg = True

        Bbu = False
        Bcu = False

        ' The loop body always runs at most once, because flg is cleared at its end. The Exit Do
        ' lines act as early leaves from that single pass.
        Do While flg

            If SIRCADdata.SGS.Type = "O" Then

                ' A nonzero DELNG on the girder itself ends the probe with both flags still False,
                ' so only the joint-length rule below can set them. The iRet set here is cleared
                ' again after the loop.
                If SIRCADdata.SGH.DELNG > 0 Then   '左端
                    iRet = 1
                    Exit Do
                ElseIf SIRCADdata.SGH.DELNG < 0 Then
                    Exit Do
                End If
                Dim sx, sy, ex, ey As Integer
                sx = SIRCADdata.SGH.STX : sy = SIRCADdata.SGH.STY
                Bbu = False
                ex = SIRCADdata.SGH.ENX : ey = SIRCADdata.SGH.ENY
                Bcu = False

                If Ho = 0 Then


                    ' For direction 0, the left neighbour is the span one step back in x. A girder
                    ' starting at grid 1 or lower has none. The steel table is tried first, and
                    ' the R-side tables are tried only when it returns 0.
                    If sx <= 1 Then
                        Bbu = False
                    Else
                        SetSGhaiData(sx - 1, sy, z, Ho)
                        Dim s As Integer = SetSGstaData(z, MyboxLib.NoSpc(SIRCADdata.SGH.FUGO))  '左断面のデータを取得
                        If s > 0 Then
                            Bbu = True
                            ' A neighbour counts only when a section was found and its own DELNG
                            ' is 0.
                            If SIRCADdata.SGH.DELNG <> 0 Then Bbu = False
                        ElseIf s = 0 Then
                            SetRGhaiData(sx - 1, sy, z, Ho)
                            Dim I As Integer = SetRGstaData(z, MyboxLib.NoSpc(SIRCADdata.RGH.FUGO))
                            If I = 0 Then
                                Bbu = False
                            ElseIf I > 0 Then
                                Bbu = True
                                If SIRCADdata.RGH.DELNG <> 0 Then Bbu = False
                            End If
                        End If
                    End If


                    ' The right neighbour is the span that starts at this girder's end point. When
                    ' the end index reaches Nspx + 1 or beyond, there is nothing past it.
                    If SIRCADdata.Nspx + 1 <= ex Then
                        Bcu = False
                    Else
                        SetSGhaiData(ex, ey, z, Ho)
                        Dim SR As Integer = SetSGstaData(z, MyboxLib.NoSpc(SIRCADdata.SGH.FUGO))  '右断面のデータを取得
                        If SR > 0 Then
                            Bcu = True
                            If SIRCADdata.SGH.DELNG <> 0 Then Bcu = False
                        ElseIf SR = 0 Then
                            SetRGhaiData(ex, ey, z, Ho)
                            Dim I As Integer = SetRGstaData(z, MyboxLib.NoSpc(SIRCADdata.RGH.FUGO))
                            If I = 0 Then
                                Bcu = False
                            ElseIf I > 0 Then
                                Bcu = True
                                If SIRCADdata.RGH.DELNG <> 0 Then Bcu = False
                            End If
                        End If
                    End If
                Else
                    ' Direction 1 repeats the same probes along y, stepping sy back by one and
                    ' using Nspy as the far limit.
                    If sy <= 1 Then
                        Bbu = False
                    Else
                        SetSGhaiData(sx, sy - 1, z, Ho)
                        Dim s As Integer = SetSGstaData(z, MyboxLib.NoSpc(SIRCADdata.SGH.FUGO))  '左断面のデータを取得
                        If s > 0 Then
                            Bbu = True
                            If SIRCADdata.SGH.DELNG <> 0 Then Bbu = False
                        ElseIf s = 0 Then
                            SetRGhaiData(sx, sy - 1, z, Ho)
                            Dim I As Integer = SetRGstaData(z, MyboxLib.NoSpc(SIRCADdata.RGH.FUGO))
                            If I = 0 Then
                                Bbu = False
                            ElseIf I > 0 Then
                                Bbu = True
                                If SIRCADdata.RGH.DELNG <> 0 Then Bbu = False
                            End If
                        End If
                    End If
                    If SIRCADdata.Nspy + 1 <= ey Then
                        Bcu = False
                    Else
                        SetSGhaiData(ex, ey, z, Ho)
                        Dim SR As Integer = SetSGstaData(z, MyboxLib.NoSpc(SIRCADdata.SGH.FUGO))  '右断面のデータを取得
                        If SR > 0 Then
                            Bcu = True
                            If SIRCADdata.SGH.DELNG <> 0 Then Bcu = False
                        ElseIf SR = 0 Then
                            SetRGhaiData(ex, ey, z, Ho)
                            Dim I As Integer = SetRGstaData(z, MyboxLib.NoSpc(SIRCADdata.RGH.FUGO))
                            If I = 0 Then
                                Bcu = False
                            ElseIf I > 0 Then
                                Bcu = True
                                If SIRCADdata.RGH.DELNG <> 0 Then Bcu = False
                            End If
                        End If
                    End If
                End If
            End If
            flg = False

        Loop


        ' The restore must come before the tests below, because they read SGJ and SGS of this
        ' girder, not of the last neighbour probed.
        SIRCADdata.SGS = Se1
        SIRCADdata.SGH = Sha1
        SIRCADdata.SGJ = Sj1
        SIRCADdata.RGS = Se2
        SIRCADdata.RGH = Sha2
        SIRCADdata.RGF = FK2


        iRet = 0

        '何もなかった
        If Bbu = False AndAlso SIRCADdata.SGJ.JOLL <= 0.0 Then Bbu = True
        If Bcu = False AndAlso SIRCADdata.SGJ.JORL <= 0.0 Then Bcu = True

        ' Only type "O" sections are classified. With Bbu/Bcu: False/True gives 0, True/False
        ' gives 1, True/True gives 2 and False/False gives 3. Any other type always gives 0, and
        ' its end data is left unchanged.
        If SIRCADdata.SGS.Type = "O" Then

            If Bbu = False Then
                If Bcu = True Then iRet = 0
            End If
            If Bbu = True AndAlso Bcu = False Then iRet = 1    '右にある

            If Bbu = True Then
                '両端にある場合
                If Bcu = True Then iRet = 2   '左右にある
            End If
            If Bbu = False AndAlso Bcu = False Then iRet = 3
        Else
            iRet = 0
        End If

        If iRet = 0 Then
        End If
        '左にある場合
        If iRet = 1 Then
            ' Case 1 exchanges the left-end and right-end section fields (type, sizes, thicknesses
            ' and the other end values). Every assignment reads from SGX, so each side gets the
            ' other side's value from before the exchange.
            Dim SGX As New ScadSTAStructure.SGxSTA

            SGX = SIRCADdata.SGS
            SIRCADdata.SGS.LTP = SGX.RTP
            SIRCADdata.SGS.LHH = SGX.RHH
            SIRCADdata.SGS.LBB = SGX.RBB
            SIRCADdata.SGS.LTW = SGX.RTW
            SIRCADdata.SGS.LTF = SGX.RTF
            SIRCADdata.SGS.LRR = SGX.RRR
            SIRCADdata.SGS.LMM = SGX.RMM
            SIRCADdata.SGS.LE1 = SGX.RE1
            SIRCADdata.SGS.LE2 = SGX.RE2
            SIRCADdata.SGS.LLL = SGX.RLL
            SIRCADdata.SGS.RTP = SGX.LTP
            SIRCADdata.SGS.RHH = SGX.LHH
            SIRCADdata.SGS.RBB = SGX.LBB
            SIRCADdata.SGS.RTW = SGX.LTW
            SIRCADdata.SGS.RTF = SGX.LTF
            SIRCADdata.SGS.RRR = SGX.LRR
            SIRCADdata.SGS.RMM = SGX.LMM
            SIRCADdata.SGS.RE1 = SGX.LE1
            SIRCADdata.SGS.RE2 = SGX.LE2
            SIRCADdata.SGS.RLL = SGX.LLL
            SGX = New ScadSTAStructure.SGxSTA
        End If
        '右にある
        If iRet = 2 Then
            ' Case 2 copies the right-end values over the left end, so both ends describe the
            ' right-end section.
            SIRCADdata.SGS.LTP = SIRCADdata.SGS.RTP
            SIRCADdata.SGS.LHH = SIRCADdata.SGS.RHH
            SIRCADdata.SGS.LBB = SIRCADdata.SGS.RBB
            SIRCADdata.SGS.LTW = SIRCADdata.SGS.RTW
            SIRCADdata.SGS.LTF = SIRCADdata.SGS.RTF
            SIRCADdata.SGS.LRR = SIRCADdata.SGS.RRR
            SIRCADdata.SGS.LMM = SIRCADdata.SGS.RMM
            SIRCADdata.SGS.LE1 = SIRCADdata.SGS.RE1
            SIRCADdata.SGS.LE2 = SIRCADdata.SGS.RE2
            SIRCADdata.SGS.LLL = SIRCADdata.SGS.RLL
        End If
        '両方にない
        If iRet = 3 Then
            ' Case 3 copies the left-end values over the right end, so both ends describe the
            ' left-end section.
            SIRCADdata.SGS.RTP = SIRCADdata.SGS.LTP
            SIRCADdata.SGS.RHH = SIRCADdata.SGS.LHH
            SIRCADdata.SGS.RBB = SIRCADdata.SGS.LBB
            SIRCADdata.SGS.RTW = SIRCADdata.SGS.LTW
            SIRCADdata.SGS.RTF = SIRCADdata.SGS.LTF
            SIRCADdata.SGS.RRR = SIRCADdata.SGS.LRR
            SIRCADdata.SGS.RMM = SIRCADdata.SGS.LMM
            SIRCADdata.SGS.RE1 = SIRCADdata.SGS.LE1
            SIRCADdata.SGS.RE2 = SIRCADdata.SGS.LE2
            SIRCADdata.SGS.RLL = SIRCADdata.SGS.LLL

            Exit Sub
        End If

    End Sub

    '********************************************************************************************
    'ハリファミリを作成
    '********************************************************************************************
    Private Sub CreateSHariFamilyInstance(ByVal PolyRec As Integer, ByVal hz As Integer, ByVal KobetuFlag As Boolean, ByVal Type As Byte, ByVal StartX As Integer, ByVal StartY As Integer, ByVal EndX As Integer, ByVal EndY As Integer)

    End Sub

    '*************************************************************************************************
    'ハリファミリを読み込み修正
    '*************************************************************************************************
    Private Sub LoadSHariFamilySymbol(ByVal PolyRec As Integer, ByVal Hz As Integer, ByVal KobetuFlag As Boolean, ByVal CL_Flg As Boolean)

    End Sub


End Class
End Namespace
