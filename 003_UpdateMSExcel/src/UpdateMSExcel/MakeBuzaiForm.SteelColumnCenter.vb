' Computes, for one polygon record of a steel column, a centre point from vertices 1 to 4 and one
' from vertices 5 to 8 of a group of its solids, plus a rotation angle. GetSHasiraCenterRot reads
' a shape name and an XKEI code from SIRCADdata.SCS.Dan(1). It uses the T fields when SS is 1 and
' the B fields otherwise. The shape decides how many solids form the group, and SS decides whether
' the group starts at the first solid or ends at the last. Each shape then derives its centres in
' its own way, from vertex averages, edge midpoints or extent midpoints. Finally every coordinate
' is shifted by RevitOriginX, RevitOriginY and RevitOriginZ after each passes through
' ConvertTool.inch2mm.
Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>
    ''' Results come back through ByRef: CBx/CBy/CBz are derived from vertices 1 to 4 of the solids,
    ''' CTx/CTy/CTz from vertices 5 to 8, and Rot from SCH.XANGLE. The six centre outputs are reset
    ''' to zero before any summing, so whatever the caller passes in is ignored.
    ''' </summary>
    Private Sub GetSHasiraCenterRot(ByVal PolyRec As Integer, _
                     ByRef CBx As Double, ByRef CTx As Double, _
                     ByRef CBy As Double, ByRef CTy As Double, _
                     ByRef CBz As Double, ByRef CTz As Double, _
                     ByRef Rot As Double, _
                     ByVal SS As Integer)

        Dim Ax As Double = 0
        Dim Ay As Double = 0
        Dim Az As Double = 0
        Dim BX2 As Double = 0
        Dim BY2 As Double = 0
        Dim TX2 As Double = 0
        Dim TY2 As Double = 0
        Dim BZ2 As Double = 0
        Dim TZ2 As Double = 0
        Dim CaBx As Double = 0
        Dim CaBy As Double = 0
        Dim CaBz As Double = 0
        Dim CaTx As Double = 0
        Dim CaTy As Double = 0
        Dim CaTz As Double = 0

        Dim SolidNo As Integer
        ' SolidNo first holds the record's solid count, which is needed to locate the last group
        ' of solids. The group range is fixed before the loops reuse the same variable as their
        ' counter.
        SolidNo = SIRCADdata.PolygonArrayNew(PolyRec).SolidNum

        Dim SIRCADBuzaiName As String = ""
        Dim XKEI As String = ""
        ' Only SS = 1 selects the T fields; any other value, including 0, selects the B fields.
        If SS = 1 Then
            SIRCADBuzaiName = SIRCADdata.SCS.Dan(1).TPat
            XKEI = SIRCADdata.SCS.Dan(1).TXKEI
        Else
            SIRCADBuzaiName = SIRCADdata.SCS.Dan(1).BPAT
            XKEI = SIRCADdata.SCS.Dan(1).BXKEI
        End If

        Dim InitCount As Integer = 0
        Dim InitSolidNo As Integer = 0
        Dim EndSolidNo As Integer
        ' EndSolidNo here is the number of solids in the group and InitCount is that number times
        ' 4, the vertex count that the H and B branches divide by. A name not listed leaves both
        ' at zero. No branch below then matches, so the centres stay zero apart from the origin
        ' shift.
        Select Case SIRCADBuzaiName
            Case "H"
                InitCount = 12
                EndSolidNo = 3
            Case "B"
                InitCount = 16
                EndSolidNo = 4
            Case "T"
                InitCount = 20
                EndSolidNo = 5
            Case "C"
                InitCount = 28
                EndSolidNo = 7
            Case "L"
                InitCount = 20
                EndSolidNo = 5
            Case "LX"
                InitCount = 16
                EndSolidNo = 4
            Case "LY"
                InitCount = 16
                EndSolidNo = 4
            Case "P"
                InitCount = 2
                EndSolidNo = 2
        End Select

        ' With SS = 1 the group is solids 1 to EndSolidNo; otherwise it is the last EndSolidNo
        ' solids of the record. Example: an H group (3 solids) on a record whose SolidNum is 10,
        ' with SS = 2, covers solids (10 - 3) + 1 = 8 through 10.
        If SS = 1 Then
            InitSolidNo = 1
            EndSolidNo = EndSolidNo
        Else
            InitSolidNo = (SolidNo - EndSolidNo) + 1
            EndSolidNo = SolidNo
        End If

        Dim j As Integer = 0
        Dim LX1 As Double = 0
        Dim LX2 As Double = 0
        Dim LX3 As Double = 0
        Dim LX4 As Double = 0
        Dim LY1 As Double = 0
        Dim LY2 As Double = 0
        Dim LY3 As Double = 0
        Dim LY4 As Double = 0
        ' The branches below accumulate sums into these outputs, so they must start at zero.
        CBx = 0
        CBy = 0
        CBz = 0
        CTx = 0
        CTy = 0
        CTz = 0

        ' H and B average all four vertices on each side of every solid in the group. Example: H
        ' has 3 solids × 4 vertices = 12 values per side, matching InitCount 12.
        If SIRCADBuzaiName = "H" Or SIRCADBuzaiName = "B" Then
            For SolidNo = InitSolidNo To EndSolidNo
                For j = 1 To 4
                    CBx = CBx + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    CBy = CBy + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    CBz = CBz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
                For j = 5 To 8
                    CTx = CTx + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    CTy = CTy + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    CTz = CTz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
            Next SolidNo
            CBx = CBx / InitCount
            CBy = CBy / InitCount
            CBz = CBz / InitCount
            CTx = CTx / InitCount
            CTy = CTy / InitCount
            CTz = CTz / InitCount
        ElseIf SIRCADBuzaiName = "P" Then
            ' For P, vertex 1 of each of the two solids feeds the CB sums and vertex 2 feeds the
            ' CT sums. The fixed divisor 2 matches the two solids in the group.
            For SolidNo = InitSolidNo To EndSolidNo
                CBx = CBx + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(1).X
                CBy = CBy + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(1).Y
                CBz = CBz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(1).Z
                CTx = CTx + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(2).X
                CTy = CTy + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(2).Y
                CTz = CTz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(2).Z
            Next SolidNo
            CTx = CTx / 2
            CTy = CTy / 2
            CTz = CTz / 2
            CBx = CBx / 2
            CBy = CBy / 2
            CBz = CBz / 2
        ElseIf SIRCADBuzaiName = "T" Then
            ' T reads only the first three solids of its five-solid group (EndSolidNo - 2). That
            ' gives 3 × 4 = 12 values per side, hence the divisor 12 rather than InitCount 20.
            For SolidNo = InitSolidNo To (EndSolidNo - 2)
                For j = 1 To 4
                    CBx = CBx + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    CBy = CBy + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    CBz = CBz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
                For j = 5 To 8
                    CTx = CTx + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    CTy = CTy + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    CTz = CTz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
            Next SolidNo
            CTx = CTx / 12
            CTy = CTy / 12
            CTz = CTz / 12
            CBx = CBx / 12
            CBy = CBy / 12
            CBz = CBz / 12
        ElseIf SIRCADBuzaiName = "L" Then
            CTx = 0
            CTy = 0
            CTz = 0
            CBx = 0
            CBy = 0
            CBz = 0

            LX1 = 0
            LY1 = 0
            LY2 = 0
            LY3 = 0
            LX2 = 0
            LY2 = 0
            LX3 = 0
            LX4 = 0
            LY3 = 0
            LY4 = 0

            ' For L only Z is averaged here, over the first three solids of the group. X and Y
            ' come from a single edge midpoint below and are copied to both CB and CT, so both
            ' centres share the same plan position.
            For SolidNo = InitSolidNo To (EndSolidNo - 2)

                For j = 1 To 4
                    CBz = CBz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j

                For j = 5 To 8
                    CTz = CTz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
            Next SolidNo

            ' The choice of edge: for XKEI H, BH, HY or SY, SCH.FXLCR = "-" takes the midpoint of
            ' vertices 1 and 2 of solid 1, and any other value takes vertices 3 and 4 of solid 2.
            ' For other XKEI codes, SCH.FYLCR decides with the two edges swapped. These solid
            ' indices are 1 and 2 whatever SS is.
            If XKEI = "H" Or XKEI = "BH" Or XKEI = "HY" Or XKEI = "SY" Then
                If SIRCADdata.SCH.FXLCR = "-" Then
                    LX1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).X
                    LY1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).Y
                    LX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).X
                    LY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).Y
                    Ax = (LX1 + LX2) / 2
                    Ay = (LY1 + LY2) / 2
                    CBx = Ax
                    CTx = Ax
                    CBy = Ay
                    CTy = Ay
                Else
                    LX1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).X
                    LY1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).Y
                    LX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).X
                    LY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).Y
                    Ax = (LX1 + LX2) / 2
                    Ay = (LY1 + LY2) / 2
                    CBx = Ax
                    CTx = Ax
                    CBy = Ay
                    CTy = Ay
                End If
            ElseIf SIRCADdata.SCH.FYLCR = "-" Then
                LX1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).X
                LY1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).Y
                LX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).X
                LY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).Y
                Ax = (LX1 + LX2) / 2
                Ay = (LY1 + LY2) / 2
                CBx = Ax
                CTx = Ax
                CBy = Ay
                CTy = Ay
            Else
                LX1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).X
                LY1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(1).Y
                LX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).X
                LY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(2).Y
                Ax = (LX1 + LX2) / 2
                Ay = (LY1 + LY2) / 2
                CBx = Ax
                CTx = Ax
                CBy = Ay
                CTy = Ay
            End If
            ' The divisor 12 is the 3 solids × 4 vertices summed per side in the loop above.
            CBz = CBz / 12
            CTz = CTz / 12

        ElseIf SIRCADBuzaiName = "LX" Or SIRCADBuzaiName = "LY" Then
            CaBx = 0
            CaBy = 0
            CaBz = 0
            CaTx = 0
            CaTy = 0
            CaTz = 0
            ' Midpoints of the vertex 3 to 4 edge are taken from solids 1, 2 and 3, whatever SS
            ' is. Ax/Ay hold solid 1's X and Y, Az/BZ2 hold solid 2's X and Y, and TZ2/BX2 hold
            ' solid 3's, whatever the Z in their names suggests.
            LX1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).X
            LY1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(3).Y
            LX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).X
            LY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(1).XYZ(4).Y
            LX3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).X
            LY3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(3).Y
            LX4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).X
            LY4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(2).XYZ(4).Y
            BX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).X
            BY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(3).XYZ(3).Y
            TX2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).X
            TY2 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(3).XYZ(4).Y
            Ax = (LX1 + LX2) / 2
            Ay = (LY1 + LY2) / 2
            Az = (LX3 + LX4) / 2
            BZ2 = (LY3 + LY4) / 2
            ' TZ2 must be computed before the next line overwrites BX2, because it reads BX2 while
            ' that still holds solid 3's vertex 3 X.
            TZ2 = (BX2 + TX2) / 2
            BX2 = (BY2 + TY2) / 2
            ' CalcFigure.CalcVertical receives the three midpoints and fills CaBx and CaBy. That
            ' one pair becomes the X and Y of both the CB and the CT centre.
            Call CalcFigure.CalcVertical(TZ2, BX2, Ax, Ay, Az, BZ2, CaBx, CaBy)
            ' Z uses only the first two solids of the group: 2 × 4 = 8 vertices per side, hence
            ' the divisor 8.
            For SolidNo = InitSolidNo To InitSolidNo + 1
                For j = 1 To 4
                    CBz = CBz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
            Next SolidNo
            For SolidNo = InitSolidNo To InitSolidNo + 1
                For j = 5 To 8
                    CTz = CTz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
            Next SolidNo
            CBx = CaBx
            CBy = CaBy
            CBz = CBz / 8
            CTx = CaBx
            CTy = CaBy
            CTz = CTz / 8
        ElseIf SIRCADBuzaiName = "C" Then
            Dim X1 As Double = 0.0
            Dim Y1 As Double = 0.0
            Dim X2 As Double = 0.0
            Dim Y2 As Double = 0.0
            Dim X3 As Double = 0.0
            Dim Y3 As Double = 0.0
            Dim X4 As Double = 0.0
            Dim Y4 As Double = 0.0
            Dim X5 As Double = 0.0
            Dim Y5 As Double = 0.0
            Dim X6 As Double = 0.0
            Dim Y6 As Double = 0.0


            ' For C, X1/Y1 become the largest X and Y among vertices 1 to 4 of all seven solids,
            ' seeded from the first solid's vertex 1. CBz meanwhile sums 7 × 4 = 28 Z values.
            For SolidNo = InitSolidNo To EndSolidNo
                If SolidNo = InitSolidNo Then X1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(1).X
                If SolidNo = InitSolidNo Then Y1 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(1).Y
                For j = 1 To 4
                    X4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    If X1 <= X4 Then
                        X1 = X4
                    End If
                    Y4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    If Y1 <= Y4 Then
                        Y1 = Y4
                    End If
                    CBz = CBz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
            Next SolidNo
            ' X2/Y2 become the smallest X and Y on the same vertices. Seeding them with the
            ' maximum guarantees that any smaller vertex replaces the seed.
            For SolidNo = InitSolidNo To EndSolidNo
                If SolidNo = InitSolidNo Then X2 = X1
                If SolidNo = InitSolidNo Then Y2 = Y1
                For j = 1 To 4
                    X4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    If X2 > X4 Then
                        X2 = X4
                    End If
                    Y4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    If Y2 > Y4 Then
                        Y2 = Y4
                    End If
                Next j
            Next SolidNo
            ' X3/Y3 take the largest X and Y among vertices 5 to 8, with the seed taken from
            ' vertex 1 of the first solid.
            For SolidNo = InitSolidNo To EndSolidNo
                If SolidNo = InitSolidNo Then X3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(1).X
                If SolidNo = InitSolidNo Then Y3 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(1).Y
                For j = 5 To 8
                    X4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    If X3 <= X4 Then
                        X3 = X4
                    End If
                    Y4 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    If Y3 <= Y4 Then
                        Y3 = Y4
                    End If
                    CTz = CTz + SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Z
                Next j
            Next SolidNo
            ' X5/Y5 take the smallest X and Y among vertices 5 to 8, seeded with that maximum.
            For SolidNo = InitSolidNo To EndSolidNo
                If SolidNo = InitSolidNo Then X5 = X3
                If SolidNo = InitSolidNo Then Y5 = Y3
                For j = 5 To 8
                    X6 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).X
                    If X5 > X6 Then
                        X5 = X6
                    End If
                    Y6 = SIRCADdata.PolygonArrayNew(PolyRec).SolidN(SolidNo).XYZ(j).Y
                    If Y5 > Y6 Then
                        Y5 = Y6
                    End If
                Next j
            Next SolidNo
            ' Each centre is the midpoint of its extents. Example: bottom X values spanning 100 to
            ' 300 give CBx = (300 + 100) / 2 = 200.
            LX1 = (X1 + X2) / 2
            LY1 = (Y1 + Y2) / 2
            CBz = CBz / 28
            LX2 = (X3 + X5) / 2
            LY2 = (Y3 + Y5) / 2
            CTz = CTz / 28
            CBx = LX1
            CBy = LY1
            CTx = LX2
            CTy = LY2
        End If

        ' Rot is taken from SCH.XANGLE for every shape and either SS value; it is not derived from
        ' the vertices.
        Rot = SIRCADdata.SCH.XANGLE

        ' The origin shift is applied last to all six outputs, including the zero centres left by
        ' an unlisted shape name.
        CBx = CBx + ConvertTool.inch2mm(RevitOriginX)
        CBy = CBy + ConvertTool.inch2mm(RevitOriginY)
        CBz = CBz + ConvertTool.inch2mm(RevitOriginZ)
        CTx = CTx + ConvertTool.inch2mm(RevitOriginX)
        CTy = CTy + ConvertTool.inch2mm(RevitOriginY)
        CTz = CTz + ConvertTool.inch2mm(RevitOriginZ)


    End Sub

End Class
End Namespace
