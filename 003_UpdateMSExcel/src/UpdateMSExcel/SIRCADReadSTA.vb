' Loads tables from paired data files into memory: for each kind of record, a POI file gives a
' point count, a list of codes and per-point values, and an STA file gives fixed-length records
' that are cut into fields one by one. Each pair loader follows the same path. It resets its
' target, asks DataIO.ReadIn for the POI and STA paths, and reads both files only when both exist.
' It then hands each key back through DataIO.ReadOut and turns an error flag and the point count
' into a result. Results go either into ByRef arguments or into shared SIRCADdata tables, with
' slot 0 of every record array left unused. One loader instead parses a comma-separated text file
' line by line.
Namespace UpdateMSExcel
''' <summary>
''' Holds only Shared functions and keeps no state of its own, so everything a call produces is
''' found afterwards in its ByRef arguments or in the SIRCADdata fields it writes.
''' </summary>
Public Class SIRCADReadSTA
    ''' <summary>
    ''' Fills refPOI and refSTA from the files behind the BRACPOI and BRACSTA_1 keys. It returns 1
    ''' when both files existed, were read without an exception and gave a nonzero point count. It
    ''' returns -1 when refPOI.Num is zero and 0 when either read threw. A missing file or empty
    ''' path also leaves 0 unless the point count check turns it into -1, so callers cannot tell "no
    ''' files" from "read error" by the value alone.
    ''' </summary>
    Public Shared Function Access3BRACsta(ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.BRACxSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        ' The value only moves to 1 inside the branch where both files exist; the two checks at
        ' the end of the method can still lower it afterwards.
        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        refPOI.Initialize()
        ' ReDim without Preserve drops any records from an earlier call and leaves one default
        ' element at index 0; records are stored from index 1, so after a full read UBound(refSTA)
        ' equals the record count.
        ReDim refSTA(0)

        ' The key is turned into a path by DataIO.ReadIn; nothing is read when it comes back
        ' empty, and a key whose ReadIn gave no path is never passed to ReadOut below.
        Dim filePOI As String = DataIO.ReadIn("BRACPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("BRACSTA_1")
            If fileSTA <> "" Then
                ' And evaluates both FileExists calls, and both must be true: if only one of the
                ' pair exists, neither is read and the arguments stay in their reset state.
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        ' FreeFile returns a file number not in use; the same variable is reused
                        ' for the STA file after the Finally below has closed this one.
                        FNum = FreeFile()
                        ' Binary mode here, as in the KABE, SG, VBRA and YUKA POI readers, while
                        ' the other POI readers in this class open in Input mode; every POI reader
                        ' takes its values with Input.
                        FileOpen(FNum, filePOI, OpenMode.Binary)
                        Dim Np As Integer
                        ' The first value is the point count Np, and both arrays are sized from it
                        ' before anything else is read, so a count larger than the data that
                        ' follows drives Input past the end of the file and into the Catch.
                        Input(FNum, Np)
                        ReDim refPOI.Fugo(Np)
                        ' Rec gets rows 0 to Np and columns 0 to Nspz, but only column 1 of rows 1
                        ' to Np is filled below; every other cell keeps its default value.
                        ReDim refPOI.Rec(Np, SIRCADdata.Nspz)
                        ' Num is assigned before the codes and values are read, so after a failure
                        ' part way through the loops it can be nonzero while later Fugo and Rec
                        ' entries are still defaults; that also keeps the -1 check at the end from
                        ' firing.
                        refPOI.Num = Np
                        ' All Np codes come first in the file and the per-point values after them,
                        ' so the two loops must stay separate and in this order; merging them into
                        ' one pass per point would read codes as values.
                        For j = 1 To Np
                            Input(FNum, refPOI.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                Input(FNum, refPOI.Rec(j, k))
                            Next
                        Next
                    Catch
                        ' The error is only recorded here: the STA read below still runs, and the
                        ' flag later forces the result to 0 whatever the STA read does.
                        ErrFlag = True
                    Finally
                        ' Finally closes the number whether or not the reads succeeded, so it is
                        ' free again before FreeFile is called for the STA file.
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        ' FileLen gives the STA size in bytes, and integer division by the record
                        ' length drops any partial tail; for example a 1000-byte file with
                        ' 128-byte records yields 7 records and its last 104 bytes are never read.
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        Dim step_ As Integer = filelen \ BRACxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ' Upper bound step_ gives one slot per whole record plus the unused slot
                        ' 0; a file shorter than one record gives step_ = 0, and the loop below
                        ' does not run while the result can still be 1.
                        ReDim refSTA(step_)
                        Dim pt As Integer
                        For i = 1 To step_
                            ' a is the 1-based byte position where record i starts; with a record
                            ' length of 256, record 3 starts at 256 * 2 + 1 = 513. It is
                            ' recomputed from i for every record, so a field-count slip inside one
                            ' record cannot shift the records after it.
                            a = BRACxSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' Initialize runs on each fresh element before its Sunpo entries are
                            ' indexed below.
                            refSTA(i).Initialize()
                            With refSTA(i)
                                ' Every field read gets the same variable a and no line in this
                                ' loop changes it, so this sequence of reads must match the record
                                ' layout field for field; strings pass through MyboxLib.NoSpc and
                                ' numbers are stored as returned.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a, True))
                                .Pat = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .Sunpo(1) = ScadTool.FileGetSingle(FNum, a)
                                .Sunpo(2) = ScadTool.FileGetSingle(FNum, a)
                                .Sunpo(3) = ScadTool.FileGetSingle(FNum, a)
                                .Sunpo(4) = ScadTool.FileGetSingle(FNum, a)
                                .Sunpo(5) = ScadTool.FileGetSingle(FNum, a)
                                .MAT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                ' FileVersion is the last field taken from each BRAC record, after
                                ' the 32-character Space field.
                                .FileVersion = ScadTool.FileGetInteger(FNum, a)
                            End With
                        Next
                    Catch
                        ' A short or unreadable record ends the loop here; records already read
                        ' stay in refSTA and the remaining slots up to step_ stay default.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                ' ReadOut is called for every key whose ReadIn gave a path, whether or not the
                ' files existed, and the STA key is handed back before the POI key, the reverse of
                ' the ReadIn order.
                DataIO.ReadOut("BRACSTA_1")
            End If
            DataIO.ReadOut("BRACPOI")
        End If

        ' The error check comes second so it wins: an empty point list gives -1, but an exception
        ' in either read gives 0 even when Num is also zero.
        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Loads the OWWpoi/OWWsta pair into SIRCADdata.BWWpoi and BWWsta, using 256-byte STA records.
    ''' It returns True once both files were found and both reads succeeded. A read error sets
    ''' ErrFlag and makes the result False, and the tables may hold only the records read before the error.
    ''' </summary>
    Public Shared Function Access3BWsta() As Boolean

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Boolean
        Dim ErrFlag As Boolean

        ReturnC = False             'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        SIRCADdata.BWWpoi.Initialize()
        ' ReDim without Preserve discards every record left in the shared table by an earlier
        ' call, leaving only slot 0.
        ReDim SIRCADdata.BWWsta(0)

        ' The targets are the shared SIRCADdata tables, not arguments, so any other code holding
        ' BWWpoi or BWWsta sees the reset and the new data as soon as they happen.
        Dim filePOI As String = DataIO.ReadIn("OWWpoi")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("OWWsta")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        ' Input mode, as in the FF, KK, RC, RG, SC, SL, VOID and WW POI readers;
                        ' each Input call takes the next value from the file.
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim SIRCADdata.BWWpoi.Fugo(Np)
                        ' Columns 0 to Nspz+1 are allocated, one more than the BRAC reader gives,
                        ' yet the loop below fills only column 1.
                        ReDim SIRCADdata.BWWpoi.Rec(Np, SIRCADdata.Nspz + 1)
                        SIRCADdata.BWWpoi.Num = Np
                        For j = 1 To Np
                            Input(FNum, SIRCADdata.BWWpoi.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                Input(FNum, SIRCADdata.BWWpoi.Rec(j, k))
                            Next
                        Next
                    Catch
                        ' A failed POI read does not stop the STA read that follows; both blocks
                        ' run, and the flag alone decides the result.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' BWxSTAxLEN sets both the record count here and each record's start
                        ' offset below, so if the fields read in the loop change length this
                        ' constant must change with them or records will overlap or leave gaps.
                        Dim step_ As Integer = filelen \ BWxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim SIRCADdata.BWWsta(step_)
                        For i = 1 To step_
                            a = BWxSTAxLEN * (i - 1) + 1
                            ' Initialize runs before the twelve HAI entries are indexed.
                            SIRCADdata.BWWsta(i).Initialize()
                            With SIRCADdata.BWWsta(i)
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a, True))
                                .WTYP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .ATU = ScadTool.FileGetSingle(FNum, a)
                                .HTYP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                ' Twelve HAI entries follow the header fields, each a 3-character
                                ' KEI1, a 3-character KEI2 and a PITCH Single, read in that order.
                                For k = 1 To 12
                                    .HAI(k).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI(k).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI(k).PITCH = ScadTool.FileGetSingle(FNum, a)
                                Next
                                ' The 123-character Space field is the last read from each record.
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 123, a, True))
                            End With
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = Not ErrFlag
                End If
                DataIO.ReadOut("OWWsta")
            End If
            DataIO.ReadOut("OWWpoi")
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Fills the shared SIRCADdata.FFpoi and FFsta from the FFFPOI and FFFSTA files. It returns 1
    ''' after both files were found and read, -1 when FFpoi.Num is zero, and 0 when either read
    ''' threw or the files were not found. As in the BRAC reader, the error check runs after the
    ''' count check and overrides it.
    ''' </summary>
    Public Shared Function Access3FFsta() As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        SIRCADdata.FFpoi.Initialize()
        ' Dropping old records first means a failed or skipped read leaves an empty table, not
        ' stale data from an earlier call.
        ReDim SIRCADdata.FFsta(0)

        Dim filePOI As String = DataIO.ReadIn("FFFPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("FFFSTA")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        ' Input mode, with Rec sized to Nspz+1 columns and only column 1 filled
                        ' for each point.
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim SIRCADdata.FFpoi.Fugo(Np)
                        ReDim SIRCADdata.FFpoi.Rec(Np, SIRCADdata.Nspz + 1)
                        ' Set before the codes are read, so after a mid-file failure Num reports
                        ' the declared count, not the number of codes actually read.
                        SIRCADdata.FFpoi.Num = Np
                        For j = 1 To Np
                            Input(FNum, SIRCADdata.FFpoi.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                Input(FNum, SIRCADdata.FFpoi.Rec(j, k))
                            Next
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' FFxSTAxLEN decides how many records are taken; because the next record's
                        ' start comes from i and not from where a stops, the fields read below
                        ' only have to fit inside one record, not fill it.
                        Dim step_ As Integer = filelen \ FFxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim SIRCADdata.FFsta(step_)
                        For i = 1 To step_
                            a = FFxSTAxLEN * (i - 1) + 1
                            ' No Initialize call precedes this With block: every member assigned
                            ' below is a plain field, not an indexed array element, so the default
                            ' elements made by ReDim can be filled directly.
                            With SIRCADdata.FFsta(i)
                                ' The record opens with a 5-character field stored in Dummy; it is
                                ' read so that Type is taken from the right bytes.
                                .Dummy = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .Type = ScadTool.FileGetInteger(FNum, a)
                                .KEI = ScadTool.FileGetSingle(FNum, a)
                                .Pit = ScadTool.FileGetSingle(FNum, a)
                                .Aki = ScadTool.FileGetSingle(FNum, a)
                                .BB1 = ScadTool.FileGetSingle(FNum, a)
                                .BB2 = ScadTool.FileGetSingle(FNum, a)
                                .FH1 = ScadTool.FileGetSingle(FNum, a)
                                .FH2 = ScadTool.FileGetSingle(FNum, a)
                                .STE = ScadTool.FileGetSingle(FNum, a)
                                .GRI = ScadTool.FileGetSingle(FNum, a)
                                ' Six count and code pairs follow, each an integer then a
                                ' 3-character string, in the order DY, DT, DN, UY, UT, UN.
                                .DYNUM = ScadTool.FileGetInteger(FNum, a)
                                .DYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .DTNUM = ScadTool.FileGetInteger(FNum, a)
                                .DTKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .DNNUM = ScadTool.FileGetInteger(FNum, a)
                                .DNKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .UYNUM = ScadTool.FileGetInteger(FNum, a)
                                .UYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .UTNUM = ScadTool.FileGetInteger(FNum, a)
                                .UTKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .UNNUM = ScadTool.FileGetInteger(FNum, a)
                                .UNKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                ' Four Singles CX, CY, EX and EY come next, then a mix of 1- and
                                ' 2-character codes and Singles up to KUIM and KUIDep.
                                .CX = ScadTool.FileGetSingle(FNum, a)
                                .CY = ScadTool.FileGetSingle(FNum, a)
                                .EX = ScadTool.FileGetSingle(FNum, a)
                                .EY = ScadTool.FileGetSingle(FNum, a)
                                .Typ = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .KSOU = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .KLVL = ScadTool.FileGetSingle(FNum, a)
                                .DXY = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .KUIT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .KEI2 = ScadTool.FileGetSingle(FNum, a)
                                .KEI3 = ScadTool.FileGetSingle(FNum, a)
                                .KUIL = ScadTool.FileGetSingle(FNum, a)
                                .KUIM = ScadTool.FileGetInteger(FNum, a)
                                .KUIDep = ScadTool.FileGetSingle(FNum, a)
                                ' A 10-character Space field ends the fields read from each FF
                                ' record.
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 10, a, True))
                            End With
                        Next
                    Catch
                        ' Records before the failing one stay filled in FFsta; the result becomes
                        ' 0 below.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                DataIO.ReadOut("FFFSTA")
            End If
            ' The POI key is handed back last, after the STA key, mirroring the order the keys
            ' were taken.
            DataIO.ReadOut("FFFPOI")
        End If

        ' Judged on the shared FFpoi.Num, which this method assigns only when the POI file was
        ' opened and its count read.
        If SIRCADdata.FFpoi.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Reads the files behind KABEGPOI and KABEGSTA into refPOI and refSTA and returns 1, -1 or 0
    ''' with the same rules as Access3BRACsta. Its STA records hold nested tables of fixed size: 15
    ''' X and 15 Y span entries, then 20 entries each for KOBH, MABAH and VBRAH, with a dummy field
    ''' between groups. Every table is read in full for every record, whether or not the entries
    ''' hold data.
    ''' </summary>
    Public Shared Function Access3KABEsta(ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.KABExSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        refPOI.Initialize()
        ' Slot 0 stays a default element after this, and real records start at index 1 once the
        ' STA file is read.
        ReDim refSTA(0)

        Dim filePOI As String = DataIO.ReadIn("KABEGPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("KABEGSTA")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        ' Binary mode, and Rec sized to columns 0 to Nspz as in the BRAC reader;
                        ' only column 1 of each point is filled.
                        FileOpen(FNum, filePOI, OpenMode.Binary)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim refPOI.Fugo(Np)
                        ReDim refPOI.Rec(Np, SIRCADdata.Nspz)
                        refPOI.Num = Np
                        For j = 1 To Np
                            Input(FNum, refPOI.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                Input(FNum, refPOI.Rec(j, k))
                            Next
                        Next
                    Catch ex As Exception
                        ' The exception is not kept; the flag is the only trace of the failure
                        ' once the method returns.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' All nested tables read below for one record must fit within KABExSTAxLEN
                        ' bytes, since the next record's start is computed from this constant.
                        Dim step_ As Integer = filelen \ KABExSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim refSTA(step_)

                        Dim pt As Integer
                        For i = 1 To step_
                            a = KABExSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' Initialize runs first because SPNX, SPNY, KOBH, MABAH and VBRAH are
                            ' all indexed arrays inside the record.
                            refSTA(i).Initialize()
                            With refSTA(i)
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                .BUNX = ScadTool.FileGetInteger(FNum, a)
                                .BUNY = ScadTool.FileGetInteger(FNum, a)
                                .GridX = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .GridY = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                ' Each span entry is three 1-character codes interleaved with two
                                ' Singles, in the order HEI, STI, ST, ENI, EN; the Y table that
                                ' follows has the same shape.
                                For pt = 1 To 15
                                    .SPNX(pt).HEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SPNX(pt).STI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SPNX(pt).ST = ScadTool.FileGetSingle(FNum, a)
                                    .SPNX(pt).ENI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SPNX(pt).EN = ScadTool.FileGetSingle(FNum, a)
                                Next
                                For pt = 1 To 15
                                    .SPNY(pt).HEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SPNY(pt).STI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SPNY(pt).ST = ScadTool.FileGetSingle(FNum, a)
                                    .SPNY(pt).ENI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SPNY(pt).EN = ScadTool.FileGetSingle(FNum, a)
                                Next
                                ' DMY1 takes 16 characters between the span tables and KOBH; it
                                ' must stay in the read sequence so that KOBH starts at the right
                                ' byte.
                                .DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 16, a, True))
                                ' Each of the 20 KOBH entries is a 32-character code, three
                                ' integers, three 1-character codes, the Level integer and a
                                ' 1-character Danmen.
                                For pt = 1 To 20
                                    .KOBH(pt).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                    .KOBH(pt).TORIY = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).STX = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).ENX = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).SPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).EPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).Level = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).Danmen = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                Next
                                ' DMY2 is another 16-character spacer before the MABAH table.
                                .DMY2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 16, a, True))
                                ' MABAH entries match KOBH in count but order their fields
                                ' differently, with a 3-character Angle and the YORII integer
                                ' last.
                                For pt = 1 To 20
                                    .MABAH(pt).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                    .MABAH(pt).TORIX = ScadTool.FileGetInteger(FNum, a)
                                    .MABAH(pt).DNY = ScadTool.FileGetInteger(FNum, a)
                                    .MABAH(pt).UPY = ScadTool.FileGetInteger(FNum, a)
                                    .MABAH(pt).DPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .MABAH(pt).UPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .MABAH(pt).Angle = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .MABAH(pt).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .MABAH(pt).YORII = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' DMY3 takes 40 characters, more than the spacers before it,
                                ' before the VBRAH table starts.
                                .DMY3 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 40, a, True))
                                ' Each VBRAH entry is a 32-character code followed by twelve
                                ' integers: Xi, Yi, Xj, Yj, then the pairs LDx/LDy, LUx/LUy,
                                ' RDx/RDy and RUx/RUy.
                                For pt = 1 To 20
                                    .VBRAH(pt).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                    .VBRAH(pt).Xi = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).Yi = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).Xj = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).Yj = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).LDx = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).LDy = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).LUx = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).LUy = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).RDx = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).RDy = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).RUx = ScadTool.FileGetInteger(FNum, a)
                                    .VBRAH(pt).RUy = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' DMY4, 32 characters, is the last field read from each KABE
                                ' record.
                                .DMY4 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                            End With
                        Next
                    Catch ex As Exception
                        ' A failure here keeps records read so far and leaves the rest default;
                        ' only the flag reports it.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                DataIO.ReadOut("KABEGSTA")
            End If
            DataIO.ReadOut("KABEGPOI")
        End If

        ' Same order as the other Integer loaders: -1 for an empty point list, then 0 on any
        ' error, which overrides it.
        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Loads KKKPOI/KKKSTA into SIRCADdata.KKKpoi and KKKsta, using 128-byte STA records. It
    ''' returns True once both files were found and both reads succeeded. After a read error it
    ''' returns False, and the tables keep whatever was read before the failure.
    ''' </summary>
    Public Shared Function Access3KKsta() As Boolean

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Boolean
        Dim ErrFlag As Boolean

        ReturnC = False             'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        SIRCADdata.KKKpoi.Initialize()
        ' Reset before any file access, so a missing file leaves KKKsta empty instead of holding
        ' an earlier load.
        ReDim SIRCADdata.KKKsta(0)

        Dim filePOI As String = DataIO.ReadIn("KKKPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("KKKSTA")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim SIRCADdata.KKKpoi.Fugo(Np)
                        ' Columns 0 to Nspz+1 are allocated, but only column 1 is filled for each
                        ' point.
                        ReDim SIRCADdata.KKKpoi.Rec(Np, SIRCADdata.Nspz + 1)
                        SIRCADdata.KKKpoi.Num = Np
                        For j = 1 To Np
                            Input(FNum, SIRCADdata.KKKpoi.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                ' The inner loop runs once per point, so the file holds exactly Np
                                ' values after the Np codes.
                                Input(FNum, SIRCADdata.KKKpoi.Rec(j, k))
                            Next
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' KKxSTAxLEN fixes the stride between records; the bytes left in a record
                        ' after the last field read are passed over because the next start is
                        ' computed from i.
                        Dim step_ As Integer = filelen \ KKxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim SIRCADdata.KKKsta(step_)
                        For i = 1 To step_
                            a = KKxSTAxLEN * (i - 1) + 1
                            ' Initialize runs before the four Dat entries are indexed.
                            SIRCADdata.KKKsta(i).Initialize()
                            ' Each KK record opens with a 12-character and a 1-character field,
                            ' read into the locals strb and fugo so that Dat(1) starts at the
                            ' right byte.
                            Dim strb As String = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 12, a, True))
                            Dim fugo As String = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))

                            With SIRCADdata.KKKsta(i)
                                ' Four Dat entries, each a 1-character SYU, two 1-character codes
                                ' and a Single for X, the same three for Y, then WWW and HHH as
                                ' Singles.
                                For k = 1 To 4
                                    .Dat(k).SYU = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .Dat(k).XIT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .Dat(k).XSG = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .Dat(k).XLL = ScadTool.FileGetSingle(FNum, a)
                                    .Dat(k).YIT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .Dat(k).YSG = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .Dat(k).YLL = ScadTool.FileGetSingle(FNum, a)
                                    .Dat(k).WWW = ScadTool.FileGetSingle(FNum, a)
                                    .Dat(k).HHH = ScadTool.FileGetSingle(FNum, a)
                                Next
                                ' A 31-character tail is read into strd as the last field of each
                                ' record.
                                Dim strd As String = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 31, a, True))
                            End With
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = Not ErrFlag
                End If
                DataIO.ReadOut("KKKSTA")
            End If
            DataIO.ReadOut("KKKPOI")
        End If

        Return ReturnC

    End Function


    ''' <summary>
    ''' Reads the KUIINP_1 text file as comma-separated lines into SIRCADdata.KUIsta, one row per
    ''' line starting at index 1. It returns 1 when at least one line was read without error. It
    ''' returns -1 when the key gives no path, the file is missing or the file has no lines. It
    ''' returns 0 when a line could not be read or split into enough fields.
    ''' </summary>
    Public Shared Function Access3KUIinp() As Integer

        ' Starts at -1 so that the early jumps to label 90 leave "nothing read" as the result
        ' unless later checks change it.
        Dim RetuenC As Integer = -1
        Dim ErrFlag As Boolean = False

        ' Reset to a single empty slot; rows are appended after it, so UBound ends up equal to the
        ' number of lines read.
        ReDim SIRCADdata.KUIsta(0)
        Dim fileKUI As String = DataIO.ReadIn("KUIINP_1")
        ' Both an empty path and a missing file jump to label 90, which still calls ReadOut and
        ' runs the final checks.
        If fileKUI = "" Then
            GoTo 90
        ElseIf My.Computer.FileSystem.FileExists(fileKUI) = False Then
            GoTo 90
        End If
        '-------------------<< read STA >>
        Dim sr As New System.IO.StreamReader(fileKUI, System.Text.Encoding.Default)
        Try
            ' EndOfStream is tested before each ReadLine, so a file ending in a newline produces
            ' no extra empty row.
            While Not sr.EndOfStream
                Dim L As String = sr.ReadLine()
                ' The array grows by one before the line is split, so a line that fails part way
                ' still leaves its row in KUIsta with only some fields set, and UBound counts it.
                ReDim Preserve SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta) + 1)
                ' Each line needs at least 15 comma-separated fields; a shorter line, including a
                ' blank one, puts an index past the end of s and ends the loop through the Catch.
                ' Fields after the fifteenth are ignored.
                Dim s() As String = Split(L, ",")
                ' s(0) is stored as text; the remaining fields go through Val, which reads the
                ' leading numeric part and gives 0 when there is none, so "12.5mm" gives 12.5 and
                ' an empty field gives 0.
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KisoFugo = s(0)
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KEI1 = Val(s(1))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KEI2 = Val(s(2))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIN1 = Val(s(3))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIND1 = Val(s(4))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIN2 = Val(s(5))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIND2 = Val(s(6))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxA1 = Val(s(7))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxA2 = Val(s(8))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxB1 = Val(s(9))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxB2 = Val(s(10))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIN1 = Val(s(11))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIND1 = Val(s(12))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIN2 = Val(s(13))
                SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIND2 = Val(s(14))
            End While
        Catch
            ' Rows read before the failure stay in KUIsta, including the partly filled one; the
            ' result becomes 0 below.
            ErrFlag = True
        Finally
            sr.Close()
        End Try
        '------------------------------------------
        RetuenC = 1

