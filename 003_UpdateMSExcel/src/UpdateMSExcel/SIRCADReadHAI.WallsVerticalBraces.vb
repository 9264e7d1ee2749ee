' Loads layout records from binary files into shared arrays on SIRCADdata, sized from the grid
' counts Nspx, Nspy and Nspz, which must already be set. Two file layouts are handled. In the grid
' layout, ScadTool.GhiRec maps a grid position and direction to a fixed-length record number. In
' the per-floor layout, a header table of count and first-record entries comes before a body that
' starts after a 512-byte area. Each reader takes its path from DataIO.ReadIn under a key, reads
' fields in record order, closes the file in Finally and then passes the same key to
' DataIO.ReadOut.
Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI
    ''' <summary>
    ''' Reads the grid file named under WWWHAI_1 into WWhai, and the optional side file named under
    ''' WWWHAIS into WWfks. Returns True when the main name is set and no exception occurs, even if
    ''' the file itself is absent. Returns False when the name is empty or any read throws.
    ''' </summary>
    Public Shared Function Access3WWhai() As Boolean

        ' *******************************************************
        ' *     USER関数名         : Access3WWhai()
        ' *     機能概要           : 三次元W壁配置表示情報の読込
        ' *     返り値             : 成功=TRUE、失敗=FALSE
        ' *     備考               : 
        ' *******************************************************

        Access3WWhai = False

        Dim WDHAIFILEX, WFKASHI As String
        Dim FN, FNS As Integer
        Dim i, j, k As Integer
        Dim ii As Integer
        Dim iLOC, kLOC As Long

        WDHAIFILEX = ""
        WFKASHI = ""
        FN = 0
        FNS = 0

        Dim Err_Renamed As Boolean
        Err_Renamed = False

        ' Both arrays start as one-element arrays, so an empty name or an absent file leaves no
        ' data from an earlier call.
        ReDim SIRCADdata.WWhai(0, 0, 0, 0)
        ReDim SIRCADdata.WWfks(0, 0, 0, 0)

        ' The side file's name is used only when the main name is set, and the side file is opened
        ' only if Dir finds it.
        WDHAIFILEX = DataIO.ReadIn("WWWHAI_1")
        WFKASHI = DataIO.ReadIn("WWWHAIS")
        If WDHAIFILEX <> "" Then

            Try

                ' FN stays 0 when Dir finds no file, and that 0 is what the later steps test to
                ' skip both reading and closing.
                If Dir(WDHAIFILEX) <> "" Then
                    FN = FreeFile()
                    FileOpen(FN, WDHAIFILEX, OpenMode.Binary)
                End If
                ' The side file is opened independently of the main one, so FNS > 0 marks whether
                ' WWfks entries get filled.
                If Dir(WFKASHI) <> "" Then
                    FNS = FreeFile()
                    FileOpen(FNS, WFKASHI, OpenMode.Binary)
                End If

                ' Nothing is read unless the main file opened, so a side file on its own never
                ' fills WWfks.
                If FN > 0 Then
                    ' Indexes are (x, y, floor, direction), and each of x, y and floor runs from 0
                    ' to its count plus one. Directions 0 and 1 are the two passes below.
                    ReDim SIRCADdata.WWhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)
                    ReDim SIRCADdata.WWfks(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)

                    ' Every floor from 0 through Nspz+1 is read, unlike Access3VBRAhai, which
                    ' starts at floor 1.
                    For i = 0 To SIRCADdata.Nspz + 1
                        ' Direction 0 skips y index 0 and walks x fastest, while direction 1 below
                        ' skips x index 0 and walks y fastest. Because each record is located
                        ' through GhiRec, loop order does not set the file position.
                        ii = 0
                        For j = 1 To SIRCADdata.Nspy + 1
                            For k = 0 To SIRCADdata.Nspx + 1
                                ' GhiRec gives a 1-based record number, which is turned into a
                                ' 1-based byte position for the Binary-mode reads; record 3, for
                                ' example, starts at 2 * WWxHAITIxLEN + 1. The same kLOC is handed
                                ' to every field read of the record, so the order of the reads
                                ' below must match the record layout.
                                kLOC = (ScadTool.GhiRec(k, j, i, ii) - 1) * WWxHAITIxLEN + 1
                                ' String fields pass through MyboxLib.NoSpc after reading, while
                                ' numeric fields are stored as read.
                                SIRCADdata.WWhai(k, j, i, ii).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).YORIS = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).STX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).STY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).DMY2 = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).ENX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).ENY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).DELNG = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).PartFlag = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).LSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).LSODEDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).RSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).RSODEDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).KOSIITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).KOSIDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).TAREITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).TAREDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 24, kLOC, True))
                                If FNS > 0 Then
                                    ' The side record uses the same GhiRec number but its own
                                    ' length WWxFUKASHIxLEN, so both files must be numbered the
                                    ' same way.
                                    iLOC = (ScadTool.GhiRec(k, j, i, ii) - 1) * WWxFUKASHIxLEN + 1
                                    SIRCADdata.WWfks(k, j, i, ii).LW = ScadTool.FileGetInteger(FNS, iLOC)
                                    SIRCADdata.WWfks(k, j, i, ii).RW = ScadTool.FileGetInteger(FNS, iLOC)
                                    SIRCADdata.WWfks(k, j, i, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNS, 4, iLOC, True))
                                End If
                            Next k
                        Next j

                        ' This pass uses the same record layout as the first; only the index
                        ' ranges and the loop nesting differ.
                        ii = 1
                        For k = 1 To SIRCADdata.Nspx + 1
                            For j = 0 To SIRCADdata.Nspy + 1
                                kLOC = (ScadTool.GhiRec(k, j, i, ii) - 1) * WWxHAITIxLEN + 1
                                SIRCADdata.WWhai(k, j, i, ii).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).YORIS = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).STX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).STY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).DMY2 = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).ENX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).ENY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).DELNG = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).PartFlag = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).LSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).LSODEDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).RSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).RSODEDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).KOSIITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).KOSIDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).TAREITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                                SIRCADdata.WWhai(k, j, i, ii).TAREDE = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.WWhai(k, j, i, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 24, kLOC, True))
                                If FNS > 0 Then
                                    iLOC = (ScadTool.GhiRec(k, j, i, ii) - 1) * WWxFUKASHIxLEN + 1
                                    SIRCADdata.WWfks(k, j, i, ii).LW = ScadTool.FileGetInteger(FNS, iLOC)
                                    SIRCADdata.WWfks(k, j, i, ii).RW = ScadTool.FileGetInteger(FNS, iLOC)
                                    SIRCADdata.WWfks(k, j, i, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FNS, 4, iLOC, True))
                                End If
                            Next j
                        Next k
                    Next i
                End If

                ' Also reached when FN is 0, so an absent main file still returns True.
                Access3WWhai = True

            Catch ex As Exception
                ' Any exception leaves the result False, and the arrays may then hold a partly
                ' read grid.
                Err_Renamed = True

            Finally
                ' Closing in Finally releases the numbers taken by FreeFile whether or not the
                ' reads fail.
                If FN > 0 Then
                    FileClose(FN)
                End If
                If FNS > 0 Then
                    FileClose(FNS)
                End If
            End Try

            ' Both keys go to ReadOut whenever the main name was set, including when the side file
            ' was not found.
            DataIO.ReadOut("WWWHAI_1")
            DataIO.ReadOut("WWWHAIS")

        End If

    End Function
    ''' <summary>
    ''' Reads the per-floor file named under XWTHAI_1 into XWhai, with per-floor counts in XWnum.
    ''' Returns True once the name is set and no exception occurs, whether or not the file exists.
    ''' </summary>
    Public Shared Function Access3XWThai() As Boolean
        ' *******************************************************
        ' *     USER関数名         : Access3XWThai()
        ' *     機能概要           : X方向脇壁胴体情報の読込み
        ' *     返り値             : 成功=TRUE、失敗=FALSE
        ' *     備考               : 
        ' *******************************************************

        Access3XWThai = False

        Dim WDTHAIFILEX As String

        Dim FN As Integer
        Dim LFDSP As Integer
        ' FILHED keeps each floor's first record number from the header table; it is local and
        ' discarded on return.
        Dim FILHED() As Long
        Dim LFDNUM As Integer
        Dim i, j As Integer
        Dim iLOC As Long
        Dim iLOC0 As Long
        Dim kLOC As Long

        Dim stpos As Short
        Dim sPos As Integer

        ' RECST is scratch space for one header entry while it is copied into XWnum and FILHED.
        Dim RECST As ScadHAIStructure.KORECxHAITI

        WDTHAIFILEX = ""
        FN = 0
        ' LFDSP starts at 1 so the first sizing below has width 1; it is then reset to 0 and
        ' raised to the largest per-floor count.
        LFDSP = 1

        Try
            ' The arrays are reset to one element first, so an empty name or an absent file leaves
            ' no data from a previous call.
            ReDim SIRCADdata.XWhai(0, 0)
            ReDim SIRCADdata.XWnum(0)
            ReDim FILHED(0)


            WDTHAIFILEX = DataIO.ReadIn("XWTHAI_1")

            ' The file is opened in Binary mode, which allows both the reads and the FilePut
            ' writes below.
            If WDTHAIFILEX <> "" Then
                If Dir(WDTHAIFILEX) <> "" Then
                    ' These are provisional sizes set before the header is known; XWhai is resized
                    ' again once the largest count is found.
                    ReDim SIRCADdata.XWhai(SIRCADdata.Nspz + 1, LFDSP)
                    ReDim SIRCADdata.XWnum(SIRCADdata.Nspz + 1)
                    ReDim FILHED(SIRCADdata.Nspz + 1)

                    FN = FreeFile()

                    FileOpen(FN, WDTHAIFILEX, OpenMode.Binary)

                    LFDSP = 0

                    ' 頭部情報の取得
                    For i = 0 To SIRCADdata.Nspz + 1
                        ' Header entry i starts at byte i * KORECxHAITIxLEN + 1, with one entry
                        ' for each floor from 0 through Nspz+1. Each entry holds the record count
                        ' followed by the first record number.
                        iLOC = (CLng(i) * KORECxHAITIxLEN) + 1
                        RECST.RecNum = ScadTool.FileGetInteger(FN, iLOC)
                        RECST.HeadRec = ScadTool.FileGetLong(FN, iLOC)
                        SIRCADdata.XWnum(i) = RECST.RecNum
                        FILHED(i) = RECST.HeadRec
                        ' After this loop LFDSP holds the largest count. With counts 3, 0 and 7 it
                        ' is 7, and XWhai is then resized to (Nspz+1, 7).
                        If LFDSP < SIRCADdata.XWnum(i) Then
                            LFDSP = SIRCADdata.XWnum(i)
                        End If
                    Next i

                    LFDNUM = 0
                    LFDNUM = SIRCADdata.Nspz + 1
                    ReDim SIRCADdata.XWhai(LFDNUM, LFDSP)

                    ' ブロック内要素の取得
                    For j = 0 To SIRCADdata.Nspz + 1
                        ' A count of 8224 is treated as no records: the count is set to 0 in
                        ' memory and also written back to the file header.
                        If SIRCADdata.XWnum(j) = 8224 Then
                            SIRCADdata.XWnum(j) = 0
                            RECST.RecNum = SIRCADdata.XWnum(j)
                            RECST.HeadRec = FILHED(j)
                            ' The position is recomputed from the floor index j, so the write
                            ' lands on the same header entry that was read earlier.
                            iLOC0 = (CLng(j) * KORECxHAITIxLEN) + 1
                            stpos = RECST.RecNum
                            ' Writing a Short puts 2 bytes, so the count fills the first two bytes
                            ' of the entry. The Integer head record then follows as 4 bytes,
                            ' starting 2 bytes later.
                            FilePut(FN, stpos, iLOC0)
                            iLOC0 = iLOC0 + 2
                            sPos = RECST.HeadRec
                            FilePut(FN, sPos, iLOC0)
                            iLOC0 = iLOC0 + 4
                        End If

                        ' With a count of 0 the body does not run, so that floor's XWhai row keeps
                        ' default values.
                        For i = 1 To SIRCADdata.XWnum(j)
                            ' Records follow the 512-byte area, and both FILHED(j) and i count
                            ' from 1, hence the -2. With FILHED(j) = 4 and i = 1 the position is
                            ' 512 + 3 * XWxHAITIxLEN + 1, and i = 2 is one record length further
                            ' on.
                            kLOC = 512 + ((FILHED(j) + i - 2) * XWxHAITIxLEN) + 1
                            SIRCADdata.XWhai(j, i).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                            SIRCADdata.XWhai(j, i).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                            SIRCADdata.XWhai(j, i).STX = ScadTool.FileGetInteger(FN, kLOC)
                            SIRCADdata.XWhai(j, i).STY = ScadTool.FileGetInteger(FN, kLOC)
                            SIRCADdata.XWhai(j, i).STXP = ScadTool.FileGetSingle(FN, kLOC)
                            SIRCADdata.XWhai(j, i).STYP = ScadTool.FileGetSingle(FN, kLOC)
                            SIRCADdata.XWhai(j, i).ENX = ScadTool.FileGetInteger(FN, kLOC)
                            SIRCADdata.XWhai(j, i).ENY = ScadTool.FileGetInteger(FN, kLOC)
                            SIRCADdata.XWhai(j, i).ENXP = ScadTool.FileGetSingle(FN, kLOC)
                            SIRCADdata.XWhai(j, i).ENYP = ScadTool.FileGetSingle(FN, kLOC)
                            SIRCADdata.XWhai(j, i).LW = ScadTool.FileGetInteger(FN, kLOC)
                            SIRCADdata.XWhai(j, i).RW = ScadTool.FileGetInteger(FN, kLOC)
                            SIRCADdata.XWhai(j, i).DWITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                            SIRCADdata.XWhai(j, i).DW = ScadTool.FileGetSingle(FN, kLOC)
                            SIRCADdata.XWhai(j, i).UWITI = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                            SIRCADdata.XWhai(j, i).UW = ScadTool.FileGetSingle(FN, kLOC)
                            SIRCADdata.XWhai(j, i).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 1, kLOC, True))
                            SIRCADdata.XWhai(j, i).YORIS = ScadTool.FileGetSingle(FN, kLOC)
                            SIRCADdata.XWhai(j, i).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 21, kLOC, True))
                        Next i
                    Next j
                End If

                ' Also set when Dir finds no file, in which case XWhai and XWnum stay one-element
                ' arrays.
                Access3XWThai = True
            End If

        Catch ex As Exception
            ' On any exception the result stays False, and records already read remain in XWhai.
            Dim stMsg As String = ""
        Finally
            If FN > 0 Then
                FileClose(FN)
            End If
            ' ReadOut is called only when ReadIn returned a name.
            If WDTHAIFILEX <> "" Then
                DataIO.ReadOut("XWTHAI_1")
            End If
        End Try


    End Function
    ''' <summary>
    ''' Reads the grid file named under VBRAHAI_1 into VBRAhai, using GhiRec positions as in
    ''' Access3WWhai. Returns True for a set name without an exception, even if the file is absent.
    ''' </summary>
    Public Shared Function Access3VBRAhai() As Boolean
        ' *******************************************************
        ' *     USER関数名         : Access3VBRAhai()
        ' *     機能概要           : 梁配置表示情報の読込み
        ' *     返り値             : 成功=TRUE、失敗=FALSE
        ' *     備考               : 
        ' *******************************************************

        Access3VBRAhai = False

        Dim WDHAIFILEX As String
        Dim KFKASHI As String
        Dim FN, FNS As Integer
        Dim i, j, k As Integer
        Dim ii As Integer
        Dim kLOC As Long

        WDHAIFILEX = ""
        KFKASHI = ""
        FN = 0
        FNS = 0

        Dim Err_Renamed As Boolean
        Err_Renamed = False

        ' The array is sized before the file name is read, so even with no file it has full grid
        ' shape, covering floors 0 to Nspz and two directions.
        ReDim SIRCADdata.VBRAhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz, 1)

        WDHAIFILEX = DataIO.ReadIn("VBRAHAI_1")

        If WDHAIFILEX <> "" Then
            Try

                If Dir(WDHAIFILEX) <> "" Then
                    FN = FreeFile()
                    FileOpen(FN, WDHAIFILEX, OpenMode.Binary)
                End If

                If 0 < FN Then
                    ' Floors run from 1 through Nspz, matching the array's upper bound; floor 0 is
                    ' sized but never read.
                    For i = 1 To SIRCADdata.Nspz
                        ' Both directions walk x fastest over indexes 1 to count plus one, so
                        ' index 0 in x and y is never read here.
                        ii = 0
                        For j = 1 To SIRCADdata.Nspy + 1
                            For k = 1 To SIRCADdata.Nspx + 1
                                ' Positions come from GhiRec with record length VBRAxHAITIxLEN;
                                ' record 1 starts at byte 1. The reads below must stay in the
                                ' record's field order.
                                kLOC = (ScadTool.GhiRec(k, j, i, ii) - 1) * VBRAxHAITIxLEN + 1
                                SIRCADdata.VBRAhai(k, j, i, ii).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                                SIRCADdata.VBRAhai(k, j, i, ii).STX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).STY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).ENX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).ENY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX1 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY1 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX2 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY2 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX3 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY3 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX4 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY4 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY1 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY2 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY3 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY4 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 8, kLOC, True))
                            Next k
                        Next j

                        ' This pass is the same as the first except that direction 1 goes to
                        ' GhiRec and to the target slot.
                        ii = 1
                        For j = 1 To SIRCADdata.Nspy + 1
                            For k = 1 To SIRCADdata.Nspx + 1
                                kLOC = (ScadTool.GhiRec(k, j, i, ii) - 1) * VBRAxHAITIxLEN + 1
                                SIRCADdata.VBRAhai(k, j, i, ii).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, kLOC, True))
                                SIRCADdata.VBRAhai(k, j, i, ii).STX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).STY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).ENX = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).ENY = ScadTool.FileGetInteger(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX1 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY1 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX2 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY2 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX3 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY3 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DX4 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).DY4 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY1 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY2 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY3 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).YY4 = ScadTool.FileGetSingle(FN, kLOC)
                                SIRCADdata.VBRAhai(k, j, i, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 8, kLOC, True))
                            Next k
                        Next j
                    Next i
                End If

                ' Also returned when the file is absent, with VBRAhai left at the default values
                ' from the sizing above.
                Access3VBRAhai = True

            Catch ex As Exception
                Err_Renamed = True

            Finally
                If 0 < FN Then
                    FileClose(FN)
                End If
            End Try

            ' Runs after Finally has closed the file, whether the reads succeeded or not.
            DataIO.ReadOut("VBRAHAI_1")

        End If

    End Function
    ''' <summary>
    ''' Reads the per-floor file named under VVTHAI_1 into VVThai and keeps its header table in
    ''' VVThaiInfo. The header positions and the 8224 reset follow Access3XWThai.
    ''' </summary>
    Public Shared Function Access3VVThai() As Boolean
        ' *******************************************************
        '     USER関数名         : Access3VVThai()
        '     機能概要           : 垂直壁配置表示胴体情報の読込
        '     返り値             : 成功=TRUE、失敗=FALSE
        '     備考               : 
        ' *******************************************************

        Access3VVThai = False

        Dim VVTHAIFILEX As String

        Dim FN As Integer

        Dim LFDSP As Integer

        ' These are local copies of the header's first record numbers and counts; the body loop
        ' reads these rather than VVThaiInfo.
        Dim FILHED() As Long
        Dim LFDNUM() As Integer

        Dim LFD As Long
        Dim i, j, k As Integer

        VVTHAIFILEX = ""
        FN = 0
        ' Starting at 1 gives the first sizing width 1, before the header supplies the real
        ' maximum.
        LFDSP = 1

        Dim Err_Renamed As Boolean
        Err_Renamed = False

        ReDim SIRCADdata.VVThai(0, 0)
        ReDim FILHED(0)
        ReDim LFDNUM(0)

        VVTHAIFILEX = DataIO.ReadIn("VVTHAI_1")

        If VVTHAIFILEX <> "" Then
            Try

                If Dir(VVTHAIFILEX) <> "" Then
                    FN = FreeFile()
                    FileOpen(FN, VVTHAIFILEX, OpenMode.Binary)
                End If

                If 0 < FN Then
                    ReDim SIRCADdata.VVThai(SIRCADdata.Nspz + 1, LFDSP)
                    ReDim LFDNUM(SIRCADdata.Nspz + 1)
                    ReDim FILHED(SIRCADdata.Nspz + 1)
                    ' VVThaiInfo is resized only when the file opens, so with no file it keeps
                    ' whatever an earlier call left in it.
                    ReDim SIRCADdata.VVThaiInfo(SIRCADdata.Nspz + 1)

                    Dim LFDNUM_WORK As Long
                    Dim FILED_WORK As Long

                    LFDSP = 0
                    ' Header entries for floors 0 through Nspz+1 are read, each at k *
                    ' KORECxHAITIxLEN + 1, and LFDSP becomes the largest count.
                    For k = 0 To SIRCADdata.Nspz + 1
                        LFDNUM_WORK = (CLng(k) * KORECxHAITIxLEN) + 1
                        SIRCADdata.VVThaiInfo(k).RecNum = ScadTool.FileGetInteger(FN, LFDNUM_WORK)
                        SIRCADdata.VVThaiInfo(k).HeadRec = ScadTool.FileGetLong(FN, LFDNUM_WORK)
                        LFDNUM(k) = SIRCADdata.VVThaiInfo(k).RecNum
                        FILHED(k) = SIRCADdata.VVThaiInfo(k).HeadRec
                        If LFDSP < LFDNUM(k) Then
                            LFDSP = LFDNUM(k)
                        End If
                    Next k

                    ' Resized to the largest count, so every floor row has room for its own
                    ' records starting at index 1.
                    ReDim SIRCADdata.VVThai(SIRCADdata.Nspz + 1, LFDSP)

                    ' Record reading starts at floor 1, so floor 0's header entry is kept in
                    ' VVThaiInfo but its records are not loaded.
                    For j = 1 To SIRCADdata.Nspz + 1
                        ' The reset updates LFDNUM, VVThaiInfo and the file header together, so
                        ' all three agree on a count of 0.
                        If LFDNUM(j) = 8224 Then
                            LFDNUM(j) = 0
                            SIRCADdata.VVThaiInfo(j).RecNum = LFDNUM(j)
                            SIRCADdata.VVThaiInfo(j).HeadRec = FILHED(j)
                            FILED_WORK = (CLng(j) * KORECxHAITIxLEN) + 1
                            Dim stpos As Short
                            stpos = SIRCADdata.VVThaiInfo(j).RecNum
                            ' The Short writes 2 bytes of count, and the Integer then writes 4
                            ' bytes of first record number at offset 2 within the entry.
                            FilePut(FN, stpos, FILED_WORK)
                            FILED_WORK = FILED_WORK + 2
                            Dim sPos As Integer
                            sPos = SIRCADdata.VVThaiInfo(j).HeadRec
                            FilePut(FN, sPos, FILED_WORK)
                            FILED_WORK = FILED_WORK + 4
                        End If

                        For i = 1 To LFDNUM(j)
                            ' Uses the same position rule as Access3XWThai with record length
                            ' VVTxHAITIxLEN: skip the 512-byte area, then go to record FILHED(j) +
                            ' i - 1 counted from 1. For example, FILHED(j) = 10 and i = 1 give 512
                            ' + 9 * VVTxHAITIxLEN + 1.
                            LFD = 512 + ((FILHED(j) + i - 2) * VVTxHAITIxLEN) + 1
                            SIRCADdata.VVThai(j, i).Fugo = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 32, LFD, True))
                            SIRCADdata.VVThai(j, i).STX = ScadTool.FileGetInteger(FN, LFD)
                            SIRCADdata.VVThai(j, i).STY = ScadTool.FileGetInteger(FN, LFD)
                            SIRCADdata.VVThai(j, i).ENX = ScadTool.FileGetInteger(FN, LFD)
                            SIRCADdata.VVThai(j, i).ENY = ScadTool.FileGetInteger(FN, LFD)
                            SIRCADdata.VVThai(j, i).DX1 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).DY1 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).DX2 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).DY2 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).DX3 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).DY3 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).DX4 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).DY4 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).YY1 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).YY2 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).YY3 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).YY4 = ScadTool.FileGetSingle(FN, LFD)
                            SIRCADdata.VVThai(j, i).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FN, 8, LFD, True))
                        Next i
                    Next j
                End If

                ' Set whether or not the file was found; only an exception leaves the result
                ' False.
                Access3VVThai = True

            Catch ex As Exception
                Err_Renamed = True

            Finally
                If 0 < FN Then
                    FileClose(FN)
                End If
            End Try

            ' Called after Finally for every non-empty name, as in Access3WWhai and
            ' Access3VBRAhai.
            DataIO.ReadOut("VVTHAI_1")

        End If

    End Function

End Class
End Namespace
