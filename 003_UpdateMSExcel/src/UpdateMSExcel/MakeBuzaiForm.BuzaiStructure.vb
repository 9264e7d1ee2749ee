' Builds the structural member data for the Excel output from the polygon records in
' SIRCADdata.PolygonArrayNew, and drives one progress bar across all member kinds.
' MakeBuzaiStructure first counts, per member kind, the polygons selected by their shape code,
' their HaiFile name and a settings flag, and uses the total as the progress maximum. It then
' walks the polygon array again in four passes (RC columns, RC beams, RC walls, then slabs, steel
' members and braces) and hands each selected record index to a per-kind builder such as
' MakeRcHasira. MakeRcHasira resolves a column's grid position and floor, loads its section record
' into SIRCADdata.RCS, and registers it in the ExcelData floor and grid dictionaries. The passes
' share the counter G and the SIRCADdata current-record fields, which the builders overwrite.
Option Strict Off
Option Explicit On
Imports ClassLib


Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "SIRCAD構造部材作成"
    ''' <summary>
    ''' Returns True only when every pass completes. A False from any checked builder jumps to the
    ''' label at the end, which skips the remaining passes, MakeTekin and the final reset, so the
    ''' function returns its default False. MakeRcKabe and MakeRcSlab are called as statements, so
    ''' only the other builders can end the run early.
    ''' </summary>
    Private Function MakeBuzaiStructure() As Boolean
        '----------------------------------------------------------------------
        'ポリゴン情報から構造部材代表スケルトンを作成
        'MakeBuzaiStructure
        '----------------------------------------------------------------------
        Dim PolyCou As Integer
        Dim G As Integer
        ' Sum of the per-kind counts below; it becomes the progress bar maximum and the
        ' denominator shown in the label.
        Dim totalBuzaiCount As Integer
        Dim geom As Integer
        Dim HairecKind As String
        Dim kisoc As Integer        '基礎杭件数
        Dim rchc As Integer         'RC柱件数
        Dim rgc As Integer          'RC大梁件数
        Dim rbc As Integer          'RC小梁件数
        Dim slabc As Integer        'スラブ件数
        Dim kabec As Integer        '壁件数
        Dim schc As Integer         'S柱件数
        Dim sgc As Integer          'S大梁件数
        Dim sbc As Integer          'S小梁件数
        Dim hbrac As Integer        '梁ブレース件数
        Dim vbrac As Integer        '柱ブレース件数
        Dim tempTime As Date

        Dim TempErr As System.Exception

        ' Upper bound of every 1-based polygon loop, read once from Polygon3DArrayNewNum, so all
        ' passes cover the same records 1 to PolyCount.
        Dim PolyCount As Long

        Dim SolidNum As Integer

        PolyCou = 1
        PolyCount = SIRCADdata.Polygon3DArrayNewNum
        tempTime = Now

        ' G counts converted members across all four passes and is not reset between them, so the
        ' label keeps climbing toward totalBuzaiCount instead of restarting per pass.
        G = 0                           'ループ制御用

        GuageLbl.Text = "部材変換中..."
        GuageLbl.Refresh()

        tempTime = Now
        ' Pumps window messages for about one second so the label text set above is painted and
        ' the form stays responsive before the long loops start.
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop While Now <= DateAdd(DateInterval.Second, 1, tempTime)

        '------------------------------------------------------------------
        '変換対象の件数を集計
        '------------------------------------------------------------------
        totalBuzaiCount = 0
        kisoc = 0
        rchc = 0
        rgc = 0
        rbc = 0
        slabc = 0
        kabec = 0
        schc = 0
        sgc = 0
        vbrac = 0
        hbrac = 0
        sbc = 0
        geom = 0
        SolidNum = 0
        HairecKind = ""

        PolyCou = 1
        ' Counting pass: each polygon with SolidNum above zero is counted at most once, under the
        ' member kind chosen by its shape code (LineID), its HaiFile name and the matching
        ' settings flag. Shape codes without a Case are not counted.
        Do While PolyCou <= PolyCount
            geom = SIRCADdata.PolygonArrayNew(PolyCou).LineID
            SolidNum = SIRCADdata.PolygonArrayNew(PolyCou).SolidNum
            ' HaiFile names are always compared through MyboxLib.NoSpc in the tests below, never
            ' in raw form.
            HairecKind = CStr(SIRCADdata.PolygonArrayNew(PolyCou).HaiFile)

            ' Records with SolidNum 0 or less are left out of both this count and every conversion
            ' pass.
            If SolidNum > 0 Then
                Select Case geom        '形状コードをチェック
                    Case Is = 2002      '基礎杭
                        If (ConvertSIRCADSettingData.KisoFlag = True) Then

                            kisoc = kisoc + 1

                        End If
                    ' Codes 2102 and 3802 both count as RC columns. CCCHAI or FCCHAI records count
                    ' only under RChaiFlag, and any other name counts under RPhaiFlag.
                    Case Is = 2102, 3802    '柱
                        If MyboxLib.NoSpc(HairecKind) = "CCCHAI" Or MyboxLib.NoSpc(HairecKind) = "FCCHAI" Then
                            If (ConvertSIRCADSettingData.RChaiFlag = True) Then

                                rchc = rchc + 1

                            End If

                        ElseIf (ConvertSIRCADSettingData.RPhaiFlag = True) Then   'PPPHAI

                            rchc = rchc + 1

                        End If

                    Case Is = 2203          '大梁
                        If (ConvertSIRCADSettingData.RGhaiFlag = True) Then

                            rgc = rgc + 1

                        End If

                    Case Is = 2302          '小梁
                        If (ConvertSIRCADSettingData.RBhaiFlag = True) Then

                            rbc = rbc + 1

                        End If


                    Case Is = 2502          'スラブ
                        If (ConvertSIRCADSettingData.SLhaiFlag = True) Then

                            slabc = slabc + 1

                        End If

                    Case Is = 2403          '壁
                        If (ConvertSIRCADSettingData.WWhaiFlag = True) Then

                            kabec = kabec + 1

                        End If

                    ' Same split for steel columns: SCCHAI counts under SChaiFlag, and any other
                    ' name counts under SPhaiFlag.
                    Case Is = 3002          '柱(S造)
                        If MyboxLib.NoSpc(HairecKind) = "SCCHAI" Then
                            If (ConvertSIRCADSettingData.SChaiFlag = True) Then

                                schc = schc + 1

                            End If

                        ElseIf (ConvertSIRCADSettingData.SPhaiFlag = True) Then   'PPPHAI

                            schc = schc + 1

                        End If

                    Case Is = 3103          '大梁(S造)
                        If (ConvertSIRCADSettingData.SGhaiFlag = True) Then

                            sgc = sgc + 1

                        End If

                    Case Is = 3202          '小梁(S造)
                        If (ConvertSIRCADSettingData.SBhaiFlag = True) Then

                            sbc = sbc + 1

                        End If

                    ' Code 3303 is split by name. YUKAHAI or HBRAHAI count as beam braces under
                    ' BchaiFlag, and every other name counts as a column brace under VBhaiFlag.
                    Case Is = 3303          '梁ブレース
                        If MyboxLib.NoSpc(HairecKind) = "YUKAHAI" Or MyboxLib.NoSpc(HairecKind) = "HBRAHAI" Then
                            If (ConvertSIRCADSettingData.BchaiFlag = True) Then

                                hbrac = hbrac + 1

                            End If

                        ElseIf (ConvertSIRCADSettingData.VBhaiFlag = True) Then

                            vbrac = vbrac + 1

                        End If

                End Select
            End If

            PolyCou = PolyCou + 1
        Loop

        ' Example: with 4 RC columns, 6 RC girders and 2 walls selected, the total is 12, and the
        ' label reads 1/12 after the first member is converted.
        totalBuzaiCount = kisoc + rchc + rgc + rbc + slabc + kabec + schc + sgc + vbrac + hbrac + sbc

        'プログレスバーと部材変換中の件数表示
        Guage.Minimum = 0
        ' Value is reset to 0 before Maximum is assigned, so it is inside the range whatever
        ' maximum follows, including a maximum of 0 when nothing is selected.
        Guage.Value = 0
        Guage.Maximum = totalBuzaiCount
        Guage.Style = ProgressBarStyle.Blocks

        G = 0

        '--------------------------------------------------------------
        'RC柱
        '--------------------------------------------------------------
        If ConvertSIRCADSettingData.RChaiFlag = True Or ConvertSIRCADSettingData.RPhaiFlag = True Then
            PolyCou = 1
            tempTime = Now
            Do While PolyCou <= PolyCount

                geom = SIRCADdata.PolygonArrayNew(PolyCou).LineID
                SolidNum = SIRCADdata.PolygonArrayNew(PolyCou).SolidNum
                HairecKind = CStr(SIRCADdata.PolygonArrayNew(PolyCou).HaiFile)  'RC柱

                If SolidNum > 0 Then
                    Select Case geom
                        Case Is = 2102, 3802    '柱
                            ' Only these three names are converted on a column code; any other
                            ' name is passed over in this pass.
                            Select Case (MyboxLib.NoSpc(HairecKind))
                                Case "CCCHAI", "FCCHAI"
                                    If (ConvertSIRCADSettingData.RChaiFlag = True) Then

                                        G = G + 1

                                        ' Value = G stays within the range set above, because each
                                        ' member converted in any pass was also counted in the
                                        ' counting pass.
                                        Guage.Value = G
                                        Guage.Refresh()
                                        GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                        GuageLbl.Refresh()

                                        ' DoEvents runs at most about once every three seconds
                                        ' rather than once per member, which keeps the loop fast
                                        ' while still letting the form repaint.
                                        If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                            System.Windows.Forms.Application.DoEvents()
                                            tempTime = Now
                                        End If

                                        ' A False here jumps past everything that remains,
                                        ' including the later passes and MakeTekin.
                                        If MakeRcHasira(PolyCou, False) = False Then
                                            GoTo MakeBuzaiStructure_Err
                                        End If
                                    End If

                                Case "PPPHAI"   'PPPHAI
                                    If (ConvertSIRCADSettingData.RPhaiFlag = True) Then
                                        G = G + 1

                                        Guage.Value = G
                                        Guage.Refresh()
                                        GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                        GuageLbl.Refresh()

                                        If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                            System.Windows.Forms.Application.DoEvents()
                                            tempTime = Now
                                        End If

                                        If MakeRpHasira(PolyCou) = False Then
                                            GoTo MakeBuzaiStructure_Err
                                        End If
                                    End If
                            End Select
                    End Select
                End If

                PolyCou = PolyCou + 1
            Loop
        End If

        'KisoKuiFlg が設定されている場合は待ちをスキップ
        If GlobalClass.KisoKuiFlg = False Then
            ' Gives the form about one second to repaint the progress before the next pass starts.
            tempTime = Now
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop While Now <= DateAdd(DateInterval.Second, 1, tempTime)
        End If

        '--------------------------------------------------------------
        'RC大梁
        '--------------------------------------------------------------
        If ConvertSIRCADSettingData.RGhaiFlag = True Or ConvertSIRCADSettingData.RBhaiFlag = True Then
            ' RC beam pass: girders (2203) go to MakeRcHari with False, and small beams (2302) go
            ' to MakeRcKoHari with True, each under its own flag.
            PolyCou = 1
            tempTime = Now
            Do While PolyCou <= PolyCount
                geom = SIRCADdata.PolygonArrayNew(PolyCou).LineID
                SolidNum = SIRCADdata.PolygonArrayNew(PolyCou).SolidNum
                HairecKind = CStr(SIRCADdata.PolygonArrayNew(PolyCou).HaiFile)  'RC梁

                If SolidNum > 0 Then
                    Select Case geom
                        Case Is = 2203      '大梁
                            If (ConvertSIRCADSettingData.RGhaiFlag = True) Then

                                G = G + 1

                                Guage.Value = G
                                Guage.Refresh()
                                GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                GuageLbl.Refresh()

                                If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                    System.Windows.Forms.Application.DoEvents()
                                    tempTime = Now
                                End If

                                ' Any failure from a beam builder ends the conversion in the same
                                ' way as a failure from the column builders.
                                If MakeRcHari(PolyCou, False) = False Then
                                    GoTo MakeBuzaiStructure_Err
                                End If
                            End If

                        Case Is = 2302      '小梁
                            If (ConvertSIRCADSettingData.RBhaiFlag = True) Then
                                G = G + 1

                                Guage.Value = G
                                Guage.Refresh()

                                GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                GuageLbl.Refresh()

                                If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                    System.Windows.Forms.Application.DoEvents()
                                    tempTime = Now
                                End If

                                If MakeRcKoHari(PolyCou, True) = False Then
                                    GoTo MakeBuzaiStructure_Err
                                End If

                            End If

                    End Select
                End If

                PolyCou = PolyCou + 1
            Loop

        End If

        'KisoKuiFlg が設定されている場合は待ちをスキップ
        If GlobalClass.KisoKuiFlg = False Then
            tempTime = Now
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop While Now <= DateAdd(DateInterval.Second, 1, tempTime)
        End If

        '--------------------------------------------------------------
        'RC壁
        '--------------------------------------------------------------
        If ConvertSIRCADSettingData.WWhaiFlag = True Then
            ' RC wall pass. WWhaiFlag is tested once for the whole pass and walls need no HaiFile
            ' test, so every wall polygon with SolidNum above zero advances the counter.
            PolyCou = 1
            tempTime = Now
            Do While PolyCou <= PolyCount
                geom = SIRCADdata.PolygonArrayNew(PolyCou).LineID
                SolidNum = SIRCADdata.PolygonArrayNew(PolyCou).SolidNum
                HairecKind = CStr(SIRCADdata.PolygonArrayNew(PolyCou).HaiFile)  'RC壁

                If SolidNum > 0 Then
                    Select Case geom
                        Case Is = 2403      '壁
                            ' The counter and label are updated before MakeRcKabe is called, so
                            ' the display shows the member currently being built.
                            G = G + 1

                            Guage.Value = G
                            Guage.Refresh()
                            GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                            GuageLbl.Refresh()

                            If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                System.Windows.Forms.Application.DoEvents()
                                tempTime = Now
                            End If

                            MakeRcKabe(PolyCou)
                    End Select
                End If

                PolyCou = PolyCou + 1
            Loop

        End If


        'KisoKuiFlg が設定されている場合は待ちをスキップ
        If GlobalClass.KisoKuiFlg = False Then
            tempTime = Now
            Do
                System.Windows.Forms.Application.DoEvents()
            Loop While Now <= DateAdd(DateInterval.Second, 1, tempTime)
        End If

        '--------------------------------------------------------------
        'RCｽﾗﾌﾞ,S造,ブレース
        '--------------------------------------------------------------
        If ConvertSIRCADSettingData.KisoFlag = True Or ConvertSIRCADSettingData.RChaiFlag = True Or ConvertSIRCADSettingData.RPhaiFlag = True Or ConvertSIRCADSettingData.SLhaiFlag = True Or ConvertSIRCADSettingData.SChaiFlag = True Or ConvertSIRCADSettingData.SPhaiFlag = True Or ConvertSIRCADSettingData.SGhaiFlag = True Or ConvertSIRCADSettingData.SBhaiFlag = True Or ConvertSIRCADSettingData.VBhaiFlag = True Or ConvertSIRCADSettingData.BchaiFlag = True Then
            ' Combined pass. It runs if any listed flag is set, but each Case still tests its own
            ' flag, so a pass entered only because of, say, RChaiFlag converts nothing here.
            PolyCou = 1
            tempTime = Now
            Do While PolyCou <= PolyCount
                geom = SIRCADdata.PolygonArrayNew(PolyCou).LineID
                SolidNum = SIRCADdata.PolygonArrayNew(PolyCou).SolidNum
                HairecKind = CStr(SIRCADdata.PolygonArrayNew(PolyCou).HaiFile)  'スラブ/S造/ブレース

                If SolidNum > 0 Then
                    Select Case geom
                        ' Foundation piles match here but produce no call and no counter step,
                        ' although KisoFlag counts them in the counting pass.
                        Case Is = 2002      '基礎杭

                        Case Is = 2502      'スラブ
                            If (ConvertSIRCADSettingData.SLhaiFlag = True) Then
                                G = G + 1

                                Guage.Value = G
                                Guage.Refresh()
                                GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                GuageLbl.Refresh()

                                If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                    System.Windows.Forms.Application.DoEvents()
                                    tempTime = Now
                                End If

                                MakeRcSlab(PolyCou)

                            End If

                        Case Is = 3002          '柱(S造)
                            ' SCCHAI goes to MakeSHasira. PPPHAI and KABEGHAI go to MakeSpHasira;
                            ' other names on code 3002 are not converted.
                            Select Case (MyboxLib.NoSpc(HairecKind))
                                Case "SCCHAI"
                                    If (ConvertSIRCADSettingData.SChaiFlag = True) Then

                                        G = G + 1

                                        Guage.Value = G
                                        Guage.Refresh()
                                        GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                        GuageLbl.Refresh()

                                        If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                            System.Windows.Forms.Application.DoEvents()
                                            tempTime = Now
                                        End If

                                        If MakeSHasira(PolyCou) = False Then
                                            GoTo MakeBuzaiStructure_Err
                                        End If
                                    End If

                                ' KABEGHAI on a steel column code is handled together with PPPHAI
                                ' under SPhaiFlag.
                                Case "PPPHAI", "KABEGHAI"
                                    If (ConvertSIRCADSettingData.SPhaiFlag = True) Then
                                        G = G + 1

                                        Guage.Value = G
                                        Guage.Refresh()
                                        GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                        GuageLbl.Refresh()

                                        If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                            System.Windows.Forms.Application.DoEvents()
                                            tempTime = Now
                                        End If

                                        If MakeSpHasira(PolyCou) = False Then
                                            GoTo MakeBuzaiStructure_Err
                                        End If
                                    End If

                            End Select
                        Case Is = 3103  '大梁(S造)

                            If (ConvertSIRCADSettingData.SGhaiFlag = True) Then
                                G = G + 1

                                Guage.Value = G
                                Guage.Refresh()
                                GuageLbl.Text = "部材変換中..." & "　" & CStr(G) & "/" & CStr(totalBuzaiCount)
                                GuageLbl.Refresh()

                                If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                    System.Windows.Forms.Application.DoEvents()
                                    tempTime = Now
                                End If

                                ' Steel girder, small beam and brace builders return a Boolean; a
                                ' False from any of them abandons the run.
                                If MakeSHari(PolyCou) = False Then
                                    GoTo MakeBuzaiStructure_Err
                                End If
                            End If

                        Case Is = 3202  '小梁(S造)
                            If (ConvertSIRCADSettingData.SBhaiFlag = True) Then

                                G = G + 1

                                Guage.Value = G
                                Guage.Refresh()
                                GuageLbl.Text = "部材変換中..." & "  " & CStr(G) & "/" & CStr(totalBuzaiCount)
                                GuageLbl.Refresh()

                                If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                    System.Windows.Forms.Application.DoEvents()
                                    tempTime = Now
                                End If

                                If MakeSKoHari(PolyCou) = False Then
                                    GoTo MakeBuzaiStructure_Err
                                End If

                            End If

                        ' Code 3303 covers both brace kinds; the trimmed HaiFile name decides
                        ' which builder runs.
                        Case Is = 3303  '梁ブレース,山留壁,柱ブレース
                            Select Case (MyboxLib.NoSpc(HairecKind))
                                Case "YUKAHAI", "HBRAHAI"   '梁ブレース
                                    If (ConvertSIRCADSettingData.BchaiFlag = True) Then         '梁ブレース
                                        G = G + 1

                                        Guage.Value = G
                                        Guage.Refresh()
                                        GuageLbl.Text = "部材変換中..." & "　" & CStr(G) & "/" & CStr(totalBuzaiCount)
                                        GuageLbl.Refresh()

                                        If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                            System.Windows.Forms.Application.DoEvents()
                                            tempTime = Now
                                        End If

                                        If MakeBrace(PolyCou) = False Then
                                            GoTo MakeBuzaiStructure_Err
                                        End If

                                    End If
                                ' On code 3303, VBRAHAI, KABEGHAI and VVTHAI go to MakeVBrace
                                ' under VBhaiFlag; names outside both lists are not converted.
                                Case "VBRAHAI", "KABEGHAI", "VVTHAI"   '柱ブレース
                                    If (ConvertSIRCADSettingData.VBhaiFlag = True) Then
                                        G = G + 1

                                        Guage.Value = G
                                        Guage.Refresh()
                                        GuageLbl.Text = "部材変換中..." & "　" & CStr(G) & "/" & CStr(totalBuzaiCount)
                                        GuageLbl.Refresh()

                                        If Now > DateAdd(DateInterval.Second, 3, tempTime) Then
                                            System.Windows.Forms.Application.DoEvents()
                                            tempTime = Now
                                        End If

                                        If MakeVBrace(PolyCou) = False Then
                                            GoTo MakeBuzaiStructure_Err
                                        End If

                                    End If
                            End Select

                    End Select
                End If

                ' The counter moves on for every record, whether or not it was converted, so each
                ' record is visited exactly once per pass.
                PolyCou = PolyCou + 1
            Loop
        End If

        ' MakeTekin runs only after every pass has succeeded, since any builder failure jumps past
        ' it.
        MakeTekin()

        Try
            ' Points each SIRCADdata current-record field back at the first element of its array,
            ' replacing the selections the builders made. An exception from any assignment ends
            ' the block at that point and is discarded, so the later fields keep their values and
            ' the method still returns True.
            SIRCADdata.KOBAH = SIRCADdata.KOBAhai(0, 0)
            SIRCADdata.YUKAH = SIRCADdata.YUKAhai(0, 0, 0)
            SIRCADdata.KABEH = SIRCADdata.KABEhai(0, 0, 0, 0)
            SIRCADdata.SLABH = SIRCADdata.SLABhai(0, 0)
            SIRCADdata.RCH = SIRCADdata.RChai(0, 0, 0)
            SIRCADdata.SCH = SIRCADdata.SChai(0, 0, 0)
            SIRCADdata.RGH = SIRCADdata.RGhai(0, 0, 0, 0)
            SIRCADdata.SGH = SIRCADdata.SGhai(0, 0, 0, 0)
            SIRCADdata.WWH = SIRCADdata.WWhai(0, 0, 0, 0)
            SIRCADdata.XWH = SIRCADdata.XWhai(0, 0)
            SIRCADdata.VBRAH = SIRCADdata.VBRAhai(0, 0, 0, 0)
            SIRCADdata.FCCH = SIRCADdata.FCChai(0, 0)       'v2.18
            SIRCADdata.GGTH = SIRCADdata.GGThai(0, 0)       'v2.18
            SIRCADdata.WWTH = SIRCADdata.WWThai(0, 0)       'v2.18
            SIRCADdata.VVTH = SIRCADdata.VVThai(0, 0)       'v2.18
            SIRCADdata.HBRA = SIRCADdata.HBRAhai(0, 0)       'v2.18
        Catch TempErr
        End Try

        ' Forces the bar to full, since polygons that were counted but not converted, such as
        ' piles, leave G below the maximum.
        Guage.Value = Guage.Maximum
        Guage.Style = ProgressBarStyle.Blocks

        ' A final one-second message pump lets the full bar paint before control returns to the
        ' caller.
        tempTime = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop While Now <= DateAdd(DateInterval.Second, 1, tempTime)

        ' Reached only by falling through all the passes; the error jump lands on the label below
        ' without setting the result.
        MakeBuzaiStructure = True
