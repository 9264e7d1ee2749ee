' Static helpers for reading a binary file through the VB FileGet function and for mapping record
' numbers to grid indices. The FileGet readers take a byte position by reference and advance it by
' what they consumed, so successive calls walk a record field by field. The node, Toriz and GhiRec
' routines convert between a 1-based record number and X, Y, Z indices using SIRCADdata.Nspx and
' Nspy, which must be set first; the HAI-keyed routines instead search the per-layer
' HeadRec/RecNum tables in SIRCADdata. The remaining helpers split delimited text, split paths and
' pull digits out of strings.
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

Namespace UpdateMSExcel
Public Class ScadTool
#Region "ファイル読込"
    ''' <summary>
    ''' ファイル読込
    ''' </summary>
    ''' <param name="FileNumber">ファイル番号</param>
    ''' <param name="RecordNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileGetDouble(ByVal FileNumber As Integer, ByRef RecordNumber As Long) As Double
        ' Reads an 8-byte Double at the cursor and moves the cursor past it, so a value read at
        ' position 1 leaves the cursor at 9 for the next field.
        Dim Datum As Double = Nothing
        FileGet(FileNumber, Datum, RecordNumber)
        RecordNumber += 8
        FileGetDouble = CDbl(Datum)
    End Function

    ''' <summary>
    ''' FileGetInteger
    ''' </summary>
    ''' <param name="FileNumber"></param>
    ''' <param name="RecordNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileGetInteger(ByVal FileNumber As Integer, ByRef RecordNumber As Long) As Int32
        ' The field is a 2-byte signed Short widened to Int32, so stored bytes FF FF come back as
        ' -1, not 65535; the cursor advances by 2.
        Dim Datum As Short = Nothing
        FileGet(FileNumber, Datum, RecordNumber)
        RecordNumber += 2
        FileGetInteger = CInt(Datum)
    End Function

    ''' <summary>
    ''' FileGetLong
    ''' </summary>
    ''' <param name="FileNumber"></param>
    ''' <param name="RecordNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileGetLong(ByVal FileNumber As Integer, ByRef RecordNumber As Long) As Int64
        ' Reads a 4-byte Int32 and widens it to Int64; the cursor advances by 4, so this also
        ' reads the length prefix used by FileGetString2.
        Dim Datum As Int32 = Nothing
        FileGet(FileNumber, Datum, RecordNumber)
        RecordNumber += 4
        FileGetLong = CLng(Datum)
    End Function

    ''' <summary>
    ''' FileGetSingle
    ''' </summary>
    ''' <param name="FileNumber"></param>
    ''' <param name="RecordNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileGetSingle(ByVal FileNumber As Integer, ByRef RecordNumber As Long) As Single
        ' Reads a 4-byte Single and advances the cursor by 4.
        Dim Datum As Single = Nothing
        FileGet(FileNumber, Datum, RecordNumber)
        RecordNumber += 4
        FileGetSingle = CSng(Datum)
    End Function

    ''' <summary>
    ''' FileGetChar
    ''' </summary>
    ''' <param name="FileNumber"></param>
    ''' <param name="RecordNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileGetChar(ByVal FileNumber As Integer, ByRef RecordNumber As Long) As Char
        ' Reads one Char and advances the cursor by 1 whatever the character is; FileGetString is
        ' the reader that adjusts for Shift-JIS double-byte characters.
        Dim Datum As Char = Nothing
        FileGet(FileNumber, Datum, RecordNumber)
        RecordNumber += 1
        FileGetChar = CChar(Datum)
    End Function

    ''' <summary>
    ''' FileGetString
    ''' </summary>
    ''' <param name="FileNumber"></param>
    ''' <param name="StringLen"></param>
    ''' <param name="RecordNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileGetString(ByVal FileNumber As Integer, ByVal StringLen As Integer, ByRef RecordNumber As Long, Optional ByVal flg As Boolean = True) As String
        ' Reads characters one at a time and moves the cursor by each one's Shift-JIS byte size (1
        ' or 2). With flg True, a double-byte character also uses up two counts of StringLen, so
        ' StringLen acts as a byte length: StringLen 4 with two double-byte characters returns 2
        ' characters and moves the cursor 4 bytes. With flg False, StringLen counts characters.
        Dim i As Long
        Dim Datum As Char = Nothing
        Dim Wk1 As String = ""
        i = 0
        For i = 1 To StringLen
            FileGet(FileNumber, Datum, RecordNumber)
            ' The byte width is taken by re-encoding the decoded character, not from the file, so
            ' the cursor stays in step with the Shift-JIS layout.
            If Encoding.GetEncoding("shift-jis").GetByteCount(Datum.ToString()) = 1 Then
                RecordNumber += 1
            Else
                RecordNumber += Encoding.GetEncoding("shift-jis").GetByteCount(Datum.ToString())
                If flg = True Then
                    ' Changing the For counter inside the loop is allowed in VB and makes the loop
                    ' end sooner, which is how a double-byte character uses up two counts.
                    i += 1
                End If
            End If
            Wk1 += Datum
        Next i
        FileGetString = Wk1
    End Function

    ''' <summary>
    ''' FileGetString2
    ''' </summary>
    ''' <param name="FileNumber"></param>
    ''' <param name="RecordNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileGetString2(ByVal FileNumber As Integer, ByRef RecordNumber As Long) As String
        ' Reads a length-prefixed string: a 4-byte count, then that many characters, each moving
        ' the cursor by its Shift-JIS width. The count is in characters, not bytes: prefix 3 with
        ' one single-byte and two double-byte characters moves the cursor 4 + 1 + 2 + 2 = 9.
        Dim i As Long
        Dim Datum As Char = Nothing
        Dim StringLen As Long

        Dim Wk1 As String = ""
        i = 0
        StringLen = FileGetLong(FileNumber, RecordNumber)
        For i = 1 To StringLen
            FileGet(FileNumber, Datum, RecordNumber)
            If Encoding.GetEncoding("shift-jis").GetByteCount(Datum.ToString()) = 1 Then
                RecordNumber += 1
            Else
                RecordNumber += Encoding.GetEncoding("shift-jis").GetByteCount(Datum.ToString())
            End If
            Wk1 += Datum
        Next i
        FileGetString2 = Wk1
    End Function
