' Converts polygon records in SIRCADdata.PolygonArrayNew into steel member data. MakeSKoHari fills
' the shared SGS record with concrete grade, shape and a profile name. MakeBrace loads BRAC from
' BRACsta and calls the brace family steps. MakeVBrace stores VBS in ExcelData.SS3Datas_VBrace.
' Each of the three first resolves the record's placement file and record number into a floor
' index and a grid rectangle, tests the rectangle's cells with ScadTool.CheckConvertArea against
' ConvAllSkeleton, and drops the record if no cell passes. Results travel through shared fields
' such as YUKAH, KOBAH, KABEH, VBRAH, SGS, BRAC and Commons.BuzaiFlag. GetBraceHai reads BRAC.Pat,
' so BRAC must already hold the same record's section.
Imports System.Runtime.InteropServices

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "Declares"

#Region "内部データ変換"
    ''' <summary>
    ''' 斜め小梁生成
    ''' </summary>
    ''' <param name="PolyRec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeSKoHari(ByRef PolyRec As Integer) As Boolean
        ' This is the return value. The SkipKai label sets it to True, and that label is reached
        ' both by every skip and by falling through after a completed conversion.
        Dim ThisError As Boolean = False
        Dim FoundArea As Boolean = False
        '
        Dim SibouLX, SibouLY, SibouRX, SibouRY As Integer       'X,Y始終点
        Dim YukaZ As Integer
        '
        Dim LineID As Integer           '元データの線id(複数本ある場合連番が入る)
        Dim SolidNum As Integer         '複数ブレース分離連番
        Dim sc As Long                   '処理済みフラグ
        Dim HaiFile As String       '配置ファイル名
        Dim HaiRec As Integer       '配置ファイルレコードNO
        Dim StaFile As String
        Dim StaRec As Integer
        Dim FgoID As Integer        '符号レコード
        Dim FgoName As String       '符号キー
        Dim Buzai1 As Double        '部材幅
        Dim Buzai2 As Double        '部材せい
        Dim SinSx As Double         '始点
        Dim SinSy As Double
        Dim SinSz As Double
        Dim SinEx As Double         '終点
        Dim SinEy As Double
        Dim SinEz As Double
        Dim Det3DRec As Long
        '
        Dim SinTanPat As ScadPolyStructure.TekkotsuShape
        '
        Dim EmptyKaku As Boolean = False
        Dim YokoFlg As Boolean = False
        Dim SibouUpDown As Byte = 0

        ' Snapshot of the polygon record's fields. PolyRec must be a valid index into
        ' PolygonArrayNew.
        LineID = SIRCADdata.PolygonArrayNew(PolyRec).LineID
        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        '
        sc = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag
        HaiFile = SIRCADdata.PolygonArrayNew(PolyRec).HaiFile
        HaiRec = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec
        StaFile = SIRCADdata.PolygonArrayNew(PolyRec).StaFile
        StaRec = SIRCADdata.PolygonArrayNew(PolyRec).StaRec
        FgoID = SIRCADdata.PolygonArrayNew(PolyRec).FgoID
        FgoName = SIRCADdata.PolygonArrayNew(PolyRec).FgoName
        Buzai1 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai1
        Buzai2 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai2
        SinSx = SIRCADdata.PolygonArrayNew(PolyRec).SinSx
        SinSy = SIRCADdata.PolygonArrayNew(PolyRec).SinSy
        SinSz = SIRCADdata.PolygonArrayNew(PolyRec).SinSz
        SinEx = SIRCADdata.PolygonArrayNew(PolyRec).SinEx
        SinEy = SIRCADdata.PolygonArrayNew(PolyRec).SinEy
        SinEz = SIRCADdata.PolygonArrayNew(PolyRec).SinEz
        Det3DRec = SIRCADdata.PolygonArrayNew(PolyRec).Det3DRec

        ' Records with either of these two FgoName values jump straight to SkipKai, so they return
        ' True without touching SGS or Commons.BuzaiFlag.
        Select Case FgoName
            Case "B999", "B888"
                GoTo SkipKai
        End Select

        SibouLX = 0
        SibouLY = 0
        SibouRX = 0
        SibouRY = 0
        '
        YukaZ = 0
        SibouUpDown = 0
        '
        Dim Hz As Integer = 0
        Dim Hx As Integer = 0
        Dim FoundKoseibuTypeArea As Boolean = False
        Dim TaipePat As String = ""
        Dim Heichi As Integer = 0       '0:X方向　1:Y方向

        Dim ix1 As Integer = 0

        ' HaiFile is trimmed by NoSpc before matching. Each branch yields a floor YukaZ and a
        ' rectangle SibouLX..SibouRX by SibouLY..SibouRY. Any other file name leaves only cell
        ' (0,0) on floor 0 to be tested.
        Select Case MyboxLib.NoSpc(HaiFile)
            Case "KOBAHAI"
                Dim tmpgirderArea As Integer = 0
                Dim tmpLengthsx As Integer = 0
                Dim tofAll As Integer = 0
                Dim tofCount As Integer = 0
                ' Walks the per-floor counts in KOBAnum as running totals to find which floor
                ' holds the global record HaiRec. Example: counts 3, 0, 2 give ranges 1..3, none,
                ' and 4..5, so HaiRec 5 picks floor 3 with local position 5 - 4 + 1 = 2.
                For ix1 = 1 To UBound(SIRCADdata.KOBAnum)
                    If SIRCADdata.KOBAnum(ix1) > 0 Then
                        ' tofCount is the first global number of this floor's group. For an empty
                        ' group it equals tofAll, a number already matched by an earlier group, so
                        ' for HaiRec of 1 or more an empty floor is never chosen.
                        tofCount = tofAll + 1
                    Else
                        tofCount = tofAll
                    End If
                    '
                    tofAll = tofAll + SIRCADdata.KOBAnum(ix1)
                    '
                    If tofCount <= HaiRec And HaiRec <= tofAll Then
                        tmpgirderArea = ix1
                        ' If no group contains HaiRec, the loop ends with both indices at 0 and
                        ' KOBAhai(0, 0) is read below.
                        tmpLengthsx = HaiRec - tofCount + 1
                        Exit For
                    End If
                Next

                YukaZ = tmpgirderArea


                Dim ujSin As Double = 0
                Dim ujCor As Double = 0
                ujSin = SinEx - SinSx
                ujCor = SinEy - SinSy
                If ujSin >= ujCor Then
                    Heichi = 0
                Else
                    Heichi = 1
                End If
                '
                FoundKoseibuTypeArea = True
                '
                SIRCADdata.KOBAH = SIRCADdata.KOBAhai(YukaZ, tmpLengthsx)
                SibouLX = SIRCADdata.KOBAH.STX
                SibouRX = SIRCADdata.KOBAH.ENX
                SibouLY = SIRCADdata.KOBAH.STY
                SibouRY = SIRCADdata.KOBAH.ENY
                ' Ordering the bounds matters because a For loop whose start is above its end runs
                ' zero times, which would leave FoundArea False and drop the record.
                If SibouLX > SibouRX Then
                    SibouLX = SIRCADdata.KOBAH.ENX
                    SibouRX = SIRCADdata.KOBAH.STX
                End If
                If SibouLY > SibouRY Then
                    SibouLY = SIRCADdata.KOBAH.ENY
                    SibouRY = SIRCADdata.KOBAH.STY
                End If

                '
                SibouUpDown = 1
            Case "YUKAHAI"
                'ねじれあり・なしを判定
                If Det3DRec <= 10000 Then
                    EmptyKaku = True
                End If
                '
                ScadTool.AIndNode(HaiRec, Hz, Hx, YukaZ)

                Dim ujSin As Double = 0
                Dim ujCor As Double = 0
                ujSin = SinEx - SinSx
                ujCor = SinEy - SinSy
                If ujSin >= ujCor Then
                    Heichi = 0
                Else
                    Heichi = 1
                End If


                SIRCADdata.YUKAH = SIRCADdata.YUKAhai(Hz, Hx, YukaZ)
                SibouLX = SIRCADdata.YUKAH.STX
                SibouRX = SIRCADdata.YUKAH.ENX
                SibouLY = SIRCADdata.YUKAH.STY
                SibouRY = SIRCADdata.YUKAH.ENY
                If SibouLX > SibouRX Then
                    SibouLX = SIRCADdata.YUKAH.ENX
                    SibouRX = SIRCADdata.YUKAH.STX
                End If
                If SibouLY > SibouRY Then
                    SibouLY = SIRCADdata.YUKAH.ENY
                    SibouRY = SIRCADdata.YUKAH.STY
                End If

                SibouUpDown = 2

                '片持ち梁の符号取得
                Try '2011/01/19
                    ' Both pin codes are reset to "0" first. They keep that value when no entry
                    ' matches or when anything in the Try body throws, because the Catch is empty.
                    SIRCADdata.YUKAH.SIGL = "0"c
                    SIRCADdata.YUKAH.SIGR = "0"c
                    '
                    Dim tmpSTA As ScadSTAStructure.YUKAxSTA
                    Dim tmpKOBH As ScadSTAStructure.YUKAxKOBARIH
                    Dim Nval As Byte            '分割番号
                    Dim NSval As Byte           '分割開始「成」
                    '
                    If Det3DRec <= 10000 Then
                        Nval = CByte(Det3DRec \ 100)                        '分割番号
                        ' When the low two digits are 00, the result is -1 and CByte raises
                        ' OverflowException. The same happens for any part outside 0 to 255.
                        ' Either way the Catch swallows the exception and the pins stay "0".
                        NSval = CByte(Det3DRec Mod 100 - 1)                 '分割開始「成」
                    Else
                        NSval = CByte((Det3DRec - 10000) \ 100 - 1)
                        Nval = CByte((Det3DRec - 10000) Mod 100)
                    End If
                    '
                    For Each tmpSTA In SIRCADdata.YUKAsta
                        '
                        If tmpSTA.FUGO = SIRCADdata.YUKAH.FUGO Then
                            For Each tmpKOBH In tmpSTA.KOBH
                                ' Above 10000 only TORI "X" entries match, otherwise only "Y". STJ
                                ' must also equal NSval and TORIS must equal Nval. CChar keeps the
                                ' first character of each pin string.
                                If Det3DRec > 0 Then
                                    If Det3DRec > 10000 Then
                                        If tmpKOBH.TORI = "X" And tmpKOBH.STJ = NSval And tmpKOBH.TORIS = Nval Then
                                            SIRCADdata.YUKAH.SIGL = CChar(tmpKOBH.LPIN)
                                            SIRCADdata.YUKAH.SIGR = CChar(tmpKOBH.RPIN)
                                            Exit For
                                        End If
                                    Else
                                        If tmpKOBH.TORI = "Y" And tmpKOBH.STJ = NSval And tmpKOBH.TORIS = Nval Then
                                            SIRCADdata.YUKAH.SIGL = CChar(tmpKOBH.LPIN)
                                            SIRCADdata.YUKAH.SIGR = CChar(tmpKOBH.RPIN)
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                Catch ex As Exception
                End Try


            Case "KABEGHAI"
                ' AGhiRec gives the direction Heichi of the record itself, which indexes KABEhai.
                ScadTool.AGhiRec(HaiRec, Hz, Hx, YukaZ, Heichi)
                '
                SIRCADdata.KABEH = SIRCADdata.KABEhai(Hz, Hx, YukaZ, Heichi)
                SibouLX = SIRCADdata.KABEH.Xi
                SibouLY = SIRCADdata.KABEH.Yi
                SibouRX = SIRCADdata.KABEH.Xj
                SibouRY = SIRCADdata.KABEH.Yj
                If SibouLX > SibouRX Then
                    SibouLX = SIRCADdata.KABEH.Xj
                    SibouRX = SIRCADdata.KABEH.Xi
                End If
                If SibouLY > SibouRY Then
                    SibouLY = SIRCADdata.KABEH.Yj
                    SibouRY = SIRCADdata.KABEH.Yi
                End If
                '
                SibouUpDown = 3
        End Select

        TaipePat = SIRCADdata.Tnam.Z(YukaZ)

        Dim Hx2 As Integer = 0
        Dim Hz2 As Integer = 0
        Hz2 = YukaZ
        ' Scans the rectangle column by column against floor Hz2 and stops at the first accepted
        ' cell. Example: bounds 2..3 by 5..5 test (2,5), then (3,5). Reusing Hx and Hz as loop
        ' variables overwrites the grid indices set above.
        For Hx = SibouLX To SibouRX
            For Hz = SibouLY To SibouRY
                If ScadTool.CheckConvertArea(Hx, Hz, Hz2, SIRCADdata.ConvAllSkeleton) = True Then
                    FoundArea = True
                End If
                If FoundArea = True Then Exit For
            Next
            If FoundArea = True Then Exit For
        Next


        ' With no cell in the conversion area, the record is dropped before any section data is
        ' loaded, and the function still returns True.
        If FoundArea = False Then
            GoTo SkipKai
        End If

        ' The trimmed section file picks both the source table copied into the shared SGS and the
        ' Commons.BuzaiFlag value. Any other file jumps to SkipKHLoop, which bypasses ThisError =
        ' True, so this is the only path that returns False.
        Dim strBeamFA As String = MyboxLib.NoSpc(StaFile)

        Select Case strBeamFA
            Case "SBBSTA" '２階梁
                SIRCADdata.SGS = SIRCADdata.SBBsta(StaRec)
                Commons.BuzaiFlag = "BBB"
            Case "SCBSTA"
                SIRCADdata.SGS = SIRCADdata.SCBsta(StaRec)
                Commons.BuzaiFlag = "CBB"
            Case Else
                GoTo SkipKHLoop
        End Select

        Dim MatLoop As Integer = 1
        SIRCADdata.SGS.IsBeam = True
        ' The first concrete material entry tied to this same PolyRec sets FC, for example ConcFC
        ' 24 gives "Fc24". With no such entry, FC keeps whatever the copied section record held.
        For MatLoop = 1 To UBound(SIRCADdata.MaterialArray_Conc)
            If SIRCADdata.MaterialArray_Conc(MatLoop).PolyRec = PolyRec Then
                SIRCADdata.SGS.FC = "Fc" & CStr(SIRCADdata.MaterialArray_Conc(MatLoop).ConcFC)
                Exit For
            End If
        Next

        Dim SinTypeStr As String

        SinTanPat = ScadPolyStructure.TekkotsuShape.NoType
        ' A bare "C" is rewritten here to a handed channel code based on the placement file,
        ' because GetSType_Girder would map a plain "C" to H.
        SinTypeStr = SIRCADdata.SGS.CTP
        '
        Select Case SinTypeStr
            Case "C"            '汎用溝形梁；インポート時にCL問題有り（場所で確定）
                Select Case MyboxLib.NoSpc(HaiFile)
                    Case "KOBAHAI"
                        SinTypeStr = "CR"
                    Case "YUKAHAI"
                        ' Det3DRec above 10000 gives "CR". Anything else, including 0, gives "CL".
                        Select Case Det3DRec
                            Case Is > 10000     'z方向上
                                SinTypeStr = "CR"
                            Case Else           'z方向下
                                SinTypeStr = "CL"
                        End Select
                    Case "KABEGHAI"
                        SinTypeStr = "CL"
                End Select
        End Select
        ' YokoFlg stays False in this function, so the profile name never takes the (横) form here.
        SinTanPat = GetSType_Girder(SinTypeStr)
        SIRCADdata.SGS.ProfileName = GetProfileName_Girder(SIRCADdata.SGS.CHH, _
                                                    SIRCADdata.SGS.CBB, SIRCADdata.SGS.CTW, _
                                                    SIRCADdata.SGS.CTF, YokoFlg, SinTanPat)
        '

        SIRCADdata.SGS.Hoko = -1
        '
