' Shared 2D and 3D geometry routines for points, lines, segments, planes, circles and arcs. Each
' takes coordinates as separate Double arguments and hands results back through ByRef parameters
' or a status code. No instance state is kept; the only shared value touched is Native.Ratio,
' which the arc-to-arc routine sets to π on first use. Several routines build on one another:
' circle fitting uses the point-to-line and distance helpers, arc-to-arc filtering uses
' getArcAngle (which uses getLineAngle), degree arc extents place endpoints with rotateZ_Point,
' and line-to-arc uses isAngleInArc. Transform matrices are built by getCoordinateSystemMatrix,
' applied by transformPoint and reversed by invertMatrix; degree and radian routines are mixed.
Namespace App.Resources
Public Class Geometry
    ''' <summary>
    ''' Tolerance for the "line parallel to plane" test in lineToPlaneIntersection and for treating
    ''' a line as a single point in pointToLineDistance.
    ''' </summary>
    Private Const _clsMath_DISTANCE_LIMIT As Double = 0.00001
    ''' <summary>
    ''' Finer tolerance for the line determinant and on-segment length test, zero-length vectors in
    ''' getVectorAngle, and equal start and end angles in getArcExtentsRadians.
    ''' </summary>
    Private Const _clsMath_NORMAL_LIMIT As Double = 0.000001

    ''' <summary>
    ''' Rotates (x, y, z) by angle degrees about the axis through (ax0, ay0, az0) and (ax1, ay1,
    ''' az1), writing the result to nx, ny, nz. It shifts the point so the axis passes through the
    ''' origin, applies the axis-angle rotation matrix with a unit axis, then shifts back. Positive
    ''' angles turn counterclockwise when viewed from the second axis point looking toward the
    ''' first. Example: (1, 0, 0) about (0, 0, 0)-(0, 0, 1) by 90 gives (0, 1, 0).
    ''' </summary>
    Public Shared Sub clsMath_rotatePointAroundAxis(ByVal x As Double, ByVal y As Double, ByVal z As Double, _
                                                    ByVal ax0 As Double, ByVal ay0 As Double, ByVal az0 As Double, _
                                                    ByVal ax1 As Double, ByVal ay1 As Double, ByVal az1 As Double, _
                                                    ByVal angle As Double, _
                                                    ByRef nx As Double, ByRef ny As Double, ByRef nz As Double)
        Dim s As Double
        Dim c As Double
        Dim xx As Double
        Dim yy As Double
        Dim zz As Double, xd As Double, yd As Double, zd As Double, dd As Double
        Dim rad As Double

        Dim px As Double
        Dim py As Double
        Dim pz As Double

        ' Degrees-to-radians factor; Atan(1) * 4 is π, so this is π / 180.
        rad = Math.Atan(1.0) * 4 / 180.0
        s = Math.Sin(angle * rad)
        c = Math.Cos(angle * rad)

        'Translate
        px = x - ax0
        py = y - ay0
        pz = z - az0

        'Normalize direction vector
        xd = ax1 - ax0
        yd = ay1 - ay0
        zd = az1 - az0

        ' The axis direction must be unit length for the matrix terms below; an unnormalised axis
        ' would scale the point as well as turn it.
        dd = Math.Sqrt(xd * xd + yd * yd + zd * zd)

        xd /= dd
        yd /= dd
        zd /= dd

        ' Each row of the rotation matrix: the axis outer product weighted by (1 - c), plus c on
        ' the diagonal and ±s times an axis component off the diagonal. With axis (0, 0, 1), c = 0
        ' and s = 1, the first row reduces to xx = -py and the second to yy = px.
        xx = px * (xd * xd * (1 - c) + c) + py * (yd * xd * (1 - c) - zd * s) + pz * (zd * xd * (1 - c) + yd * s)
        yy = px * (xd * yd * (1 - c) + zd * s) + py * (yd * yd * (1 - c) + c) + pz * (zd * yd * (1 - c) - xd * s)
        zz = px * (xd * zd * (1 - c) - yd * s) + py * (yd * zd * (1 - c) + xd * s) + pz * (zd * zd * (1 - c) + c)

        'Translate back
        xx += ax0
        yy += ay0
        zz += az0

        ' The inputs are ByVal copies, so a caller may pass the same variables as input and output
        ' without the partial results interfering.
        nx = xx
        ny = yy
        nz = zz
    End Sub

    ''' <summary>
    ''' Intersects circle 1 (cx1, cy1, r1) with circle 2 (cx2, cy2, r2), then keeps only points
    ''' whose direction from each centre, in degrees from getArcAngle, lies inside that circle's
    ''' angle window. It returns how many points survive (0, 1 or 2); a single survivor is always in
    ''' x1, y1. A window whose bounds are both 0 means the whole circle. A window whose start
    ''' exceeds its end wraps through 0/360.
    ''' </summary>
    Public Shared Function clsMath_arcToArcIntersection(ByVal cx1 As Double, ByVal cy1 As Double, ByVal r1 As Double, _
                                                        ByVal sweep_angle0 As Double, ByVal sweep_angle1 As Double, _
                                                        ByVal cx2 As Double, ByVal cy2 As Double, ByVal r2 As Double, _
                                                        ByVal arc_angle0 As Double, ByVal arc_angle1 As Double, _
                                                        ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Integer

        Dim returnValue As Integer
        Dim Tolerance As Double = 0.0001
        Dim isGoodPoint1 As Boolean
        Dim isGoodPoint2 As Boolean
        Dim dOffsetAngle As Double
        Dim dCentreDistance As Double = 0
        Dim dCosTheta As Double = 0
        Dim dTangent As Double = 0
        Dim dPointAngle As Double
        Dim dx As Double = 0
        Dim dy As Double = 0
        Dim xx As Double

        dOffsetAngle = 0
        dPointAngle = 0
        isGoodPoint1 = False
        isGoodPoint2 = False

        ' Native.Ratio serves as π in this routine; it is filled on the first call that finds it
        ' zero, and later calls reuse the stored value.
        If (Native.Ratio = 0.0) Then
            Native.Ratio = Math.Atan(1.0) * 4
        End If

        returnValue = 0

        dCentreDistance = Math.Sqrt(Math.Pow(cx1 - cx2, 2.0) + Math.Pow(cy1 - cy2, 2.0))
        ' Centres closer than 0.0001 on both axes count as concentric: the result is 0 and x1, y1,
        ' x2, y2 are left as the caller passed them.
        If (Math.Abs(cx1 - cx2) < Tolerance And Math.Abs(cy1 - cy2) < Tolerance) Then Return returnValue

        ' Centres too far apart, one circle wholly inside the other, or a zero radius: no
        ' intersection; the outputs are again left untouched.
        If (dCentreDistance > r1 + r2 Or dCentreDistance < Math.Abs(r1 - r2) Or r1 * r2 = 0) Then Return returnValue

        ' Law of cosines at centre 1 gives the angle between the centre line and each intersection
        ' point. Example: r1 = 5, r2 = 5, distance 8 gives (25 + 64 - 25) / 80 = 0.8.
        dCosTheta = (Math.Pow(r1, 2.0) + Math.Pow(dCentreDistance, 2.0) - Math.Pow(r2, 2.0)) / (2 * r1 * dCentreDistance)

        ' Cosine is turned into a tangent and back into an angle: 0.8 gives tan 0.6 / 0.8 = 0.75
        ' and about 0.6435 rad (36.87°). A negative cosine gives a negative result, and adding π
        ' moves it to the obtuse angle. A cosine of exactly 0 makes the tangent infinite, and Atan
        ' returns π/2.
        dTangent = Math.Sqrt(1 - Math.Pow(dCosTheta, 2.0)) / dCosTheta
        dOffsetAngle = Math.Atan(dTangent)
        If (dOffsetAngle < 0) Then
            dOffsetAngle += Native.Ratio
        End If

        ' Direction from centre 1 to centre 2 in radians, corrected into the left half when dx is
        ' negative. A near-vertical centre line is handled separately because dy / dx would blow
        ' up.
        dx = cx2 - cx1
        dy = cy2 - cy1

        If (Math.Abs(dx) > Tolerance) Then
            dPointAngle = Math.Atan(dy / dx)
            If (dx < 0) Then
                dPointAngle += Native.Ratio
            End If
        Else
            If (dy > 0) Then
                dPointAngle = Native.Ratio / 2
            End If
            If (dy < 0) Then
                dPointAngle = Native.Ratio * 1.5
            End If
        End If

        ' The two candidates sit on circle 1 at the centre-line direction plus and minus the
        ' offset. Continuing the example with centres (0, 0) and (8, 0): (4, 3) and (4, -3).
        x1 = cx1 + r1 * Math.Cos(dPointAngle + dOffsetAngle)
        y1 = cy1 + r1 * Math.Sin(dPointAngle + dOffsetAngle)
        x2 = cx1 + r1 * Math.Cos(dPointAngle - dOffsetAngle)
        y2 = cy1 + r1 * Math.Sin(dPointAngle - dOffsetAngle)

        ' Tangent circles give coincident candidates, so only the first is counted and tangency
        ' yields at most one point.
        If (Math.Abs(x1 - x2) < Tolerance And Math.Abs(y1 - y2) < Tolerance) Then
            isGoodPoint1 = True
            isGoodPoint2 = False
        Else
            isGoodPoint1 = True
            isGoodPoint2 = True
        End If

        ' First candidate against circle 1's window, angle measured from centre 1.
        If (isGoodPoint1 = True) Then
            If Not (sweep_angle0 = 0 And sweep_angle1 = 0) Then
                xx = clsMath_getArcAngle(cx1, cy1, x1, y1)
                If (sweep_angle0 > sweep_angle1) Then
                    ' Wrapping window example: sweep 300 to 60 accepts 330 and 30 but rejects 90.
                    If Not ((sweep_angle0 <= xx And xx <= 360) OrElse (0 <= xx And xx <= sweep_angle1)) Then
                        isGoodPoint1 = False
                    End If
                ElseIf Not (sweep_angle0 <= xx And xx <= sweep_angle1) Then
                    isGoodPoint1 = False
                End If
            End If
        End If

        ' Same candidate against circle 2's window, angle measured from centre 2, so a point must
        ' lie on both arcs to survive.
        If (isGoodPoint1 = True) Then
            If Not (arc_angle0 = 0 And arc_angle1 = 0) Then
                xx = clsMath_getArcAngle(cx2, cy2, x1, y1)
                If (arc_angle0 > arc_angle1) Then
                    If Not ((arc_angle0 <= xx And xx <= 360) OrElse (0 <= xx And xx <= arc_angle1)) Then
                        isGoodPoint1 = False
                    End If
                ElseIf Not (arc_angle0 <= xx And xx <= arc_angle1) Then
                    isGoodPoint1 = False
                End If
            End If
        End If

        ' The second candidate passes through the same two window tests.
        If (isGoodPoint2 = True) Then
            If Not (sweep_angle0 = 0 And sweep_angle1 = 0) Then
                xx = clsMath_getArcAngle(cx1, cy1, x2, y2)
                If (sweep_angle0 > sweep_angle1) Then
                    If Not ((sweep_angle0 <= xx And xx <= 360) OrElse (0 <= xx And xx <= sweep_angle1)) Then
                        isGoodPoint2 = False
                    End If
                ElseIf Not (sweep_angle0 <= xx And xx <= sweep_angle1) Then
                    isGoodPoint2 = False
                End If
            End If
        End If

        If (isGoodPoint2 = True) Then
            If Not (arc_angle0 = 0 And arc_angle1 = 0) Then
                xx = clsMath_getArcAngle(cx2, cy2, x2, y2)
                If (arc_angle0 > arc_angle1) Then
                    If Not ((arc_angle0 <= xx And xx <= 360) OrElse (0 <= xx And xx <= arc_angle1)) Then
                        isGoodPoint2 = False
                    End If
                ElseIf Not (arc_angle0 <= xx And xx <= arc_angle1) Then
                    isGoodPoint2 = False
                End If
            End If
        End If

        ' When only the second candidate survives it is copied into x1, y1, so a count of 1 always
        ' means the first pair. x2, y2 still hold the raw second candidate whatever the count.
        If (isGoodPoint1 And isGoodPoint2) Then
            returnValue = 2
        ElseIf (isGoodPoint1) Then
            returnValue = 1
        ElseIf (isGoodPoint2) Then
            returnValue = 1
            x1 = x2
            y1 = y2
        Else
            returnValue = 0
        End If

        Return returnValue
    End Function

    'Returns -1 if the segments are parallel, 0 if the intersection lies on both
    'segments, 1 otherwise. (Ix, Iy) receives the intersection point.
    Public Shared Function clsMath_lineToLineSegmentIntersection(ByVal Lx0 As Double, ByVal Ly0 As Double, ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Sx0 As Double, ByVal Sy0 As Double, ByVal Sx1 As Double, ByVal Sy1 As Double, ByRef Ix As Double, ByRef Iy As Double) As Integer

        Dim dLa As Double
        Dim dLb As Double
        Dim dLc As Double
        Dim dSa As Double
        Dim dSb As Double
        Dim dSc As Double
        Dim dDn As Double
        Dim dIntersectX As Double
        Dim dIntersectY As Double
        Dim tmp As Double
        Dim dl0 As Double
        Dim dl1 As Double
        Dim dl As Double
        Dim dlead0 As Integer
        Dim dlead1 As Integer
        Dim Lflag As Integer = 0

        ' Each line's endpoints are reordered so x increases. This does not change either line,
        ' but in the parallel case the returned point is L's leftmost endpoint.
        If (Lx0 > Lx1) Then
            tmp = Lx0
            Lx0 = Lx1
            Lx1 = tmp
            tmp = Ly0
            Ly0 = Ly1
            Ly1 = tmp
        End If

        If (Sx0 > Sx1) Then
            tmp = Sx0
            Sx0 = Sx1
            Sx1 = tmp
            tmp = Sy0
            Sy0 = Sy1
            Sy1 = tmp
        End If

        ' Both lines are put in the form a x + b y + c = 0, with (a, b) normal to the line; dDn is
        ' the determinant of the two normals and is zero for parallel lines.
        dLa = Ly1 - Ly0
        dLb = -(Lx1 - Lx0)
        dLc = Ly0 * (Lx1 - Lx0) - Lx0 * (Ly1 - Ly0)
        dSa = Sy1 - Sy0
        dSb = -(Sx1 - Sx0)
        dSc = Sy0 * (Sx1 - Sx0) - Sx0 * (Sy1 - Sy0)
        dDn = dLa * dSb - dSa * dLb

        ' Parallel or coincident within 1e-6: the intersection reported is L's first endpoint
        ' after sorting.
        If (Math.Abs(dDn) <= _clsMath_NORMAL_LIMIT) Then
            Lflag = (-1)
            dIntersectX = Lx0
            dIntersectY = Ly0
        Else
            ' Cramer's rule. Example: L (0, 0)-(2, 2) gives (2, -2, 0), and S (0, 2)-(2, 0) gives
            ' (-2, -2, 4). Then dDn = -8 and Ix = (-2·4 - 0) / -8 = 1, Iy = (0 - 2·4) / -8 = 1.
            dIntersectX = (dLb * dSc - dSb * dLc) / dDn
            dIntersectY = (dSa * dLc - dLa * dSc) / dDn

            dlead0 = 0
            dlead1 = 0

            ' On-segment test: the distances from the intersection to both endpoints add up to the
            ' segment length, within 1e-6, only when it lies between them. L is checked first,
            ' then S, and only both passing gives 0.
            dl0 = Math.Sqrt((Lx0 - dIntersectX) * (Lx0 - dIntersectX) + (Ly0 - dIntersectY) * (Ly0 - dIntersectY))
            dl1 = Math.Sqrt((Lx1 - dIntersectX) * (Lx1 - dIntersectX) + (Ly1 - dIntersectY) * (Ly1 - dIntersectY))
            dl = Math.Sqrt((Lx1 - Lx0) * (Lx1 - Lx0) + (Ly1 - Ly0) * (Ly1 - Ly0))
            If (Math.Abs(dl - (dl0 + dl1)) <= _clsMath_NORMAL_LIMIT) Then dlead0 = 1

            dl0 = Math.Sqrt((Sx0 - dIntersectX) * (Sx0 - dIntersectX) + (Sy0 - dIntersectY) * (Sy0 - dIntersectY))
            dl1 = Math.Sqrt((Sx1 - dIntersectX) * (Sx1 - dIntersectX) + (Sy1 - dIntersectY) * (Sy1 - dIntersectY))
            dl = Math.Sqrt((Sx1 - Sx0) * (Sx1 - Sx0) + (Sy1 - Sy0) * (Sy1 - Sy0))
            If (Math.Abs(dl - (dl0 + dl1)) <= _clsMath_NORMAL_LIMIT) Then dlead1 = 1

            If (dlead0 = 1 And dlead1 = 1) Then
                Lflag = 0
            Else
                Lflag = 1
            End If
        End If

        Ix = dIntersectX
        Iy = dIntersectY
        Return Lflag
    End Function

    'Plane given as Pa * x + Pb * y + Pc * z + Pd = 0.
    'Returns -1 with the intersection point, 0 if the line is parallel to the plane.
    Public Shared Function clsMath_lineToPlaneIntersection(ByVal Lx0 As Double, ByVal Ly0 As Double, ByVal Lz0 As Double, _
        ByVal Lx1 As Double, ByVal Ly1 As Double, ByVal Lz1 As Double, _
        ByVal Pa As Double, ByVal Pb As Double, ByVal Pc As Double, ByVal Pd As Double, _
        ByRef Ix As Double, ByRef Iy As Double, ByRef Iz As Double) As Integer

        Dim Lflag As Integer
        Dim a As Double, b As Double, t As Double
        Dim Lv1x As Double = Lx1 - Lx0
        Dim Lv1y As Double = Ly1 - Ly0
        Dim Lv1z As Double = Lz1 - Lz0

        ' a is the plane normal dotted with the line direction, and b is minus the plane
        ' expression at the first point. So t = b / a places the hit at first point + t ·
        ' direction, with t = 0 at the first point and t = 1 at the second. Any t is accepted, so
        ' the line is unbounded. Example: (0, 0, -1)-(0, 0, 1) with plane z = 0 gives a = 2, b =
        ' 1, t = 0.5, point (0, 0, 0).
        a = Pa * Lv1x + Pb * Lv1y + Pc * Lv1z
        b = -(Pa * Lx0 + Pb * Ly0 + Pc * Lz0 + Pd)

        ' When the line runs parallel within 1e-5, Ix, Iy and Iz are not assigned and keep the
        ' caller's values.
        If (Math.Abs(a) < _clsMath_DISTANCE_LIMIT) Then
            Lflag = 0
        Else
            t = b / a

            'Intersection is at point Lo + t * Ld
            Ix = Lx0 + Lv1x * t
            Iy = Ly0 + Lv1y * t
            Iz = Lz0 + Lv1z * t

            Lflag = (-1)
        End If

        Return Lflag
    End Function

    ''' <summary>
    ''' Normal of the plane holding the line through (lx0, ly0, lz0)-(lx1, ly1, lz1) and the point
    ''' (px, py, pz): the cross product of the line direction with the vector from the line start to
    ''' the point. It is not normalised; its length is twice the triangle's area, and it is zero
    ''' when the point lies on the line. Example: line (0, 0, 0)-(1, 0, 0) with point (0, 1, 0)
    ''' gives (0, 0, 1).
    ''' </summary>
    Public Shared Sub clsMath_getPlaneToLineNormal(ByVal lx0 As Double, ByVal ly0 As Double, ByVal lz0 As Double, ByVal lx1 As Double, ByVal ly1 As Double, ByVal lz1 As Double, ByVal px As Double, ByVal py As Double, ByVal pz As Double, _
                                           ByRef nx As Double, ByRef ny As Double, ByRef nz As Double)

        Dim Ax As Double
        Dim Ay As Double
        Dim Az As Double
        Dim Bx As Double
        Dim By As Double
        Dim Bz As Double
        Dim Cx As Double
        Dim Cy As Double
        Dim Cz As Double

        Ax = lx1 - lx0
        Ay = ly1 - ly0
        Az = lz1 - lz0

        Bx = px - lx0
        By = py - ly0
        Bz = pz - lz0

        Cx = Ay * Bz - Az * By
        Cy = Az * Bx - Ax * Bz
        Cz = Ax * By - Ay * Bx

        nx = Cx
        ny = Cy
        nz = Cz

    End Sub

    ''' <summary>
    ''' Newell's method for triangle A, B, C. The normal's direction follows the vertex order, and
    ''' for a triangle it equals (B - A) × (C - A), as in findPlanarEquation. XI = -N·A makes N·X +
    ''' XI = 0 for every point X on the plane. Example: A (0, 0, 0), B (1, 0, 0), C (0, 1, 0) give N
    ''' = (0, 0, 1) and XI = 0.
    ''' </summary>
    Public Shared Sub clsMath_perpendicularNormalVector3D(ByVal Ax As Double, ByVal Ay As Double, ByVal Az As Double, _
   ByVal Bx As Double, ByVal By As Double, ByVal Bz As Double, _
   ByVal Cx As Double, ByVal Cy As Double, ByVal Cz As Double, _
   ByRef N1 As Double, ByRef N2 As Double, ByRef N3 As Double, _
   ByRef XI As Double)

        N1 = (Ay - By) * (Az + Bz) + (By - Cy) * (Bz + Cz) + (Cy - Ay) * (Cz + Az)
        N2 = (Az - Bz) * (Ax + Bx) + (Bz - Cz) * (Bx + Cx) + (Cz - Az) * (Cx + Ax)
        N3 = (Ax - Bx) * (Ay + By) + (Bx - Cx) * (By + Cy) + (Cx - Ax) * (Cy + Ay)
        XI = -((N1 * Ax) + (N2 * Ay) + (N3 * Az))
    End Sub

    ''' <summary>
    ''' Moves P by distance along the unit direction from A to B; a negative distance moves it the
    ''' opposite way. Horizontal and vertical directions are set exactly without a square root.
    ''' </summary>
    Public Shared Sub clsMath_movePointAlongLine(ByVal Px As Double, ByVal Py As Double, _
                                                 ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, _
                                                 ByVal distance As Double, _
                                                 ByRef kpx As Double, ByRef kpy As Double)

        Dim x_dx As Double = Bx - Ax
        Dim y_dy As Double = By - Ay
        Dim kp1 As Double
        Dim kp2 As Double
        Dim S As Double

        ' This branch also catches coincident A and B; y_dy is then not positive, so P moves along
        ' (0, -1).
        If ((x_dx = 0)) Then

            If ((y_dy > 0)) Then
                kp1 = 0
                kp2 = 1
            Else
                kp1 = 0
                kp2 = -1
            End If

        ElseIf ((y_dy = 0)) Then

            If ((x_dx > 0)) Then
                kp1 = 1
                kp2 = 0
            Else
                kp1 = (-1)
                kp2 = 0
            End If

        Else
            ' Example: A (0, 0), B (3, 4) gives S = 5 and unit direction (0.6, 0.8); P (1, 1)
            ' moved by 10 lands at (7, 9).
            S = Math.Sqrt(x_dx * x_dx + y_dy * y_dy)
            kp1 = x_dx / S
            kp2 = y_dy / S
        End If

        kpx = Px + distance * kp1
        kpy = Py + distance * kp2
    End Sub

    Public Shared Sub clsMath_movePointAlongLine3D(ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double, _
                                                   ByVal Ax As Double, ByVal Ay As Double, ByVal Az As Double, _
                                                   ByVal Bx As Double, ByVal By As Double, ByVal Bz As Double, _
                                                   ByVal distance As Double, _
                                                   ByRef kpx As Double, ByRef kpy As Double, ByRef kpz As Double)

        Dim dx As Double, dy As Double, dz As Double, scale As Double
        Dim nx As Double = Px
        Dim ny As Double = Py
        Dim nz As Double = Pz

        ' A zero distance, or coincident A and B (scale 0), returns P unchanged; otherwise scale
        ' becomes distance per unit of AB, so the move is exactly distance long.
        If (distance <> 0) Then
            dx = Bx - Ax
            dy = By - Ay
            dz = Bz - Az
            scale = Math.Sqrt(dx * dx + dy * dy + dz * dz)
            If (scale <> 0) Then
                scale = distance / scale
                nx = Px + dx * scale
                ny = Py + dy * scale
                nz = Pz + dz * scale
            End If
        End If

        kpx = nx
        kpy = ny
        kpz = nz
    End Sub

    Public Shared Function clsMath_getClosestPointsBetweenLines(ByVal Ax As Double, ByVal Ay As Double, ByVal Az As Double, _
                                                                ByVal Ux As Double, ByVal Uy As Double, ByVal Uz As Double, _
                                                                ByVal Bx As Double, ByVal By As Double, ByVal Bz As Double, _
                                                                ByVal Vx As Double, ByVal Vy As Double, ByVal Vz As Double, _
                                                                ByRef Px As Double, ByRef Py As Double, ByRef Pz As Double, _
                                                                ByRef Qx As Double, ByRef Qy As Double, ByRef Qz As Double) As Boolean
        Dim lastT As Double = 0.1
        Dim t As Double
        Dim lastS As Double = 0.1
        Dim s As Double

        For i As Long = 1 To 100
            t = ((Bx + lastS * Vx) * Ux + (By + lastS * Vy) * Uy + (Bz + lastS * Vz) * Uz - Ax * Ux - Ay * Uy - Az * Uz) / (Math.Pow(Ux, 2.0) + Math.Pow(Uy, 2.0) + Math.Pow(Uz, 2.0))
            s = ((Ax + t * Ux) * Vx + (Ay + t * Uy) * Vy + (Az + t * Uz) * Vz - Bx * Vx - By * Vy - Bz * Vz) / (Math.Pow(Vx, 2.0) + Math.Pow(Vy, 2.0) + Math.Pow(Vz, 2.0))
            If (Math.Abs(lastT - t) <= 0.0001 And Math.Abs(lastS - s) <= 0.0001) Then
                Exit For
            End If
            lastT = t
            lastS = s
        Next

        Px = Ax + t * Ux
        Py = Ay + t * Uy
        Pz = Az + t * Uz
        Qx = Bx + s * Vx
        Qy = By + s * Vy
        Qz = Bz + s * Vz
        Return True
    End Function

    Public Shared Function clsMath_getCircleFromThreePoints(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, _
                                                            ByRef cx As Double, ByRef cy As Double, ByRef radius As Double) As Boolean
        Dim coefD As Double, coefE As Double, coefF As Double
        Dim result As Boolean
        Dim p1x As Double, p1y As Double, p2x As Double, p2y As Double, p3x As Double, p3y As Double
        Dim midDistance As Double = 0
        Dim denominator As Double = 0
        Dim numerator1 As Double = 0
        Dim numerator2 As Double = 0
        Dim numerator3 As Double

        coefD = 0
        coefE = 0
        coefF = 0

        ' Each coordinate is passed through Format with a pattern from StringTable and read back
        ' with Val. All later arithmetic, and so cx, cy and radius, uses these re-read values.
        p1x = Val(Format(x1, StringTable.ReadSegment15914()))
        p1y = Val(Format(y1, StringTable.ReadSegment15914()))
        p2x = Val(Format(x2, StringTable.ReadSegment15914()))
        p2y = Val(Format(y2, StringTable.ReadSegment15914()))
        p3x = Val(Format(x3, StringTable.ReadSegment15914()))
        p3y = Val(Format(y3, StringTable.ReadSegment15914()))

        result = True
        ' The third point lies within 0.0001 of the line through the first two: the points are
        ' treated as collinear, the result is False and cx, cy, radius are not assigned.
        If (Math.Abs(clsMath_pointToLineDistance(p1x, p1y, p2x, p2y, p3x, p3y)) <= 0.0001) Then
            result = False
        Else
            ' If the third point is exactly half the first-two distance from their midpoint, the
            ' first two points form a diameter and the centre is that midpoint. Example: (0, 0),
            ' (2, 0), (1, 1) give midpoint (1, 0), 1 away from (1, 1), which is half of 2, so the
            ' radius is 1.
            midDistance = STC_XY_Distance((p1x + p2x) / 2, (p1y + p2y) / 2, p3x, p3y)
            If midDistance <> 1.79769313486231E+308 AndAlso Math.Abs(midDistance - STC_XY_Distance(p1x, p1y, p2x, p2y) / 2) <= 0.0001 Then
                radius = midDistance
                cx = (p1x + p2x) / 2
                cy = (p1y + p2y) / 2
            Else
                ' General case, with the circle x² + y² + D x + E y + F = 0. Subtracting its
                ' equations at p1 and p2 from p3 gives numerator1 = D(x1 - x3) + E(y1 - y3) and
                ' numerator3 = D(x2 - x3) + E(y2 - y3). Scaling the second by (y1 - y3) / (y2 -
                ' y3) removes E, so D = (numerator1 - numerator2) / denominator.
                If (Math.Abs(p2y - p3y) < 0.0001) Then
                    denominator = p2x - p3x
                ElseIf ((p2x - p3x) * (p1y - p3y) = 0) Then
                    denominator = p1x - p3x
                Else
                    denominator = p1x - p3x - (p2x - p3x) * (p1y - p3y) / (p2y - p3y)
                End If

                numerator1 = Math.Pow(p3x, 2.0) - Math.Pow(p1x, 2.0) + Math.Pow(p3y, 2.0) - Math.Pow(p1y, 2.0)
                ' When p2 and p3 share y, numerator3 holds D(x2 - x3) alone. Here numerator2 =
                ' numerator1 - numerator3, so dividing by the denominator x2 - x3 yields D
                ' directly.
                If (Math.Abs(p2y - p3y) < 0.0001) Then
                    numerator2 = numerator1 - (Math.Pow(p3x, 2.0) - Math.Pow(p2x, 2.0) + Math.Pow(p3y, 2.0) - Math.Pow(p2y, 2.0))
                Else
                    numerator2 = (Math.Pow(p3x, 2.0) - Math.Pow(p2x, 2.0) + Math.Pow(p3y, 2.0) - Math.Pow(p2y, 2.0)) * (p1y - p3y) / (p2y - p3y)
                End If

                ' Example: (0, 0), (4, 0), (0, 2) give denominator -4, numerator1 4, numerator2
                ' -12, so D = 16 / -4 = -4. Then E = (-12 + 16) / -2 = -2 and F = 0, so the centre
                ' is (2, 1) and the radius is √5.
                coefD = (numerator1 - numerator2) / denominator
                numerator3 = Math.Pow(p3x, 2.0) - Math.Pow(p2x, 2.0) + Math.Pow(p3y, 2.0) - Math.Pow(p2y, 2.0)
                ' E is back-substituted from whichever difference equation has a usable nonzero y
                ' difference.
                If (Math.Abs(p2y - p3y) < 0.0001) Then
                    coefE = (numerator1 - coefD * (p1x - p3x)) / (p1y - p3y)
                Else
                    coefE = (numerator3 - coefD * (p2x - p3x)) / (p2y - p3y)
                End If

                ' F comes from plugging p1 into the circle equation. The centre is (-D/2, -E/2)
                ' and the radius is √(D²/4 + E²/4 - F), by completing the square.
                coefF = -(Math.Pow(p1x, 2.0) + Math.Pow(p1y, 2.0) + coefD * p1x + coefE * p1y)
                cx = -(coefD / 2)
                cy = -(coefE / 2)
                radius = Math.Sqrt(Math.Pow(coefD, 2.0) / 4 + Math.Pow(coefE, 2.0) / 4 - coefF)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Builds a right-handed frame from u and v. Row 3 is u × v (local z), row 2 is z × u (local
    ''' y), and row 1 is y × z (local x, along u). Example: u = (1, 0, 0), v = (0, 1, 0) give the
    ''' identity rotation.
    ''' </summary>
    Public Shared Sub clsMath_getCoordinateSystemMatrix(ByVal ux As Double, ByVal uy As Double, ByVal uz As Double, _
                                                        ByVal vx As Double, ByVal vy As Double, ByVal vz As Double, _
                                                        ByVal ox As Double, ByVal oy As Double, ByVal oz As Double, _
                                                        ByRef matrix(,) As Double)
        Dim length As Double
        Dim row As Integer
        Dim col As Integer

        ' The 5 × 5 array is used from index 1. Rows and columns 1 to 3 hold the rotation, and
        ' column 4 holds the translation; index 0 and row 4 stay zero.
        matrix = New Double(4, 4) {}
        For row = 0 To 4
            For col = 0 To 4
                matrix(row, col) = 0
            Next
        Next

        matrix(3, 1) = uy * vz - uz * vy
        matrix(3, 2) = uz * vx - ux * vz
        matrix(3, 3) = ux * vy - uy * vx

        matrix(2, 1) = matrix(3, 2) * uz - matrix(3, 3) * uy
        matrix(2, 2) = matrix(3, 3) * ux - matrix(3, 1) * uz
        matrix(2, 3) = matrix(3, 1) * uy - matrix(3, 2) * ux

        matrix(1, 1) = matrix(2, 2) * matrix(3, 3) - matrix(2, 3) * matrix(3, 2)
        matrix(1, 2) = matrix(2, 3) * matrix(3, 1) - matrix(2, 1) * matrix(3, 3)
        matrix(1, 3) = matrix(2, 1) * matrix(3, 2) - matrix(2, 2) * matrix(3, 1)

        ' Each axis row is scaled to unit length. A zero row, which occurs when u and v are
        ' parallel, stays zero.
        For row = 1 To 3
            length = Math.Sqrt(matrix(row, 1) * matrix(row, 1) + matrix(row, 2) * matrix(row, 2) + matrix(row, 3) * matrix(row, 3))
            If (length <> 0) Then
                matrix(row, 1) = matrix(row, 1) / length
                matrix(row, 2) = matrix(row, 2) / length
                matrix(row, 3) = matrix(row, 3) / length
            End If
        Next

        ' Column 4 is minus the rotation times the origin, so transforming o gives (0, 0, 0).
        ' Example: identity axes with origin (5, 0, 0) give column 4 = (-5, 0, 0), and (6, 0, 0)
        ' maps to (1, 0, 0).
        matrix(1, 4) = -(ox * matrix(1, 1) + oy * matrix(1, 2) + oz * matrix(1, 3))
        matrix(2, 4) = -(ox * matrix(2, 1) + oy * matrix(2, 2) + oz * matrix(2, 3))
        matrix(3, 4) = -(ox * matrix(3, 1) + oy * matrix(3, 2) + oz * matrix(3, 3))
    End Sub

    Public Shared Sub clsMath_getPerpendicularFoot(ByVal Px As Double, ByVal Py As Double, _
                                                   ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, _
                                                   ByRef Fx As Double, ByRef Fy As Double)
        Dim a1 As Double = By - Ay
        Dim b1 As Double = -(Bx - Ax)
        Dim c1 As Double = Ay * (Bx - Ax) - Ax * (By - Ay)
        Dim a2 As Double = -b1
        Dim b2 As Double = a1
        Dim c2 As Double = Px * b1 - Py * a1
        Dim det As Double = a1 * b2 - a2 * b1

        Fx = (b1 * c2 - b2 * c1) / det
        Fy = (a2 * c1 - a1 * c2) / det
    End Sub

    ''' <summary>
    ''' Value per unit distance from point 1 to point 2, extended by the distance from point 2 to
    ''' point 3. Distances are unsigned, so a point 3 on either side of point 2 gets the same
    ''' increase. Example: 10 at (0, 0) and 20 at (2, 0) give 25 at (3, 0), and also 25 at (1, 0).
    ''' Coincident points 1 and 2 give slope 0 and value3 = value2.
    ''' </summary>
    Public Shared Sub clsMath_interpolateValue(ByVal x1 As Double, ByVal y1 As Double, ByVal value1 As Double, _
                                               ByVal x2 As Double, ByVal y2 As Double, ByVal value2 As Double, _
                                               ByVal x3 As Double, ByVal y3 As Double, ByRef value3 As Double)
        Dim distance12 As Double
        clsMath_getTwoPointDistance(x1, y1, x2, y2, distance12)
        Dim distance23 As Double
        Dim slope As Double
        If (distance12 = 0) Then
            slope = 0
        Else
            slope = (value2 - value1) / distance12
        End If
        clsMath_getTwoPointDistance(x2, y2, x3, y3, distance23)
        value3 = value2 + distance23 * slope
    End Sub

    Public Shared Sub clsMath_getTwoPointDistance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef distance As Double)
        distance = Math.Sqrt(Math.Pow(x2 - x1, 2.0) + Math.Pow(y2 - y1, 2.0))
    End Sub

    'Angles in degrees.
    Public Shared Sub clsMath_getArcExtents(ByVal cx As Double, ByVal cy As Double, ByVal radius As Double, _
                                            ByVal startAngle As Double, ByVal endAngle As Double, _
                                            ByRef minX As Double, ByRef minY As Double, ByRef maxX As Double, ByRef maxY As Double)
        Dim angle0 As Double = 0
        Dim angle1 As Double = 0
        Dim px0 As Double = 0
        Dim px1 As Double
        Dim py0 As Double = 0
        px1 = 0
        Dim py1 As Double = 0

        ' Bounds start at opposite extremes so the first endpoint always replaces them.
        minX = 1.79769313486231E+308
        maxX = -1.79769313486231E+308
        minY = 1.79769313486231E+308
        maxY = -1.79769313486231E+308

        ' Start and end both 0 is treated as a full circle.
        If (startAngle = 0 And endAngle = 0) Then
            minX = cx - radius
            minY = cy - radius
            maxX = cx + radius
            maxY = cy + radius
        Else
            ' The two loops fold the angle into [0, 360): 450 becomes 90, -30 becomes 330, and 360
            ' becomes 0.
            angle0 = startAngle
            Do While angle0 > 0
                angle0 -= 360
            Loop
            Do While angle0 < 0
                angle0 += 360
            Loop
            ' The endpoint is found by turning the 0° point (cx + radius, cy) about the centre by
            ' the folded angle.
            px0 = cx + radius
            py0 = cy
            clsMath_rotateZ_Point(cx, cy, angle0, px0, py0)
            If (minX > px0) Then minX = px0
            If (minY > py0) Then minY = py0
            If (maxX < px0) Then maxX = px0
            If (maxY < py0) Then maxY = py0

            angle1 = endAngle
            Do While angle1 > 0
                angle1 -= 360
            Loop
            Do While angle1 < 0
                angle1 += 360
            Loop
            px1 = cx + radius
            py1 = cy
            clsMath_rotateZ_Point(cx, cy, angle1, px1, py1)
            If (minX > px1) Then minX = px1
            If (minY > py1) Then minY = py1
            If (maxX < px1) Then maxX = px1
            If (maxY < py1) Then maxY = py1

            ' When start exceeds end after folding, the arc passes through 0°, so the right
            ' extreme is always included. The top, left and bottom extremes are added if they lie
            ' after the start or before the end. Example: 300 to 30 adds only maxX beyond the two
            ' endpoints.
            If (angle0 > angle1) Then
                maxX = cx + radius
                If (angle0 < 90) Then maxY = cy + radius
                If (angle0 < 180) Then minX = cx - radius
                If (angle0 < 270) Then minY = cy - radius
                If (90 < angle1) Then maxY = cy + radius
                If (180 < angle1) Then minX = cx - radius
                If (270 < angle1) Then minY = cy - radius
            Else
                ' Without wrap, a cardinal point counts only if strictly between start and end; 0°
                ' never is, so maxX then comes from the endpoints.
                If (angle0 < 90 And 90 < angle1) Then maxY = cy + radius
                If (angle0 < 180 And 180 < angle1) Then minX = cx - radius
                If (angle0 < 270 And 270 < angle1) Then minY = cy - radius
            End If
        End If
    End Sub

    'Angles in radians.
    Public Shared Sub clsMath_getArcExtentsRadians(ByVal cx As Double, ByVal cy As Double, ByVal radius As Double, _
                                                   ByVal startAngle As Double, ByVal endAngle As Double, _
                                                   ByRef minX As Double, ByRef minY As Double, ByRef maxX As Double, ByRef maxY As Double)
        Dim delta0 As Double, delta1 As Double, twoPi As Double, pi As Double, quadrant As Double
        Dim arcMaxX As Double, arcMaxY As Double, arcMinX As Double, arcMinY As Double
        Dim arcStart As Double = startAngle
        Dim arcEnd As Double = endAngle

        ' Start and end within 1e-6 of each other are treated as a full circle.
        If (Math.Abs(arcStart - arcEnd) <= _clsMath_NORMAL_LIMIT) Then
            arcMinX = cx - radius
            arcMinY = cy - radius
            arcMaxX = cx + radius
            arcMaxY = cy + radius
        Else
            pi = Math.Atan(1.0) * 4
            twoPi = pi * 2
            ' arcEnd is moved by whole turns until it lies between arcStart and one full turn
            ' after it, so the span is within [0, 2π].
            Do While arcStart > arcEnd
                arcEnd += twoPi
            Loop
            Do While arcEnd - arcStart > twoPi
                arcEnd -= twoPi
            Loop

            'Left
            quadrant = pi
            ' The cardinal angle is shifted by whole turns so it can be compared with [arcStart,
            ' arcEnd]; if it falls inside, the arc reaches the circle's extreme on that side.
            Do While quadrant >= arcStart
                quadrant -= twoPi
            Loop
            quadrant += twoPi
            If (arcStart <= quadrant And quadrant <= arcEnd) Then
                arcMinX = cx - radius
            Else
                ' Otherwise the extreme lies at whichever endpoint is angularly nearer this
                ' direction, with both gaps folded into [0, π]. Example: an arc from 0.1 to 1.0
                ' rad gives gaps to π of about 3.04 and 2.14, so minX = cx + radius·cos(1.0).
                delta0 = Math.Abs(arcStart - quadrant)
                Do While delta0 >= twoPi
                    delta0 -= twoPi
                Loop
                If (delta0 > pi) Then delta0 = twoPi - delta0
                delta1 = Math.Abs(arcEnd - quadrant)
                Do While delta1 >= twoPi
                    delta1 -= twoPi
                Loop
                If (delta1 > pi) Then delta1 = twoPi - delta1
                If (delta0 < delta1) Then
                    arcMinX = cx + radius * Math.Cos(arcStart)
                Else
                    arcMinX = cx + radius * Math.Cos(arcEnd)
                End If
            End If

            'Right
            quadrant = 0
            ' Right side, the same steps with 0 rad. In the same example the cardinal angle
            ' becomes 2π, and the gaps fold to 0.1 and 1.0, so maxX comes from the start,
            ' cos(0.1).
            Do While quadrant >= arcStart
                quadrant -= twoPi
            Loop
            quadrant += twoPi
            If (arcStart <= quadrant And quadrant <= arcEnd) Then
                arcMaxX = cx + radius
            Else
                delta0 = Math.Abs(arcStart - quadrant)
                Do While delta0 >= twoPi
                    delta0 -= twoPi
                Loop
                If (delta0 > pi) Then delta0 = twoPi - delta0
                delta1 = Math.Abs(arcEnd - quadrant)
                Do While delta1 >= twoPi
                    delta1 -= twoPi
                Loop
                If (delta1 > pi) Then delta1 = twoPi - delta1
                If (delta0 < delta1) Then
                    arcMaxX = cx + radius * Math.Cos(arcStart)
                Else
                    arcMaxX = cx + radius * Math.Cos(arcEnd)
                End If
            End If

            'Bottom
            quadrant = pi * 3 / 2
            ' Bottom uses 3π/2 and, for a missed extreme, the sine of the nearer endpoint.
            Do While quadrant >= arcStart
                quadrant -= twoPi
            Loop
            quadrant += twoPi
            If (arcStart <= quadrant And quadrant <= arcEnd) Then
                arcMinY = cy - radius
            Else
                delta0 = Math.Abs(arcStart - quadrant)
                Do While delta0 >= twoPi
                    delta0 -= twoPi
                Loop
                If (delta0 > pi) Then delta0 = twoPi - delta0
                delta1 = Math.Abs(arcEnd - quadrant)
                Do While delta1 >= twoPi
                    delta1 -= twoPi
                Loop
                If (delta1 > pi) Then delta1 = twoPi - delta1
                If (delta0 < delta1) Then
                    arcMinY = cy + radius * Math.Sin(arcStart)
                Else
                    arcMinY = cy + radius * Math.Sin(arcEnd)
                End If
            End If

            'Top
            quadrant = pi / 2
            ' Top uses π/2, again with sines for y.
            Do While quadrant >= arcStart
                quadrant -= twoPi
            Loop
            quadrant += twoPi
            If (arcStart <= quadrant And quadrant <= arcEnd) Then
                arcMaxY = cy + radius
            Else
                delta0 = Math.Abs(arcStart - quadrant)
                Do While delta0 >= twoPi
                    delta0 -= twoPi
                Loop
                If (delta0 > pi) Then delta0 = twoPi - delta0
                delta1 = Math.Abs(arcEnd - quadrant)
                Do While delta1 >= twoPi
                    delta1 -= twoPi
                Loop
                If (delta1 > pi) Then delta1 = twoPi - delta1
                If (delta0 < delta1) Then
                    arcMaxY = cy + radius * Math.Sin(arcStart)
                Else
                    arcMaxY = cy + radius * Math.Sin(arcEnd)
                End If
            End If
        End If

        ' All four bounds are written together, so every path assigns each output exactly once.
        minX = arcMinX
        minY = arcMinY
        maxX = arcMaxX
        maxY = arcMaxY
    End Sub

    'result: 0 = inside, 1 = clipped, -1 = outside. When result is non-zero on entry the points are updated.
    Public Shared Sub clsMath_clipLineToRectangle(ByRef x0 As Double, ByRef y0 As Double, ByRef x1 As Double, ByRef y1 As Double, _
                                                  ByVal rx0 As Double, ByVal ry0 As Double, ByVal rx1 As Double, ByVal ry1 As Double, _
                                                  ByRef result As Integer)
        Dim code As Integer, code0 As Integer, code1 As Integer, codeOut As Integer
        Dim cx0 As Double, cy0 As Double, cx1 As Double, cy1 As Double
        Dim minX As Double, minY As Double, maxX As Double, maxY As Double, tmp As Double
        Dim dx As Double, dy As Double
        Dim clipX As Double, clipY As Double
        Dim updatePoints As Integer = result

        ' The segment is clipped on working copies, so the caller's coordinates change only in the
        ' write-back at the end.
        cx0 = x0
        cy0 = y0
        cx1 = x1
        cy1 = y1
        minX = rx0
        minY = ry0
        maxX = rx1
        maxY = ry1

        ' Rectangle corners may arrive in either order and are sorted into min and max.
        If (minX > maxX) Then
            tmp = minX
            minX = maxX
            maxX = tmp
        End If
        If (minY > maxY) Then
            tmp = minY
            minY = maxY
            maxY = tmp
        End If

        ' Cohen–Sutherland outcodes: 1 left of minX, 2 right of maxX, 4 below minY, 8 above maxY;
        ' 0 means inside.
        code0 = 0
        If (cx0 < minX) Then code0 += 1
        If (cx0 > maxX) Then code0 += 2
        If (cy0 < minY) Then code0 += 4
        If (cy0 > maxY) Then code0 += 8

        code1 = 0
        If (cx1 < minX) Then code1 += 1
        If (cx1 > maxX) Then code1 += 2
        If (cy1 < minY) Then code1 += 4
        If (cy1 > maxY) Then code1 += 8

        result = 0
        If Not (code0 = 0 And code1 = 0) Then
            dx = cx1 - cx0
            dy = cy1 - cy0
            result = 1
            Do While code0 <> 0 Or code1 <> 0
                ' A shared bit means both ends lie beyond the same edge, so the segment is
                ' rejected with -1. Any clipping already done stays in the copies and is written
                ' back if requested.
                If ((code0 And code1) <> 0) Then
                    result = -1
                    Exit Do
                End If

                ' The first endpoint still outside is clipped, moving it along the original
                ' direction dx, dy onto the edge line.
                If (code0 <> 0) Then
                    code = code0
                Else
                    code = code1
                End If

                ' The chosen end is beyond this edge and, with no shared bit, the other end is
                ' not. So dx is nonzero for the left and right cases, and dy for the below and
                ' above cases.
                If ((code And 1) <> 0) Then
                    clipX = minX
                    clipY = cy0 + dy * (clipX - cx0) / dx
                ElseIf ((code And 2) <> 0) Then
                    clipX = maxX
                    clipY = cy0 + dy * (clipX - cx0) / dx
                ElseIf ((code And 4) <> 0) Then
                    clipY = minY
                    clipX = cx0 + dx * (clipY - cy0) / dy
                ElseIf ((code And 8) <> 0) Then
                    clipY = maxY
                    clipX = cx0 + dx * (clipY - cy0) / dy
                End If

                ' The clipped point's new outcode drives the loop until both codes are 0 or a
                ' rejection occurs. Example: rectangle (0, 0)-(10, 10) and segment (-5, 5)-(5, 5)
                ' clip to (0, 5)-(5, 5) with result 1.
                codeOut = 0
                If (clipX < minX) Then codeOut += 1
                If (clipX > maxX) Then codeOut += 2
                If (clipY < minY) Then codeOut += 4
                If (clipY > maxY) Then codeOut += 8

                ' code0 and code1 cannot both be nonzero and equal here, as that would have been
                ' rejected, so this comparison identifies which end was clipped.
                If (code = code0) Then
                    cx0 = clipX
                    cy0 = clipY
                    code0 = codeOut
                Else
                    cx1 = clipX
                    cy1 = clipY
                    code1 = codeOut
                End If
            Loop
        End If

        If (updatePoints <> 0) Then
            x0 = cx0
            y0 = cy0
            x1 = cx1
            y1 = cy1
        End If
    End Sub

    ''' <summary>
    ''' The normal is (B - A) × (C - A) and kp4 = -normal·A, so kp1 x + kp2 y + kp3 z + kp4 = 0
    ''' holds at A, B and C. This is the same coefficient form that lineToPlaneIntersection and
    ''' pointToPlaneDistance take. It returns True even for collinear points, whose coefficients are
    ''' all zero. Example: (0, 0, 1), (1, 0, 1), (0, 1, 1) give (0, 0, 1, -1), the plane z = 1.
    ''' </summary>
    Public Shared Function clsMath_findPlanarEquation(ByVal Ax As Double, ByVal Ay As Double, ByVal Az As Double, _
                                          ByVal Bx As Double, ByVal By As Double, ByVal Bz As Double, _
                                          ByVal Cx As Double, ByVal Cy As Double, ByVal Cz As Double, _
                                          ByRef kp1 As Double, ByRef kp2 As Double, ByRef kp3 As Double, ByRef kp4 As Double) As Boolean
        Dim abx As Double, aby As Double, abz As Double
        Dim acx As Double, acy As Double, acz As Double

        abx = Bx - Ax
        aby = By - Ay
        abz = Bz - Az
        acx = Cx - Ax
        acy = Cy - Ay
        acz = Cz - Az

        kp1 = aby * acz - abz * acy
        kp2 = abz * acx - abx * acz
        kp3 = abx * acy - aby * acx
        kp4 = -(Ax * (aby * acz - abz * acy) + Ay * (abz * acx - abx * acz) + Az * (abx * acy - aby * acx))
        Return True
    End Function

    ''' <summary>
    ''' Signed angle in radians turning from a to b, counterclockwise positive, from Atan(cross /
    ''' dot) of the unit vectors. Results lie in (-π/2, 3π/2]: clockwise turns under 90° are
    ''' negative, and turns past 90° either way are shifted by π. A zero-length input returns 0.
    ''' </summary>
    Public Shared Function clsMath_getVectorAngle(ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double) As Double
        Dim lengthA As Double = 0
        Dim angle As Double, ux As Double, uy As Double
        Dim lengthB As Double = 0
        Dim vx As Double, vy As Double
        Dim dot As Double = 0
        Dim result As Double
        Dim cross As Double = 0
        Dim ratio As Double = 0

        result = 0
        lengthA = Math.Sqrt(ax * ax + ay * ay)
        lengthB = Math.Sqrt(bx * bx + by * by)

        If Not (Math.Abs(lengthA) <= _clsMath_NORMAL_LIMIT Or Math.Abs(lengthB) <= _clsMath_NORMAL_LIMIT) Then
            ux = ax / lengthA
            uy = ay / lengthA
            vx = bx / lengthB
            vy = by / lengthB
            dot = ux * vx + uy * vy
            cross = ux * vy - uy * vx
            ' Perpendicular vectors (dot near 0) take ±π/2 from the sign of the cross product
            ' instead of dividing by a tiny dot.
            If (Math.Abs(dot) <= 0.0001) Then
                angle = Math.Sign(cross) * 3.141592654 / 2
            Else
                ratio = cross / dot
                angle = Math.Atan(ratio)
            End If
            ' Both branches add π whenever the vectors are more than 90° apart, moving Atan's
            ' (-π/2, π/2) into the opposite half. Example: a = (1, 0), b = (-1, 1) give ratio -1,
            ' -π/4 + π = 3π/4; b = (-1, -1) gives 5π/4.
            If (cross <= 0 And dot < 0) Then
                angle += 3.141592654
            ElseIf (cross >= 0 And dot < 0) Then
                angle += 3.141592654
            End If
            result = angle
        End If

        Return result
    End Function

    ''' <summary>
    ''' Inverts a rigid transform [R | t] as [Rᵀ | -Rᵀ t], which is the true inverse when rows 1 to
    ''' 3 are orthonormal, as getCoordinateSystemMatrix produces. Example: identity axes with column
    ''' 4 (-5, 0, 0) invert to column 4 (5, 0, 0), taking (1, 0, 0) back to (6, 0, 0).
    ''' </summary>
    Public Shared Sub clsMath_invertMatrix(ByVal matrix(,) As Double, ByRef inverse(,) As Double)
        inverse = New Double(4, 4) {}
        inverse(1, 1) = matrix(1, 1)
        inverse(1, 2) = matrix(2, 1)
        inverse(1, 3) = matrix(3, 1)
        inverse(2, 1) = matrix(1, 2)
        inverse(2, 2) = matrix(2, 2)
        inverse(2, 3) = matrix(3, 2)
        inverse(3, 1) = matrix(1, 3)
        inverse(3, 2) = matrix(2, 3)
        inverse(3, 3) = matrix(3, 3)
        inverse(1, 4) = -(matrix(1, 4) * inverse(1, 1) + matrix(2, 4) * inverse(1, 2) + matrix(3, 4) * inverse(1, 3))
        inverse(2, 4) = -(matrix(1, 4) * inverse(2, 1) + matrix(2, 4) * inverse(2, 2) + matrix(3, 4) * inverse(2, 3))
        inverse(3, 4) = -(matrix(1, 4) * inverse(3, 1) + matrix(2, 4) * inverse(3, 2) + matrix(3, 4) * inverse(3, 3))
    End Sub

    'flags: 1/16 = first/second point exists, 2/32 = on the segment, 4/64 = on the arc.
    'The point nearer to (x1, y1) is returned first.
    Public Shared Sub clsMath_lineToArcIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, _
                                                    ByVal cx As Double, ByVal cy As Double, ByVal radius As Double, _
                                                    ByVal startAngle As Double, ByVal endAngle As Double, _
                                                    ByRef ix0 As Double, ByRef iy0 As Double, ByRef ix1 As Double, ByRef iy1 As Double, _
                                                    ByRef flags As Integer)
        Dim qa As Double, qb As Double, a As Double, b As Double, c As Double, qc As Double
        Dim d As Double, e As Double, f As Double, disc As Double
        Dim px0 As Double, py0 As Double, px1 As Double, py1 As Double
        Dim sx0 As Double, sy0 As Double, sx1 As Double, sy1 As Double, tmp As Double

        flags = 0
        px0 = 0
        py0 = 0
        px1 = 0
        py1 = 0

        ' The line through the two points becomes a x + b y + c = 0, and the circle becomes x² +
        ' y² + d x + e y + f = 0.
        a = y1 - y2
        b = x2 - x1
        c = x1 * y2 - x2 * y1
        d = -2 * cx
        e = -2 * cy
        f = cx * cx + cy * cy - radius * radius

        ' The larger of a and b is solved for, so a horizontal or vertical line never divides by
        ' its zero coefficient. With |a| ≥ |b|, x = -(b y + c) / a is substituted, giving (a² +
        ' b²) y² + qb y + qc = 0; the other branch swaps the roles of x and y.
        If (Math.Abs(a) >= Math.Abs(b)) Then
            qa = a * a + b * b
            qb = 2 * b * c + a * a * e - a * b * d
            qc = c * c - a * c * d + a * a * f
            disc = qb * qb - 4 * qa * qc
            If (disc >= 0) Then
                ' Only an exactly zero discriminant is a tangent with a single point; tiny
                ' positive values give two nearly equal points.
                If (disc = 0) Then
                    flags = flags Or 1
                    py0 = -qb / (2 * qa)
                    px0 = -(b * py0 + c) / a
                Else
                    disc = Math.Sqrt(disc)
                    flags = flags Or 1
                    ' The + root goes first and the - root second; the order is settled later by
                    ' distance from (x1, y1).
                    py0 = (-qb + disc) / (2 * qa)
                    px0 = -(b * py0 + c) / a
                    flags = flags Or 16
                    py1 = (-qb - disc) / (2 * qa)
                    px1 = -(b * py1 + c) / a
                End If
            End If
        Else
            qa = a * a + b * b
            qb = 2 * a * c + b * b * d - a * b * e
            qc = c * c - b * c * e + b * b * f
            disc = qb * qb - 4 * qa * qc
            If (disc >= 0) Then
                If (disc = 0) Then
                    flags = flags Or 1
                    px0 = -qb / (2 * qa)
                    py0 = -(a * px0 + c) / b
                Else
                    disc = Math.Sqrt(disc)
                    flags = flags Or 1
                    px0 = (-qb + disc) / (2 * qa)
                    py0 = -(a * px0 + c) / b
                    flags = flags Or 16
                    px1 = (-qb - disc) / (2 * qa)
                    py1 = -(a * px1 + c) / b
                End If
            End If
        End If

        ' The segment test uses the axis-aligned box of the endpoints; since candidates lie on the
        ' line, being inside the box means lying on the segment.
        sx0 = x1
        sy0 = y1
        sx1 = x2
        sy1 = y2
        If (sx0 > sx1) Then
            tmp = sx0
            sx0 = sx1
            sx1 = tmp
        End If
        If (sy0 > sy1) Then
            tmp = sy0
            sy0 = sy1
            sy1 = tmp
        End If

        If ((flags And 1) <> 0) Then
            If (sx0 <= px0 And px0 <= sx1 And (sy0 <= py0 And py0 <= sy1)) Then
                flags = flags Or 2
            End If
            ' Equal start and end angles count as a full circle; otherwise isAngleInArc decides,
            ' in radians.
            If (startAngle = endAngle) Then
                flags = flags Or 4
            ElseIf (clsMath_isAngleInArc(px0, py0, cx, cy, startAngle, endAngle) <> 0) Then
                flags = flags Or 4
            End If
        End If

        If ((flags And 16) <> 0) Then
            If (sx0 <= px1 And px1 <= sx1 And (sy0 <= py1 And py1 <= sy1)) Then
                flags = flags Or 32
            End If
            If (startAngle = endAngle) Then
                flags = flags Or 64
            ElseIf (clsMath_isAngleInArc(px1, py1, cx, cy, startAngle, endAngle) <> 0) Then
                flags = flags Or 64
            End If
        End If

        ' If both points exist and the first is farther from (x1, y1), the points swap and the
        ' flag nibbles swap with them. The low nibble is at most 7, so flags / 16 has a fraction
        ' under 0.5 and CLng gives the high nibble; flags * 16 masked with 240 lifts the low one.
        ' Example: 53 (first on arc, second on segment) becomes 83.
        If (flags And 17) = 17 AndAlso (px0 - x1) * (px0 - x1) + (py0 - y1) * (py0 - y1) > (px1 - x1) * (px1 - x1) + (py1 - y1) * (py1 - y1) Then
            Dim high As Double = flags / 16
            Dim low As Double = flags * 16.0
            flags = CInt((CLng(high) And 15L) Or (CLng(low) And 240L))
            Dim tmpX As Double = px0
            Dim tmpY As Double = py0
            px0 = px1
            py0 = py1
            px1 = tmpX
            py1 = tmpY
        End If

        ' A point that does not exist is returned as (0, 0).
        ix0 = px0
        iy0 = py0
        ix1 = px1
        iy1 = py1
    End Sub

    'Returns -1 if the direction from the centre to the point lies within the arc (radians).
    Private Shared Function clsMath_isAngleInArc(ByVal px As Double, ByVal py As Double, ByVal cx As Double, ByVal cy As Double, ByVal startAngle As Double, ByVal endAngle As Double) As Integer
        ' pi is a fresh local starting at 0, so it is computed on every call.
        Dim pi As Double
        If (pi = 0) Then
            pi = Math.Atan(1.0) * 4
        End If

        Dim dx As Double = px - cx
        Dim dy As Double = py - cy
        Dim angle As Double

        ' Direction of the point from the centre in radians, dividing the smaller component by the
        ' larger for a stable Atan. Before the shifts below, results lie from -π/4 to 7π/4.
        If (Math.Abs(dx) > Math.Abs(dy)) Then
            angle = Math.Atan(dy / dx)
            If (dx < 0) Then
                angle += pi
            End If
        Else
            angle = pi / 2 - Math.Atan(dx / dy)
            If (dy < 0) Then
                angle += pi
            End If
        End If

        ' The angle is shifted by whole turns to sit at or after startAngle, within one turn.
        Do While angle >= startAngle
            angle -= pi * 2
        Loop
        angle += pi * 2

        ' endAngle is moved by whole turns to lie after startAngle by at most one turn; an end
        ' equal to the start becomes a full turn. Example: start 0, end π/2, point (0, 1) from the
        ' origin gives angle π/2, inside, so -1.
        Do While endAngle > startAngle
            endAngle -= pi * 2
        Loop
        endAngle += pi * 2

        Dim result As Integer
        If (startAngle <= angle And angle <= endAngle) Then
            result = -1
        Else
            result = 0
        End If
        Return result
    End Function

    'Signed distance of (px, py) from the line through (x1, y1) and (x2, y2).
    Public Shared Function clsMath_pointToLineDistance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal px As Double, ByVal py As Double) As Double
        ' (a, b) is the normal pointing left of the direction from point 1 to point 2, so the
        ' result is positive on the counterclockwise side. Example: line (0, 0)-(1, 0) gives 1 for
        ' (0, 1) and -1 for (0, -1).
        Dim a As Double = -(y2 - y1)
        Dim b As Double = x2 - x1
        Dim distance As Double

        ' A line whose points nearly coincide gives the unsigned distance to its first point.
        If (Math.Abs(a) <= _clsMath_DISTANCE_LIMIT And Math.Abs(b) <= _clsMath_DISTANCE_LIMIT) Then
            distance = Math.Sqrt((px - x1) * (px - x1) + (py - y1) * (py - y1))
        Else
            distance = (a * px + b * py + (x1 * (y2 - y1) - y1 * (x2 - x1))) / Math.Sqrt(a * a + b * b)
        End If

        Return distance
    End Function

    'Distance of (px, py) from the segment when its projection falls on the segment, else 1.79769313486231E+308.
    Public Shared Function clsMath_pointToLineSegmentDistance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal px As Double, ByVal py As Double) As Double
        Dim t0 As Double, t1 As Double
        Dim distance As Double

        distance = 1.79769313486231E+308
        ' t0 and t1 are dot products from each end toward the other. Both at or above -1e-5 means
        ' the projection falls between the ends, with a little slack past them. The returned
        ' distance keeps pointToLineDistance's sign. Example: segment (0, 0)-(2, 0) with P (3, 1)
        ' gives t1 = -2, so the sentinel is returned.
        t0 = (px - x1) * (x2 - x1) + (py - y1) * (y2 - y1)
        t1 = (px - x2) * (x1 - x2) + (py - y2) * (y1 - y2)
        If (-0.00001 <= t0 And -0.00001 <= t1) Then
            distance = clsMath_pointToLineDistance(x1, y1, x2, y2, px, py)
        End If

        Return distance
    End Function

    ''' <summary>
    ''' Applies rows 1 to 3 as rotation and column 4 as translation, as built by
    ''' getCoordinateSystemMatrix or invertMatrix.
    ''' </summary>
    Public Shared Sub clsMath_transformPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal matrix(,) As Double, _
                                             ByRef tx As Double, ByRef ty As Double, ByRef tz As Double)
        tx = x * matrix(1, 1) + y * matrix(1, 2) + z * matrix(1, 3) + matrix(1, 4)
        ty = x * matrix(2, 1) + y * matrix(2, 2) + z * matrix(2, 3) + matrix(2, 4)
        tz = x * matrix(3, 1) + y * matrix(3, 2) + z * matrix(3, 3) + matrix(3, 4)
    End Sub

    ''' <summary>
    ''' Signed distance from the plane a x + b y + c z + d = 0, positive on the side the normal
    ''' points to; a zero normal returns 0. Example: (0, 0, 1, -1) with (0, 0, 3) gives 2.
    ''' </summary>
    Public Shared Function clsMath_pointToPlaneDistance(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, _
                                                        ByVal px As Double, ByVal py As Double, ByVal pz As Double) As Double
        Dim length As Double = Math.Sqrt(a * a + b * b + c * c)
        Dim distance As Double

        If (length <> 0) Then
            distance = (a * px + b * py + c * pz + d) / length
        Else
            distance = 0
        End If

        Return distance
    End Function

    'Angle of the line in degrees, between -90 and 90.
    Public Shared Function clsMath_getLineAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim dx As Double, dy As Double
        Dim pi As Double = Math.Atan(1.0) * 4
        Dim angle As Double

        dx = x2 - x1
        dy = y2 - y1

        ' Exactly horizontal gives 0 and exactly vertical gives 90, never -90; the direction of
        ' travel is ignored.
        If (dy = 0) Then
            angle = 0
        ElseIf (dx = 0) Then
            angle = 90
        ElseIf (Math.Abs(dx) >= Math.Abs(dy)) Then
            angle = Math.Atan(dy / dx) * 180 / pi
        Else
            angle = 90 - Math.Atan(dx / dy) * 180 / pi
        End If

        ' The second formula can exceed 90. Example: (0, 0)-(-1, 2) gives 90 + 26.57 = 116.57,
        ' which the loop folds to -63.43.
        Do While angle < -90
            angle += 180
        Loop
        Do While angle > 90
            angle -= 180
        Loop

        Return angle
    End Function

    'Direction from (x1, y1) to (x2, y2) in degrees, between 0 and 360.
    Public Shared Function clsMath_getArcAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim Tolerance As Double = 0.0001
        Dim angle As Double = 0

        ' Nearly vertical within 0.0001 gives 90 or 270; coincident points fall here and give 270.
        If (Math.Abs(x1 - x2) < Tolerance) Then
            If (y1 < y2) Then
                angle = 90
            Else
                angle = 270
            End If
        ElseIf (Math.Abs(y1 - y2) < Tolerance) Then
            If (x1 < x2) Then
                angle = 0
            Else
                angle = 180
            End If
        Else
            ' getLineAngle ignores direction, so 180 is added when the target is to the left and
            ' negatives are wrapped. Example: (0, 0) to (-1, -1) gives 45 + 180 = 225, and (0, 0)
            ' to (1, -1) gives -45 + 360 = 315.
            angle = clsMath_getLineAngle(x1, y1, x2, y2)
            If (x2 < x1) Then
                angle += 180
            End If
            If (angle < 0) Then
                angle += 360
            End If
        End If

        Return angle
    End Function

    Public Shared Function STC_XY_Distance(ByVal px1 As Double, ByVal py1 As Double, ByVal px2 As Double, ByVal py2 As Double) As Double
        Dim distance As Double
        distance = Math.Sqrt((px2 - px1) * (px2 - px1) + (py2 - py1) * (py2 - py1))

        Return distance
    End Function

    Public Shared Function STC_2P_Length(ByVal px1 As Double, ByVal py1 As Double, ByVal pz1 As Double, ByVal px2 As Double, ByVal py2 As Double, ByVal pz2 As Double) As Double
        Dim length As Double

        length = Math.Sqrt((px2 - px1) * (px2 - px1) + (py2 - py1) * (py2 - py1) + (pz2 - pz1) * (pz2 - pz1))

        Return length
    End Function

    ''' <summary>
    ''' Rotates (prX, prY) in place, counterclockwise by csAngle degrees about (csX, csY).
    ''' getArcExtents uses this to place arc endpoints. Example: centre (1, 1), point (2, 1), 90
    ''' gives (1, 2).
    ''' </summary>
    Public Shared Sub clsMath_rotateZ_Point(ByVal csX As Double, ByVal csY As Double, ByVal csAngle As Double, ByRef prX As Double, ByRef prY As Double)
        Dim sinAngl As Double
        Dim cosAngl As Double
        Dim PointX As Double
        Dim PointY As Double
        Dim rad As Double

        rad = Math.Atan(1.0) * 4 / 180.0
        sinAngl = Math.Sin(csAngle * rad)
        cosAngl = Math.Cos(csAngle * rad)

        ' Results go into locals first because both formulas need the original prX and prY.
        PointX = csX + ((prX - csX) * cosAngl) - ((prY - csY) * sinAngl)
        PointY = csY + ((prX - csX) * sinAngl) + ((prY - csY) * cosAngl)

        prX = PointX
        prY = PointY

    End Sub

    Public Shared Sub clsMath_normalizeVector3D(ByRef x As Double, ByRef y As Double, ByRef z As Double)

        Dim totX As Double

        totX = Math.Sqrt(Math.Pow(x, 2.0) + Math.Pow(y, 2.0) + Math.Pow(z, 2.0))

        ' Only an exactly zero length is special-cased: the vector stays zero instead of being
        ' divided; any nonzero length, however tiny, is divided through.
        If (totX = 0) Then
            x = 0
            y = 0
            z = 0
        Else
            x = x / totX
            y = y / totX
            z = z / totX
        End If
    End Sub

End Class
End Namespace
