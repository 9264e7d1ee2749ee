' Rebuilds one record of the shared PolygonArrayNew array as a rectangular box. Depending on
' NanameFlag and the geometry, it may then split the box into stacked eight-point solids,
' returning sizes, an offset, direction flags and a type code through ByRef parameters. CalcPoly
' first copies the record into a local Polyn and re-places its corners from the RCS sizes, rotated
' by RCH.Angle. For flags 1 to 4 it works in a 2D frame built by CalcFigure.CalcUVNMatrix, offsets
' and intersects lines with CalcMove and CalcCross, maps the points back with the inverse matrix
' and classifies the result into ColType. Each path either writes split solids straight into
' PolygonArrayNew and jumps to TESUUJI, or falls through and copies Polyn back over the record.
' RCS, RCH, UpH and UpHPos are read from state outside the method, and the function always returns
' True.
Imports System.Math
Imports UpdateMSExcel.SIRCADdata
Imports UpdateMSExcel.ScadPolyStructure

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PolyRec selects the record that is rewritten, and CB and CT are the bottom and top centres.
    ''' BB and DD are overwritten at entry, so the values passed in are ignored. B2, D2, H2, H3, X2,
    ''' Y2, ColType, CCBx and CCBy are assigned only on some paths; on the others they keep the
    ''' caller's values. The four direction flags are only ever set to True, except on the KakaiFlag
    ''' reject path, which clears them. DPolyRec is read only for ColType 12, 13 and 14.
    ''' </summary>
    Private Function CalcPoly(ByVal PolyRec As Integer, ByVal NanameFlag As Integer, ByVal CBx As Double, ByVal CTx As Double, ByVal CBy As Double, ByVal CTy As Double, ByVal CBz As Double, ByVal CTz As Double, ByRef BB As Double, ByRef DD As Double, ByRef B2 As Double, ByRef D2 As Double, ByRef H2 As Double, ByRef H3 As Double, ByRef X2 As Double, ByRef Y2 As Double, ByRef Uflag As Boolean, ByRef Dflag As Boolean, ByRef Lflag As Boolean, ByRef Rflag As Boolean, ByVal KakaiFlag As Boolean, ByRef ColType As Integer, ByVal DPolyRec As Integer, ByRef CCBx As Double, ByRef CCBy As Double) As Boolean

        ' ML, Q21, r21 and r22 are 1-based indexes into the four bottom corners of solid 1.
        ' Loopnum, i and j are loop counters.
        Dim i, j, ML, Q21, r21, r22, Loopnum As Integer
        ' LL is half a section size. B22 is scratch reused for several lengths, and HH2 is a
        ' segment length on the top edge. A41 and NB41 receive one line crossing, and UD11 and
        ' UD21 are the inputs to the quadratic in the UpHPos branch.
        Dim LL, B22, HH2, A41, NB41, UD11, UD21 As Double
        Dim U1x, U1y, U1z, U2x, U2y, U2z As Double
        Dim UU1x, UU1y, UU1z, UU2x, UU2y, UU2z As Double
        Dim CCBz, CCTx, CCTy, CCTz As Double
        Dim bRet As Boolean = True
        Dim Polyn As ScadPolyStructure.Polygon3DStructure
        ' PointData(1) to (4) hold the chosen bottom and top edge corners in the local frame, and
        ' (5) and (6) hold their midpoints. Index 0 is never used.
        Dim PointData(6) As ScadPolyStructure.Polygon3DPointStructure
        ' DR holds 2D construction points in the local frame, and CR holds the same points mapped
        ' back to world coordinates. UpHx, UpHy and UpHz hold the CR points moved across the
        ' member to the opposite face. Indexes 1 to 11 are used, and these arrays are separate
        ' from the scalar UpH.
        Dim DRx(11), DRy(11), DRz(11), CRx(11), CRy(11), CRz(11), UpHx(11), UpHy(11), UpHz(11) As Double
        Loopnum = 0
        i = 0
        j = 0
        ' These assignments run on every call, so later code always starts from the RCS sizes.
        ' ColType 2, 3 and 4 may afterwards replace one of them with a derived length.
        BB = RCS.Dx
        DD = RCS.Dy
        ' Polyn is a field-by-field copy of the record. The ReDims below give it its own SolidN
        ' and XYZ arrays, so edits to Polyn leave PolygonArrayNew untouched until the write-back
        ' at the end. All arrays are used from index 1; element 0 is allocated but never filled.
        Polyn.LineID = PolygonArrayNew(PolyRec).LineID
        Polyn.SolidNum = PolygonArrayNew(PolyRec).SolidNum
        Polyn.SakuzuFlag = PolygonArrayNew(PolyRec).SakuzuFlag
        Polyn.HaiFile = PolygonArrayNew(PolyRec).HaiFile
        Polyn.HaiRec = PolygonArrayNew(PolyRec).HaiRec
        Polyn.Det3DRec = PolygonArrayNew(PolyRec).Det3DRec
        Polyn.StaFile = PolygonArrayNew(PolyRec).StaFile
        Polyn.StaRec = PolygonArrayNew(PolyRec).StaRec
        Polyn.Buzai1 = PolygonArrayNew(PolyRec).Buzai1
        Polyn.FgoID = PolygonArrayNew(PolyRec).FgoID
        Polyn.FgoName = PolygonArrayNew(PolyRec).FgoName
        Polyn.Buzai2 = PolygonArrayNew(PolyRec).Buzai2
        Polyn.SinSx = PolygonArrayNew(PolyRec).SinSx
        Polyn.SinSy = PolygonArrayNew(PolyRec).SinSy
        Polyn.SinSz = PolygonArrayNew(PolyRec).SinSz
        Polyn.SinEx = PolygonArrayNew(PolyRec).SinEx
        Polyn.SinEy = PolygonArrayNew(PolyRec).SinEy
        Polyn.SinEz = PolygonArrayNew(PolyRec).SinEz
        ReDim Polyn.SolidN(Polyn.SolidNum)
        For i = 1 To Polyn.SolidNum Step 1
            Polyn.SolidN(i).PointNum = PolygonArrayNew(PolyRec).SolidN(i).PointNum
            Polyn.SolidN(i).PointFlag = PolygonArrayNew(PolyRec).SolidN(i).PointFlag
            Polyn.SolidN(i).PointNot = PolygonArrayNew(PolyRec).SolidN(i).PointNot
            ReDim Polyn.SolidN(i).XYZ(Polyn.SolidN(i).PointNum)
            For j = 1 To Polyn.SolidN(i).PointNum Step 1
                Polyn.SolidN(i).XYZ(j).X = PolygonArrayNew(PolyRec).SolidN(i).XYZ(j).X
                Polyn.SolidN(i).XYZ(j).Y = PolygonArrayNew(PolyRec).SolidN(i).XYZ(j).Y
                Polyn.SolidN(i).XYZ(j).Z = PolygonArrayNew(PolyRec).SolidN(i).XYZ(j).Z
            Next j
        Next i
        ML = 0
        Q21 = 0
        r21 = 0
        r22 = 0
        UU1x = 0
        UU1y = 0
        UU1z = 0
        UU2x = 0
        UU2y = 0
        UU2z = 0
        A41 = 0
        NB41 = 0
        U2x = 0
        U2y = 0
        U2z = 0
        U1x = 0
        U1y = 0
        U1z = 0
        LL = 0
        B22 = 0
        CCTx = 0
        CCTy = 0
        CCBz = 0
        CCTz = 0
        '
        For Loopnum = 0 To 10 Step 1
            DRx(Loopnum) = 0
            DRy(Loopnum) = 0
            DRz(Loopnum) = 0
            CRx(Loopnum) = 0
            CRy(Loopnum) = 0
            CRz(Loopnum) = 0
            UpHx(Loopnum) = 0
            UpHy(Loopnum) = 0
            UpHz(Loopnum) = 0
        Next

        ' When KEIJYO is "0" no geometry is changed, and the write-back copies the record's own
        ' values back onto it.
        If RCS.KEIJYO = "0" Then
        Else
            ' Corners 1 to 4 of the bottom rectangle run (−,−), (+,−), (+,+), (−,+) around CB
            ' before rotation by RCH.Angle about CB. Example: CB=(0,0), BB=400, DD=600 and angle 0
            ' give (−200,−300), (200,−300), (200,300), (−200,300).
            Dim XX(4), YY(4) As Double
            XX(1) = CBx - BB / 2
            YY(1) = CBy - DD / 2
            XX(2) = CBx + BB / 2
            YY(2) = CBy - DD / 2
            XX(3) = CBx + BB / 2
            YY(3) = CBy + DD / 2
            XX(4) = CBx - BB / 2
            YY(4) = CBy + DD / 2
            For Loopnum = 1 To 4 Step 1
                Call CalcFigure.Rotate(CBx, CBy, RCH.Angle, XX(Loopnum), YY(Loopnum))
                ' Only X and Y are written, so each corner keeps the Z it had in the record. Solid
                ' 1 must already hold at least 8 points, because the XYZ array was sized from its
                ' PointNum.
                Polyn.SolidN(1).XYZ(Loopnum).X = XX(Loopnum)
                Polyn.SolidN(1).XYZ(Loopnum).Y = YY(Loopnum)
            Next Loopnum
            ' The top rectangle uses the same layout around CT and is stored as corners 5 to 8, so
            ' corner k+4 is the top partner of bottom corner k. Later code relies on this pairing
            ' when it uses ML+4 and Q21+4.
            XX(1) = CTx - BB / 2
            YY(1) = CTy - DD / 2
            XX(2) = CTx + BB / 2
            YY(2) = CTy - DD / 2
            XX(3) = CTx + BB / 2
            YY(3) = CTy + DD / 2
            XX(4) = CTx - BB / 2
            YY(4) = CTy + DD / 2
            For Loopnum = 1 To 4 Step 1
                Call CalcFigure.Rotate(CTx, CTy, RCH.Angle, XX(Loopnum), YY(Loopnum))
                Polyn.SolidN(1).XYZ(Loopnum + 4).X = XX(Loopnum)
                Polyn.SolidN(1).XYZ(Loopnum + 4).Y = YY(Loopnum)
            Next Loopnum
            ' The split logic runs only when the record holds a single solid. Records with more
            ' solids keep just the re-placed rectangle from above.
            If PolygonArrayNew(PolyRec).SolidNum = 1 Then
                Select Case NanameFlag
                    Case 1, 2, 3, 4
                        ' ML becomes the bottom corner with the smallest X (flag 1), largest X
                        ' (2), smallest Y (3) or largest Y (4). The strict comparisons keep the
                        ' lowest index on ties. LL is half of BB for flags 1 and 2 and half of DD
                        ' for flags 3 and 4.
                        If NanameFlag = 1 Then
                            LL = BB / 2
                            ML = 1
                            For Loopnum = 2 To 4 Step 1
                                If Polyn.SolidN(1).XYZ(ML).X > Polyn.SolidN(1).XYZ(Loopnum).X Then
                                    ML = Loopnum
                                End If
                            Next Loopnum
                        ElseIf NanameFlag = 2 Then
                            LL = BB / 2
                            ML = 1
                            For Loopnum = 2 To 4 Step 1
                                If Polyn.SolidN(1).XYZ(ML).X < Polyn.SolidN(1).XYZ(Loopnum).X Then
                                    ML = Loopnum
                                End If
                            Next Loopnum
                        ElseIf NanameFlag = 3 Then
                            LL = DD / 2
                            ML = 1
                            For Loopnum = 2 To 4 Step 1
                                If Polyn.SolidN(1).XYZ(ML).Y > Polyn.SolidN(1).XYZ(Loopnum).Y Then
                                    ML = Loopnum
                                End If
                            Next Loopnum
                        ElseIf NanameFlag = 4 Then
                            LL = DD / 2
                            ML = 1
                            For Loopnum = 2 To 4 Step 1
                                If Polyn.SolidN(1).XYZ(ML).Y < Polyn.SolidN(1).XYZ(Loopnum).Y Then
                                    ML = Loopnum
                                End If
                            Next Loopnum
                        End If
                        ' U1 is the plan direction from CB to CT with Z dropped. The corner tests
                        ' below compare each edge direction with it.
                        U1x = CTx - CBx
                        U1y = CTy - CBy
                        U1z = 0
                        '
                        Call CalcFigure.TransUnit(U1x, U1y, U1z)
                        ' Each other corner is compared with ML after TransUnit. Q21 takes a
                        ' corner whose direction from ML matches U1 within 0.00001 in every
                        ' component. r21 takes one whose dot product with U1 is below 0.00001 in
                        ' magnitude. If several corners pass a test, the later index wins; if none
                        ' pass, the index stays 0.
                        For Loopnum = 1 To 4 Step 1
                            If Loopnum <> ML Then
                                U2x = Polyn.SolidN(1).XYZ(Loopnum).X - Polyn.SolidN(1).XYZ(ML).X
                                U2y = Polyn.SolidN(1).XYZ(Loopnum).Y - Polyn.SolidN(1).XYZ(ML).Y
                                U2z = 0
                                '
                                Call CalcFigure.TransUnit(U2x, U2y, U2z)
                                If Abs(U2x - U1x) < 0.00001 And Abs(U2y - U1y) < 0.00001 And Abs(U2z - U1z) < 0.00001 Then
                                    Q21 = Loopnum
                                End If
                                '
                                If Abs(U2x * U1x + U2y * U1y + U2z * U1z) < 0.00001 Then
                                    r21 = Loopnum
                                End If
                            End If
                        Next Loopnum
                        ' r22 takes the one corner that is none of ML, Q21 and r21. When both
                        ' tests found a corner, this is the corner diagonal to ML.
                        For Loopnum = 1 To 4 Step 1
                            If Not Loopnum = ML And Not Loopnum = Q21 And Not Loopnum = r21 Then
                                r22 = Loopnum
                            End If
                        Next Loopnum
                        Dim CUOa(4, 4), CUOb(4, 4) As Double
                        ' CUOa is built from the fixed vector (0,0,10000), the member vector CT−CB
                        ' and the origin CB, and CUOb is its inverse. Points enter this frame
                        ' through Observation with CUOa, are worked on in X and Y only, and return
                        ' through CUOb.
                        Call CalcFigure.CalcUVNMatrix(0, 0, 10000, CTx - CBx, CTy - CBy, CTz - CBz, CBx, CBy, CBz, CUOa)
                        Call CalcFigure.InverseMatrix(CUOa, CUOb)
                        '
                        UU1x = Polyn.SolidN(1).XYZ(ML).X
                        UU1y = Polyn.SolidN(1).XYZ(ML).Y
                        UU1z = Polyn.SolidN(1).XYZ(ML).Z
                        UU2x = Polyn.SolidN(1).XYZ(Q21).X
                        UU2y = Polyn.SolidN(1).XYZ(Q21).Y
                        UU2z = Polyn.SolidN(1).XYZ(Q21).Z
                        '
                        Call CalcFigure.Observation(UU1x, UU1y, UU1z, CUOa, PointData(1).X, PointData(1).Y, PointData(1).Z)
                        Call CalcFigure.Observation(UU2x, UU2y, UU2z, CUOa, PointData(2).X, PointData(2).Y, PointData(2).Z)
                        PointData(5).X = (PointData(1).X + PointData(2).X) / 2
                        PointData(5).Y = (PointData(1).Y + PointData(2).Y) / 2
                        PointData(5).Z = (PointData(1).Z + PointData(2).Z) / 2
                        '
                        Call CalcFigure.CalcMove(PointData(5).X, PointData(5).Y, PointData(2).X, PointData(2).Y, PointData(1).X, PointData(1).Y, LL, UU1x, UU1y)
                        Call CalcFigure.CalcMove(PointData(5).X, PointData(5).Y, PointData(1).X, PointData(1).Y, PointData(2).X, PointData(2).Y, LL, UU2x, UU2y)
                        PointData(1).X = UU1x
                        PointData(1).Y = UU1y
                        PointData(2).X = UU2x
                        PointData(2).Y = UU2y
                        ' The same is done for the top partners ML+4 and Q21+4, giving
                        ' PointData(3) and (4) with midpoint PointData(6).
                        UU1x = Polyn.SolidN(1).XYZ(ML + 4).X
                        UU1y = Polyn.SolidN(1).XYZ(ML + 4).Y
                        UU1z = Polyn.SolidN(1).XYZ(ML + 4).Z
                        UU2x = Polyn.SolidN(1).XYZ(Q21 + 4).X
                        UU2y = Polyn.SolidN(1).XYZ(Q21 + 4).Y
                        UU2z = Polyn.SolidN(1).XYZ(Q21 + 4).Z
                        '
                        Call CalcFigure.Observation(UU1x, UU1y, UU1z, CUOa, PointData(3).X, PointData(3).Y, PointData(3).Z)
                        Call CalcFigure.Observation(UU2x, UU2y, UU2z, CUOa, PointData(4).X, PointData(4).Y, PointData(4).Z)
                        PointData(6).X = (PointData(3).X + PointData(4).X) / 2
                        PointData(6).Y = (PointData(3).Y + PointData(4).Y) / 2
                        PointData(6).Z = (PointData(3).Z + PointData(4).Z) / 2
                        '
                        Call CalcFigure.CalcMove(PointData(6).X, PointData(6).Y, PointData(4).X, PointData(4).Y, PointData(3).X, PointData(3).Y, LL, UU1x, UU1y)
                        Call CalcFigure.CalcMove(PointData(6).X, PointData(6).Y, PointData(3).X, PointData(3).Y, PointData(4).X, PointData(4).Y, LL, UU2x, UU2y)
                        PointData(3).X = UU1x
                        PointData(3).Y = UU1y
                        PointData(4).X = UU2x
                        PointData(4).Y = UU2y
                        '
                        UU1x = PointData(1).X
                        UU1y = PointData(1).Y
                        Call CalcFigure.CalcMove(UU1x, UU1y, 0, 0, 1, 0, UpH, DRx(1), DRy(1))
                        UU1x = PointData(2).X
                        UU1y = PointData(2).Y
                        Call CalcFigure.CalcMove(UU1x, UU1y, 0, 0, 1, 0, UpH, DRx(3), DRy(3))
                        UU1x = (PointData(1).X + PointData(2).X) / 2
                        UU1y = (PointData(1).Y + PointData(2).Y) / 2
                        Call CalcFigure.CalcMove(UU1x, UU1y, 0, 0, 1, 0, UpH, DRx(2), DRy(2))
                        '
                        HH2 = 0
                        ' In this branch U2 runs from the top midpoint P6 to DR2, and U1 is U2
                        ' turned a quarter turn, (x,y)→(y,−x). DR4 is P6 moved LL along U1. The
                        ' line through DR4 parallel to U2 then meets the top edge line P3–P4 at
                        ' (A41, NB41).
                        If UpHPos = 0 Then
                            UU2x = PointData(6).X
                            UU2y = PointData(6).Y
                            U2x = DRx(2) - PointData(6).X
                            U2y = DRy(2) - PointData(6).Y
                            U1x = U2y
                            U1y = -U2x
                            Call CalcFigure.CalcMove(UU2x, UU2y, 0, 0, U1x, U1y, LL, DRx(4), DRy(4))
                            UU1x = DRx(4)
                            UU1y = DRy(4)
                            UU2x = UU1x + (DRx(2) - PointData(6).X)
                            UU2y = UU1y + (DRy(2) - PointData(6).Y)
                            Call CalcFigure.CalcCross(UU1x, UU1y, UU2x, UU2y, PointData(3).X, PointData(3).Y, PointData(4).X, PointData(4).Y, A41, NB41)
                            ' HH2 is twice the Y gap between that crossing and P6. DR5 and DR6 lie
                            ' HH2/2 from P6 toward P3 and toward P4, so DR5–DR6 is a segment of
                            ' length HH2 on the top edge. Example: NB41 = 150 with P6.Y = 100
                            ' gives HH2 = 100 and a 50 offset each way.
                            HH2 = Abs(NB41 - PointData(6).Y) * 2
                            Call CalcFigure.CalcMove(PointData(6).X, PointData(6).Y, PointData(6).X, PointData(6).Y, PointData(3).X, PointData(3).Y, HH2 / 2, DRx(5), DRy(5))
                            Call CalcFigure.CalcMove(PointData(6).X, PointData(6).Y, PointData(6).X, PointData(6).Y, PointData(4).X, PointData(4).Y, HH2 / 2, DRx(6), DRy(6))
                            UU1x = DRx(6)
                            UU1y = DRy(6)
                            UU2x = DRx(6) + (DRx(2) - PointData(6).X)
                            UU2y = DRy(6) + (DRy(2) - PointData(6).Y)
                            ' DR7 is where the line through DR6 parallel to U2 meets the line
                            ' P2–DR3. DR8 is DR7 moved 2×LL in the P2→P1 direction.
                            Call CalcFigure.CalcCross(UU1x, UU1y, UU2x, UU2y, PointData(2).X, PointData(2).Y, DRx(3), DRy(3), DRx(7), DRy(7))
                            B22 = LL * 2
                            Call CalcFigure.CalcMove(DRx(7), DRy(7), PointData(2).X, PointData(2).Y, PointData(1).X, PointData(1).Y, B22, DRx(8), DRy(8))
                            UU1x = DRx(5)
                            UU1y = DRy(5)
                            UU2x = UU1x + (DRx(2) - PointData(6).X)
                            UU2y = UU1y + (DRy(2) - PointData(6).Y)
                            ' DR1 is replaced by the crossing of the line through DR5 (parallel to
                            ' U2) with the line P1–DR1. DR9 is where DR6–DR7 meets the line
                            ' through the new DR1 parallel to P1→P2.
                            Call CalcFigure.CalcCross(UU1x, UU1y, UU2x, UU2y, PointData(1).X, PointData(1).Y, DRx(1), DRy(1), A41, NB41)
                            DRx(1) = A41
                            DRy(1) = NB41
                            UU2x = DRx(1) + (PointData(2).X - PointData(1).X)
                            UU2y = DRy(1) + (PointData(2).Y - PointData(1).Y)
                            Call CalcFigure.CalcCross(DRx(6), DRy(6), DRx(7), DRy(7), DRx(1), DRy(1), UU2x, UU2y, DRx(9), DRy(9))
                        Else
                            ' Here HH2 comes from a quadratic in UD11 (the Y gap from P1 to P6)
                            ' and UD21 (the X gap from P1 to P6 less UpH), instead of from a line
                            ' crossing.
                            UD11 = PointData(6).Y - PointData(1).Y
                            UD21 = PointData(6).X - PointData(1).X - UpH

                            Dim AB2, BB2, CB2 As Double
                            AB2 = 0
                            BB2 = 0
                            CB2 = 0
                            ' HH2 solves AB2·h² + BB2·h + CB2 = 0. Example: LL=1, UD21=2 and
                            ' UD11=0 give AB2=−0.75, BB2=0, CB2=4 and discriminant 12. The + root
                            ' is −2.309, so the − root, 2.309, is taken.
                            AB2 = (LL * 2) ^ 2 / (4 * UD21 ^ 2) - 1
                            BB2 = -UD11 * (LL * 2) ^ 2 / UD21 ^ 2
                            CB2 = (UD11 * LL * 2 / UD21) ^ 2 + (LL * 2) ^ 2
                            ' A UD21 or AB2 of zero divides by zero, and a negative discriminant
                            ' makes Sqrt return NaN. NaN < 0 is False, so in that case the first
                            ' result is kept.
                            HH2 = (-BB2 + Sqrt(BB2 ^ 2 - 4 * AB2 * CB2)) / (2 * AB2)
                            If HH2 < 0 Then HH2 = (-BB2 - Sqrt(BB2 ^ 2 - 4 * AB2 * CB2)) / (2 * AB2)
                            Call CalcFigure.CalcMove(PointData(6).X, PointData(6).Y, PointData(6).X, PointData(6).Y, PointData(3).X, PointData(3).Y, HH2 / 2, DRx(5), DRy(5))
                            Call CalcFigure.CalcMove(PointData(6).X, PointData(6).Y, PointData(6).X, PointData(6).Y, PointData(4).X, PointData(4).Y, HH2 / 2, DRx(6), DRy(6))
                            UU1x = DRx(6)
                            UU1y = DRy(6)
                            UU2x = DRx(6) + (DRx(1) - DRx(5))
                            UU2y = DRy(6) + (DRy(1) - DRy(5))
                            ' DR7 here is where the line through DR6, parallel to DR5→DR1, meets
                            ' the horizontal line through DR3. That line is given by DR3 and a
                            ' point 1000 to its left.
                            Call CalcFigure.CalcCross(UU1x, UU1y, UU2x, UU2y, DRx(3), DRy(3), DRx(3) - 1000, DRy(3), DRx(7), DRy(7))
                            B22 = LL * 2
                            ' As in the other branch, DR8 lies 2×LL from DR7 along P2→P1. DR9 is
                            ' where DR6–DR7 meets the line DR1–DR3.
                            Call CalcFigure.CalcMove(DRx(7), DRy(7), PointData(2).X, PointData(2).Y, PointData(1).X, PointData(1).Y, B22, DRx(8), DRy(8))
                            Call CalcFigure.CalcCross(DRx(6), DRy(6), DRx(7), DRy(7), DRx(1), DRy(1), DRx(3), DRy(3), DRx(9), DRy(9))
                        End If
                        ' DR7 is tested against P2 as (same X within 0.00001 and DR7 lower) Or
                        ' (DR7 to the left and same Y), since And binds tighter than Or. When the
                        ' test holds, DR9's X against P2's X picks 12, 13 or 14 for greater, equal
                        ' within 0.00001, or smaller. If DR9's X is NaN, no case matches and
                        ' ColType keeps its incoming value.
                        If KakaiFlag = True Then
                            If Abs(DRx(7) - PointData(2).X) < 0.00001 And DRy(7) - PointData(2).Y < 0 Or DRx(7) - PointData(2).X < 0 And Abs(DRy(7) - PointData(2).Y) < 0.00001 Then
                                If DRx(9) - PointData(2).X > 0 Then
                                    ColType = 12
                                ElseIf Abs(DRx(9) - PointData(2).X) < 0.00001 Then
                                    ColType = 13
                                ElseIf DRx(9) - PointData(2).X < 0 Then
                                    ColType = 14
                                End If
                            Else
                                ' A failed test with KakaiFlag set zeroes every size output and
                                ' clears the flags. The jump skips the write-back, so the record
                                ' keeps its original points and CCBx and CCBy keep the caller's
                                ' values.
                                ColType = 0
                                X2 = 0
                                Y2 = 0
                                B2 = 0
                                D2 = 0
                                H2 = 0
                                H3 = 0
                                Uflag = False
                                Dflag = False
                                Lflag = False
                                Rflag = False
                                GoTo TESUUJI
                            End If
                        Else
                            ' This is the same test and three-way pick as above without the 10
                            ' offset, giving 2, 3 or 4.
                            If Abs(DRx(7) - PointData(2).X) < 0.00001 And DRy(7) - PointData(2).Y < 0 Or DRx(7) - PointData(2).X < 0 And Abs(DRy(7) - PointData(2).Y) < 0.00001 Then
                                If DRx(9) - PointData(2).X > 0 Then
                                    ColType = 2
                                ElseIf Abs(DRx(9) - PointData(2).X) < 0.00001 Then
                                    ColType = 3
                                ElseIf DRx(9) - PointData(2).X < 0 Then
                                    ColType = 4
                                End If
                            Else
                                ' Without KakaiFlag, a failed test gives ColType 1, the
                                ' three-solid split below.
                                ColType = 1
                            End If
                        End If
                        ' DR10 is where DR6–DR7 meets the bottom edge line P1–P2. DR11 is where
                        ' DR1–DR5 (for types 3, 4, 13 and 14) or DR1–DR8 (for all others) meets
                        ' that same line.
                        Call CalcFigure.CalcCross(DRx(6), DRy(6), DRx(7), DRy(7), PointData(1).X, PointData(1).Y, PointData(2).X, PointData(2).Y, DRx(10), DRy(10))
                        Select Case ColType
                            Case 3, 4, 13, 14
                                Call CalcFigure.CalcCross(DRx(1), DRy(1), DRx(5), DRy(5), PointData(1).X, PointData(1).Y, PointData(2).X, PointData(2).Y, DRx(11), DRy(11))
                            Case Else
                                Call CalcFigure.CalcCross(DRx(1), DRy(1), DRx(8), DRy(8), PointData(1).X, PointData(1).Y, PointData(2).X, PointData(2).Y, DRx(11), DRy(11))
                        End Select
                        Call CalcFigure.Observation(PointData(1).X, PointData(1).Y, PointData(1).Z, CUOb, UU1x, UU1y, UU1z)
                        ' All 11 points are mapped back to world coordinates with CUOb. Each is
                        ' given P1's frame Z, so they all share one frame depth.
                        For i = 1 To 11 Step 1
                            Call CalcFigure.Observation(DRx(i), DRy(i), PointData(1).Z, CUOb, CRx(i), CRy(i), CRz(i))
                        Next i
                        ' UU1→UU2 runs from corner ML to corner r21, across the member. Each CR
                        ' point is moved that way by B22 (DD for flags 1 and 2, BB for 3 and 4) to
                        ' give its partner on the opposite face.
                        UU1x = Polyn.SolidN(1).XYZ(ML).X
                        UU1y = Polyn.SolidN(1).XYZ(ML).Y
                        UU1z = Polyn.SolidN(1).XYZ(ML).Z
                        '
                        UU2x = Polyn.SolidN(1).XYZ(r21).X
                        UU2y = Polyn.SolidN(1).XYZ(r21).Y
                        UU2z = Polyn.SolidN(1).XYZ(r21).Z
                        '
                        If NanameFlag = 1 Or NanameFlag = 2 Then
                            B22 = DD
                        Else
                            B22 = BB
                        End If
                        '
                        For i = 1 To 11 Step 1
                            Call CalcFigure.CalcMove3D(CRx(i), CRy(i), CRz(i), UU1x, UU1y, UU1z, UU2x, UU2y, UU2z, B22, UpHx(i), UpHy(i), UpHz(i))
                        Next i
                        ' ColType 1 replaces the record with three eight-point solids stacked so
                        ' that the last four points of each solid equal the first four of the
                        ' next. Solid 1 starts at the original bottom corners in the order ML,
                        ' Q21, r22, r21. Solid 2 starts at CR8, CR7 and their partners, and solid
                        ' 3 at CR1, CR9 and theirs. Solid 3 ends at CR5, CR6 and their partners.
                        ' PointFlag and PointNot come from the original solid 1.
                        If ColType = 1 Then
                            PolygonArrayNew(PolyRec).SolidNum = 3
                            ReDim PolygonArrayNew(PolyRec).SolidN(3)
                            PolygonArrayNew(PolyRec).SolidN(1).PointFlag = Polyn.SolidN(1).PointFlag
                            PolygonArrayNew(PolyRec).SolidN(1).PointNum = 8
                            PolygonArrayNew(PolyRec).SolidN(1).PointNot = Polyn.SolidN(1).PointNot
                            ReDim PolygonArrayNew(PolyRec).SolidN(1).XYZ(8)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).X = Polyn.SolidN(1).XYZ(ML).X
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).Y = Polyn.SolidN(1).XYZ(ML).Y
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).Z = Polyn.SolidN(1).XYZ(ML).Z
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).X = Polyn.SolidN(1).XYZ(Q21).X
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).Y = Polyn.SolidN(1).XYZ(Q21).Y
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).Z = Polyn.SolidN(1).XYZ(Q21).Z
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).X = Polyn.SolidN(1).XYZ(r22).X
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).Y = Polyn.SolidN(1).XYZ(r22).Y
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).Z = Polyn.SolidN(1).XYZ(r22).Z
                            '
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).X = Polyn.SolidN(1).XYZ(r21).X
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).Y = Polyn.SolidN(1).XYZ(r21).Y
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).Z = Polyn.SolidN(1).XYZ(r21).Z
                            '
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(5).X = CRx(8)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(5).Y = CRy(8)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(5).Z = CRz(8)
                            '
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(6).X = CRx(7)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(6).Y = CRy(7)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(6).Z = CRz(7)
                            '
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(7).X = UpHx(7)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(7).Y = UpHy(7)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(7).Z = UpHz(7)
                            '
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(8).X = UpHx(8)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(8).Y = UpHy(8)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(8).Z = UpHz(8)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).PointFlag = Polyn.SolidN(1).PointFlag
                            PolygonArrayNew(PolyRec).SolidN(2).PointNum = 8
                            PolygonArrayNew(PolyRec).SolidN(2).PointNot = Polyn.SolidN(1).PointNot
                            ReDim PolygonArrayNew(PolyRec).SolidN(2).XYZ(8)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(1).X = CRx(8)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(1).Y = CRy(8)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(1).Z = CRz(8)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(2).X = CRx(7)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(2).Y = CRy(7)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(2).Z = CRz(7)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).X = UpHx(7)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).Y = UpHy(7)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).Z = UpHz(7)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).X = UpHx(8)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).Y = UpHy(8)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).Z = UpHz(8)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(5).X = CRx(1)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(5).Y = CRy(1)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(5).Z = CRz(1)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(6).X = CRx(9)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(6).Y = CRy(9)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(6).Z = CRz(9)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(7).X = UpHx(9)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(7).Y = UpHy(9)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(7).Z = UpHz(9)
                            '
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(8).X = UpHx(1)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(8).Y = UpHy(1)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(8).Z = UpHz(1)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).PointFlag = Polyn.SolidN(1).PointFlag
                            PolygonArrayNew(PolyRec).SolidN(3).PointNum = 8
                            PolygonArrayNew(PolyRec).SolidN(3).PointNot = Polyn.SolidN(1).PointNot
                            ReDim PolygonArrayNew(PolyRec).SolidN(3).XYZ(8)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(1).X = CRx(1)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(1).Y = CRy(1)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(1).Z = CRz(1)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(2).X = CRx(9)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(2).Y = CRy(9)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(2).Z = CRz(9)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).X = UpHx(9)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).Y = UpHy(9)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).Z = UpHz(9)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).X = UpHx(1)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).Y = UpHy(1)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).Z = UpHz(1)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(5).X = CRx(5)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(5).Y = CRy(5)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(5).Z = CRz(5)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(6).X = CRx(6)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(6).Y = CRy(6)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(6).Z = CRz(6)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(7).X = UpHx(6)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(7).Y = UpHy(6)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(7).Z = UpHz(6)
                            '
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(8).X = UpHx(5)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(8).Y = UpHy(5)
                            PolygonArrayNew(PolyRec).SolidN(3).XYZ(8).Z = UpHz(5)
                            '
                            CCBx = 0
                            CCBy = 0
                            CCBz = 0
                            For Loopnum = 1 To 4 Step 1
                                CCBx = CCBx + PolygonArrayNew(PolyRec).SolidN(3).XYZ(Loopnum).X
                                CCBy = CCBy + PolygonArrayNew(PolyRec).SolidN(3).XYZ(Loopnum).Y
                                CCBz = CCBz + PolygonArrayNew(PolyRec).SolidN(3).XYZ(Loopnum).Z
                            Next Loopnum
                            CCBx = CCBx / 4
                            CCBy = CCBy / 4
                            CCBz = CCBz / 4
                            CCTx = 0
                            CCTy = 0
                            CCTz = 0
                            For Loopnum = 5 To 8 Step 1
                                CCTx = CCTx + PolygonArrayNew(PolyRec).SolidN(3).XYZ(Loopnum).X
                                CCTy = CCTy + PolygonArrayNew(PolyRec).SolidN(3).XYZ(Loopnum).Y
                                CCTz = CCTz + PolygonArrayNew(PolyRec).SolidN(3).XYZ(Loopnum).Z
                            Next Loopnum
                            CCTx = CCTx / 4
                            CCTy = CCTy / 4
                            CCTz = CCTz / 4
                            ' X2 and Y2 are the plan offset from CCB to CCT. An |X2| below 0.00001
                            ' counts as zero, giving Uflag when Y2 ≥ 0 and Dflag otherwise; any
                            ' other X2 gives Rflag or Lflag by its sign. Example: offset (3,−2)
                            ' sets Rflag and returns X2=3, Y2=2.
                            X2 = CCTx - CCBx
                            Y2 = CCTy - CCBy
                            If Abs(X2) < 0.00001 Then
                                If Y2 >= 0 Then
                                    Uflag = True
                                Else
                                    Dflag = True
                                End If
                            Else
                                If X2 >= 0 Then
                                    Rflag = True
                                Else
                                    Lflag = True
                                End If
                            End If
                            X2 = Abs(X2)
                            Y2 = Abs(Y2)
                            '
                            B22 = Sqrt((DRx(5) - DRx(6)) ^ 2 + (DRy(5) - DRy(6)) ^ 2)
                            If NanameFlag = 1 Or NanameFlag = 2 Then
                                B2 = B22
                                D2 = DD
                            Else
                                B2 = BB
                                D2 = B22
                            End If
                            ' H2 is the frame distance from P2 to DR7, and H3 is the distance from
                            ' DR1 to DR8.
                            B22 = Sqrt((DRx(7) - PointData(2).X) ^ 2 + (DRy(7) - PointData(2).Y) ^ 2)
                            H2 = B22
                            B22 = Sqrt((DRx(1) - DRx(8)) ^ 2 + (DRy(1) - DRy(8)) ^ 2)
                            H3 = B22
                            ' The jump skips the write-back, which would otherwise overwrite the
                            ' three solids with Polyn's single rectangle.
                            GoTo TESUUJI
                        ElseIf ColType = 2 Then
                            ' ColType 2 does not split the record; the write-back stores the
                            ' rectangle. CCB is the mean of CR10, CR11 and their opposite-face
                            ' partners, and CCT is the mean of CR5, CR6 and theirs.
                            CCBx = 0
                            CCBy = 0
                            CCBz = 0
                            CCBx = CCBx + CRx(10)
                            CCBy = CCBy + CRy(10)
                            CCBz = CCBz + CRz(10)
                            '
                            CCBx = CCBx + CRx(11)
                            CCBy = CCBy + CRy(11)
                            CCBz = CCBz + CRz(11)
                            '
                            CCBx = CCBx + UpHx(10)
                            CCBy = CCBy + UpHy(10)
                            CCBz = CCBz + UpHz(10)
                            '
                            CCBx = CCBx + UpHx(11)
                            CCBy = CCBy + UpHy(11)
                            CCBz = CCBz + UpHz(11)
                            CCBx = CCBx / 4
                            CCBy = CCBy / 4
                            CCBz = CCBz / 4
                            '
                            CCTx = 0
                            CCTy = 0
                            CCTz = 0
                            CCTx = CCTx + CRx(5)
                            CCTy = CCTy + CRy(5)
                            CCTz = CCTz + CRz(5)
                            '
                            CCTx = CCTx + CRx(6)
                            CCTy = CCTy + CRy(6)
                            CCTz = CCTz + CRz(6)
                            '
                            CCTx = CCTx + UpHx(6)
                            CCTy = CCTy + UpHy(6)
                            CCTz = CCTz + UpHz(6)
                            '
                            CCTx = CCTx + UpHx(5)
                            CCTy = CCTy + UpHy(5)
                            CCTz = CCTz + UpHz(5)
                            CCTx = CCTx / 4
                            CCTy = CCTy / 4
                            CCTz = CCTz / 4
                            X2 = CCTx - CCBx
                            Y2 = CCTy - CCBy
                            If Abs(X2) < 0.00001 Then
                                If Y2 >= 0 Then
                                    Uflag = True
                                Else
                                    Dflag = True
                                End If
                            Else
                                If X2 >= 0 Then
                                    Rflag = True
                                Else
                                    Lflag = True
                                End If
                            End If
                            X2 = Abs(X2)
                            Y2 = Abs(Y2)
                            ' B2 and D2 are set from DR5–DR6 while BB and DD still hold the RCS
                            ' values, so the untouched size in B2 or D2 is the RCS one.
                            B22 = Sqrt((DRx(5) - DRx(6)) ^ 2 + (DRy(5) - DRy(6)) ^ 2)
                            If NanameFlag = 1 Or NanameFlag = 2 Then
                                B2 = B22
                                D2 = DD
                            Else
                                B2 = BB
                                D2 = B22
                            End If
                            ' Only after B2 and D2 are set is BB or DD itself replaced by the
                            ' DR10–DR11 length, so the caller receives both values.
                            B22 = Sqrt((DRx(10) - DRx(11)) ^ 2 + (DRy(10) - DRy(11)) ^ 2)
                            If NanameFlag = 1 Or NanameFlag = 2 Then
                                BB = B22
                            Else
                                DD = B22
                            End If
                            ' H3 is the frame distance from DR1 to the bottom corner P1, and H2 is
                            ' zero for this type.
                            B22 = Sqrt((DRx(1) - PointData(1).X) ^ 2 + (DRy(1) - PointData(1).Y) ^ 2)
                            H3 = B22
                            H2 = 0
                        ElseIf ColType = 12 Or ColType = 13 Or ColType = 14 Then
                            ' Types 12 and 13 take the bottom centre from the first four points of
                            ' solid 1 of record DPolyRec, which must hold at least four points.
                            ' Their top centre is the mean of CR10, CR11 and their partners.
                            If ColType = 12 Or ColType = 13 Then
                                CCBx = 0
                                CCBy = 0
                                CCBz = 0
                                For j = 1 To 4 Step 1
                                    CCBx = CCBx + PolygonArrayNew(DPolyRec).SolidN(1).XYZ(j).X
                                    CCBy = CCBy + PolygonArrayNew(DPolyRec).SolidN(1).XYZ(j).Y
                                    CCBz = CCBz + PolygonArrayNew(DPolyRec).SolidN(1).XYZ(j).Z
                                Next j
                                CCBx = CCBx / 4
                                CCBy = CCBy / 4
                                CCBz = CCBz / 4
                                CCTx = 0
                                CCTy = 0
                                CCTz = 0
                                CCTx = CCTx + CRx(10)
                                CCTy = CCTy + CRy(10)
                                CCTz = CCTz + CRz(10)
                                '
                                CCTx = CCTx + CRx(11)
                                CCTy = CCTy + CRy(11)
                                CCTz = CCTz + CRz(11)
                                '
                                CCTx = CCTx + UpHx(10)
                                CCTy = CCTy + UpHy(10)
                                CCTz = CCTz + UpHz(10)
                                '
                                CCTx = CCTx + UpHx(11)
                                CCTy = CCTy + UpHy(11)
                                CCTz = CCTz + UpHz(11)
                                '
                                CCTx = CCTx / 4
                                CCTy = CCTy / 4
                                CCTz = CCTz / 4
                                X2 = CCTx - CCBx
                                Y2 = CCTy - CCBy
                            ElseIf ColType = 14 Then
                                ' Type 14 uses the same top centre but takes its bottom centre
                                ' from CR9, CR1 and their partners.
                                CCTx = 0
                                CCTy = 0
                                CCTz = 0
                                CCTx = CCTx + CRx(10)
                                CCTy = CCTy + CRy(10)
                                CCTz = CCTz + CRz(10)
                                '
                                CCTx = CCTx + CRx(11)
                                CCTy = CCTy + CRy(11)
                                CCTz = CCTz + CRz(11)
                                '
                                CCTx = CCTx + UpHx(10)
                                CCTy = CCTy + UpHy(10)
                                CCTz = CCTz + UpHz(10)
                                '
                                CCTx = CCTx + UpHx(11)
                                CCTy = CCTy + UpHy(11)
                                CCTz = CCTz + UpHz(11)
                                CCTx = CCTx / 4
                                CCTy = CCTy / 4
                                CCTz = CCTz / 4
                                CCBx = 0
                                CCBy = 0
                                CCBz = 0
                                CCBx = CCBx + CRx(9)
                                CCBy = CCBy + CRy(9)
                                CCBz = CCBz + CRz(9)
                                '
                                CCBx = CCBx + CRx(1)
                                CCBy = CCBy + CRy(1)
                                CCBz = CCBz + CRz(1)
                                '
                                CCBx = CCBx + UpHx(9)
                                CCBy = CCBy + UpHy(9)
                                CCBz = CCBz + UpHz(9)
                                '
                                CCBx = CCBx + UpHx(1)
                                CCBy = CCBy + UpHy(1)
                                CCBz = CCBz + UpHz(1)
                                CCBx = CCBx / 4
                                CCBy = CCBy / 4
                                CCBz = CCBz / 4
                                X2 = CCTx - CCBx
                                Y2 = CCTy - CCBy
                            End If
                            ' The direction flags come from the signed offset for all three types.
                            If Abs(X2) < 0.00001 Then
                                If Y2 >= 0 Then
                                    Uflag = True
                                Else
                                    Dflag = True
                                End If
                            Else
                                If X2 >= 0 Then
                                    Rflag = True
                                Else
                                    Lflag = True
                                End If
                            End If
                            '
                            If ColType = 14 Then
                                X2 = Abs(X2)
                                Y2 = Abs(Y2)
                            Else
                                X2 = 0
                                Y2 = 0
                            End If
                            '
                            If ColType = 14 Then
                                B22 = Sqrt((DRx(5) - DRx(6)) ^ 2 + (DRy(5) - DRy(6)) ^ 2)
                                If NanameFlag = 1 Or NanameFlag = 2 Then
                                    B2 = B22
                                    D2 = DD
                                Else
                                    B2 = BB
                                    D2 = B22
                                End If
                                B22 = Sqrt((DRx(1) - DRx(8)) ^ 2 + (DRy(1) - DRy(8)) ^ 2)
                                H3 = B22
                                ' H2 is what remains of DPolyRec's height after subtracting the
                                ' DR1–P1 length and H3. That height is the mean Z of points 5–8
                                ' minus the mean Z of points 1–4 of its solid 1. Example: means
                                ' 3000 and 0, DR1–P1 = 500 and H3 = 800 give H2 = 1700. DPolyRec's
                                ' solid 1 must hold at least eight points here.
                                B22 = Sqrt((DRx(1) - PointData(1).X) ^ 2 + (DRy(1) - PointData(1).Y) ^ 2)
                                CCBz = 0
                                For j = 1 To 4 Step 1
                                    CCBz = CCBz + PolygonArrayNew(DPolyRec).SolidN(1).XYZ(j).Z
                                Next j
                                CCBz = CCBz / 4
                                CCTz = 0
                                For j = 5 To 8 Step 1
                                    CCTz = CCTz + PolygonArrayNew(DPolyRec).SolidN(1).XYZ(j).Z
                                Next j
                                CCTz = CCTz / 4
                                H2 = CCTz - CCBz - B22 - H3
                            ElseIf ColType = 13 Then
                                ' For type 13 the swapped size is the DR1–DR9 length and H3 is
                                ' DR1–DR8.
                                B22 = Sqrt((DRx(1) - DRx(9)) ^ 2 + (DRy(1) - DRy(9)) ^ 2)
                                If NanameFlag = 1 Or NanameFlag = 2 Then
                                    B2 = B22
                                    D2 = DD
                                Else
                                    B2 = BB
                                    D2 = B22
                                End If
                                B22 = Sqrt((DRx(1) - DRx(8)) ^ 2 + (DRy(1) - DRy(8)) ^ 2)
                                H3 = B22
                                H2 = 0
                            ElseIf ColType = 12 Then
                                ' For type 12 the swapped size is the DR10–DR11 length and H3 is
                                ' the DR11–DR8 distance.
                                B22 = Sqrt((DRx(10) - DRx(11)) ^ 2 + (DRy(10) - DRy(11)) ^ 2)
                                If NanameFlag = 1 Or NanameFlag = 2 Then
                                    B2 = B22
                                    D2 = DD
                                Else
                                    B2 = BB
                                    D2 = B22
                                End If
                                B22 = Sqrt((DRx(11) - DRx(8)) ^ 2 + (DRy(11) - DRy(8)) ^ 2)
                                H3 = B22
                                H2 = 0
                            End If
                        ElseIf ColType = 3 Or ColType = 4 Then
                            ' Types 3 and 4 use the same bottom and top centres as ColType 2.
                            CCBx = 0
                            CCBy = 0
                            CCBz = 0
                            CCBx = CCBx + CRx(10)
                            CCBy = CCBy + CRy(10)
                            CCBz = CCBz + CRz(10)
                            '
                            CCBx = CCBx + CRx(11)
                            CCBy = CCBy + CRy(11)
                            CCBz = CCBz + CRz(11)
                            '
                            CCBx = CCBx + UpHx(10)
                            CCBy = CCBy + UpHy(10)
                            CCBz = CCBz + UpHz(10)
                            '
                            CCBx = CCBx + UpHx(11)
                            CCBy = CCBy + UpHy(11)
                            CCBz = CCBz + UpHz(11)
                            '
                            CCBx = CCBx / 4
                            CCBy = CCBy / 4
                            CCBz = CCBz / 4
                            '
                            CCTx = 0
                            CCTy = 0
                            CCTz = 0
                            CCTx = CCTx + CRx(5)
                            CCTy = CCTy + CRy(5)
                            CCTz = CCTz + CRz(5)
                            '
                            CCTx = CCTx + CRx(6)
                            CCTy = CCTy + CRy(6)
                            CCTz = CCTz + CRz(6)
                            '
                            CCTx = CCTx + UpHx(6)
                            CCTy = CCTy + UpHy(6)
                            CCTz = CCTz + UpHz(6)
                            '
                            CCTx = CCTx + UpHx(5)
                            CCTy = CCTy + UpHy(5)
                            CCTz = CCTz + UpHz(5)
                            '
                            CCTx = CCTx / 4
                            CCTy = CCTy / 4
                            CCTz = CCTz / 4
                            '
                            X2 = CCTx - CCBx
                            Y2 = CCTy - CCBy
                            If Abs(X2) < 0.00001 Then
                                If Y2 >= 0 Then
                                    Uflag = True
                                Else
                                    Dflag = True
                                End If
                            Else
                                If X2 >= 0 Then
                                    Rflag = True
                                Else
                                    Lflag = True
                                End If
                            End If
                            X2 = Abs(X2)
                            Y2 = Abs(Y2)
                            ' BB or DD itself becomes the DR5–DR6 length, and B2, D2, H2 and H3
                            ' are zeroed. The write-back then stores the single rectangle.
                            B22 = Sqrt((DRx(5) - DRx(6)) ^ 2 + (DRy(5) - DRy(6)) ^ 2)
                            If NanameFlag = 1 Or NanameFlag = 2 Then
                                BB = B22
                            Else
                                DD = B22
                            End If
                            B2 = 0
                            D2 = 0
                            H2 = 0
                            H3 = 0
                        End If
                    Case 5
                        ' Each bottom corner is moved UpH along world +Z, the direction from
                        ' (0,0,0) to (0,0,1), into CR1 to CR4. This gives a plane UpH above the
                        ' bottom, and H2 reports that height.
                        For Loopnum = 1 To 4 Step 1
                            UU1x = Polyn.SolidN(1).XYZ(Loopnum).X
                            UU1y = Polyn.SolidN(1).XYZ(Loopnum).Y
                            UU1z = Polyn.SolidN(1).XYZ(Loopnum).Z
                            B22 = UpH
                            Call CalcFigure.CalcMove3D(UU1x, UU1y, UU1z, 0, 0, 0, 0, 0, 1, B22, CRx(Loopnum), CRy(Loopnum), CRz(Loopnum))
                        Next Loopnum
                        H2 = UpH
                        '
                        PolygonArrayNew(PolyRec).SolidNum = 2
                        '
                        ReDim PolygonArrayNew(PolyRec).SolidN(2)
                        ' The record becomes two stacked solids. Solid 1 runs from the original
                        ' bottom corners up to CR1–CR4, and solid 2 from CR1–CR4 up to the
                        ' original top corners 5–8.
                        PolygonArrayNew(PolyRec).SolidN(1).PointFlag = Polyn.SolidN(1).PointFlag
                        PolygonArrayNew(PolyRec).SolidN(1).PointNum = 8
                        PolygonArrayNew(PolyRec).SolidN(1).PointNot = Polyn.SolidN(1).PointNot
                        ReDim PolygonArrayNew(PolyRec).SolidN(1).XYZ(8)
                        For Loopnum = 1 To 4 Step 1
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).X = Polyn.SolidN(1).XYZ(Loopnum).X
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).Y = Polyn.SolidN(1).XYZ(Loopnum).Y
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).Z = Polyn.SolidN(1).XYZ(Loopnum).Z
                        Next Loopnum
                        For Loopnum = 5 To 8 Step 1
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).X = CRx(Loopnum - 4)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).Y = CRy(Loopnum - 4)
                            PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).Z = CRz(Loopnum - 4)
                        Next Loopnum
                        '
                        PolygonArrayNew(PolyRec).SolidN(2).PointFlag = Polyn.SolidN(1).PointFlag
                        PolygonArrayNew(PolyRec).SolidN(2).PointNum = 8
                        PolygonArrayNew(PolyRec).SolidN(2).PointNot = Polyn.SolidN(1).PointNot
                        ReDim PolygonArrayNew(PolyRec).SolidN(2).XYZ(8)
                        For Loopnum = 1 To 4 Step 1
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).X = CRx(Loopnum)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).Y = CRy(Loopnum)
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).Z = CRz(Loopnum)
                        Next Loopnum


                        For Loopnum = 5 To 8 Step 1
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).X = Polyn.SolidN(1).XYZ(Loopnum).X
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).Y = Polyn.SolidN(1).XYZ(Loopnum).Y
                            PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).Z = Polyn.SolidN(1).XYZ(Loopnum).Z
                        Next Loopnum
                        ' CCB is the mean of the original bottom corners and CCT the mean of the
                        ' original top corners. Unlike the other paths, X2 and Y2 stay signed and
                        ' no direction flag is set. Example: bottom mean (0,0) and top mean
                        ' (100,−50) return X2=100, Y2=−50.
                        CCBx = 0
                        CCBy = 0
                        CCBz = 0
                        For Loopnum = 1 To 4 Step 1
                            CCBx = CCBx + PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).X
                            CCBy = CCBy + PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).Y
                            CCBz = CCBz + PolygonArrayNew(PolyRec).SolidN(1).XYZ(Loopnum).Z
                        Next Loopnum
                        CCBx = CCBx / 4
                        CCBy = CCBy / 4
                        CCBz = CCBz / 4
                        '
                        CCTx = 0
                        CCTy = 0
                        CCTz = 0
                        For Loopnum = 5 To 8 Step 1
                            CCTx = CCTx + PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).X
                            CCTy = CCTy + PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).Y
                            CCTz = CCTz + PolygonArrayNew(PolyRec).SolidN(2).XYZ(Loopnum).Z
                        Next Loopnum
                        CCTx = CCTx / 4
                        CCTy = CCTy / 4
                        CCTz = CCTz / 4
                        X2 = CCTx - CCBx
                        Y2 = CCTy - CCBy
                        ' With KakaiFlag, ColType is 0 here even though the record has already
                        ' been split into two solids.
                        If KakaiFlag = True Then
                            ColType = 0
                        Else
                            ColType = 5
                        End If
                        ' The jump skips the write-back so the two solids stay in place.
                        GoTo TESUUJI
                    ' Other NanameFlag values leave the re-placed rectangle for the write-back and
                    ' set nothing beyond BB and DD.
                    Case Else
                End Select
            End If
        End If
        ' Every path except the KakaiFlag reject and the two splits above reaches here. It writes Polyn back into
        ' PolygonArrayNew(PolyRec), replacing its SolidNum and all of its point arrays.
        PolygonArrayNew(PolyRec).SolidNum = Polyn.SolidNum
        ReDim PolygonArrayNew(PolyRec).SolidN(Polyn.SolidNum)
        ' Each new XYZ array is sized from Polyn's PointNum, so the record's point counts follow
        ' the copy.
        For i = 1 To Polyn.SolidNum Step 1
            PolygonArrayNew(PolyRec).SolidN(i).PointNum = Polyn.SolidN(i).PointNum
            PolygonArrayNew(PolyRec).SolidN(i).PointFlag = Polyn.SolidN(i).PointFlag
            PolygonArrayNew(PolyRec).SolidN(i).PointNot = Polyn.SolidN(i).PointNot
            ReDim PolygonArrayNew(PolyRec).SolidN(i).XYZ(PolygonArrayNew(PolyRec).SolidN(i).PointNum)
            '
            For j = 1 To PolygonArrayNew(PolyRec).SolidN(i).PointNum Step 1
                PolygonArrayNew(PolyRec).SolidN(i).XYZ(j).X = Polyn.SolidN(i).XYZ(j).X
                PolygonArrayNew(PolyRec).SolidN(i).XYZ(j).Y = Polyn.SolidN(i).XYZ(j).Y
                PolygonArrayNew(PolyRec).SolidN(i).XYZ(j).Z = Polyn.SolidN(i).XYZ(j).Z
            Next j
        Next i
TESUUJI:
        ' bRet is never changed after it is set, so every path returns True.
        CalcPoly = bRet
    End Function

End Class
End Namespace
