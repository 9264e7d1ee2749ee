Namespace UpdateMSExcel
Public Class CalcFigure
    ''' <summary>
    ''' Tolerance for CalcCrossLinePlane's parallel test and for LinePointDist's test of a line
    ''' whose two defining points nearly coincide.
    ''' </summary>
    Private Const EPS As Double = 0.00001
    ''' <summary>
    ''' Tolerance used by CalcCross for its parallel and on-segment tests, by CircleMinMax to treat
    ''' equal start and end angles as a full circle, and by graAngle_2D to treat a vector as having
    ''' zero length.
    ''' </summary>
    Private Const Zgosa As Double = 0.000001

    '------------------------------------------------------------------
    'クラス名    ：CalcFigure
    '機能        ：図形演算
    'メソッドの種類有
    '                       public sub AxisRotate(ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double, ByVal Lx1 As Double, ByVal Ly1 As Double, _
    'ByVal Lz1 As Double, ByVal Lx2 As Double, ByVal Ly2 As Double, ByVal Lz2 As Double, ByVal Deg As Double, ByRef Xx As Double, _
    'ByRef Yy As Double, ByRef Zz As Double)
    '                       public shared Function CalcCircleCircleCrossPoint(ByVal Cx1 As Double, ByVal Cy1 As Double, ByVal Cr1 As Double, _
    'ByVal Rs1 As Double, ByVal Re1 As Double, ByVal Cx2 As Double, ByVal Cy2 As Double, ByVal Cr2 As Double, ByVal Rs2 As Double, _
    'ByVal Re2 As Double, ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Integer
    '                       public shared Function CalcCross(ByVal Lx11 As Double, ByVal Ly11 As Double, ByVal Lx12 As Double, ByVal Ly12 As Double, ByVal Lx21 As Double, _
    'ByVal Ly21 As Double, ByVal Lx22 As Double, ByVal Ly22 As Double, ByRef Xx As Double, ByRef Yy As Double) As Integer
    '                       public shared Function CalcCrossLinePlane(ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Lz1 As Double, ByVal Lx2 As Double, _
    'ByVal Ly2 As Double, ByVal Lz2 As Double, ByVal Ka As Double, ByVal Kb As Double, ByVal Kc As Double, ByVal Kd As Double, _
    'ByRef Xx As Double, ByRef Yy As Double, ByRef Zz As Double) As Integer
    '                       public shared Sub CalcMove(ByVal Px As Double, ByVal Py As Double, ByVal Vx1 As Double, ByVal Vy1 As Double, ByVal Vx2 As Double, _
    'ByVal Vy2 As Double, ByVal Dist As Double, ByRef Xx As Double, ByRef Yy As Double)
    '                       public shared Sub CalcMove3D(ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double, ByVal Vx1 As Double, ByVal Vy1 As Double, _
    'ByVal Vz1 As Double, ByVal Vx2 As Double, ByVal Vy2 As Double, ByVal Vz2 As Double, ByVal Dist As Double, ByRef Xx As Double, _
    'ByRef Yy As Double, ByRef Zz As Double)
    '                       public shared Function CalcThreePointToCenterPoint(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, _
    'ByVal X3 As Double, ByVal Y3 As Double, ByRef Ox As Double, ByRef Oy As Double, ByRef Rr As Double) As Boolean
    '                       public shared Sub CalcVertical(ByVal Px As Double, ByVal Py As Double, ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Lx2 As Double, _
    'ByVal Ly2 As Double, ByRef Xx As Double, ByRef Yy As Double)
    '                       CircleAreaBox
    '                       CircleMinMax
    '                       GetPlaneEquation
    '                       LinePointDist
    '                       LinePointDistArea
    '                       Observation
    '                       PlanePointDist
    '                       PointPointDegree
    '                       PointPointDegree360
    '                       PointPointDist
    '                       PointPointDist3D
    '                       public sub Rotate(ByVal CX As Double, ByVal CY As Double, ByVal Deg As Double, ByRef Rx As Double, ByRef Ry As Double)
    '------------------------------------------------------------------

    '==================================================================
    'Name   : AxisRotate
    'Func   : ベクトルによる座標点の回転を行う
    'Rem    : 
    'Input  : Deg = 回転度
    '         Px = 座標点X
    '         Py = 座標点Y
    '         Pz = 座標点Z
    '         Lx1 = 回転軸線第１座標点X
    '         Ly1 = 回転軸線第１座標点Y
    '         Lz1 = 回転軸線第１座標点Z
    '         Lx2 = 回転軸線第２座標点X
    '         Ly2 = 回転軸線第２座標点Y
    '         Lz2 = 回転軸線第２座標点Z
    '         
    'Output : Xx = 座標点Ｘ回転後座標
    '         Yy = 座標点Ｙ回転後座標
    '         Zz = 座標点Ｚ回転後座標
    '==================================================================
    Public Shared Sub AxisRotate(ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double, _
                                 ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Lz1 As Double, _
                                 ByVal Lx2 As Double, ByVal Ly2 As Double, ByVal Lz2 As Double, _
                                 ByVal Deg As Double, ByRef Xx As Double, ByRef Yy As Double, ByRef Zz As Double)

        ' Rotates (Px,Py,Pz) by Deg degrees about the line through (Lx1,Ly1,Lz1) and
        ' (Lx2,Ly2,Lz2): the point is shifted so the axis passes through the origin, turned with
        ' the axis-angle matrix, then shifted back. Positive Deg follows the right-hand rule about
        ' the direction from the first axis point to the second, i.e. counterclockwise when viewed
        ' from the second point looking toward the first.
        Dim dx As Double
        Dim dy As Double
        Dim dz As Double
        Dim L As Double
        Dim M As Double
        Dim N As Double
        Dim d As Double
        Dim SI As Double
        Dim Co As Double
        Dim CPX As Double
        Dim CPY As Double
        Dim CPZ As Double


        CPX = Px
        CPY = Py
        CPZ = Pz

        ' d first holds the degrees-to-radians factor (Atan(1)*4 is pi, so this is pi/180); the
        ' same variable is reused below for the axis length.
        d = Math.Atan(1) * 4 / 180
        SI = Math.Sin(Deg * d)
        Co = Math.Cos(Deg * d)
        ' Offsets from the first axis point; rotating these rather than the raw coordinates puts
        ' the axis through the origin, and the first axis point is added back after the rotation.
        dx = Px - Lx1
        dy = Py - Ly1
        dz = Pz - Lz1
        L = Lx2 - Lx1
        M = Ly2 - Ly1
        N = Lz2 - Lz1

        ' The matrix needs a unit axis direction. When both axis points coincide, d is 0 and the
        ' Double divisions give NaN, so all three outputs become NaN.
        d = Math.Sqrt(L * L + M * M + N * N)
        L = L / d
        M = M / d
        N = N / d

        ' Axis-angle (Rodrigues) rotation matrix applied to the offset. Example: axis
        ' (0,0,0)-(0,0,1) gives L=0, M=0, N=1; with Deg=90, Co is 0 and SI is 1 (up to rounding),
        ' so the point (1,0,0) gives CPX = dy*(-1) = 0, CPY = dx*1 = 1 and CPZ = 0, that is
        ' (0,1,0).
        CPX = dx * (L * L * (1 - Co) + Co) + dy * (M * L * (1 - Co) - N * SI) + dz * (N * L * (1 - Co) + M * SI)
        CPY = dx * (L * M * (1 - Co) + N * SI) + dy * (M * M * (1 - Co) + Co) + dz * (N * M * (1 - Co) - L * SI)
        CPZ = dx * (L * N * (1 - Co) - M * SI) + dy * (M * N * (1 - Co) + L * SI) + dz * (N * N * (1 - Co) + Co)

        CPX = CPX + Lx1
        CPY = CPY + Ly1
        CPZ = CPZ + Lz1

        Xx = CPX
        Yy = CPY
        Zz = CPZ
    End Sub

    '==================================================================
    'Name   : CalcCircleCircleCrossPoint
    'Func   : 円と円の交点を求める
    'Rem    : 
    'Input  : Cx1 = 円中心点座標1（円１）
    '         Cy1 = 円中心点座標1（円１）
    '         Cr1 = 円半径（円１）
    '         Rs1 = 開始角度１（円１）
    '         Re1 = 終了角度１（円１）
    '         Cx2 = 円中心点座標2（円２）
    '         Cy2 = 円中心点座標2（円２）
    '         Cr2 = 円半径（円２）
    '         Rs2 = 開始角度１（円２）
    '         Re2 = 終了角度１（円２）
    'Output : X1 = 交点１Ｘ座標
    '         Y1 = 交点１Ｙ座標
    '         X2 = 交点２Ｘ座標
    '         Y2 = 交点２Ｙ座標
    'Return : 交点数
    '==================================================================
    Public Shared Function CalcCircleCircleCrossPoint(ByVal Cx1 As Double, ByVal Cy1 As Double, ByVal Cr1 As Double, _
                                                      ByVal Rs1 As Double, ByVal Re1 As Double, _
                                                      ByVal Cx2 As Double, ByVal Cy2 As Double, ByVal Cr2 As Double, _
                                                      ByVal Rs2 As Double, ByVal Re2 As Double, _
                                                      ByRef X1 As Double, ByRef Y1 As Double, _
                                                      ByRef X2 As Double, ByRef Y2 As Double) As Integer
        ' Local tolerance for the coincident-centre test, the near-vertical centre-line test and
        ' the test for two intersection points that coincide.
        Dim Z_GOSA As Double = 0.0001
        Dim i_Pi1Rei As Boolean
        Dim i_Pi2Rei As Boolean

        Dim d_Dist As Double
        Dim d_Rdeg As Double
        Dim d_Dk As Double
        Dim d_Ak As Double
        Dim d_rad As Double
        Dim d_Snr As Double

        Dim d_Dx As Double
        Dim d_Dy As Double
        Dim d_Deg As Double

        Dim i_Ret As Integer

        d_Dist = 0.0
        d_Rdeg = 0.0
        d_Dk = 0.0
        d_Ak = 0.0
        d_rad = 0.0
        d_Snr = 0.0
        d_Dx = 0.0
        d_Dy = 0.0
        d_Deg = 0.0
        i_Pi1Rei = False
        i_Pi2Rei = False

        ' Sets MyboxLib.Pai to pi when it is still 0, because the angle arithmetic below reads it.
        If MyboxLib.Pai = 0 Then
            MyboxLib.Pai = Math.Atan(1) * 4
        End If

        ' The count stays 0, and X1, Y1, X2, Y2 keep whatever the caller passed, for concentric
        ' circles, circles too far apart, one circle inside the other, or a zero radius.
        i_Ret = 0
        d_Dist = Math.Sqrt((Cx1 - Cx2) ^ 2 + (Cy1 - Cy2) ^ 2)

        If (System.Math.Abs(Cx1 - Cx2) < Z_GOSA And System.Math.Abs(Cy1 - Cy2) < Z_GOSA) Then
            '同心円
        Else
            ' The circles miss when the centre distance exceeds the sum of the radii or falls
            ' below their difference, and a zero radius is rejected as well; only the Else branch
            ' computes points.
            If d_Dist > Cr1 + Cr2 Or d_Dist < Math.Abs(Cr1 - Cr2) Or Cr1 * Cr2 = 0 Then  '交わってない
            Else
                ' Law of cosines: d_Rdeg is the cosine of the angle at centre 1 between the centre
                ' line and each intersection point. Example: centres (0,0) and (6,0), both radii
                ' 5: d_Dist=6, so d_Rdeg=(25+36-25)/(2*5*6)=0.6.
                d_Rdeg = (Cr1 ^ 2 + d_Dist ^ 2 - Cr2 ^ 2) / (2 * Cr1 * d_Dist)
                If Cr1 * d_Dist = 0 Then
                Else
                    ' Turns the cosine into an angle through tan = sin/cos and Atan; a negative
                    ' cosine yields a negative Atan, so pi is added to keep d_rad within 0..pi.
                    ' For 0.6: sin 0.8, tan 1.333, d_rad about 0.927 rad (53.13 degrees). A cosine
                    ' of exactly 0 gives an infinite ratio, and Atan then returns pi/2.
                    d_Snr = Math.Sqrt(1 - d_Rdeg ^ 2) / d_Rdeg
                    d_rad = Math.Atan(d_Snr)
                    If d_rad < 0 Then
                        d_rad = d_rad + MyboxLib.Pai    '0～Pai
                    End If
                    ' d_Ak is the direction from centre 1 to centre 2 in radians: Atan covers the
                    ' right half-plane, pi is added for the left half-plane, and a near-vertical
                    ' centre line is set directly to pi/2 or 1.5*pi so a tiny d_Dx is never a
                    ' divisor.
                    d_Dx = Cx2 - Cx1
                    d_Dy = Cy2 - Cy1
                    If Math.Abs(d_Dx) > Z_GOSA Then
                        d_Ak = Math.Atan(d_Dy / d_Dx)
                        If d_Dx < 0 Then
                            d_Ak = d_Ak + MyboxLib.Pai
                        End If
                    Else
                        If d_Dy > 0 Then
                            d_Ak = MyboxLib.Pai / 2
                        End If
                        If d_Dy < 0 Then
                            d_Ak = MyboxLib.Pai * 1.5
                        End If
                    End If
                    ' The intersections lie d_rad either side of the centre line on circle 1.
                    ' Continuing the example, d_Ak=0 gives X1=3, Y1=4 and X2=3, Y2=-4.
                    X1 = Cx1 + Cr1 * Math.Cos(d_Ak + d_rad)
                    Y1 = Cy1 + Cr1 * Math.Sin(d_Ak + d_rad)

                    X2 = Cx1 + Cr1 * Math.Cos(d_Ak - d_rad)
                    Y2 = Cy1 + Cr1 * Math.Sin(d_Ak - d_rad)
                    ' Tangent circles produce the same point twice, so only the first stays a
                    ' candidate.
                    If Math.Abs(X1 - X2) < Z_GOSA And Math.Abs(Y1 - Y2) < Z_GOSA Then
                        i_Pi1Rei = True
                        i_Pi2Rei = False
                    Else
                        i_Pi1Rei = True
                        i_Pi2Rei = True
                    End If

                    '円１交点１のチェック
                    If i_Pi1Rei = False Then
                    Else

                        ' Each candidate must lie on both arcs. Rs=Re=0 means the whole circle and
                        ' the point passes; otherwise its angle about the centre (0..360 degrees
                        ' from PointPointDegree360, held in d_Dist) must lie in Rs..Re inclusive,
                        ' and when Rs exceeds Re the arc wraps through 0 degrees, so Rs..360 or
                        ' 0..Re passes. Example: Rs1=300, Re1=30 accepts a point at 10 degrees
                        ' through the second test.
                        If (Rs1 = 0 And Re1 = 0) Then
                            GoTo CheckPoint10002
                        End If
                        d_Dist = PointPointDegree360(Cx1, Cy1, X1, Y1)
                        If Rs1 <= Re1 Then
                            If Rs1 <= d_Dist And d_Dist <= Re1 Then
                                GoTo CheckPoint10002
                            End If
                        Else
                            If Rs1 <= d_Dist And d_Dist <= 360 Then
                                GoTo CheckPoint10002
                            End If
                            If 0 <= d_Dist And d_Dist <= Re1 Then
                                GoTo CheckPoint10002
                            End If
                        End If

                        '適合しない
                        i_Pi1Rei = False
                    End If
CheckPoint10002:

                    '円１交点２のチェック
                    If i_Pi2Rei = False Then
                    Else

                        If (Rs1 = 0 And Re1 = 0) Then
                            GoTo CheckPoint10003
                        End If

                        d_Dist = PointPointDegree360(Cx1, Cy1, X2, Y2)
                        If Rs1 <= Re1 Then
                            If Rs1 <= d_Dist And d_Dist <= Re1 Then
                                GoTo CheckPoint10003
                            End If
                        Else
                            If Rs1 <= d_Dist And d_Dist <= 360 Then
                                GoTo CheckPoint10003
                            End If
                            If 0 <= d_Dist And d_Dist <= Re1 Then
                                GoTo CheckPoint10003
                            End If
                        End If

                        '適合しない
                        i_Pi2Rei = False
                    End If
CheckPoint10003:

                    '円２交点１のチェック
                    If i_Pi1Rei = False Then
                    Else

                        If (Rs2 = 0 And Re2 = 0) Then
                            GoTo CheckPoint10004
                        End If
                        ' The same arc test for circle 2, measured about centre 2; a point already
                        ' rejected for circle 1 is not tested again.
                        d_Dist = PointPointDegree360(Cx2, Cy2, X1, Y1)
                        If (Rs2 <= Re2) Then
                            If Rs2 <= d_Dist And d_Dist <= Re2 Then
                                GoTo CheckPoint10004
                            End If
                        Else
                            If Rs2 <= d_Dist And d_Dist <= 360 Then
                                GoTo CheckPoint10004
                            End If
                            If 0 <= d_Dist And d_Dist <= Re2 Then
                                GoTo CheckPoint10004
                            End If
                        End If
                        '適合しない
                        i_Pi1Rei = False
                    End If
CheckPoint10004:

                    '円２交点２のチェック
                    If i_Pi2Rei = False Then
                    Else
                        If (Rs2 = 0 And Re2 = 0) Then
                            GoTo CheckPoint10005
                        End If
                        d_Dist = PointPointDegree360(Cx2, Cy2, X2, Y2)
                        If (Rs2 <= Re2) Then
                            If Rs2 <= d_Dist And d_Dist <= Re2 Then
                                GoTo CheckPoint10005
                            End If
                        Else
                            If Rs2 <= d_Dist And d_Dist <= 360 Then
                                GoTo CheckPoint10005
                            End If
                            If 0 <= d_Dist And d_Dist <= Re2 Then
                                GoTo CheckPoint10005
                            End If
                        End If
                        '適合しない
                        i_Pi2Rei = False
                    End If

CheckPoint10005:
                    ' Turns the flags into a count; when only the second point survives it is
                    ' copied into X1, Y1, so a count of 1 always refers to the first output pair.
                    ' X2, Y2 (and X1, Y1 when the count is 0) still hold the computed points even
                    ' when they were rejected.
                    If i_Pi1Rei = True And i_Pi2Rei = True Then
                        i_Ret = 2
                    Else
                        If i_Pi1Rei = True Then
                            i_Ret = 1
                        Else
                            If i_Pi2Rei = True Then
                                i_Ret = 1
                                X1 = X2
                                Y1 = Y2
                            Else
                                i_Ret = 0
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return i_Ret
    End Function

    '==================================================================
    'Name   : CalcCross
    'Func   : 線分１、線分２の交点を求める
    'Rem    : 
    'Input  : Lx11 = 線分１座標点１Ｘ座標
    '         Ly11 = 線分１座標点１Ｙ座標
    '         Lx12 = 線分１座標点２Ｘ座標
    '         Ly12 = 線分１座標点２Ｙ座標 
    '         Lx21 = 線分２座標点１Ｘ座標
    '         Ly21 = 線分２座標点１Ｙ座標
    '         Lx22 = 線分２座標点２Ｘ座標
    '         Ly22 = 線分２座標点２Ｙ座標           
    'Output : Xx = 交点Ｘ座標
    '         Yy = 交点Ｙ座標           
    'Return : 0   = OK
    '         -1  = 平行
    '         1   = 範囲外
    '==================================================================
    Public Shared Function CalcCross(ByVal Lx11 As Double, ByVal Ly11 As Double, ByVal Lx12 As Double, ByVal Ly12 As Double, _
                                     ByVal Lx21 As Double, ByVal Ly21 As Double, ByVal Lx22 As Double, ByVal Ly22 As Double, _
                                     ByRef Xx As Double, ByRef Yy As Double) As Integer
        Dim A1 As Double
        Dim B1 As Double
        Dim C1 As Double
        Dim A2 As Double
        Dim B2 As Double
        Dim C2 As Double
        Dim LaX1 As Double
        Dim LaY1 As Double
        Dim LaX2 As Double
        Dim LaY2 As Double
        Dim LbX1 As Double
        Dim LbY1 As Double
        Dim LbX2 As Double
        Dim LbY2 As Double
        Dim D As Double
        Dim CPX As Double
        Dim CPY As Double
        Dim I_In1 As Integer
        Dim I_In2 As Integer
        Dim I_Ret As Integer
        Dim d_Soeji As Double
        Dim D_temp As Double

        I_Ret = 0
        LaX1 = Lx11
        LaY1 = Ly11
        LaX2 = Lx12
        LaY2 = Ly12
        LbX1 = Lx21
        LbY1 = Ly21
        LbX2 = Lx22
        LbY2 = Ly22

        ' Orders each segment so its first point has the smaller X. The line equations and
        ' on-segment tests do not depend on this order, but it decides which endpoint is returned
        ' for parallel segments: the one of segment 1 with the smaller X.
        If LaX1 > LaX2 Then
            d_Soeji = LaX1
            LaX1 = LaX2
            LaX2 = d_Soeji
            D_temp = LaY1
            LaY1 = LaY2
            LaY2 = D_temp
        End If

        If LbX1 > LbX2 Then
            d_Soeji = LbX1
            LbX1 = LbX2
            LbX2 = d_Soeji
            D_temp = LbY1
            LbY1 = LbY2
            LbY2 = D_temp
        End If

        ' Implicit line A*x + B*y + C = 0 through both endpoints; substituting either endpoint
        ' yields 0.
        A1 = LaY2 - LaY1
        B1 = -(LaX2 - LaX1)
        C1 = LaY1 * (LaX2 - LaX1) - LaX1 * (LaY2 - LaY1)

        A2 = LbY2 - LbY1
        B2 = -(LbX2 - LbX1)
        C2 = LbY1 * (LbX2 - LbX1) - LbX1 * (LbY2 - LbY1)

        ' D is the determinant of the two line equations; at or below Zgosa the lines count as
        ' parallel or collinear, the result is -1, and Xx, Yy receive segment 1's first endpoint
        ' after ordering.
        D = A1 * B2 - A2 * B1

        If Math.Abs(D) <= Zgosa Then
            '平行
            I_Ret = -1
            CPX = LaX1
            CPY = LaY1
        Else
            ' Cramer's rule for the crossing of the two infinite lines. Example: segments
            ' (0,0)-(2,2) and (0,2)-(2,0) give A1=2, B1=-2, C1=0, A2=-2, B2=-2, C2=4 and D=-8, so
            ' CPX=(-8-0)/-8=1 and CPY=(0-8)/-8=1.
            CPX = (B1 * C2 - B2 * C1) / D
            CPY = (A2 * C1 - A1 * C2) / D
            I_In1 = 0
            I_In2 = 0
            ' A1, B1 and C1 are reused as distances: the crossing lies on segment 1 when its
            ' distances to the two endpoints add up to the segment length within Zgosa, and the
            ' same test follows for segment 2.
            A1 = System.Math.Sqrt((LaX1 - CPX) * (LaX1 - CPX) + (LaY1 - CPY) * (LaY1 - CPY))
            B1 = System.Math.Sqrt((LaX2 - CPX) * (LaX2 - CPX) + (LaY2 - CPY) * (LaY2 - CPY))
            C1 = System.Math.Sqrt((LaX2 - LaX1) * (LaX2 - LaX1) + (LaY2 - LaY1) * (LaY2 - LaY1))
            'if（交点が線分Laの間に存在するかチェック）
            If Math.Abs(C1 - (A1 + B1)) <= Zgosa Then
                I_In1 = 1
            End If
            A2 = System.Math.Sqrt((LbX1 - CPX) * (LbX1 - CPX) + (LbY1 - CPY) * (LbY1 - CPY))
            B2 = System.Math.Sqrt((LbX2 - CPX) * (LbX2 - CPX) + (LbY2 - CPY) * (LbY2 - CPY))
            C2 = System.Math.Sqrt((LbX2 - LbX1) * (LbX2 - LbX1) + (LbY2 - LbY1) * (LbY2 - LbY1))
            'if（交点が線分Lbの間に存在するかチェック）
            If Math.Abs(C2 - (A2 + B2)) <= Zgosa Then
                I_In2 = 1
            End If
            ' Returns 0 only when the crossing lies on both segments, otherwise 1; in either case
            ' Xx, Yy hold the crossing of the extended lines.
            If I_In1 = 1 And I_In2 = 1 Then
                '範囲内にあればOK
                I_Ret = 0
            Else
                '範囲外
                I_Ret = 1
            End If
        End If
        Xx = CPX
        Yy = CPY
        Return I_Ret
    End Function

    '==================================================================
    'Name   : CalcCrossLinePlane
    'Func   : 直線と平面チェックを行う
    'Rem    : 
    'Input  : Lx1 = 直線の点Ｘ座標
    '         Ly1 = 直線の点Ｙ座標
    '         Lz1 = 直線の点Ｚ座標
    '         Lx2 = 直線上もう１点Ｘ座標
    '         Ly2 = 直線上もう１点Ｙ座標
    '         Lz2 = 直線上もう１点Ｚ座標
    '         Ka = 平面式係数A    
    '         Kb = 平面式係数B
    '         Kc = 平面式係数C
    '         Kd = 平面式係数D                      
    'Output : Xx = 交点Ｘ座標
    '         Yy = 交点Ｙ座標
    '         Zz = 交点Ｚ座標
    'Return : 0 = 直線は平面と平行
    '         -1 = 交点あり
    '==================================================================
    Public Shared Function CalcCrossLinePlane(ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Lz1 As Double, _
                                              ByVal Lx2 As Double, ByVal Ly2 As Double, ByVal Lz2 As Double, _
                                              ByVal Ka As Double, ByVal Kb As Double, _
                                              ByVal Kc As Double, ByVal Kd As Double, _
                                              ByRef Xx As Double, ByRef Yy As Double, ByRef Zz As Double) As Integer
        Dim L As Double
        Dim M As Double
        Dim N As Double
        Dim t1 As Double
        Dim t2 As Double
        Dim t3 As Double

        ' The line is parametrised as (Lx1,Ly1,Lz1) + t*(L,M,N), so the second given point sits at
        ' t=1.
        L = Lx2 - Lx1
        M = Ly2 - Ly1
        N = Lz2 - Lz1
        t1 = 0
        t2 = 0
        t3 = 0
        ' Putting the parametric point into Ka*x+Kb*y+Kc*z+Kd=0 gives t1*t = t2, where t1 is the
        ' dot product of the plane normal with the line direction. Example: plane z=0 as (0,0,1,0)
        ' and line (0,0,5)-(0,0,3): t1=-2, t2=-5, t3=2.5, so Zz=5-2*2.5=0.
        t1 = Ka * L + Kb * M + Kc * N
        t2 = -(Ka * Lx1 + Kb * Ly1 + Kc * Lz1 + Kd)

        ' A near-zero t1 means the line is parallel to the plane or lies in it; the result is then
        ' 0 and Xx, Yy, Zz are left unchanged, while a crossing returns -1. The plane coefficients
        ' need not be normalised.
        If Math.Abs(t1) < EPS Then
            CalcCrossLinePlane = 0
        Else
            t3 = t2 / t1
            Xx = Lx1 + L * t3
            Yy = Ly1 + M * t3
            Zz = Lz1 + N * t3
            CalcCrossLinePlane = -1
        End If
    End Function

    ''' <summary>
    ''' Cross product (P2-P1) x (P3-P1) into px, py, pz: a normal to the plane of the three points,
    ''' unnormalised and oriented by the right-hand rule for the order P1, P2, P3. Collinear or
    ''' coincident points give (0,0,0). Example: (0,0,0), (1,0,0), (0,1,0) give (0,0,1).
    ''' </summary>
    Public Shared Sub CalcNormalPlane(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, _
                                      ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, _
                                      ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, _
                                      ByRef px As Double, ByRef py As Double, ByRef pz As Double)
        Dim Vx1 As Double
        Dim Vy1 As Double
        Dim Vz1 As Double
        Dim Vx2 As Double
        Dim Vy2 As Double
        Dim Vz2 As Double

        Vx1 = x2 - x1
        Vy1 = y2 - y1
        Vz1 = z2 - z1

        Vx2 = x3 - x1
        Vy2 = y3 - y1
        Vz2 = z3 - z1

        px = Vy1 * Vz2 - Vz1 * Vy2
        py = Vz1 * Vx2 - Vx1 * Vz2
        pz = Vx1 * Vy2 - Vy1 * Vx2


    End Sub


    ''' <summary>
    ''' Plane coefficients from three points by the edge-sum normal formula, adding (yi-yj)*(zi+zj)
    ''' and its cyclic counterparts over the edges P1-P2, P2-P3 and P3-P1. For a triangle this
    ''' normal equals (P2-P1) x (P3-P1), the same as CalcNormalPlane and GetPlaneEquation, and Kd
    ''' puts the plane through P1. Example: (0,0,0), (1,0,0), (0,1,0) give Ka=0, Kb=0, Kc=1, Kd=0.
    ''' </summary>
    Public Shared Sub CalcMartinNewell3(ByVal X1 As Double, ByVal Y1 As Double, ByVal z1 As Double, _
                                    ByVal X2 As Double, ByVal Y2 As Double, ByVal z2 As Double, _
                                    ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, _
                                    ByRef Ka As Double, ByRef Kb As Double, _
                                    ByRef Kc As Double, ByRef Kd As Double)

        Ka = (Y1 - Y2) * (z1 + z2) + (Y2 - y3) * (z2 + z3) + (y3 - Y1) * (z3 + z1)
        Kb = (z1 - z2) * (X1 + X2) + (z2 - z3) * (X2 + x3) + (z3 - z1) * (x3 + X1)
        Kc = (X1 - X2) * (Y1 + Y2) + (X2 - x3) * (Y2 + y3) + (x3 - X1) * (y3 + Y1)
        Kd = -(Ka * X1 + Kb * Y1 + Kc * z1)

    End Sub


    '==================================================================
    'Name   : CalcMove
    'Func   : 移動後座標を求める
    'Rem    : 
    'Input  : Px = 現在点Ｘ座標
    '         Py = 現在点Ｙ座標
    '         Vx1 = ベクトル元点Ｘ座標
    '         Vy1 = ベクトル元点Ｙ座標
    '         Vx2 = ベクトル先点Ｘ座標
    '         Vy2 = ベクトル先点Ｙ座標
    '         Dist = 移動ディスタンス   
    '                 
    'Output : Xx = 移動後座標Ｘ座標
    '         Yy = 移動後座標Ｙ座標
    '          
    'Return : 
    '==================================================================
    Public Shared Sub CalcMove(ByVal Px As Double, ByVal Py As Double, _
                            ByVal Vx1 As Double, ByVal Vy1 As Double, _
                            ByVal Vx2 As Double, ByVal Vy2 As Double, ByVal Dist As Double, _
                            ByRef Xx As Double, ByRef Yy As Double)

        ' Moves (Px,Py) by Dist along the direction from (Vx1,Vy1) to (Vx2,Vy2); a negative Dist
        ' moves backwards. Axis-aligned directions set the unit cosine and sine directly, and
        ' others divide by the vector length. When the two vector points coincide, CosA and SinA
        ' keep their default 0, so the point comes back unchanged. Example: P=(1,1) and vector
        ' (0,0)-(3,4) with Dist=10 give R=5, CosA=0.6, SinA=0.8 and the result (7,9).
        Dim A As Double
        Dim B As Double
        Dim R As Double
        Dim CosA As Double
        Dim SinA As Double

        A = Vx2 - Vx1
        B = Vy2 - Vy1
        If A = 0 Then
            If B > 0 Then
                CosA = 0
                SinA = 1
            ElseIf B < 0 Then
                CosA = 0
                SinA = -1
            End If
        ElseIf B = 0 Then
            If A > 0 Then
                CosA = 1
                SinA = 0
            Else
                CosA = -1
                SinA = 0
            End If
        Else
            R = Math.Sqrt(A * A + B * B)
            CosA = A / R
            SinA = B / R
        End If
        Xx = Px + Dist * CosA
        Yy = Py + Dist * SinA
    End Sub

    '==================================================================
    'Name   : CalcMove3D
    'Func   : ３次元移動後座標を求める
    'Rem    : 
    'Input  : Px = 現在点Ｘ座標
    '         Py = 現在点Ｙ座標
    '         Pz = 現在点Ｚ座標
    '         Vx1 = ベクトル元点Ｘ座標
    '         Vy1 = ベクトル元点Ｙ座標
    '         Vz1 = ベクトル元点Ｚ座標
    '         Vx2 = ベクトル先点Ｘ座標
    '         Vy2 = ベクトル先点Ｙ座標
    '         Vz2 = ベクトル先点Ｚ座標
    '         Dist = 移動ディスタンス   
    '                 
    'Output : Xx = 移動後座標Ｘ座標
    '         Yy = 移動後座標Ｙ座標
    '         Zz = 移動後座標Ｚ座標
    '          
    'Return : 
    '==================================================================
    Public Shared Sub CalcMove3D(ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double, _
                                 ByVal Vx1 As Double, ByVal Vy1 As Double, ByVal Vz1 As Double, _
                                 ByVal Vx2 As Double, ByVal Vy2 As Double, ByVal Vz2 As Double, ByVal Dist As Double, _
                                 ByRef Xx As Double, ByRef Yy As Double, ByRef Zz As Double)

        Dim A As Double
        Dim B As Double
        Dim C As Double
        Dim R As Double
        Dim CPX As Double
        Dim CPY As Double
        Dim CPZ As Double

        ' Starts from the unmoved point, so a zero Dist or a zero-length direction vector returns
        ' (Px,Py,Pz) as given.
        CPX = Px
        CPY = Py
        CPZ = Pz
        If Dist <> 0 Then
            A = Vx2 - Vx1
            B = Vy2 - Vy1
            C = Vz2 - Vz1
            R = Math.Sqrt(A * A + B * B + C * C)
            If R <> 0 Then
                ' R becomes the scale Dist/length, so the offset (A*R, B*R, C*R) has length Dist.
                ' Example: P=(0,0,0) and vector (0,0,0)-(1,2,2) with Dist=6: length 3, R=2, result
                ' (2,4,4).
                R = Dist / R
                CPX = Px + A * R
                CPY = Py + B * R
                CPZ = Pz + C * R
            End If
        End If
        Xx = CPX
        Yy = CPY
        Zz = CPZ
    End Sub

    '直線と直線の交点
    Public Shared Function CalCrossPointLineAndLine_3D(ByVal P1x As Double, ByVal P1y As Double, ByVal P1z As Double, _
     ByVal V1x As Double, ByVal V1y As Double, ByVal V1z As Double, _
     ByVal P2x As Double, ByVal P2y As Double, ByVal P2z As Double, _
     ByVal V2x As Double, ByVal V2y As Double, ByVal V2z As Double, _
     ByRef Q1x As Double, ByRef Q1y As Double, ByRef Q1z As Double, _
     ByRef Q2x As Double, ByRef Q2y As Double, ByRef Q2z As Double) As Boolean


        Dim t1 As Double
        Dim t2 As Double
        Dim t1_Old As Double
        Dim t2_Old As Double

        Dim i_Ret As Boolean

        '線１の位置パラメータ終了設定値をセットする
        t1_Old = 0.1
        '線２の位置パラメータ終了設定値をセットする
        t2_Old = 0.1

        ' The loop ends once both parameters change by at most 0.0001, or after 100 rounds, and
        ' the last values are used either way; nearly parallel lines converge slowly. Both
        ' direction vectors must be non-zero, since their squared lengths are the divisors.
        Dim loop1 As Long
        For loop1 = 1 To 100

            '線１の位置パラメータ終了値を求める
            t1 = ((P2x + t2_Old * V2x) * V1x + (P2y + t2_Old * V2y) * V1y + _
                        (P2z + t2_Old * V2z) * V1z - P1x * V1x - P1y * V1y - P1z * V1z) / (V1x ^ 2 + V1y ^ 2 + V1z ^ 2)
            '線２の位置パラメータ終了値を求める
            t2 = ((P1x + t1 * V1x) * V2x + (P1y + t1 * V1y) * V2y + _
                  (P1z + t1 * V1z) * V2z - P2x * V2x - P2y * V2y - P2z * V2z) / (V2x ^ 2 + V2y ^ 2 + V2z ^ 2)
            '線１の位置パラメータ始点と終点の差は予め決められた値以内となる場合
            If (Math.Abs(t1_Old - t1) <= 0.0001) And (Math.Abs(t2_Old - t2) <= 0.0001) Then
                Exit For
            Else
                t1_Old = t1
                t2_Old = t2
            End If
        Next

        '線１の位置パラメータをもとに交点を求める
        Q1x = P1x + t1 * V1x
        Q1y = P1y + t1 * V1y
        Q1z = P1z + t1 * V1z
        '線２の位置パラメータをもとに交点を求める
        Q2x = P2x + t2 * V2x
        Q2y = P2y + t2 * V2y
        Q2z = P2z + t2 * V2z

        i_Ret = True
        Return i_Ret
    End Function

    ''' <summary>
    ''' Finds the circle through three points and returns its centre (Ox,Oy) and radius Rr. Returns
    ''' False, with the outputs unchanged, when the third point lies within 0.0001 of the line
    ''' through the first two; otherwise True.
    ''' </summary>
    Public Shared Function CalcThreePointToCenterPoint(ByVal X1 As Double, ByVal Y1 As Double, _
                                                       ByVal X2 As Double, ByVal Y2 As Double, _
                                                       ByVal X3 As Double, ByVal Y3 As Double, _
                                                       ByRef Ox As Double, ByRef Oy As Double, ByRef Rr As Double) As Boolean


        Dim d_X2mX1 As Double
        Dim d_X3mX1 As Double
        Dim d_Y2mY1 As Double
        Dim d_X3mX2 As Double
        Dim d_Y3mY1 As Double
        Dim d_Y3mY2 As Double
        Dim d_X1Pow2 As Double
        Dim d_X2Pow2 As Double
        Dim d_X3Pow2 As Double
        Dim d_Y1Pow2 As Double
        Dim d_Y2Pow2 As Double
        Dim d_Y3Pow2 As Double
        Dim d_Juki As Double
        Dim d_Juki2 As Double
        Dim i_Ret As Boolean


        Dim d_A As Double
        Dim d_B As Double
        Dim d_C As Double
        Dim d_di As Double


        d_A = 0.0
        d_B = 0.0
        d_C = 0.0
        d_di = 0.0

        d_X1Pow2 = 0.0
        d_X2Pow2 = 0.0
        d_X3Pow2 = 0.0
        d_Y1Pow2 = 0.0
        d_Y2Pow2 = 0.0
        d_Y3Pow2 = 0.0

        d_X2mX1 = 0.0
        d_X3mX1 = 0.0
        d_Y2mY1 = 0.0
        d_X3mX2 = 0.0
        d_Y3mY1 = 0.0
        d_Y3mY2 = 0.0
        d_Juki = 0.0
        d_Juki2 = 0.0


        ' Each coordinate goes through Format with "0.0" and back through Val, so everything below
        ' works on the inputs as rounded to one decimal place.
        X1 = Val(Format(X1, "0.0"))
        Y1 = Val(Format(Y1, "0.0"))
        X2 = Val(Format(X2, "0.0"))
        Y2 = Val(Format(Y2, "0.0"))
        X3 = Val(Format(X3, "0.0"))
        Y3 = Val(Format(Y3, "0.0"))

        '三点は一つ法轄上になく３つの個々の点は同じのでない場合
        i_Ret = True
        ' LinePointDist is signed, so its absolute value is compared.
        If (System.Math.Abs(LinePointDist(X1, Y1, X2, Y2, X3, Y3)) <= 0.0001) Then
            '共線
            i_Ret = False
        Else
            Dim MidDist As Double
            MidDist = PointPointDist((X1 + X2) / 2, (Y1 + Y2) / 2, X3, Y3)
            ' Shortcut: when P3's distance from the midpoint of P1P2 equals half its length, P3
            ' lies on the circle with P1P2 as its diameter, so that midpoint is the centre.
            ' Example: (0,0), (2,0) and (1,1) give centre (1,0) and radius 1.
            If (System.Math.Abs(MidDist - PointPointDist(X1, Y1, X2, Y2) / 2) <= 0.0001) Then
                Rr = MidDist
                Ox = (X1 + X2) / 2
                Oy = (Y1 + Y2) / 2
            Else
                ' General case: the circle is written as x^2+y^2+a*x+b*y+c=0. Subtracting its
                ' equation at P3 from those at P1 and P2 gives two linear equations in a and b; b
                ' is removed by scaling the P2 equation by (Y1-Y3)/(Y2-Y3), which leaves d_A = a.
                ' When Y2 and Y3 nearly match, the P2 equation has no b term and gives a directly.
                If (System.Math.Abs(Y2 - Y3) < 0.0001) Then
                    d_X2mX1 = X2 - X3
                Else
                    If ((X2 - X3) * (Y1 - Y3) = 0.0) Then
                        d_X2mX1 = X1 - X3
                    Else
                        d_X2mX1 = X1 - X3 - ((X2 - X3) * (Y1 - Y3)) / (Y2 - Y3)
                    End If
                End If

                ' d_X3Pow2 is the P1 equation's known side, equal to a*(X1-X3)+b*(Y1-Y3); d_Y3mY1
                ' below is the scaled P2 counterpart.
                d_X3Pow2 = System.Math.Pow(X3, 2.0) - System.Math.Pow(X1, 2.0) + System.Math.Pow(Y3, 2.0) - System.Math.Pow(Y1, 2.0)

                If (System.Math.Abs(Y2 - Y3) < 0.0001) Then
                    d_Y3mY1 = d_X3Pow2 - (System.Math.Pow(X3, 2.0) - System.Math.Pow(X2, 2.0) + System.Math.Pow(Y3, 2.0) - System.Math.Pow(Y2, 2.0))
                Else
                    d_Y3mY1 = (System.Math.Pow(X3, 2.0) - System.Math.Pow(X2, 2.0) + System.Math.Pow(Y3, 2.0) - System.Math.Pow(Y2, 2.0)) * (Y1 - Y3) / (Y2 - Y3)
                End If

                ' d_A is a; d_Y3mY2 is then b, taken from the P2 equation, or from the P1 equation
                ' when Y2 and Y3 match; d_B is c, taken from P1.
                d_A = (d_X3Pow2 - d_Y3mY1) / d_X2mX1
                d_X3mX2 = System.Math.Pow(X3, 2.0) - System.Math.Pow(X2, 2.0) + System.Math.Pow(Y3, 2.0) - System.Math.Pow(Y2, 2.0)
                If (System.Math.Abs(Y2 - Y3) < 0.0001) Then
                    d_Y3mY2 = (d_X3Pow2 - d_A * (X1 - X3)) / (Y1 - Y3)
                Else
                    d_Y3mY2 = (d_X3mX2 - d_A * (X2 - X3)) / (Y2 - Y3)
                End If

                d_B = -(System.Math.Pow(X1, 2.0) + System.Math.Pow(Y1, 2.0) + d_A * X1 + d_Y3mY2 * Y1)

                ' The centre is (-a/2, -b/2) and the radius sqrt(a^2/4+b^2/4-c). Example: (0,0),
                ' (4,0), (0,2) give d_X2mX1=-4, d_X3Pow2=4, d_Y3mY1=-12, a=-4, b=-2, c=0, hence
                ' centre (2,1) and radius sqrt(5).
                Ox = -(d_A / 2)
                Oy = -(d_Y3mY2 / 2)
                Rr = System.Math.Sqrt(System.Math.Pow(d_A, 2.0) / 4 + System.Math.Pow(d_Y3mY2, 2.0) / 4 - d_B)
            End If
        End If

        Return i_Ret

    End Function


    '==================================================================
    'Name   : CalcUVNMatrix
    'Func   : 実座標系の視座系ＵＶＮマトリクスの計算
    'Rem    : 
    'Input  : Vx = 水平ベクトルＶＸ成分
    '         Vy = 水平ベクトルＶＹ成分
    '         Vz = 水平ベクトルＶＺ成分
    '         Ux = 鉛直ベクトルＵＸ成分
    '         Uy = 鉛直ベクトルＵＹ成分
    '         Uz = 鉛直ベクトルＵＺ成分
    '         Ox = 原点座標Ｘ座標
    '         Oy = 原点座標Ｙ座標
    '         Oz = 原点座標Ｚ座標       
    'Output : Qmat() = ＵＶＮマトリクス
    'Return : 
    '==================================================================
    Public Shared Sub CalcUVNMatrix(ByVal Ux As Double, ByVal Uy As Double, ByVal Uz As Double, _
                                    ByVal Vx As Double, ByVal Vy As Double, ByVal Vz As Double, _
                                    ByVal Ox As Double, ByVal Oy As Double, ByVal Oz As Double, _
                                    ByRef Qmat(,) As Double)

        ' Builds a viewing matrix whose rows 1 to 3 hold orthonormal axes and whose column 4 holds
        ' the translation; Observation applies it and InverseMatrix reverses it. Row 3 is U x V,
        ' row 2 is row 3 x U and row 1 is row 2 x row 3, so row 1 follows U, row 2 follows the
        ' part of V perpendicular to U, and row 3 is normal to both. Example: U=(0,0,1), V=(1,0,0)
        ' give rows (0,0,1), (1,0,0), (0,1,0).
        Dim w1 As Double, i As Integer, j As Integer
        Dim Un As Double, Vn As Double, Wn As Double
        Dim Vxn As Double, Vyn As Double, Vzn As Double

        ' ReDim gives indexes 0 to 4 in both dimensions; only rows 1 to 3 with columns 1 to 4
        ' receive values, and every other entry stays 0.
        ReDim Qmat(4, 4)
        For i = 0 To 4
            For j = 0 To 4
                Qmat(i, j) = 0
            Next
        Next

        Un = CDbl(Ux) : Vn = CDbl(Uy) : Wn = CDbl(Uz)
        Vxn = CDbl(Vx) : Vyn = CDbl(Vy) : Vzn = CDbl(Vz)

        Qmat(3, 1) = Vn * Vzn - Wn * Vyn
        Qmat(3, 2) = Wn * Vxn - Un * Vzn
        Qmat(3, 3) = Un * Vyn - Vn * Vxn
        Qmat(2, 1) = Qmat(3, 2) * Wn - Qmat(3, 3) * Vn
        Qmat(2, 2) = Qmat(3, 3) * Un - Qmat(3, 1) * Wn
        Qmat(2, 3) = Qmat(3, 1) * Vn - Qmat(3, 2) * Un
        Qmat(1, 1) = Qmat(2, 2) * Qmat(3, 3) - Qmat(2, 3) * Qmat(3, 2)
        Qmat(1, 2) = Qmat(2, 3) * Qmat(3, 1) - Qmat(2, 1) * Qmat(3, 3)
        Qmat(1, 3) = Qmat(2, 1) * Qmat(3, 2) - Qmat(2, 2) * Qmat(3, 1)
        ' Normalises each row; a zero row, which arises when U and V are parallel or either is
        ' zero, stays zero instead of being divided by 0.
        For i = 1 To 3
            w1 = Math.Sqrt(Qmat(i, 1) * Qmat(i, 1) + Qmat(i, 2) * Qmat(i, 2) + Qmat(i, 3) * Qmat(i, 3))
            If w1 <> 0 Then
                Qmat(i, 1) = Qmat(i, 1) / w1
                Qmat(i, 2) = Qmat(i, 2) / w1
                Qmat(i, 3) = Qmat(i, 3) / w1
            End If
        Next

        ' Column 4 is minus each axis dotted with the origin (Ox,Oy,Oz), so Observation maps that
        ' origin to (0,0,0).
        Qmat(1, 4) = -(Ox * Qmat(1, 1) + Oy * Qmat(1, 2) + Oz * Qmat(1, 3))
        Qmat(2, 4) = -(Ox * Qmat(2, 1) + Oy * Qmat(2, 2) + Oz * Qmat(2, 3))
        Qmat(3, 4) = -(Ox * Qmat(3, 1) + Oy * Qmat(3, 2) + Oz * Qmat(3, 3))
    End Sub

    '==================================================================
    'Name   : CalcVertical
    'Func   : 垂線の足を求める
    'Rem    : 
    'Input  : Px = 点Ｘ座標
    '         Py = 点Ｙ座標
    '         Lx1 = 直線の点Ｘ座標
    '         Ly1 = 直線の点Ｙ座標
    '         Lx2 = 直線上もう１点Ｘ座標
    '         Ly2 = 直線上もう１点Ｙ座標              
    'Output : Xx = 垂線の足のＸ座標
    '         Yy = 垂線の足のＹ座標
    '==================================================================
    Public Shared Sub CalcVertical(ByVal Px As Double, ByVal Py As Double, _
                                   ByVal Lx1 As Double, ByVal Ly1 As Double, _
                                   ByVal Lx2 As Double, ByVal Ly2 As Double, _
                                   ByRef Xx As Double, ByRef Yy As Double)

        Dim A1 As Double
        Dim B1 As Double
        Dim C1 As Double
        Dim A2 As Double
        Dim B2 As Double
        Dim C2 As Double
        Dim D As Double
        Dim CPX As Double
        Dim CPY As Double

        A1 = Ly2 - Ly1
        B1 = -(Lx2 - Lx1)
        C1 = Ly1 * (Lx2 - Lx1) - Lx1 * (Ly2 - Ly1)
        A2 = -B1
        B2 = A1
        C2 = Px * B1 - Py * A1
        D = A1 * B2 - A2 * B1

        CPX = (B1 * C2 - B2 * C1) / D
        CPY = (A2 * C1 - A1 * C2) / D

        Xx = CPX
        Yy = CPY
    End Sub

    '''* 機能
    '''  3点の価値から任意の点のＺ値を計算する.
    '''* 動作条件
    '''  なし
    '''* 説明
    '''  (Px1,Py1),(Px2,Py2),(Px3,Py3)の3点の座標値を基に、座標(Px2,Py2)からの
    '''  距離がDの座標(Px3,Py3)のZ値を求める。
    ''
    Public Shared Sub CalcZpoint(ByVal Px1 As Double, ByVal Py1 As Double, ByVal Pz1 As Double, _
                                ByVal Px2 As Double, ByVal Py2 As Double, ByVal Pz2 As Double, _
                                ByVal Px3 As Double, ByVal Py3 As Double, ByRef ZZ As Double)
        ' Takes the slope from P1 to P2 (Z change over their horizontal distance) and extends it
        ' from P2 by the horizontal distance to (Px3,Py3). That distance is never negative, so the
        ' Z change follows the P1-to-P2 slope whichever side of P2 the third point lies on.
        ' Example: P1=(0,0,0), P2=(10,0,5) and (14,0) give slope 0.5, distance 4, ZZ=7; (6,0) also
        ' gives 7.
        Dim d As Double, d13 As Double, z As Double

        '点１と点２の距離を求める
        Call CalcDistance(Px1, Py1, Px2, Py2, d13)

        ' P1 and P2 at the same plan position give a zero slope, so ZZ equals Pz2.
        If d13 = 0 Then         '距離が0の場合、勾配は0とする
            z = 0
        Else
            '点１と点２の勾配を求める
            z = (Pz2 - Pz1) / d13
        End If

        '求めた勾配を使って点２からＤの距離の点３のＺ値を求める
        Call CalcDistance(Px2, Py2, Px3, Py3, d)
        ZZ = Pz2 + (d * z)
    End Sub

    '''* 機能
    '''  2点間の距離を求める.
    '''* 動作条件
    '''  なし
    '''* 説明
    '''  (Px1,Py1)(Px2,Py2)2点間の距離を求める。
    ''
    '2点間の距離を求める
    Public Shared Sub CalcDistance(ByVal Px1 As Double, ByVal Py1 As Double, _
                                ByVal Px2 As Double, ByVal Py2 As Double, _
                                ByRef D As Double)
        ' Plain 2D distance returned through D, the same value PointPointDist returns.
        D = Math.Sqrt(Math.Pow(Px2 - Px1, 2) + Math.Pow(Py2 - Py1, 2))
    End Sub

    ''* 機能
    ''  円弧の外接する四角を求める.
    ''* 動作条件
    ''  なし
    ''* 説明
    ''  中心から(CX,CY)、半径がRrのとき、開始角度がR1、終了角度がR2の窓の
    ''  最小座標(MinX,MinY)最大座標(MaxX,MaxY)を返す。
    ''	:param double CX:円の中心座標X座標
    ''	:param double CY:円の中心座標Y座標
    ''	:param double Rr:半径
    ''	:param double R1:開始角度
    ''	:param double R2:終了角度
    Public Shared Sub CircleAreaBox(ByVal CX As Double, ByVal CY As Double, _
                     ByVal Rr As Double, _
                     ByVal R1 As Double, ByVal R2 As Double, _
                     ByRef MinX As Double, ByRef MinY As Double, _
                     ByRef MaxX As Double, ByRef MaxY As Double)
        ' Bounding box of a circle or arc whose angles are in degrees, counterclockwise from R1 to
        ' R2. The box starts from both arc endpoints and then grows to the circle's extreme for
        ' each axis direction (0, 90, 180, 270 degrees) the arc passes through.
        Dim RR1 As Double
        Dim RR2 As Double
        Dim Cx1 As Double
        Dim Cy1 As Double
        Dim Cx2 As Double
        Dim Cy2 As Double

        RR1 = 0
        RR2 = 0
        Cx1 = 0
        Cy1 = 0

        Cx2 = 0
        Cy2 = 0
        ' The extremes start inverted so that the first endpoint always replaces them.
        MinX = System.Double.MaxValue
        MaxX = System.Double.MinValue

        MinY = System.Double.MaxValue
        MaxY = System.Double.MinValue

        '角度が0から360度の間を保証する
        If (R1 = 0 And R2 = 0) Then
            ' R1 and R2 both 0 mean the full circle.
            MinX = CX - Rr
            MinY = CY - Rr
            MaxX = CX + Rr
            MaxY = CY + Rr
        Else
            ' Brings the start angle into 0..360: the first loop takes any positive value to 0 or
            ' below, the second adds turns until it is not negative. Example: 450 becomes 90, then
            ' -270, then 90 again; 360 becomes 0.
            RR1 = R1
            While (RR1 > 0)
                RR1 -= 360
            End While

            While (RR1 < 0)
                RR1 += 360
            End While

            ' The endpoint is the circle's 0-degree point rotated by the normalised angle about
            ' the centre.
            Cx1 = CX + Rr
            Cy1 = CY

            Rotate(CX, CY, RR1, Cx1, Cy1)
            If (MinX > Cx1) Then
                MinX = Cx1
            End If

            If (MinY > Cy1) Then
                MinY = Cy1
            End If

            If (MaxX < Cx1) Then
                MaxX = Cx1
            End If

            If (MaxY < Cy1) Then
                MaxY = Cy1
            End If

            RR2 = R2
            While (RR2 > 0)
                RR2 -= 360
            End While
            While (RR2 < 0)
                RR2 += 360
            End While
            Cx2 = CX + Rr
            Cy2 = CY
            Rotate(CX, CY, RR2, Cx2, Cy2)
            If (MinX > Cx2) Then
                MinX = Cx2
            End If

            If (MinY > Cy2) Then
                MinY = Cy2
            End If

            If (MaxX < Cx2) Then
                MaxX = Cx2
            End If

            If (MaxY < Cy2) Then
                MaxY = Cy2
            End If

            ' A start above the end means the arc wraps through 0 degrees, so it always includes
            ' the 0-degree extreme (MaxX); the 90, 180 and 270 extremes count when they lie after
            ' the start or before the end.
            If (RR1 > RR2) Then
                MaxX = CX + Rr
                If (RR1 < 90) Then
                    MaxY = CY + Rr
                End If

                If (RR1 < 180) Then
                    MinX = CX - Rr
                End If

                If (RR1 < 270) Then
                    MinY = CY - Rr
                End If

                If (90 < RR2) Then
                    MaxY = CY + Rr
                End If

                If (180 < RR2) Then
                    MinX = CX - Rr
                End If

                If (270 < RR2) Then
                    MinY = CY - Rr
                End If
            Else
                ' Without wrap-around, an axis extreme counts only when strictly between start and
                ' end. Example: R1=45, R2=135 give endpoints near (CX+0.707*Rr, CY+0.707*Rr) and
                ' (CX-0.707*Rr, CY+0.707*Rr), and 90 lies between, so MaxY=CY+Rr. Equal non-zero
                ' R1 and R2 yield a box of just the one endpoint.
                If (RR1 < 90 And 90 < RR2) Then
                    MaxY = CY + Rr
                End If

                If (RR1 < 180 And 180 < RR2) Then
                    MinX = CX - Rr
                End If

                If (RR1 < 270 And 270 < RR2) Then
                    MinY = CY - Rr
                End If
            End If
        End If
    End Sub

    '==================================================================
    'Name   : CircleMinMax
    'Func   : 円弧を囲む長方形座標値関数
    'Rem    : 
    'Input  : CX = 円中心座標
    '         CY = 円中心座標
    '         Rr = 半径
    '         R1 = 開始角
    '         R2 = 終了角         
    'Output : MinX = 矩形開始座標
    '         MinY = 矩形開始座標
    '         MaxX = 矩形終了座標
    '         MaxY = 矩形終了座標
    '          
    'Return : 
    '==================================================================
    Public Shared Sub CircleMinMax( _
                     ByVal CX As Double, _
                     ByVal CY As Double, _
                     ByVal Rr As Double, _
                     ByVal R1 As Double, _
                     ByVal R2 As Double, _
                     ByRef MinX As Double, _
                     ByRef MinY As Double, _
                     ByRef MaxX As Double, _
                     ByRef MaxY As Double)

        Dim X, Y, r As Double
        Dim DPai, pi2 As Double
        Dim Deg1 As Double, Deg2 As Double
        Dim Degi As Double

        ' Bounding box of an arc whose angles are in radians, counterclockwise from R1 to R2;
        ' angles equal within Zgosa give the full circle's box.
        X = CX
        Y = CY
        r = Rr
        Deg1 = R1
        Deg2 = R2

        If Math.Abs(Deg1 - Deg2) <= Zgosa Then
            MinX = X - r
            MinY = Y - r
            MaxX = X + r
            MaxY = Y + r
        Else
            DPai = Math.Atan(1) * 4
            pi2 = DPai * 2
            ' Makes the end angle at least the start, then no more than one turn beyond it.
            ' Example: Deg1=5, Deg2=1 becomes Deg2=1+2*pi, about 7.28.
            While (Deg1 > Deg2)
                Deg2 = Deg2 + pi2
            End While

            While (Deg2 - Deg1 > pi2)
                Deg2 = Deg2 - pi2
            End While

            '##############################
            'DPaiラジアン位置を求める
            Degi = DPai

            ' For each axis extreme (pi for MinX, 0 for MaxX, 1.5*pi for MinY, pi/2 for MaxY) the
            ' loop drops Degi below Deg1 and then raises it one turn, so a Degi that started at or
            ' above Deg1 lands on its equivalent at or just above Deg1; the extreme applies when
            ' that falls inside Deg1..Deg2.
            While (Degi >= Deg1)
                Degi = Degi - pi2
            End While
            Degi = Degi + pi2
            ' Example for pi with Deg1=0.5, Deg2=2: Degi drops to pi-2*pi and returns to pi, which
            ' exceeds 2, so the arc misses the leftmost point.
            If (Deg1 <= Degi And Degi <= Deg2) Then
                MinX = X - r
            Else
                ' Otherwise the bound comes from whichever arc endpoint is angularly nearer the
                ' extreme, each gap folded into 0..pi. Continuing the example: k1=|0.5-pi|=2.64
                ' and k2=|2-pi|=1.14, so MinX = X + r*cos(2), about X-0.416*r.
                Dim k1 As Double

                Dim k2 As Double
                k1 = Math.Abs(Deg1 - Degi)
                While (k1 >= pi2)
                    k1 = k1 - pi2
                End While

                If (k1 > DPai) Then
                    k1 = pi2 - k1
                End If

                k2 = Math.Abs(Deg2 - Degi)
                While (k2 >= pi2)
                    k2 = k2 - pi2
                End While

                If (k2 > DPai) Then
                    k2 = pi2 - k2
                End If

                If (k1 < k2) Then
                    MinX = X + r * Math.Cos(Deg1)
                Else
                    MinX = X + r * Math.Cos(Deg2)
                End If

            End If
            '#############################################
            '０ラジアン位置を求める
            Degi = 0
            ' The same test for angle 0, giving MaxX from the cosine of the nearer endpoint when 0
            ' is outside the arc.
            While (Degi >= Deg1)
                Degi = Degi - pi2
            End While
            Degi = Degi + pi2
            If (Deg1 <= Degi And Degi <= Deg2) Then
                MaxX = X + r
            Else
                Dim k1 As Double

                Dim k2 As Double

                k1 = Math.Abs(Deg1 - Degi)
                While (k1 >= pi2)
                    k1 = k1 - pi2
                End While

                If (k1 > DPai) Then
                    k1 = pi2 - k1
                End If

                k2 = Math.Abs(Deg2 - Degi)
                While (k2 >= pi2)
                    k2 = k2 - pi2
                End While

                If (k2 > DPai) Then
                    k2 = pi2 - k2
                End If

                If (k1 < k2) Then
                    MaxX = X + r * Math.Cos(Deg1)
                Else
                    MaxX = X + r * Math.Cos(Deg2)
                End If

            End If
            '###########################################
            '２７０度(DPai * 3 / 2)
            Degi = DPai * 3 / 2

            ' The same test for 1.5*pi, giving MinY from the sine of the nearer endpoint when that
            ' angle is outside the arc.
            While (Degi >= Deg1)
                Degi = Degi - pi2
            End While
            Degi = Degi + pi2
            If (Deg1 <= Degi And Degi <= Deg2) Then
                MinY = Y - r
            Else

                Dim k1 As Double

                Dim k2 As Double

                k1 = Math.Abs(Deg1 - Degi)
                While (k1 >= pi2)
                    k1 = k1 - pi2
                End While

                If (k1 > DPai) Then
                    k1 = pi2 - k1
                End If

                k2 = Math.Abs(Deg2 - Degi)
                While (k2 >= pi2)
                    k2 = k2 - pi2
                End While

                If (k2 > DPai) Then
                    k2 = pi2 - k2
                End If

                If (k1 < k2) Then
                    MinY = Y + r * Math.Sin(Deg1)
                Else
                    MinY = Y + r * Math.Sin(Deg2)
                End If

            End If

            '###########################################
            Degi = DPai / 2
            ' The same test for pi/2, giving MaxY.
            While (Degi >= Deg1)
                Degi = Degi - pi2
            End While

            Degi = Degi + pi2
            If (Deg1 <= Degi And Degi <= Deg2) Then
                MaxY = Y + r
            Else

                Dim k1 As Double

                Dim k2 As Double

                k1 = Math.Abs(Deg1 - Degi)
                While (k1 >= pi2)
                    k1 = k1 - pi2
                End While

                If (k1 > DPai) Then
                    k1 = pi2 - k1
                End If

                k2 = Math.Abs(Deg2 - Degi)
                While (k2 >= pi2)
                    k2 = k2 - pi2
                End While

                If (k2 > DPai) Then
                    k2 = pi2 - k2
                End If

                If (k1 < k2) Then
                    MaxY = Y + r * Math.Sin(Deg1)
                Else
                    MaxY = Y + r * Math.Sin(Deg2)
                End If

            End If
        End If
    End Sub

    '==================================================================
    'Name   : Clipping
    'Func   : 座標のクリッピングを行う
    'Rem    : 
    'Input  : Lx1 = 座標点Ｘ座標始点
    '         Ly1 = 座標点Ｙ座標始点
    '         Lx2 = 座標点Ｘ座標終点
    '         Ly2 = 座標点Ｙ座標終点    
    '         Cx1 = クリッピングレクト座標始点
    '         Cy1 = クリッピングレクト座標始点  
    '         Cx2 = クリッピングレクト座標終点
    '         Cy2 = クリッピングレクト座標終点 
    '         Iret = 判定ＯＫ時処理フラグ (0 = 座標は更新しない, 1 = 座標を更新する)
    'Output : Lx1 = 座標点Ｘ座標始点
    '         Ly1 = 座標点Ｙ座標始点
    '         Lx2 = 座標点Ｘ座標終点
    '         Ly2 = 座標点Ｙ座標終点
    'Return : Iret     0 = 直線はクリッピングされます
    '                 -1 = 直線はクリッピングされません
    '                  1 = 直線は一部クリッピングされます
    '==================================================================
    Public Shared Sub Clipping(ByRef Lx1 As Double, ByRef Ly1 As Double, ByRef Lx2 As Double, ByRef Ly2 As Double, _
                               ByVal Cx1 As Double, ByVal Cy1 As Double, ByVal Cx2 As Double, ByVal Cy2 As Double, ByRef Iret As Integer)
        ' Clips the segment to the rectangle with the Cohen–Sutherland outcode method. On entry a
        ' non-zero Iret asks for the clipped endpoints to be written back into Lx1..Ly2, and zero
        ' leaves them alone. On exit Iret is 0 when both endpoints are already inside, 1 when the
        ' segment had to be clipped, and -1 when it lies wholly outside.
        Dim code1 As Integer
        Dim code2 As Integer
        Dim code As Integer

        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        Dim xwindow1 As Double
        Dim ywindow1 As Double
        Dim xwindow2 As Double
        Dim ywindow2 As Double

        Dim dx As Double
        Dim dy As Double
        Dim Soeji As Double

        Dim x As Double
        Dim y As Double

        Dim IretSv As Integer

        IretSv = Iret

        x1 = Lx1
        y1 = Ly1
        x2 = Lx2
        y2 = Ly2

        xwindow1 = Cx1
        ywindow1 = Cy1
        xwindow2 = Cx2
        ywindow2 = Cy2

        ' The window corners may come in any order; sorting makes xwindow1 and ywindow1 the
        ' minima.
        If xwindow1 > xwindow2 Then
            Soeji = xwindow1
            xwindow1 = xwindow2
            xwindow2 = Soeji
        End If

        If ywindow1 > ywindow2 Then
            Soeji = ywindow1
            ywindow1 = ywindow2
            ywindow2 = Soeji
        End If

        ' Outcode bits: 1 left of the window, 2 right, 4 below, 8 above; 0 means inside.
        code1 = 0
        If x1 < xwindow1 Then
            code1 = code1 + 1
        End If
        If x1 > xwindow2 Then
            code1 = code1 + 2
        End If
        If y1 < ywindow1 Then
            code1 = code1 + 4
        End If
        If y1 > ywindow2 Then
            code1 = code1 + 8
        End If

        code2 = 0
        If x2 < xwindow1 Then
            code2 = code2 + 1
        End If
        If x2 > xwindow2 Then
            code2 = code2 + 2
        End If
        If y2 < ywindow1 Then
            code2 = code2 + 4
        End If
        If y2 > ywindow2 Then
            code2 = code2 + 8
        End If

        ' dx and dy come from the original endpoints; moved endpoints stay on the same line, so
        ' this slope serves every later intersection. A left or right bit reaches the x-edge
        ' formulas only when the other end is not beyond that same edge, so dx is non-zero there;
        ' the same holds for dy with the top and bottom bits.
        dx = x2 - x1
        dy = y2 - y1

        '================================================================
        Iret = 0
        If code1 = 0 And code2 = 0 Then
            Exit Sub
        End If

        Iret = 1
        ' Each round moves one outside endpoint onto the edge named by its lowest set bit and
        ' recomputes its code, since the new point may still lie beyond another edge. Both codes
        ' sharing a bit means both ends lie beyond the same edge, which rejects the segment.
        Do While ((code1 Or code2) > 0)
            If (code1 And code2) > 0 Then
                Iret = -1
                Exit Do
            End If

            If code1 > 0 Then
                code = code1
            Else
                code = code2
            End If

            ' Example: window (0,0)-(10,10) and segment (-5,5)-(5,5): code1=1, code2=0, dx=10,
            ' dy=0; the left edge gives x=0, y=5 with code 0, so the loop ends with Iret=1 and the
            ' segment (0,5)-(5,5).
            If (code And &H1) > 0 Then
                x = xwindow1
                y = y1 + dy * (x - x1) / dx
            ElseIf (code And 2) > 0 Then
                x = xwindow2
                y = y1 + dy * (x - x1) / dx
            ElseIf (code And 4) > 0 Then
                y = ywindow1
                x = x1 + dx * (y - y1) / dy
            ElseIf (code And 8) > 0 Then
                y = ywindow2
                x = x1 + dx * (y - y1) / dy
            End If

            Dim k As Integer
            k = 0

            If x < xwindow1 Then
                k = k + 1
            End If
            If x > xwindow2 Then
                k = k + 2
            End If
            If y < ywindow1 Then
                k = k + 4
            End If
            If y > ywindow2 Then
                k = k + 8
            End If

            If code = code1 Then
                x1 = x
                y1 = y
                code1 = k
            Else
                x2 = x
                y2 = y
                code2 = k
            End If
        Loop
        '================================================================
        If IretSv <> 0 Then
            ' Write-back depends only on the Iret passed in, so after a -1 result the caller's
            ' coordinates can receive endpoints that were partly moved before rejection.
            Lx1 = x1
            Ly1 = y1
            Lx2 = x2
            Ly2 = y2
        End If
    End Sub

    '==================================================================
    'Name   : GetPlaneEquation
    'Func   : ３点座標より平面方程式の係数A、B、C、D を求める
    'Rem    : 
    'Input  : x0 = 座標点Ｘ座標
    '         y0 = 座標点Ｙ座標
    '         z0 = 座標点Ｚ座標
    '         x1 = 座標点Ｘ座標
    '         y1 = 座標点Ｙ座標
    '         z1 = 座標点Ｚ座標
    '         x2 = 座標点Ｘ座標
    '         y2 = 座標点Ｙ座標
    '         z2 = 座標点Ｚ座標    
    'Output : Ka = 平面式係数A    
    '         Kb = 平面式係数B
    '         Kc = 平面式係数C
    '         Kd = 平面式係数D
    'Return : 
    '==================================================================
    Public Shared Function GetPlaneEquation(ByVal x0 As Double, ByVal y0 As Double, ByVal z0 As Double, _
                                            ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, _
                                            ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, _
                                            ByRef Ka As Double, ByRef Kb As Double, _
                                            ByRef Kc As Double, ByRef Kd As Double) As Boolean


        ' Coefficients of Ka*x+Kb*y+Kc*z+Kd=0 through the three points: (Ka,Kb,Kc) is the
        ' unnormalised cross product (P1-P0) x (P2-P0), and Kd puts the plane through P0. It
        ' always returns True; collinear points give all four coefficients 0. Example: (0,0,0),
        ' (1,0,0), (0,1,0) give 0, 0, 1, 0, the plane z=0, in the form CalcCrossLinePlane and
        ' PlanePointDist accept without normalising.
        Dim L As Double
        Dim M As Double
        Dim N As Double
        Dim P As Double
        Dim Q As Double
        Dim R As Double

        L = x1 - x0
        M = y1 - y0
        N = z1 - z0
        P = x2 - x0
        Q = y2 - y0
        R = z2 - z0
        Ka = M * R - N * Q
        Kb = N * P - L * R
        Kc = L * Q - M * P
        Kd = -(x0 * (M * R - N * Q) + y0 * (N * P - L * R) + z0 * (L * Q - M * P))

        GetPlaneEquation = True
    End Function

    ''' <summary>
    ''' Counterclockwise angle in radians from vector (Vx1,Vy1) to (Vx2,Vy2), from -pi/2 up to below
    ''' 3*pi/2; 0 when either vector is shorter than Zgosa.
    ''' </summary>
    Public Shared Function graAngle_2D(ByVal Vx1 As Double, ByVal Vy1 As Double, _
                           ByVal Vx2 As Double, ByVal Vy2 As Double) As Double


        Dim d_L1 As Double
        Dim d_L2 As Double
        Dim d_C As Double
        Dim d_Rad As Double

        Dim d_Sin1 As Double
        Dim d_Cos1 As Double
        Dim d_Sin2 As Double
        Dim d_Cos2 As Double
        Dim d_Cos As Double
        Dim d_Sin As Double
        Dim d_Tan As Double
        Dim i_Angle As Double


        d_L1 = 0.0
        d_L2 = 0.0
        d_C = 0.0
        d_Rad = 0.0

        d_Sin1 = 0.0
        d_Cos1 = 0.0
        d_Sin2 = 0.0
        d_Cos2 = 0.0
        d_Cos = 0.0
        d_Sin = 0.0
        d_Tan = 0.0
        i_Angle = 0.0


        d_L1 = System.Math.Sqrt(Vx1 * Vx1 + Vy1 * Vy1)
        d_L2 = System.Math.Sqrt(Vx2 * Vx2 + Vy2 * Vy2)

        If ((System.Math.Abs(d_L1) <= Zgosa) Or (System.Math.Abs(d_L2) <= Zgosa)) Then
            i_Angle = 0
        Else
            ' The Sin variables hold x over length and the Cos variables y over length; with them
            ' d_Cos is the dot product of the two unit vectors and d_Sin their 2D cross product,
            ' positive when the second vector lies counterclockwise of the first.
            d_Sin1 = Vx1 / d_L1
            d_Cos1 = Vy1 / d_L1
            d_Sin2 = Vx2 / d_L2
            d_Cos2 = Vy2 / d_L2
            d_Cos = d_Sin1 * d_Sin2 + d_Cos1 * d_Cos2
            d_Sin = d_Sin1 * d_Cos2 - d_Cos1 * d_Sin2

            ' A near-zero dot product is set to exactly plus or minus pi/2 (using the literal
            ' 3.141592654) rather than forming a huge tangent.
            If (System.Math.Abs(d_Cos) <= 0.0001) Then
                d_Rad = System.Math.Sign(d_Sin) * 3.141592654 / 2
                d_Cos = 0.0
            Else
                d_Tan = d_Sin / d_Cos
                d_Rad = System.Math.Atan(d_Tan)
            End If

            ' Atan covers only -pi/2..pi/2, so a negative dot product adds pi. Example: (1,0) to
            ' (0,1) gives d_Cos=0, d_Sin=1, hence pi/2; (1,0) to (-1,0) gives Atan 0 plus pi. A
            ' clockwise turn of 135 degrees comes out as about 3.93 rather than a negative angle.
            If (d_Sin <= 0.0 And d_Cos < 0.0) Then
                d_Rad = d_Rad + 3.141592654
            ElseIf (d_Sin >= 0.0 And d_Cos < 0.0) Then
                d_Rad = d_Rad + 3.141592654
            End If

            i_Angle = d_Rad
        End If

        Return i_Angle
    End Function

    ''' <summary>
    ''' Inverts a rigid transform laid out as CalcUVNMatrix builds it: the 3x3 block is transposed,
    ''' which is its inverse when its rows are orthonormal, and the new translation is minus the
    ''' transposed block times the old translation. Passing the result to Observation maps viewing
    ''' coordinates back to world coordinates; only rows 1 to 3 and columns 1 to 4 are read and
    ''' written.
    ''' </summary>
    Public Shared Sub InverseMatrix(ByVal MAT(,) As Double, ByRef Inv(,) As Double)
        ReDim Inv(4, 4)

        Inv(1, 1) = MAT(1, 1)
        Inv(1, 2) = MAT(2, 1)
        Inv(1, 3) = MAT(3, 1)
        Inv(2, 1) = MAT(1, 2)
        Inv(2, 2) = MAT(2, 2)
        Inv(2, 3) = MAT(3, 2)
        Inv(3, 1) = MAT(1, 3)
        Inv(3, 2) = MAT(2, 3)
        Inv(3, 3) = MAT(3, 3)
        Inv(1, 4) = -(MAT(1, 4) * Inv(1, 1) + MAT(2, 4) * Inv(1, 2) + MAT(3, 4) * Inv(1, 3))
        Inv(2, 4) = -(MAT(1, 4) * Inv(2, 1) + MAT(2, 4) * Inv(2, 2) + MAT(3, 4) * Inv(2, 3))
        Inv(3, 4) = -(MAT(1, 4) * Inv(3, 1) + MAT(2, 4) * Inv(3, 2) + MAT(3, 4) * Inv(3, 3))
    End Sub


    '直線と円の交点
    Public Shared Sub LineCircleCrossPoint(ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Lx2 As Double, ByVal Ly2 As Double, _
                        ByVal CX As Double, ByVal CY As Double, ByVal Rr As Double, _
                        ByVal R1 As Double, ByVal R2 As Double, _
                        ByRef Cx1 As Double, ByRef Cy1 As Double, ByRef Cx2 As Double, ByRef Cy2 As Double, ByRef Iret As Integer)

        ' Intersects the infinite line through (Lx1,Ly1)-(Lx2,Ly2) with the circle centred (CX,CY)
        ' of radius Rr and reports through Iret bit flags: 1 and 16 mark that a first and a second
        ' point exist, 2 and 32 that it lies within the segment's bounding box, 4 and 64 that it
        ' lies on the arc R1..R2 in radians (any point when R1 equals R2). Absent points are
        ' returned as (0,0).
        Dim dx1 As Double
        Dim dy1 As Double
        Dim dx2 As Double
        Dim dy2 As Double
        Dim X As Double
        Dim Y As Double
        Dim R As Double

        Dim Rs As Double
        Dim Re As Double

        Dim d_az As Double
        Dim d_bz As Double
        Dim d_cz As Double

        Dim d_dz As Double

        Dim d_a As Double
        Dim d_bd As Double
        Dim d_c As Double
        Dim d_t As Double
        Dim d_x1 As Double
        Dim d_y1 As Double
        Dim d_x2 As Double
        Dim d_y2 As Double

        Dim d_X1r As Double
        Dim d_Y1r As Double
        Dim d_temp As Double

        dx1 = Lx1
        dy1 = Ly1
        dx2 = Lx2
        dy2 = Ly2
        X = CX
        Y = CY
        R = Rr
        Rs = R1
        Re = R2

        Iret = 0

        d_x1 = 0
        d_y1 = 0
        d_x2 = 0
        d_y2 = 0

        ' The line is written as a*x+b*y+c=0 (d_az, d_bz, d_cz) and the circle as
        ' x^2+y^2+D*x+E*y+F=0 (d_dz, d_bd, d_a).
        d_az = dy1 - dy2
        d_bz = dx2 - dx1
        d_cz = dx1 * dy2 - dx2 * dy1
        d_dz = -2.0 * X
        d_bd = -2.0 * Y
        d_a = X * X + Y * Y - R * R
        '判別式を求める
        If (Math.Abs(d_az) >= Math.Abs(d_bz)) Then
            ' When |a| is at least |b| the line is steep, so x = -(b*y+c)/a is substituted and a
            ' quadratic in y is solved; dividing by the larger coefficient avoids a near-zero
            ' divisor. d_t, d_c and d_a become its coefficients and d_temp its discriminant.
            d_t = d_az * d_az + d_bz * d_bz
            d_c = 2.0 * d_bz * d_cz + d_az * d_az * d_bd - d_az * d_bz * d_dz
            d_a = d_cz * d_cz - d_az * d_cz * d_dz + d_az * d_az * d_a
            d_temp = d_c * d_c - 4.0 * d_t * d_a
            If (d_temp >= 0.0) Then
                ' Only an exactly zero discriminant gives a single tangent point; a negative one
                ' means the line misses and Iret stays 0.
                If (d_temp = 0.0) Then
                    Iret = Iret Or 1
                    d_y1 = -d_c / (2.0 * d_t)
                    d_x1 = -(d_bz * d_y1 + d_cz) / d_az
                Else
                    d_temp = Math.Sqrt(d_temp)
                    Iret = Iret Or 1
                    d_y1 = (-d_c + d_temp) / (2.0 * d_t)
                    d_x1 = -(d_bz * d_y1 + d_cz) / d_az
                    Iret = Iret Or 16
                    d_y2 = (-d_c - d_temp) / (2.0 * d_t)
                    d_x2 = -(d_bz * d_y2 + d_cz) / d_az
                End If
            End If
        Else
            ' Otherwise the line is flatter, so y is substituted instead and a quadratic in x is
            ' solved the same way.
            d_t = d_az * d_az + d_bz * d_bz
            d_c = 2.0 * d_az * d_cz + d_bz * d_bz * d_dz - d_az * d_bz * d_bd
            d_a = d_cz * d_cz - d_bz * d_cz * d_bd + d_bz * d_bz * d_a
            d_temp = d_c * d_c - 4.0 * d_t * d_a
            If (d_temp >= 0.0) Then
                If (d_temp = 0.0) Then
                    Iret = Iret Or 1
                    d_x1 = -d_c / (2.0 * d_t)
                    d_y1 = -(d_az * d_x1 + d_cz) / d_bz
                Else
                    d_temp = Math.Sqrt(d_temp)
                    Iret = Iret Or 1
                    d_x1 = (-d_c + d_temp) / (2.0 * d_t)
                    d_y1 = -(d_az * d_x1 + d_cz) / d_bz
                    Iret = Iret Or 16
                    d_x2 = (-d_c - d_temp) / (2.0 * d_t)
                    d_y2 = -(d_az * d_x2 + d_cz) / d_bz
                End If
            End If
        End If
        'X座標の判定を行う
        d_az = dx1
        d_bz = dy1
        d_a = dx2
        d_bd = dy2

        ' The variables now hold the segment's bounding box, d_az..d_a in x and d_bz..d_bd in y;
        ' the points already lie on the line, so being inside this box means lying on the segment.
        If (d_az > d_a) Then
            d_c = d_az
            d_az = d_a
            d_a = d_c
        End If

        If (d_bz > d_bd) Then
            d_c = d_bz
            d_bz = d_bd
            d_bd = d_c
        End If

        If ((Iret And 1) <> 0) Then
            If ((d_az <= d_x1 And d_x1 <= d_a) And (d_bz <= d_y1 And d_y1 <= d_bd)) Then
                Iret = Iret Or 2
            End If

            ' Equal start and end angles mean the whole circle; otherwise LineCircleCrossPointSub
            ' tests the point's angle about the centre.
            If (Rs = Re) Then
                Iret = Iret Or 4
            Else
                If (LineCircleCrossPointSub(d_x1, d_y1, X, Y, Rs, Re) <> 0) Then
                    Iret = Iret Or 4
                End If
            End If
        End If

        If ((Iret And 16) <> 0) Then
            If ((d_az <= d_x2 And d_x2 <= d_a) And (d_bz <= d_y2 And d_y2 <= d_bd)) Then
                Iret = Iret Or 32
            End If

            If (Rs = Re) Then
                Iret = Iret Or 64
            Else
                If (LineCircleCrossPointSub(d_x2, d_y2, X, Y, Rs, Re) <> 0) Then
                    Iret = Iret Or 64
                End If
            End If
        End If

        ' When both points exist and the first is farther from (Lx1,Ly1), the points swap and the
        ' flag nibbles exchange, so the 1, 2, 4 bits describe the point nearer the segment start.
        ' Example: Iret=83 (1|2|16|64): 83/16 rounds to 5, giving 1|4, and 83*16 And 240 is 48,
        ' giving 16|32, so Iret=53. The low nibble is at most 7, so CLng's rounding matches
        ' truncation.
        If ((Iret And 17) = 17) AndAlso ((d_x1 - dx1) * (d_x1 - dx1) + (d_y1 - dy1) * (d_y1 - dy1) > (d_x2 - dx1) * (d_x2 - dx1) + (d_y2 - dy1) * (d_y2 - dy1)) Then
            Iret = CInt((CLng(Iret / 16) And 15) Or (CLng(Iret * 16.0) And 240))

            d_X1r = d_x1
            d_Y1r = d_y1
            d_x1 = d_x2
            d_y1 = d_y2
            d_x2 = d_X1r
            d_y2 = d_Y1r
        End If

        Cx1 = d_x1
        Cy1 = d_y1
        Cx2 = d_x2
        Cy2 = d_y2
    End Sub

    ''' <summary>
    ''' Returns -1 when the direction from (CX,CY) to (X,Y) lies on the counterclockwise arc from R1
    ''' to R2 in radians, otherwise 0.
    ''' </summary>
    Private Shared Function LineCircleCrossPointSub(ByVal X As Double, ByVal Y As Double, ByVal CX As Double, ByVal CY As Double, ByVal R1 As Double, ByVal R2 As Double) As Integer
        Dim dx As Double
        Dim dy As Double
        Dim d_Deg As Double
        Dim k_Pai As Double
        Dim i_Ret As Integer

        If k_Pai = 0 Then
            k_Pai = Math.Atan(1) * 4
        End If
        dx = X - CX
        dy = Y - CY
        ' The angle uses Atan of the ratio with magnitude at most 1, so the divisor is the larger
        ' component; the result lies between -pi/4 and 7*pi/4.
        If (Math.Abs(dx) > Math.Abs(dy)) Then
            d_Deg = Math.Atan(dy / dx)
            If (dx < 0.0) Then
                d_Deg = d_Deg + k_Pai
            End If
        Else
            d_Deg = k_Pai / 2 - Math.Atan(dx / dy)
            If (dy < 0.0) Then
                d_Deg = d_Deg + k_Pai
            End If
        End If

        ' The loops shift the angle and R2 so both compare with R1 by plain inequalities. Example:
        ' R1=5.5, R2=0.5 turns R2 into about 6.78, an arc through 0; a point at 0.2 rad becomes
        ' about 6.48 and lies inside.
        While (d_Deg >= R1)
            d_Deg = d_Deg - k_Pai * 2
        End While

        d_Deg = d_Deg + k_Pai * 2
        While (R2 > R1)
            R2 = R2 - k_Pai * 2
        End While

        R2 = R2 + k_Pai * 2

        If (R1 <= d_Deg And d_Deg <= R2) Then
            i_Ret = -1
        Else
            i_Ret = 0
        End If

        Return i_Ret
    End Function

    ''' <summary>
    ''' Signed perpendicular distance from (Px,Py) to the line through the two points, positive when
    ''' the point lies left of the direction from the first point to the second. Example: line
    ''' (0,0)-(1,0) with point (0,2) gives A1=0, B1=1 and 2; the point (0,-2) gives -2. If the two
    ''' line points coincide within EPS, the unsigned distance to the first point is returned.
    ''' </summary>
    Public Shared Function LinePointDist(ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Lx2 As Double, ByVal Ly2 As Double, _
                          ByVal Px As Double, ByVal Py As Double) As Double
        Dim A1 As Double
        Dim B1 As Double
        Dim C1 As Double
        Dim D1 As Double
        A1 = -(Ly2 - Ly1)
        B1 = Lx2 - Lx1

        If Math.Abs(A1) <= EPS And Math.Abs(B1) <= EPS Then '2点がほぼ等しい

            C1 = System.Math.Sqrt((Px - Lx1) * (Px - Lx1) + (Py - Ly1) * (Py - Ly1))
        Else
            C1 = (A1 * Px + B1 * Py + (Lx1 * (Ly2 - Ly1) - Ly1 * (Lx2 - Lx1))) _
                 / System.Math.Sqrt(A1 * A1 + B1 * B1)
        End If

        D1 = C1
        Return D1
    End Function


    ''' <summary>
    ''' Distance from the point to the segment, only where the perpendicular foot falls on it: CPA
    ''' and CPB are dot products taken from each end, and both must be at least -0.00001; otherwise
    ''' Double.MaxValue is returned. The value keeps LinePointDist's sign. Example: segment
    ''' (0,0)-(4,0) with (2,-1) gives CPA=8, CPB=8 and -1; with (5,1), CPB=-4 and MaxValue.
    ''' </summary>
    Public Shared Function LinePointDistArea(ByVal Lx1 As Double, ByVal Ly1 As Double, _
                                             ByVal Lx2 As Double, ByVal Ly2 As Double, _
                                             ByVal Px As Double, ByVal Py As Double) As Double

        Dim CPA, CPB As Double
        Dim X1 As Double = Lx1
        Dim Y1 As Double = Ly1
        Dim X2 As Double = Lx2
        Dim Y2 As Double = Ly2
        Dim PX1 As Double = Px
        Dim PY1 As Double = Py
        Dim res As Double = System.Double.MaxValue

        CPA = (PX1 - X1) * (X2 - X1) + (PY1 - Y1) * (Y2 - Y1)
        CPB = (PX1 - X2) * (X1 - X2) + (PY1 - Y2) * (Y1 - Y2)
        If (CPA >= -0.00001 And CPB >= -0.00001) Then
            res = LinePointDist(X1, Y1, X2, Y2, PX1, PY1)
        End If

        Return res
    End Function


    ''' <summary>
    ''' Applies rows 1 to 3 of a matrix laid out as CalcUVNMatrix or InverseMatrix builds it: a
    ''' rotation by the 3x3 block plus the translation in column 4. The array must be indexable from
    ''' 1 to 3 by 1 to 4.
    ''' </summary>
    Public Shared Sub Observation(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal Qmat(,) As Double, _
                                  ByRef Tx As Double, ByRef Ty As Double, ByRef Tz As Double)
        Tx = x * Qmat(1, 1) + y * Qmat(1, 2) + z * Qmat(1, 3) + Qmat(1, 4)
        Ty = x * Qmat(2, 1) + y * Qmat(2, 2) + z * Qmat(2, 3) + Qmat(2, 4)
        Tz = x * Qmat(3, 1) + y * Qmat(3, 2) + z * Qmat(3, 3) + Qmat(3, 4)
    End Sub

    ''' <summary>
    ''' Signed distance from the point to the plane Ka*x+Kb*y+Kc*z+Kd=0, positive on the side the
    ''' normal (Ka,Kb,Kc) points to; dividing by the normal's length removes any scale in the
    ''' coefficients. A zero normal returns 0. Example: (0,0,2,0) and (0,0,3) give 6/2=3.
    ''' </summary>
    Public Shared Function PlanePointDist(ByVal Ka As Double, ByVal Kb As Double, ByVal Kc As Double, ByVal Kd As Double, _
                           ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double) As Double
        Dim t3 As Double
        Dim t4 As Double
        t3 = System.Math.Sqrt(Ka * Ka + Kb * Kb + Kc * Kc)
        If t3 <> 0 Then
            t4 = (Ka * Px + Kb * Py + Kc * Pz + Kd) / t3
        Else
            t4 = 0
        End If

        PlanePointDist = t4
    End Function


    ''' <summary>
    ''' Angle in degrees of the line through the two points, folded into -90..90, so opposite
    ''' directions give the same value. A zero dy returns 0 before dx is checked, so coincident
    ''' points give 0; a zero dx returns 90.
    ''' </summary>
    Public Shared Function PointPointDegree(ByVal Ox As Double, ByVal Oy As Double, ByVal Px As Double, ByVal Py As Double) As Double
        Dim d_PI As Double


        Dim dx As Double
        Dim dy As Double
        Dim d_deg As Double


        d_PI = Math.Atan(1) * 4
        dx = Px - Ox
        dy = Py - Oy

        If (dy = 0.0) Then
            d_deg = 0.0

            While (d_deg < -90)
                d_deg += 180.0
            End While

            While (d_deg > 90.0)
                d_deg -= 180.0
            End While

            PointPointDegree = d_deg
            Exit Function
        End If

        If (dx = 0.0) Then
            d_deg = 90.0

            While (d_deg < -90.0)
                d_deg += 180.0
            End While

            While (d_deg > 90.0)
                d_deg -= 180.0
            End While

            PointPointDegree = d_deg
            Exit Function
        End If

        ' Atan takes the ratio whose magnitude is at most 1, and the steep case uses 90 minus the
        ' complementary angle. Example: (0,0) to (1,2) gives 90-26.57=63.43; (0,0) to (-1,2) gives
        ' 90+26.57=116.57, which the loops below fold to -63.43.
        If (Math.Abs(dx) >= Math.Abs(dy)) Then
            d_deg = Math.Atan(dy / dx) * 180.0 / d_PI
        Else
            d_deg = 90.0 - Math.Atan(dx / dy) * 180.0 / d_PI
        End If

        While (d_deg < -90.0)
            d_deg += 180.0
        End While

        While (d_deg > 90.0)
            d_deg -= 180.0
        End While

        PointPointDegree = d_deg
    End Function

    ''' <summary>
    ''' Direction from (X1,Y1) to (X2,Y2) in degrees, from 0 up to below 360, counterclockwise from
    ''' +X. Differences under 0.0001 snap to the axis directions, and coincident points give 270.
    ''' </summary>
    Public Shared Function PointPointDegree360(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Dim Z_GOSA As Double = 0.0001
        Dim i_Deg As Double

        i_Deg = 0.0

        If (System.Math.Abs(X1 - X2) < Z_GOSA) Then
            If (Y1 < Y2) Then
                i_Deg = 90.0
            Else
                i_Deg = 270.0
            End If
        Else
            If (System.Math.Abs(Y1 - Y2) < Z_GOSA) Then
                If (X1 < X2) Then
                    i_Deg = 0.0
                Else
                    i_Deg = 180.0
                End If
            Else
                ' PointPointDegree yields only -90..90, so 180 is added when the target lies to
                ' the left and 360 when the result is still negative. Example: (0,0) to (-1,1):
                ' -45 plus 180 gives 135; (0,0) to (1,-1): -45 plus 360 gives 315.
                i_Deg = PointPointDegree(X1, Y1, X2, Y2)
                If (X2 < X1) Then
                    i_Deg = i_Deg + 180.0
                End If

                If (i_Deg < 0.0) Then
                    i_Deg = i_Deg + 360.0
                End If
            End If
        End If

        Return i_Deg
    End Function

    ''' <summary>
    ''' Euclidean distance between two 2D points.
    ''' </summary>
    Public Shared Function PointPointDist(ByVal Ox As Double, ByVal Oy As Double, ByVal Px As Double, ByVal Py As Double) As Double
        Dim D As Double
        D = System.Math.Sqrt((Px - Ox) * (Px - Ox) + (Py - Oy) * (Py - Oy))
        Return D
    End Function

    ''' <summary>
    ''' Euclidean distance between two 3D points.
    ''' </summary>
    Public Shared Function PointPointDist3D(ByVal Ox As Double, ByVal Oy As Double, ByVal Oz As Double, ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double) As Double
        Dim D As Double
        D = System.Math.Sqrt((Px - Ox) * (Px - Ox) + (Py - Oy) * (Py - Oy) + (Pz - Oz) * (Pz - Oz))
        Return D
    End Function


    '==================================================================
    'Name   : Rotate
    'Func   : 回転座標計算関数
    'Rem    : 
    'Input  : CX = 円中心座標
    '         CY = 円中心座標
    '         Deg = 回転角度
    '         Rx = 元座標
    '         Ry = 元座標         
    'Output : Rx = 回転後座標
    '         Ry = 回転後座標
    '          
    'Return : 
    '==================================================================
    Public Shared Sub Rotate(ByVal CX As Double, ByVal CY As Double, ByVal Deg As Double, ByRef Rx As Double, ByRef Ry As Double)
        ' Rotates (Rx,Ry) in place by Deg degrees counterclockwise about (CX,CY) with the standard
        ' 2D rotation of its offset from the centre. Example: centre (0,0), point (1,0), Deg=90
        ' gives (0,1) up to rounding in Cos.
        Dim d_cx As Double
        Dim d_cy As Double
        Dim d_x As Double
        Dim d_y As Double
        Dim rad As Double
        Dim sinr As Double
        Dim cosr As Double
        Dim x1 As Double, y1 As Double
        Dim x As Double
        Dim y As Double

        d_cx = CX
        d_cy = CY
        d_x = Rx
        d_y = Ry

        ' Degrees-to-radians factor, pi/180.
        rad = System.Math.Atan(1) * 4 / 180

        sinr = Math.Sin(Deg * rad)
        cosr = Math.Cos(Deg * rad)
        x1 = d_cx + (d_x - d_cx) * cosr - (d_y - d_cy) * sinr
        y1 = d_cy + (d_x - d_cx) * sinr + (d_y - d_cy) * cosr

        x = x1
        y = y1
        Rx = x
        Ry = y
    End Sub

    ''' <summary>
    ''' Scales the vector in place to unit length; a zero vector stays (0,0,0) instead of becoming
    ''' NaN.
    ''' </summary>
    Public Shared Sub TransUnit(ByRef Vx As Double, ByRef Vy As Double, ByRef Vz As Double)
        Dim k_I As Double

        k_I = Math.Sqrt(Vx ^ 2 + Vy ^ 2 + Vz ^ 2)
        If k_I = 0 Then
            Vx = 0
            Vy = 0
            Vz = 0
        Else
            Vx = Vx / k_I
            Vy = Vy / k_I
            Vz = Vz / k_I
        End If

    End Sub

End Class
End Namespace
