Option Strict Off
Option Explicit On

Imports ClientDll.DataDefine
Imports UpdateMSExcel.MyboxLib
Imports UpdateMSExcel.ScadHAIStructure

Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI

    ''' <summary>
    ''' Loads the per-span GGThai records from the binary file named by DataIO.ReadIn("GGTHAI_1")
    ''' into SIRCADdata.GGThai(span, n) and SIRCADdata.GGThaiInfo(span). It runs in two passes:
    ''' first it reads the header entry of every span to learn each span's count and head record,
    ''' then it reads each span's records from the data area. It returns True when the path is
    ''' non-empty and no exception occurs, and False for an empty path or any failure while reading.
    ''' </summary>
    Public Shared Function Access3GGThai() As Boolean

        Dim flg As Boolean = False
        Dim FilPath As String = ""
        Dim err As Boolean
        Dim Strm As Integer
        Strm = 0
        err = False

        Dim DWKG() As Integer
        Dim NKGTBL As Integer
        Dim ID As Long
        Dim IDA() As Long

        NKGTBL = 1

        ' The tables start at a minimal size, so callers see an empty GGThai when the path is
        ' empty, the file is absent or reading fails.
        ReDim SIRCADdata.GGThai(0, 0)
        ReDim DWKG(0)
        ReDim IDA(0)
        ' Every non-empty ReadIn here is matched by the ReadOut call after the Try block, whether
        ' or not the read succeeds.
        FilPath = DataIO.ReadIn("GGTHAI_1")

        If FilPath <> "" Then
            Try
                ' If the file does not exist, Strm stays 0, nothing is read and the tables keep
                ' their minimal size, yet flg still becomes True below.
                If Dir(FilPath) <> "" Then
                    Strm = FreeFile()
                    FileOpen(Strm, FilPath, OpenMode.Binary, , )
                End If
                If 0 < Strm Then
                    ' This first sizing uses the placeholder width 1; the real width is known only
                    ' after the header pass and is applied by the second ReDim below.
                    ReDim SIRCADdata.GGThai(SIRCADdata.Nspz + 1, NKGTBL)
                    ReDim DWKG(SIRCADdata.Nspz + 1)
                    ReDim IDA(SIRCADdata.Nspz + 1)
                    ReDim SIRCADdata.GGThaiInfo(SIRCADdata.Nspz + 1)
                    ' NKGTBL is reused from here on as a running maximum of the per-span record
                    ' counts.
                    NKGTBL = 0

                    Dim BR As Long
                    Dim I As Integer
                    ' There are Nspz + 2 header entries, indexed 0 to Nspz + 1, stored one after
                    ' another from file position 1. For example, entry 2 starts at 2 *
                    ' KORECxHAITIxLEN + 1.
                    For I = 0 To SIRCADdata.Nspz + 1
                        BR = I * KORECxHAITIxLEN + 1
                        SIRCADdata.GGThaiInfo(I).RecNum = ScadTool.FileGetInteger(Strm, BR)
                        SIRCADdata.GGThaiInfo(I).HeadRec = ScadTool.FileGetLong(Strm, BR)

                        DWKG(I) = SIRCADdata.GGThaiInfo(I).RecNum
                        IDA(I) = SIRCADdata.GGThaiInfo(I).HeadRec
                        ' The widest span decides the second dimension of GGThai. With counts 3, 0
                        ' and 7, for example, NKGTBL ends at 7.
                        If NKGTBL < DWKG(I) Then
                            NKGTBL = DWKG(I)
                        End If
                    Next I

                    ' ReDim without Preserve discards the placeholder array, so GGThai must be
                    ' filled only after this line.
                    ReDim SIRCADdata.GGThai(SIRCADdata.Nspz + 1, NKGTBL)
                    Dim I2 As Integer
                    For I = 0 To SIRCADdata.Nspz + 1
                        ' A count equal to &H2020 is treated as "no records". It is zeroed in
                        ' memory and in the header entry on disk, so later reads of the file see
                        ' 0.
                        If DWKG(I) = &H2020S Then
                            DWKG(I) = 0
                            SIRCADdata.GGThaiInfo(I).RecNum = DWKG(I)
                            SIRCADdata.GGThaiInfo(I).HeadRec = IDA(I)
                            ' ヘッダ情報を更新
                            BR = I * KORECxHAITIxLEN + 1
                            Dim Wdata As Short
                            Wdata = SIRCADdata.GGThaiInfo(I).RecNum
                            ' The header is rewritten as a 2-byte Short count followed by a 4-byte
                            ' Integer head record at BR + 2, matching the field order read in the
                            ' first pass.
                            FilePut(Strm, Wdata, BR)
                            BR = BR + 2
                            Dim lData As Integer
                            lData = SIRCADdata.GGThaiInfo(I).HeadRec
                            FilePut(Strm, lData, BR)
                            BR = BR + 4
                        End If
                        ' When a span's count is 0, this loop does not run and the span's row
                        ' stays at default values.
                        For I2 = 1 To DWKG(I)
                            ' HeadRec is 1-based, and the data area begins after a 512-byte block.
                            ' For HeadRec = 3 and I2 = 2, ID = 512 + 3 * GGTxHAITIxLEN + 1.
                            ID = 512 + (IDA(I) + I2 - 2) * GGTxHAITIxLEN + 1
                            ' The same ID is handed to every read in turn, so the order of these
                            ' assignments must match the record layout field by field.
                            SIRCADdata.GGThai(I, I2).Fugo = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 32, ID, True))
                            SIRCADdata.GGThai(I, I2).STX = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).STY = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Sdx = ScadTool.FileGetSingle(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Sdy = ScadTool.FileGetSingle(Strm, ID)
                            SIRCADdata.GGThai(I, I2).ENX = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).ENY = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Edx = ScadTool.FileGetSingle(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Edy = ScadTool.FileGetSingle(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Level = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).LW = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).DW = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).RW = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).UW = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).YORIS = ScadTool.FileGetSingle(Strm, ID)
                            SIRCADdata.GGThai(I, I2).LSUIHEI = ScadTool.FileGetSingle(Strm, ID)
                            SIRCADdata.GGThai(I, I2).RSUIHEI = ScadTool.FileGetSingle(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Kbr_L = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Kbr_D = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Kbr_R = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Kbr_U = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).LteiF = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).RteiF = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).GS_KEI = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).GS_U1 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GS_U2 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GS_U3 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GS_D1 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GS_D2 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GS_D3 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GE_KEI = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).GE_U1 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GE_U2 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GE_U3 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GE_D1 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GE_D2 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).GE_D3 = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).JOLF = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).JOLL = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).JORF = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).JORL = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).PST = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).PEN = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).SYORIT = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 1, ID, True))
                            SIRCADdata.GGThai(I, I2).SYORIS = ScadTool.FileGetInteger(Strm, ID)
                            SIRCADdata.GGThai(I, I2).Space = MyboxLib.NoSpc(ScadTool.FileGetString(Strm, 4, ID, True))

                            ' PST is reduced to two values: "0" stays "0", and anything else,
                            ' including an empty or blank field, becomes "1".
                            If SIRCADdata.GGThai(I, I2).PST = "0" Then
                                ' Nothing
                            Else
                                SIRCADdata.GGThai(I, I2).PST = "1"
                            End If

                            ' PEN is reduced the same way as PST: only "0" is kept, and every
                            ' other value becomes "1".
                            If SIRCADdata.GGThai(I, I2).PEN = "0" Then
                                ' nothing
                            Else
                                SIRCADdata.GGThai(I, I2).PEN = "1"
                            End If

                        Next I2
                    Next I

                End If
                ' This line is reached both after a full read and when the file was absent.
                flg = True
            Catch
                ' Any exception from opening, reading or writing back is caught here and leaves
                ' flg False. The tables may then be partly filled.
                err = True

            Finally
                ' The file is closed only if it was opened, which is detected by Strm being
                ' non-zero.
                If 0 < Strm Then
                    Dim strmA() As Integer = {Strm}
                    FileClose(strmA)
                End If
            End Try
            ' ReadOut runs after the file is closed and whenever ReadIn returned a path.
            DataIO.ReadOut("GGTHAI_1")
        End If

        ' The result is True only when the path was non-empty and no exception occurred.
        Access3GGThai = flg

        Exit Function
    End Function

    '***************************************
    '
    '  Access3KOBAThai - コア図面データ読込
    '
    '   分離帯及び歩車道境界線データをH.A.I.バイナリーファイル
    '   からメモリにセットする。
    '
    '   入力引数 : Non
    '   出力引数 : True  = 正常終了。
    '              False = 異常終了。
    '
    '***************************************
    Public Shared Function Access3KOBAThai() As Boolean

        Dim flg As Boolean = False
        Dim FilPath As String

        ' personacode is the column capacity of KOBAhai. It starts at 100 and later grows in steps
        ' of 100.
        Dim personacode As Integer = 100

        '最終レコードチェックパラメータ初期化
        ReDim SIRCADdata.KOBAhai(0, 0)
        ReDim SIRCADdata.KOBAnum(0)
        Dim KOBAIDA() As Long
        ReDim KOBAIDA(0)
        FilPath = DataIO.ReadIn("KOBTHAI_1")

        If FilPath <> "" Then
            If Dir(FilPath) <> "" Then
                ' The table is first sized 100 columns wide, which is why the resize below is
                ' skipped when 100 is already enough.
                ReDim SIRCADdata.KOBAhai(SIRCADdata.Nspz + 1, personacode)
                ReDim SIRCADdata.KOBAnum(SIRCADdata.Nspz + 1)
                ReDim KOBAIDA(SIRCADdata.Nspz + 1)

                Dim strm As Integer = FreeFile()

                ' The file is opened before the Try, so a failure to open propagates to the caller
                ' with no close and no ReadOut.
                FileOpen(strm, FilPath, OpenMode.Binary)
                ' There is no Catch here. A read or write error closes the file in Finally and
                ' then propagates, so flg is never set and ReadOut is skipped.
                Try
                ' 1回目読込みレコード数取得

                Dim I As Integer

                ' ダミーのCustRec()を宣言（レコードヘッダ読込み用）
                Dim CustRec As KORECxHAITI

                ' rcheck collects the largest per-span count from the header pass, taken before
                ' any &H2020 counts are zeroed.
                Dim rcheck As Integer = 0

                For I = 0 To SIRCADdata.Nspz + 1
                    ' レコードアドレス
                    Dim BR As Long
                    BR = I * KORECxHAITIxLEN + 1
                    CustRec.RecNum = ScadTool.FileGetInteger(strm, BR)
                    CustRec.HeadRec = ScadTool.FileGetLong(strm, BR)
                    SIRCADdata.KOBAnum(I) = CustRec.RecNum
                    KOBAIDA(I) = CustRec.HeadRec

                    ' 最大レコード数チェック
                    If rcheck < SIRCADdata.KOBAnum(I) Then
                        rcheck = SIRCADdata.KOBAnum(I)
                    End If

                Next I

                ' 納まる個数を算出
                personacode = 100
                ' The capacity is rounded up to a multiple of 100. A maximum count of 250 gives
                ' 100, 200, then 300, while a maximum of 0 or 100 leaves it at 100.
                Do Until personacode >= rcheck
                    personacode = personacode + 100
                Loop

                ' 1回目読込みレコード数取得 歩車道境界
                Dim J As Integer
                J = SIRCADdata.Nspz + 1

                ' A resize is needed only when the capacity grew past the 100 columns already
                ' allocated. The ReDim clears the array, which is fine because no records have
                ' been read yet.
                If Not personacode <= 100 Then
                    ReDim SIRCADdata.KOBAhai(J, personacode)
                End If

                For J = 0 To SIRCADdata.Nspz + 1
                    ' 再レコードチェック確認入力
                    If SIRCADdata.KOBAnum(J) = &H2020S Then
                        SIRCADdata.KOBAnum(J) = 0
                        CustRec.RecNum = SIRCADdata.KOBAnum(J)
                        CustRec.HeadRec = KOBAIDA(J)
                        ' ヘッダ情報を更新
                        Dim BR As Long
                        BR = J * KORECxHAITIxLEN + 1
                        Dim Wdata As Short
                        Wdata = CustRec.RecNum
                        ' The 2-byte count is written first, then the 4-byte head record at BR +
                        ' 2, matching the header read order.
                        FilePut(strm, Wdata, BR)

                        BR = BR + 2
                        Dim lData As Integer
                        lData = CustRec.HeadRec
                        FilePut(strm, lData, BR)

                        BR = BR + 4
                    End If

                    ' A span with a count of 0 reads nothing, and its row keeps default values.
                    For K = 1 To SIRCADdata.KOBAnum(J)
                        ' レコードアドレス
                        Dim BR As Long
                        ' Records are KOBTxHAITIxLEN bytes long in the data area after the
                        ' 512-byte block. HeadRec = 1 with K = 1 gives position 513.
                        BR = 512 + (KOBAIDA(J) + K - 2) * KOBTxHAITIxLEN + 1

                        SIRCADdata.KOBAhai(J, K).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 32, BR, True))

                        'X/Y１ - ST
                        SIRCADdata.KOBAhai(J, K).STX = ScadTool.FileGetInteger(strm, BR)
                        SIRCADdata.KOBAhai(J, K).STY = ScadTool.FileGetInteger(strm, BR)

                        'X/Y補正量１ - ST
                        SIRCADdata.KOBAhai(J, K).Sdx = ScadTool.FileGetSingle(strm, BR)
                        SIRCADdata.KOBAhai(J, K).Sdy = ScadTool.FileGetSingle(strm, BR)

                        'X/Y2 - EN
                        SIRCADdata.KOBAhai(J, K).ENX = ScadTool.FileGetInteger(strm, BR)
                        SIRCADdata.KOBAhai(J, K).ENY = ScadTool.FileGetInteger(strm, BR)

                        'X/Y補正量2 - EN
                        SIRCADdata.KOBAhai(J, K).Edx = ScadTool.FileGetSingle(strm, BR)
                        SIRCADdata.KOBAhai(J, K).Edy = ScadTool.FileGetSingle(strm, BR)

                        'レベル名称
                        SIRCADdata.KOBAhai(J, K).Level = ScadTool.FileGetInteger(strm, BR)

                        '幅員値(左)
                        SIRCADdata.KOBAhai(J, K).LW = ScadTool.FileGetInteger(strm, BR)
                        '幅員値(下)
                        SIRCADdata.KOBAhai(J, K).DW = ScadTool.FileGetInteger(strm, BR)
                        '幅員値(右)
                        SIRCADdata.KOBAhai(J, K).RW = ScadTool.FileGetInteger(strm, BR)
                        '幅員値(上)
                        SIRCADdata.KOBAhai(J, K).UW = ScadTool.FileGetInteger(strm, BR)

                        '有効最大点数(左)
                        SIRCADdata.KOBAhai(J, K).LDS = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 1, BR, True))
                        '座標数(左)
                        SIRCADdata.KOBAhai(J, K).LDx = ScadTool.FileGetInteger(strm, BR)
                        ' The reads continue with the same BR in file order, so inserting or
                        ' reordering a field here shifts every later field.
                        SIRCADdata.KOBAhai(J, K).LDy = ScadTool.FileGetInteger(strm, BR)

                        '有効最大点数(右)
                        SIRCADdata.KOBAhai(J, K).RDS = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 1, BR, True))
                        '座標数(右)
                        SIRCADdata.KOBAhai(J, K).RDx = ScadTool.FileGetInteger(strm, BR)
                        SIRCADdata.KOBAhai(J, K).RDy = ScadTool.FileGetInteger(strm, BR)

                        '要素タイプ
                        SIRCADdata.KOBAhai(J, K).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 1, BR, True))
                        '要素振り
                        SIRCADdata.KOBAhai(J, K).YORIS = ScadTool.FileGetSingle(strm, BR)

                        ' 線分種別(左)
                        SIRCADdata.KOBAhai(J, K).SIGL = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(strm, BR))))
                        ' 線分種別(右)
                        SIRCADdata.KOBAhai(J, K).SIGR = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(strm, BR))))

                        ' The trailing 13-character field is read so that the record is consumed
                        ' completely, up to its fixed length.
                        SIRCADdata.KOBAhai(J, K).Space = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 13, BR, True))

                    Next K

                Next J

                Finally
                ' Finally closes the file whether the loops finish or throw.
                Dim strmA() As Integer = {strm}
                FileClose(strmA)
                End Try
            End If

            ' This line is reached even when the file does not exist. In that case KOBAhai and
            ' KOBAnum keep their one-element sizes.
            flg = True

            ' ReadOut is called only on the normal path, after a non-empty ReadIn.
            DataIO.ReadOut("KOBTHAI_1")
        End If

        ' The result is True for any non-empty path that is read without an exception, and False
        ' only for an empty path.
        Access3KOBAThai = flg

        Exit Function
    End Function

    ''' <summary>
    ''' This method has the same two-pass scheme as Access3KOBAThai but fills SLABhai and SLABnum
    ''' from the "SLBTHAI_1" file. The column count is the exact maximum record count rather than a
    ''' multiple of 100, and each record holds a fixed block of 8 points.
    ''' </summary>
    Public Shared Function Access3SLABThai() As Boolean

        Dim flg As Boolean = False

        Dim FilPath As String = ""
        Dim CustRec As KORECxHAITI
        ' CustRec is only a scratch holder for the header fields read and written below.
        CustRec = Nothing

        '最終レコードチェックパラメータ初期化
        Dim NSLBTBL As Integer = 1
        ' A minimal table is left when the path is empty or the file is absent.
        ReDim SIRCADdata.SLABhai(0, 0)
        ReDim SIRCADdata.SLABnum(0)
        Dim SLBIDA() As Long
        ReDim SLBIDA(0)

        FilPath = DataIO.ReadIn("SLBTHAI_1")

        '車道舗装面 - SLAB

        If FilPath <> "" Then
            If Dir(FilPath) <> "" Then
                ' The width 1 is a placeholder. It is replaced after the header pass finds the
                ' true maximum.
                ReDim SIRCADdata.SLABhai(SIRCADdata.Nspz + 1, NSLBTBL)
                ReDim SIRCADdata.SLABnum(SIRCADdata.Nspz + 1)
                ReDim SLBIDA(SIRCADdata.Nspz + 1)

                Dim strm As Integer = FreeFile()

                ' As with KOBA, opening happens outside the Try, so an open failure goes straight
                ' to the caller.
                FileOpen(strm, FilPath, OpenMode.Binary)
                Try
                ' 1回目読込みレコード数取得

                ' ダミーのCustRec()を宣言（レコードヘッダ読込み用）

                Dim I As Integer

                ' NSLBTBL becomes the running maximum of the span counts, which starts from 0.
                NSLBTBL = 0
                For I = 0 To SIRCADdata.Nspz + 1
                    ' レコードアドレス
                    Dim BR As Long
                    BR = I * KORECxHAITIxLEN + 1
                    CustRec.RecNum = ScadTool.FileGetInteger(strm, BR)
                    CustRec.HeadRec = ScadTool.FileGetLong(strm, BR)
                    SIRCADdata.SLABnum(I) = CustRec.RecNum
                    SLBIDA(I) = CustRec.HeadRec

                    ' 最大レコード数チェック
                    If NSLBTBL < SIRCADdata.SLABnum(I) Then
                        NSLBTBL = SIRCADdata.SLABnum(I)
                    End If

                Next I

                ' 1回目読込みレコード数取得 歩車道境界

                Dim J As Integer
                J = 0

                J = SIRCADdata.Nspz + 1
                ' The array is always resized to exactly the largest count. For counts 0, 4 and 2,
                ' SLABhai becomes (Nspz + 1, 4), and this clears any earlier contents.
                ReDim SIRCADdata.SLABhai(J, NSLBTBL)

                For J = 0 To SIRCADdata.Nspz + 1
                    ' 再レコードチェック確認入力
                    If SIRCADdata.SLABnum(J) = &H2020S Then
                        SIRCADdata.SLABnum(J) = 0
                        CustRec.RecNum = SIRCADdata.SLABnum(J)
                        CustRec.HeadRec = SLBIDA(J)
                        ' ヘッダ情報を更新
                        Dim BR As Long
                        BR = J * KORECxHAITIxLEN + 1
                        Dim Wdata As Short
                        Wdata = CustRec.RecNum
                        ' The header field order is a 2-byte Short count, then a 4-byte Integer
                        ' head record.
                        FilePut(strm, Wdata, BR)

                        BR = BR + 2
                        Dim lData As Integer
                        lData = CustRec.HeadRec
                        FilePut(strm, lData, BR)

                        BR = BR + 4
                    End If

                    ' A zero count skips the span, so its row keeps default values.
                    For K = 1 To SIRCADdata.SLABnum(J)
                        ' レコードアドレス
                        Dim BR As Long
                        ' Slab records are SLABxHAITIxLEN bytes long, placed after the 512-byte
                        ' block and addressed from the 1-based head record. HeadRec = 2 with K = 3
                        ' gives 512 + 3 * SLABxHAITIxLEN + 1.
                        BR = 512 + (SLBIDA(J) + K - 2) * SLABxHAITIxLEN + 1

                        ' Initialize SLAB Structure
                        SIRCADdata.SLABhai(J, K).Initialize()

                        ' Initialize runs before any field is set, so Point is ready for the loop
                        ' below.
                        SIRCADdata.SLABhai(J, K).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 32, BR, True))

                        ' Corner is read here but does not limit the point loop that follows.
                        SIRCADdata.SLABhai(J, K).Corner = ScadTool.FileGetInteger(strm, BR)

                        Dim L As Integer
                        ' All 8 point slots are read whatever Corner holds, which keeps every
                        ' record the same size and the next field aligned.
                        For L = 1 To 8
                            'PosCd - n
                            SIRCADdata.SLABhai(J, K).Point(L).Tx = ScadTool.FileGetInteger(strm, BR)
                            SIRCADdata.SLABhai(J, K).Point(L).Ty = ScadTool.FileGetInteger(strm, BR)
                            SIRCADdata.SLABhai(J, K).Point(L).DX = ScadTool.FileGetSingle(strm, BR)
                            SIRCADdata.SLABhai(J, K).Point(L).DY = ScadTool.FileGetSingle(strm, BR)
                        Next L

                        ' The fields after the points continue at the position reached by the
                        ' point loop, so their order must match the record layout.
                        SIRCADdata.SLABhai(J, K).Osae = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 1, BR, True))

                        'レベル名称
                        SIRCADdata.SLABhai(J, K).Level = ScadTool.FileGetInteger(strm, BR)

                        '幅員シフト
                        SIRCADdata.SLABhai(J, K).UW = ScadTool.FileGetInteger(strm, BR)
                        ' UW is read before DW here, which is the reverse of the order used in the
                        ' GGThai and KOBA records.
                        SIRCADdata.SLABhai(J, K).DW = ScadTool.FileGetInteger(strm, BR)

                        ' SPACE
                        SIRCADdata.SLABhai(J, K).Space = MyboxLib.NoSpc(ScadTool.FileGetString(strm, 21, BR, True))
                    Next K

                Next J

                Finally
                ' The file is closed on both normal completion and exception. An exception still
                ' propagates, because there is no Catch.
                Dim strmA() As Integer = {strm}
                FileClose(strmA)
                End Try
            End If

            ' This line is reached even when the file was absent. A False result comes only from
            ' an empty path.
            flg = True

            ' ReadOut follows a non-empty ReadIn on the normal path and is skipped if an exception
            ' escapes.
            DataIO.ReadOut("SLBTHAI_1")
        End If

        ' The result tells the caller only whether a non-empty path was processed without an
        ' exception. It does not say whether any records were read.
        Access3SLABThai = flg
    End Function

End Class
End Namespace
