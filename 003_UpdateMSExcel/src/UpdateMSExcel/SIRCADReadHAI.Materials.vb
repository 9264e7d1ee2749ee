Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI
    '--------------------------------------------------------------------------------
    '	３次元詳細ﾃﾞｰﾀ(基礎杭)作成
    '--------------------------------------------------------------------------------
    Private Shared Function GetDetail3dArrayNew_Kui(ByVal Fnum As Integer, ByRef Detail3DArrayNewNum As Long, ByRef Detail3DArrayNew() As ScadPolyStructure.Detail3D_KisoKuiStructure) As Boolean
        ' Reads pile detail records from the open binary file and hands back the record count and
        ' the array through the ByRef arguments. Each record holds fixed fields followed by three
        ' nested lists: Tek entries, the Block entries of each Tek, and the points of each Block.
        ' Every list length is read from the file just before the list itself. No exception is
        ' caught here, so a read failure propagates to ReadDetailArrayNew, which catches it.
        Dim intI As Integer
        Dim intJ As Integer
        Dim intK As Integer
        Dim lngA As Long
        Dim ReturnValue As Boolean

        ReturnValue = True

        '---	ﾃﾞｰﾀ数ｾｯﾄ	---------------------------------------------------------------------
        lngA = 33
        ' Reading starts at byte 33, so the first 32 bytes of the file are not read by this
        ' method. Each helper call takes its field at lngA and leaves lngA at the start of the
        ' next field, so all later reads depend on this starting position.
        Detail3DArrayNewNum = ScadTool.FileGetLong(Fnum, lngA)

        ' The upper bound equals the count and index 0 is never filled, because the loops run from
        ' 1. For example, a count of 3 gives elements 0 to 3, with 1 to 3 filled. A count of 0
        ' leaves one default element and reads nothing more.
        ReDim Detail3DArrayNew(Detail3DArrayNewNum)
        For intJ = 1 To Detail3DArrayNewNum
            ' The reads must follow the record layout in order. Removing a read, or changing the
            ' type of one, shifts every field after it, including the nested counts.
            Detail3DArrayNew(intJ).Fgo = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, lngA))
            Detail3DArrayNew(intJ).Hx = ScadTool.FileGetInteger(Fnum, lngA)                     'INTEGER  * 2
            Detail3DArrayNew(intJ).Hy = ScadTool.FileGetInteger(Fnum, lngA)                     'INTEGER  * 2
            Detail3DArrayNew(intJ).Hz = ScadTool.FileGetInteger(Fnum, lngA)                     'INTEGER  * 2
            Detail3DArrayNew(intJ).StPos.X = ScadTool.FileGetDouble(Fnum, lngA)                 'REAL     * 8
            Detail3DArrayNew(intJ).StPos.Y = ScadTool.FileGetDouble(Fnum, lngA)                 'REAL     * 8
            Detail3DArrayNew(intJ).StPos.Z = ScadTool.FileGetDouble(Fnum, lngA)                 'REAL     * 8
            Detail3DArrayNew(intJ).EdPos.X = ScadTool.FileGetDouble(Fnum, lngA)                 'REAL     * 8
            Detail3DArrayNew(intJ).EdPos.Y = ScadTool.FileGetDouble(Fnum, lngA)                 'REAL     * 8
            Detail3DArrayNew(intJ).EdPos.Z = ScadTool.FileGetDouble(Fnum, lngA)                 'REAL     * 8
            Detail3DArrayNew(intJ).STA1 = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, lngA))
            Detail3DArrayNew(intJ).STA2 = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, lngA))
            Detail3DArrayNew(intJ).STA3 = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, lngA))
            Detail3DArrayNew(intJ).Typ = ScadTool.FileGetInteger(Fnum, lngA)
            Detail3DArrayNew(intJ).TekNum = ScadTool.FileGetLong(Fnum, lngA)
            ' The Tek array can only be sized after TekNum has been read, so the count read and
            ' the ReDim must stay in this order. Each Tek entry then carries its own Block count.
            ReDim Detail3DArrayNew(intJ).Tek(Detail3DArrayNew(intJ).TekNum)
            For intK = 1 To Detail3DArrayNew(intJ).TekNum
                Detail3DArrayNew(intJ).Tek(intK).ID = ScadTool.FileGetInteger(Fnum, lngA)
                Detail3DArrayNew(intJ).Tek(intK).Tkei = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, lngA))
                Detail3DArrayNew(intJ).Tek(intK).BlockN = ScadTool.FileGetInteger(Fnum, lngA)

                ' Each Tek entry holds BlockN blocks, sized the same way as the Tek array. Element
                ' 0 stays unused.
                ReDim Detail3DArrayNew(intJ).Tek(intK).Block(Detail3DArrayNew(intJ).Tek(intK).BlockN)
                For intI = 1 To Detail3DArrayNew(intJ).Tek(intK).BlockN
                    Detail3DArrayNew(intJ).Tek(intK).Block(intI).Bui = ScadTool.FileGetInteger(Fnum, lngA)
                    Detail3DArrayNew(intJ).Tek(intK).Block(intI).KEIJYO = ScadTool.FileGetInteger(Fnum, lngA)
                    Detail3DArrayNew(intJ).Tek(intK).Block(intI).PosN = ScadTool.FileGetInteger(Fnum, lngA)

                    ' PosN points follow each block header, at three 8-byte doubles per point. For
                    ' example, PosN = 4 takes 96 bytes before R is read.
                    ReDim Detail3DArrayNew(intJ).Tek(intK).Block(intI).Pos(Detail3DArrayNew(intJ).Tek(intK).Block(intI).PosN)
                    For intG = 1 To Detail3DArrayNew(intJ).Tek(intK).Block(intI).PosN
                        Detail3DArrayNew(intJ).Tek(intK).Block(intI).Pos(intG).X = ScadTool.FileGetDouble(Fnum, lngA)    'REAL     * 8
                        Detail3DArrayNew(intJ).Tek(intK).Block(intI).Pos(intG).Y = ScadTool.FileGetDouble(Fnum, lngA)    'REAL     * 8
                        Detail3DArrayNew(intJ).Tek(intK).Block(intI).Pos(intG).Z = ScadTool.FileGetDouble(Fnum, lngA)    'REAL     * 8
                    Next intG

                    ' R and Deg come after the whole point list, so they are read only once every
                    ' point of the block has been read.
                    Detail3DArrayNew(intJ).Tek(intK).Block(intI).R = ScadTool.FileGetSingle(Fnum, lngA)                  'REAL     * 4
                    Detail3DArrayNew(intJ).Tek(intK).Block(intI).Deg = ScadTool.FileGetSingle(Fnum, lngA)                'REAL     * 4
                Next intI
            Next intK
        Next intJ

        ' Always True when reading ends. A short or malformed file raises an exception instead of
        ' returning False.
        GetDetail3dArrayNew_Kui = ReturnValue
    End Function

    ''' <summary>
    ''' Collects one rebar name for every Shukin and ObiAbara element of each column detail, then of
    ''' each girder detail, into MaterialArray_RebarStrs from index 1 on. Duplicates are kept, so
    ''' the array follows element order, not distinct materials. The detail arrays must already have
    ''' been filled by ReadDetailArrayNew.
    ''' </summary>
    Public Shared Sub GetRebarMaterial()
        ' Starts with room for 100 names and grows in steps of 100 as needed.
        ReDim SIRCADdata.MaterialArray_RebarStrs(100)
        Dim countA As Integer = 0
        Dim I As Integer, J As Integer, K As Integer, G As Integer
        For G = 1 To SIRCADdata.Detail3DArrayNewNum_Col
            ' Element 0 of each list is skipped, matching the 1-based filling used by the readers.
            For I = 1 To UBound(SIRCADdata.Detail3DArrayNew_Col(G).Shukin)
                countA += 1
                ' Growth check before each store. For example, when countA reaches 101, the upper
                ' bound 100 is less than 101, so the array grows to 200 with its contents kept.
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < countA Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(countA) = GetRebarName(SIRCADdata.Detail3DArrayNew_Col(G).Shukin(I).Mate)
            Next

            For I = 1 To UBound(SIRCADdata.Detail3DArrayNew_Col(G).ObiAbara)
                countA += 1
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < countA Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(countA) = GetRebarName(SIRCADdata.Detail3DArrayNew_Col(G).ObiAbara(I).Mate)
            Next
        Next

        ' Girder names are appended after all column names, continuing the same countA.
        For G = 1 To SIRCADdata.Detail3DArrayNewNum_Gir
            For I = 1 To UBound(SIRCADdata.Detail3DArrayNew_Gir(G).Shukin)
                countA += 1
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < countA Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(countA) = GetRebarName(SIRCADdata.Detail3DArrayNew_Gir(G).Shukin(I).Mate)
            Next

            For I = 1 To UBound(SIRCADdata.Detail3DArrayNew_Gir(G).ObiAbara)
                countA += 1
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < countA Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(countA) = GetRebarName(SIRCADdata.Detail3DArrayNew_Gir(G).ObiAbara(I).Mate)
            Next
        Next

        ' Trims the array to the number of names stored. With no elements at all, countA is 0 and
        ' only the unset element 0 remains.
        ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(countA)
    End Sub
    ''' <summary>
    ''' Maps a one-letter material code to its rebar grade name. Any value outside the listed cases,
    ''' including an empty string, returns an empty string.
    ''' </summary>
    Public Shared Function GetRebarName(ByVal num As String) As String
        Dim str As String = ""

        ' The whole string is compared, so a code longer than one character matches no case.
        Select Case num
            Case "A"
                str = "SSC-SR235"
            Case "B"
                str = "SSC-SRR235"
            Case "C"
                str = "SSC-SR295"
            Case "D"
                str = "SSC-SD235"
            Case "E"
                str = "SSC-SDR235"
            Case "F"
                str = "SSC-SD295A"
            Case "G"
                str = "SSC-SD295B"
            Case "H"
                str = "SSC-SDR295"
            Case "I"
                str = "SSC-SD345"
            Case "J"
                str = "SSC-SDR345"
            Case "K"
                str = "SSC-SD390"
            Case "L"
                str = "SSC-SD490"
            Case "X"
                str = "SSC-SPR1"
            Case "Y"
                str = "SSC-SPR2"
            Case "Z"
                str = "SSC-SPR3"
        End Select

        GetRebarName = str
    End Function

    '-------------------------------------------------------------------------------
    '	３次元詳細ﾃﾞｰﾀの読み込み
    '-------------------------------------------------------------------------------
    Public Shared Function ReadDetailArrayNew() As Boolean
        ' Loads four optional detail files in turn: columns, girders, foundations and piles. Each
        ' section resets its array to a single element, opens the file only when a name is
        ' registered and the file exists, and closes it in Finally. The result is True only when
        ' no exception occurred and every reader returned True. A section that is skipped for lack
        ' of a name or file still counts as success.
        Dim sFileName As String = ""
        Dim iFnum As Integer = 0
        Dim ErrFlag As Boolean = False
        ' The flags start True so that a skipped section does not make the overall result False.
        Dim ColFlag, GirFlag, KisFlag, KuiFlag As Boolean
        Dim iRecCnt As Integer = 0
        Dim MateRec As Integer
        Dim bReturn As Boolean = False

        ColFlag = True
        GirFlag = True
        KisFlag = True
        KuiFlag = True
        '--------------------------------------------------------------------------------
        '   柱
        '--------------------------------------------------------------------------------
        ReDim Detail3DArrayNew_Col(0)
        ' ReadOut runs whenever ReadIn returned a name, even when the file itself does not exist.
        sFileName = DataIO.ReadIn("$Detail2_Col")
        If sFileName <> "" Then
            If Dir(sFileName) <> "" Then
                Try
                    iFnum = FreeFile()
                    FileOpen(iFnum, sFileName, OpenMode.Binary)

                    ' Columns and girders share the same reader, GetDetail3dArrayNew. The count
                    ' and the array are passed ByRef and filled in place.
                    ColFlag = GetDetail3dArrayNew(iFnum, Detail3DArrayNewNum_Col, Detail3DArrayNew_Col)
                Catch Exc As Exception
                    ErrFlag = True
                Finally
                    If iFnum > 0 Then FileClose(iFnum)
                End Try
            End If

            DataIO.ReadOut("$Detail2_Col")
        End If
        '--------------------------------------------------------------------------------
        '   梁
        '--------------------------------------------------------------------------------
        ReDim Detail3DArrayNew_Gir(0)
        sFileName = DataIO.ReadIn("$Detail2_Gir")
        If sFileName <> "" Then
            If Dir(sFileName) <> "" Then
                Try
                    iFnum = FreeFile()
                    FileOpen(iFnum, sFileName, OpenMode.Binary)

                    ' An exception here sets ErrFlag and leaves GirFlag True, so the failure is
                    ' reported through ErrFlag alone.
                    GirFlag = GetDetail3dArrayNew(iFnum, Detail3DArrayNewNum_Gir, Detail3DArrayNew_Gir)
                Catch Exc As Exception
                    ErrFlag = True
                Finally
                    If iFnum > 0 Then FileClose(iFnum)
                End Try
            End If

            DataIO.ReadOut("$Detail2_Gir")
        End If

        '--------------------------------------------------------------------------------
        '   基礎
        '--------------------------------------------------------------------------------
        ReDim Detail3DArrayNew_Kis(0)
        sFileName = DataIO.ReadIn("$Detail_Kiso$")
        If sFileName <> "" Then
            If Dir(sFileName) <> "" Then
                Try
                    iFnum = FreeFile()
                    FileOpen(iFnum, sFileName, OpenMode.Binary)

                    ' Foundations use their own reader, GetDetail3dArrayNew_Kiso, because their
                    ' record layout differs.
                    KisFlag = GetDetail3dArrayNew_Kiso(iFnum, Detail3DArrayNewNum_Kis, Detail3DArrayNew_Kis)
                Catch Exc As Exception
                    ErrFlag = True
                Finally
                    If iFnum > 0 Then FileClose(iFnum)
                End Try
            End If

            DataIO.ReadOut("$Detail_Kiso$")
        End If

        '--------------------------------------------------------------------------------
        '   基礎杭
        '--------------------------------------------------------------------------------
        ReDim Detail3DArrayNew_Kui(0)
        sFileName = DataIO.ReadIn("$Detail_Kui$")
        If sFileName <> "" Then
            If Dir(sFileName) <> "" Then
                Try
                    iFnum = FreeFile()
                    FileOpen(iFnum, sFileName, OpenMode.Binary)

                    ' Piles are read by GetDetail3dArrayNew_Kui above, starting at byte 33.
                    KuiFlag = GetDetail3dArrayNew_Kui(iFnum, Detail3DArrayNewNum_Kui, Detail3DArrayNew_Kui)
                Catch Exc As Exception
                    ErrFlag = True
                Finally
                    If iFnum > 0 Then FileClose(iFnum)
                End Try
            End If

            DataIO.ReadOut("$Detail_Kui$")
        End If

        '--------------------------------------------------------------------------------
        '   終了処理
        '--------------------------------------------------------------------------------
        If ErrFlag = False And ColFlag = True And GirFlag = True And KisFlag = True And KuiFlag = True Then
            bReturn = True
        End If
        ReadDetailArrayNew = bReturn
    End Function

    ''' <summary>
    ''' Reads concrete material records: a 4-byte count at byte 1, then for each record a polygon
    ''' record number, a 2-character type and a single-precision strength value. The result is True
    ''' only when the file was opened and fully read. A missing name, a missing file or an exception
    ''' returns False.
    ''' </summary>
    Public Shared Function ReadMateFile_Conc() As Boolean
        Dim sFileName As String = ""             'ﾌｧｲﾙ
        Dim iFnum As Integer = 0                 'ﾌｧｲﾙ参照番号
        Dim ErrFlag As Boolean = False           'ｴﾗｰﾌﾗｸﾞ
        Dim iRecCnt As Integer = 0               '関数戻り値

        Dim bFlag As Boolean = False              '関数戻り値

        ' Reset before the file check, so a failed or skipped read leaves one default element.
        ReDim MaterialArray_Conc(0)

        sFileName = DataIO.ReadIn("$MateFileConc")
        If sFileName <> "" Then
            If Dir(sFileName) <> "" Then
                Try
                    iFnum = FreeFile()
                    FileOpen(iFnum, sFileName, OpenMode.Binary)

                    ' Unlike the pile detail file, reading starts at the first byte.
                    Dim lngA As Long = 1
                    MaterialArrayNum_Conc = ScadTool.FileGetLong(iFnum, lngA)

                    ReDim MaterialArray_Conc(MaterialArrayNum_Conc)
                    For I = 1 To MaterialArrayNum_Conc
                        MaterialArray_Conc(I).PolyRec = ScadTool.FileGetLong(iFnum, lngA)
                        MaterialArray_Conc(I).ConcType = MyboxLib.NoSpc(ScadTool.FileGetString(iFnum, 2, lngA, True))
                        MaterialArray_Conc(I).ConcFC = ScadTool.FileGetSingle(iFnum, lngA)
                    Next I

                    bFlag = True
                Catch Exc As Exception
                    ErrFlag = True
                Finally
                    If iFnum > 0 Then FileClose(iFnum)
                End Try
            End If

            DataIO.ReadOut("$MateFileConc")
        End If
        '--------------------------------------------------------------------------------
        '   終了処理
        '--------------------------------------------------------------------------------
        ReadMateFile_Conc = bFlag
    End Function

    ''' <summary>
    ''' Reads the main and hoop rebar material codes for each polygon record and copies both codes
    ''' into PolygonArrayNew at the index given by PolyRec. PolygonArrayNew must already be sized to
    ''' hold every PolyRec in the file. Otherwise the index raises an exception, the result is
    ''' False, and records copied before the failure stay in place.
    ''' </summary>
    Public Shared Function ReadMateFile_Bar() As Boolean
        Dim sFileName As String = ""             'ﾌｧｲﾙ
        Dim iFnum As Integer = 0                 'ﾌｧｲﾙ参照番号
        Dim ErrFlag As Boolean = False           'ｴﾗｰﾌﾗｸﾞ
        Dim iRecCnt As Integer = 0               '関数戻り値

        Dim bFlag As Boolean = False              '関数戻り値

        ReDim MaterialArray_Rebar(0)

        sFileName = DataIO.ReadIn("$MateFileBar")
        If sFileName <> "" Then
            If Dir(sFileName) <> "" Then
                Try
                    iFnum = FreeFile()
                    FileOpen(iFnum, sFileName, OpenMode.Binary)

                    Dim lngA As Long = 1
                    MaterialArrayNum_Rebar = ScadTool.FileGetLong(iFnum, lngA)

                    ReDim MaterialArray_Rebar(MaterialArrayNum_Rebar)
                    For I = 1 To MaterialArrayNum_Rebar
                        MaterialArray_Rebar(I).PolyRec = ScadTool.FileGetLong(iFnum, lngA)
                        MaterialArray_Rebar(I).Syukin = MyboxLib.NoSpc(ScadTool.FileGetString(iFnum, 1, lngA, True))
                        MaterialArray_Rebar(I).ObiAba = MyboxLib.NoSpc(ScadTool.FileGetString(iFnum, 1, lngA, True))
                        ' This write-through means PolygonArrayNew is changed even when later
                        ' records fail.
                        PolygonArrayNew(MaterialArray_Rebar(I).PolyRec).Syukin = MaterialArray_Rebar(I).Syukin
                        PolygonArrayNew(MaterialArray_Rebar(I).PolyRec).ObiAbara = MaterialArray_Rebar(I).ObiAba
                    Next I

                    bFlag = True
                Catch Exc As Exception
                    ErrFlag = True
                Finally
                    If iFnum > 0 Then FileClose(iFnum)
                End Try
            End If

            DataIO.ReadOut("$MateFileBar")
        End If
        '--------------------------------------------------------------------------------
        '   終了処理
        '--------------------------------------------------------------------------------
        ReadMateFile_Bar = bFlag
    End Function
    ''' <summary>
    ''' Reads steel material records, each a polygon record number followed by exactly four
    ''' one-character codes stored in MM(1) to MM(4). Result handling matches ReadMateFile_Conc.
    ''' </summary>
    Public Shared Function ReadMateFile_Steel() As Boolean
        Dim sFileName As String = ""             'ﾌｧｲﾙ
        Dim iFnum As Integer = 0                 'ﾌｧｲﾙ参照番号
        Dim ErrFlag As Boolean = False           'ｴﾗｰﾌﾗｸﾞ
        Dim iRecCnt As Integer = 0               '関数戻り値

        Dim bFlag As Boolean = False              '関数戻り値

        ReDim MaterialArray_Steel(0)

        sFileName = DataIO.ReadIn("$MateFileSteel")
        If sFileName <> "" Then
            If Dir(sFileName) <> "" Then
                Try
                    iFnum = FreeFile()
                    FileOpen(iFnum, sFileName, OpenMode.Binary)

                    Dim lngA As Long = 1
                    MaterialArrayNum_Steel = ScadTool.FileGetLong(iFnum, lngA)

                    ReDim MaterialArray_Steel(MaterialArrayNum_Steel)
                    For I = 1 To MaterialArrayNum_Steel
                        MaterialArray_Steel(I).PolyRec = ScadTool.FileGetLong(iFnum, lngA)
                        ' MM is sized to 4 so that the codes use indexes 1 to 4. MM(0) stays
                        ' unused.
                        ReDim MaterialArray_Steel(I).MM(4)
                        For J = 1 To 4
                            MaterialArray_Steel(I).MM(J) = MyboxLib.NoSpc(ScadTool.FileGetString(iFnum, 1, lngA, True))
                        Next
                    Next I

                    bFlag = True
                Catch Exc As Exception
                    ErrFlag = True
                Finally
                    If iFnum > 0 Then FileClose(iFnum)
                End Try
            End If

            DataIO.ReadOut("$MateFileSteel")
        End If
        '--------------------------------------------------------------------------------
        '   終了処理
        '--------------------------------------------------------------------------------
        ReadMateFile_Steel = bFlag
    End Function


End Class
End Namespace
