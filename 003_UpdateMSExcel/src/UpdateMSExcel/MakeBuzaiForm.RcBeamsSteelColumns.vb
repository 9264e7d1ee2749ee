' Turns single polygon records from PolygonArrayNew into section data for RC cantilever or balcony
' beams and for steel columns, after first checking each record against the conversion area. Each
' function reads the record's locator fields (HaiFile/HaiRec, StaFile/StaRec, FgoName). It
' resolves them to grid indices through lookup helpers or a cumulative-count scan. It returns True
' early, with no output, when CheckConvertArea with ConvAllSkeleton finds no covered grid cell.
' Results go through shared form state rather than return values: the beam routine leaves its
' section in RGS and its kind in BuzaiFlag, while the column routines add SCS to
' SS3Datas_Column_S, keyed by floor name and then member name. Only MakeRcKoHari can return False,
' and only when the section file name is not recognised.
Namespace UpdateMSExcel

    Partial Public Class MakeBuzaiForm
        Inherits System.Windows.Forms.Form

        'RCカットモデル作成関数
        Private Function MakeRcKoHari(ByRef PolyRec As Integer, ByVal StructureFlg As Boolean) As Boolean
            'StructureFlg=True  cantilever
            'StructureFlg=False Balcony

            Dim Kbaseline As Double
            Dim Kengen As Double
            Dim grandtotal As Boolean
            Dim SakuzuFlag As Long
            Dim StartX As Double
            Dim StartY As Double
            Dim StartZ As Double
            Dim EndX As Double
            Dim EndY As Double
            Dim EndZ As Double
            Dim HaiFile As String
            Dim shouY As Integer
            Dim sx As Integer, ex As Integer
            Dim sy As Integer, ey As Integer
            Dim BTypeRec As String
            Dim FillumRec As Integer
            Dim KTypeRec As String
            Dim BTypeX As Integer, BTypeY As Integer, BTypeZ As Integer
            Dim AddKine As Boolean
            Dim flagYokoOcc As Integer
            Dim KoBPat As Integer
            Dim SS As Integer
            Dim YN As Boolean
            Dim LN As Integer

            Dim AryTop As Integer
            Dim SigmaIchi As Double
            Dim SigmaNi As Double
            Dim BBBYN As Integer
            Dim BBBX As Integer
            Dim BBBY As Integer
            Dim LNumber As Integer
            Dim CanNum As Integer
            Dim Ki As Integer
            Dim Fgo As Double
            Dim Tane As Double
            Dim FgoName As String
            Dim SinSx As Double
            Dim SinSy As Double
            Dim SinSz As Double
            Dim SinEx As Double
            Dim SinEy As Double
            Dim SinEz As Double
            Dim ZumenNam As String


            ' Defaults to False so that the Case Else exit on an unrecognised section file reports
            ' failure; every other exit path sets True first.
            MakeRcKoHari = False

            'cantilever荷重のデータを取り出します
            LN = PolygonArrayNew(PolyRec).LineID
            SS = PolygonArrayNew(PolyRec).SolidNum
            SakuzuFlag = PolygonArrayNew(PolyRec).SakuzuFlag
            HaiFile = PolygonArrayNew(PolyRec).HaiFile

            shouY = PolygonArrayNew(PolyRec).HaiRec

            BTypeRec = PolygonArrayNew(PolyRec).StaFile
            FillumRec = PolygonArrayNew(PolyRec).StaRec

            Kbaseline = PolygonArrayNew(PolyRec).Buzai1
            Dim Rkaku As Integer = PolygonArrayNew(PolyRec).FgoID
            FgoName = PolygonArrayNew(PolyRec).FgoName
            Kengen = PolygonArrayNew(PolyRec).Buzai2
            SinSx = PolygonArrayNew(PolyRec).SinSx
            SinSy = PolygonArrayNew(PolyRec).SinSy
            SinSz = PolygonArrayNew(PolyRec).SinSz
            SinEx = PolygonArrayNew(PolyRec).SinEx
            SinEy = PolygonArrayNew(PolyRec).SinEy
            SinEz = PolygonArrayNew(PolyRec).SinEz


            ' Members named B999 or B888 are reported as handled and skipped before any grid
            ' lookup or section loading.
            Select Case FgoName
                Case "B999", "B888"
                    MakeRcKoHari = True
                    Exit Function
            End Select

            ' Reset on each call; in the Case Else branch below BTypeZ stays 0, so that record is
            ' checked and named on Z index 0.
            BTypeX = 0
            BTypeY = 0
            BTypeZ = 0
            flagYokoOcc = 0
            AddKine = False

            grandtotal = False

            ' Seeds the scan range from whatever YUKAH currently holds; it is replaced only when
            ' HaiFile is YUKAHAI or KOBAHAI, so any other HaiFile value is checked against the
            ' range left by an earlier call.
            sx = YUKAH.STX
            sy = YUKAH.STY
            ex = YUKAH.ENX
            ey = YUKAH.ENY

            Select Case HaiFile
                Case "YUKAHAI"
                    '床のときJ、Iの順と決まっているので
                    '大小判定はせず
                    'Ａ軸とＡｌ軸の大小比較し、小さい軸はどちらかを判断する
                    AIndNode(shouY, BTypeX, BTypeY, BTypeZ)
                    ' AIndNode fills BTypeX/Y/Z from layout record shouY. flagYokoOcc is 0 when
                    ' the signed X run is at least the signed Y run, e.g. start (0,0) and end
                    ' (6,2) give 6 >= 2, so 0; otherwise it is 1.
                    SigmaIchi = SinEx - SinSx
                    SigmaNi = SinEy - SinSy
                    If SigmaIchi >= SigmaNi Then
                        flagYokoOcc = 0
                    Else
                        flagYokoOcc = 1
                    End If

                    ' The layout row for those indices supplies the start and end grid indices
                    ' that become the scan rectangle.
                    YUKAH = YUKAhai(BTypeX, BTypeY, BTypeZ)
                    sx = YUKAH.STX
                    sy = YUKAH.STY
                    ex = YUKAH.ENX
                    ey = YUKAH.ENY

                    ' Swapped so the loops below run ascending; a For loop whose start exceeds its
                    ' end runs zero times and would skip the area check. E.g. STX=5, ENX=2 becomes
                    ' sx=2, ex=5.
                    If sx > ex Then
                        sx = YUKAH.ENX
                        ex = YUKAH.STX
                    End If
                    If sy > ey Then
                        sy = YUKAH.ENY
                        ey = YUKAH.STY
                    End If

                Case "KOBAHAI"

                    ' KOBAnum(Ki) holds how many cantilever records belong to floor Ki, and
                    ' records are numbered consecutively across floors. So shouY is mapped to a
                    ' floor (CanNum) and a 1-based position inside that floor (BBBYN).
                    CanNum = 0
                    BBBYN = 0
                    Ki = 0
                    AryTop = 0
                    LNumber = 0
                    ' Worked example: counts 3, 0, 2 and shouY=4 give ranges 1-3, then an empty
                    ' floor, then 4-5, so CanNum=3 and BBBYN=4-4+1=1. If no range holds shouY,
                    ' both stay 0.
                    For Ki = 1 To UBound(KOBAnum)
                        If KOBAnum(Ki) > 0 Then
                            AryTop = LNumber + 1
                        Else
                            ' A floor with no records gets AryTop=LNumber, a one-index range whose
                            ' only index already belonged to the previous floor, so a positive
                            ' shouY never stops on it.
                            AryTop = LNumber
                        End If
                        LNumber = LNumber + KOBAnum(Ki)
                        If AryTop <= shouY And shouY <= LNumber Then
                            CanNum = Ki
                            BBBYN = shouY - AryTop + 1
                            Exit For
                        End If
                    Next
                    ' The floor index is also the Z index for the area check and for the
                    ' drawing-name lookup.
                    BTypeZ = CanNum
                    SigmaIchi = SinEx - SinSx
                    SigmaNi = SinEy - SinSy
                    If SigmaIchi >= SigmaNi Then
                        flagYokoOcc = 0
                    Else
                        flagYokoOcc = 1
                    End If
                    AddKine = True

                    ' Fetches the cantilever layout row by floor and in-floor position; its range
                    ' is then put in ascending order, as in the floor case.
                    KOBAH = KOBAhai(BTypeZ, BBBYN)
                    sx = KOBAH.STX
                    sy = KOBAH.STY
                    ex = KOBAH.ENX
                    ey = KOBAH.ENY

                    If sx > ex Then
                        sx = KOBAH.ENX
                        ex = KOBAH.STX
                    End If
                    If sy > ey Then
                        sy = KOBAH.ENY
                        ey = KOBAH.STY
                    End If
            End Select

            ZumenNam = Tnam.Z(BTypeZ)

            Dim ix As Integer
            Dim iy As Integer
            Dim iz As Integer

            ix = 0
            iy = 0
            iz = BTypeZ ' 梁があるフロア
            ' Stops at the first cell of the rectangle that lies inside the conversion area; one
            ' covered cell is enough for the whole member to be processed.
            For ix = sx To ex
                For iy = sy To ey
                    If CheckConvertArea(ix, iy, iz, ConvAllSkeleton) Then
                        grandtotal = True
                    End If
                    If grandtotal Then Exit For
                Next
                If grandtotal Then Exit For
            Next

            ' No covered cell is reported as success, so the caller moves on without a section
            ' being produced.
            If grandtotal = False Then
                MakeRcKoHari = True
                Exit Function
            End If

            ' Chooses the section table by the record's StaFile name with spaces removed. The
            ' loaded row goes to the shared RGS and its kind tag to BuzaiFlag for use after this
            ' function returns.
            Select Case NoSpc(BTypeRec)
                Case "BBBSTA"
                    RGS = BBBsta(FillumRec)
                    BuzaiFlag = "BBB"
                Case "CBBSTA"
                    RGS = CBBsta(FillumRec)
                    BuzaiFlag = "CBB"
                Case "FBBSTA"
                    RGS = FBBsta(FillumRec)
                    BuzaiFlag = "FBB"
                Case "CFBSTA"
                    RGS = CFBsta(FillumRec)
                    BuzaiFlag = "CFB"
                Case Else
                    ' An unknown section file leaves through the False default.
                    Exit Function
            End Select

            Dim Ci As Integer

            ' Set the same way for every record, whatever flagYokoOcc was computed as above.
            RGS.Hoko = -1 'Y方向フラグ
            RGS.IsBeam = True

            ' The first MaterialArray_Conc entry tied to this PolyRec supplies the concrete
            ' strength, stored with an Fc prefix. If none matches, FC keeps the value loaded from
            ' the section table.
            For Ci = 1 To UBound(MaterialArray_Conc)
                'PolyRecは対応するコンクリート材料へのポインタ
                If MaterialArray_Conc(Ci).PolyRec = PolyRec Then
                    RGS.FC = "Fc" & MaterialArray_Conc(Ci).ConcFC
                    Exit For
                End If
            Next

            MakeRcKoHari = True
        End Function

        'S柱作成関数

        Private Function MakeSHasira(ByRef PolyRec As Integer) As Boolean
            Dim Kbaseline As Double
            Dim Kengen As Double
            Dim grandtotal As Boolean
            Dim SakuzuFlag As Long
            Dim StartX As Double
            Dim StartY As Double
            Dim StartZ As Double
            Dim EndX As Double
            Dim EndY As Double
            Dim EndZ As Double
            Dim Ci As Integer
            Dim LineType As String
            Dim LineNum As Integer
            Dim BKmoku As String
            Dim YokoNum As Integer
            Dim HeigtNum As Integer
            Dim ConcType As Integer
            Dim TekkotsuType As ScadPolyStructure.TekkotsuShape
            Dim X_hai As Integer
            Dim Y_hai As Integer
            Dim Z_hai As Integer

            Dim LN As Integer
            Dim HaiFile As String
            Dim HaiRec As Integer
            Dim SS As Integer
            Dim StaFile As String
            Dim StaRec As Integer
            Dim Buzai As Integer
            Dim FgoName As String
            Dim Fgo As Double
            Dim SinSx As Double
            Dim SinSy As Double
            Dim SinSz As Double
            Dim SinEx As Double
            Dim SinEy As Double
            Dim SinEz As Double
            Dim Tane As Double
            Dim ZumenNam As String


            ' Every path that reaches the end returns True, including the out-of-area skip.
            MakeSHasira = False

            LN = PolygonArrayNew(PolyRec).LineID
            SS = PolygonArrayNew(PolyRec).SolidNum
            SakuzuFlag = PolygonArrayNew(PolyRec).SakuzuFlag
            HaiFile = PolygonArrayNew(PolyRec).HaiFile
            HaiRec = PolygonArrayNew(PolyRec).HaiRec
            StaFile = PolygonArrayNew(PolyRec).StaFile
            StaRec = PolygonArrayNew(PolyRec).StaRec
            Fgo = PolygonArrayNew(PolyRec).Buzai1
            Dim Rkaku As Integer = PolygonArrayNew(PolyRec).FgoID
            FgoName = PolygonArrayNew(PolyRec).FgoName
            Tane = PolygonArrayNew(PolyRec).Buzai2
            SinSx = PolygonArrayNew(PolyRec).SinSx
            SinSy = PolygonArrayNew(PolyRec).SinSy
            SinSz = PolygonArrayNew(PolyRec).SinSz
            SinEx = PolygonArrayNew(PolyRec).SinEx
            SinEy = PolygonArrayNew(PolyRec).SinEy
            SinEz = PolygonArrayNew(PolyRec).SinEz
            TekkotsuType = ScadPolyStructure.TekkotsuShape.NoType

            X_hai = 0
            Y_hai = 0
            Z_hai = 0

            ' AIndToriz resolves the layout record to X/Y/Z grid indices. That triple then selects
            ' the layout and joint rows, and StaRec selects the section row, all held in the
            ' shared SCH, SCJ and SCS.
            AIndToriz(HaiRec, X_hai, Y_hai, Z_hai)
            SCH = SChai(X_hai, Y_hai, Z_hai)
            SCJ = SCjoi(X_hai, Y_hai, Z_hai)
            SCS = SCsta(StaRec)

            grandtotal = False

            ' A column sits on a single grid point, so only one cell is tested, unlike the
            ' rectangle scan for beams.
            If CheckConvertArea(X_hai, Y_hai, Z_hai, ConvAllSkeleton) Then
                grandtotal = True
            End If

            If grandtotal = False Then
                MakeSHasira = True
                Exit Function
            End If

            ' The floor name from the Z index becomes the outer key of the column dictionaries and
            ' is registered through AddFloor_Dictionary_Kai.
            ZumenNam = Tnam.Z(Z_hai)
            AddFloor_Dictionary_Kai(ZumenNam, Z_hai)
            ' Cleared first, so a column with no matching concrete entry ends with an empty FC
            ' rather than the value loaded from the section table.
            SCS.FC = ""

            For Ci = 1 To UBound(MaterialArray_Conc)
                'PolyRecは対応するコンクリート材料へのポインタ
                If MaterialArray_Conc(Ci).PolyRec = PolyRec Then
                    SCS.FC = "Fc" & MaterialArray_Conc(Ci).ConcFC
                    Exit For
                End If
            Next


            ' The steel shape type and the profile name both come from the first tier Dan(1) only;
            ' the profile name combines the X- and Y-direction height, width, web and flange
            ' values with that shape type.
            TekkotsuType = GetSType_Column(SCS.Dan(1).BPAT, SCS.Dan(1).BXKEI, SCS.Dan(1).BYKEI, SCS.Dan(1).BXHH)
            SCS.ProfileName = GetProfileName_Column(SCS.Dan(1).BXHH, SCS.Dan(1).BXBB, SCS.Dan(1).BXTW, SCS.Dan(1).BXTF, SCS.Dan(1).BYHH, SCS.Dan(1).BYBB, SCS.Dan(1).BYTW, SCS.Dan(1).BYTF, TekkotsuType)

            ' Two-level store: floor name, then member name, then section. The first section
            ' registered for a floor/name pair is kept, and later ones with the same pair are
            ' ignored.
            If SS3Datas_Column_S.ContainsKey(ZumenNam) Then
                If SS3Datas_Column_S(ZumenNam).ContainsKey(FgoName) = False Then
                    SS3Datas_Column_S(ZumenNam).Add(FgoName, SCS)
                End If
            Else
                Dim _Dic As New Dictionary(Of String, ScadSTAStructure.SCxSTA)
                _Dic.Add(FgoName, SCS)
                SS3Datas_Column_S.Add(ZumenNam, _Dic)
            End If
            '@20171025 Column追加

            '@20171122
            Dim _namecode As String = String.Format("{0}-{1}-{2}", ZumenNam, Tnam.X(X_hai), Tnam.Y(Y_hai))
            ' The grid key joins the Z, X and Y names from Tnam with hyphens; the first member
            ' name recorded at a grid position is kept and later ones are ignored.
            If SS3Datas_Column_Grid.ContainsKey(_namecode) Then

            Else
                SS3Datas_Column_Grid.Add(_namecode, FgoName)
            End If

            MakeSHasira = True

        End Function


        'SP柱作成関数
        Private Function MakeSpHasira(ByRef PolyRec As Integer) As Boolean


            Dim Kbaseline As Double
            Dim Kengen As Double
            Dim grandtotal As Boolean
            Dim SakuzuFlag As Long
            Dim StartX As Double
            Dim StartY As Double
            Dim StartZ As Double
            Dim EndX As Double
            Dim EndY As Double
            Dim EndZ As Double
            Dim Ci As Integer
            Dim LineType As String
            Dim LineNum As Integer
            Dim BKmoku As String
            Dim YokoNum As Integer
            Dim HeigtNum As Integer
            Dim ConcType As Integer
            Dim TekkotsuType As ScadPolyStructure.TekkotsuShape
            Dim X_GHai As Integer
            Dim Y_GHai As Integer
            Dim N_GHai As Integer
            Dim SS As Integer

            Dim LN As Integer
            Dim HaiFile As String
            Dim HaiRec As Integer
            Dim StaFile As String
            Dim StaRec As Integer
            Dim Buzai As Integer
            Dim FgoName As String
            Dim Fgo As Double
            Dim SinSx As Double
            Dim SinSy As Double
            Dim SinSz As Double
            Dim SinEx As Double
            Dim SinEy As Double
            Dim SinEz As Double
            Dim Tane As Double
            Dim LevelSet As Double
            Dim YukaSet As Double
            Dim SplitNum As Integer
            Dim SplitID As Integer
            Dim KLflag As Boolean
            Dim Kai As Double
            Dim YZansu As Integer
            Dim KTFlag As Boolean
            Dim SetLevel As Double
            Dim ZumenNam As String

            Dim numbx As Integer
            Dim numby As Integer
            Dim numbz As Integer
            Dim findnams As String


            ' As in MakeSHasira, only an exception prevents the True result.
            MakeSpHasira = False

            LN = PolygonArrayNew(PolyRec).LineID
            SS = PolygonArrayNew(PolyRec).SolidNum
            SakuzuFlag = PolygonArrayNew(PolyRec).SakuzuFlag
            HaiFile = PolygonArrayNew(PolyRec).HaiFile
            HaiRec = PolygonArrayNew(PolyRec).HaiRec
            StaFile = PolygonArrayNew(PolyRec).StaFile
            StaRec = PolygonArrayNew(PolyRec).StaRec
            Fgo = PolygonArrayNew(PolyRec).Buzai1
            Dim Rkaku As Integer = PolygonArrayNew(PolyRec).FgoID
            FgoName = PolygonArrayNew(PolyRec).FgoName
            Tane = PolygonArrayNew(PolyRec).Buzai2
            SinSx = PolygonArrayNew(PolyRec).SinSx
            SinSy = PolygonArrayNew(PolyRec).SinSy
            SinSz = PolygonArrayNew(PolyRec).SinSz
            SinEx = PolygonArrayNew(PolyRec).SinEx
            SinEy = PolygonArrayNew(PolyRec).SinEy
            SinEz = PolygonArrayNew(PolyRec).SinEz
            TekkotsuType = ScadPolyStructure.TekkotsuShape.NoType

            X_GHai = 0
            Y_GHai = 0
            N_GHai = 0
            SplitNum = 0
            LevelSet = 0.0
            SplitID = 0
            numby = 0
            ' A KABEGHAI record is resolved by AGhiRec, whose N output is used as the floor index;
            ' any other HaiFile is mapped through the PPnum cumulative counts.
            Select Case NoSpc(HaiFile)
                Case "KABEGHAI"
                    AGhiRec(HaiRec, X_GHai, Y_GHai, N_GHai, SplitNum)
                    SplitID = N_GHai
                    SCS = SPsta(StaRec)

                Case Else
                    numbx = 0
                    numbz = 0
                    Dim znumbc As Integer
                    ' Same cumulative scan as for cantilevers: with PPnum counts 2, 4 and
                    ' HaiRec=5, floor 1 covers 1-2 and floor 2 covers 3-6, giving SplitID=2 and
                    ' numby=5-3+1=3. If nothing matches, both stay 0.
                    For znumbc = 1 To UBound(PPnum)
                        If PPnum(znumbc) > 0 Then
                            numbx = numbz + 1
                        Else
                            numbx = numbz
                        End If
                        numbz = numbz + PPnum(znumbc)
                        If numbx <= HaiRec And HaiRec <= numbz Then
                            SplitID = znumbc
                            numby = HaiRec - numbx + 1
                            Exit For
                        End If
                    Next
                    ' Only the start grid point of the PPhai row gives the column's position.
                    SPH = PPhai(SplitID, numby)
                    SCS = SPsta(StaRec)
                    X_GHai = SPH.STX
                    Y_GHai = SPH.STY
            End Select

            grandtotal = False

            ' SplitID serves as the Z index both for the area check and for the floor name.
            If CheckConvertArea(X_GHai, Y_GHai, SplitID, ConvAllSkeleton) Then
                grandtotal = True
            End If

            If grandtotal = False Then
                MakeSpHasira = True
                Exit Function
            End If

            findnams = Tnam.Z(SplitID)
            ' Cleared so that, without a matching concrete entry, FC ends empty rather than
            ' keeping the section table's value.
            SCS.FC = ""

            For Ci = 1 To UBound(MaterialArray_Conc)
                'PolyRecは対応するコンクリート材料へのポインタ
                If MaterialArray_Conc(Ci).PolyRec = PolyRec Then
                    SCS.FC = "Fc" & MaterialArray_Conc(Ci).ConcFC
                    Exit For
                End If
            Next


            TekkotsuType = GetSType_Column(SCS.Dan(1).BPAT, SCS.Dan(1).BXKEI, SCS.Dan(1).BYKEI, SCS.Dan(1).BXHH)
            SCS.ProfileName = GetProfileName_Column(SCS.Dan(1).BXHH, SCS.Dan(1).BXBB, SCS.Dan(1).BXTW, SCS.Dan(1).BXTF, SCS.Dan(1).BYHH, SCS.Dan(1).BYBB, SCS.Dan(1).BYTW, SCS.Dan(1).BYTF, TekkotsuType)

            ' Stored in the same shared dictionary as in MakeSHasira, with the same first-kept
            ' rule; unlike that function, this one neither registers the floor with
            ' AddFloor_Dictionary_Kai nor adds an entry to SS3Datas_Column_Grid.
            If SS3Datas_Column_S.ContainsKey(findnams) Then
                If SS3Datas_Column_S(findnams).ContainsKey(FgoName) = False Then
                    SS3Datas_Column_S(findnams).Add(FgoName, SCS)
                End If
            Else
                Dim _Dic As New Dictionary(Of String, ScadSTAStructure.SCxSTA)
                _Dic.Add(FgoName, SCS)
                SS3Datas_Column_S.Add(findnams, _Dic)
            End If
            MakeSpHasira = True
        End Function

        Private Sub LoadSHasiraFamilySymbol(PolyRec As Integer, hz As Integer, SS As Integer, NanameFlag As Integer, ByRef RotHosei As Double, SCNum As Integer)
        End Sub

        Private Sub CreateSHasiraFamilyInstance(PolyRec As Integer, hx As Integer, hy As Integer, hz As Integer, SS As Integer, RotHosei As Double, JointType As Integer)
        End Sub

    End Class

End Namespace
