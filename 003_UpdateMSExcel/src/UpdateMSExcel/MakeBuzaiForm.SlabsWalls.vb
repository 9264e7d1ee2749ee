' Collects geometry, section and concrete-strength data from SIRCAD polygon records for vertical
' braces, RC slabs and RC walls. Each method takes a PolyRec index into
' SIRCADdata.PolygonArrayNew, turns its HaiRec into floor and grid indices, and loads the matching
' placement record into a shared SIRCADdata field such as SLABH, YUKAH, WWH, XWH or WWTH. It then
' loads the section record named by StaFile and fills in Fc from MaterialArray_Conc. Walls are
' also registered in ExcelData dictionaries keyed by floor name and by grid span. Each call
' overwrites these shared SIRCADdata fields, so they hold only the last polygon processed.
Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>
    ''' Works out the start and end points of a vertical brace, and of its second member when the
    ''' brace is doubled. For KEI "R" or "P" it takes vertices 1 and 2 of a solid directly. For
    ''' other KEI values it averages the end-face vertices of the solids. All twelve outputs are
    ''' then shifted by the Revit origin. The sums add onto the values passed in, so callers must
    ''' pass zeroed variables.
    ''' </summary>
    Private Sub GetVBraceHai(ByVal PolyRec As Integer, _
                             ByRef STX As Double, ByRef STY As Double, ByRef STZ As Double, _
                             ByRef ENX As Double, ByRef ENY As Double, ByRef ENZ As Double, _
                             ByRef STX2 As Double, ByRef STY2 As Double, ByRef STZ2 As Double, _
                             ByRef ENX2 As Double, ByRef ENY2 As Double, ByRef ENZ2 As Double, _
                             ByRef NikouzaiFlag As Boolean)
        Dim SolidNum As Integer
        Dim NikouNum As Integer
        Dim KakeNum As Integer
        Dim xyz As Integer
        Dim NodeNum As Integer
        Dim SideFlag As Integer

        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        NodeNum = SolidNum
        KakeNum = 0
        xyz = 0
        SideFlag = 0

        ' SideFlag is the divisor used to average the summed vertices. With KEI "L" and two
        ' solids, 2 × 4 = 8 vertices are summed and divided by 8, which gives their mean. For a
        ' KEI not listed here, SideFlag stays 0 and the Else branch divides by zero, giving NaN or
        ' Infinity in Double arithmetic.
        Select Case SIRCADdata.VBS.KEI
            Case "H", "BH", "M"
                SideFlag = 12
            Case "B"
                SideFlag = 16
            Case "L"
                SideFlag = 8
            Case "2L"
                SideFlag = 16
            Case "2M"
                SideFlag = 24
            Case "C"
                SideFlag = 20
        End Select

        ' Pat "L" or "R" means a single member that uses every solid. Any other pattern splits the
        ' solids into two members. CInt rounds half to even, so SolidNum 6 gives 3 + 3, 5 gives 2
        ' + 3, and 7 gives 4 + 3.
        Select Case SIRCADdata.VBS.Pat
            Case "L", "R"
                NikouzaiFlag = False
                NikouNum = SolidNum
            Case Else
                NikouzaiFlag = True
                NikouNum = CInt(SolidNum / 2)
        End Select

        ' For "R" the second member's endpoints come from solid 2, and for "P" they come from
        ' solid 3. Solid 1 always supplies the first member.
        Dim NikouzaiNokouNo As Integer = 0
        Select Case SIRCADdata.VBS.KEI
            Case "R", "P"
                If SIRCADdata.VBS.KEI = "R" Then
                    NikouzaiNokouNo = 2
                Else
                    NikouzaiNokouNo = 3
                End If
                STX = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).X
                STY = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).Y
                STZ = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).z
                ENX = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).X
                ENY = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).Y
                ENZ = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).z
                ' When the brace is not doubled, STX2..ENZ2 are left as passed in and still
                ' receive the origin offset below.
                If NikouzaiFlag Then
                    STX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(NikouzaiNokouNo).XYZ(1).X
                    STY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(NikouzaiNokouNo).XYZ(1).Y
                    STZ2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(NikouzaiNokouNo).XYZ(1).z
                    ENX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(NikouzaiNokouNo).XYZ(2).X
                    ENY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(NikouzaiNokouNo).XYZ(2).Y
                    ENZ2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(NikouzaiNokouNo).XYZ(2).z
                End If
            ' Vertices 1–4 of each solid are taken as the start face and vertices 5–8 as the end
            ' face. Summing them over solids 1..NikouNum and then dividing gives a centroid for
            ' each face.
            Case Else
                KakeNum = 0
                For KakeNum = 1 To NikouNum
                    For xyz = 1 To 4
                        STX = STX + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).X
                        STY = STY + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).Y
                        STZ = STZ + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).z
                    Next xyz
                    For xyz = 5 To 8
                        ENX = ENX + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).X
                        ENY = ENY + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).Y
                        ENZ = ENZ + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).z
                    Next xyz
                Next KakeNum
                STX = STX / SideFlag
                STY = STY / SideFlag
                STZ = STZ / SideFlag
                ENX = ENX / SideFlag
                ENY = ENY / SideFlag
                ENZ = ENZ / SideFlag
                ' The second member uses the remaining solids, NikouNum+1..SolidNum, and is
                ' averaged with the same SideFlag divisor.
                If NikouzaiFlag Then
                    KakeNum = 0
                    For KakeNum = NikouNum + 1 To NodeNum
                        For xyz = 1 To 4
                            STX2 = STX2 + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).X
                            STY2 = STY2 + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).Y
                            STZ2 = STZ2 + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).z
                        Next xyz
                        For xyz = 5 To 8
                            ENX2 = ENX2 + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).X
                            ENY2 = ENY2 + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).Y
                            ENZ2 = ENZ2 + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(KakeNum).XYZ(xyz).z
                        Next xyz
                    Next KakeNum
                    STX2 = STX2 / SideFlag
                    STY2 = STY2 / SideFlag
                    STZ2 = STZ2 / SideFlag
                    ENX2 = ENX2 / SideFlag
                    ENY2 = ENY2 / SideFlag
                    ENZ2 = ENZ2 / SideFlag
                End If
        End Select
        ' The Revit origin goes through inch2mm before it is added, so the origin is held in the
        ' unit that function converts from. It is added to both members even when only one exists.
        STX = STX + ConvertTool.inch2mm(Commons.RevitOriginX) '原点をオフセットする
        STY = STY + ConvertTool.inch2mm(Commons.RevitOriginY) '原点をオフセットする
        STZ = STZ + ConvertTool.inch2mm(Commons.RevitOriginZ) '原点をオフセットする
        ENX = ENX + ConvertTool.inch2mm(Commons.RevitOriginX) '原点をオフセットする
        ENY = ENY + ConvertTool.inch2mm(Commons.RevitOriginY) '原点をオフセットする
        ENZ = ENZ + ConvertTool.inch2mm(Commons.RevitOriginZ) '原点をオフセットする
        STX2 = STX2 + ConvertTool.inch2mm(Commons.RevitOriginX) '原点をオフセットする
        STY2 = STY2 + ConvertTool.inch2mm(Commons.RevitOriginY) '原点をオフセットする
        STZ2 = STZ2 + ConvertTool.inch2mm(Commons.RevitOriginZ) '原点をオフセットする
        ENX2 = ENX2 + ConvertTool.inch2mm(Commons.RevitOriginX) '原点をオフセットする
        ENY2 = ENY2 + ConvertTool.inch2mm(Commons.RevitOriginY) '原点をオフセットする
        ENZ2 = ENZ2 + ConvertTool.inch2mm(Commons.RevitOriginZ) '原点をオフセットする

    End Sub
    ''' <summary>
    ''' Loads the slab placement for a polygon and checks whether any of its grid points lies inside
    ''' the conversion area. It returns True early when none does, so the section is not loaded.
    ''' Otherwise it loads the section (SLS) and its Fc and returns True. It returns False only when
    ''' StaFile is neither SSSSTA nor VOIDSTA. Several locals read here are not used later in this
    ''' method.
    ''' </summary>
    Private Function MakeRcSlab(ByRef PolyRec As Integer) As Boolean
        Dim Ret As Boolean = False
        Dim LineID As Integer
        Dim SolidNum As Integer
        Dim SakuzuFlag As Long
        Dim HaiFile As String
        Dim HaiRec As Integer
        Dim StaFile As String
        Dim StaRec As Integer
        Dim Buzai1 As Double
        Dim FgoID As Integer
        Dim FgoName As String
        Dim Buzai2 As Double
        Dim SinSx As Double
        Dim SinSy As Double
        Dim SinSz As Double
        Dim SinEx As Double
        Dim SinEy As Double
        Dim SinEz As Double
        Dim TnamZ As String = ""

        LineID = SIRCADdata.PolygonArrayNew(PolyRec).LineID
        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        SakuzuFlag = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag
        HaiFile = SIRCADdata.PolygonArrayNew(PolyRec).HaiFile
        HaiRec = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec
        StaFile = SIRCADdata.PolygonArrayNew(PolyRec).StaFile
        StaRec = SIRCADdata.PolygonArrayNew(PolyRec).StaRec
        Buzai1 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai1
        FgoID = SIRCADdata.PolygonArrayNew(PolyRec).FgoID
        FgoName = SIRCADdata.PolygonArrayNew(PolyRec).FgoName
        Buzai2 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai2
        SinSx = SIRCADdata.PolygonArrayNew(PolyRec).SinSx
        SinSy = SIRCADdata.PolygonArrayNew(PolyRec).SinSy
        SinSz = SIRCADdata.PolygonArrayNew(PolyRec).SinSz
        SinEx = SIRCADdata.PolygonArrayNew(PolyRec).SinEx
        SinEy = SIRCADdata.PolygonArrayNew(PolyRec).SinEy
        SinEz = SIRCADdata.PolygonArrayNew(PolyRec).SinEz

        Dim cns As Integer = 0
        Dim csn As Integer = 0
        Dim hz As Integer = 0
        ' SLABH is reset so that a record from an earlier polygon is not left in place when
        ' HaiFile is not SLABHAI.
        SIRCADdata.SLABH = New ScadHAIStructure.SLABxHAITI
        Dim MaqConc As Boolean = False
        Select Case HaiFile
            Case "SLABHAI" '----- スラブ配置ファイル

                '2015/02/12 360図化対応 start
                'Ubound()ではスラブDB数を取得できないため、下記に修正する
                Dim SlabCsn As Integer = 0
                Dim SlabHz As Integer = 0
                Dim SlabCns As Integer = 0
                Dim hoseisum2 As Integer = 0 'HaiRecに含まれるSLABHAIの補正数
                Dim sum2 As Integer = 0

                ' HaiRec is a 1-based running index over all slabs on all floors, and SLABnum(k)
                ' is the slab count on floor k. For each floor, hoseisum2..sum2 is the range of
                ' running indices that floor covers. Example with SLABnum = {0, 3, 2} and HaiRec
                ' 4: floor 1 covers 1..3, floor 2 covers 4..5, so SlabCsn = 2 and SlabHz = 4 − 4 +
                ' 1 = 1. If no floor matches, both stay 0.
                For SlabCns = 0 To UBound(SIRCADdata.SLABnum)
                    If SIRCADdata.SLABnum(SlabCns) > 0 Then
                        hoseisum2 = sum2 + (1)
                    Else
                        hoseisum2 = sum2
                    End If
                    sum2 = sum2 + SIRCADdata.SLABnum(SlabCns)
                    If hoseisum2 <= HaiRec And HaiRec <= sum2 Then
                        SlabCsn = SlabCns
                        SlabHz = HaiRec - hoseisum2 + 1
                        Exit For
                    End If
                Next

                '2015/02/12 360図化対応 end

                hz = SlabCsn
                SIRCADdata.SLABH = SIRCADdata.SLABhai(hz, SlabHz)
                Dim axx As Integer = 0
                Dim ayy As Integer = 0
                Dim hz2 As Integer = hz
                ' Corners are numbered from 1 to Corner. The loop stops at the first corner whose
                ' grid position is inside the conversion area on this floor.
                For SlabCns = 1 To SIRCADdata.SLABH.Corner
                    axx = SIRCADdata.SLABH.Point(SlabCns).Tx
                    ayy = SIRCADdata.SLABH.Point(SlabCns).Ty
                    If ScadTool.CheckConvertArea(axx, ayy, hz2, SIRCADdata.ConvAllSkeleton) Then
                        MaqConc = True
                    End If
                    If MaqConc Then
                        Exit For
                    End If
                Next SlabCns
                '-------------------------------------------------------
            Case Else
                ' Any HaiFile other than SLABHAI is read as a YUKAHAI floor record. Its grid span
                ' is scanned cell by cell rather than corner by corner.
                Dim axx As Integer, ayy As Integer, hairecZ As Integer
                Dim STX As Integer, STY As Integer, ENX As Integer, ENY As Integer
                '2015/01/22 参照Grid対応
                ScadTool.AIndNode(HaiRec, cns, csn, hz)
                SIRCADdata.YUKAH = SIRCADdata.YUKAhai(cns, csn, hz)
                '================================
                STX = SIRCADdata.YUKAH.STX
                STY = SIRCADdata.YUKAH.STY
                ENX = SIRCADdata.YUKAH.ENX
                ENY = SIRCADdata.YUKAH.ENY
                ' The span may be stored in either direction, so it is swapped to ascending order.
                ' Otherwise the inclusive For loops below would not run at all.
                If STX > ENX Then
                    STX = SIRCADdata.YUKAH.ENX
                    ENX = SIRCADdata.YUKAH.STX
                End If
                If STY > ENY Then
                    STY = SIRCADdata.YUKAH.ENY
                    ENY = SIRCADdata.YUKAH.STY
                End If

                '2015/01/22 参照Grid対応
                hairecZ = hz
                ' Both bounds are inclusive. The inner Exit For leaves only the ayy loop, so the
                ' check after it is needed to leave the axx loop as well.
                For axx = STX To ENX
                    For ayy = STY To ENY
                        If ScadTool.CheckConvertArea(axx, ayy, hairecZ, SIRCADdata.ConvAllSkeleton) Then
                            MaqConc = True
                        End If
                        If MaqConc Then
                            Exit For
                        End If
                    Next ayy
                    If MaqConc Then
                        Exit For
                    End If
                Next axx
                '================================
        End Select

        ' A slab with no point in the conversion area counts as handled (True), not as a failure.
        ' TnamZ is only looked up for slabs that go on to load a section.
        If MaqConc = False Then
            Return True
        Else
            TnamZ = SIRCADdata.Tnam.Z(hz)
        End If


        ' StaFile is passed through NoSpc before the match, so padding spaces in the record do not
        ' prevent it from matching.
        Select Case MyboxLib.NoSpc(StaFile)
            Case "SSSSTA"
                SIRCADdata.SLS = SIRCADdata.SLBsta(StaRec)
            Case "VOIDSTA"

                ' A void section is copied to VOIDS, and only its thickness is carried into
                ' SLS.ATU. The other SLS fields are not reset here and keep whatever they held
                ' before.
                SIRCADdata.VOIDS = SIRCADdata.VOIDsta(StaRec)
                '----- 空隙データを共通化：2006.2.24
                SIRCADdata.SLS.ATU = SIRCADdata.VOIDS.HATU
            Case Else
                Return Ret
        End Select

        ' MaterialArray_Conc is searched from index 1 and the first entry with this PolyRec wins.
        ' If none matches, SLS.FC keeps its earlier value.
        For ic As Integer = 1 To UBound(SIRCADdata.MaterialArray_Conc)
            If SIRCADdata.MaterialArray_Conc(ic).PolyRec = PolyRec Then
                SIRCADdata.SLS.FC = "Fc" & SIRCADdata.MaterialArray_Conc(ic).ConcFC
                Exit For
            End If
        Next ic

        Return True
    End Function

    Private Function CreateRcSlabFamilyInstance(ByVal PolyRec As Integer, ByVal hz As Integer) As Boolean
        Dim Ret As Boolean = False
        Return Ret
    End Function

    Private Sub LoadRcSlabFamilySymbol(ByVal PolyRec As Integer, ByVal hz As Integer, ByVal STA As String)
    End Sub

    ''' <summary>
    ''' Loads a wall's placement record, floor name and grid span. For WWWSTA or OWWSTA sections it
    ''' then stores the section, with direction and Fc, in the ExcelData wall dictionaries. An
    ''' unrecognised HaiFile leaves Kz, LineNo and the span at 0, so the wall is filed under
    ''' Tnam.Z(0) and is not added to the grid map. Several locals read here are not used later in
    ''' this method.
    ''' </summary>
    Private Function MakeRcKabe(ByRef PolyRec As Integer) As Boolean
        Dim Ret As Boolean = False
        Dim LineID As Integer
        Dim SolidNum As Integer
        Dim SakuzuFlag As Long
        Dim HaiFile As String
        Dim HaiRec As Integer
        Dim StaFile As String
        Dim StaRec As Integer
        Dim Buzai1 As Double
        Dim FgoID As Integer
        Dim FgoName As String
        Dim Buzai2 As Double
        Dim SinSx As Double
        Dim SinSy As Double
        Dim SinSz As Double
        Dim SinEx As Double
        Dim SinEy As Double
        Dim SinEz As Double


        Dim Kx As Integer, Ky As Integer, Kz As Integer
        Dim LineNo As Integer
        Dim TnamZ As String = ""

        LineID = SIRCADdata.PolygonArrayNew(PolyRec).LineID
        SolidNum = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
        SakuzuFlag = SIRCADdata.PolygonArrayNew(PolyRec).SakuzuFlag
        HaiFile = SIRCADdata.PolygonArrayNew(PolyRec).HaiFile
        HaiRec = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec
        StaFile = SIRCADdata.PolygonArrayNew(PolyRec).StaFile
        StaRec = SIRCADdata.PolygonArrayNew(PolyRec).StaRec
        Buzai1 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai1
        FgoID = SIRCADdata.PolygonArrayNew(PolyRec).FgoID
        FgoName = SIRCADdata.PolygonArrayNew(PolyRec).FgoName
        Buzai2 = SIRCADdata.PolygonArrayNew(PolyRec).Buzai2
        SinSx = SIRCADdata.PolygonArrayNew(PolyRec).SinSx
        SinSy = SIRCADdata.PolygonArrayNew(PolyRec).SinSy
        SinSz = SIRCADdata.PolygonArrayNew(PolyRec).SinSz
        SinEx = SIRCADdata.PolygonArrayNew(PolyRec).SinEx
        SinEy = SIRCADdata.PolygonArrayNew(PolyRec).SinEy
        SinEz = SIRCADdata.PolygonArrayNew(PolyRec).SinEz


        Kx = 0
        Ky = 0
        Kz = 0
        LineNo = 0


        '--------------------------------------------------
        '----- 壁配置 (WWWHAI,YUKAHAI)
        '----- ファイルタイプ、レコード
        Dim Bmaq As Boolean = False
        Dim Vmaq As Boolean = False
        Dim Otomaq As Boolean = False
        Dim STX As Integer = 0, STY As Integer = 0, ENX As Integer = 0, ENY As Integer = 0
        Dim PartFlag As String
        Dim DX As Double, DY As Double
        Select Case HaiFile
            Case "WWWHAI"
                ' AGhiRec turns HaiRec into grid indices Kx, Ky, floor Kz and line number LineNo.
                ' LineNo later becomes the section's Hoko.
                ScadTool.AGhiRec(HaiRec, Kx, Ky, Kz, LineNo)
                SIRCADdata.WWH = SIRCADdata.WWhai(Kx, Ky, Kz, LineNo)

                PartFlag = SIRCADdata.WWH.PartFlag

                If PartFlag = "B" Then '全体気泡符号の場合
                    If SIRCADdata.WWH.KOSIDE > 0 Or SIRCADdata.WWH.TAREDE > 0 Then '全体壁
                        Bmaq = False
                    ElseIf SIRCADdata.WWH.LSODEDE > 0 Or SIRCADdata.WWH.RSODEDE > 0 Then '全体外壁
                        Bmaq = True
                    End If
                Else
                    Bmaq = True
                End If

                ' The span is put into ascending order, as in the other branches, so that the
                ' grid-name key built below always runs from the lower to the higher index.
                STX = SIRCADdata.WWH.STX
                ENX = SIRCADdata.WWH.ENX
                STY = SIRCADdata.WWH.STY
                ENY = SIRCADdata.WWH.ENY
                If STX > ENX Then
                    STX = SIRCADdata.WWH.ENX
                    ENX = SIRCADdata.WWH.STX
                End If
                If STY > ENY Then
                    STY = SIRCADdata.WWH.ENY
                    ENY = SIRCADdata.WWH.STY
                End If
            Case "XWWHAI"
                Dim XWnoukan As Integer = 0
                Dim XWkakko As Integer = 0
                Dim XWcns As Integer = 0
                Dim XWcsn As Integer = 0
                Dim XWrhz As Integer = 0
                ' This is the same running-index search as for slabs, but it starts at floor 1.
                ' Example with XWnum(1) = 2 and XWnum(2) = 4, HaiRec 5: floor 2 covers 3..6, so Kz
                ' = 2 and XWrhz = 5 − 3 + 1 = 3.
                For XWcns = 1 To UBound(SIRCADdata.XWnum)
                    If SIRCADdata.XWnum(XWcns) > 0 Then
                        XWkakko = XWnoukan + 1
                    Else
                        XWkakko = XWnoukan
                    End If
                    XWnoukan = XWnoukan + SIRCADdata.XWnum(XWcns)
                    If XWkakko <= HaiRec And HaiRec <= XWnoukan Then
                        XWcsn = XWcns
                        XWrhz = HaiRec - XWkakko + 1
                        Exit For
                    End If
                Next XWcns
                Kz = XWcsn
                SIRCADdata.XWH = SIRCADdata.XWhai(Kz, XWrhz)

                If SIRCADdata.XWH.DW = 0 And SIRCADdata.XWH.UW = 0 And SIRCADdata.XWH.RW = 0 And SIRCADdata.XWH.LW = 0 Then '気泡
                    Bmaq = True
                Else
                    Bmaq = False
                End If


                STX = SIRCADdata.XWH.STX
                ENX = SIRCADdata.XWH.ENX
                STY = SIRCADdata.XWH.STY
                ENY = SIRCADdata.XWH.ENY
                If STX > ENX Then
                    STX = SIRCADdata.XWH.ENX
                    ENX = SIRCADdata.XWH.STX
                End If
                If STY > ENY Then
                    STY = SIRCADdata.XWH.ENY
                    ENY = SIRCADdata.XWH.STY
                End If
            Case "YUKAHAI"
                '2015/01/22 参照Grid対応
                '----- Solid　始終　頂点タイプ取得、NS,NNチェック
                Call ScadTool.AIndNode(HaiRec, Kx, Ky, Kz)
                '============================
                DX = SinEx - SinSx
                DY = SinEy - SinSy
                ' Lengths are compared, not signed differences. A wall drawn toward −X (DX −5000,
                ' DY 0) gets LineNo 0, the same as a wall drawn toward +X.
                If Math.Abs(DY) <= Math.Abs(DX) Then
                    LineNo = 0
                Else
                    LineNo = 1
                End If

                ' Here LineNo comes from the centreline direction worked out above, not from the
                ' placement record.
                SIRCADdata.YUKAH = SIRCADdata.YUKAhai(Kx, Ky, Kz)
                STX = SIRCADdata.YUKAH.STX
                ENX = SIRCADdata.YUKAH.ENX
                STY = SIRCADdata.YUKAH.STY
                ENY = SIRCADdata.YUKAH.ENY
                If STX > ENX Then
                    STX = SIRCADdata.YUKAH.ENX
                    ENX = SIRCADdata.YUKAH.STX
                End If
                If STY > ENY Then
                    STY = SIRCADdata.YUKAH.ENY
                    ENY = SIRCADdata.YUKAH.STY
                End If
            Case "WWTHAI"
                '----- Z通り
                ScadTool.AIndNodeTN(HaiFile, HaiRec, Kz, LineNo)
                ' AIndNodeTN gives the floor and line number. The raw HaiRec is used as the second
                ' index into WWThai.
                SIRCADdata.WWTH = SIRCADdata.WWThai(Kz, HaiRec)

                PartFlag = SIRCADdata.WWTH.PartFlag

                If PartFlag = "B" Then '全体気泡符号の場合
                    If SIRCADdata.WWTH.KOSIDE > 0 Or SIRCADdata.WWTH.TAREDE > 0 Then '全体壁
                        Bmaq = False
                    ElseIf SIRCADdata.WWTH.LSODEDE > 0 Or SIRCADdata.WWTH.RSODEDE > 0 Then '全体外壁
                        Bmaq = True
                    End If
                Else
                    Bmaq = True
                End If

                STX = SIRCADdata.WWTH.STX
                ENX = SIRCADdata.WWTH.ENX
                STY = SIRCADdata.WWTH.STY
                ENY = SIRCADdata.WWTH.ENY
                If STX > ENX Then
                    STX = SIRCADdata.WWTH.ENX
                    ENX = SIRCADdata.WWTH.STX
                End If
                If STY > ENY Then
                    STY = SIRCADdata.WWTH.ENY
                    ENY = SIRCADdata.WWTH.STY
                End If
        End Select

        '----- Z通りname
        TnamZ = SIRCADdata.Tnam.Z(Kz)

        '----- WWxstu （壁ist）  WWWSTA 
        Select Case MyboxLib.NoSpc(StaFile)
            ' Hoko is set to this wall's LineNo on the shared WWS before it is stored, so the
            ' stored entry has this wall's direction.
            Case "WWWSTA"
                SIRCADdata.WWS = SIRCADdata.WWWsta(StaRec)
                SIRCADdata.WWS.Hoko = LineNo
                ' MaterialArray_Conc is searched from index 1 and the first entry with this
                ' PolyRec wins. If none matches, Fc keeps its earlier value.
                For ik As Integer = 1 To UBound(SIRCADdata.MaterialArray_Conc)
                    If SIRCADdata.MaterialArray_Conc(ik).PolyRec = PolyRec Then
                        SIRCADdata.WWS.Fc = "Fc" & SIRCADdata.MaterialArray_Conc(ik).ConcFC
                        Exit For
                    End If
                Next ik
                '--- 壁リストを格納　2008.4.11
                If ExcelData.SS3Datas_Wall.ContainsKey(TnamZ) Then
                    ' The list is keyed by floor name and then by FgoName. The first wall stored
                    ' for a name is kept, and later walls with the same floor and name are
                    ' skipped.
                    If ExcelData.SS3Datas_Wall(TnamZ).ContainsKey(FgoName) Then
                    Else
                        ExcelData.SS3Datas_Wall(TnamZ).Add(FgoName, SIRCADdata.WWS)
                    End If
                Else
                    ' A floor that is not in the map yet gets a new inner dictionary that already
                    ' holds this wall.
                    Dim TmpDic As New Dictionary(Of String, ScadSTAStructure.WWxSTA)
                    TmpDic.Add(FgoName, SIRCADdata.WWS)
                    ExcelData.SS3Datas_Wall.Add(TnamZ, TmpDic)
                End If

                'グリッドにも壁を格納する    2016/07/12
                If STX > 0 And ENX < SIRCADdata.Tnam.X.Length And STY > 0 And ENY < SIRCADdata.Tnam.Y.Length Then
                    ' The key has the form "Z-Xstart-Xend-Ystart-Yend" and uses grid names from
                    ' Tnam. The bound check accepts indices 1 to Length − 1 only, so index 0 or an
                    ' index past the end is never used as a key part. The first wall seen on a
                    ' span keeps it.
                    If Not ExcelData.SS3Datas_Wall_Grid.ContainsKey(String.Format("{0}-{1}-{2}-{3}-{4}", TnamZ, SIRCADdata.Tnam.X(STX),
                                                                                  SIRCADdata.Tnam.X(ENX), SIRCADdata.Tnam.Y(STY), SIRCADdata.Tnam.Y(ENY))) Then
                        ExcelData.SS3Datas_Wall_Grid.Add(String.Format("{0}-{1}-{2}-{3}-{4}", TnamZ, SIRCADdata.Tnam.X(STX),
                                                                       SIRCADdata.Tnam.X(ENX), SIRCADdata.Tnam.Y(STY), SIRCADdata.Tnam.Y(ENY)), FgoName)
                    End If
                End If

            ' OWWSTA walls are handled like WWWSTA walls but stored in SS3Datas_BWall. They share
            ' SS3Datas_Wall_Grid, so whichever kind of wall reaches a span first owns it.
            Case "OWWSTA"
                SIRCADdata.BWS = SIRCADdata.BWWsta(StaRec)
                SIRCADdata.BWS.Hoko = LineNo
                For ij As Integer = 1 To UBound(SIRCADdata.MaterialArray_Conc)
                    If SIRCADdata.MaterialArray_Conc(ij).PolyRec = PolyRec Then
                        SIRCADdata.BWS.Fc = "Fc" & SIRCADdata.MaterialArray_Conc(ij).ConcFC
                        Exit For
                    End If
                Next ij
                '--- 壁リストを格納　2008.4.11
                If ExcelData.SS3Datas_BWall.ContainsKey(TnamZ) Then
                    If ExcelData.SS3Datas_BWall(TnamZ).ContainsKey(FgoName) Then
                    Else
                        ExcelData.SS3Datas_BWall(TnamZ).Add(FgoName, SIRCADdata.BWS)
                    End If
                Else
                    Dim BTmpDic As New Dictionary(Of String, ScadSTAStructure.BWxSTA)
                    BTmpDic.Add(FgoName, SIRCADdata.BWS)
                    ExcelData.SS3Datas_BWall.Add(TnamZ, BTmpDic)
                End If

                '同じ場所にあるかを調べる
                If STX > 0 And ENX < SIRCADdata.Tnam.X.Length And STY > 0 And ENY < SIRCADdata.Tnam.Y.Length Then
                    ' Uses the same bounds and key format as for WWWSTA walls.
                    If Not ExcelData.SS3Datas_Wall_Grid.ContainsKey(String.Format("{0}-{1}-{2}-{3}-{4}", TnamZ, SIRCADdata.Tnam.X(STX),
                                                                                   SIRCADdata.Tnam.X(ENX), SIRCADdata.Tnam.Y(STY), SIRCADdata.Tnam.Y(ENY))) Then
                        ExcelData.SS3Datas_Wall_Grid.Add(String.Format("{0}-{1}-{2}-{3}-{4}", TnamZ, SIRCADdata.Tnam.X(STX),
                                                                       SIRCADdata.Tnam.X(ENX), SIRCADdata.Tnam.Y(STY), SIRCADdata.Tnam.Y(ENY)), FgoName)
                    End If
                End If

        End Select

        Return Ret
    End Function

    Private Sub MakeRcKabeKaiko(ByVal PolyRec As Integer, ByVal hz As Integer, ByVal HFlag As Boolean)

    End Sub
    Private Sub CreateRcWallFamilyInstance(ByVal PolyRec As Integer, ByVal hz As Integer, _
                                    ByVal WFlag As Boolean, ByRef HFlag As Boolean)
    End Sub
    Private Sub LoadRcWallFamilySymbol(ByVal PolyRec As Integer, ByVal hz As Integer, ByVal STA As String)
    End Sub

    ''' <summary>
    ''' Returns the PolyRec numbers of every polygon with line ID 2406 that has solids and the given
    ''' placement file and record.
    ''' </summary>
    Private Function GetKaikoPolygonHaiRec(ByVal KabeHaiFile As String, ByVal KabeHaiRec As Integer) As Integer()
        Dim Ret As Integer()
        ' Index 0 is a placeholder that stays 0, and matches are appended from index 1. When
        ' nothing matches, the result is the single-element array {0}. Example: matches at
        ' polygons 5 and 9 give {0, 5, 9}.
        Dim KaikoPoly(0) As Integer
        For PolyRec As Integer = 1 To SIRCADdata.Polygon3DArrayNewNum
            Dim LineID As Integer = SIRCADdata.PolygonArrayNew(PolyRec).LineID
            Dim SolidNum As Integer = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum
            Dim HaiFile As String = SIRCADdata.PolygonArrayNew(PolyRec).HaiFile
            Dim HaiRec As Integer = SIRCADdata.PolygonArrayNew(PolyRec).HaiRec
            ' Polygons without solids are skipped whatever their line ID.
            If SolidNum > 0 Then
                Select Case LineID
                    Case 2406 '通常壁　AlibaseCode　ini
                        If HaiFile = KabeHaiFile And HaiRec = KabeHaiRec Then
                            ' ReDim Preserve grows the array by one for each match, keeping the
                            ' earlier entries, and the new last slot is then filled.
                            ReDim Preserve KaikoPoly(UBound(KaikoPoly) + 1)
                            KaikoPoly(UBound(KaikoPoly)) = PolyRec
                        End If
                End Select
            End If
        Next PolyRec
        Ret = KaikoPoly
        Return Ret
    End Function
End Class
End Namespace
