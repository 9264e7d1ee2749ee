' Turns RC column and girder records from the shared SIRCADdata polygon array into positions and
' section data for the form. GetRcHasiraCenterRot works out a column's two centre points and
' rotation from its first solid, then shifts both points by the Revit origin. MakeRcHari reads one
' girder record, looks up its reinforcement and section-list entries, and overwrites the shared
' RGH and RGS working fields with them. It then fills the concrete grade and rebar kinds and
' records the section by floor and symbol in SS3Datas_Girder_RC and by grid span in
' SS3Datas_Girder_Grid. Code that reads RGH or RGS after a call sees that record's data.
Option Strict Off
Option Explicit On

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    Private Sub CreateRcHasiraFamilyInstance(ByVal PolyRec As Integer, ByVal hx As Integer, ByVal hy As Integer, ByVal hz As Integer, ByRef NanameFlag As Integer, ByVal FCCFlg As Boolean)


        Return

    End Sub
    Private Sub LoadRcHasiraFamilySymbol(ByVal RCS As ScadSTAStructure.RCxSTA, ByVal PolyRec As Integer, _
                                         ByVal hz As Integer, ByVal BB As Double, ByVal DD As Double, ByVal BB_2 As Double, ByVal DD_2 As Double, _
                                         ByVal NanameFlag As Integer, ByVal StructureFlg As Boolean, Optional ByVal ColType As Integer = 0)

        Return


    End Sub

    ''' <summary>
    ''' RC柱との中心位置が作図結果と合わないため、Excelの座標ではなく、MakeSolidのデータを利用する
    ''' </summary>
    Private Sub GetRcHasiraCenterRot(ByVal PolyRec As Integer, ByRef CBx As Double, ByRef CTx As Double, ByRef CBy As Double, ByRef CTy As Double, ByRef CBz As Double, ByRef CTz As Double, ByRef Rot As Double)
        Dim i As Integer
        ' A PointNum of -1 marks a solid given by two points: XYZ(1) goes straight to the CB
        ' outputs, XYZ(2) to the CT outputs, and Rot is 0.
        If SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).PointNum = -1 Then
            CBx = CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(1).X)
            CBy = CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(1).Y)
            CBz = CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(1).z)
            CTx = CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(2).X)
            CTy = CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(2).Y)
            CTz = CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(2).z)
            Rot = 0#

        Else

            ' Otherwise the solid is read as eight corners: points 1–4 are averaged into the CB
            ' point and points 5–8 into the CT point. For example, X values 0, 600, 600 and 0 give
            ' CBx = 300.
            i = 0
            CBx = 0.0
            CBy = 0.0
            CBz = 0.0
            For i = 1 To 4
                CBx = CBx + CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(i).X)
                CBy = CBy + CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(i).Y)
                CBz = CBz + CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(i).z)
            Next i
            CBx = CBx / 4.0
            CBy = CBy / 4.0
            CBz = CBz / 4.0
            CTx = 0.0
            CTy = 0.0
            CTz = 0.0
            For i = 5 To 8
                CTx = CTx + CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(i).X)
                CTy = CTy + CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(i).Y)
                CTz = CTz + CDbl(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(i).z)
            Next i
            CTx = CTx / 4.0
            CTy = CTy / 4.0
            CTz = CTz / 4.0
            ' Rot is what PointPointDegree360 returns for the XY line from corner 1 to corner 2,
            ' so it follows the direction of the first bottom edge.
            Rot = PointPointDegree360(SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(1).X, SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(1).Y, _
                                      SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(2).X, SIRCADdata.PolygonArrayNew(CInt(PolyRec)).SolidN(1).XYZ(2).Y)
        End If

        ' The origin offset is added in both branches, so both kinds of solid end in the same
        ' frame. For example, if inch2mm(RevitOriginX) is 1000, a CBx of 300 becomes 1300.
        CBx = CBx + inch2mm(Commons.RevitOriginX)
        CBy = CBy + inch2mm(Commons.RevitOriginY)
        CBz = CBz + inch2mm(Commons.RevitOriginZ)
        CTx = CTx + inch2mm(Commons.RevitOriginX)
        CTy = CTy + inch2mm(Commons.RevitOriginY)
        CTz = CTz + inch2mm(Commons.RevitOriginZ)
    End Sub

    ''' <summary>
    ''' Returns True only when the section-list file name matches one of the four handled names. By
    ''' that point RGH has already been overwritten, even if the function later returns False.
    ''' </summary>
    Private Function MakeRcHari(ByRef PolyRec As Integer, ByVal StructureFlg As Boolean) As Boolean
        ' Set to False first so the Exit Function in the Case Else branch reports failure.
        MakeRcHari = False

        'RC梁の場合
        'ライン番号をセット
        Dim LineID As Integer = SIRCADdata.PolygonArrayNew(PolyRec).LineID

        'ライン分類
        Dim SolidNum As Integer = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum

        Dim sakuzuFlag As Long = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag     '作図フラグ

        Dim haiFile As String               '配筋ファイル名
        Dim haiRec As Integer               '配筋データのレコード番号
        Dim FGoID As Integer                'ファミリ名のための部材ID
        Dim fgoname As String               'ファミリ名のための部材名
        Dim staFile As String                  '断面リストファイル名
        Dim staRec As Integer                  '断面リストのレコード番号

        Dim sx, sy, sz As Double             '始点座標
        Dim ex, ey, ez As Double             '終点座標
        Dim Buzai1, Buzai2 As Double


        '添え字の初期設定
        Dim GhiIndex As Integer = 0
        ' These indexes start at zero, are passed to AGhiRec or AIndNodeTN, and are then used to
        ' pick the records read below. HokoIndex is not passed in the non-GGGHAI branch, so it
        ' stays 0 there and RGS.Hoko becomes 0.
        Dim TenIndex As Integer = 0
        Dim KaiIndex As Integer = 0
        Dim HokoIndex As Integer = 0
        Dim RecIndex As Integer = 0

        haiFile = SIRCADdata.PolygonArrayNew(PolyRec).HaiFile
        haiRec = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec


        staFile = SIRCADdata.PolygonArrayNew(PolyRec).StaFile
        staRec = SIRCADdata.PolygonArrayNew(PolyRec).StaRec


        Buzai1 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai1
        FGoID = SIRCADdata.PolygonArrayNew(PolyRec).FgoID
        fgoname = SIRCADdata.PolygonArrayNew(PolyRec).FgoName

        Buzai2 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai2


        sx = SIRCADdata.PolygonArrayNew(PolyRec).SinSx
        sy = SIRCADdata.PolygonArrayNew(PolyRec).SinSy
        sz = SIRCADdata.PolygonArrayNew(PolyRec).SinSz
        ex = SIRCADdata.PolygonArrayNew(PolyRec).SinEx
        ey = SIRCADdata.PolygonArrayNew(PolyRec).SinEy
        ez = SIRCADdata.PolygonArrayNew(PolyRec).SinEz

        ' "GGGHAI" records take whole RGH and RGF entries through four indexes. Any other file
        ' goes through GGThai with KaiIndex and RecIndex.
        If haiFile = "GGGHAI" Then    '柱と同じ方式

            'An[g, t, t(kai), h] = Rn[g, t, c, h]

            AGhiRec(haiRec, GhiIndex, TenIndex, KaiIndex, HokoIndex)


            SIRCADdata.RGH = SIRCADdata.RGhai(GhiIndex, TenIndex, KaiIndex, HokoIndex)
            SIRCADdata.RGF = SIRCADdata.RGfks(GhiIndex, TenIndex, KaiIndex, HokoIndex)
        Else

            AIndNodeTN(haiFile, haiRec, KaiIndex, RecIndex)
            SIRCADdata.GGTH = SIRCADdata.GGThai(KaiIndex, RecIndex)

            ' Only the symbol, the start and end grid indexes and the two horizontal values are
            ' copied into RGH here. Other RGH fields keep what an earlier call left in them.
            SIRCADdata.RGH.FUGO = SIRCADdata.GGTH.Fugo   '符号追加　2009/02/03
            SIRCADdata.RGH.STX = SIRCADdata.GGTH.STX    'X座標
            SIRCADdata.RGH.STY = SIRCADdata.GGTH.STY     'Y座標
            SIRCADdata.RGH.ENX = SIRCADdata.GGTH.ENX    'X座標
            SIRCADdata.RGH.ENY = SIRCADdata.GGTH.ENY    'Y座標

            SIRCADdata.RGH.LSUIHEI = SIRCADdata.GGTH.LSUIHEI
            SIRCADdata.RGH.RSUIHEI = SIRCADdata.GGTH.RSUIHEI

        End If


        Dim TeiName As String = ""


        ' staFile is compared after MyboxLib.NoSpc. Each handled name copies that array's staRec
        ' entry into RGS and sets BuzaiFlag to the name's first three letters; any other name
        ' exits with False.
        Select Case MyboxLib.NoSpc(staFile)

            Case "GGGSTA"

                'Rn[g, t, c, h] = RGsta(c)
                SIRCADdata.RGS = SIRCADdata.GGGsta(staRec)        ' 複合記号を使うへ
                BuzaiFlag = "GGG"

            Case "CGGSTA"

                'Rn[g, t, c, h] = RGsta(c)
                SIRCADdata.RGS = SIRCADdata.CGGsta(staRec)
                BuzaiFlag = "CGG"
            Case "FGGSTA"

                'Rn[g, t, c, h] = RGsta(c)
                SIRCADdata.RGS = SIRCADdata.FGGsta(staRec)
                BuzaiFlag = "FGG"
            Case "CFGSTA"

                'Rn[g, t, c, h] = RGsta(c)
                SIRCADdata.RGS = SIRCADdata.CFGsta(staRec)
                BuzaiFlag = "CFG"

            Case Else


                Exit Function

        End Select


        'H鋼対応
        If SIRCADdata.RGS.CBB = 0 Then SIRCADdata.RGS.CBB = CSng(9999.0)
        ' Every zero among the centre, left and right widths and depths is replaced by 9999 before
        ' the section is stored.
        If SIRCADdata.RGS.CDD = 0 Then SIRCADdata.RGS.CDD = CSng(9999.0)
        If SIRCADdata.RGS.LBB = 0 Then SIRCADdata.RGS.LBB = CSng(9999.0)
        If SIRCADdata.RGS.LDD = 0 Then SIRCADdata.RGS.LDD = CSng(9999.0)
        If SIRCADdata.RGS.RBB = 0 Then SIRCADdata.RGS.RBB = CSng(9999.0)
        If SIRCADdata.RGS.RDD = 0 Then SIRCADdata.RGS.RDD = CSng(9999.0)


        ' The floor name taken from Tnam.Z at KaiIndex is the outer key of SS3Datas_Girder_RC and
        ' the first part of the grid key.
        TeiName = SIRCADdata.Tnam.Z(KaiIndex)
        SIRCADdata.RGS.Hoko = HokoIndex

        '=================================================
        '梁配置をパータン化
        SIRCADdata.RGS.IsBeam = False
        AddFloor_Dictionary_Kai(TeiName, KaiIndex)
        ' The scan starts at index 1 and stops at the first concrete entry for this PolyRec. For
        ' example, ConcFC 24 gives "Fc24". If no entry matches, FC keeps the value it had when RGS
        ' was assigned.
        For ii As Integer = 1 To UBound(SIRCADdata.MaterialArray_Conc)
            If SIRCADdata.MaterialArray_Conc(ii).PolyRec = PolyRec Then
                SIRCADdata.RGS.FC = "Fc" & SIRCADdata.MaterialArray_Conc(ii).ConcFC
                Exit For
            End If
        Next

        '配筋結果取得
        SIRCADdata.RGS.Syukin = GetRebKind(SIRCADdata.PolygonArrayNew(PolyRec).Syukin)
        ' The hoop/stirrup conversion also receives RGS.LSTRK together with the record's ObiAbara
        ' value.
        SIRCADdata.RGS.ObiAba = GetRebarMaterialColumnHoopStirrup(SIRCADdata.PolygonArrayNew(PolyRec).ObiAbara, SIRCADdata.RGS.LSTRK)

        '------------------------------
        '大梁加算ファイルへ追記
        If SS3Datas_Girder_RC.ContainsKey(TeiName) Then
            If SS3Datas_Girder_RC(TeiName).ContainsKey(fgoname) Then
            Else
                SS3Datas_Girder_RC(TeiName).Add(fgoname, SIRCADdata.RGS)
            End If
        Else
            Dim ss As New Dictionary(Of String, ScadSTAStructure.RGxSTA)
            ss.Add(fgoname, SIRCADdata.RGS)
            SS3Datas_Girder_RC.Add(TeiName, ss)
        End If

        '"C/FGGSTA"は小梁配筋であり、梁配置とは対応しない？
        '大梁座標取得関連
        If MyboxLib.NoSpc(staFile) = "CGGSTA" Or MyboxLib.NoSpc(staFile) = "CFGSTA" Then
            '何もしない
        Else
            ' The key joins the floor name with the X names of the start and end and the Y names
            ' of the start and end. For example, floor 2F from X1 to X3 on Y1 gives
            ' "2F-X1-X3-Y1-Y1". Only the first symbol for each span is kept, and CGGSTA and CFGSTA
            ' sections never reach this step.
            If SS3Datas_Girder_Grid.ContainsKey(String.Format("{0}-{1}-{2}-{3}-{4}", TeiName _
                                                       , SIRCADdata.Tnam.X(SIRCADdata.RGH.STX) _
                                                       , SIRCADdata.Tnam.X(SIRCADdata.RGH.ENX) _
                                                       , SIRCADdata.Tnam.Y(SIRCADdata.RGH.STY) _
                                                       , SIRCADdata.Tnam.Y(SIRCADdata.RGH.ENY))) = False Then
                SS3Datas_Girder_Grid.Add(String.Format("{0}-{1}-{2}-{3}-{4}", TeiName _
                                                       , SIRCADdata.Tnam.X(SIRCADdata.RGH.STX) _
                                                       , SIRCADdata.Tnam.X(SIRCADdata.RGH.ENX) _
                                                       , SIRCADdata.Tnam.Y(SIRCADdata.RGH.STY) _
                                                       , SIRCADdata.Tnam.Y(SIRCADdata.RGH.ENY)) _
                                                       , fgoname)

            End If
        End If

        ' Success is reported only after both dictionaries have been updated for this record.
        MakeRcHari = True

    End Function
    Private Sub CreateRcHariFamilyInstance(ByVal PolyRec As Integer, ByVal hz As Integer, ByVal KobetuFlag As Boolean, ByVal KohariFlg As Boolean, ByVal StartX As Integer, ByVal StartY As Integer, ByVal EndX As Integer, ByVal EndY As Integer)

    End Sub

    ''' <summary>
    ''' RC梁ファミリシンボルのロード。
    ''' </summary>
    Private Sub LoadRcHariFamilySymbol(ByVal PolyRec As Integer, ByVal hz As Integer, ByVal KobetuFlag As Boolean, ByVal StructureFlg As Boolean)

    End Sub

End Class
End Namespace
