' Loads layout records for several member kinds from fixed-length binary files into shared arrays.
' Each call re-dimensions those arrays from the grid sizes Nspx, Nspy and Nspz. Each loader
' resolves its paths through ReadIn, opens a main file and, where one exists, a companion file,
' then fills the arrays field by field in on-disk order. Most loaders locate each grid point's
' record through IndToriz times a record length, while Access3PPhai first reads a header of
' per-layer counts and start records. Any exception is swallowed and yields False, handles are
' closed in Finally, and ReadOut is then called with the same keys.
Option Explicit On
Imports C1.C1Excel

Imports System.Math
Imports UpdateMSExcel.MyboxLib
Imports UpdateMSExcel.ScadTool
Imports UpdateMSExcel.DataIO
Imports UpdateMSExcel.SIRCADdata

Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI
    Private Shared MaterialBuzaiNum As Integer '他のファイルでも参照できるように追加2017/06/04

    '''2016/07/15  3FF.HAIからの読み込み追加
    Public Shared Function Access3FFhai() As Boolean
        Dim i, j, k As Integer
        Dim flName As String = "", flNameS As String = ""
        Dim fn As Integer = 0
        Dim fnS As Integer = 0
        Dim ret As Boolean = False, Err2 As Boolean = False
        Dim st As Long
        Dim sts As Long

        ' Both arrays are re-created before the path check, so earlier contents are dropped even
        ' when the function then returns False. Index 0 of each dimension is allocated but the
        ' loops below never fill it.
        ReDim FFhai(Nspx + 1, Nspy + 1, Nspz)
        ReDim FFfks(Nspx + 1, Nspy + 1, Nspz)
        flName = ReadIn("FFFHAI_1")
        flNameS = ReadIn("FFFHAIS")
        ' This early return happens before the Try, so ReadOut is not called on this path.
        If flName = "" Then
            Return ret
        End If

        Try
            ' Dir gives an empty string for an absent file, so the handle stays 0 and the fn and
            ' fnS checks below skip both reading and closing it.
            If Dir(flName) <> "" Then
                fn = FreeFile()
                FileOpen(fn, flName, OpenMode.Binary)
            End If
            If Dir(flNameS) <> "" Then
                fnS = FreeFile()
                FileOpen(fnS, flNameS, OpenMode.Binary)
            End If

            ' With no main file nothing is read, yet ret still becomes True and both arrays keep
            ' default values. The companion file is read only inside this loop, so it is ignored
            ' when the main file is missing.
            If fn > 0 Then
                ' Points run over 1..Nspx+1 and 1..Nspy+1 in plan and 1..Nspz in the third
                ' dimension.
                For k = 1 To Nspz
                    For j = 1 To Nspy + 1
                        For i = 1 To Nspx + 1
                            ' IndToriz turns the grid point into a 1-based record number, and the
                            ' product gives a 1-based byte position. For example, with a record
                            ' length of 100, record 3 starts at byte 201.
                            st = (IndToriz(i, j, k) - 1) * FFxHAITIxLEN + 1
                            ' Every field is read from the same st in record order, so these calls
                            ' must match the file layout exactly. Reordering or resizing one
                            ' shifts every later field.
                            FFhai(i, j, k).FUGO = NoSpc(FileGetString(fn, 32, st, True))
                            FFhai(i, j, k).Yori = NoSpc(FileGetString(fn, 1, st, True))
                            FFhai(i, j, k).YORIX = FileGetSingle(fn, st)
                            FFhai(i, j, k).YORIY = FileGetSingle(fn, st)
                            FFhai(i, j, k).Rotate = FileGetSingle(fn, st)
                            FFhai(i, j, k).JIKU = NoSpc(FileGetString(fn, 1, st, True))
                            FFhai(i, j, k).Angle = FileGetSingle(fn, st)
                            FFhai(i, j, k).KKAI = FileGetInteger(fn, st)
                            FFhai(i, j, k).KLVL = FileGetSingle(fn, st)
                            FFhai(i, j, k).Space = NoSpc(FileGetString(fn, 8, st, True))
                            ' The companion record uses the same IndToriz record number but its
                            ' own record length, so both files must hold records in the same
                            ' order.
                            If fnS > 0 Then
                                sts = (IndToriz(i, j, k) - 1) * FFxFUKASHIxLEN + 1
                                FFfks(i, j, k).LW = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).DW = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).RW = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).UW = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).LDS = NoSpc(FileGetString(fnS, 1, sts, True))
                                FFfks(i, j, k).LDx = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).LDy = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).RDS = NoSpc(FileGetString(fnS, 1, sts, True))
                                FFfks(i, j, k).RDx = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).RDy = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).RUS = NoSpc(FileGetString(fnS, 1, sts, True))
                                FFfks(i, j, k).RUx = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).RUy = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).LUS = NoSpc(FileGetString(fnS, 1, sts, True))
                                FFfks(i, j, k).LUx = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).LUy = FileGetInteger(fnS, sts)
                                FFfks(i, j, k).Space = NoSpc(FileGetString(fnS, 4, sts, True))
                            End If
                        Next
                    Next
                Next
            End If
            ' This is reached only if nothing threw. The empty Catch leaves ret False for any
            ' failure, and Finally closes whichever handles were opened.
            ret = True
        Catch
            Err2 = True
        Finally
            If fn > 0 Then FileClose(fn)
            If fnS > 0 Then FileClose(fnS)
        End Try

        ' Runs after the files are closed, whether reading succeeded or failed, with the same keys
        ' that were passed to ReadIn.
        ReadOut("FFFHAI_1")
        ReadOut("FFFHAIS")

        Return ret
    End Function

    ''' <summary>
    ''' Same flow as Access3FFhai, filling SChai from the SCCHAI_1 file and SCjoi from the optional
    ''' SCCJOI file. The return value follows the same rules.
    ''' </summary>
    Public Shared Function Access3SChai() As Boolean
        Dim i, j, k As Integer
        Dim flName As String = "", flNameS As String = ""
        Dim fn As Integer = 0
        Dim fnS As Integer = 0
        Dim ret As Boolean = False, Err2 As Boolean = False
        Dim st As Long
        Dim sts As Long

        ' Re-created before the path check, so a False return still leaves fresh empty arrays.
        ReDim SChai(Nspx + 1, Nspy + 1, Nspz)
        ReDim SCjoi(Nspx + 1, Nspy + 1, Nspz)
        flName = ReadIn("SCCHAI_1")
        flNameS = ReadIn("SCCJOI")
        If flName = "" Then
            Return ret
        End If

        Try
            If Dir(flName) <> "" Then
                fn = FreeFile()
                FileOpen(fn, flName, OpenMode.Binary)
            End If
            If Dir(flNameS) <> "" Then
                fnS = FreeFile()
                FileOpen(fnS, flNameS, OpenMode.Binary)
            End If

            If fn > 0 Then
                For k = 1 To Nspz
                    For j = 1 To Nspy + 1
                        For i = 1 To Nspx + 1
                            ' Record positions follow the same (record - 1) * length + 1 rule,
                            ' using the SChai record length.
                            st = (IndToriz(i, j, k) - 1) * SCxHAITIxLEN + 1
                            ' Each record holds two offset pairs, each with a one-character
                            ' reference code, plus two angles. The field order must match the
                            ' file.
                            With SChai(i, j, k)
                                .FUGO = NoSpc(FileGetString(fn, 32, st, True))
                                .WXYORI = FileGetSingle(fn, st)
                                .WYYORI = FileGetSingle(fn, st)
                                .FXLCR = NoSpc(FileGetString(fn, 1, st, True))
                                .FXYORI = FileGetSingle(fn, st)
                                .FYLCR = NoSpc(FileGetString(fn, 1, st, True))
                                .FYYORI = FileGetSingle(fn, st)
                                .XANGLE = FileGetSingle(fn, st)
                                .YANGLE = FileGetSingle(fn, st)
                                .Space = NoSpc(FileGetString(fn, 6, st, True))
                            End With
                            If fnS > 0 Then
                                ' SCjoi records use their own length but the same IndToriz record
                                ' number as SChai.
                                sts = (IndToriz(i, j, k) - 1) * SCxJOINTxLEN + 1
                                With SCjoi(i, j, k)
                                    .JOIF = NoSpc(FileGetString(fnS, 1, sts, True))
                                    .JOIL = FileGetSingle(fnS, sts)
                                    .SIGU = NoSpc(FileGetString(fnS, 1, sts, True))
                                    .SIGD = NoSpc(FileGetString(fnS, 1, sts, True))
                                    .Space = NoSpc(FileGetString(fnS, 1, sts, True))
                                End With
                            End If
                        Next
                    Next
                Next
            End If
            ' Also reached when the SCCHAI_1 file is absent; only an exception leaves ret False.
            ret = True
        Catch
            Err2 = True
        Finally
            If fn > 0 Then FileClose(fn)
            If fnS > 0 Then FileClose(fnS)
        End Try

        ReadOut("SCCHAI_1")
        ReadOut("SCCJOI")

        Return ret
    End Function

    ''' <summary>
    ''' Same flow as Access3FFhai, filling RChai from the CCCHAI_1 file and RCfks from the optional
    ''' CCCHAIS file. RCfks carries one extra integer, MW.
    ''' </summary>
    Public Shared Function Access3RChai() As Boolean
        Dim i, j, k As Integer
        Dim flName As String = "", flNameS As String = ""
        Dim fn As Integer = 0
        Dim fnS As Integer = 0
        Dim ret As Boolean = False, Err2 As Boolean = False
        Dim st As Long
        Dim sts As Long

        ' Both arrays are reset before any check, so they are empty after an early False return.
        ReDim RChai(Nspx + 1, Nspy + 1, Nspz)
        ReDim RCfks(Nspx + 1, Nspy + 1, Nspz)
        flName = ReadIn("CCCHAI_1")
        flNameS = ReadIn("CCCHAIS")
        If flName = "" Then
            Return ret
        End If

        Try
            If Dir(flName) <> "" Then
                fn = FreeFile()
                FileOpen(fn, flName, OpenMode.Binary)
            End If
            If Dir(flNameS) <> "" Then
                fnS = FreeFile()
                FileOpen(fnS, flNameS, OpenMode.Binary)
            End If

            If fn > 0 Then
                For k = 1 To Nspz
                    For j = 1 To Nspy + 1
                        For i = 1 To Nspx + 1
                            ' Uses the RChai record length; the byte position follows the same
                            ' 1-based rule as the other loaders.
                            st = (IndToriz(i, j, k) - 1) * RCxHAITIxLEN + 1
                            RChai(i, j, k).FUGO = NoSpc(FileGetString(fn, 32, st, True))
                            RChai(i, j, k).YORI = NoSpc(FileGetString(fn, 1, st, True))
                            RChai(i, j, k).TYORIX = FileGetSingle(fn, st)
                            RChai(i, j, k).TYORIY = FileGetSingle(fn, st)
                            RChai(i, j, k).BYORIX = FileGetSingle(fn, st)
                            RChai(i, j, k).BYORIY = FileGetSingle(fn, st)
                            RChai(i, j, k).SYUTENI = NoSpc(FileGetString(fn, 1, st, True))
                            RChai(i, j, k).SYUTENT = NoSpc(FileGetString(fn, 2, st, True))
                            RChai(i, j, k).Angle = FileGetSingle(fn, st)
                            RChai(i, j, k).Space = NoSpc(FileGetString(fn, 8, st, True))
                            If fnS > 0 Then
                                sts = (IndToriz(i, j, k) - 1) * RCxFUKASHIxLEN + 1
                                RCfks(i, j, k).LW = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).DW = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).RW = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).UW = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).LDS = NoSpc(FileGetString(fnS, 1, sts, True))
                                RCfks(i, j, k).LDx = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).LDy = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).RDS = NoSpc(FileGetString(fnS, 1, sts, True))
                                RCfks(i, j, k).RDx = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).RDy = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).RUS = NoSpc(FileGetString(fnS, 1, sts, True))
                                RCfks(i, j, k).RUx = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).RUy = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).LUS = NoSpc(FileGetString(fnS, 1, sts, True))
                                RCfks(i, j, k).LUx = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).LUy = FileGetInteger(fnS, sts)
                                ' MW is the last integer in the companion record, followed by two
                                ' padding characters read into Space.
                                RCfks(i, j, k).MW = FileGetInteger(fnS, sts)
                                RCfks(i, j, k).Space = NoSpc(FileGetString(fnS, 2, sts, True))
                                ' A stored MW of 8224 is treated as no value and replaced with 0,
                                ' so later code sees 0 for those records.
                                If RCfks(i, j, k).MW = 8224 Then
                                    RCfks(i, j, k).MW = 0
                                End If
                            End If
                        Next
                    Next
                Next
            End If
            ret = True
        Catch
            Err2 = True
        Finally
            If fn > 0 Then FileClose(fn)
            If fnS > 0 Then FileClose(fnS)
        End Try

        ReadOut("CCCHAI_1")
        ReadOut("CCCHAIS")

        Return ret
    End Function

    ''' <summary>
    ''' Fills the two-dimensional FCChai from the FCCHAI_1 file; there is no companion file. Zero
    ''' Kbr values are replaced with a parameter default.
    ''' </summary>
    Public Shared Function Access3FCChai() As Boolean
        Dim i, j, k As Integer
        Dim flName As String = ""
        Dim fn As Integer = 0
        Dim ret As Boolean = False, Err2 As Boolean = False
        Dim st As Long

        ' FCChai starts as a 1x1 array and is enlarged to the grid size only once the file is
        ' open. A missing file leaves it at (0,0) and still returns True.
        ReDim FCChai(0, 0)
        flName = ReadIn("FCCHAI_1")
        If flName = "" Then
            Return ret
        End If

        Try
            If Dir(flName) <> "" Then
                fn = FreeFile()
                FileOpen(fn, flName, OpenMode.Binary)
            End If

            If fn > 0 Then
                ReDim FCChai(Nspx + 1, Nspy + 1)
                ' Only plan positions are looped; there is no third-dimension loop here.
                For j = 1 To Nspy + 1
                    For i = 1 To Nspx + 1
                        ' k is never assigned in this function, so it keeps its default of 0 and
                        ' every lookup uses layer 0 of IndToriz.
                        st = (IndToriz(i, j, k) - 1) * FCCxHAITIxLEN + 1
                        FCChai(i, j).Fugo = NoSpc(FileGetString(fn, 32, st, True))
                        FCChai(i, j).Yori = NoSpc(FileGetString(fn, 1, st, True))
                        FCChai(i, j).YORIX = FileGetSingle(fn, st)
                        FCChai(i, j).YORIY = FileGetSingle(fn, st)
                        FCChai(i, j).Rotate = FileGetSingle(fn, st)
                        FCChai(i, j).KKAI = FileGetInteger(fn, st)
                        FCChai(i, j).KLVL = FileGetSingle(fn, st)
                        FCChai(i, j).KLVL2 = FileGetSingle(fn, st)
                        ' Nine characters are read into Dummy here so that the integer fields that
                        ' follow land at their correct offsets.
                        FCChai(i, j).Dummy = NoSpc(FileGetString(fn, 9, st, True))
                        FCChai(i, j).Fks_L = FileGetInteger(fn, st)
                        FCChai(i, j).Fks_D = FileGetInteger(fn, st)
                        FCChai(i, j).Fks_R = FileGetInteger(fn, st)
                        FCChai(i, j).Fks_U = FileGetInteger(fn, st)
                        FCChai(i, j).Fks_M = FileGetInteger(fn, st)
                        FCChai(i, j).Kbr_L = FileGetInteger(fn, st)
                        FCChai(i, j).Kbr_D = FileGetInteger(fn, st)
                        FCChai(i, j).Kbr_R = FileGetInteger(fn, st)
                        FCChai(i, j).Kbr_U = FileGetInteger(fn, st)
                        FCChai(i, j).Kbr_M = FileGetInteger(fn, st)
                        FCChai(i, j).Space = NoSpc(FileGetString(fn, 8, st, True))
                        ' Each Kbr field read as 0 is replaced with MSParam.P35 converted to
                        ' Integer. The Fks fields get no such default and stay 0.
                        If FCChai(i, j).Kbr_U = 0 Then
                            FCChai(i, j).Kbr_U = CInt(MSParam.P35)
                        End If
                        If FCChai(i, j).Kbr_D = 0 Then
                            FCChai(i, j).Kbr_D = CInt(MSParam.P35)
                        End If
                        If FCChai(i, j).Kbr_L = 0 Then
                            FCChai(i, j).Kbr_L = CInt(MSParam.P35)
                        End If
                        If FCChai(i, j).Kbr_R = 0 Then
                            FCChai(i, j).Kbr_R = CInt(MSParam.P35)
                        End If
                        If FCChai(i, j).Kbr_M = 0 Then
                            FCChai(i, j).Kbr_M = CInt(MSParam.P35)
                        End If
                    Next
                Next
            End If
            ret = True
        Catch
            Err2 = True
        Finally
            If fn > 0 Then FileClose(fn)
        End Try

        ReadOut("FCCHAI_1")

        Return ret
    End Function

    ''' <summary>
    ''' Reads a variable number of PPhai records per layer. A header of per-layer counts and start
    ''' records comes first, and the data records are read after it.
    ''' </summary>
    Public Shared Function Access3PPhai() As Boolean
        Dim j As Integer
        Dim ret As Boolean = False, Err2 As Boolean = False
        Dim flName As String = ""
        Dim fn As Integer = 0
        Dim st As Long
        Dim kr As ScadHAIStructure.KORECxHAITI
        Dim n As Integer = 1

        ' PPhai starts at (Nspz, 1) and PPnum at zero counts. If the file is missing, these shapes
        ' are kept and the function still returns True.
        ReDim PPhai(Nspz, n)
        ReDim PPnum(Nspz)
        ' hd holds each layer's starting record number, used below to locate that layer's data.
        Dim hd(Nspz) As Long
        flName = ReadIn("PPTHAI_1")
        If flName = "" Then
            Return ret
        End If

        Try
            If Dir(flName) <> "" Then
                fn = FreeFile()
                FileOpen(fn, flName, OpenMode.Binary)
            End If

            If fn > 0 Then
                ' The header has one entry per layer from 0 to Nspz. Each entry takes 6 bytes: a
                ' record count followed by a starting record number.
                For j = 0 To Nspz
                    st = j * 6L + 1
                    kr.RecNum = FileGetInteger(fn, st)
                    kr.HeadRec = CLng(Val(FileGetLong(fn, st)))
                    PPnum(j) = kr.RecNum
                    hd(j) = kr.HeadRec
                    ' n tracks the largest count, never below 1, so the resized array fits the
                    ' longest layer.
                    If n < PPnum(j) Then
                        n = PPnum(j)
                    End If
                Next
                ' Resized once all counts are known; the loop variable n is then reused as the
                ' record counter for each layer.
                ReDim PPhai(Nspz + 1, n)
                For j = 0 To Nspz
                    ' A layer with a count of 0 skips this loop, and its row in PPhai stays at
                    ' default values.
                    For n = 1 To PPnum(j)
                        ' Data starts after a 512-byte header region, and hd is a 1-based record
                        ' number. For example, with hd = 3 and n = 2, st = 512 + 3 * length + 1,
                        ' which is the fourth record.
                        st = 512 + (hd(j) + n - 2) * PPxHAITIxLEN + 1
                        PPhai(j, n).FUGO = NoSpc(FileGetString(fn, 32, st, True))
                        PPhai(j, n).STX = FileGetInteger(fn, st)
                        PPhai(j, n).STY = FileGetInteger(fn, st)
                        PPhai(j, n).YORIX = FileGetSingle(fn, st)
                        PPhai(j, n).YORIY = FileGetSingle(fn, st)
                        PPhai(j, n).Angle = FileGetSingle(fn, st)
                        PPhai(j, n).PUP = NoSpc(FileGetString(fn, 1, st, True))
                        PPhai(j, n).PDW = NoSpc(FileGetString(fn, 1, st, True))
                        PPhai(j, n).Space = NoSpc(FileGetString(fn, 14, st, True))
                    Next
                Next
            End If
            ' Set whether or not the file existed; only an exception during open or read leaves
            ' ret False.
            ret = True
        Catch
            Err2 = True
        Finally
            If fn > 0 Then FileClose(fn)
        End Try

        ' Called after the file is closed, on both the success and failure paths, but not after
        ' the early return for an empty path.
        ReadOut("PPTHAI_1")

        Return ret
    End Function

End Class
End Namespace