SkipKai:
        ' A completed conversion also falls through to this label, so the function reports True
        ' whether the record was converted or skipped.
        ThisError = True

SkipKHLoop:
        MakeSKoHari = ThisError
        Exit Function
    End Function

    ''' <summary>
    ''' 配置ファイルに該当するベースタイプを返す
    ''' </summary>
    ''' <param name="Hx"></param>
    ''' <param name="Bx"></param>
    ''' <param name="twx"></param>
    ''' <param name="tfx"></param>
    ''' <param name="yokoFlg"></param>
    ''' <param name="tShape"></param>
    ''' <returns></returns>
    ''' <remarks>形鋼形状モード層のファミリ定義にあっているかのチェックは
    ''' ファミリ生成時に行う。
    ''' </remarks>
    Private Function GetProfileName_Girder(ByVal Hx As Single, ByVal Bx As Single, _
                                           ByVal twx As Single, ByVal tfx As Single, _
                                           ByVal yokoFlg As Boolean, ByVal tShape As ScadPolyStructure.TekkotsuShape) As String
        ' Stays empty for any shape not handled below, such as NoType, so the caller then receives
        ' an empty profile name.
        Dim tmpProName As String = ""

        ' Box_x and Box_y share one format. The name is a fixed shape prefix, an optional (横)
        ' marker, then H*B*tw*tf.
        If tShape = ScadPolyStructure.TekkotsuShape.Box_x _
            Or tShape = ScadPolyStructure.TekkotsuShape.Box_y Then                      '角形鋼管
            '
            If yokoFlg = True Then
                ' {0,3} right-aligns to at least 3 characters, and ToString("0") rounds to a whole
                ' number. F1 gives one decimal padded to width 4. Example: H 200, B 100, tw 6, tf
                ' 9 gives "200*100* 6.0* 9.0". Longer values are not cut, and number formatting
                ' follows the current culture.
                tmpProName = String.Format("SSC鉄骨梁-角型鋼管(横){0,3}*{1,3}*{2,4}*{3,4}", _
                                         Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))

            Else
                tmpProName = String.Format("SSC鉄骨梁-角型鋼管{0,3}*{1,3}*{2,4}*{3,4}", _
                                         Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))

            End If

        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Pipe Then                       '鋼管

            ' Pipe names carry only Hx and twx; Bx and tfx are ignored.
            If yokoFlg = True Then
                tmpProName = String.Format("SSC鉄骨梁-鋼管(横){0,3}*{1,4}", Hx.ToString("0"), twx.ToString("F1"))
            Else
                tmpProName = String.Format("SSC鉄骨梁-鋼管{0,3}*{1,4}", Hx.ToString("0"), twx.ToString("F1"))

            End If

        ElseIf tShape = ScadPolyStructure.TekkotsuShape.H Then                          'H形鋼
            If yokoFlg = True Then
                tmpProName = String.Format("SSC鉄骨梁-H形鋼(横){0,3}*{1,3}*{2,4}*{3,4}", _
                                        Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))
            Else
                tmpProName = String.Format("SSC鉄骨梁-H形鋼{0,3}*{1,3}*{2,4}*{3,4}", _
                                        Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))

            End If

        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Channel_L Then                  '溝形鋼L
            If yokoFlg = True Then
                tmpProName = String.Format("SSC鉄骨梁-溝形鋼L(横){0,3}*{1,3}*{2,4}*{3,4}", _
                                        Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))

            Else
                tmpProName = String.Format("SSC鉄骨梁-溝形鋼L{0,3}*{1,3}*{2,4}*{3,4}", _
                                        Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))

            End If

        ElseIf tShape = ScadPolyStructure.TekkotsuShape.Channel_R Then                  '溝形鋼R
            If yokoFlg = True Then
                tmpProName = String.Format("SSC鉄骨梁-溝形鋼R(横){0,3}*{1,3}*{2,4}*{3,4}", _
                                        Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))

            Else
                tmpProName = String.Format("SSC鉄骨梁-溝形鋼R{0,3}*{1,3}*{2,4}*{3,4}", _
                                        Hx.ToString("0"), Bx.ToString("0"), twx.ToString("F1"), tfx.ToString("F1"))
            End If
        End If

        Return tmpProName

    End Function

    ''' <summary>
    ''' 鉄骨断面形状
    ''' </summary>
    ''' <param name="SCPat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSType_Girder(ByVal SCPat As String) As ScadPolyStructure.TekkotsuShape
        ' Matching is exact and case sensitive. "B"/"7" and "P"/"8" are aliases, and every other
        ' code, including an unresolved "C" or an empty string, falls to H. Box_y and NoType are
        ' never returned.
        If SCPat = "B" Or SCPat = "7" Then          '角形鋼管
            Return ScadPolyStructure.TekkotsuShape.Box_x
        ElseIf SCPat = "P" Or SCPat = "8" Then      '鋼管
            Return ScadPolyStructure.TekkotsuShape.Pipe
        ElseIf SCPat = "CL" Then                        '溝形鋼
            Return ScadPolyStructure.TekkotsuShape.Channel_L
        ElseIf SCPat = "CR" Then                    '溝形鋼
            Return ScadPolyStructure.TekkotsuShape.Channel_R
        Else   'H形鋼
            Return ScadPolyStructure.TekkotsuShape.H
        End If

    End Function

    ''' <summary>
    ''' 水平ブレース生成
    ''' </summary>
    ''' <param name="PolyRec"></param>
    ''' <returns></returns>
    ''' <remarks>非表示類は、斜め小梁で使用される事はないため、コードしていない</remarks>
    Private Function MakeBrace(ByRef PolyRec As Integer) As Boolean
        ' The SkipKaiten label runs after a skip and after the family steps alike, so this
        ' function returns True on every path.
        Dim ThisError As Boolean = False
        '
        Dim LineID As Integer   '元データの線id(複数本ある場合連番が入る)
        Dim SolidNum As Integer     '複数ブレース分離連番
        Dim sc As Long           '処理済みフラグ
        Dim HaiFile As String   '配置ファイル名
        Dim HaiRec As Integer       '配置ファイルレコードNO
        Dim StaFile As String
        Dim StaRec As Integer
        Dim FgoID As Integer        '符号レコード
        Dim FgoName As String       '符号キー
        Dim Buzai1 As Double        '部材幅
        Dim Buzai2 As Double        '部材せい
        Dim SinSx As Double         '始点
        Dim SinSy As Double
        Dim SinSz As Double
        Dim SinEx As Double         '終点
        Dim SinEy As Double
        Dim SinEz As Double
        Dim FoundArea As Boolean = False
        Dim Buzai As String = ""
        '
        Dim YukaZ As Integer = 0
        Dim Hz As Integer = 0
        Dim Hx As Integer = 0
        Dim IX As Integer = 0

        LineID = SIRCADdata.PolygonArrayNew(PolyRec).LineID
        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        '
        sc = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag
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

        YukaZ = 0
        '
        Hx = 0
        Hz = 0
        IX = 0

        ' HaiFile is compared here as is, without NoSpc. This path takes only the floor from
        ' AIndNodeTN and reads HBRAhai by floor and the raw HaiRec. It then copies just the four
        ' end indices into the shared YUKAH, leaving YUKAH's other fields unchanged.
        If HaiFile = "HBRAHAI" Then
            ScadTool.AIndNodeTN(HaiFile, HaiRec, YukaZ, IX)
            SIRCADdata.HBRA = SIRCADdata.HBRAhai(YukaZ, HaiRec)
            SIRCADdata.YUKAH.STX = SIRCADdata.HBRA.STX
            SIRCADdata.YUKAH.STY = SIRCADdata.HBRA.STY
            SIRCADdata.YUKAH.ENX = SIRCADdata.HBRA.ENX
            SIRCADdata.YUKAH.ENY = SIRCADdata.HBRA.ENY
        Else
            ' Otherwise the whole shared YUKAH is replaced by the floor grid record at the indices
            ' AIndNode derives.
            ScadTool.AIndNode(HaiRec, Hz, Hx, YukaZ)
            SIRCADdata.YUKAH = SIRCADdata.YUKAhai(Hz, Hx, YukaZ)
        End If

        ' BRAC is loaded before the area test, so it changes even for records that are then
        ' skipped.
        SIRCADdata.BRAC = SIRCADdata.BRACsta(StaRec)
        '
        '筋交いはつねに符号は１つと考える
        Dim Hx2 As Integer = 0
        Dim Hz2 As Integer = 0
        Hz2 = YukaZ
        ' Each range is taken low to high, so the cells are tested whichever end is larger.
        For Hx = Math.Min(SIRCADdata.YUKAH.STX, SIRCADdata.YUKAH.ENX) To Math.Max(SIRCADdata.YUKAH.STX, SIRCADdata.YUKAH.ENX)
            For Hz = Math.Min(SIRCADdata.YUKAH.STY, SIRCADdata.YUKAH.ENY) To Math.Max(SIRCADdata.YUKAH.STY, SIRCADdata.YUKAH.ENY)
                If ScadTool.CheckConvertArea(Hx, Hz, YukaZ, SIRCADdata.ConvAllSkeleton) = True Then
                    FoundArea = True

                End If
                If FoundArea = True Then Exit For
            Next
            If FoundArea = True Then Exit For
        Next
        '
        If FoundArea = False Then
            ' A record with no cell in the conversion area skips both family steps and still
            ' returns True.
            GoTo SkipKaiten
        End If

        Buzai = SIRCADdata.Tnam.Z(YukaZ)
        ' The shared flag is set to "BRAC" before the family steps run.
        Commons.BuzaiFlag = "BRAC"
        ' The status label is cleared, shown and repainted, and DoEvents lets the form process
        ' pending messages so the text appears before the step starts.
        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = "構造フレーム(水平ブレース)ファミリロード中..."
        GuageLbl2.Refresh()
        Application.DoEvents()
        '
        LoadBraceFamilySymbol(PolyRec, YukaZ)
        '
        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()


        ' Same label pattern for the second step. Symbol loading runs before instance creation,
        ' for the same PolyRec and floor.
        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = "構造フレーム(水平ブレース)ファミリ配置中..."
        GuageLbl2.Refresh()
        Application.DoEvents()
        '
        CreateBraceFamilyInstance(PolyRec, YukaZ)
        '
        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()
        '
SkipKaiten:
        ThisError = True
        MakeBrace = ThisError
        Exit Function

    End Function

    Private Sub CreateBraceFamilyInstance(ByVal PolyRec As Integer, _
                                        ByVal hz As Integer)

    End Sub

    Private Sub LoadBraceFamilySymbol(ByVal PolyRec As Integer, ByVal Hz As Integer)

    End Sub

    ''' <summary>
    ''' Derives a brace's start and end points from the solids of record PolyRec according to the
    ''' shared BRAC.Pat, then shifts both by the Commons origin. The six ByRef outputs are added
    ''' into, not reset, so they must be zero on entry for the averaged patterns.
    ''' </summary>
    Private Sub GetBraceHai(ByVal PolyRec As Integer, _
                            ByRef STX As Double, ByRef STY As Double, ByRef STZ As Double, _
                            ByRef ENX As Double, ByRef ENY As Double, ByRef ENZ As Double)
        Dim SNum As Integer = 0
        Dim ix As Integer = 0
        Dim JX As Integer = 0
        Dim ForRange As Integer = 0
        '
        Dim SolidNum As Integer = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        ix = 0
        SNum = 0
        ForRange = 0

        ' ForRange is the divisor for the summed corner points, with four points per solid per
        ' end. The sums are true averages only when SolidNum times 4 equals ForRange; for example,
        ' L needs 2 solids and 2M needs 6. Patterns not listed here, R and P included, leave it 0.
        Select Case SIRCADdata.BRAC.Pat
            Case "H", "BH", "M"
                ForRange = 12

            Case "B"
                ForRange = 16
            Case "L"
                ForRange = 8
            Case "2L"
                ForRange = 16
            Case "2M"
                ForRange = 24
            Case "C"
                ForRange = 20
        End Select

        JX = 0
        Select Case SIRCADdata.BRAC.Pat
            ' R and P take vertex 1 and vertex 2 of the first solid directly as the ends, with no
            ' averaging.
            Case "R", "P"
                STX = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).xyz(1).X
                STY = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).xyz(1).Y
                STZ = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).xyz(1).Z
                ENX = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).xyz(2).X
                ENY = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).xyz(2).Y
                ENZ = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).xyz(2).Z
            Case Else
                SNum = 0
                ' Vertices 1 to 4 of each solid add into the start and vertices 5 to 8 into the
                ' end. Example: L with SolidNum 2 sums 8 points per end, and dividing by 8 gives
                ' their centroid.
                For SNum = 1 To SolidNum
                    For ix = 1 To 4
                        STX = STX + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SNum).xyz(ix).X
                        STY = STY + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SNum).xyz(ix).Y
                        STZ = STZ + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SNum).xyz(ix).Z
                    Next
                    For ix = 5 To 8
                        ENX = ENX + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SNum).xyz(ix).X
                        ENY = ENY + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SNum).xyz(ix).Y
                        ENZ = ENZ + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SNum).xyz(ix).Z
                    Next
                Next

                ' This is Double division, so a pattern outside both lists leaves ForRange at 0
                ' and yields Infinity or NaN rather than an exception.
                STX = STX / ForRange
                STY = STY / ForRange
                STZ = STZ / ForRange
                ENX = ENX / ForRange
                ENY = ENY / ForRange
                ENZ = ENZ / ForRange
        End Select

        '原点分の移動
        STX = STX + ConvertTool.inch2mm(Commons.RevitOriginX)
        STY = STY + ConvertTool.inch2mm(Commons.RevitOriginY)
        STZ = STZ + ConvertTool.inch2mm(Commons.RevitOriginZ)
        ENX = ENX + ConvertTool.inch2mm(Commons.RevitOriginX)
        ENY = ENY + ConvertTool.inch2mm(Commons.RevitOriginY)
        ENZ = ENZ + ConvertTool.inch2mm(Commons.RevitOriginZ)

    End Sub

    ''' <summary>
    ''' Resolves a vertical brace record like MakeBrace does, but records the section VBS in
    ''' ExcelData.SS3Datas_VBrace under the floor name and FgoName instead of running family steps.
    ''' It returns True on every path.
    ''' </summary>
    Private Function MakeVBrace(ByRef PolyRec As Integer) As Boolean
        Dim ThisError As Boolean = False
        '
        Dim LineID As Integer   '元データの線id(複数本ある場合連番が入る)
        Dim SolidNum As Integer     '複数ブレース分離連番
        Dim sc As Long           '処理済みフラグ
        Dim HaiFile As String   '配置ファイル名
        Dim HaiRec As Integer       '配置ファイルレコードNO
        Dim StaFile As String
        Dim StaRec As Integer
        Dim FgoID As Integer        '符号レコード
        Dim FgoName As String       '符号キー
        Dim Buzai1 As Double        '部材幅
        Dim Buzai2 As Double        '部材せい
        Dim SinSx As Double         '始点
        Dim SinSy As Double
        Dim SinSz As Double
        Dim SinEx As Double         '終点
        Dim SinEy As Double
        Dim SinEz As Double
        Dim FoundArea As Boolean = False
        Dim Buzai As String = ""
        '
        Dim YukaZ As Integer = 0
        Dim Hz As Integer = 0
        Dim Hx As Integer = 0
        Dim IX As Integer = 0

        LineID = SIRCADdata.PolygonArrayNew(PolyRec).LineID
        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        '
        sc = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag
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

        YukaZ = 0
        '
        Hx = 0
        Hz = 0
        IX = 0

        ' The VVTHAI path takes the floor from AIndNodeTN, reads VVThai by floor and the raw
        ' HaiRec, and copies only the four end indices into the shared VBRAH. Otherwise AGhiRec's
        ' fifth output, IX, becomes the last index into VBRAhai.
        If HaiFile = "VVTHAI" Then
            ScadTool.AIndNodeTN(HaiFile, HaiRec, YukaZ, IX)
            SIRCADdata.VVTH = SIRCADdata.VVThai(YukaZ, HaiRec)
            SIRCADdata.VBRAH.STX = SIRCADdata.VVTH.STX
            SIRCADdata.VBRAH.STY = SIRCADdata.VVTH.STY
            SIRCADdata.VBRAH.ENX = SIRCADdata.VVTH.ENX
            SIRCADdata.VBRAH.ENY = SIRCADdata.VVTH.ENY
        Else
            ScadTool.AGhiRec(HaiRec, Hz, Hx, YukaZ, IX)
            SIRCADdata.VBRAH = SIRCADdata.VBRAhai(Hz, Hx, YukaZ, IX)
        End If

        ' VBS is loaded before the area test, so it changes even for records that are then
        ' skipped.
        SIRCADdata.VBS = SIRCADdata.VBRAsta(StaRec)
        '
        '筋交いはつねに符号は１つと考える
        For Hx = Math.Min(SIRCADdata.VBRAH.STX, SIRCADdata.VBRAH.ENX) To Math.Max(SIRCADdata.VBRAH.STX, SIRCADdata.VBRAH.ENX)
            For Hz = Math.Min(SIRCADdata.VBRAH.STY, SIRCADdata.VBRAH.ENY) To Math.Max(SIRCADdata.VBRAH.STY, SIRCADdata.VBRAH.ENY)
                If ScadTool.CheckConvertArea(Hx, Hz, YukaZ, SIRCADdata.ConvAllSkeleton) = True Then
                    FoundArea = True
                End If
                If FoundArea = True Then Exit For
            Next
            If FoundArea = True Then Exit For
        Next
        '
        If FoundArea = False Then
            GoTo SkipVBraceLoop
        End If
        '
        Buzai = SIRCADdata.Tnam.Z(YukaZ)

        'ExcelData.SS3Datas_VBrace 重複防止 KeyはFGO（4桁符号）　18/09/17 
        If ExcelData.SS3Datas_VBrace.ContainsKey(Buzai) Then
            If ExcelData.SS3Datas_VBrace(Buzai).ContainsKey(FgoName) Then
            Else
                ExcelData.SS3Datas_VBrace(Buzai).Add(FgoName, SIRCADdata.VBS)
            End If
        Else
            Dim SS3Datas_Ka_add As New Dictionary(Of String, ScadSTAStructure.VBRAxSTA)
            SS3Datas_Ka_add.Add(FgoName, SIRCADdata.VBS)
            ExcelData.SS3Datas_VBrace.Add(Buzai, SS3Datas_Ka_add)
        End If

SkipVBraceLoop:
        MakeVBrace = True
        Exit Function

    End Function

    Private Sub CreateVBraceFamilyInstance(ByVal PolyRec As Integer, _
                                        ByVal hz As Integer)

    End Sub

    Private Sub LoadVBraFamilySymbol(ByVal PolyRec As Integer, ByVal Hz As Integer)

    End Sub

#End Region

#End Region


End Class
End Namespace
