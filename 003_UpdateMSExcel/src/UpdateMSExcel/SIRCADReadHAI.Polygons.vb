' Loads the 3D polygon records of a binary file into SIRCADdata.PolygonArrayNew, and writes five
' integer settings held in the registry to a binary SigutiInfo file. Both methods get their file
' path from DataIO.ReadIn with a key and then call DataIO.ReadOut with the same key. The reader
' walks the file with one shared byte position, so fields come out in a fixed sequence, with
' nested lists of variable length. The writer emits a fixed 20-byte record.
Imports ClientDll
Imports System.Math
Imports UpdateMSExcel.SIRCADCheck

Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI

    '************************************************************************
    ' 機能      : ３Ｄポリゴンの読込み
    '************************************************************************
    Public Shared Function ReadPolygonArrayNew() As Boolean

        Dim f As String
        Dim intHdl As Integer
        Dim i As Integer
        Dim j As Integer
        Dim K As Integer
        Dim ErrFlag As Boolean

        ' Returns False unless the whole file is read: an empty path, a missing file or any
        ' exception while reading leaves it False.
        ReadPolygonArrayNew = False

        f = ""
        intHdl = 0
        ErrFlag = False

        ' Reset to a single slot first, so a missing or unreadable file leaves no records from an
        ' earlier call.
        ReDim SIRCADdata.PolygonArrayNew(0)

        f = DataIO.ReadIn("$Poly3D2")

        ' ReadOut below runs whenever a path was returned, even when the file does not exist,
        ' which keeps ReadIn and ReadOut paired.
        If f <> "" Then
            If Dir(f) <> "" Then
                Try
                    'ファイルオープン
                    intHdl = FreeFile()
                    FileOpen(intHdl, f, OpenMode.Binary)

                    'レコード件数取得
                    Dim lngPos As Long = 33
                    ' The record count sits at byte position 33, since Binary-mode positions start
                    ' at 1. lngPos is handed to every following read, so the order of reads below
                    ' must match the file layout exactly.
                    SIRCADdata.Polygon3DArrayNewNum = ScadTool.FileGetLong(intHdl, lngPos)

                    ' Sized to the count, with records stored from index 1 and index 0 left empty.
                    ' For example, a count of 3 gives slots 0 to 3.
                    ReDim SIRCADdata.PolygonArrayNew(SIRCADdata.Polygon3DArrayNewNum)

                    'マスタ情報セット
                    For K = 1 To SIRCADdata.Polygon3DArrayNewNum

                        '該当レコード取得
                        SIRCADdata.PolygonArrayNew(K).LineID = ScadTool.FileGetInteger(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SolidNum = ScadTool.FileGetInteger(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SakuzuFlag = ScadTool.FileGetLong(intHdl, lngPos)

                        ' Fixed-width 10-character text field, with NoSpc applied to the text
                        ' read.
                        SIRCADdata.PolygonArrayNew(K).HaiFile = MyboxLib.NoSpc(ScadTool.FileGetString(intHdl, 10, lngPos, False))
                        SIRCADdata.PolygonArrayNew(K).HaiRec = ScadTool.FileGetLong(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).Det3DRec = ScadTool.FileGetLong(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).StaFile = MyboxLib.NoSpc(ScadTool.FileGetString(intHdl, 10, lngPos, False))
                        SIRCADdata.PolygonArrayNew(K).StaRec = ScadTool.FileGetLong(intHdl, lngPos)

                        SIRCADdata.PolygonArrayNew(K).Buzai1 = ScadTool.FileGetDouble(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).FgoID = ScadTool.FileGetInteger(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).FgoName = MyboxLib.NoSpc(ScadTool.FileGetString(intHdl, 20, lngPos, False))

                        SIRCADdata.PolygonArrayNew(K).Buzai2 = ScadTool.FileGetDouble(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SinSx = ScadTool.FileGetDouble(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SinSy = ScadTool.FileGetDouble(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SinSz = ScadTool.FileGetDouble(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SinEx = ScadTool.FileGetDouble(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SinEy = ScadTool.FileGetDouble(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).SinEz = ScadTool.FileGetDouble(intHdl, lngPos)

                        ' SolidN is sized to SolidNum, but when SolidNum is positive the loop
                        ' reads SolidNum+1 entries, indices 0 to SolidNum. For example, SolidNum 2
                        ' reads three solids. With SolidNum 0 the single empty slot is kept and
                        ' nothing is read.
                        ReDim SIRCADdata.PolygonArrayNew(K).SolidN(SIRCADdata.PolygonArrayNew(K).SolidNum)
                        If SIRCADdata.PolygonArrayNew(K).SolidNum > 0 Then
                            For i = 0 To SIRCADdata.PolygonArrayNew(K).SolidNum
                                SIRCADdata.PolygonArrayNew(K).SolidN(i).PointNum = ScadTool.FileGetInteger(intHdl, lngPos)
                                SIRCADdata.PolygonArrayNew(K).SolidN(i).PointFlag = ScadTool.FileGetDouble(intHdl, lngPos)
                                SIRCADdata.PolygonArrayNew(K).SolidN(i).PointNot = ScadTool.FileGetInteger(intHdl, lngPos)

                                Dim intPointNum As Long = SIRCADdata.PolygonArrayNew(K).SolidN(i).PointNum
                                ' A point count of -1 is treated as 4. Points are read for indices
                                ' 0 to the count, so -1 yields five XYZ triples and a count of 3
                                ' yields four, each triple being three doubles.
                                If intPointNum = -1 Then
                                    intPointNum = 4
                                End If

                                ReDim SIRCADdata.PolygonArrayNew(K).SolidN(i).XYZ(CInt(intPointNum))
                                ' A count of zero leaves XYZ with one default point and reads no
                                ' bytes.
                                If intPointNum > 0 Then
                                    For j = 0 To CInt(intPointNum)
                                        SIRCADdata.PolygonArrayNew(K).SolidN(i).XYZ(j).X = ScadTool.FileGetDouble(intHdl, lngPos)
                                        SIRCADdata.PolygonArrayNew(K).SolidN(i).XYZ(j).Y = ScadTool.FileGetDouble(intHdl, lngPos)
                                        SIRCADdata.PolygonArrayNew(K).SolidN(i).XYZ(j).Z = ScadTool.FileGetDouble(intHdl, lngPos)
                                    Next j
                                End If
                            Next i
                        End If
                        ' Five trailing Long values close each record after its point lists.
                        SIRCADdata.PolygonArrayNew(K).kabU = ScadTool.FileGetLong(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).kabD = ScadTool.FileGetLong(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).kabL = ScadTool.FileGetLong(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).kabR = ScadTool.FileGetLong(intHdl, lngPos)
                        SIRCADdata.PolygonArrayNew(K).kabM = ScadTool.FileGetLong(intHdl, lngPos)
                    Next K

                    ReadPolygonArrayNew = True
                Catch
                    ' On failure the records read so far stay in the array, but the function still
                    ' returns False.
                    ErrFlag = True

                Finally
                    ' Runs whether reading succeeded or threw. intHdl stays 0 if FreeFile was
                    ' never reached, so no close is attempted.
                    If intHdl > 0 Then FileClose(intHdl)

                End Try
            End If

            DataIO.ReadOut("$Poly3D2")
        End If

    End Function

    '******************************************************************************
    '機能     :SigutiInfoの書込み
    '******************************************************************************
    Public Shared Function WriteSigutiInfo() As Boolean
        Dim Readonly_blf_WriteSigutiInfo As Boolean
        Dim Readly_int_TekinXs As Integer = 0
        Dim Readly_int_TekinXe As Integer = 0
        Dim Readly_int_TekinYs As Integer = 0
        Dim Readly_int_TekinYe As Integer = 0
        Dim Readly_int_TekinZs As Integer = 0
        Dim Readly_int_TekinZe As Integer = 0

        Dim Readly_str_ReadIn As String = ""
        Dim Readly_int_Hdl As Integer = 0


        Dim Readly_int_ToriX As Integer = 0
        Dim Readly_int_ToriY As Integer = 0
        Dim Readly_int_ToriZ As Integer = 0
        Dim Readly_int_UpH As Integer = 0
        Dim Readly_int_UpHPos As Integer = 0

        ' Nothing below changes this flag, so the function returns True whenever it completes.
        ' File errors reach the caller as exceptions.
        Readonly_blf_WriteSigutiInfo = True

        Readly_int_TekinXs = GetSetting(Program.apn, "SSC Setting", "ConvTekinXs", "1")
        Readly_int_TekinXe = GetSetting(Program.apn, "SSC Setting", "ConvTekinXe", "1")
        Readly_int_TekinYs = GetSetting(Program.apn, "SSC Setting", "convtekinYs", "1")
        Readly_int_TekinYe = GetSetting(Program.apn, "SSC Setting", "ConvTekinYe", "1")
        Readly_int_TekinZs = GetSetting(Program.apn, "SSC Setting", "ConvTekinZs", "1")
        Readly_int_TekinZe = GetSetting(Program.apn, "SSC Setting", "ConvTekinZe", "1")

        ' Values come from the registry section "SSC Setting" under Program.apn. The three Tori
        ' values default to 1 and the two UpH values to 0 when absent, and each string result is
        ' converted to Integer on assignment.
        Readly_int_ToriZ = GetSetting(Program.apn, "SSC Setting", "SigutiToriZ", "1")
        Readly_int_ToriX = GetSetting(Program.apn, "SSC Setting", "SigutiToriX", "1")
        Readly_int_ToriY = GetSetting(Program.apn, "SSC Setting", "SigutiToriY", "1")
        Readly_int_UpH = GetSetting(Program.apn, "SSC Setting", "SigutiUpH", "0")
        Readly_int_UpHPos = GetSetting(Program.apn, "SSC Setting", "SigutiUpHPos", "0")

        Readly_str_ReadIn = ""
        Readly_int_Hdl = 0
        Readly_str_ReadIn = DataIO.ReadIn("SigutiInfo")

        ' The old file is deleted first because Binary-mode writes overwrite in place. Without
        ' this, a longer earlier file would keep trailing bytes after the new 20.
        If Dir(Readly_str_ReadIn) <> "" Then Kill(Readly_str_ReadIn)
        Readly_int_Hdl = FreeFile()
        FileOpen(Readly_int_Hdl, Readly_str_ReadIn, OpenMode.Binary)
        ' Written in the order X, Y, Z, UpH, UpHPos, each as a 4-byte Integer, whatever order they
        ' were read from the registry. Any reader of this file must follow this order.
        FilePut(Readly_int_Hdl, Readly_int_ToriX)
        FilePut(Readly_int_Hdl, Readly_int_ToriY)
        FilePut(Readly_int_Hdl, Readly_int_ToriZ)
        FilePut(Readly_int_Hdl, Readly_int_UpH)
        FilePut(Readly_int_Hdl, Readly_int_UpHPos)

        FileClose(Readly_int_Hdl)

        ' Closes the pairing with the ReadIn call above, under the same key.
        DataIO.ReadOut("SigutiInfo")

        Return Readonly_blf_WriteSigutiInfo

    End Function

End Class
End Namespace
