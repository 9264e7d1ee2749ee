' Loads a structural grid description from a set of KEI data files into the shared SIRCADdata
' state: span counts, span lengths, grid-line names, node coordinates and node move vectors.
' ReadSpan is the entry point and calls the readers in a fixed order, because later steps size
' arrays and bound loops with the counts that AccessKEI001 stores in Nspx, Nspy and Nspz. Each
' reader gets a file path from DataIO.ReadIn under a key, falls back to defaults when that path
' names no existing file, and calls DataIO.ReadOut with the same key afterwards. CalcBasicGrid and
' CalcModelSize then derive positions and extents from what was read. Only the read branches hold
' code: flag 1, or an odd flag for the two binary readers, does nothing.
Imports SM
Imports C1.C1Excel
Imports UpdateMSExcel.MyboxLib

Namespace UpdateMSExcel
Public Class SIRCADReadKEI
    ''' <summary>
    ''' Returns True when every step completes and False on any exception; SIRCADdata then keeps
    ''' whatever was stored before the failure.
    ''' </summary>
    Public Shared Function ReadSpan() As Boolean
        Try
            '　スパン番号、柱、梁情報取得
            SIRCADdata.KEI001.Initialize()
            Call AccessKEI001(0, SIRCADdata.KEI001)
            SIRCADdata.Nspx = SIRCADdata.KEI001.Xspan       'X方向スパン数 
            SIRCADdata.Nspy = SIRCADdata.KEI001.Yspan       'Y方向スパン数 
            ' The Z span count is the sum of three storey counts. For example, Zkai1=1, Zkai2=3
            ' and Zkai3=0 give Nspz=4, which means five node levels.
            SIRCADdata.Nspz = SIRCADdata.KEI001.Zkai1 + SIRCADdata.KEI001.Zkai2 + SIRCADdata.KEI001.Zkai3  'Z方向スパン数 
            SIRCADdata.KijyunKAI = SIRCADdata.KEI001.KKAI   '柱、梁接合位置 
            SIRCADdata.KijyunGL = SIRCADdata.KEI001.GL      'Ｚレベル    
            SIRCADdata.NearDist = SIRCADdata.KEI001.NearL

            '    'z=0レベル
            Call AccessKEI102(0, SIRCADdata.Z0level)
            '    '鉄骨筋み  3  kei101$( 9 )
            Call AccessKEI101(0, SIRCADdata.TekkotuKoho, SIRCADdata.TekkotuHariTosi)
            ' The reader has already uppercased this value, so "g" is kept as "G". Any value other
            ' than "G" falls back to "C".
            Select Case SIRCADdata.TekkotuKoho
                Case "G"
                Case Else
                    SIRCADdata.TekkotuKoho = "C"
            End Select
            ' Any value other than "Y" (after uppercasing) falls back to "X".
            Select Case SIRCADdata.TekkotuHariTosi
                Case "Y"
                Case Else
                    SIRCADdata.TekkotuHariTosi = "X"
            End Select

            Call AccessKEI201(0, SIRCADdata.PlateNutUse)


            '   'X,Y通り名のファイルの読み込み
            SIRCADdata.KEI002.Initialize()
            ' This call must come after AccessKEI001, because the span counts it needs are only
            ' set there.
            Call AccessKEI002(0, SIRCADdata.KEI002, SIRCADdata.Nspx, SIRCADdata.Nspy, SIRCADdata.Nspz)

            'スパンの基準位置
            Call CalcBasicGrid()

            '    '節点通り名の生成
            SIRCADdata.Tnam.Initialize()
            ' Grid-line counts are the span counts plus one, because n spans are bounded by n+1
            ' lines.
            Call AccessKEITname(0, SIRCADdata.Tnam, SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1)
            ' This must run after the names are loaded, because it may rewrite them in place.
            Call CheckKEITname()
            '    '節点位置情報の作成
            ReDim SIRCADdata.Tjiku(SIRCADdata.Nspx + 2, SIRCADdata.Nspy + 2, SIRCADdata.Nspz + 2)
            SIRCADdata.Tjiku.Initialize()

            ' Flag 2 gives 2\2=1, which selects the KEINODE_1 file. 2 Mod 2=0 selects the read
            ' branch. That branch ReDims Tjiku again with the same bounds.
            Call AccessKeiTori(2, SIRCADdata.Tjiku)

            ' This depends on Tjiku having been filled by the call above.
            Call CalcModelSize()

            '      '            '節点IDx,y,z,  それぞれ1からn 
            ReDim SIRCADdata.Tmove(SIRCADdata.Nspx + 2, SIRCADdata.Nspy + 2, SIRCADdata.Nspz + 2)
            SIRCADdata.Tmove.Initialize()
            ' Flag 0 selects the KEIMOVE_1 file in read mode.
            Call AccessKeiMove(0, SIRCADdata.Tmove)

            Return True
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' The KeiData defaults are used only when ReadIn returns a path that names no existing file.
    ''' When ReadIn returns an empty string, Dat is left as the caller passed it. A file holds a
    ''' title line followed by delimited values in the order read below.
    ''' </summary>
    Public Shared Sub AccessKEI001(ByVal Flag As Integer, ByRef Dat As ScadKEIStructure.KEI001Structure)
        Dim KeiData As ScadKEIStructure.KEI001Structure = New ScadKEIStructure.KEI001Structure
        With KeiData
            .Title = ""
            .Xspan = 0
            .Yspan = 0
            .Zkai1 = 0
            .Zkai2 = 1
            .Zkai3 = 0
            .KKAI = 1
            .GL = 0
            .NearL = 10
            .Type = 2
        End With

        Dim tname As String = ""
        Dim fno As Integer = 0
        Select Case Flag
            Case 0
                tname = DataIO.ReadIn("KEI001")
                If tname <> "" Then
                    If Dir(tname) = "" Then
                        Dat = KeiData
                    Else
                        fno = FreeFile()
                        FileOpen(fno, tname, OpenMode.Input)
                        ' Any read error from here on jumps to CloseKEI001, which closes the file
                        ' and rethrows. That makes ReadSpan return False.
                        On Error GoTo CloseKEI001
                        Dat.Title = LineInput(fno)
                        Input(fno, Dat.Type)
                        Input(fno, Dat.Xspan)
                        Input(fno, Dat.Yspan)
                        Input(fno, Dat.Zkai1)
                        Input(fno, Dat.Zkai2)
                        Input(fno, Dat.Zkai3)
                        Input(fno, Dat.KKAI)
                        Input(fno, Dat.GL)
                        ' NearL is optional in the file. The default is set first, and errors are
                        ' ignored for that one read, so a file that lacks it keeps 10.
                        Dat.NearL = 10
                        On Error Resume Next
                        Input(fno, Dat.NearL)
                        On Error GoTo 0
                        FileClose(fno)
                    End If
                    ' Type is forced to 2 whether the values came from the file or from the
                    ' defaults.
                    Dat.Type = 2
                    DataIO.ReadOut("KEI001")
                End If

            Case 1
        End Select
        Exit Sub
CloseKEI001:
        ' The pending exception is captured before FileClose runs, and then rethrown to the
        ' caller.
        Dim ex As Exception = Err.GetException()
        FileClose(fno)
        Throw ex
    End Sub


    ''' <summary>
    ''' Reads Xnum X spans, then Ynum Y spans, then Znum Z spans into 1-based array slots, in that
    ''' order. A missing file replaces Dat with initialized defaults. An empty path from ReadIn
    ''' leaves Dat untouched.
    ''' </summary>
    Public Shared Sub AccessKEI002(ByVal Flag As Integer, ByRef Dat As ScadKEIStructure.KEI002Structure, ByVal Xnum As Integer, ByVal Ynum As Integer, ByVal Znum As Integer)
        Dim tname As String = ""
        Dim fno As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim KeiData As ScadKEIStructure.KEI002Structure = New ScadKEIStructure.KEI002Structure()
        KeiData.Initialize()

        Select Case Flag
            Case 0
                tname = DataIO.ReadIn("KEI002")
                If tname <> "" Then
                    If Dir(tname) = "" Then
                        Dat = KeiData
                    Else
                        fno = FreeFile()
                        FileOpen(fno, tname, OpenMode.Input)
                        Try
                        For i = 1 To Xnum
                            Input(fno, Dat.Xspan(i))
                        Next i
                        For j = 1 To Ynum
                            Input(fno, Dat.Yspan(j))
                        Next j
                        For k = 1 To Znum
                            Input(fno, Dat.Zspan(k))
                        Next k

                        Finally
                            ' Finally closes the file even when an Input fails. The exception
                            ' still propagates to ReadSpan.
                            FileClose(fno)
                        End Try
                    End If
                    DataIO.ReadOut("KEI002")
                End If
            Case 1
        End Select
    End Sub


    ''' <summary>
    ''' The defaults "C" and "X" are set before reading, so a missing or empty path yields them.
    ''' Both results are uppercased whether they were read or defaulted.
    ''' </summary>
    Public Shared Sub AccessKEI101(ByVal Flag As Integer, ByRef TosiKubun As String, ByRef TosiHoko As String)
        Dim tname As String = ""
        Dim fno As Integer = 0
        Select Case Flag
            Case 0
                TosiKubun = "C"
                TosiHoko = "X"
                tname = DataIO.ReadIn("KEI101")
                If tname <> "" Then
                    If Dir(tname) <> "" Then
                        fno = FreeFile()
                        FileOpen(fno, tname, OpenMode.Input)
                        Try
                            Input(fno, TosiKubun)
                            Input(fno, TosiHoko)
                        Finally
                            FileClose(fno)
                        End Try
                    End If
                    DataIO.ReadOut("KEI101")
                End If
                TosiKubun = UCase(TosiKubun)
                TosiHoko = UCase(TosiHoko)
            Case 1
        End Select
    End Sub


    Public Shared Sub AccessKEI102(ByVal Flag As Integer, ByRef Dat As Double)
        Dim tname As String = ""
        Dim fno As Integer = 0
        Select Case Flag
            Case 0
                ' Dat is reset to 0 first, so a missing file yields 0 rather than the caller's
                ' previous value.
                Dat = 0#
                tname = DataIO.ReadIn("KEI102")
                If tname <> "" Then
                    If Dir(tname) <> "" Then
                        fno = FreeFile()
                        FileOpen(fno, tname, OpenMode.Input)
                        Try
                            Input(fno, Dat)
                        Finally
                            FileClose(fno)
                        End Try
                    End If
                    DataIO.ReadOut("KEI102")
                End If
            Case 1
        End Select
    End Sub

    Public Shared Sub AccessKEI201(ByVal Flag As Integer, ByRef UseFlag As Integer)
        Dim tname As String = ""
        Dim fno As Integer = 0
        Select Case Flag
            Case 0
                ' UseFlag is reset to 0 first, so the absence of the file reads as 0.
                UseFlag = 0
                tname = DataIO.ReadIn("KEI201")
                If tname <> "" Then
                    If Dir(tname) <> "" Then
                        fno = FreeFile()
                        FileOpen(fno, tname, OpenMode.Input)
                        Try
                            Input(fno, UseFlag)
                        Finally
                            FileClose(fno)
                        End Try
                    End If
                    DataIO.ReadOut("KEI201")
                End If
            Case 1
        End Select
    End Sub

    ''' <summary>
    ''' Flag \ 2 chooses the file (0 KEITORI_1, 1 KEINODE_1, 2 KEISNOD), and Flag Mod 2 = 0 chooses
    ''' reading. Each node occupies a 13-byte record in a binary file: the flag at the record start,
    ''' then X, Y and Z Singles at offsets 1, 5 and 9.
    ''' </summary>
    Public Shared Sub AccessKeiTori(ByVal Flag As Integer, ByRef Dat(,,) As ScadKEIStructure.KeiToriStructure)
        Dim tname As String = ""
        Dim wflag As Char
        Dim KeiData As ScadKEIStructure.KeiToriStructure = New ScadKEIStructure.KeiToriStructure()
        KeiData.Initialize()

        Dim rname As String = ""
        Dim fno As Integer = 0 'ファイル番号
        Dim p As Long                        'レコード番号
        Dim X As Single, Y As Single, Z As Single
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Select Case Flag \ 2
            Case 0
                tname = "KEITORI_1"
            Case 1
                tname = "KEINODE_1"
            Case 2
                tname = "KEISNOD"
        End Select
        Select Case Flag Mod 2
            Case 0
                ' ReDim replaces the caller's array. If the file is missing, Dat stays this
                ' freshly allocated array of default structures.
                ReDim Dat(SIRCADdata.Nspx + 2, SIRCADdata.Nspy + 2, SIRCADdata.Nspz + 2)
                rname = DataIO.ReadIn(tname)
                If rname <> "" Then
                    If Dir(rname) <> "" Then
                        fno = FreeFile()
                        FileOpen(fno, rname, OpenMode.Binary)
                        ' Only levels 1 to Nspz+1 are read from the file. Levels 0 and Nspz+2 are
                        ' filled in after the file is closed.
                        For k = 1 To SIRCADdata.Nspz + 1
                            For j = 0 To SIRCADdata.Nspy + 2
                                For i = 0 To SIRCADdata.Nspx + 2
                                    KeiData = New ScadKEIStructure.KeiToriStructure
                                    ' The record index comes from ScadTool.IndNode, and positions
                                    ' are 1-based. For example, IndNode = 3 gives p = 2*13+1 = 27:
                                    ' the flag is at byte 27, X at 28, Y at 32 and Z at 36.
                                    p = (ScadTool.IndNode(i, j, k) - 1) * 13 + 1
                                    FileGet(fno, wflag, p)
                                    KeiData.Flag = wflag
                                    FileGet(fno, X, p + 1)
                                    KeiData.X = X
                                    FileGet(fno, Y, p + 5)
                                    KeiData.Y = Y
                                    FileGet(fno, Z, p + 9)
                                    KeiData.Z = Z

                                    Dat(i, j, k) = KeiData

                                Next i
                            Next j
                        Next k
                        FileClose(fno)

                        '各通の天端上にプロットするため
                        For j = 0 To SIRCADdata.Nspy + 2
                            For i = 0 To SIRCADdata.Nspx + 2
                                ' Padding levels copy X and Y from the adjacent real level and
                                ' move Z 2000 below the lowest level or 2000 above the highest.
                                ' For example, a level-1 Z of 3000 gives a level-0 Z of 1000.
                                Dat(i, j, 0).X = Dat(i, j, 1).X
                                Dat(i, j, 0).Y = Dat(i, j, 1).Y
                                Dat(i, j, 0).Z = Dat(i, j, 1).Z - 2000.0
                                Dat(i, j, SIRCADdata.Nspz + 2).X = Dat(i, j, SIRCADdata.Nspz + 1).X
                                Dat(i, j, SIRCADdata.Nspz + 2).Y = Dat(i, j, SIRCADdata.Nspz + 1).Y
                                Dat(i, j, SIRCADdata.Nspz + 2).Z = Dat(i, j, SIRCADdata.Nspz + 1).Z + 2000.0
                            Next i
                        Next j
                    End If
                    DataIO.ReadOut(tname)
                End If

            Case 1
        End Select
    End Sub

    ''' <summary>
    ''' Flag \ 2 chooses KEIMOVE_1 (0) or KEISMOV (1). Each node record is 72 bytes: 18 Singles
    ''' forming six XYZ triples, stored in the field order XS, XE, YS, YE, ZS, ZE.
    ''' </summary>
    Public Shared Sub AccessKeiMove(ByVal Flag As Integer, ByRef Dat(,,) As ScadKEIStructure.KeiMoveStructure)
        Dim tname As String = ""
        Dim KeiData As ScadKEIStructure.KeiMoveStructure = New ScadKEIStructure.KeiMoveStructure()
        KeiData.Initialize()

        Dim rname As String = ""
        Dim fno As Integer = 0 'ファイル番号
        Dim p As Long                        'レコード番号
        Dim X As Single, Y As Single, Z As Single
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Select Case Flag \ 2
            Case 0
                tname = "KEIMOVE_1"
            Case 1
                tname = "KEISMOV"
        End Select
        Select Case Flag Mod 2
            Case 0
                ' Unlike AccessKeiTori, the Z bound here stops at Nspz+1, because no padding
                ' levels are added.
                ReDim Dat(SIRCADdata.Nspx + 2, SIRCADdata.Nspy + 2, SIRCADdata.Nspz + 1)
                rname = DataIO.ReadIn(tname)
                If rname <> "" Then
                    If Dir(rname) <> "" Then
                        fno = FreeFile()
                        FileOpen(fno, rname, OpenMode.Binary)
                        For k = 1 To SIRCADdata.Nspz + 1
                            For j = 0 To SIRCADdata.Nspy + 2
                                For i = 0 To SIRCADdata.Nspx + 2
                                    KeiData = New ScadKEIStructure.KeiMoveStructure
                                    ' For example, IndNode = 2 gives p = 73. XSX is read at byte
                                    ' 73 and ZEZ at 73+68 = 141.
                                    p = (ScadTool.IndNode(i, j, k) - 1) * 72 + 1
                                    FileGet(fno, X, p + 0)
                                    KeiData.XSX = X
                                    FileGet(fno, Y, p + 4)
                                    KeiData.XSY = Y
                                    FileGet(fno, Z, p + 8)
                                    KeiData.XSZ = Z

                                    FileGet(fno, X, p + 12)
                                    KeiData.XEX = X
                                    FileGet(fno, Y, p + 16)
                                    KeiData.XEY = Y
                                    FileGet(fno, Z, p + 20)
                                    KeiData.XEZ = Z

                                    FileGet(fno, X, p + 24)
                                    KeiData.YSX = X
                                    FileGet(fno, Y, p + 28)
                                    KeiData.YSY = Y
                                    FileGet(fno, Z, p + 32)
                                    KeiData.YSZ = Z

                                    FileGet(fno, X, p + 36)
                                    KeiData.YEX = X
                                    FileGet(fno, Y, p + 40)
                                    KeiData.YEY = Y
                                    FileGet(fno, Z, p + 44)
                                    KeiData.YEZ = Z

                                    FileGet(fno, X, p + 48)
                                    KeiData.ZSX = X
                                    FileGet(fno, Y, p + 52)
                                    KeiData.ZSY = Y
                                    FileGet(fno, Z, p + 56)
                                    KeiData.ZSZ = Z

                                    FileGet(fno, X, p + 60)
                                    KeiData.ZEX = X
                                    FileGet(fno, Y, p + 64)
                                    KeiData.ZEY = Y
                                    FileGet(fno, Z, p + 68)
                                    KeiData.ZEZ = Z
                                    Dat(i, j, k) = KeiData

                                Next i
                            Next j
                        Next k
                        FileClose(fno)
                    End If
                    DataIO.ReadOut(tname)

                End If

            Case 1
        End Select
    End Sub

    ''' <summary>
    ''' The defaults are names X1..Xn, Y1..Yn and Z1..Zn, with KEI "10" and Shu 2. They are used
    ''' when the file is missing, and also when any read error occurs. The file lists Z names first,
    ''' one per line, then X names, then Y names, then optional KEI and Shu values.
    ''' </summary>
    Public Shared Sub AccessKEITname(ByVal Flag As Integer, ByRef Dat As ScadKEIStructure.KeiTnameStructure, ByVal Xnum As Integer, ByVal Ynum As Integer, ByVal Znum As Integer)
        Dim tname As String = ""
        Dim fno As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim str As String = ""
        Dim KeiData As ScadKEIStructure.KeiTnameStructure = New ScadKEIStructure.KeiTnameStructure
        KeiData.Initialize()
        For i = 1 To Xnum
            KeiData.X(i) = "X" & Format(i, "0")
        Next i
        For j = 1 To Ynum
            KeiData.Y(j) = "Y" & Format(j, "0")
        Next j
        For k = 1 To Znum
            KeiData.Z(k) = "Z" & Format(k, "0")
        Next k
        KeiData.KEI = "10"
        KeiData.Shu = 2

        Select Case Flag
            Case 0
                tname = DataIO.ReadIn("DW-TNAME")
                If tname <> "" Then
                    If Dir(tname) = "" Then
                        Dat = KeiData

                    Else
                        fno = FreeFile()
                        FileOpen(fno, tname, OpenMode.Input)

                        ' Read errors are suppressed so the remaining lines still run. The
                        ' Err.Number check below then detects any failure.
                        On Error Resume Next
                        For k = 1 To Znum
                            Dat.Z(k) = NoSpc(LineInput(fno))
                            ' ZOrigin keeps the name as read, before CheckKEITname may add a level
                            ' prefix to Z.
                            Dat.ZOrigin(k) = Dat.Z(k)
                        Next k
                        For i = 1 To Xnum
                            Dat.X(i) = NoSpc(LineInput(fno))
                        Next i
                        For j = 1 To Ynum
                            Dat.Y(j) = NoSpc(LineInput(fno))
                        Next j
                        ' The trailing KEI and Shu values are optional. When end of file is
                        ' reached first, the default values are kept.
                        If EOF(fno) = False Then
                            Input(fno, Dat.KEI)
                        Else
                            Dat.KEI = KeiData.KEI
                        End If
                        If EOF(fno) = False Then
                            Input(fno, Dat.Shu)
                        Else
                            Dat.Shu = KeiData.Shu
                        End If
                        If Err.Number <> 0 Then
                            ' After any error, the whole structure is replaced, including names
                            ' that were read successfully.
                            Dat = KeiData   '未設定の場合初期化
                        End If

                        On Error GoTo 0
                        FileClose(fno)
                    End If
                    DataIO.ReadOut("DW-TNAME")
                End If
            Case 1
        End Select
    End Sub

    Public Shared Sub CalcBasicGrid()

        SIRCADdata.BasicGrid.Initialize()
        Dim i As Integer = 1
        Dim j As Integer = 1
        Dim k As Integer = 1

        SIRCADdata.BasicGrid.Xpos(1) = 0#
        For i = 2 To SIRCADdata.Nspx + 1
            SIRCADdata.BasicGrid.Xpos(i) = SIRCADdata.BasicGrid.Xpos(i - 1) + SIRCADdata.KEI002.Xspan(i - 1)
        Next i
        'y
        SIRCADdata.BasicGrid.Ypos(1) = 0#
        For j = 2 To SIRCADdata.Nspy + 1
            SIRCADdata.BasicGrid.Ypos(j) = SIRCADdata.BasicGrid.Ypos(j - 1) + SIRCADdata.KEI002.Yspan(j - 1)
        Next j

        'z
        SIRCADdata.BasicGrid.Zpos(1) = 0#
        For k = 2 To SIRCADdata.Nspz + 1
            SIRCADdata.BasicGrid.Zpos(k) = SIRCADdata.BasicGrid.Zpos(k - 1) + SIRCADdata.KEI002.Zspan(k - 1)
        Next k
        ' For example, Zspan 4000 and 3500 give Zpos 0, 4000 and 7500. With KijyunKAI=2 and
        ' GL=500, GLpos is 4500, and the shifted Zpos become -4500, -500 and 3000.
        SIRCADdata.GLpos = SIRCADdata.BasicGrid.Zpos(SIRCADdata.KijyunKAI) + SIRCADdata.KijyunGL
        For k = 1 To SIRCADdata.Nspz + 1
            SIRCADdata.BasicGrid.Zpos(k) = SIRCADdata.BasicGrid.Zpos(k) - SIRCADdata.GLpos
        Next k

        '1階上の梁上面
        SIRCADdata.Z1level = SIRCADdata.BasicGrid.Zpos(1)
        'スパン範囲
        SIRCADdata.BasicAreaX = SIRCADdata.BasicGrid.Xpos(SIRCADdata.Nspx + 1) - SIRCADdata.BasicGrid.Xpos(1)
        ' The extents run from the first to the last grid line. The shift applied to Z leaves the
        ' Z extent unchanged.
        SIRCADdata.BasicAreaY = SIRCADdata.BasicGrid.Ypos(SIRCADdata.Nspy + 1) - SIRCADdata.BasicGrid.Ypos(1)
        SIRCADdata.BasicAreaZ = SIRCADdata.BasicGrid.Zpos(SIRCADdata.Nspz + 1) - SIRCADdata.BasicGrid.Zpos(1)
    End Sub

    ''' <summary>
    ''' Only real nodes are scanned (indices 1 to N+1 on each axis), so the padded levels offset by
    ''' 2000 do not widen the extents. The running minima and maxima start from whatever values
    ''' SIRCADdata already holds, since they are not set here.
    ''' </summary>
    Public Shared Sub CalcModelSize()
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0

        For k = 1 To SIRCADdata.Nspz + 1
            For i = 1 To SIRCADdata.Nspx + 1
                For j = 1 To SIRCADdata.Nspy + 1
                    If SIRCADdata.ModelMinX > SIRCADdata.Tjiku(i, j, k).X Then
                        SIRCADdata.ModelMinX = SIRCADdata.Tjiku(i, j, k).X
                    End If
                    If SIRCADdata.ModelMaxX < SIRCADdata.Tjiku(i, j, k).X Then
                        SIRCADdata.ModelMaxX = SIRCADdata.Tjiku(i, j, k).X
                    End If
                    If SIRCADdata.ModelMinY > SIRCADdata.Tjiku(i, j, k).Y Then
                        SIRCADdata.ModelMinY = SIRCADdata.Tjiku(i, j, k).Y
                    End If
                    If SIRCADdata.ModelMaxY < SIRCADdata.Tjiku(i, j, k).Y Then
                        SIRCADdata.ModelMaxY = SIRCADdata.Tjiku(i, j, k).Y
                    End If
                    If SIRCADdata.ModelMinZ > SIRCADdata.Tjiku(i, j, k).Z Then
                        SIRCADdata.ModelMinZ = SIRCADdata.Tjiku(i, j, k).Z
                    End If
                    If SIRCADdata.ModelMaxZ < SIRCADdata.Tjiku(i, j, k).Z Then
                        SIRCADdata.ModelMaxZ = SIRCADdata.Tjiku(i, j, k).Z
                    End If
                Next j
            Next i
        Next k

        ' Each extent is the difference between the maximum and minimum found over the scanned
        ' nodes.
        SIRCADdata.ModelAreaX = SIRCADdata.ModelMaxX - SIRCADdata.ModelMinX
        SIRCADdata.ModelAreaY = SIRCADdata.ModelMaxY - SIRCADdata.ModelMinY
        SIRCADdata.ModelAreaZ = SIRCADdata.ModelMaxZ - SIRCADdata.ModelMinZ

    End Sub

    ''' <summary>
    ''' This may prefix Z names with their level number. It also appends index suffixes to every X
    ''' or Y name when any name on that axis comes out empty after NoSpc.
    ''' </summary>
    Private Shared Sub CheckKEITname()
        Dim fLostErr As Boolean = False
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0

        'FL補正あり？ 2014.10.8
        If SIRCADdata.AddFloorNum = 1 Then
            For k = 1 To SIRCADdata.Nspz + 1
                ' For example, a Z name "RF" at level 3 becomes "3.RF".
                SIRCADdata.Tnam.Z(k) = k & "." & NoSpc(SIRCADdata.Tnam.Z(k))
            Next k
        End If

        'X方向
        fLostErr = False
        For i = 1 To SIRCADdata.Nspx + 1
            If NoSpc(SIRCADdata.Tnam.X(i)) = "" Then
                fLostErr = True
                Exit For
            End If
        Next i

        ' If even one X name is empty, all X names get a suffix, so the labels stay consistent.
        ' For example, "A" becomes "A(X1)" and an empty third name becomes "(X3)".
        If fLostErr = True Then
            For i = 1 To SIRCADdata.Nspx + 1
                SIRCADdata.Tnam.X(i) = NoSpc(SIRCADdata.Tnam.X(i)) & "(X" & i & ")"
            Next i
        End If

        'Y方向
        fLostErr = False
        For j = 1 To SIRCADdata.Nspy + 1
            If NoSpc(SIRCADdata.Tnam.Y(j)) = "" Then
                fLostErr = True
                Exit For
            End If
        Next j

        ' The same rule applies to Y: one empty name causes every Y name to get its "(Yj)" suffix.
        If fLostErr = True Then
            For j = 1 To SIRCADdata.Nspy + 1
                SIRCADdata.Tnam.Y(j) = NoSpc(SIRCADdata.Tnam.Y(j)) & "(Y" & j & ")"
            Next j
        End If

    End Sub

End Class
End Namespace