#End Region


#Region "ノード情報"
    ''' <summary>
    ''' ノードレコード位置からX,Y,Z座標値取得（全）
    ''' </summary>
    ''' <param name="Rec"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="z"></param>
    ''' <remarks></remarks>
    Public Shared Sub AIndNode(ByVal Rec As Long, ByRef X As Int32, ByRef Y As Int32, ByRef z As Int32)
        ' Inverse of IndNode, giving 0-based X, Y, z. With row width Nspx+3 and layer size
        ' (Nspx+3)*(Nspy+3), Rec-1 is divided by the layer size, then the remainder by the row
        ' width. Example with Nspx=2, Nspy=1: width 5, layer 20, Rec 28 gives wRec 27, z=1,
        ' remainder 7, Y=1, X=2, and IndNode(2,1,1) gives 28 again.
        Dim wRec As Long
        wRec = Rec - 1
        ' Each factor is widened with CLng before multiplying, so the layer-size product is
        ' computed in 64 bits.
        z = CInt(wRec \ (CLng(SIRCADdata.Nspx + 3) * CLng(SIRCADdata.Nspy + 3)))
        wRec -= CLng(SIRCADdata.Nspx + 3) * CLng((SIRCADdata.Nspy + 3)) * z
        Y = CInt(wRec \ (SIRCADdata.Nspx + 3))
        X = CInt(wRec - CLng((SIRCADdata.Nspx + 3)) * CLng(Y))
    End Sub


    ''' <summary>
    ''' Linear search over GGThaiInfo from index 1 (index 0 is skipped). Returns the first i whose
    ''' inclusive range HeadRec..HeadRec+RecNum-1 holds Rec, e.g. HeadRec 101 and RecNum 50 cover
    ''' 101..150, or 0 when no entry matches. UBound needs the array to be allocated.
    ''' </summary>
    Private Shared Function SetRecZGGT(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.GGThaiInfo)
            RECnum = SIRCADdata.GGThaiInfo(i).HeadRec + SIRCADdata.GGThaiInfo(i).RecNum - 1
            If (SIRCADdata.GGThaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZGGT = ResZ
    End Function


    ''' <summary>
    ''' Same first-match range search as SetRecZGGT, over HBRAhaiInfo; 0 when no entry matches.
    ''' </summary>
    Private Shared Function SetRecZHBRA(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.HBRAhaiInfo)
            RECnum = SIRCADdata.HBRAhaiInfo(i).HeadRec + SIRCADdata.HBRAhaiInfo(i).RecNum - 1
            If (SIRCADdata.HBRAhaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZHBRA = ResZ
    End Function


    ''' <summary>
    ''' Same first-match range search, over KOBhaiInfo.
    ''' </summary>
    Private Shared Function SetRecZKOBA(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.KOBhaiInfo)
            RECnum = SIRCADdata.KOBhaiInfo(i).HeadRec + SIRCADdata.KOBhaiInfo(i).RecNum - 1
            If (SIRCADdata.KOBhaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZKOBA = ResZ
    End Function


    ''' <summary>
    ''' Same first-match range search, over PPhaiInfo.
    ''' </summary>
    Private Shared Function SetRecZPP(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.PPhaiInfo)
            RECnum = SIRCADdata.PPhaiInfo(i).HeadRec + SIRCADdata.PPhaiInfo(i).RecNum - 1
            If (SIRCADdata.PPhaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZPP = ResZ
    End Function


    ''' <summary>
    ''' Same first-match range search, over SLBhaiInfo.
    ''' </summary>
    Private Shared Function SetRecZSLAB(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.SLBhaiInfo)
            RECnum = SIRCADdata.SLBhaiInfo(i).HeadRec + SIRCADdata.SLBhaiInfo(i).RecNum - 1
            If (SIRCADdata.SLBhaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZSLAB = ResZ
    End Function


    ''' <summary>
    ''' Same first-match range search, over VVThaiInfo.
    ''' </summary>
    Private Shared Function SetRecZVVT(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.VVThaiInfo)
            RECnum = SIRCADdata.VVThaiInfo(i).HeadRec + SIRCADdata.VVThaiInfo(i).RecNum - 1
            If (SIRCADdata.VVThaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZVVT = ResZ
    End Function


    ''' <summary>
    ''' Same first-match range search, over WWThaiInfo.
    ''' </summary>
    Private Shared Function SetRecZWWT(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.WWThaiInfo)
            RECnum = SIRCADdata.WWThaiInfo(i).HeadRec + SIRCADdata.WWThaiInfo(i).RecNum - 1
            If (SIRCADdata.WWThaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZWWT = ResZ
    End Function


    ''' <summary>
    ''' Same first-match range search, over XWhaiInfo.
    ''' </summary>
    Private Shared Function SetRecZXW(ByVal Rec As Long) As Int32
        Dim ResZ, i As Int32
        Dim RECnum As Long

        ResZ = 0
        For i = 1 To UBound(SIRCADdata.XWhaiInfo)
            RECnum = SIRCADdata.XWhaiInfo(i).HeadRec + SIRCADdata.XWhaiInfo(i).RecNum - 1
            If (SIRCADdata.XWhaiInfo(i).HeadRec <= Rec And _
                Rec <= RECnum) Then
                ResZ = i
                Exit For
            End If
        Next
        SetRecZXW = ResZ
    End Function


    ''' <summary>
    ''' Sends each HAI code to its table search; paired codes such as PPPHAI and PPTHAI share one
    ''' table. For a code not listed, z is not assigned, so the caller's ByRef variable keeps its
    ''' old value.
    ''' </summary>
    Public Shared Sub AIndNodeT(ByVal HAI As String, ByVal Rec As Long, ByRef z As Int32)
        Select Case HAI
            Case "PPPHAI", "PPTHAI"
                z = SetRecZPP(Rec)
            Case "XWWHAI", "XWTHAI"
                z = SetRecZXW(Rec)
            Case "KOBAHAI", "KOBTHAI"
                z = SetRecZKOBA(Rec)
            Case "SLABHAI", "SLBTHAI"
                z = SetRecZSLAB(Rec)
            Case "HBRAHAI"
                z = SetRecZHBRA(Rec)
            Case "GGTHAI"
                z = SetRecZGGT(Rec)
            Case "WWTHAI"
                z = SetRecZWWT(Rec)
            Case "VVTHAI"
                z = SetRecZVVT(Rec)
        End Select
    End Sub


    ''' <summary>
    ''' 各層の節点番号を求める関数
    ''' </summary>
    ''' <param name="z">z座標位置(=層番号）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IndNodeT(ByVal HAI As String, ByVal z As Int32, ByVal Rec As Long) As Long
        Dim N As Long = 0
        Select Case HAI
            Case "PPPHAI", "PPTHAI"
                N = Rec - SIRCADdata.PPhaiInfo(z).HeadRec + 1
            Case "XWWHAI", "XWTHAI"
                N = Rec - SIRCADdata.XWhaiInfo(z).HeadRec + 1
            Case "KOBAHAI", "KOBTHAI"
                N = Rec - SIRCADdata.KOBhaiInfo(z).HeadRec + 1
            Case "SLABHAI", "SLBTHAI"
                N = Rec - SIRCADdata.SLBhaiInfo(z).HeadRec + 1
            Case "HBRAHAI"
                N = Rec - SIRCADdata.HBRAhaiInfo(z).HeadRec + 1
            Case "GGTHAI"
                N = Rec - SIRCADdata.GGThaiInfo(z).HeadRec + 1
            Case "WWTHAI"
                N = Rec - SIRCADdata.WWThaiInfo(z).HeadRec + 1
            Case "VVTHAI"
                N = Rec - SIRCADdata.VVThaiInfo(z).HeadRec + 1
        End Select
        Return N
    End Function

    ''' <summary>
    ''' ノードレコード位置からX,Y,Z座標値取得（全）
    ''' </summary>
    ''' <param name="Rec"></param>
    ''' <param name="z">z座標位置(=層番号）</param>
    ''' <param name="n">その層のノード数</param>
    ''' <remarks></remarks>
    Public Shared Sub AIndNodeTN(ByVal HAI As String, ByVal Rec As Long, ByRef z As Int32, ByRef n As Int32)
        ' Finds the layer first and then the offset within it. If the search found nothing, z is 0
        ' and n is measured from element 0's HeadRec.
        Call AIndNodeT(HAI, Rec, z)
        n = CInt(IndNodeT(HAI, z, Rec))
    End Sub
    ''' <summary>
    ''' 通りノードレコード位置からX,Y,Z座標値取得（全）
    ''' </summary>
    ''' <param name="Rec"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="z"></param>
    ''' <remarks></remarks>
    Public Shared Sub AIndToriz(ByVal Rec As Long, ByRef X As Int32, ByRef Y As Int32, ByRef z As Int32)
        ' Inverse of IndToriz, giving 1-based X and Y and 0-based z, with row width Nspx+1 and no
        ' border cells. Example with Nspx=2, Nspy=1: width 3, layer 6, Rec 10 gives z=9\6=1,
        ' wRec=4, Y=3\3+1=2, X=4-3=1, and IndToriz(1,2,1) gives 10.
        Dim wRec As Long
        wRec = Rec
        z = CInt((wRec - 1) \ (CLng(SIRCADdata.Nspx + 1) * CLng(SIRCADdata.Nspy + 1)))

        wRec -= CLng((SIRCADdata.Nspx + 1)) * CLng((SIRCADdata.Nspy + 1)) * z

        Y = CInt((wRec - 1) \ (SIRCADdata.Nspx + 1) + 1)
        X = CInt(wRec - CLng((SIRCADdata.Nspx + 1)) * CLng((Y - 1)))
    End Sub

    ''' <summary>
    ''' ノードレコード位置からX,Y,Z座標値取得（全）
    ''' </summary>
    ''' <param name="Rec"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="z"></param>
    ''' <remarks></remarks>
    Public Shared Sub AGhiRec(ByVal Rec As Long, ByRef X As Int32, ByRef Y As Int32, ByRef z As Int32, ByRef H As Int32)
        Dim wRec As Long
        wRec = Rec - 1
        z = CInt(wRec \ (CLng((SIRCADdata.Nspx + 2)) * CLng((SIRCADdata.Nspy + 1)) + CLng((SIRCADdata.Nspx + 1)) * CLng((SIRCADdata.Nspy + 2))))
        wRec -= (CLng((SIRCADdata.Nspx + 2)) * CLng((SIRCADdata.Nspy + 1)) + CLng((SIRCADdata.Nspx + 1)) * CLng((SIRCADdata.Nspy + 2))) * z

        If wRec >= (CLng((SIRCADdata.Nspx + 2)) * CLng((SIRCADdata.Nspy + 1))) Then
            H = 1
            wRec -= CLng((SIRCADdata.Nspx + 2)) * CLng((SIRCADdata.Nspy + 1))
            X = CInt(wRec \ (SIRCADdata.Nspy + 2) + 1)
            Y = CInt(wRec - CLng((SIRCADdata.Nspy + 2)) * CLng((X - 1)))
        Else
            H = 0
            Y = CInt(wRec \ (SIRCADdata.Nspx + 2) + 1)
            X = CInt(wRec - CLng((SIRCADdata.Nspx + 2)) * CLng((Y - 1)))
        End If
    End Sub


    ''' <summary>
    ''' 応力表示考慮する区間検討()
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="Z"></param>
    ''' <param name="ConvFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckConvertArea(ByVal X As Int32, ByVal Y As Int32, ByVal Z As Int32, ByVal ConvFlag As Boolean) As Boolean

        ' The six bounds are re-read from the VB registry settings (app name Program.apn, section
        ' "SSC Setting", default "1") and written into SIRCADdata on every call, even when
        ' ConvFlag is True. A stored value that is not numeric makes CInt throw.
        SIRCADdata.ConvTekinXs = CInt(GetSetting(Program.apn, "SSC Setting", "ConvTekinXs", "1"))
        SIRCADdata.ConvTekinXe = CInt(GetSetting(Program.apn, "SSC Setting", "ConvTekinXe", "1"))
        SIRCADdata.ConvTekinYs = CInt(GetSetting(Program.apn, "SSC Setting", "ConvTekinYs", "1"))
        SIRCADdata.ConvTekinYe = CInt(GetSetting(Program.apn, "SSC Setting", "ConvTekinYe", "1"))
        SIRCADdata.ConvTekinZs = CInt(GetSetting(Program.apn, "SSC Setting", "ConvTekinZs", "1"))
        SIRCADdata.ConvTekinZe = CInt(GetSetting(Program.apn, "SSC Setting", "ConvTekinZe", "1"))

        ' ConvFlag True accepts every point without the box test.
        If ConvFlag = True Then
            Return True
        End If

        CheckConvertArea = False
        ' Inclusive box test on all three axes: with Xs=1 and Xe=3, X=3 passes and X=4 fails. With
        ' every bound at its default of 1, only (1,1,1) passes.
        If (SIRCADdata.ConvTekinXs <= X And X <= SIRCADdata.ConvTekinXe) _
        AndAlso (SIRCADdata.ConvTekinYs <= Y And Y <= SIRCADdata.ConvTekinYe) _
        AndAlso (SIRCADdata.ConvTekinZs <= Z And Z <= SIRCADdata.ConvTekinZe) Then
            CheckConvertArea = True
        End If
    End Function

    ''' <summary>
    ''' X, Y and z are 0-based and the result is 1-based. Rows are Nspx+3 wide and layers
    ''' (Nspx+3)*(Nspy+3) large; AIndNode reverses this.
    ''' </summary>
    Public Shared Function IndNode(ByVal X As Int32, ByVal Y As Int32, ByVal z As Int32) As Long
        IndNode = CLng((SIRCADdata.Nspx + 3)) * CLng((SIRCADdata.Nspy + 3)) * z + CLng((SIRCADdata.Nspx + 3)) * CLng(Y) + X + 1
    End Function

    ''' <summary>
    ''' x and y are 1-based and z is 0-based. x is already 1-based, so no +1 is added; AIndToriz
    ''' reverses this.
    ''' </summary>
    Public Shared Function IndToriz(ByVal x As Int32, ByVal y As Int32, ByVal z As Int32) As Long
        IndToriz = CLng((SIRCADdata.Nspx + 1)) * CLng((SIRCADdata.Nspy + 1)) * z + CLng((SIRCADdata.Nspx + 1)) * CLng((y - 1)) + x
    End Function

    ''' <summary>
    ''' Takes the next token from Data. Every character of CutString is a delimiter on its own, not
    ''' one sequence. The text before the first delimiter is returned and, unless ActFlag is True,
    ''' the token and delimiter are cut from Data: "a, b,c" returns "a" and leaves "b,c". Without a
    ''' delimiter, the whole text is returned and Data becomes empty. An empty CutString never
    ''' matches, and "a,,b" yields "a" and then an empty token. TrimFlag trims Data as well as the
    ''' result.
    ''' </summary>
    Public Shared Function GetOneData(ByRef Data As String, Optional ByVal CutString As String = ",", Optional ByVal ActFlag As Boolean = False, Optional ByVal TrimFlag As Boolean = True, Optional ByVal FirstTrimFlag As Boolean = True) As String
        Dim Res As String = ""
        Dim spos As Integer = 0
        If FirstTrimFlag = True Then
            Data = Trim(Data)
        End If
        For i As Int32 = 1 To Len(Data)
            If InStr(CutString, Mid(Data, i, 1)) > 0 Then
                spos = i
                Exit For
            End If
        Next
        If spos = 0 Then '以後Dataなし
            Res = Data
            If ActFlag = False Then Data = ""
        Else
            Res = Left(Data, spos - 1)
            If ActFlag = False Then Data = Mid(Data, spos + 1)
        End If

        If TrimFlag = True Then
            Data = Trim(Data)
            GetOneData = Trim(Res)
        Else
            GetOneData = Res
        End If
    End Function

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="MasData"></param>
    ''' <param name="Kugiri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOneData_old(ByRef MasData As String, Optional ByVal Kugiri As String = "") As String
        Dim sNum As Integer = 0
        Dim StrItem As String = ""
        Dim StrChar As String = ""
        Dim kuro As String = ""

        If Len(Kugiri) = 0 Then Kugiri = ","

        Dim OriginalKugiri As String = Kugiri

        MasData = Trim(MasData)
        If Left(MasData, 1) = """" And InStr(Kugiri, """") > 0 Then
            MasData = Mid(MasData, 2)
            Kugiri = """"
            kuro = ""
            If InStr(MasData, """") > 0 Then kuro = """"
        End If
        sNum = 0
        StrChar = ""
        For i As Int32 = 1 To Len(MasData)
            StrChar = Mid(MasData, i, 1)
            If InStr(Kugiri, StrChar) > 0 Then
                sNum = i
                Exit For
            End If
        Next
        If sNum = 0 Then
            '該当する区切文字の数が0=無い場合『終端』の時
            StrItem = MasData
            MasData = ""
        ElseIf sNum = 1 Then
            '区切文字の位置が先頭の時、項目は空でデータの先頭１文字カットした文字列をセット
            StrItem = ""
            MasData = Mid(MasData, 2)
        Else
            '項目は区切文字までの左側文字列とし、区切文字をカットした文字列とする
            StrItem = Left(MasData, sNum - 1)
            MasData = Mid(MasData, sNum + 1)
        End If

        If Kugiri = """" Then
            StrItem = """" & StrItem & kuro
            StrItem = StrItem & GetOneData(MasData, OriginalKugiri)
        End If

        StrItem = Trim(StrItem)
        MasData = Trim(MasData)

        ' After a space delimiter, one following delimiter is also consumed, so with Kugiri " ,"
        ' the input "a , b" gives "a" and then "b" instead of an empty item.
        If StrChar = " " And InStr(Kugiri, Left(MasData, 1)) > 0 Then
            MasData = Mid(MasData, 2)
            MasData = Trim(MasData)
        End If

        GetOneData_old = StrItem
    End Function

#End Region


#Region "壁位置情報"
    ''' <summary>
    ''' 梁・壁のI,J位置指定によるレコード位置
    ''' </summary>
    ''' <param name="I"></param>
    ''' <param name="J"></param>
    ''' <param name="z"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GhiRec(ByVal I As Int32, ByVal J As Int32, ByVal z As Int32, ByVal HOKO As Int32) As Long
        Dim N As Long
        Dim BiasRec As Long
        Dim MaxJ As Int32
        Dim JIdx As Int32
        Dim MaxI As Int32

        BiasRec = (CLng(SIRCADdata.Nspx + 2) * CLng((SIRCADdata.Nspy + 1)) + CLng((SIRCADdata.Nspx + 1)) * CLng((SIRCADdata.Nspy + 2))) * CLng(z) + 1
        Select Case HOKO
            Case 0
                MaxJ = SIRCADdata.Nspy + 1
                If J < 1 Or J > MaxJ Then
                    GhiRec = 0
                    Exit Function
                End If
                JIdx = J - 1
                N = (CLng((SIRCADdata.Nspx + 2)) * CLng(JIdx)) + I
            Case 1
                MaxI = SIRCADdata.Nspx + 1
                If I < 1 Or I > MaxI Then
                    GhiRec = 0
                    Exit Function
                End If
                N = (CLng((SIRCADdata.Nspx + 2)) * CLng((SIRCADdata.Nspy + 1))) + (CLng((SIRCADdata.Nspy + 2)) * CLng((I - 1))) + J
            Case Else
                ' Any HOKO other than 0 or 1 raises VB run-time error 5 (invalid procedure call or
                ' argument).
                Error 5
        End Select


        GhiRec = N + BiasRec
    End Function
#End Region


#Region "ファイル名関連"
    ''' <summary>
    ''' Splits at the last backslash, and the path keeps it: "C:\dir\a.sir" gives "C:\dir\" and
    ''' "a.sir". Without a backslash, text containing a colon such as "C:" is taken as a path with
    ''' no file name; anything else is taken as a file name. Forward slashes are not treated as
    ''' separators.
    ''' </summary>
    Public Shared Sub SplitFullFileName(ByVal FullFileName As String, ByRef ThisPathName As String, ByRef ThisFileName As String)
        Dim p As Long

        p = InStrRev(FullFileName, "\")
        If p = 0 Then
            If InStr(FullFileName, ":") = 0 Then
                ThisPathName = ""
                ThisFileName = FullFileName
            Else
                ThisPathName = FullFileName
                ThisFileName = ""
            End If
        Else
            ThisPathName = Left(FullFileName, CInt(p))
            ThisFileName = Mid(FullFileName, CInt(p + 1))
        End If
    End Sub
#End Region


#Region "文字列周り"
    ''' <summary>
    ''' Keeps every character that parses as a single digit and parses the result, so "A12-3" gives
    ''' 123 and the minus sign is lost. No digits, or more digits than an Int32 holds, leave iRet at
    ''' 0.
    ''' </summary>
    Public Shared Function GetIntegerFromString(ByVal str As String) As Int32
        Dim i As Int32 = 0, iRet As Int32 = 0
        Dim strInt As String = ""
        Dim ichar As Int32

        For i = 0 To str.Length - 1
            If Int32.TryParse(str.Substring(i, 1), ichar) Then
                strInt += str.Substring(i, 1)
            End If
        Next

        Int32.TryParse(strInt, iRet)
        Return iRet
    End Function
#End Region


End Class
End Namespace
