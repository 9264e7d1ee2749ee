' Loads four sets of layout data (HBRA, YUKA, KABE and WWT) from binary files into shared arrays
' on SIRCADdata. The arrays are sized from the grid counts Nspx, Nspy and Nspz, which must already
' be set before any reader runs. Each reader asks DataIO.ReadIn for a file path by key and opens
' the file in binary mode only if Dir finds it. It fills its array, closes the file in a Finally
' block and then calls DataIO.ReadOut with the same key. HBRA and WWT files start with a header of
' record counts and first record numbers per z index, with the records after byte 512. YUKA and
' KABE files hold fixed-length records located through ScadTool index functions.
Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI

    ''' <summary>
    ''' Read ACCESS3
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Access3HBRAhai() As Boolean
        ' Reads the HBRAHAI_1 file into SIRCADdata.HBRAhai, indexed by z index and record number,
        ' and its header into SIRCADdata.HBRAhaiInfo. Despite its name, flgErr is the success flag
        ' returned to the caller. It becomes True once the Try block finishes, which includes the
        ' case where a path is given but no file exists. It stays False when ReadIn returns an
        ' empty path or a read throws.
        Dim flgErr As Boolean = False
        Dim filName As String
        Dim fileData As String = ""
        filName = ""
        Dim fNum As Integer = 0

        '初期設定
        Dim flgError As Boolean = False

        'Read Table
        Dim KOREChai() As Integer
        ' KOREChai and KOREClong keep the record count and first record number per z index copied
        ' from the header, so a count can be corrected below while the reading loop uses the local
        ' copy.
        Dim KOREClong() As Long
        Dim iPos As Long

        ' maxRec starts at 1 only for the first sizing of HBRAhai; it is reset to 0 and recomputed
        ' from the header before the final sizing.
        Dim maxRec As Integer = 1
        '配列宣言
        SIRCADdata.HBRAhai = New ScadHAIStructure.HBRAxHAITI(0, 0) {}

        '配列宣言
        ReDim KOREChai(0)
        ReDim KOREClong(0)
        '1:7:i
        fileData = DataIO.ReadIn("HBRAHAI_1")
        ' With an empty path the read and ReadOut are both skipped, HBRAhai stays the
        ' single-element array created above, and the method returns False.
        If fileData <> "" Then

            '----------------------------------------------------
            Try
                ' Dir returns an empty string for a missing file; fNum then stays 0, nothing is
                ' read or closed, and the method still returns True with HBRAhai at one element.
                If Dir(fileData) <> "" Then
                    fNum = FreeFile()
                    FileOpen(fNum, fileData, OpenMode.Binary)
                End If

                '----------------------------------------------------
                If fNum > 0 Then

                    ' This sizing with maxRec = 1 is replaced by the ReDim after the header loop,
                    ' and because Preserve is not used nothing stored here survives.
                    ReDim SIRCADdata.HBRAhai(SIRCADdata.Nspz + 1, maxRec)
                    '配列宣言
                    ReDim KOREChai(SIRCADdata.Nspz + 1)
                    ReDim KOREClong(SIRCADdata.Nspz + 1)
                    ReDim SIRCADdata.HBRAhaiInfo(SIRCADdata.Nspz + 1)
                    maxRec = 0
                    'KOREC
                    For i = 0 To SIRCADdata.Nspz + 1
                        ' Header slots are KORECxHAITIxLEN bytes apart and file positions are
                        ' 1-based, so slot i starts at i * KORECxHAITIxLEN + 1. Slot 0 is read
                        ' too, but its records are never loaded.
                        iPos = i * KORECxHAITIxLEN + 1
                        ' The count and first record number are read back to back from iPos: a
                        ' 2-byte count followed by a 4-byte record number, matching what the
                        ' write-back below puts into the same slot.
                        SIRCADdata.HBRAhaiInfo(i).RecNum = ScadTool.FileGetInteger(fNum, iPos)
                        SIRCADdata.HBRAhaiInfo(i).HeadRec = ScadTool.FileGetLong(fNum, iPos)
                        KOREChai(i) = SIRCADdata.HBRAhaiInfo(i).RecNum
                        KOREClong(i) = SIRCADdata.HBRAhaiInfo(i).HeadRec
                        ' maxRec ends as the largest count over every slot, slot 0 included, so
                        ' the second dimension fits the longest list. A slot holding 8224 still
                        ' counts here, because it is only reset afterwards.
                        If (maxRec < KOREChai(i)) Then
                            maxRec = KOREChai(i)
                        End If
                    Next
                    ' Both dimensions start at 0, but records are stored only from z index 1 and j
                    ' = 1, so row 0 and column 0 keep default values.
                    ReDim SIRCADdata.HBRAhai(SIRCADdata.Nspz + 1, maxRec)

                    For i = 1 To SIRCADdata.Nspz + 1
                        ' A count equal to 8224 is treated as no records. The count becomes 0 in
                        ' the local copy and in HBRAhaiInfo. The slot in the open file is then
                        ' rewritten with an Int16 count of 0 followed by the unchanged first
                        ' record number, so later reads of this file see 0.
                        If KOREChai(i) = 8224 Then
                            KOREChai(i) = 0
                            SIRCADdata.HBRAhaiInfo(i).RecNum = KOREChai(i)
                            SIRCADdata.HBRAhaiInfo(i).HeadRec = KOREClong(i)
                            iPos = i * KORECxHAITIxLEN + 1
                            Dim RecNum As Int16 = SIRCADdata.HBRAhaiInfo(i).RecNum
                            FilePut(fNum, RecNum, iPos) : iPos += 2
                            ' Assigning the Long record number to an Integer is a checked
                            ' conversion, so a value outside the Integer range throws, is caught
                            ' below, and the method returns False.
                            Dim HeadRec As Integer = SIRCADdata.HBRAhaiInfo(i).HeadRec
                            FilePut(fNum, HeadRec, iPos) : iPos += 4
                        End If

                        ' A count of 0 skips this loop, leaving that z index with default records.
                        For j = 1 To KOREChai(i)
                            ' Records follow a 512-byte header area and are numbered from 1, so
                            ' record n starts at byte 512 + (n - 1) * HBRAxHAITIxLEN + 1, and the
                            ' j-th record of a z index is n = HeadRec + j - 1. For example,
                            ' HeadRec = 1 and j = 1 give byte 513, while HeadRec = 4 and j = 2
                            ' give 512 + 4 * HBRAxHAITIxLEN + 1.
                            Dim wRecGet As Long = 512 + ((KOREClong(i) + j - 2) * HBRAxHAITIxLEN) + 1

                            ' Fields are read in sequence from the shared wRecGet position, so
                            ' their order and widths here must match the record layout in the
                            ' file; text fields pass through MyboxLib.NoSpc.
                            SIRCADdata.HBRAhai(i, j).Fugo = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 32, wRecGet, True))         ' HBRAの符号
                            SIRCADdata.HBRAhai(i, j).Lvl = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))          ' HBRAのレベル区分
                            SIRCADdata.HBRAhai(i, j).STX = ScadTool.FileGetInteger(fNum, wRecGet)                   ' 開始X方向節点番号
                            SIRCADdata.HBRAhai(i, j).STY = ScadTool.FileGetInteger(fNum, wRecGet)               ' 開始Y方向節点番号
                            SIRCADdata.HBRAhai(i, j).Slvl = ScadTool.FileGetSingle(fNum, wRecGet)                        ' 開始側面 参照レベル
                            SIRCADdata.HBRAhai(i, j).Sdx = ScadTool.FileGetSingle(fNum, wRecGet)                        ' 開始側面 X方向偏心量
                            SIRCADdata.HBRAhai(i, j).Sdy = ScadTool.FileGetSingle(fNum, wRecGet)                        ' 開始側面 Y方向偏心量
                            SIRCADdata.HBRAhai(i, j).SPIN = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))         ' 開始部材定着種別
                            SIRCADdata.HBRAhai(i, j).ENX = ScadTool.FileGetInteger(fNum, wRecGet)                   ' 終了X方向節点番号
                            SIRCADdata.HBRAhai(i, j).ENY = ScadTool.FileGetInteger(fNum, wRecGet)               ' 終了Y方向節点番号
                            SIRCADdata.HBRAhai(i, j).Elvl = ScadTool.FileGetSingle(fNum, wRecGet)                        ' 終了側面 参照レベル
                            SIRCADdata.HBRAhai(i, j).Edx = ScadTool.FileGetSingle(fNum, wRecGet)                        ' 終了側面 X方向偏心量
                            SIRCADdata.HBRAhai(i, j).Edy = ScadTool.FileGetSingle(fNum, wRecGet)                        ' 終了側面 Y方向偏心量
                            SIRCADdata.HBRAhai(i, j).EPIN = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))         ' 終了部材定着種別
                            SIRCADdata.HBRAhai(i, j).Danmen = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))       ' 断面モデル区分
                            SIRCADdata.HBRAhai(i, j).Space = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 28, wRecGet, True))       ' ＳＰＡＣＥ

                        Next

                    Next

                End If

                '----------------------------------------------------
                flgErr = True
            Catch
                ' Records read before the failure stay in HBRAhai, flgErr stays False, and the
                ' Finally block still closes the file.
                flgError = True
            Finally
                '----------------------------------------------------
                If fNum > 0 Then
                    ' The file is closed only if it was opened, and DataIO.ReadOut below runs with
                    ' the ReadIn key whether reading succeeded or threw.
                    FileClose(fNum)
                End If

            End Try

            '----------------------------------------------------
            DataIO.ReadOut("HBRAHAI_1")
        End If
        Return flgErr
    End Function

    ''' <summary>
    ''' Read ACCESS3
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Access3YUKAhai() As Boolean
        ' Reads the YUKAHAI_1 file into SIRCADdata.YUKAhai, with one entry per grid node for x 0
        ' to Nspx+1, y 0 to Nspy+1 and z 0 to Nspz+1. There is no header: each node has one
        ' fixed-length record. It returns True when the Try block finishes and False on an empty
        ' path or a read failure.
        Dim flgErr As Boolean = False
        Dim fileData As String = ""
        Dim fNum As Integer = 0
        'RECCNT 
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim flgError As Boolean = False

        '=================================================================================

        '配列宣言
        SIRCADdata.YUKAhai = New ScadHAIStructure.YUKAxHAITI(0, 0, 0) {}

        ' YUKAhai was just reset to a single element, which is what remains when the path is empty
        ' or the file is missing.
        fileData = DataIO.ReadIn("YUKAHAI_1")
        If fileData <> "" Then

            '-----------------------------------------------------
            Try
                If Dir(fileData) <> "" Then
                    fNum = FreeFile()
                    FileOpen(fNum, fileData, OpenMode.Binary)
                End If

                '-----------------------------------------------------
                If fNum > 0 Then
                    Dim iPos As Long
                    ' The sizing uses the Nspx, Nspy and Nspz values present at this moment, so
                    ' they must already describe the model this file was written for.
                    ReDim SIRCADdata.YUKAhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1)

                    '=================================================================================
                    For k = 0 To SIRCADdata.Nspz + 1
                        For j = 0 To SIRCADdata.Nspy + 1
                            For i = 0 To SIRCADdata.Nspx + 1
                                ' Each record is found by the 1-based node number from
                                ' ScadTool.IndNode at byte (node - 1) * YUKAxHAITIxLEN + 1. For
                                ' example, node 1 starts at byte 1 and node 3 at 2 *
                                ' YUKAxHAITIxLEN + 1. Because each position is computed directly,
                                ' the loop order does not affect what is read.
                                iPos = (ScadTool.IndNode(i, j, k) - 1) * YUKAxHAITIxLEN + 1

                                With SIRCADdata.YUKAhai(i, j, k)

                                    '== YUKAのレコード
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 32, iPos, True))        ' 符号
                                    ' After the 32-character code, the node numbers, heights and
                                    ' the 16-character space field are read in sequence from iPos,
                                    ' so their order and widths must follow the record layout.
                                    .STX = ScadTool.FileGetInteger(fNum, iPos)       ' 開始X方向節点番号
                                    .STY = ScadTool.FileGetInteger(fNum, iPos)       ' 開始Y方向節点番号
                                    .ENX = ScadTool.FileGetInteger(fNum, iPos)       ' 終了X方向節点番号
                                    .ENY = ScadTool.FileGetInteger(fNum, iPos)       ' 終了Y方向節点番号
                                    .DEX = ScadTool.FileGetSingle(fNum, iPos)            ' X方向フロア高さ
                                    .DEY = ScadTool.FileGetSingle(fNum, iPos)            ' Y方向フロア高さ
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 16, iPos, True))       ' ＳＰＡＣＥ
                                End With
                            Next
                        Next
                    Next
                End If

                '-----------------------------------------------------
                flgErr = True
            Catch e As Exception
                ' Entries filled before the failure stay in YUKAhai and the method returns False.
                flgError = True
            Finally
                '-----------------------------------------------------
                If fNum > 0 Then
                    FileClose(fNum)
                End If
            End Try

            '-----------------------------------------------------
            DataIO.ReadOut("YUKAHAI_1")
        End If
        Return flgErr
    End Function

    ''' <summary>
    ''' Read ACCESS3
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Access3KABEhai() As Boolean
        ' Reads the KABEGHAI_1 file into SIRCADdata.KABEhai, indexed by x, y, z and a last index
        ' ksw of 0 or 1, with the two ksw sets filled by separate loops. It returns True when the
        ' Try block finishes and False on an empty path or a read failure.
        Dim flgErr As Boolean = False
        Dim fileData As String
        Dim fNum As Integer = 0
        '変数宣言 
        Dim flgError As Boolean = False
        Dim ksw As Integer = 0
        Dim kx As Integer = 0
        Dim ky As Integer = 0
        Dim kz As Integer = 0

        ' Unlike the other readers, KABEhai is sized before the path is requested, so even with no
        ' file it has the full grid shape with default entries. Its z dimension ends at Nspz
        ' rather than Nspz + 1, and z index 0 is never filled.
        ReDim SIRCADdata.KABEhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz, 1)

        '-----------------------------------------------------
        fileData = DataIO.ReadIn("KABEGHAI_1")
        If fileData <> "" Then

            Try
                '------------------------------------
                If Dir(fileData) <> "" Then
                    fNum = FreeFile()
                    FileOpen(fNum, fileData, OpenMode.Binary)
                End If

                '-----------------------------------------------------
                Dim iPos As Long

                If fNum > 0 Then

                    '-----------------------------------------------------
                    For kz = 1 To SIRCADdata.Nspz
                        ' For ksw 0, y runs from 1 and x from 0, so entries with y = 0 keep
                        ' default values in this set.
                        ksw = 0

                        For ky = 1 To SIRCADdata.Nspy + 1
                            For kx = 0 To SIRCADdata.Nspx + 1
                                ' ScadTool.GhiRec gives a 1-based record number for the four
                                ' indices, and the record starts at byte (record - 1) *
                                ' KABExHAITIxLEN + 1, so record 1 begins at byte 1.
                                iPos = (ScadTool.GhiRec(kx, ky, kz, ksw) - 1) * KABExHAITIxLEN + 1

                                With SIRCADdata.KABEhai(kx, ky, kz, ksw)
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 32, iPos, True))      ' 符号
                                    .Xi = ScadTool.FileGetInteger(fNum, iPos)        ' 始点X
                                    .Yi = ScadTool.FileGetInteger(fNum, iPos)        ' 始点Y
                                    .Xj = ScadTool.FileGetInteger(fNum, iPos)        ' 終点X
                                    .Yj = ScadTool.FileGetInteger(fNum, iPos)        ' 終点Y
                                    .YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))       ' 法線方向
                                    .YORII = ScadTool.FileGetSingle(fNum, iPos)          ' 法線方向XY座標
                                    .LRT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))            ' 左上
                                    .LRI = ScadTool.FileGetSingle(fNum, iPos)            ' 左上開口芯々寸法
                                    .DWT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))            ' 左下
                                    .DWI = ScadTool.FileGetSingle(fNum, iPos)            ' 左下開口芯々寸法
                                    .UPT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))            ' 右上
                                    .UPI = ScadTool.FileGetSingle(fNum, iPos)            ' 右上開口芯々寸法
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 4, iPos, True))      ' ＳＰＡＣＥ
                                End With
                            Next kx
                        Next ky

                        ' For ksw 1 the ranges swap: x runs from 1 and y from 0, so entries with x
                        ' = 0 keep default values in this set; both sets use the same field
                        ' layout.
                        ksw = 1

                        For kx = 1 To SIRCADdata.Nspx + 1
                            For ky = 0 To SIRCADdata.Nspy + 1
                                iPos = (ScadTool.GhiRec(kx, ky, kz, ksw) - 1) * KABExHAITIxLEN + 1

                                With SIRCADdata.KABEhai(kx, ky, kz, ksw)
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 32, iPos, True))      ' 符号
                                    .Xi = ScadTool.FileGetInteger(fNum, iPos)        ' 始点X
                                    .Yi = ScadTool.FileGetInteger(fNum, iPos)        ' 始点Y
                                    .Xj = ScadTool.FileGetInteger(fNum, iPos)        ' 終点X
                                    .Yj = ScadTool.FileGetInteger(fNum, iPos)        ' 終点Y
                                    .YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))       ' 法線方向
                                    .YORII = ScadTool.FileGetSingle(fNum, iPos)          ' 法線方向XY座標
                                    .LRT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))            ' 左上
                                    .LRI = ScadTool.FileGetSingle(fNum, iPos)            ' 左上開口芯々寸法
                                    .DWT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))            ' 左下
                                    .DWI = ScadTool.FileGetSingle(fNum, iPos)            ' 左下開口芯々寸法
                                    .UPT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, iPos, True))            ' 右上
                                    .UPI = ScadTool.FileGetSingle(fNum, iPos)            ' 右上開口芯々寸法
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 4, iPos, True))      ' ＳＰＡＣＥ
                                End With
                            Next ky
                        Next kx
                    Next kz
                End If

                '-----------------------------------------------------
                flgErr = True

            Catch e As Exception
                ' Any exception thrown while reading lands here, entries read before it stay
                ' filled, and the method returns False.
                flgError = True
            Finally
                '-----------------------------------------------------
                If fNum > 0 Then
                    FileClose(fNum)
                End If
            End Try

            '-----------------------------------------------------
            DataIO.ReadOut("KABEGHAI_1")
        End If
        Return flgErr
    End Function

    ''' <summary>
    ''' Read ACCESS3
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Access3WWThai() As Boolean
        ' Reads the WWTHAI_1 file into SIRCADdata.WWThai and its header into
        ' SIRCADdata.WWThaiInfo. It uses the same header-then-records layout as the HBRA reader,
        ' with WWTxHAITIxLEN-byte records holding more fields. flgErr is again the success flag:
        ' True when the Try block finishes, False on an empty path or a failure.
        Dim flgErr As Boolean = False
        Dim filName As String
        Dim fileData As String = ""
        filName = ""
        Dim fNum As Integer = 0
        Dim i As Integer

        '初期設定
        Dim flgError As Boolean = False
        ' As in the HBRA reader, the value 1 serves only the first sizing below, which is
        ' discarded after the header has been read.
        Dim maxRec As Integer = 1
        '配列宣言
        SIRCADdata.WWThai = New ScadHAIStructure.WWTxHAITI(0, 0) {}
        'Read Table
        Dim KOREChai(0) As Integer
        Dim KOREClong(0) As Long

        '1:7:i
        fileData = DataIO.ReadIn("WWTHAI_1")
        If fileData <> "" Then

            Try
                '----------------------------------------------------
                If Dir(fileData) <> "" Then
                    fNum = FreeFile()
                    FileOpen(fNum, fileData, OpenMode.Binary)
                End If

                '-----------------------------------------------------
                If fNum > 0 Then
                    Dim iPos As Long

                    ' This sizing is replaced without Preserve once maxRec is known from the
                    ' header.
                    ReDim SIRCADdata.WWThai(SIRCADdata.Nspz + 1, maxRec)
                    '配列宣言
                    ReDim KOREChai(SIRCADdata.Nspz + 1)
                    ReDim KOREClong(SIRCADdata.Nspz + 1)
                    ReDim SIRCADdata.WWThaiInfo(SIRCADdata.Nspz + 1)
                    maxRec = 0
                    'KOREC
                    For i = 0 To SIRCADdata.Nspz + 1
                        ' Slot i of the header starts at i * KORECxHAITIxLEN + 1 and holds the
                        ' count followed by the first record number.
                        iPos = i * KORECxHAITIxLEN + 1
                        SIRCADdata.WWThaiInfo(i).RecNum = ScadTool.FileGetInteger(fNum, iPos)
                        SIRCADdata.WWThaiInfo(i).HeadRec = ScadTool.FileGetLong(fNum, iPos)
                        KOREChai(i) = SIRCADdata.WWThaiInfo(i).RecNum
                        KOREClong(i) = SIRCADdata.WWThaiInfo(i).HeadRec
                        ' The largest count, slot 0 and any 8224 slot included, sets the second
                        ' dimension of WWThai.
                        If (maxRec < KOREChai(i)) Then
                            maxRec = KOREChai(i)
                        End If
                    Next
                    ReDim SIRCADdata.WWThai(SIRCADdata.Nspz + 1, maxRec)

                    For i = 1 To SIRCADdata.Nspz + 1
                        ' A count of 8224 is reset to 0 in memory, in WWThaiInfo and in the file's
                        ' header slot, so that z index loads no records now or on later reads.
                        If KOREChai(i) = 8224 Then
                            KOREChai(i) = 0
                            SIRCADdata.WWThaiInfo(i).RecNum = KOREChai(i)
                            SIRCADdata.WWThaiInfo(i).HeadRec = KOREClong(i)
                            iPos = i * KORECxHAITIxLEN + 1
                            Dim RecNum As Int16 = SIRCADdata.WWThaiInfo(i).RecNum
                            FilePut(fNum, RecNum, iPos) : iPos += 2
                            ' Values outside the Integer range make this conversion throw, so the
                            ' method returns False.
                            Dim HeadRec As Integer = SIRCADdata.WWThaiInfo(i).HeadRec
                            FilePut(fNum, HeadRec, iPos) : iPos += 4
                        End If

                        For j = 1 To KOREChai(i)
                            ' The j-th record of z index i is record HeadRec + j - 1, counted from
                            ' byte 513. For example, HeadRec = 2 and j = 1 give 512 +
                            ' WWTxHAITIxLEN + 1.
                            Dim wRecGet As Long = 512 + ((KOREClong(i) + j - 2) * WWTxHAITIxLEN) + 1
                            ' Every field comes from the shared wRecGet position in file order, so
                            ' adding or reordering a field means changing the sequence here to
                            ' match the record layout.
                            SIRCADdata.WWThai(i, j).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 32, wRecGet, True))         ' ＷＷＴの符号
                            SIRCADdata.WWThai(i, j).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 32, wRecGet, True))        ' 建具の符号
                            SIRCADdata.WWThai(i, j).STX = ScadTool.FileGetInteger(fNum, wRecGet)           ' 開始X方向節点番号
                            SIRCADdata.WWThai(i, j).STY = ScadTool.FileGetInteger(fNum, wRecGet)           ' 開始Y方向節点番号
                            SIRCADdata.WWThai(i, j).STXP = ScadTool.FileGetSingle(fNum, wRecGet)          ' 開始X方向節点パラメータ
                            SIRCADdata.WWThai(i, j).STYP = ScadTool.FileGetSingle(fNum, wRecGet)          ' 開始Y方向節点パラメータ
                            SIRCADdata.WWThai(i, j).ENX = ScadTool.FileGetInteger(fNum, wRecGet)           ' 終了X方向節点番号
                            SIRCADdata.WWThai(i, j).ENY = ScadTool.FileGetInteger(fNum, wRecGet)           ' 終了Y方向節点番号
                            SIRCADdata.WWThai(i, j).ENXP = ScadTool.FileGetSingle(fNum, wRecGet)          ' 終了X方向節点パラメータ
                            SIRCADdata.WWThai(i, j).ENYP = ScadTool.FileGetSingle(fNum, wRecGet)          ' 終了Y方向節点パラメータ
                            SIRCADdata.WWThai(i, j).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))          ' 法線方向
                            SIRCADdata.WWThai(i, j).YORIS = ScadTool.FileGetSingle(fNum, wRecGet)         ' 法線方向角度
                            SIRCADdata.WWThai(i, j).PartFlag = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))       ' ４号区分
                            SIRCADdata.WWThai(i, j).LSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))          ' 左ソデ位置
                            SIRCADdata.WWThai(i, j).LSODEDE = ScadTool.FileGetSingle(fNum, wRecGet)          ' 左ソデ出寸法
                            SIRCADdata.WWThai(i, j).RSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))         ' 右ソデ位置
                            SIRCADdata.WWThai(i, j).RSODEDE = ScadTool.FileGetSingle(fNum, wRecGet)          ' 右ソデ出寸法
                            SIRCADdata.WWThai(i, j).KOSIITI = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))          ' 腰コンクリート下面位置
                            SIRCADdata.WWThai(i, j).KOSIDE = ScadTool.FileGetSingle(fNum, wRecGet)          ' 腰コンクリート余長寸法
                            SIRCADdata.WWThai(i, j).TAREITI = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 1, wRecGet, True))         ' 垂れコンクリート上面位置
                            SIRCADdata.WWThai(i, j).TAREDE = ScadTool.FileGetSingle(fNum, wRecGet)        ' 垂れコンクリート出寸法
                            SIRCADdata.WWThai(i, j).LW = ScadTool.FileGetInteger(fNum, wRecGet)            ' 左幅寸法
                            SIRCADdata.WWThai(i, j).RW = ScadTool.FileGetInteger(fNum, wRecGet)            ' 右幅寸法
                            SIRCADdata.WWThai(i, j).UFlag = ScadTool.FileGetInteger(fNum, wRecGet)         ' 上端フラグ
                            SIRCADdata.WWThai(i, j).DFlag = ScadTool.FileGetInteger(fNum, wRecGet)         ' 下端フラグ
                            SIRCADdata.WWThai(i, j).LFlag = ScadTool.FileGetInteger(fNum, wRecGet)         ' 左端フラグ
                            SIRCADdata.WWThai(i, j).LITI = ScadTool.FileGetInteger(fNum, wRecGet)          ' 左端（WWT:窓ｲﾁ、WPC:から）
                            SIRCADdata.WWThai(i, j).RFlag = ScadTool.FileGetInteger(fNum, wRecGet)         ' 右端フラグ
                            SIRCADdata.WWThai(i, j).RITI = ScadTool.FileGetInteger(fNum, wRecGet)          ' 右端（WWT:窓ｲﾁ、WPC:から）
                            SIRCADdata.WWThai(i, j).Space = MyboxLib.NoSpc(ScadTool.FileGetString(fNum, 30, wRecGet, True)) ' ＳＰＡＣＥ
                        Next

                    Next


                End If

                flgErr = True
            Catch
                ' Records loaded before the failure stay in WWThai, flgErr stays False, and the
                ' file is still closed below.
                flgError = True
            Finally
                If fNum > 0 Then
                    ' fNum is nonzero only when the file was opened, so a missing file skips the
                    ' close and goes straight to DataIO.ReadOut.
                    FileClose(fNum)
                End If
            End Try
            '----------------------------------------------------
            DataIO.ReadOut("WWTHAI_1")
        End If
        Return flgErr
    End Function

End Class
End Namespace
