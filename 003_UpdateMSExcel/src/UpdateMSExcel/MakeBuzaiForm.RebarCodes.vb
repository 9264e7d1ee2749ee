' Converts rebar codes from the shared model data into material-grade names and writes them into
' the per-floor material table, one slot per bar diameter. The letter-code helpers (GetRebKind,
' GetRebKind2, GetRebarMaterialColumnHoopStirrup) map grade letters or bar-type prefixes to grade
' names, and ConvRebarType2Integer splits a hoop count code into X and Y counts. MakeTekin must
' run first: it resizes MaterialArray_Rebar_Floor by floor count and then calls the column pass
' and the girder pass. The column pass reads Detail3DArrayNew_Col, keeps only elements whose start
' point passes CheckConvertArea, and fills each element's floor entry (indexed by StZ) while
' driving the Guage progress bar.
Option Strict Off
Option Explicit On

Imports UpdateMSExcel.SIRCADdata
Imports UpdateMSExcel.Commons
Imports UpdateMSExcel.ScadTool
Imports System.Runtime.InteropServices
Imports ADODB
Imports System.Data.OleDb
Imports C1.C1Excel
Imports System.String

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    '   commonからの移管
    Private Function GetConvFugo(ByVal Buzai As String, ByVal Z As String, ByVal PreFugo As String) As String
        ' Stays empty when Buzai names no known table or no row matches, so callers get "" rather
        ' than Nothing.
        Dim ReturnValue As String = ""
        ' Starts as a one-element array so the scan below runs zero times (1 To 0) when Buzai
        ' matches no Case.
        Dim neko() As SIRCADReadFile.subReadLogFileStructure = New SIRCADReadFile.subReadLogFileStructure(0) {}
        ' Each case swaps neko for the lookup table of that member kind; any other Buzai value
        ' leaves the placeholder in place.
        Select Case Buzai
            Case "FFF"
                ReDim neko(UBound(Commons.ConvFugo.FFF))
                neko = Commons.ConvFugo.FFF
            Case "CCC"
                ReDim neko(UBound(Commons.ConvFugo.CCC))
                neko = Commons.ConvFugo.CCC
            Case "GGG"
                ReDim neko(UBound(Commons.ConvFugo.GGG))
                neko = Commons.ConvFugo.GGG
            Case "CGG"
                ReDim neko(UBound(Commons.ConvFugo.CGG))
                neko = Commons.ConvFugo.CGG
            Case "FGG"
                ReDim neko(UBound(Commons.ConvFugo.FGG))
                neko = Commons.ConvFugo.FGG
            Case "CFG"
                ReDim neko(UBound(Commons.ConvFugo.CFG))
                neko = Commons.ConvFugo.CFG
            Case "BBB"
                ReDim neko(UBound(Commons.ConvFugo.BBB))
                neko = Commons.ConvFugo.BBB
            Case "CBB"
                ReDim neko(UBound(Commons.ConvFugo.CBB))
                neko = Commons.ConvFugo.CBB
            Case "FBB"
                ReDim neko(UBound(Commons.ConvFugo.FBB))
                neko = Commons.ConvFugo.FBB
            Case "CFB"
                ReDim neko(UBound(Commons.ConvFugo.CFB))
                neko = Commons.ConvFugo.CFB
            Case "WALL"
                ReDim neko(UBound(Commons.ConvFugo.WALL))
                neko = Commons.ConvFugo.WALL
            Case "SLAB"
                ReDim neko(UBound(Commons.ConvFugo.SLAB))
                neko = Commons.ConvFugo.SLAB
            Case "VBRA"
                ReDim neko(UBound(Commons.ConvFugo.VBRA))
                neko = Commons.ConvFugo.VBRA
            Case "BRAC"
                ReDim neko(UBound(Commons.ConvFugo.BRAC))
                neko = Commons.ConvFugo.BRAC
        End Select
        Dim i As Integer
        ' Index 0 is skipped, so the tables are read as 1-based.
        For i = 1 To UBound(neko)
            ' Both the floor key Z and the incoming code must match; the first matching row wins
            ' and later duplicates are never reached.
            If neko(i).Z = Z AndAlso neko(i).sirFugo = PreFugo Then
                ReturnValue = neko(i).orgFugo
                Exit For
            End If
        Next i
        Return ReturnValue
    End Function
    '========================================================================
    'コード番号を数値に換算する
    ' 2009-05-22
    '2012-03-15 Mod...幹ファイル指定時、大梁筋や小梁筋にコード文字が含まれていると正常に読み込めない問題を修正
    '========================================================================
    ''' <summary>
    ''' コード番号を数値に換算する
    ''' </summary>
    ''' <param name="Type">鉄筋コード</param>
    ''' <param name="HoopX">フープコードX</param>
    ''' <param name="HoopY">フープコードY</param>
    ''' <remarks></remarks>
    Friend Shared Sub ConvRebarType2Integer(ByVal Type As String, ByRef HoopX As Integer, ByRef HoopY As Integer)
        'grep:変数ローカル宣言
        Dim intDash As Integer
        ' The parsed whole code, and later the tens part of it, scaled back up by ten.
        Dim m_HoopX As Integer
        Dim m_HoopY As Integer

        ' Only the first "S" is removed, and the first "s" after it, so "S34" and "34s" both parse
        ' as 34, but "SS34" leaves one "S" behind, the parse fails and both outputs become 0.
        If Type.Contains("S") Then
            intDash = Type.IndexOf("S")
            Type = Type.Remove(intDash, 1)
        End If
        If Type.Contains("s") Then
            intDash = Type.IndexOf("s")
            Type = Type.Remove(intDash, 1)
        End If

        'grep:整数変換
        Int32.TryParse(Type, m_HoopX)

        'grep:m_HoopXの数字判定
        If m_HoopX = 2 Or m_HoopX = 3 Or m_HoopX = 4 Or m_HoopX = 5 Or m_HoopX = 6 Or m_HoopX = 7 Or m_HoopX = 8 Or m_HoopX = 9 Then
            ' A single digit from 2 to 9 means the same count in both directions, e.g. "4" gives
            ' HoopX = 4 and HoopY = 4.
            HoopX = m_HoopX
            HoopY = m_HoopX
        ElseIf m_HoopX > 10 Then
            ' The tens part goes to X and the units digit to Y: for 34, Floor(3.4) * 10 = 30, so
            ' HoopX = 3 and HoopY = 4; for 123 the result is HoopX = 12 and HoopY = 3.
            m_HoopY = Math.Floor(m_HoopX / 10) * 10
            HoopX = m_HoopY / 10
            HoopY = m_HoopX - m_HoopY
        Else
            ' 0, 1, 10, negative values and unparsable text all end here, so the ByRef outputs are
            ' always overwritten.
            HoopX = 0
            HoopY = 0
        End If

    End Sub
    '========================================================================
    'NEセルの鉄筋名称の文字数値を取り出す
    ' 2009-05-22
    '========================================================================
    ''' <summary>
    ''' NEセルの鉄筋名称の文字数値を取り出す
    ''' </summary>
    ''' <param name="strValue">鉄筋情報を保持する文字列</param>
    ''' <returns>鉄筋径</returns>
    ''' <remarks></remarks>
    Private Function ConvRebarStr2Integer(ByVal strValue As String) As Double
        ' Collects only the digits and dots in order, so "D13" becomes "13" and "D10.5" becomes
        ' "10.5".
        Dim intValue As String = ""
        For i As Integer = 0 To strValue.Length - 1
            ' Letters, spaces and signs are dropped, so digits on both sides of a letter join
            ' together, e.g. "D13@200" gives "13200".
            If strValue.Substring(i, 1) = "0" Or strValue.Substring(i, 1) = "1" Or strValue.Substring(i, 1) = "2" Or strValue.Substring(i, 1) = "3" Or _
               strValue.Substring(i, 1) = "4" Or strValue.Substring(i, 1) = "5" Or strValue.Substring(i, 1) = "6" Or strValue.Substring(i, 1) = "7" Or _
               strValue.Substring(i, 1) = "8" Or strValue.Substring(i, 1) = "9" Or strValue.Substring(i, 1) = "." Then
                intValue = intValue & strValue.Substring(i, 1)
            End If
        Next i
        ConvRebarStr2Integer = 0
        Dim dKei As Double = 0
        ' An empty string, or one with more than one dot such as "1.2.3", fails to parse and
        ' leaves the result at 0.
        Double.TryParse(intValue, dKei)
        Return dKei
    End Function
    '========================================================================
    '鉄筋材質の変換 sircad(A,B,C) を addeus(SR235,…) に変換  2012-03-20
    '========================================================================
    'commonからの移管
    ''' <summary>
    ''' 鉄筋の種類を数値から文字列に変換
    ''' </summary>
    ''' <param name="Kind">鉄筋の種類</param>
    ''' <returns>鉄筋の文字列</returns>
    ''' <remarks></remarks>
    Private Function GetRebKind(ByVal Kind As String) As String
        ' An unknown or empty letter falls through every Case and returns "".
        Dim ReturnValue As String = ""
        Select Case Kind
            Case "A"
                ReturnValue = "SR235"
            Case "B"
                ReturnValue = "SRR235"
            Case "C"
                ReturnValue = "SR295"
            Case "D"
                ReturnValue = "SD235"
            Case "E"
                ReturnValue = "SDR235"
            Case "F"
                ReturnValue = "SD295A"
            Case "G"
                ReturnValue = "SD295B"
            Case "H"
                ReturnValue = "SDR295"
            Case "I"
                ReturnValue = "SD345"
            Case "J"
                ReturnValue = "SDR345"
            Case "K"
                ReturnValue = "SD390"
            Case "L"
                ReturnValue = "SBPD"
            Case "M"
                ReturnValue = "SBPDN"
            Case "N"
                ReturnValue = "KSS"
            Case "O"
                ReturnValue = "UHY"
            Case "P"
                ReturnValue = "HIDEC"
            Case "Q"
                ReturnValue = "SD490" 'SEKISAI_2012_05 2012-05/17 コードが Nullであった事を修正
            Case "X"
                ReturnValue = "SPR1"
            Case "Y"
                ReturnValue = "SPR2"
            Case "Z"
                ReturnValue = "SPR3"
        End Select
        GetRebKind = ReturnValue
    End Function
    ''' <summary>
    ''' KIGO returns the bar-type prefix that was found; the return value is the grade name.
    ''' </summary>
    Private Function GetRebKind2(ByVal Kind As String, ByRef KIGO As String) As String
        ' Stays "" when Kind has none of the prefixes and is not a single grade letter;
        ' GetRebarMaterialColumnHoopStirrup relies on that "" to try its fallback.
        Dim ReturnValue As String = ""
        ' "D" is the prefix left in place when no other prefix is found, e.g. for "D13".
        KIGO = "D"
        '最初の文字から異形鉄筋の種類を取得
        '異形鉄筋の略称を返す

        If Kind.Contains("HDD") = True Then
            ' The longer prefixes are tested before the single letters they contain ("HDD" before
            ' "H", "UD" and "UH" before "U"), because Contains would otherwise match the shorter
            ' one first; "UH13" gives UHY and not SBPD.
            ReturnValue = "HIDEC"
            KIGO = "HDD"
            '常識で考えて 2012-03-20
        ElseIf Kind.Contains("RB") = True Then
            ReturnValue = "SBPDN"
            KIGO = "RB"
        ElseIf Kind.Contains("UD") = True Then
            ReturnValue = "SBPD"
            KIGO = "UD"
        ElseIf Kind.Contains("UH") = True Then
            ReturnValue = "UHY"
            KIGO = "UH"
        ElseIf Kind.Contains("H") = True Then
            ReturnValue = "HIDEC"
            KIGO = "H"
        ElseIf Kind.Contains("K") = True Then
            ReturnValue = "SBPDN"
            KIGO = "K"
        ElseIf Kind.Contains("S") Then
            ReturnValue = "KSS"
            KIGO = "S"
        ElseIf Kind.Contains("U") = True Then
            ReturnValue = "SBPD"
            KIGO = "U"
        End If

        ' A Kind that is exactly one grade letter overrides the prefix result but not KIGO: "H"
        ' first gets HIDEC with KIGO "H", then ends as SDR295 with KIGO still "H"; "K" likewise
        ' ends as SD390.
        Select Case Kind
            Case "A"
                ReturnValue = "SR235"
            Case "B"
                ReturnValue = "SRR235"
            Case "C"
                ReturnValue = "SR295"
            Case "D"
                ReturnValue = "SD235"
            Case "E"
                ReturnValue = "SDR235"
            Case "F"
                ReturnValue = "SD295A"
            Case "G"
                ReturnValue = "SD295B"
            Case "H"
                ReturnValue = "SDR295"
            Case "I"
                ReturnValue = "SD345"
            Case "J"
                ReturnValue = "SDR345"
            Case "K"
                ReturnValue = "SD390"
            Case "L"
                ReturnValue = "SBPD"
            Case "M"
                ReturnValue = "SBPDN"
            Case "N"
                ReturnValue = "KSS"
            Case "O"
                ReturnValue = "UHY"
            Case "P"
                ReturnValue = "HIDEC"
            Case "Q"
                ReturnValue = "SD490" 'SEKISAI_2012_05 2012-05/17 コードが Nullであった事を修正
            Case "X"
                ReturnValue = "SPR1"
            Case "Y"
                ReturnValue = "SPR2"
            Case "Z"
                ReturnValue = "SPR3"
        End Select

        ' The result is the prefix match, the single-letter override, or "".
        GetRebKind2 = ReturnValue
    End Function
    ''' <summary>
    ''' Chooses a hoop or stirrup grade from the diameter text first and from the material letter
    ''' second.
    ''' </summary>
    Private Function GetRebarMaterialColumnHoopStirrup(ByVal ObiAbara As String, ByVal kei As String) As String
        Dim ReturnValue As String = ""
        Dim KIGO As String = ""
        ' KIGO is filled in but not used here; only the grade name matters.
        ReturnValue = GetRebKind2(kei, KIGO)
        ' For a plain bar such as kei "D13" the prefix lookup gives "", so ObiAbara "I" then gives
        ' "SD345".
        If ReturnValue = "" Then
            ReturnValue = GetRebKind(ObiAbara)
        End If

        Return ReturnValue
    End Function


    Private Sub Guage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Guage.Click

    End Sub


    ''' <summary>
    ''' The ReDim without Preserve clears every floor entry and gives indices 0 to Nspz + 1, so each
    ''' run starts from an empty table and any StZ in that range can be written.
    ''' </summary>
    Private Function MakeTekin() As Boolean

        'SIRCAD変換用配列
        ReDim SIRCADdata.MaterialArray_Rebar_Floor(SIRCADdata.Nspz + 1)
        ' The column pass runs before the girder pass; both write into the array sized just above.
        MakeTekin_rebar_Col()
        MakeTekin_rebar_Gir()

        ' Returns True whatever the two passes return.
        MakeTekin = True
    End Function
    ''' <summary>
    ''' Each column is handled in two passes over the same 1-based array: one counts the elements in
    ''' the conversion area for the progress bar maximum, the other converts them.
    ''' </summary>
    Private Function MakeTekin_rebar_Col() As Boolean
        Dim cnt3Dcheck As Integer
        Dim SNOW As DateTime
        Dim ifExec As Boolean
        Dim ConvCnt As Integer
        Dim ConvMax As Integer
        Dim ii As Integer
        ii = 1

        '------------------ 部材データコンバート
        ConvMax = Detail3DArrayNewNum_Col
        ' SNOW is the reference time for both the one-second wait below and the three-second event
        ' pump in the second pass.
        SNOW = Now()
        ConvCnt = 0
        ifExec = False
        GuageLbl.Text = "柱鉄筋変換中..."
        GuageLbl.Refresh()
        SNOW = Now()
        ' Spins for about one second while pumping messages so the new label text is painted
        ' before the long work starts.
        Do
            Application.DoEvents()
        Loop While Now <= DateAdd(DateInterval.Second, 1, SNOW)

        ' The counting pass checks only the start point (StX, StY, StZ) against the area; the end
        ' coordinates are read but play no part in the choice.
        cnt3Dcheck = 0
        ii = 1

        Do While ii <= ConvMax
            Dim Sti_SRC As Integer, Eni_SRC As Integer
            Dim Stj_SRC As Integer, Enj_SRC As Integer
            Dim Stz_SRC As Integer, Enz_SRC As Integer
            Sti_SRC = Detail3DArrayNew_Col(ii).StX
            Eni_SRC = Detail3DArrayNew_Col(ii).EnX
            Stj_SRC = Detail3DArrayNew_Col(ii).StY
            Enj_SRC = Detail3DArrayNew_Col(ii).EnY
            Stz_SRC = Detail3DArrayNew_Col(ii).StZ
            Enz_SRC = Detail3DArrayNew_Col(ii).EnZ
            ifExec = False
            ' ConvAllRebar is passed along to CheckConvertArea with each start point.
            If CheckConvertArea(Sti_SRC, Stj_SRC, Stz_SRC, ConvAllRebar) = True Then
                ifExec = True
            End If
            If ifExec = True Then
                cnt3Dcheck = cnt3Dcheck + 1
            End If
            ii = ii + 1
        Loop

        ' The maximum equals the count from the first pass, so ConvCnt can never go past it, since
        ' the second pass uses the same test.
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = cnt3Dcheck
        Guage.Style = ProgressBarStyle.Blocks
        ConvCnt = 0

        ii = 1
        ' Only the elements inside the conversion area are converted in this pass, matching the
        ' progress count above.
        Do While ii <= ConvMax
            ' The same start-point test is repeated here, so the counted and the converted
            ' elements match one for one.
            Dim Sti_SRC As Integer, Eni_SRC As Integer
            Dim Stj_SRC As Integer, Enj_SRC As Integer
            Dim Stz_SRC As Integer, Enz_SRC As Integer
            Sti_SRC = Detail3DArrayNew_Col(ii).StX
            Eni_SRC = Detail3DArrayNew_Col(ii).EnX
            Stj_SRC = Detail3DArrayNew_Col(ii).StY
            Enj_SRC = Detail3DArrayNew_Col(ii).EnY
            Stz_SRC = Detail3DArrayNew_Col(ii).StZ
            Enz_SRC = Detail3DArrayNew_Col(ii).EnZ
            ifExec = CheckConvertArea(Sti_SRC, Stj_SRC, Stz_SRC, ConvAllRebar)
            If ifExec = True Then
                ConvCnt = ConvCnt + 1
                Guage.Value = ConvCnt
                Guage.Refresh()
                GuageLbl.Text = "柱鉄筋変換中...  " & CStr(ConvCnt) & "/" & CStr(cnt3Dcheck)
                GuageLbl.Refresh()
                ' The message loop is pumped at most once every three seconds to keep the window
                ' responsive without slowing each element.
                If Now > DateAdd(DateInterval.Second, 3, SNOW) Then
                    Application.DoEvents()
                    SNOW = Now()
                End If
                ' Main bars are written to the Shukin_X slots of the floor given by the element's
                ' StZ; only the X-direction structure is filled.
                If Detail3DArrayNew_Col(ii).ShukinNum > 0 Then
                    Dim jj, iiii As Integer
                    jj = Detail3DArrayNew_Col(ii).ShukinNum
                    Dim localTkei As String
                    Dim localMate As String

                    ' Each bar's diameter text picks the slot and its material code becomes the
                    ' stored name, so a later bar of the same diameter on the same floor
                    ' overwrites an earlier one, from this element or from an earlier element on
                    ' that floor.
                    For iiii = 1 To jj
                        localTkei = Detail3DArrayNew_Col(ii).Shukin(iiii).Tkei
                        localMate = Detail3DArrayNew_Col(ii).Shukin(iiii).Mate

                        ' Diameter text matches exactly ("13", not "D13"); a diameter not listed,
                        ' such as "6", is skipped without any error.
                        Select Case localTkei
                            Case "9"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D9 = GetRebarName(localMate)
                            Case "10"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D10 = GetRebarName(localMate)
                            Case "13"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D13 = GetRebarName(localMate)
                            Case "16"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D16 = GetRebarName(localMate)
                            Case "10"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D19 = GetRebarName(localMate)
                            Case "19"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D19 = GetRebarName(localMate)
                            Case "22"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D22 = GetRebarName(localMate)
                            Case "25"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D25 = GetRebarName(localMate)
                            Case "29"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D29 = GetRebarName(localMate)
                            Case "32"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D32 = GetRebarName(localMate)
                            Case "35"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D35 = GetRebarName(localMate)
                            Case "38"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D38 = GetRebarName(localMate)
                            Case "41"
                                MaterialArray_Rebar_Floor(Stz_SRC).Col.Shukin_X.D41 = GetRebarName(localMate)
                        End Select
                    Next iiii

                End If '--- 帯筋処理 幹の場合一本のコードで表現している ---

                ' Hoop blocks go into the ObiAbara_X slots of the same floor entry, in block
                ' order, so the last block of a given diameter wins.
                If Detail3DArrayNew_Col(ii).ObiAbaraBlockN > 0 Then
                    Dim jj, iiii As Integer
                    jj = Detail3DArrayNew_Col(ii).ObiAbaraBlockN
                    Dim localTkei As String
                    Dim localMate As String

                    For iiii = 1 To jj
                        localTkei = Detail3DArrayNew_Col(ii).ObiAbara(iiii).HoopMark
                        localMate = Detail3DArrayNew_Col(ii).ObiAbara(iiii).Mate
                        ' A HoopMark of "D" marks an ordinary deformed bar: its diameter comes
                        ' from this block and its name from GetRebarName.
                        If localTkei = "D" Then
                            localTkei = Detail3DArrayNew_Col(ii).ObiAbara(iiii).Hoop
                            Select Case localTkei
                                Case "9"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D9 = GetRebarName(localMate)
                                Case "10"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D10 = GetRebarName(localMate)
                                Case "13"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D13 = GetRebarName(localMate)
                                Case "16"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D16 = GetRebarName(localMate)
                                Case "10"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D19 = GetRebarName(localMate)
                                Case "19"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D19 = GetRebarName(localMate)
                                Case "22"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D22 = GetRebarName(localMate)
                                Case "25"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D25 = GetRebarName(localMate)
                                Case "29"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D29 = GetRebarName(localMate)
                                Case "32"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D32 = GetRebarName(localMate)
                                Case "35"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D35 = GetRebarName(localMate)
                                Case "38"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D38 = GetRebarName(localMate)
                                Case "41"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D41 = GetRebarName(localMate)
                            End Select
                        Else
                            '幹の場合 X
                            localTkei = Detail3DArrayNew_Col(ii).ObiAbara(1).Hoop
                            ' Any other mark takes the diameter from block 1 for every block but
                            ' the material from the current block, and names it through
                            ' GetRebarNameKoukyoudo; so with two blocks, both land in block 1's
                            ' diameter slot and the second block's name is the one kept.
                            Select Case localTkei
                                Case "9"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D9 = GetRebarNameKoukyoudo(localMate)
                                Case "10"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D10 = GetRebarNameKoukyoudo(localMate)
                                Case "13"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D13 = GetRebarNameKoukyoudo(localMate)
                                Case "16"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D16 = GetRebarNameKoukyoudo(localMate)
                                Case "10"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D19 = GetRebarNameKoukyoudo(localMate)
                                Case "19"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D19 = GetRebarNameKoukyoudo(localMate)
                                Case "22"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D22 = GetRebarNameKoukyoudo(localMate)
                                Case "25"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D25 = GetRebarNameKoukyoudo(localMate)
                                Case "29"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D29 = GetRebarNameKoukyoudo(localMate)
                                Case "32"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D32 = GetRebarNameKoukyoudo(localMate)
                                Case "35"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D35 = GetRebarNameKoukyoudo(localMate)
                                Case "38"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D38 = GetRebarNameKoukyoudo(localMate)
                                Case "41"
                                    MaterialArray_Rebar_Floor(Stz_SRC).Col.ObiAbara_X.D41 = GetRebarNameKoukyoudo(localMate)
                            End Select
                        End If
                    Next iiii
                End If
            End If
            ' Elements outside the area are passed over here too, so each index is visited once in
            ' each pass.
            ii = ii + 1
        Loop

        ' Returns True once every element has been visited; an out-of-range StZ would raise an
        ' exception before this line.
        MakeTekin_rebar_Col = True
    End Function

End Class
End Namespace