MakeBuzaiStructure_Err:

    End Function

    '===============================================================================
    ' 関 数 名  : MakeRcHasira
    ' 機能説明　: ＲＣ柱の代表スケルトンを追加する
    ' 引数　　　: ByRef PolyRec As Integer - (I/-)ポリゴンレコード
    ' 　　　　　: StructureFlg As Boolean - (I/-)代表部材作成完了判定フラグ
    ' 戻り値　　: True  - 追加成功
    ' 　　　　　: False - 追加失敗
    '===============================================================================
    Private Function MakeRcHasira(ByRef PolyRec As Integer, ByVal StructureFlg As Boolean) As Boolean
        Dim bf As Double        'B寸法　FULL
        Dim df As Double        'D寸法　FULL
        Dim b1 As Double        'B1寸法
        Dim d1 As Double        'D1寸法
        Dim b2 As Double        'B2寸法
        Dim d2 As Double        'D2寸法

        Dim FfFlag As Boolean   '芯位置フラグ(true:F,false:f)
        Dim Kizon As Boolean    '既存判定用フラグ

        Dim AAX As Double       '配置点のA通り座標
        Dim AAY As Double       '配置点のB通り座標

        Dim NewFlg As Boolean   '新規作成判定用フラグ

        Dim FgoID As Integer    '符号ID
        Dim FgoName As String   '符号

        Dim AnaX As Integer     '開始通り
        Dim AnaY As Integer     '開始通り
        Dim ZoneID As Integer

        Dim RcHflag As Boolean  'ＲＣ梁ﾌﾗｸﾞ

        Dim Zidx As Integer     'Z軸インデックス

        Dim dou As Integer

        '変換強度
        Dim TmpFC As Double

        '柱心ずれフラグ
        Dim inFlag As Boolean
        Dim TmpKijyunFc As Double

        Dim LineID As Integer
        Dim SolidNum2 As Integer
        Dim SakuzuFlag As Long
        Dim HaiFile As String
        Dim HaiRec As Integer
        Dim StaFile As String
        Dim StaRec As Integer
        Dim SinSx, SinSy, SinSz As Double
        Dim SinEx, SinEy, SinEz As Double
        Dim Buzai1 As Double
        Dim Buzai2 As Double

        Dim FloorName2 As String = ""

        ' Starts False and is set True on each normal exit; an exception from any lookup below
        ' propagates to the caller instead of producing False.
        MakeRcHasira = False
        ' Copies the polygon record's fields into locals. PolyRec is passed ByRef but is only read
        ' in this method.
        LineID = SIRCADdata.PolygonArrayNew(PolyRec).LineID
        SolidNum2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        SakuzuFlag = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag
        HaiFile = SIRCADdata.PolygonArrayNew(PolyRec).HaiFile
        HaiRec = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec
        StaFile = SIRCADdata.PolygonArrayNew(PolyRec).StaFile
        StaRec = SIRCADdata.PolygonArrayNew(PolyRec).StaRec
        Buzai1 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai1
        FgoID = SIRCADdata.PolygonArrayNew(PolyRec).FgoID
        FgoName = SIRCADdata.PolygonArrayNew(PolyRec).FgoName
        Buzai2 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai2
        SinSx = SIRCADdata.PolygonArrayNew(PolyRec).SinSx
        SinSy = SIRCADdata.PolygonArrayNew(PolyRec).SinSy
        SinSz = SIRCADdata.PolygonArrayNew(PolyRec).SinSz
        SinEx = SIRCADdata.PolygonArrayNew(PolyRec).SinEx
        SinEy = SIRCADdata.PolygonArrayNew(PolyRec).SinEy
        SinEz = SIRCADdata.PolygonArrayNew(PolyRec).SinEz

        inFlag = False
        AnaX = 0
        AnaY = 0
        Zidx = 0
        ZoneID = 0

        TmpFC = 0
        b2 = 0
        d2 = 0
        TmpKijyunFc = 0
        AAX = 0
        AAY = 0

        FfFlag = False
        '新規判定用フラグをリセット
        NewFlg = False
        Kizon = False   '既存判定用フラグをリセット
        RcHflag = False   'RchaiFlgフラグリセット

        bf = 0
        b1 = 0
        df = 0
        d1 = 0

        '---------------------------------------------------------------------------
        ' 代表部材格納行(HaiRec)から通り・層を取得
        ' AnaX          :X通りを格納
        ' AnaY          :Y通りを格納
        ' Zidx          :層インデックスを格納
        '---------------------------------------------------------------------------
        Call ScadTool.AIndToriz(HaiRec, AnaX, AnaY, Zidx)

        ' FCCSTA records take their section from FCCsta and their position record from FCChai,
        ' which is indexed by grid only. All other records use the RC arrays, indexed by grid and
        ' by floor Zidx.
        If StaFile = "FCCSTA" Then    'FCCフラグの設定
            inFlag = True
            SIRCADdata.FCCH = SIRCADdata.FCChai(AnaX, AnaY)
            SIRCADdata.RCS = SIRCADdata.FCCsta(StaRec)

        Else
            'v2.18
            SIRCADdata.RCH = SIRCADdata.RChai(AnaX, AnaY, Zidx)
            SIRCADdata.RCF = SIRCADdata.RCfks(AnaX, AnaY, Zidx)
            SIRCADdata.RCS = SIRCADdata.RCsta(StaRec)

        End If

        ' The full dimensions and the 1 dimensions all start from the section's Dx and Dy.
        bf = SIRCADdata.RCS.Dx
        df = SIRCADdata.RCS.Dy
        b1 = SIRCADdata.RCS.Dx
        d1 = SIRCADdata.RCS.Dy

        Dim flg As Boolean

        ' Hold branch: when StructureFlg is True and the position is outside the converted
        ' skeleton area, the method returns True without registering anything, so the caller
        ' continues. MakeBuzaiStructure passes False and never takes this branch.
        If StructureFlg Then
            '代表構造が作成されている通り・層でなければ配置点保留
            flg = False
            If ScadTool.CheckConvertArea(AnaX, AnaY, Zidx, SIRCADdata.ConvAllSkeleton) Then
                flg = True
            End If
            If Not flg Then
                MakeRcHasira = True
                Exit Function
            End If
        End If


        ' The floor name comes from the Z grid names at Zidx, and it is registered with its index
        ' before the member dictionaries use it as a key.
        FloorName2 = SIRCADdata.Tnam.Z(Zidx)
        ExcelData.AddFloor_Dictionary_Kai(FloorName2, Zidx)


        '-----------------------------------------------------------------------
        ' 柱のコンクリート強度を設定
        '-----------------------------------------------------------------------
        For dou = 1 To UBound(SIRCADdata.MaterialArray_Conc)
            ' Scans the 1-based material list and takes the first entry for this polygon; for
            ' example, ConcFC 24 gives the text Fc24. With no match, the FC value loaded from the
            ' section record stays, and an empty list skips the loop.
            If SIRCADdata.MaterialArray_Conc(dou).PolyRec = PolyRec Then
                SIRCADdata.RCS.FC = "Fc" & CStr(SIRCADdata.MaterialArray_Conc(dou).ConcFC)
                Exit For
            End If
        Next dou

        ' Rebar kinds are resolved from the polygon record; the hoop and stirrup material lookup
        ' also takes the section's BHKEI.
        SIRCADdata.RCS.Syukin = GetRebKind(SIRCADdata.PolygonArrayNew(PolyRec).Syukin) 'v2.18
        SIRCADdata.RCS.ObiAba = GetRebarMaterialColumnHoopStirrup(SIRCADdata.PolygonArrayNew(PolyRec).ObiAbara, SIRCADdata.RCS.BHKEI)

        ' Per floor, only the first section seen for a given FgoName is stored. Later columns with
        ' the same floor and name leave the stored entry unchanged.
        If ExcelData.SS3Datas_Column_RC.ContainsKey(FloorName2) Then
            If ExcelData.SS3Datas_Column_RC(FloorName2).ContainsKey(FgoName) Then
            Else
                ExcelData.SS3Datas_Column_RC(FloorName2).Add(FgoName, SIRCADdata.RCS)
            End If
        Else
            ' A floor seen for the first time gets a new inner dictionary that already holds this
            ' section.
            Dim tmpdic As New Dictionary(Of String, ScadSTAStructure.RCxSTA)
            tmpdic.Add(FgoName, SIRCADdata.RCS)
            ExcelData.SS3Datas_Column_RC.Add(FloorName2, tmpdic)
        End If

        'グリッド表示用符号dictionaryを登録する
        If ExcelData.SS3Datas_Column_Grid.ContainsKey(String.Format("{0}-{1}-{2}", FloorName2, SIRCADdata.Tnam.X(AnaX), SIRCADdata.Tnam.Y(AnaY))) Then
        Else
            ' The grid key joins the floor, X and Y grid names; for example, floor 3F at grid X2
            ' and Y1 gives 3F-X2-Y1. The first FgoName stored for a position is kept, and later
            ' ones are ignored.
            ExcelData.SS3Datas_Column_Grid.Add(String.Format("{0}-{1}-{2}", FloorName2, SIRCADdata.Tnam.X(AnaX), SIRCADdata.Tnam.Y(AnaY)), FgoName)
        End If

        MakeRcHasira = True

    End Function
#End Region

End Class
End Namespace
