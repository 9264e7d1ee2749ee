' Loads girder reinforcement records from binary files into the shared SIRCADdata arrays, filling
' one grid of records per girder type. Access3SGhai reads the main SGGHAI_1 file and the optional
' SGGJOI file, and Access3RGhai does the same with GGGHAI_1 and GGGHAIS. Both follow the same
' steps: size the four-dimensional arrays from Nspx, Nspy and Nspz; get the file names from
' DataIO.ReadIn; walk the grid in two passes, slot 0 and then slot 1; and finish by calling
' DataIO.ReadOut. In every grid cell, ScadTool.GhiRec gives the record number, which is turned
' into a byte position. That same record number is used in both files, each with its own record
' length.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI

    '============================================
    'SIRCADreadHAI
    '梁配筋データ関連の読込を行う
    '============================================

    Public Shared Function Access3SGhai() As Boolean
        'Access-3D形式のデータ -> MS-EXCEL形式のデータへ

        Access3SGhai = False

        ' fname is the main record file and fname2 is the optional companion file; both come from
        ' DataIO.ReadIn.
        Dim fname As String
        Dim fname2 As String
        ' A handle of 0 means that file was not opened, and every later read and close checks this
        ' before using the handle.
        Dim ResPorts As Integer
        Dim JoiPorts As Integer
        Dim ErrFlag As Boolean
        Dim X As Integer
        Dim Y As Integer
        Dim Z As Integer
        ' pos is the last array index, slot 0 or slot 1, and it is also passed to GhiRec. pos2 is
        ' a 1-based byte position held as Long so that large record offsets fit.
        Dim pos As Integer
        Dim pos2 As Long

        fname = ""
        fname2 = ""

        ResPorts = 0
        JoiPorts = 0

        ErrFlag = False

        'EXCEL-FAxx用格納配列を確保
        ReDim SIRCADdata.SGhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)
        ' ReDim without Preserve clears any earlier data. Each dimension runs from 0 to its upper
        ' bound, so Nspx = 3 gives X indexes 0 to 4, and the last index allows slots 0 and 1.
        ' Cells the loops never visit, such as Z = 0, keep default values.
        ReDim SIRCADdata.SGjoi(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)

        ' Both names are requested before the empty check. An empty main name ends the function
        ' with False before any file is opened or ReadOut is called, and the arrays are left
        ' freshly cleared.
        fname = DataIO.ReadIn("SGGHAI_1")
        fname2 = DataIO.ReadIn("SGGJOI")
        If fname = "" Then
            'データが１件も含まれない場合
            Exit Function
        End If

        ' Dir returns "" for a path that does not exist, so a missing file keeps its handle at 0
        ' rather than raising an error.
        Try
            'SGGHAI_1<=====DETAIL MODE
            If Dir(fname) <> "" Then ResPorts = FreeFile() : FileOpen(ResPorts, fname, OpenMode.Binary)

            ' The joint file is optional. If it is absent, SGjoi keeps its defaults while SGhai
            ' still loads.
            If Dir(fname2) <> "" Then JoiPorts = FreeFile() : FileOpen(JoiPorts, fname2, OpenMode.Binary)

            ' If the main file is missing, the grid walk is skipped and the function still returns
            ' True with empty arrays.
            If ResPorts > 0 Then
                ' Z starts at 1 in both passes. The slot 0 pass takes Y from 1 and X from 0, so X
                ' = 0 is read but Y = 0 is not.
                For Z = 1 To SIRCADdata.Nspz + 1
                    pos = 0
                    For Y = 1 To SIRCADdata.Nspy + 1
                        For X = 0 To SIRCADdata.Nspx + 1
                            ' Record numbers from GhiRec are 1-based. For example, record 3 with a
                            ' record length of 100 starts at byte (3 - 1) * 100 + 1 = 201.
                            pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * SGxHAITIxLEN + 1
                            ' The fields are read one after another starting from pos2, so the
                            ' order of these reads must match the record layout. Inserting,
                            ' removing or reordering a line would shift every following field.
                            SIRCADdata.SGhai(X, Y, Z, pos).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 32, pos2, True))
                            SIRCADdata.SGhai(X, Y, Z, pos).Osae = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            ' Single and Integer values are read as binary with FileGetSingle and
                            ' FileGetInteger, unlike the fixed-width text fields around them.
                            SIRCADdata.SGhai(X, Y, Z, pos).YORI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).LSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).RSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).Level = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).STLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.SGhai(X, Y, Z, pos).STX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).STY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).ENLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.SGhai(X, Y, Z, pos).ENX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).ENY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).DELNG = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).DESIN = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).DEATU = ScadTool.FileGetSingle(ResPorts, pos2)
                            ' The trailing 24-character field is read like the others, so it ends
                            ' the sequence of the record.
                            SIRCADdata.SGhai(X, Y, Z, pos).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 24, pos2, True))


                            'SGGJOI
                            If JoiPorts > 0 Then
                                ' pos2 is recomputed from the same record number, but with the
                                ' joint record length, because this file uses a different record
                                ' size at the same position in the grid.
                                pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * SGxJOINTxLEN + 1
                                SIRCADdata.SGjoi(X, Y, Z, pos).JOLF = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))
                                ' The file's own comments describe the two length values (JOLL,
                                ' JORL) as the left and right lengths and the two 1-character SIG
                                ' fields (SIGL, SIGR) as the left and right marks. Each length is
                                ' preceded by its own 1-character flag.
                                SIRCADdata.SGjoi(X, Y, Z, pos).JOLL = ScadTool.FileGetSingle(JoiPorts, pos2)    '左側の長さ
                                SIRCADdata.SGjoi(X, Y, Z, pos).JORF = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))
                                SIRCADdata.SGjoi(X, Y, Z, pos).JORL = ScadTool.FileGetSingle(JoiPorts, pos2)        '右側の長さ
                                SIRCADdata.SGjoi(X, Y, Z, pos).SIGL = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))        '左側の記号
                                SIRCADdata.SGjoi(X, Y, Z, pos).SIGR = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))        '右側の記号
                            End If
                        Next X
                    Next Y

                    ' The slot 1 pass swaps the loop order and ranges: X runs from 1 in the outer
                    ' loop and Y from 0 in the inner loop. So Y = 0 is filled here, while X = 0 is
                    ' not.
                    pos = 1
                    For X = 1 To SIRCADdata.Nspx + 1
                        For Y = 0 To SIRCADdata.Nspy + 1
                            ' This uses the same offset formula as slot 0. Only pos changes, so
                            ' GhiRec is expected to give slot 1 cells their own record numbers.
                            pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * SGxHAITIxLEN + 1
                            SIRCADdata.SGhai(X, Y, Z, pos).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 32, pos2, True))
                            SIRCADdata.SGhai(X, Y, Z, pos).Osae = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.SGhai(X, Y, Z, pos).YORI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).LSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).RSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).Level = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).STLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.SGhai(X, Y, Z, pos).STX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).STY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).ENLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.SGhai(X, Y, Z, pos).ENX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).ENY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).DELNG = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).DESIN = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).DEATU = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.SGhai(X, Y, Z, pos).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 24, pos2, True))


                            'SGGJOI
                            If JoiPorts > 0 Then
                                ' As in the slot 0 pass, the joint record position comes from the
                                ' same GhiRec record number scaled by SGxJOINTxLEN.
                                pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * SGxJOINTxLEN + 1
                                SIRCADdata.SGjoi(X, Y, Z, pos).JOLF = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))
                                SIRCADdata.SGjoi(X, Y, Z, pos).JOLL = ScadTool.FileGetSingle(JoiPorts, pos2)    '左側の長さ
                                SIRCADdata.SGjoi(X, Y, Z, pos).JORF = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))
                                SIRCADdata.SGjoi(X, Y, Z, pos).JORL = ScadTool.FileGetSingle(JoiPorts, pos2)        '右側の長さ
                                SIRCADdata.SGjoi(X, Y, Z, pos).SIGL = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))        '左側の記号
                                SIRCADdata.SGjoi(X, Y, Z, pos).SIGR = MyboxLib.NoSpc(ScadTool.FileGetString(JoiPorts, 1, pos2, True))        '右側の記号
                            End If
                        Next Y
                    Next X
                Next Z
            End If

            ' True is set only after the loops finish, so any exception during reading leaves the
            ' result False.
            Access3SGhai = True

        Catch
            ' Catch takes any error, such as a read past the end of the file, and turns it into a
            ' False result. Cells read before the failure keep their values.
            ErrFlag = True   'エラー発生
        Finally
            ' Finally closes only the handles that were opened, both after success and after an
            ' error. This matters because FreeFile numbers are shared across the program.
            If ResPorts > 0 Then FileClose(ResPorts)
            If JoiPorts > 0 Then FileClose(JoiPorts)
        End Try

        '後処理
        DataIO.ReadOut("SGGHAI_1")
        ' Both keys are released after the Try block, whether reading succeeded or failed.
        DataIO.ReadOut("SGGJOI")

    End Function

    ''' <summary>
    ''' Reads the second girder type with the same two-pass grid walk as Access3SGhai, but with its
    ''' own record layout. The companion file here holds RGfks entries instead of joints. It returns
    ''' True only when the reads finish without an exception.
    ''' </summary>
    Public Shared Function Access3RGhai() As Boolean
        'Access-3D形式のデータ -> MS-EXCEL形式のデータへ

        Access3RGhai = False

        Dim fname As String
        Dim fname2 As String
        Dim ResPorts As Integer
        ' RGFPorts is the handle for the GGGHAIS companion file and stays 0 when that file is
        ' absent.
        Dim RGFPorts As Integer
        Dim ErrFlag As Boolean
        Dim X As Integer
        Dim Y As Integer
        Dim Z As Integer
        Dim pos As Integer
        Dim pos2 As Long

        fname = ""
        fname2 = ""

        ResPorts = 0
        RGFPorts = 0

        ErrFlag = False

        'EXCEL-FAxx用格納配列を確保
        ReDim SIRCADdata.RGhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)

        ' RGfks is sized like RGhai, so both arrays share the same X, Y, Z and slot indexes.
        ReDim SIRCADdata.RGfks(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)

        ' As in Access3SGhai, only an empty main name ends the function early. An empty or missing
        ' GGGHAIS just leaves RGfks at its defaults.
        fname = DataIO.ReadIn("GGGHAI_1")
        fname2 = DataIO.ReadIn("GGGHAIS")
        If fname = "" Then
            'データが１件も含まれない場合
            Exit Function
        End If

        Try
            'GGGHAI_1<=====DETAIL MODE
            If Dir(fname) <> "" Then ResPorts = FreeFile() : FileOpen(ResPorts, fname, OpenMode.Binary)

            ' The companion file is opened only if it exists. Later reads from it check RGFPorts >
            ' 0.
            If Dir(fname2) <> "" Then RGFPorts = FreeFile() : FileOpen(RGFPorts, fname2, OpenMode.Binary)

            ' A missing GGGHAI_1 skips both passes, yet the function still returns True.
            If ResPorts > 0 Then
                For Z = 1 To SIRCADdata.Nspz + 1
                    pos = 0
                    For Y = 1 To SIRCADdata.Nspy + 1
                        For X = 0 To SIRCADdata.Nspx + 1
                            ' The offset uses RGxHAITIxLEN, and the fields follow the same
                            ' sequential-read rule as before. Compared with SGhai, the second
                            ' field goes to YORIT and the first Single goes to YORIS.
                            pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * RGxHAITIxLEN + 1
                            SIRCADdata.RGhai(X, Y, Z, pos).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 32, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).YORIS = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).LSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).RSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).Level = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).STLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).STX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).STY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).ENLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).ENX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).ENY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).DELNG = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).DESIN = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).DEATU = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 24, pos2, True))

                            ' The companion record is located by the same GhiRec number but scaled
                            ' by RGxFUKASHIxLEN.
                            If RGFPorts > 0 Then
                                pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * RGxFUKASHIxLEN + 1
                                ' The first four Integers (LW, DW, RW, UW) are followed by four
                                ' groups of a 1-character flag and two Integers, in the order LD,
                                ' RD, RU, LU. The file layout must keep this order.
                                SIRCADdata.RGfks(X, Y, Z, pos).LW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).DW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).UW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LDS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).LDx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LDy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RDS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).RDx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RDy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RUS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).RUx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RUy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LUS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).LUx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LUy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                ' The companion record ends with a 4-character field instead of
                                ' the 24-character field of the main record.
                                SIRCADdata.RGfks(X, Y, Z, pos).Space = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 4, pos2, True))
                            End If
                        Next X
                    Next Y

                    ' Slot 1 again swaps the loops, so Y = 0 cells are filled only in this pass
                    ' and X = 0 cells only in the slot 0 pass.
                    pos = 1
                    For X = 1 To SIRCADdata.Nspx + 1
                        For Y = 0 To SIRCADdata.Nspy + 1
                            pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * RGxHAITIxLEN + 1
                            SIRCADdata.RGhai(X, Y, Z, pos).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 32, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).YORIS = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).LSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).RSUIHEI = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).Level = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).STLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).STX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).STY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).ENLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 1, pos2, True))
                            SIRCADdata.RGhai(X, Y, Z, pos).ENX = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).ENY = ScadTool.FileGetInteger(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).DELNG = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).DESIN = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).DEATU = ScadTool.FileGetSingle(ResPorts, pos2)
                            SIRCADdata.RGhai(X, Y, Z, pos).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ResPorts, 24, pos2, True))

                            If RGFPorts > 0 Then
                                ' The same record number is scaled by the companion record length,
                                ' as in the slot 0 pass.
                                pos2 = (ScadTool.GhiRec(X, Y, Z, pos) - 1) * RGxFUKASHIxLEN + 1
                                SIRCADdata.RGfks(X, Y, Z, pos).LW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).DW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).UW = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LDS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).LDx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LDy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RDS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).RDx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RDy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RUS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).RUx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).RUy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LUS = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 1, pos2, True))
                                SIRCADdata.RGfks(X, Y, Z, pos).LUx = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).LUy = ScadTool.FileGetInteger(RGFPorts, pos2)
                                SIRCADdata.RGfks(X, Y, Z, pos).Space = MyboxLib.NoSpc(ScadTool.FileGetString(RGFPorts, 4, pos2, True))
                            End If
                        Next Y
                    Next X
                Next Z
            End If

            ' The result is True only when both passes complete. A missing companion file does not
            ' affect it.
            Access3RGhai = True

        Catch
            ' Any read or open error is caught here and gives a False result. Data already stored
            ' in RGhai and RGfks stays in place.
            ErrFlag = True   'エラー発生
        Finally
            If ResPorts > 0 Then FileClose(ResPorts)
            ' Each handle is closed only if it was opened, on every path through the Try block.
            If RGFPorts > 0 Then FileClose(RGFPorts)
        End Try

        '後処理
        DataIO.ReadOut("GGGHAI_1")
        ' ReadOut is called for both keys on every path except the early exit taken when the main
        ' name is empty.
        DataIO.ReadOut("GGGHAIS")

    End Function

End Class
End Namespace
