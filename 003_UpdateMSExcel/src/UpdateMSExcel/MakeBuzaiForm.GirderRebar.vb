' Converts the girder rebar records in SIRCADdata.Detail3DArrayNew_Gir into per-floor material
' names in SIRCADdata.MaterialArray_Rebar_Floor, and reads the main-bar names back out.
' MakeTekin_rebar_Gir makes two passes over the 1-based girder array. The first pass counts
' girders that touch a conversion area to size the progress bar. The second pass writes a material
' name for each main bar and stirrup into a slot chosen by the girder's start floor, its direction
' and the bar diameter. GetRebarMaterialGirderMain reads the main-bar slots, so it returns
' converted values only after MakeTekin_rebar_Gir has run, and the converter also drives the
' form's Guage and GuageLbl controls.
Option Strict On

Imports s = UpdateMSExcel.ScadTool

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm

    Private Structure DistofSide
        Dim Dist As Double
        Dim StartPoint As Integer
        Dim EndPoint As Integer

    End Structure

    '梁鉄筋
    Private Function MakeTekin_rebar_Gir() As Boolean
        ' Slots are keyed by floor (the girder's StZ), direction and diameter, so when several
        ' girders on one floor share a direction and diameter, the girder processed last wins.
        ' Example: girders 3 and 7 both on floor 2, X direction, diameter "22", with materials A
        ' then B; Shukin_X.D22 of floor 2 ends up as GetRebarName(B).
        Dim HasHenkan As Boolean
        Dim kotei_max, kotei_now As Integer
        Dim RName As String
        Dim Hoko As Boolean = False
        Dim Shudan As String
        Dim SarArray As String
        Dim TotalNumOfGirderArray As Integer
        Dim LoopOfAllGir As Integer = 1

        Dim StartTime As Date

        ' Girder entries are read from index 1 through this count; a count of 0 skips both passes,
        ' leaves the gauge maximum at 0 and still returns True.
        TotalNumOfGirderArray = SIRCADdata.Detail3DArrayNewNum_Gir
        StartTime = Now()

        kotei_now = 0
        ' The result starts as False and becomes True only at the very end, after both passes
        ' complete.
        MakeTekin_rebar_Gir = False

        Dim i As Integer = 0, j As Integer = 0, Kai As Integer = 0
        Dim k, StartX, StartY, EndX, EndY, StartZ, EndZ, Hoko2 As Integer

        ' The label is repainted explicitly because the loops below keep the UI thread busy, so
        ' normal paint messages would not be handled in time.
        GuageLbl.Text = "梁鉄筋変換中..."
        GuageLbl.Refresh()


        ' Pumps the message queue for about one second so the new label and any pending window
        ' messages are handled before the long loops start; this delay is paid on every call. The
        ' StartTime set here also seeds the three-second DoEvents timer used in the second pass.
        StartTime = Now()
        Do
            Application.DoEvents()
        Loop Until Now > DateAdd(DateInterval.Second, 1, StartTime)


        'Gauge用数カウント
        kotei_max = 0
        '元データSIRCADdataの梁の数だけループ
        For LoopOfAllGir = 1 To TotalNumOfGirderArray
            ' First pass: only coordinates are needed to decide whether this girder falls inside a
            ' conversion area.
            StartX = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).StX
            EndX = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).EnX
            StartY = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).StY
            EndY = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).EnY
            StartZ = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).StZ
            EndZ = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).EnZ

            ' Reset per girder so a hit on one girder is not carried into the count for the next.
            HasHenkan = False
            ' Only the start floor is checked; the XY rectangle is scanned on that single level.
            Kai = StartZ
            ' Min and Max make the inclusive scan work whichever way round the girder's ends are
            ' stored. Example: StX=5, EnX=3, StY=2, EnY=2 scans cells (3,2), (4,2) and (5,2).
            For i = Math.Min(StartX, EndX) To Math.Max(StartX, EndX)
                For j = Math.Min(StartY, EndY) To Math.Max(StartY, EndY)
                    ' A single cell inside the area described by SIRCADdata.ConvAllRebar is enough
                    ' to count the girder.
                    If s.CheckConvertArea(i, j, Kai, SIRCADdata.ConvAllRebar) Then
                        HasHenkan = True
                    End If
                    ' Leaves the Y loop at the first hit; the check on the X loop then leaves that
                    ' loop too, so with a hit at (4,2) cell (5,2) is never tested.
                    If HasHenkan = True Then Exit For
                Next
                If HasHenkan = True Then Exit For
            Next

            ' kotei_max ends as the number of girders with at least one cell in the conversion
            ' area and becomes the gauge maximum.
            If HasHenkan Then kotei_max = kotei_max + 1

        Next

        ' Value is reset to 0 before Maximum is set; kotei_max is never negative, so 0 stays a
        ' valid value.
        Guage.Minimum = 0
        Guage.Value = 0
        ' A maximum of 0, when no girder touches the area, is allowed; the Math.Min clamp below
        ' then pins Value to 0.
        Guage.Maximum = kotei_max
        Guage.Style = ProgressBarStyle.Blocks

        kotei_now = 0

        '元データSIRCADdataの梁の数だけループ
        For LoopOfAllGir = 1 To TotalNumOfGirderArray
            ' Second pass repeats the coordinate reads for the current girder.
            StartX = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).StX
            EndX = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).EnX
            StartY = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).StY
            EndY = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).EnY
            StartZ = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).StZ
            EndZ = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).EnZ
            ' StO decides direction: 1 selects the Y slots and any other value selects the X
            ' slots.
            Hoko2 = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).StO

            ' HasHenkan is set to True here, so this pass converts every girder, not only those
            ' counted in the first pass.
            HasHenkan = True

            If HasHenkan Then
                kotei_now = kotei_now + 1

                ' Because every girder is processed while kotei_max counts only those in the area,
                ' kotei_now can exceed the maximum; Math.Min keeps Value inside the ProgressBar
                ' range. Example: 10 girders with 6 in the area gives a bar that fills at girder 6
                ' and stays full.
                Guage.Value = Math.Min(kotei_now, Guage.Maximum)
                Guage.Refresh()

                ' The label shows progress against kotei_max, so in the same example it can read
                ' 8/6.
                GuageLbl.Text = "梁鉄筋変換中...  " & CStr(kotei_now) & "/" & CStr(kotei_max)
                GuageLbl.Refresh()


                ' Pumps messages at most once every three seconds rather than once per girder,
                ' keeping the window responsive without slowing the loop; StartTime is reset after
                ' each pump.
                If Now() > DateAdd(DateInterval.Second, 3, StartTime) Then
                    Application.DoEvents()
                    StartTime = Now()
                End If

                '変換する
                '主筋
                If SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ShukinNum > 0 Then
                    ' Shukin is read from 1 to ShukinNum; each bar's Tkei is compared as a bare
                    ' number string such as "13", with no leading D.
                    For k = 1 To SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ShukinNum
                        '径を取得
                        RName = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).Shukin(k).Tkei
                        Shudan = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).Shukin(k).Mate
                        ' Direction picks the Y or X set, and within it the diameter string picks
                        ' the field. A string matching none of the listed values writes nothing,
                        ' so the slot keeps whatever an earlier girder wrote.
                        If Hoko2 = 1 Then
                            If RName = "9" Then
                                ' Each write stores GetRebarName of the bar's Mate at index
                                ' StartZ, so StartZ must be a valid index into
                                ' MaterialArray_Rebar_Floor.
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D9 = GetRebarName(Shudan)
                            ElseIf RName = "10" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D10 = GetRebarName(Shudan)
                            ElseIf RName = "13" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D13 = GetRebarName(Shudan)
                            ElseIf RName = "16" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D16 = GetRebarName(Shudan)
                            ElseIf RName = "10" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D19 = GetRebarName(Shudan)
                            ElseIf RName = "19" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D19 = GetRebarName(Shudan)
                            ElseIf RName = "22" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D22 = GetRebarName(Shudan)
                            ElseIf RName = "25" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D25 = GetRebarName(Shudan)
                            ElseIf RName = "29" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D29 = GetRebarName(Shudan)
                            ElseIf RName = "32" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D32 = GetRebarName(Shudan)
                            ElseIf RName = "35" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D35 = GetRebarName(Shudan)
                            ElseIf RName = "38" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D38 = GetRebarName(Shudan)
                            ElseIf RName = "41" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_Y.D41 = GetRebarName(Shudan)
                            End If

                        Else
                            ' Same mapping as the Y branch, taken when StO is anything other than
                            ' 1, including 0.
                            If RName = "9" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D9 = GetRebarName(Shudan)
                            ElseIf RName = "10" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D10 = GetRebarName(Shudan)
                            ElseIf RName = "13" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D13 = GetRebarName(Shudan)
                            ElseIf RName = "16" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D16 = GetRebarName(Shudan)
                            ElseIf RName = "10" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D19 = GetRebarName(Shudan)
                            ElseIf RName = "19" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D19 = GetRebarName(Shudan)
                            ElseIf RName = "22" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D22 = GetRebarName(Shudan)
                            ElseIf RName = "25" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D25 = GetRebarName(Shudan)
                            ElseIf RName = "29" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D29 = GetRebarName(Shudan)
                            ElseIf RName = "32" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D32 = GetRebarName(Shudan)
                            ElseIf RName = "35" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D35 = GetRebarName(Shudan)
                            ElseIf RName = "38" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D38 = GetRebarName(Shudan)
                            ElseIf RName = "41" Then
                                SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.Shukin_X.D41 = GetRebarName(Shudan)
                            End If
                        End If

                    Next

                End If

                'あばら筋
                If SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ObiAbaraBlockN > 0 Then
                    ' Stirrup blocks are read from 1 to ObiAbaraBlockN; each block's HoopMark
                    ' chooses which name function converts its material.
                    For k = 1 To SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ObiAbaraBlockN

                        '径を取得
                        RName = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ObiAbara(k).HoopMark
                        Shudan = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ObiAbara(k).Mate
                        ' A HoopMark of "D" converts Mate with GetRebarName; any other mark uses
                        ' GetRebarNameKoukyoudo instead, while the diameter always comes from
                        ' Hoop.
                        If RName = "D" Then
                            ' RName is reused: it first held the mark and now holds the diameter
                            ' string from Hoop, again without a D prefix.
                            RName = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ObiAbara(k).Hoop
                            If Hoko2 = 1 Then
                                If RName = "9" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D9 = GetRebarName(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D10 = GetRebarName(Shudan)
                                ElseIf RName = "13" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D13 = GetRebarName(Shudan)
                                ElseIf RName = "16" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D16 = GetRebarName(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D19 = GetRebarName(Shudan)
                                ElseIf RName = "19" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D19 = GetRebarName(Shudan)
                                ElseIf RName = "22" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D22 = GetRebarName(Shudan)
                                ElseIf RName = "25" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D25 = GetRebarName(Shudan)
                                ElseIf RName = "29" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D29 = GetRebarName(Shudan)
                                ElseIf RName = "32" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D32 = GetRebarName(Shudan)
                                ElseIf RName = "35" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D35 = GetRebarName(Shudan)
                                ElseIf RName = "38" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D38 = GetRebarName(Shudan)
                                ElseIf RName = "41" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D41 = GetRebarName(Shudan)
                                End If

                            Else
                                If RName = "9" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D9 = GetRebarName(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D10 = GetRebarName(Shudan)
                                ElseIf RName = "13" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D13 = GetRebarName(Shudan)
                                ElseIf RName = "16" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D16 = GetRebarName(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D19 = GetRebarName(Shudan)
                                ElseIf RName = "19" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D19 = GetRebarName(Shudan)
                                ElseIf RName = "22" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D22 = GetRebarName(Shudan)
                                ElseIf RName = "25" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D25 = GetRebarName(Shudan)
                                ElseIf RName = "29" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D29 = GetRebarName(Shudan)
                                ElseIf RName = "32" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D32 = GetRebarName(Shudan)
                                ElseIf RName = "35" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D35 = GetRebarName(Shudan)
                                ElseIf RName = "38" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D38 = GetRebarName(Shudan)
                                ElseIf RName = "41" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D41 = GetRebarName(Shudan)
                                End If
                            End If

                        Else

                            ' Same diameter lookup as the "D" branch; only the name function
                            ' differs. Both branches write to the same ObiAbara_X and ObiAbara_Y
                            ' fields, so a later block overwrites an earlier one of the same
                            ' diameter whatever its mark.
                            RName = SIRCADdata.Detail3DArrayNew_Gir(LoopOfAllGir).ObiAbara(k).Hoop

                            If Hoko2 = 1 Then
                                If RName = "9" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D9 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D10 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "13" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D13 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "16" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D16 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D19 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "19" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D19 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "22" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D22 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "25" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D25 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "29" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D29 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "32" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D32 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "35" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D35 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "38" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D38 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "41" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_Y.D41 = GetRebarNameKoukyoudo(Shudan)
                                End If
                            Else
                                If RName = "9" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D9 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D10 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "13" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D13 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "16" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D16 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "10" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D19 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "19" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D19 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "22" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D22 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "25" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D25 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "29" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D29 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "32" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D32 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "35" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D35 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "38" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D38 = GetRebarNameKoukyoudo(Shudan)
                                ElseIf RName = "41" Then
                                    SIRCADdata.MaterialArray_Rebar_Floor(StartZ).Gir.ObiAbara_X.D41 = GetRebarNameKoukyoudo(Shudan)
                                End If
                            End If

                        End If


                    Next

                End If
            End If
        Next

        ' Reached once every girder has been processed.
        MakeTekin_rebar_Gir = True

    End Function

#Region "2014/06考慮らくらく計算クラス用の筋違いの単位鉄筋"

    ''' <summary>
    ''' Returns True without reading or writing any data, so a caller checking its result always
    ''' sees success.
    ''' </summary>
    Private Function MakeTekin_rebar_Kiso_Kui() As Boolean

        MakeTekin_rebar_Kiso_Kui = True

    End Function

#End Region

    ''' <summary>
    ''' Reads a girder main-bar material name for one floor and direction. Unlike the converter, kei
    ''' must carry the D prefix, as in "D25". A hoko of 1 reads Shukin_Y and 0 reads Shukin_X, while
    ''' any other hoko or an unlisted kei returns an empty string. Example: (3, "D25", 0) returns
    ''' Shukin_X.D25 of floor 3 as written by MakeTekin_rebar_Gir, or whatever that field already
    ''' held if no girder on floor 3 had a "25" main bar.
    ''' </summary>
    Private Function GetRebarMaterialGirderMain(ByVal floor As Integer, ByVal kei As String, ByVal hoko As Integer) As String
        ' This is the result when no branch matches.
        Dim g As String = ""
        If hoko = 1 Then
            If kei = "D9" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D9
            ElseIf kei = "D10" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D10
            ElseIf kei = "D13" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D13
            ElseIf kei = "D16" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D16
            ElseIf kei = "D19" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D19
            ElseIf kei = "D22" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D22
            ElseIf kei = "D25" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D25
            ElseIf kei = "D29" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D29
            ElseIf kei = "D32" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D32
            ElseIf kei = "D35" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D35
            ElseIf kei = "D38" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D38
            ElseIf kei = "D41" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D41
            End If
        ElseIf hoko = 0 Then
            ' hoko 0 is tested explicitly, so values such as 2 fall through both branches and
            ' return the empty default.
            If kei = "D9" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D9
            ElseIf kei = "D10" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D10
            ElseIf kei = "D13" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D13
            ElseIf kei = "D16" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D16
            ElseIf kei = "D19" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D19
            ElseIf kei = "D22" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D22
            ElseIf kei = "D25" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D25
            ElseIf kei = "D29" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D29
            ElseIf kei = "D32" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D32
            ElseIf kei = "D35" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D35
            ElseIf kei = "D38" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D38
            ElseIf kei = "D41" Then
                g = SIRCADdata.MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D41
            End If
        End If
        Return g
    End Function


End Class
End Namespace