90:
        ' Runs on every path, including the early jumps, so ReadOut is called with this key even
        ' when ReadIn gave no path.
        DataIO.ReadOut("KUIINP_1")

        ' UBound 0 means no line was added, as with an empty file, and gives -1; an error then
        ' overrides that with 0.
        If UBound(SIRCADdata.KUIsta) = 0 Then
            RetuenC = -1
        End If
        If ErrFlag = True Then
            RetuenC = 0
        End If

        Return RetuenC

    End Function

    ''' <summary>
    ''' Reads one of three POI/STA pairs chosen by Flag into refPOI and refSTA and returns 1, -1 or
    ''' 0 with the rules of Access3BRACsta. Flags 0 and 1 read Nspz values per point from the POI
    ''' file. Flag 2 requires its POI file to exist but never reads it. All three choices share the
    ''' RCxSTAxLEN record layout.
    ''' </summary>
    Public Shared Function Access3RCsta(ByVal Flag As Integer, ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.RCxSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        Dim mojiP As String = ""
        Dim mojiS As String = ""

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        Select Case Flag
            Case 0
                mojiP = "CCCPOI"
                mojiS = "CCCSTA"
            Case 1
                mojiP = "PPPPOI"
                mojiS = "PPPSTA"
            Case 2
                mojiP = "FCCPOI"
                mojiS = "FCCSTA"
        End Select

        ' Reset after the keys are chosen but before any file access, so both arguments are
        ' cleared even when no file is found.
        refPOI.Initialize()
        ReDim refSTA(0)
        Dim pt As Integer

        Dim filePOI As String = DataIO.ReadIn(mojiP)
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn(mojiS)
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    If Flag = 0 Or Flag = 1 Then
                        Try
                            FNum = FreeFile()
                            FileOpen(FNum, filePOI, OpenMode.Input)
                            Dim Np As Integer
                            Input(FNum, Np)
                            ReDim refPOI.Fugo(Np)
                            ' Rec spans columns 0 to Nspz+1 while the loop below fills 1 to Nspz,
                            ' leaving column 0 and the last column at their defaults.
                            ReDim refPOI.Rec(Np, SIRCADdata.Nspz + 1)
                            refPOI.Num = Np
                            For j = 1 To Np
                                Input(FNum, refPOI.Fugo(j))
                            Next
                            For j = 1 To Np
                                ' Values are read point by point, Nspz for each, so the file must
                                ' hold Np * Nspz of them after the codes; for example Np = 3 and
                                ' Nspz = 4 takes 12 values.
                                For k = 1 To SIRCADdata.Nspz
                                    Input(FNum, refPOI.Rec(j, k))
                                Next
                            Next
                        Catch
                            ErrFlag = True
                        Finally
                            FileClose(FNum)
                        End Try
                    End If
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' The same record length serves all three Flag choices, so every STA file
                        ' reached through this method must use one layout.
                        Dim step_ As Integer = filelen \ RCxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim refSTA(step_)
                        For i = 1 To step_
                            a = RCxSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' Initialize runs before TOP, BTM, TSIN and BSIN are indexed.
                            refSTA(i).Initialize()
                            With refSTA(i)
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a, True))
                                .KEIJYO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .Dx = ScadTool.FileGetSingle(FNum, a)
                                .Dy = ScadTool.FileGetSingle(FNum, a)
                                .Type = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .TFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .THOSO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                ' Eight TOP integers follow the codes TFUTO and THOSO, and eight
                                ' BTM integers follow BFUTO and BHOSO; the top and bottom halves
                                ' have the same shape.
                                For pt = 1 To 8
                                    .TOP(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                .BFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .BHOSO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                For pt = 1 To 8
                                    .BTM(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' The TH and BH groups each hold a 10-character code, a
                                ' 3-character code and a Single.
                                .THKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 10, a, True))
                                .THTYP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .THPIT = ScadTool.FileGetSingle(FNum, a)
                                .BHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 10, a, True))
                                .BHTYP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .BHPIT = ScadTool.FileGetSingle(FNum, a)

                                ' The TS and BS groups each hold two 5-character codes, four
                                ' integers and two Singles.
                                .TSFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .TSHOSO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                For pt = 1 To 4
                                    .TSIN(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                .TDsx = ScadTool.FileGetSingle(FNum, a)
                                .TDsy = ScadTool.FileGetSingle(FNum, a)
                                .BSFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .BSHOSO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                For pt = 1 To 4
                                    .BSIN(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                .BDsx = ScadTool.FileGetSingle(FNum, a)
                                .BDsy = ScadTool.FileGetSingle(FNum, a)

                                ' Two pairs of a 3-character code and a Single, for HABAT and
                                ' HABAB, come before the 93-character Space and the closing
                                ' FileVersion integer.
                                .HABATKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .HABATPIT = ScadTool.FileGetSingle(FNum, a)
                                .HABABKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .HABABPIT = ScadTool.FileGetSingle(FNum, a)

                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 93, a, True))
                                .FileVersion = ScadTool.FileGetInteger(FNum, a)
                            End With
                        Next
                    Catch
                        ' The loop stops at the failing record; earlier records stay, later slots
                        ' stay default, and the result becomes 0.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                ' The keys handed back are the ones chosen by Flag, so ReadOut sees the same names
                ' ReadIn did.
                DataIO.ReadOut(mojiS)
            End If
            DataIO.ReadOut(mojiP)
        End If

        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Reads one of eight POI/STA pairs chosen by Flag, 0 to 7, into refPOI and refSTA, returning
    ''' 1, -1 or 0 with the rules of Access3BRACsta. Flag also decides how many values per point the
    ''' POI file holds: Nspz+1 for Flags 0 and 1, one for Flags 2 to 7. All eight choices share the
    ''' RGxSTAxLEN record layout.
    ''' </summary>
    Public Shared Function Access3RGsta(ByVal Flag As Integer, ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.RGxSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        Dim mojiP As String = ""
        Dim mojiS As String = ""

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        Select Case Flag
            Case 0
                mojiP = "GGGPOI"
                mojiS = "GGGSTA"
            Case 1
                mojiP = "CGGPOI"
                mojiS = "CGGSTA"
            Case 2
                mojiP = "FGGPOI"
                mojiS = "FGGSTA"
            Case 3
                mojiP = "CFGPOI"
                mojiS = "CFGSTA"

            Case 4
                mojiP = "BBBPOI"
                mojiS = "BBBSTA"
            Case 5
                mojiP = "CBBPOI"
                mojiS = "CBBSTA"
            Case 6
                mojiP = "FBBPOI"
                mojiS = "FBBSTA"
            Case 7
                mojiP = "CFBPOI"
                mojiS = "CFBSTA"
        End Select

        refPOI.Initialize()
        ReDim refSTA(0)
        Dim pt As Integer

        Dim filePOI As String = DataIO.ReadIn(mojiP)
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn(mojiS)
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim refPOI.Fugo(Np)
                        ' Rec is given columns 0 to Nspz+1 so that Flags 0 and 1 can fill the full
                        ' width below.
                        ReDim refPOI.Rec(Np, SIRCADdata.Nspz + 1)
                        refPOI.Num = Np
                        For j = 1 To Np
                            Input(FNum, refPOI.Fugo(j))
                        Next
                        For j = 1 To Np
                            ' The Select is evaluated again for every point; a Flag outside 0 to 7
                            ' reads no Rec values at all, leaving only the codes.
                            Select Case Flag
                                Case 0, 1
                                    ' Columns 1 to Nspz+1 fill the full allocated width; for
                                    ' example Nspz = 4 reads five values per point.
                                    For k = 1 To SIRCADdata.Nspz + 1
                                        Input(FNum, refPOI.Rec(j, k))
                                    Next
                                Case 2, 3, 4, 5, 6, 7
                                    ' Only Rec(j, 1) is read for these Flags, so the file holds
                                    ' exactly one value per point after the codes.
                                    Input(FNum, refPOI.Rec(j, 1))
                            End Select
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' The record count is whole records only; a trailing partial record is
                        ' never read.
                        Dim step_ As Integer = filelen \ RGxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim refSTA(step_)
                        For i = 1 To step_
                            a = RGxSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' Initialize runs before LTEK, CTEK, RTEK and the three 3TK arrays are
                            ' indexed.
                            refSTA(i).Initialize()
                            With refSTA(i)
                                ' FUGO is 9 characters here, longer than the 7 used by the RC
                                ' reader, and is followed by Type and eight Singles.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 9, a, True))
                                .Type = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .LBB = ScadTool.FileGetSingle(FNum, a)
                                .LDD = ScadTool.FileGetSingle(FNum, a)
                                .CBB = ScadTool.FileGetSingle(FNum, a)
                                .CDD = ScadTool.FileGetSingle(FNum, a)
                                .RBB = ScadTool.FileGetSingle(FNum, a)
                                .RDD = ScadTool.FileGetSingle(FNum, a)
                                .LLL = ScadTool.FileGetSingle(FNum, a)
                                .RLL = ScadTool.FileGetSingle(FNum, a)

                                ' The L, C and R groups share one shape: two 3-character codes
                                ' followed by eight integers.
                                .LFKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                For pt = 1 To 8
                                    .LTEK(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                .CFKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .CHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                For pt = 1 To 8
                                    .CTEK(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                .RFKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .RHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                For pt = 1 To 8
                                    .RTEK(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' Three triples follow for L, C and R, each a 10-character code, a
                                ' 3-character code and a Single.
                                .LSTRK = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 10, a, True))
                                .LSTRT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LSTRP = ScadTool.FileGetSingle(FNum, a)
                                .CSTRK = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 10, a, True))
                                .CSTRT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .CSTRP = ScadTool.FileGetSingle(FNum, a)
                                .RSTRK = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 10, a, True))
                                .RSTRT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .RSTRP = ScadTool.FileGetSingle(FNum, a)
                                ' HARD and STRS are integers on either side of the 3-character
                                ' HARK, then four integers each for L3TK, C3TK and R3TK.
                                .HARD = ScadTool.FileGetInteger(FNum, a)
                                .HARK = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .STRS = ScadTool.FileGetInteger(FNum, a)
                                For pt = 1 To 4
                                    .L3TK(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                For pt = 1 To 4
                                    .C3TK(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                For pt = 1 To 4
                                    .R3TK(pt) = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' A 64-character Space ends the fields read from each RG record.
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 64, a, True))
                            End With
                        Next
                    Catch
                        ' Records already read stay in refSTA; the flag turns the result into 0
                        ' after the count check.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                DataIO.ReadOut(mojiS)
            End If
            DataIO.ReadOut(mojiP)
        End If

        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Reads the SCC pair (Flag 0) or the SPP pair (Flag 1) into refPOI and refSTA and returns 1,
    ''' -1 or 0 like the other Integer loaders. Each STA record is read as two halves in a row, into
    ''' Dan(0) and then Dan(1), with the same field sequence in both. Nspz values per point are read
    ''' from the POI file.
    ''' </summary>
    Public Shared Function Access3SCsta(ByVal Flag As Integer, ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.SCxSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        ' a2 carries the read position from the end of Dan(0) into Dan(1).
        Dim a2 As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        Dim mojiP As String = ""
        Dim mojiS As String = ""

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        Select Case Flag
            Case 0
                mojiP = "SCCPOI"
                mojiS = "SCCSTA"
            Case 1
                mojiP = "SPPPOI"
                mojiS = "SPPSTA"
        End Select

        refPOI.Initialize()
        ReDim refSTA(0)
        Dim pt As Integer

        Dim filePOI As String = DataIO.ReadIn(mojiP)
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn(mojiS)
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim refPOI.Fugo(Np)
                        ' Rec is sized to Nspz+1 columns; columns 1 to Nspz are read for each
                        ' point.
                        ReDim refPOI.Rec(Np, SIRCADdata.Nspz + 1)
                        refPOI.Num = Np
                        For j = 1 To Np
                            Input(FNum, refPOI.Fugo(j))
                        Next
                        For j = 1 To Np
                            ' The file must hold Np * Nspz values after the codes, taken one point
                            ' at a time.
                            For k = 1 To SIRCADdata.Nspz
                                Input(FNum, refPOI.Rec(j, k))
                            Next
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long

                        filelen = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' The count covers whole records only, each holding both halves.
                        Dim step_ As Integer = filelen \ SCxSTAxLEN

                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim refSTA(step_)
                        For i = 1 To step_
                            ' a marks the start of the record; a2 = a further down hands Dan(1)
                            ' whatever position a holds after the Dan(0) reads.
                            a = SCxSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' Initialize runs before the Dan entries are used.
                            refSTA(i).Initialize()
                            With refSTA(i)
                                ' Inside this inner With, every member refers to Dan(0), not to
                                ' the record itself.
                                With .Dan(0)
                                    ' The half opens with a 7-character FUGO, Type and TPat, then
                                    ' four blocks TX, TY, BX and BY, each a 2-character code, four
                                    ' Singles and a 1-character code.
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a, True))
                                    .Type = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .TPat = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                    .TXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                    .TXHH = ScadTool.FileGetSingle(FNum, a)
                                    .TXBB = ScadTool.FileGetSingle(FNum, a)
                                    .TXTW = ScadTool.FileGetSingle(FNum, a)
                                    .TXTF = ScadTool.FileGetSingle(FNum, a)
                                    .TXMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .TYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                    .TYHH = ScadTool.FileGetSingle(FNum, a)
                                    .TYBB = ScadTool.FileGetSingle(FNum, a)
                                    .TYTW = ScadTool.FileGetSingle(FNum, a)
                                    .TYTF = ScadTool.FileGetSingle(FNum, a)
                                    .TYMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .BPAT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                    .BXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                    .BXHH = ScadTool.FileGetSingle(FNum, a)
                                    .BXBB = ScadTool.FileGetSingle(FNum, a)
                                    .BXTW = ScadTool.FileGetSingle(FNum, a)
                                    .BXTF = ScadTool.FileGetSingle(FNum, a)
                                    .BXMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .BYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                    .BYHH = ScadTool.FileGetSingle(FNum, a)
                                    .BYBB = ScadTool.FileGetSingle(FNum, a)
                                    .BYTW = ScadTool.FileGetSingle(FNum, a)
                                    .BYTF = ScadTool.FileGetSingle(FNum, a)
                                    .BYMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True)) ' "S"
                                    ' Eight Singles, KTWX to KBFY, follow TOSI.
                                    .KTWX = ScadTool.FileGetSingle(FNum, a)
                                    .KTFX = ScadTool.FileGetSingle(FNum, a)
                                    .KTWY = ScadTool.FileGetSingle(FNum, a)
                                    .KTFY = ScadTool.FileGetSingle(FNum, a)
                                    .KBWX = ScadTool.FileGetSingle(FNum, a)
                                    .KBFX = ScadTool.FileGetSingle(FNum, a)
                                    .KBWY = ScadTool.FileGetSingle(FNum, a)
                                    .KBFY = ScadTool.FileGetSingle(FNum, a)
                                    ' XRR and YRR are integers; CFT and FileVersion close this
                                    ' half.
                                    .XRR = ScadTool.FileGetInteger(FNum, a)
                                    .YRR = ScadTool.FileGetInteger(FNum, a)
                                    .CFT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .FileVersion = ScadTool.FileGetInteger(FNum, a)
                                End With

                                ' Dan(1) continues from this copied position, and a is not used
                                ' again for this record; the next record's start is recomputed
                                ' from i, so where a2 stops does not matter.
                                a2 = a
                                ' Inside this With, every member refers to Dan(1).
                                With .Dan(1)
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a2, True))
                                    .Type = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a2, True))
                                    .TPat = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a2, True))
                                    .TXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a2, True))
                                    ' Dan(1) wraps its numeric reads in Val, unlike Dan(0); the
                                    ' number and order of fields read are the same as in the first
                                    ' half.
                                    .TXHH = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TXBB = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TXTW = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TXTF = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TXMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a2, True))
                                    .TYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a2, True))
                                    .TYHH = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TYBB = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TYTW = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TYTF = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .TYMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a2, True))
                                    .BPAT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a2, True))
                                    .BXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a2, True))
                                    .BXHH = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BXBB = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BXTW = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BXTF = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BXMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a2, True))
                                    .BYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a2, True))
                                    .BYHH = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BYBB = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BYTW = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BYTF = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .BYMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a2, True))
                                    .TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a2, True)) ' "S"
                                    .KTWX = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .KTFX = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .KTWY = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .KTFY = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .KBWX = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .KBFX = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .KBWY = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .KBFY = Val(ScadTool.FileGetSingle(FNum, a2))
                                    .XRR = Val(ScadTool.FileGetInteger(FNum, a2))
                                    .YRR = Val(ScadTool.FileGetInteger(FNum, a2))
                                    .CFT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a2, True))
                                    ' FileVersion is read without Val here, as in Dan(0).
                                    .FileVersion = ScadTool.FileGetInteger(FNum, a2)
                                End With
                            End With
                        Next
                    Catch
                        ' A failure in either half stops the loop; the record being read may then
                        ' hold only Dan(0), or part of it.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                DataIO.ReadOut(mojiS)
            End If
            DataIO.ReadOut(mojiP)
        End If

        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Reads one of four POI/STA pairs chosen by Flag, 0 to 3, into refPOI and refSTA and returns
    ''' 1, -1 or 0 with the rules of Access3BRACsta. Flag 0 expects Nspz+1 values per point in the
    ''' POI file, and Flags 1 to 3 expect one. All four choices share the SGxSTAxLEN record layout.
    ''' </summary>
    Public Shared Function Access3SGsta(ByVal Flag As Integer, ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.SGxSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        Dim mojiP As String = ""
        Dim mojiS As String = ""

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        Select Case Flag
            Case 0
                mojiP = "SGGPOI"
                mojiS = "SGGSTA"
            Case 1
                mojiP = "SCGPOI"
                mojiS = "SCGSTA"
            Case 2
                mojiP = "SBBPOI"
                mojiS = "SBBSTA"
            Case 3
                mojiP = "SCBPOI"
                mojiS = "SCBSTA"
        End Select

        refPOI.Initialize()
        ReDim refSTA(0)
        Dim pt As Integer

        Dim filePOI As String = DataIO.ReadIn(mojiP)
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn(mojiS)
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        ' Binary mode, as in the BRAC reader, with Rec sized to Nspz+1 columns.
                        FileOpen(FNum, filePOI, OpenMode.Binary)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim refPOI.Fugo(Np)
                        ReDim refPOI.Rec(Np, SIRCADdata.Nspz + 1)
                        refPOI.Num = Np
                        For j = 1 To Np
                            Input(FNum, refPOI.Fugo(j))
                        Next
                        For j = 1 To Np
                            ' Flag is tested for each point; a value outside 0 to 3 reads codes
                            ' only and leaves every Rec cell default.
                            Select Case Flag
                                Case 0
                                    ' For Flag 0 each point takes Nspz+1 values; for example Nspz
                                    ' = 4 gives five per point.
                                    For k = 1 To SIRCADdata.Nspz + 1
                                        Input(FNum, refPOI.Rec(j, k))
                                    Next
                                Case 1, 2, 3
                                    Input(FNum, refPOI.Rec(j, 1))
                            End Select
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        Dim step_ As Integer = filelen \ SGxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim refSTA(step_)
                        For i = 1 To step_
                            a = SGxSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' No Initialize call: every member set below is a plain field, so the
                            ' default elements made by ReDim are filled directly.
                            With refSTA(i)
                                ' FUGO is 8 characters here, followed by Type and three groups L,
                                ' C and R of the same shape: a 2-character code, four Singles and
                                ' a 1-character code.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 8, a, True))
                                .Type = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .LTP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .LHH = ScadTool.FileGetSingle(FNum, a)
                                .LBB = ScadTool.FileGetSingle(FNum, a)
                                .LTW = ScadTool.FileGetSingle(FNum, a)
                                .LTF = ScadTool.FileGetSingle(FNum, a)
                                .LMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .CTP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .CHH = ScadTool.FileGetSingle(FNum, a)
                                .CBB = ScadTool.FileGetSingle(FNum, a)
                                .CTW = ScadTool.FileGetSingle(FNum, a)
                                .CTF = ScadTool.FileGetSingle(FNum, a)
                                .CMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .RTP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .RHH = ScadTool.FileGetSingle(FNum, a)
                                .RBB = ScadTool.FileGetSingle(FNum, a)
                                .RTW = ScadTool.FileGetSingle(FNum, a)
                                .RTF = ScadTool.FileGetSingle(FNum, a)
                                .RMM = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                ' DMY takes 4 characters between the groups and the eight Singles
                                ' LLL, RLL and LE1 to RE2.
                                .DMY = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 4, a, True))
                                .LLL = ScadTool.FileGetSingle(FNum, a)
                                .RLL = ScadTool.FileGetSingle(FNum, a)
                                .LE1 = ScadTool.FileGetSingle(FNum, a)
                                .LE2 = ScadTool.FileGetSingle(FNum, a)
                                .CE1 = ScadTool.FileGetSingle(FNum, a)
                                .CE2 = ScadTool.FileGetSingle(FNum, a)
                                .RE1 = ScadTool.FileGetSingle(FNum, a)
                                .RE2 = ScadTool.FileGetSingle(FNum, a)
                                ' Three integers LRR, CRR and RRR and an 18-character Space close
                                ' the record.
                                .LRR = ScadTool.FileGetInteger(FNum, a)
                                .CRR = ScadTool.FileGetInteger(FNum, a)
                                .RRR = ScadTool.FileGetInteger(FNum, a)
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 18, a, True))
                            End With
                        Next
                    Catch
                        ' Earlier records stay filled; the result becomes 0 after the count check.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                DataIO.ReadOut(mojiS)
            End If
            DataIO.ReadOut(mojiP)
        End If

        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Loads SSSPOI/SSSSTA into SIRCADdata.SLBpoi and SLBsta, using 256-byte STA records. It
    ''' returns True once both files were found and read. A read error makes the result False and
    ''' leaves the tables partly filled.
    ''' </summary>
    Public Shared Function Access3SLsta() As Boolean

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Boolean
        Dim ErrFlag As Boolean

        ReturnC = False             'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        SIRCADdata.SLBpoi.Initialize()
        ReDim SIRCADdata.SLBsta(0)

        ' Before any file is read, Rec gets a zero-row shape whose width depends on Z0level:
        ' Nspz+1 columns when it is 0, Nspz+2 otherwise, so Rec is already dimensioned when no
        ' file is found.
        If SIRCADdata.Z0level = 0 Then ' #Z_first_p
            ReDim SIRCADdata.SLBpoi.Rec(0, SIRCADdata.Nspz + 1)       'dummy set
        Else                        ' #Z_first_s
            ReDim SIRCADdata.SLBpoi.Rec(0, SIRCADdata.Nspz + 2)       'dummy set
        End If

        Dim filePOI As String = DataIO.ReadIn("SSSPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("SSSSTA")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim SIRCADdata.SLBpoi.Fugo(Np)
                        ' Once the POI file is read, Rec is resized to Nspz+1 columns whatever
                        ' Z0level is, replacing the width chosen above.
                        ReDim SIRCADdata.SLBpoi.Rec(Np, SIRCADdata.Nspz + 1)
                        SIRCADdata.SLBpoi.Num = Np
                        For j = 1 To Np
                            Input(FNum, SIRCADdata.SLBpoi.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                ' One value per point, stored in column 1.
                                Input(FNum, SIRCADdata.SLBpoi.Rec(j, k))
                            Next
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' The record count is the whole-record part of the file length.
                        Dim step_ As Integer = filelen \ SLxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim SIRCADdata.SLBsta(step_)
                        For i = 1 To step_
                            a = SLxSTAxLEN * (i - 1) + 1
                            ' Initialize runs before HAI1 and HAI2 are indexed.
                            SIRCADdata.SLBsta(i).Initialize()
                            With SIRCADdata.SLBsta(i)
                                ' The code is split into three fields of 2, 1 and 4 characters,
                                ' FUGO1 to FUGO3, where the other records use a single FUGO.
                                .FUGO1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .FUGO2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .FUGO3 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 4, a, True))
                                .ATU = ScadTool.FileGetSingle(FNum, a)
                                .JYU = ScadTool.FileGetSingle(FNum, a)
                                .Type = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .HOKO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                ' HAI1 and HAI2 each hold six entries of two 3-character codes and
                                ' a PITCH Single, HAI1 first.
                                For k = 1 To 6
                                    .HAI1(k).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI1(k).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI1(k).PITCH = ScadTool.FileGetSingle(FNum, a)
                                Next
                                For k = 1 To 6
                                    .HAI2(k).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI2(k).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI2(k).PITCH = ScadTool.FileGetSingle(FNum, a)
                                Next
                                ' Four Singles, the 1-character HaikinT and a 100-character Space
                                ' end the record.
                                .HN1ATU = ScadTool.FileGetSingle(FNum, a)
                                .HN1LNG = ScadTool.FileGetSingle(FNum, a)
                                .HN2ATU = ScadTool.FileGetSingle(FNum, a)
                                .HN2LNG = ScadTool.FileGetSingle(FNum, a)
                                .HaikinT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 100, a, True))
                            End With
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = Not ErrFlag
                End If
                DataIO.ReadOut("SSSSTA")
            End If
            DataIO.ReadOut("SSSPOI")
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Reads VBRAPOI and VBRASTA into refPOI and refSTA and returns 1, -1 or 0 like the other
    ''' Integer loaders. The POI file is opened in Binary mode and supplies Nspz values per point.
    ''' </summary>
    Public Shared Function Access3VBRAsta(ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.VBRAxSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        refPOI.Initialize()
        ReDim refSTA(0)

        Dim filePOI As String = DataIO.ReadIn("VBRAPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("VBRASTA")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Binary)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim refPOI.Fugo(Np)
                        ' Rec(Np, Nspz) gives columns 1 to Nspz for the loop below, plus the
                        ' unfilled column 0; for example Nspz = 4 reads four values per point.
                        ReDim refPOI.Rec(Np, SIRCADdata.Nspz)
                        refPOI.Num = Np
                        For j = 1 To Np
                            Input(FNum, refPOI.Fugo(j))
                        Next
                        For j = 1 To Np
                            ' The file must hold Np * Nspz values after the codes, taken one point
                            ' at a time.
                            For k = 1 To SIRCADdata.Nspz
                                Input(FNum, refPOI.Rec(j, k))
                            Next
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' Only whole records are counted; the next record's start comes from this
                        ' constant, not from where the reads stop.
                        Dim step_ As Integer = filelen \ VBRAxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim refSTA(step_)
                        Dim pt As Integer
                        For i = 1 To step_
                            a = VBRAxSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' Every member set below is a plain field, so the element is filled
                            ' without an Initialize call.
                            With refSTA(i)
                                ' After FUGO, Pat and the Singles LL1 and LL2 come the 2-character
                                ' KEI and the five Singles PP1 to PP5.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a, True))
                                .Pat = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .LL1 = ScadTool.FileGetSingle(FNum, a)
                                .LL2 = ScadTool.FileGetSingle(FNum, a)
                                .KEI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 2, a, True))
                                .PP1 = ScadTool.FileGetSingle(FNum, a)
                                .PP2 = ScadTool.FileGetSingle(FNum, a)
                                .PP3 = ScadTool.FileGetSingle(FNum, a)
                                .PP4 = ScadTool.FileGetSingle(FNum, a)
                                .PP5 = ScadTool.FileGetSingle(FNum, a)
                                ' Seven 1-character codes, MAT through RTD, precede the three
                                ' integers BKEI, BGYO and BRET and a 12-character Space.
                                .MAT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .LHO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .LBD = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .LTD = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .RHO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .RBD = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .RTD = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .BKEI = ScadTool.FileGetInteger(FNum, a)
                                .BGYO = ScadTool.FileGetInteger(FNum, a)
                                .BRET = ScadTool.FileGetInteger(FNum, a)
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 12, a, True))
                            End With
                        Next
                    Catch
                        ' Earlier records stay in refSTA; the result becomes 0 after the count
                        ' check.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                DataIO.ReadOut("VBRASTA")
            End If
            DataIO.ReadOut("VBRAPOI")
        End If

        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function


    ''' <summary>
    ''' Loads VOIDPOI/VOIDSTA into SIRCADdata.VOIDpoi and VOIDsta, using 256-byte STA records. It
    ''' returns True once both files were found and read, and False after a read error.
    ''' </summary>
    Public Shared Function Access3VOIDsta() As Boolean

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Boolean
        Dim ErrFlag As Boolean

        ReturnC = False             'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        SIRCADdata.VOIDpoi.Initialize()             'need up-down both "New Version"
        ReDim SIRCADdata.VOIDsta(0)

        ' Rec gets a zero-row shape whose width follows Z0level, Nspz+1 or Nspz+2, so callers find
        ' it dimensioned when no file is read.
        If SIRCADdata.Z0level = 0 Then
            ReDim SIRCADdata.VOIDpoi.Rec(0, SIRCADdata.Nspz + 1)       'dummy set
        Else
            ReDim SIRCADdata.VOIDpoi.Rec(0, SIRCADdata.Nspz + 2)       'dummy set
        End If

        Dim filePOI As String = DataIO.ReadIn("VOIDPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("VOIDSTA")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim SIRCADdata.VOIDpoi.Fugo(Np)
                        ' Reading the POI file replaces that shape with Nspz+1 columns regardless
                        ' of Z0level.
                        ReDim SIRCADdata.VOIDpoi.Rec(Np, SIRCADdata.Nspz + 1)
                        SIRCADdata.VOIDpoi.Num = Np
                        For j = 1 To Np
                            Input(FNum, SIRCADdata.VOIDpoi.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                ' One value per point, stored in column 1.
                                Input(FNum, SIRCADdata.VOIDpoi.Rec(j, k))
                            Next
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' The record count is the whole-record part of the file length; leftover
                        ' bytes are ignored.
                        Dim step_ As Integer = filelen \ VOIDxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim SIRCADdata.VOIDsta(step_)
                        For i = 1 To step_
                            a = VOIDxSTAxLEN * (i - 1) + 1
                            ' Initialize runs before SATU is indexed and before the nested groups
                            ' such as SEUS and SEUH are filled.
                            SIRCADdata.VOIDsta(i).Initialize()
                            With SIRCADdata.VOIDsta(i)
                                ' FUGO, the Single HATU, two 1-character codes and three Singles
                                ' form the head of each record.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a, True))
                                .HATU = ScadTool.FileGetSingle(FNum, a)
                                .HTYP = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .VPAT = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .VBBB = ScadTool.FileGetSingle(FNum, a)
                                .VDDD = ScadTool.FileGetSingle(FNum, a)
                                .VPIT = ScadTool.FileGetSingle(FNum, a)
                                ' For each of SE, SC, LE and LC, the record holds US and DS
                                ' groups, each two pairs of an integer and a 3-character code.
                                ' These are followed by UH and DH groups, each two 5-character
                                ' codes and a PITCH Single.
                                .SEUS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .SEUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SEUS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .SEUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SEDS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .SEDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SEDS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .SEDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SEUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SEUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SEUH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                .SEDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SEDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SEDH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                .SCUS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .SCUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SCUS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .SCUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SCDS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .SCDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SCDS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .SCDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .SCUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SCUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SCUH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                .SCDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SCDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .SCDH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                .LEUS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .LEUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LEUS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .LEUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LEDS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .LEDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LEDS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .LEDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LEUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LEUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LEUH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                .LEDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LEDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LEDH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                .LCUS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .LCUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LCUS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .LCUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LCDS.NUM1 = ScadTool.FileGetInteger(FNum, a)
                                .LCDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LCDS.NUM2 = ScadTool.FileGetInteger(FNum, a)
                                .LCDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .LCUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LCUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LCUH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                .LCDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LCDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 5, a, True))
                                .LCDH.PITCH = ScadTool.FileGetSingle(FNum, a)
                                ' Nine SATU Singles, a 1-character Space and the FileVersion
                                ' integer end the record.
                                For k = 1 To 9
                                    .SATU(k) = ScadTool.FileGetSingle(FNum, a)
                                Next
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .FileVersion = ScadTool.FileGetInteger(FNum, a)
                            End With
                        Next
                    Catch
                        ' Records read so far stay in VOIDsta and the result becomes False.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '-------------------------------------------

                    ReturnC = Not ErrFlag
                End If
                DataIO.ReadOut("VOIDSTA")
            End If
            DataIO.ReadOut("VOIDPOI")
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Loads WWWpoi/WWWsta into SIRCADdata.WWWpoi and WWWsta, using 128-byte STA records. It
    ''' returns True once both files were found and read, and False after a read error.
    ''' </summary>
    Public Shared Function Access3WWsta() As Boolean

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Boolean
        Dim ErrFlag As Boolean

        ReturnC = False             'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        SIRCADdata.WWWpoi.Initialize()
        ReDim SIRCADdata.WWWsta(0)

        Dim filePOI As String = DataIO.ReadIn("WWWpoi")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("WWWsta")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Input)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim SIRCADdata.WWWpoi.Fugo(Np)
                        ' Columns 0 to Nspz+1 are allocated; only column 1 is filled.
                        ReDim SIRCADdata.WWWpoi.Rec(Np, SIRCADdata.Nspz + 1)
                        SIRCADdata.WWWpoi.Num = Np
                        For j = 1 To Np
                            Input(FNum, SIRCADdata.WWWpoi.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                Input(FNum, SIRCADdata.WWWpoi.Rec(j, k))
                            Next
                        Next
                    Catch
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        ' Whole records only; the remainder of the file length is never read.
                        Dim step_ As Integer = filelen \ WWxSTAxLEN
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim SIRCADdata.WWWsta(step_)
                        For i = 1 To step_
                            a = WWxSTAxLEN * (i - 1) + 1
                            ' Initialize runs before HAI is indexed.
                            SIRCADdata.WWWsta(i).Initialize()
                            With SIRCADdata.WWWsta(i)
                                ' FUGO, the Singles ATU and JYU and the 1-character Typ head the
                                ' record.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 7, a, True))
                                .ATU = ScadTool.FileGetSingle(FNum, a)
                                .JYU = ScadTool.FileGetSingle(FNum, a)
                                .Typ = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                ' Four HAI entries, each two 3-character codes and a PITCH Single.
                                For k = 1 To 4
                                    .HAI(k).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI(k).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                    .HAI(k).PITCH = ScadTool.FileGetSingle(FNum, a)
                                Next
                                ' Three pairs of an integer and a 3-character code, KT, KY and KN,
                                ' then the 1-character OIB and a 56-character Space end the
                                ' record.
                                .KTN = ScadTool.FileGetInteger(FNum, a)
                                .KTK = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .KYN = ScadTool.FileGetInteger(FNum, a)
                                .KYK = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .KNN = ScadTool.FileGetInteger(FNum, a)
                                .KNK = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 3, a, True))
                                .OIB = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 56, a, True))
                            End With
                        Next
                    Catch
                        ' A failure stops the loop; earlier records stay and the result becomes
                        ' False.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = Not ErrFlag
                End If
                DataIO.ReadOut("WWWsta")
            End If
            DataIO.ReadOut("WWWpoi")
        End If

        Return ReturnC

    End Function

    ''' <summary>
    ''' Reads YUKAPOI and YUKASTA_1 into refPOI and refSTA and returns 1, -1 or 0 with the rules of
    ''' Access3BRACsta. Each STA record holds span tables of 15 entries per direction and tables of
    ''' 20 KOBH, 20 KABH, 36 SLBH and 20 BRAH entries, separated by dummy fields. Every table is
    ''' read in full for every record.
    ''' </summary>
    Public Shared Function Access3YUKAsta(ByRef refPOI As ScadSTAStructure.PoiStructure, ByRef refSTA() As ScadSTAStructure.YUKAxSTA) As Integer

        Dim FNum As Integer
        Dim a As Long
        Dim i As System.Int32
        Dim j As System.Int32
        Dim k As System.Int32
        Dim ReturnC As Integer
        Dim ErrFlag As Boolean

        ReturnC = 0                 'unify in File / User determined
        ErrFlag = False

        '------< initialize Saved data >------
        refPOI.Initialize()
        ReDim refSTA(0)

        Dim filePOI As String = DataIO.ReadIn("YUKAPOI")
        If filePOI <> "" Then
            Dim fileSTA As String = DataIO.ReadIn("YUKASTA_1")
            If fileSTA <> "" Then
                If My.Computer.FileSystem.FileExists(filePOI) And My.Computer.FileSystem.FileExists(fileSTA) Then

                    '-------------------<< read POI >>
                    Try
                        FNum = FreeFile()
                        FileOpen(FNum, filePOI, OpenMode.Binary)
                        Dim Np As Integer
                        Input(FNum, Np)
                        ReDim refPOI.Fugo(Np)
                        ' Binary mode and Rec(Np, Nspz), as in the BRAC reader; only column 1 of
                        ' each point is filled.
                        ReDim refPOI.Rec(Np, SIRCADdata.Nspz)
                        refPOI.Num = Np
                        For j = 1 To Np
                            Input(FNum, refPOI.Fugo(j))
                        Next
                        For j = 1 To Np
                            For k = 1 To 1
                                Input(FNum, refPOI.Rec(j, k))
                            Next
                        Next
                    Catch ex As Exception
                        ' Only the flag records the failure; the STA read still runs.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '---------------------------------------

                    '-------------------<< read STA >>
                    Try
                        Dim filelen As Long = Microsoft.VisualBasic.FileSystem.FileLen(fileSTA)
                        Dim step_ As Integer = filelen \ YUKAxSTAxLEN   'recLen=5696
                        FNum = FreeFile()
                        FileOpen(FNum, fileSTA, OpenMode.Binary)
                        ReDim refSTA(step_)

                        Dim pt As Integer
                        For i = 1 To step_
                            ' a is rebuilt for each record from YUKAxSTAxLEN, so the nested tables
                            ' below must add up to no more than one record.
                            a = YUKAxSTAxLEN * (i - 1) + 1
                            pt = 0
                            ' Initialize runs before the SpnX, SpnY, KOBH, KABH, SLBH and BRAH
                            ' arrays are indexed.
                            refSTA(i).Initialize()
                            With refSTA(i)
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                .BUNX = ScadTool.FileGetInteger(FNum, a)
                                .BUNY = ScadTool.FileGetInteger(FNum, a)
                                ' PDx, PDy and Pflag sit between the BUN counts and the grid
                                ' codes; the KABE layout starts the same way without these three
                                ' fields.
                                .PDx = ScadTool.FileGetSingle(FNum, a)
                                .PDy = ScadTool.FileGetSingle(FNum, a)
                                .Pflag = ScadTool.FileGetInteger(FNum, a)
                                .GridX = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                .GridY = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                ' Span entries here add an Rr Single after EN, one Single more per
                                ' entry than in the KABE span tables.
                                For pt = 1 To 15
                                    .SpnX(pt).HEI = MyboxLib.NoSpc((ScadTool.FileGetString(FNum, 1, a, True)))
                                    .SpnX(pt).STI = MyboxLib.NoSpc((ScadTool.FileGetString(FNum, 1, a, True)))
                                    .SpnX(pt).st = ScadTool.FileGetSingle(FNum, a)
                                    .SpnX(pt).ENI = MyboxLib.NoSpc((ScadTool.FileGetString(FNum, 1, a, True)))
                                    .SpnX(pt).EN = ScadTool.FileGetSingle(FNum, a)
                                    .SpnX(pt).Rr = ScadTool.FileGetSingle(FNum, a)
                                Next
                                For pt = 1 To 15
                                    .SpnY(pt).HEI = MyboxLib.NoSpc((ScadTool.FileGetString(FNum, 1, a, True)))
                                    .SpnY(pt).STI = MyboxLib.NoSpc((ScadTool.FileGetString(FNum, 1, a, True)))
                                    .SpnY(pt).st = ScadTool.FileGetSingle(FNum, a)
                                    .SpnY(pt).ENI = MyboxLib.NoSpc((ScadTool.FileGetString(FNum, 1, a, True)))
                                    .SpnY(pt).EN = ScadTool.FileGetSingle(FNum, a)
                                    .SpnY(pt).Rr = ScadTool.FileGetSingle(FNum, a)
                                Next
                                ' DMY1 is 14 characters here, against 16 in the KABE record.
                                .DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 14, a, True))
                                ' Each KOBH entry is a 32-character code and a 1-character TORI,
                                ' then integers and 1-character codes. It ends with the LDS and
                                ' RDS groups, each a 1-character code and an x/y integer pair.
                                For pt = 1 To 20
                                    .KOBH(pt).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                    .KOBH(pt).TORI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).TORIS = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).STJ = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).ENJ = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).LPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).RPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).Level = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).Yori = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).LW = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).DW = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).RW = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).UW = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).LDS = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).LDx = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).LDy = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).RDS = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KOBH(pt).RDx = ScadTool.FileGetInteger(FNum, a)
                                    .KOBH(pt).RDy = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' KABH follows KOBH directly, with no dummy field between them;
                                ' each entry is a code, TORI, four integers, a 1-character Yori,
                                ' LW and RW.
                                For pt = 1 To 20
                                    .KABH(pt).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                    .KABH(pt).TORI = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KABH(pt).TORIS = ScadTool.FileGetInteger(FNum, a)
                                    .KABH(pt).STJ = ScadTool.FileGetInteger(FNum, a)
                                    .KABH(pt).STI = ScadTool.FileGetInteger(FNum, a)
                                    .KABH(pt).LENG = ScadTool.FileGetInteger(FNum, a)
                                    .KABH(pt).Yori = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .KABH(pt).LW = ScadTool.FileGetInteger(FNum, a)
                                    .KABH(pt).RW = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' DMY3, 40 characters, separates KABH from the 36 SLBH entries.
                                .DMY3 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 40, a, True))
                                ' Each SLBH entry is a 32-character code, the HN integer, two
                                ' 1-character codes and the integers Level, UW and DW.
                                For pt = 1 To 36
                                    .SLBH(pt).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                    .SLBH(pt).HN = ScadTool.FileGetInteger(FNum, a)
                                    .SLBH(pt).Typ = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SLBH(pt).SYU = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .SLBH(pt).Level = ScadTool.FileGetInteger(FNum, a)
                                    .SLBH(pt).UW = ScadTool.FileGetInteger(FNum, a)
                                    .SLBH(pt).DW = ScadTool.FileGetInteger(FNum, a)
                                Next
                                ' DMY4, 24 characters, comes before the BRAH table.
                                .DMY4 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 24, a, True))
                                ' Each BRAH entry reads Lvl, then Xi, Yi, Slvl, Sdx, Sdy and SPIN,
                                ' then the same shape with Xj, Yj, Elvl, Edx, Edy and EPIN, with
                                ' Danmen last.
                                For pt = 1 To 20
                                    .BRAH(pt).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 32, a, True))
                                    .BRAH(pt).Lvl = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .BRAH(pt).Xi = ScadTool.FileGetInteger(FNum, a)
                                    .BRAH(pt).Yi = ScadTool.FileGetInteger(FNum, a)
                                    .BRAH(pt).Slvl = ScadTool.FileGetSingle(FNum, a)
                                    .BRAH(pt).Sdx = ScadTool.FileGetSingle(FNum, a)
                                    .BRAH(pt).Sdy = ScadTool.FileGetSingle(FNum, a)
                                    .BRAH(pt).SPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .BRAH(pt).Xj = ScadTool.FileGetInteger(FNum, a)
                                    .BRAH(pt).Yj = ScadTool.FileGetInteger(FNum, a)
                                    .BRAH(pt).Elvl = ScadTool.FileGetSingle(FNum, a)
                                    .BRAH(pt).Edx = ScadTool.FileGetSingle(FNum, a)
                                    .BRAH(pt).Edy = ScadTool.FileGetSingle(FNum, a)
                                    .BRAH(pt).EPIN = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                    .BRAH(pt).Danmen = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 1, a, True))
                                Next
                                ' A 48-character DMY5 is the last field read from each record.
                                .DMY5 = MyboxLib.NoSpc(ScadTool.FileGetString(FNum, 48, a, True))
                            End With
                        Next
                    Catch
                        ' Records before the failing one stay in refSTA; the flag makes the result
                        ' 0.
                        ErrFlag = True
                    Finally
                        FileClose(FNum)
                    End Try
                    '------------------------------------------

                    ReturnC = 1
                End If
                DataIO.ReadOut("YUKASTA_1")
            End If
            DataIO.ReadOut("YUKAPOI")
        End If

        ' -1 for an empty point list, then overridden by 0 if either read failed.
        If refPOI.Num = 0 Then
            ReturnC = -1
        End If
        If ErrFlag = True Then
            ReturnC = 0
        End If

        Return ReturnC

    End Function

End Class
End Namespace
