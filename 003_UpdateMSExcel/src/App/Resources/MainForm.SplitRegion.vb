' Builds a rectangular panel at a start point and an end point of one joint, turned by the view
' rotation, and from it works out how the panel is to be split. It returns the results only
' through ByRef sizes, offsets, direction flags, a centre and a split-kind code. The joint in
' ProjectState.JointArray is first deep-copied, and the new corners go into that copy; on every
' path that reaches the end, the copy is written back over the joint. For pivot modes 1 to 4, the
' start and end edges through a pivot corner are mapped by a Geometry.BuildTransform matrix into a
' plan frame, and up to eleven plan points are built there with OffsetPoint and IntersectLines.
' Those points are classified, mapped back with the inverse matrix and shifted across the panel,
' while mode 5 instead lifts the start corners along Z. The fields _retryAttempts and
' _lastErrorCode are read as inputs that steer the construction.
Imports System.Drawing.Text
Imports ClientDll.CtlControl

Namespace App.Resources
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "hàm tạo lồi panels giữ nguyên tên của đường cong con"
    ''' <summary>
    ''' Returns True on both of its return paths, so callers learn the outcome from splitKind and
    ''' the other ByRef values. The indexing requires the joint to have at least one frame, with
    ''' frame 1 holding at least eight vectors; kinds 12 to 14 also read frame 1 of the joint at
    ''' neighborIndex. When the geometry is built, splitKind comes out as 1 to 4 without
    ''' useNeighbor, 12 to 14 or 0 with it, and 5 or 0 in pivot mode 5. The isUp, isDown, isLeft and
    ''' isRight flags are only ever set True, except on the early return, so otherwise they keep the
    ''' caller's values.
    ''' </summary>
    Private Function SplitRegion(ByVal jointIndex As Integer, ByVal pivotMode As Integer, ByVal startX As Double, ByVal endX As Double, ByVal startY As Double, ByVal endY As Double, ByVal startZ As Double, ByVal endZ As Double,
          ByRef panelWidth As Double, ByRef panelHeight As Double, ByRef outWidth As Double, ByRef outHeight As Double, ByRef depthOffset As Double, ByRef edgeOffset As Double, ByRef deltaX As Double, ByRef deltaY As Double, ByRef isUp As Boolean, ByRef isDown As Boolean, ByRef isLeft As Boolean, ByRef isRight As Boolean, ByVal useNeighbor As Boolean,
          ByRef splitKind As Integer, ByVal neighborIndex As Integer, ByRef centerX As Double, ByRef centerY As Double) As Boolean
        ' Deep snapshot of the joint: its scalar fields plus every frame's counts, Measure1 and
        ' vectors. Only Count2 and the frame data are written back at the end; the other scalar
        ' fields are copied but not restored, and nothing here changes them.
        Dim backup As Matrix.Model
        Dim result As Boolean = True
        Dim centerZ, farX, farY, farZ, length As Double
        Dim i, j As Integer
        Dim halfSize As Double, inverse(,) As Double, pivot As Integer
        Dim projected() As Matrix.Vector3, k As Integer = 0

        i = 0 : j = 0
        ' The caller's panelWidth and panelHeight are discarded, since both start as the panel
        ' settings; kinds 2, 3 and 4 may later overwrite one of them with a measured length.
        panelWidth = ProjectState.PanelSettings.Width : panelHeight = ProjectState.PanelSettings.Height : pivot = 0
        backup.Count1 = ProjectState.JointArray(jointIndex).Count1 : backup.Count2 = ProjectState.JointArray(jointIndex).Count2 : backup.Stamp1 = ProjectState.JointArray(jointIndex).Stamp1
        backup.Text1 = ProjectState.JointArray(jointIndex).Text1 : backup.Count3 = ProjectState.JointArray(jointIndex).Count3 : backup.Stamp2 = ProjectState.JointArray(jointIndex).Stamp2
        backup.Text2 = ProjectState.JointArray(jointIndex).Text2 : backup.Count4 = ProjectState.JointArray(jointIndex).Count4 : backup.Measure1 = ProjectState.JointArray(jointIndex).Measure1
        backup.Count5 = ProjectState.JointArray(jointIndex).Count5 : backup.Text3 = ProjectState.JointArray(jointIndex).Text3 : backup.Measure2 = ProjectState.JointArray(jointIndex).Measure2
        backup.Measure3 = ProjectState.JointArray(jointIndex).Measure3 : backup.Measure4 = ProjectState.JointArray(jointIndex).Measure4 : backup.Measure5 = ProjectState.JointArray(jointIndex).Measure5
        backup.Measure6 = ProjectState.JointArray(jointIndex).Measure6 : backup.Measure7 = ProjectState.JointArray(jointIndex).Measure7 : backup.Measure8 = ProjectState.JointArray(jointIndex).Measure8
        ' Frames and vectors are 1-based, and index 0 of each array is allocated by ReDim but
        ' never filled. If Count2 is 0, Frames(1) does not exist and the corner writes below throw
        ' an index error.
        ReDim backup.Frames(backup.Count2) : For i = 1 To backup.Count2 : backup.Frames(i).Count1 = ProjectState.JointArray(jointIndex).Frames(i).Count1
            backup.Frames(i).Measure1 = ProjectState.JointArray(jointIndex).Frames(i).Measure1 : backup.Frames(i).Count2 = ProjectState.JointArray(jointIndex).Frames(i).Count2 : ReDim backup.Frames(i).Vectors(backup.Frames(i).Count1)
            For j = 1 To backup.Frames(i).Count1 : backup.Frames(i).Vectors(j).X = ProjectState.JointArray(jointIndex).Frames(i).Vectors(j).X : backup.Frames(i).Vectors(j).Y = ProjectState.JointArray(jointIndex).Frames(i).Vectors(j).Y
                backup.Frames(i).Vectors(j).Z = ProjectState.JointArray(jointIndex).Frames(i).Vectors(j).Z : Next j : Next i
        Dim parallelVertex As Integer = 0, perpendicularVertex As Integer = 0, oppositeVertex As Integer = 0
        Dim ax As Double = 0.0#, ay As Double = 0.0#, az As Double = 0.0#, bx As Double = 0.0#, _
        by As Double = 0.0#, bz As Double = 0.0#, hitX As Double = 0.0#, hitY As Double = 0.0#
        Dim transform(,) As Double, planX() As Double, worldX() As Double, planY() As Double, worldY() As Double, _
            worldZ() As Double, shiftX() As Double, shiftY() As Double, shiftZ() As Double
        ' projected uses slots 1 to 6, and the plan, world and shift arrays use slots 1 to 11,
        ' matching the eleven plan points built below.
        ReDim projected(6) : ReDim planX(11) : ReDim planY(11) : ReDim worldX(11) : ReDim worldY(11)
        ReDim worldZ(11) : ReDim shiftX(11) : ReDim shiftY(11) : ReDim shiftZ(11)
        Dim dirX As Double, dirY As Double, dirZ As Double, edgeX As Double, edgeY As Double, edgeZ As Double
        For k = 0 To 10 : planX(k) = 0.0# : planY(k) = 0.0# : worldX(k) = 0.0#
            worldY(k) = 0.0# : worldZ(k) = 0.0# : shiftX(k) = 0.0# : shiftY(k) = 0.0#
            shiftZ(k) = 0.0# : Next k

        ' When the panel kind equals the string from StringTable.DecodeAt32Len2, nothing is built;
        ' control falls through to the copy-back, which leaves the joint as it was.
        If ProjectState.PanelSettings.Kind = CStr(StringTable.DecodeAt32Len2()) Then
        Else
            'Tạo panel dựa trên 8 điểm trên đường cong con
            Dim cornerX(), cornerY() As Double : ReDim cornerX(4) : ReDim cornerY(4)
            ' Axis-aligned rectangle centred on the start point. Example: width 4, height 2 and
            ' start (10, 5) give corners (8, 4), (12, 4), (12, 6), (8, 6), in that order around
            ' the rectangle.
            cornerX(1) = startX - panelWidth / 2.0# : cornerY(1) = startY - panelHeight / 2.0#
            cornerX(2) = startX + panelWidth / 2.0# : cornerY(2) = startY - panelHeight / 2.0#
            cornerX(3) = startX + panelWidth / 2.0# : cornerY(3) = startY + panelHeight / 2.0#
            cornerX(4) = startX - panelWidth / 2.0# : cornerY(4) = startY + panelHeight / 2.0#
            ' RotatePoint turns each corner about the start point by the view's rotation angle and
            ' writes it back through the ByRef corner arguments. Only X and Y go into the
            ' snapshot, so each vector keeps the joint's existing Z.
            For k = 1 To 4 : Call Geometry.RotatePoint(startX, startY, ProjectState.ViewSettings.RotationAngle, cornerX(k), cornerY(k))
                backup.Frames(1).Vectors(k).X = cornerX(k) : backup.Frames(1).Vectors(k).Y = cornerY(k) : Next k

            ' Same rectangle at the end point, stored in vectors 5 to 8 so that vector k + 4 is
            ' the end-side twin of start corner k. The pivot + 4 and parallelVertex + 4 lookups
            ' below rely on this pairing.
            cornerX(1) = endX - panelWidth / 2.0# : cornerY(1) = endY - panelHeight / 2.0#
            cornerX(2) = endX + panelWidth / 2.0# : cornerY(2) = endY - panelHeight / 2.0#
            cornerX(3) = endX + panelWidth / 2.0# : cornerY(3) = endY + panelHeight / 2.0#
            cornerX(4) = endX - panelWidth / 2.0# : cornerY(4) = endY + panelHeight / 2.0#
            For k = 1 To 4 : Call Geometry.RotatePoint(endX, endY, ProjectState.ViewSettings.RotationAngle, cornerX(k), cornerY(k))
                backup.Frames(1).Vectors(k + 4).X = cornerX(k) : backup.Frames(1).Vectors(k + 4).Y = cornerY(k) : Next k

            'Tìm cạnh, điểm xoay
            'tạo panel trục x' và trục y', như vậy với panel chữ nhật cần 2 panel để xử lý
            If ProjectState.JointArray(jointIndex).Count2 = 1 Then
                ' Only a joint holding exactly one frame is processed. Pivot modes other than 1 to
                ' 5 build nothing and leave every output except the panel sizes untouched.
                Select Case pivotMode
                    ' The pivot is the start corner with the smallest X (mode 1), largest X (2),
                    ' smallest Y (3) or largest Y (4). The strict comparison keeps the lower index
                    ' on ties, so an unrotated rectangle in mode 1, where corners 1 and 4 share
                    ' the minimum X, picks corner 1. Modes 1 and 2 take half the width as
                    ' halfSize; modes 3 and 4 take half the height.
                    Case 1, 2, 3, 4 : If pivotMode = 1 Then : halfSize = panelWidth / 2.0# : pivot = 1
                            For k = 2 To 4 : If backup.Frames(1).Vectors(pivot).X > backup.Frames(1).Vectors(k).X Then : pivot = k
                                End If : Next k
                        ElseIf pivotMode = 2 Then : halfSize = panelWidth / 2.0# : pivot = 1
                            For k = 2 To 4 : If backup.Frames(1).Vectors(pivot).X < backup.Frames(1).Vectors(k).X Then : pivot = k
                                End If : Next k
                        ElseIf pivotMode = 3 Then : halfSize = panelHeight / 2.0# : pivot = 1
                            For k = 2 To 4 : If backup.Frames(1).Vectors(pivot).Y > backup.Frames(1).Vectors(k).Y Then : pivot = k
                                End If : Next k
                        ElseIf pivotMode = 4 Then : halfSize = panelHeight / 2.0# : pivot = 1
                            For k = 2 To 4 : If backup.Frames(1).Vectors(pivot).Y < backup.Frames(1).Vectors(k).Y Then : pivot = k
                                End If : Next k
                        End If
                        ' Unit travel direction from start to end in the XY plane, used as the
                        ' reference for classifying the edges at the pivot.
                        dirX = endX - startX : dirY = endY - startY : dirZ = 0.0# : Call Geometry.Normalize(dirX, dirY, dirZ)

                        ' tìm 2 đỉnh liền kề của của điểm xoay có nhiều nhất 1 cạnh song song với cạnh đi qua điểm xoay
                        For k = 1 To 4 : If k <> pivot Then : edgeX = backup.Frames(1).Vectors(k).X - backup.Frames(1).Vectors(pivot).X
                                edgeY = backup.Frames(1).Vectors(k).Y - backup.Frames(1).Vectors(pivot).Y : edgeZ = 0.0#
                                Call Geometry.Normalize(edgeX, edgeY, edgeZ)
                                If Math.Abs(edgeX - dirX) < 0.00001 And Math.Abs(edgeY - dirY) < 0.00001 _
                                    And Math.Abs(edgeZ - dirZ) < 0.00001 Then : parallelVertex = k : End If
                                If Math.Abs(edgeX * dirX + edgeY * dirY + edgeZ * dirZ) < 0.00001 Then : perpendicularVertex = k : End If
                            End If : Next k

                        'tìm đỉnh vuông góc với cạnh đi qua điểm quay
                        For k = 1 To 4 : If k <> pivot And k <> parallelVertex And k <> perpendicularVertex Then : oppositeVertex = k : End If : Next k
                        'dựng phương trình đường thẳng đi qua 2 đỉnh liền kề của cạnh đối diện với cạnh đi qua điểm quay
                        ReDim transform(4, 4) : ReDim inverse(4, 4) : Call Geometry.BuildTransform(0.0#, 0.0#, 10000.0#, endX - startX, endY - startY, endZ - startZ, startX, startY, startZ, transform)
                        Call Geometry.InvertMatrix(transform, inverse)

                        'chuyen toa do y ve 0 de bo qua y
                        ax = backup.Frames(1).Vectors(pivot).X : ay = backup.Frames(1).Vectors(pivot).Y : az = backup.Frames(1).Vectors(pivot).Z
                        bx = backup.Frames(1).Vectors(parallelVertex).X : by = backup.Frames(1).Vectors(parallelVertex).Y : bz = backup.Frames(1).Vectors(parallelVertex).Z
                        ' The start-side edge from the pivot to parallelVertex is mapped into the
                        ' plan frame as projected(1) and projected(2), with its midpoint in
                        ' projected(5).
                        Call Geometry.TransformPoint(ax, ay, az, transform, projected(1).X, projected(1).Y, projected(1).Z) : Call Geometry.TransformPoint(bx, by, bz, transform, _
                        projected(2).X, projected(2).Y, projected(2).Z) : projected(5).X = (projected(1).X + projected(2).X) / 2.0#
                        projected(5).Y = (projected(1).Y + projected(2).Y) / 2.0# : projected(5).Z = (projected(1).Z + projected(2).Z) / 2.0#
                        ' Each end of the edge is replaced by the point halfSize from the midpoint
                        ' towards it, so the edge becomes exactly 2 × halfSize long, centred where
                        ' it was. Example: ends (0, 0) and (6, 0) with halfSize 2 become (1, 0)
                        ' and (5, 0). Both calls read the original ends, which is why the results
                        ' go through ax, ay and bx, by before being stored.
                        Call Geometry.OffsetPoint(projected(5).X, projected(5).Y, projected(2).X, projected(2).Y, projected(1).X, projected(1).Y, halfSize, ax, ay)
                        Call Geometry.OffsetPoint(projected(5).X, projected(5).Y, projected(1).X, projected(1).Y, projected(2).X, projected(2).Y, halfSize, bx, by)
                        projected(1).X = ax : projected(1).Y = ay : projected(2).X = bx : projected(2).Y = by
                        ' The same construction on the end-side twins gives projected(3) and
                        ' projected(4), with midpoint projected(6).
                        ax = backup.Frames(1).Vectors(pivot + 4).X : ay = backup.Frames(1).Vectors(pivot + 4).Y : az = backup.Frames(1).Vectors(pivot + 4).Z
                        bx = backup.Frames(1).Vectors(parallelVertex + 4).X : by = backup.Frames(1).Vectors(parallelVertex + 4).Y : bz = backup.Frames(1).Vectors(parallelVertex + 4).Z
                        Call Geometry.TransformPoint(ax, ay, az, transform, projected(3).X, projected(3).Y, projected(3).Z) : Call Geometry.TransformPoint(bx, by, bz, transform, _
                        projected(4).X, projected(4).Y, projected(4).Z) : projected(6).X = (projected(3).X + projected(4).X) / 2.0#
                        projected(6).Y = (projected(3).Y + projected(4).Y) / 2.0# : projected(6).Z = (projected(3).Z + projected(4).Z) / 2.0#
                        Call Geometry.OffsetPoint(projected(6).X, projected(6).Y, projected(4).X, projected(4).Y, projected(3).X, projected(3).Y, halfSize, ax, ay)
                        Call Geometry.OffsetPoint(projected(6).X, projected(6).Y, projected(3).X, projected(3).Y, projected(4).X, projected(4).Y, halfSize, bx, by)
                        projected(3).X = ax : projected(3).Y = ay : projected(4).X = bx : projected(4).Y = by
                        'kiểm tra đỉnh nào đảm bảo cạnh có cạnh quay và cạnh đối diện bằng nhau để tính điểm quay xa xap.
                        ax = projected(1).X : ay = projected(1).Y : Call Geometry.OffsetPoint(ax, ay, 0.0#, 0.0#, 1.0#, 0.0#, _retryAttempts, planX(1), planY(1))
                        ax = projected(2).X : ay = projected(2).Y : Call Geometry.OffsetPoint(ax, ay, 0.0#, 0.0#, 1.0#, 0.0#, _retryAttempts, planX(3), planY(3))
                        ax = (projected(1).X + projected(2).X) / 2.0# : ay = (projected(1).Y + projected(2).Y) / 2.0#
                        Call Geometry.OffsetPoint(ax, ay, 0.0#, 0.0#, 1.0#, 0.0#, _retryAttempts, planX(2), planY(2))
                        Dim span As Double = 0.0, riseY As Double = 0.0, runX As Double = 0.0
                        ' Geometric branch, taken when _lastErrorCode is 0. The step from
                        ' projected(6) to planX(2) gives the line direction used throughout this
                        ' branch. (edgeY, -edgeX) turns it a quarter turn clockwise, e.g. (3, 4)
                        ' becomes (4, -3), and planX(4) sits halfSize from projected(6) along that
                        ' normal.
                        If _lastErrorCode = 0 Then : bx = projected(6).X : by = projected(6).Y : edgeX = planX(2) - projected(6).X : edgeY = planY(2) - projected(6).Y
                            dirX = edgeY : dirY = -edgeX : Call Geometry.OffsetPoint(bx, by, 0.0#, 0.0#, dirX, dirY, halfSize, planX(4), planY(4))
                            ax = planX(4) : ay = planY(4) : bx = ax + (planX(2) - projected(6).X) : by = ay + (planY(2) - projected(6).Y)
                            ' A line through planX(4), parallel to that direction, meets the end
                            ' edge at hit. span is twice hit's Y distance from projected(6); for
                            ' example, hitY 7 and a midpoint Y of 4 give a span of 6.
                            Call Geometry.IntersectLines(ax, ay, bx, by, projected(3).X, projected(3).Y, projected(4).X, projected(4).Y, hitX, hitY)
                            span = Math.Abs(hitY - projected(6).Y) * 2.0#
                            ' planX(5) and planX(6) lie span / 2 from projected(6) towards
                            ' projected(3) and projected(4), so the end edge is narrowed to length
                            ' span around its midpoint.
                            Call Geometry.OffsetPoint(projected(6).X, projected(6).Y, projected(6).X, projected(6).Y, projected(3).X, projected(3).Y, span / 2.0#, planX(5), planY(5))
                            Call Geometry.OffsetPoint(projected(6).X, projected(6).Y, projected(6).X, projected(6).Y, projected(4).X, projected(4).Y, span / 2.0#, planX(6), planY(6))
                            ax = planX(6) : ay = planY(6) : bx = planX(6) + (planX(2) - projected(6).X) : by = planY(6) + (planY(2) - projected(6).Y)
                            ' planX(7) is where the line through planX(6), parallel to the
                            ' direction above, meets the X-direction line through projected(2).
                            ' planX(8) lies 2 × halfSize further on from planX(7), in the
                            ' direction from projected(2) to projected(1).
                            Call Geometry.IntersectLines(ax, ay, bx, by, projected(2).X, projected(2).Y, planX(3), planY(3), planX(7), planY(7)) : length = halfSize * 2.0#
                            Call Geometry.OffsetPoint(planX(7), planY(7), projected(2).X, projected(2).Y, projected(1).X, projected(1).Y, length, planX(8), planY(8))
                            ax = planX(5) : ay = planY(5) : bx = ax + (planX(2) - projected(6).X) : by = ay + (planY(2) - projected(6).Y)
                            ' planX(1) is replaced by the point where the matching line through
                            ' planX(5) meets the X-direction line through projected(1). bx, by
                            ' then give a line through the new planX(1) parallel to the start
                            ' edge, and the line planX(6)–planX(7) meets it at planX(9).
                            Call Geometry.IntersectLines(ax, ay, bx, by, projected(1).X, projected(1).Y, planX(1), planY(1), hitX, hitY) : planX(1) = hitX
                            planY(1) = hitY : bx = planX(1) + (projected(2).X - projected(1).X) : by = planY(1) + (projected(2).Y - projected(1).Y)
                            Call Geometry.IntersectLines(planX(6), planY(6), planX(7), planY(7), planX(1), planY(1), bx, by, planX(9), planY(9))
                        Else
                            ' Algebraic branch, taken for a nonzero _lastErrorCode. span is found
                            ' as a root of quadA·s² + quadB·s + quadC = 0, where L = 2 × halfSize.
                            ' The coefficients are built from the rise and from the run, reduced
                            ' by _retryAttempts, between projected(1) and projected(6).
                            riseY = projected(6).Y - projected(1).Y : runX = projected(6).X - projected(1).X - _retryAttempts
                            Dim quadA, quadB, quadC As Double : quadA = 0.0# : quadB = 0.0# : quadC = 0.0#
                            ' Example: halfSize 1 (L = 2), runX 2 and riseY 0 give quadA = 4/16 −
                            ' 1 = −0.75, quadB = 0 and quadC = 4. The discriminant is then 12,
                            ' with a square root of about 3.464.
                            quadA = (halfSize * 2.0#) ^ 2 / (4.0# * (runX ^ 2)) - 1.0#
                            quadB = -riseY * (halfSize * 2.0#) ^ 2 / (runX ^ 2)
                            quadC = (riseY * halfSize * 2.0# / runX) ^ 2 + (halfSize * 2.0#) ^ 2
                            ' The + root is tried first, and the − root is taken if it is
                            ' negative; in the example the + root is −2.309, so span becomes
                            ' 2.309. A runX of 0 or a negative discriminant yields Infinity or NaN
                            ' rather than an exception, and since NaN is not below 0, the + root
                            ' is then kept.
                            span = (-quadB + Math.Sqrt(quadB ^ 2 - 4.0# * quadA * quadC)) / (2.0# * quadA)
                            If span < 0.0# Then : span = (-quadB - Math.Sqrt(quadB ^ 2 - 4.0# * quadA * quadC)) / (2.0# * quadA)
                            End If
                            ' As in the other branch, planX(5) and planX(6) narrow the end edge to
                            ' span around projected(6).
                            Call Geometry.OffsetPoint(projected(6).X, projected(6).Y, projected(6).X, projected(6).Y, projected(3).X, projected(3).Y, span / 2.0#, planX(5), planY(5))
                            Call Geometry.OffsetPoint(projected(6).X, projected(6).Y, projected(6).X, projected(6).Y, projected(4).X, projected(4).Y, span / 2.0#, planX(6), planY(6))
                            ' planX(7) is where the line through planX(6), parallel to
                            ' planX(5)→planX(1), meets the line from projected(2) to planX(3)
                            ' shifted 1000 back in X. planX(8) follows as before, and planX(9) is
                            ' where line planX(6)–planX(7) meets line planX(1)–planX(3). Unlike
                            ' the other branch, planX(1) keeps its earlier position.
                            ax = planX(6) : ay = planY(6) : bx = planX(6) + (planX(1) - planX(5)) : by = planY(6) + (planY(1) - planY(5))
                            Call Geometry.IntersectLines(ax, ay, bx, by, projected(2).X, projected(2).Y, planX(3) - 1000.0#, planY(3), planX(7), planY(7)) : length = halfSize * 2.0#
                            Call Geometry.OffsetPoint(planX(7), planY(7), projected(2).X, projected(2).Y, projected(1).X, projected(1).Y, length, planX(8), planY(8))
                            Call Geometry.IntersectLines(planX(6), planY(6), planX(7), planY(7), planX(1), planY(1), planX(3), planY(3), _
                               planX(9), planY(9))
                        End If
                        ' kiếm tra vị trí tương đối của đỉnh với 2 đường thẳng
                        If useNeighbor Then
                            ' The test reads as (X equal and planX(7) below projected(2)) Or
                            ' (planX(7) left of projected(2) and Y equal), because VB's And binds
                            ' tighter than Or, and all operands are evaluated. When it holds, the
                            ' side of planX(9) relative to projected(2) in X picks kind 12, 13 or
                            ' 14.
                            If (Math.Abs(planX(7) - projected(2).X) < 0.00001 And planY(7) - projected(2).Y < 0.0# Or planX(7) - projected(2).X < 0.0# And Math.Abs(planY(7) - projected(2).Y) < 0.00001) Then
                                ' Greater-than is tested before near-equality, so an X difference
                                ' of 0.000005 gives kind 12, not 13; the same order applies to
                                ' kinds 2 and 3 below.
                                If planX(9) - projected(2).X > 0.0# Then
                                    splitKind = 12
                                ElseIf Math.Abs(planX(9) - projected(2).X) < 0.00001 Then : splitKind = 13
                                ElseIf planX(9) - projected(2).X < 0.0# Then : splitKind = 14
                                End If
                            Else : splitKind = 0 : deltaX = 0 : deltaY = 0 : outWidth = 0 : outHeight = 0 : depthOffset = 0 : edgeOffset = 0
                                ' When the neighbour test fails, every output is cleared and the
                                ' function returns at once. This return skips the copy-back at the
                                ' end, so the joint keeps its own coordinates instead of receiving
                                ' the rotated corners.
                                isUp = False : isDown = False : isLeft = False : isRight = False : Return result
                            End If
                        Else
                            ' Without a neighbour, the same test gives kinds 2, 3 and 4, and
                            ' failing it gives kind 1.
                            If (Math.Abs(planX(7) - projected(2).X) < 0.00001 And planY(7) - projected(2).Y < 0.0# Or planX(7) - projected(2).X < 0.0# And Math.Abs(planY(7) - projected(2).Y) < 0.00001) Then
                                If planX(9) - projected(2).X > 0.0# Then
                                    splitKind = 2
                                ElseIf Math.Abs(planX(9) - projected(2).X) < 0.00001 Then : splitKind = 3
                                ElseIf planX(9) - projected(2).X < 0.0# Then : splitKind = 4
                                End If
                            Else : splitKind = 1 : End If
                        End If
                        ' planX(10) is where line planX(6)–planX(7) crosses the start-edge line
                        ' projected(1)–projected(2). planX(11) is where that same start-edge line
                        ' is crossed by line planX(1)–planX(5) for kinds 3, 4, 13 and 14, and by
                        ' line planX(1)–planX(8) for the other kinds.
                        Call Geometry.IntersectLines(planX(6), planY(6), planX(7), planY(7), projected(1).X, projected(1).Y, projected(2).X, projected(2).Y, _
                            planX(10), planY(10))
                        Select Case splitKind
                            Case 3, 4, 13, 14 : Call Geometry.IntersectLines(planX(1), planY(1), planX(5), planY(5), projected(1).X, projected(1).Y, projected(2).X, projected(2).Y, _
                                    planX(11), planY(11))
                            Case Else : Call Geometry.IntersectLines(planX(1), planY(1), planX(8), planY(8), projected(1).X, projected(1).Y, projected(2).X, projected(2).Y, _
                                 planX(11), planY(11))
                        End Select
                        'tìm mp trục quay
                        Call Geometry.TransformPoint(projected(1).X, projected(1).Y, projected(1).Z, inverse, ax, ay, az)
                        ' All eleven plan points go back to world coordinates through the inverse
                        ' matrix, each placed at projected(1).Z so that they lie in the plane of
                        ' the start edge.
                        For i = 1 To 11 : Call Geometry.TransformPoint(planX(i), planY(i), projected(1).Z, inverse, worldX(i), worldY(i), worldZ(i))
                        Next i
                        ' Each shift point is its world point moved across the whole other side of
                        ' the panel, in the direction from the pivot towards perpendicularVertex.
                        ' Modes 1 and 2 use panelHeight for this distance; modes 3 and 4 use
                        ' panelWidth. World and shift points pair up as the near and far edges of
                        ' the faces used below.
                        ax = backup.Frames(1).Vectors(pivot).X : ay = backup.Frames(1).Vectors(pivot).Y : az = backup.Frames(1).Vectors(pivot).Z
                        bx = backup.Frames(1).Vectors(perpendicularVertex).X : by = backup.Frames(1).Vectors(perpendicularVertex).Y : bz = backup.Frames(1).Vectors(perpendicularVertex).Z
                        If pivotMode = 1 Or pivotMode = 2 Then : length = panelHeight
                        Else           'nếu vuông góc với cạnh quay thì lấy cạnh dài
                            length = panelWidth
                        End If
                        For i = 1 To 11 : Call Geometry.OffsetPoint3D(worldX(i), worldY(i), worldZ(i), ax, ay, az, bx, by, bz, length, shiftX(i), shiftY(i), shiftZ(i))
                        Next i
                        'cat panel dap phang
                        If splitKind = 0 Then
                        ElseIf splitKind = 1 Then
                            ' Kind 1 lays the panel out as three eight-vertex frames in the joint,
                            ' and the last four vertices of each frame repeat as the first four of
                            ' the next. These frames are overwritten by the copy-back before
                            ' returning; within this function, only frame 3 is read, for the
                            ' centre and direction.
                            ProjectState.JointArray(jointIndex).Count2 = 3 : ReDim ProjectState.JointArray(jointIndex).Frames(3)
                            ProjectState.JointArray(jointIndex).Frames(1).Measure1 = backup.Frames(1).Measure1 : ProjectState.JointArray(jointIndex).Frames(1).Count1 = 8
                            ProjectState.JointArray(jointIndex).Frames(1).Count2 = backup.Frames(1).Count2 : ReDim ProjectState.JointArray(jointIndex).Frames(1).Vectors(8)
                            ' Frame 1 starts with the four original start corners, taken in the
                            ' order pivot, parallelVertex, oppositeVertex, perpendicularVertex.
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(1).X = backup.Frames(1).Vectors(pivot).X : ProjectState.JointArray(jointIndex).Frames(1).Vectors(1).Y = backup.Frames(1).Vectors(pivot).Y : ProjectState.JointArray(jointIndex).Frames(1).Vectors(1).Z = backup.Frames(1).Vectors(pivot).Z
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(2).X = backup.Frames(1).Vectors(parallelVertex).X : ProjectState.JointArray(jointIndex).Frames(1).Vectors(2).Y = backup.Frames(1).Vectors(parallelVertex).Y : ProjectState.JointArray(jointIndex).Frames(1).Vectors(2).Z = backup.Frames(1).Vectors(parallelVertex).Z
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(3).X = backup.Frames(1).Vectors(oppositeVertex).X : ProjectState.JointArray(jointIndex).Frames(1).Vectors(3).Y = backup.Frames(1).Vectors(oppositeVertex).Y : ProjectState.JointArray(jointIndex).Frames(1).Vectors(3).Z = backup.Frames(1).Vectors(oppositeVertex).Z
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(4).X = backup.Frames(1).Vectors(perpendicularVertex).X : ProjectState.JointArray(jointIndex).Frames(1).Vectors(4).Y = backup.Frames(1).Vectors(perpendicularVertex).Y : ProjectState.JointArray(jointIndex).Frames(1).Vectors(4).Z = backup.Frames(1).Vectors(perpendicularVertex).Z
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(5).X = worldX(8) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(5).Y = worldY(8) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(5).Z = worldZ(8)
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(6).X = worldX(7) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(6).Y = worldY(7) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(6).Z = worldZ(7)
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(7).X = shiftX(7) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(7).Y = shiftY(7) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(7).Z = shiftZ(7)
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(8).X = shiftX(8) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(8).Y = shiftY(8) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(8).Z = shiftZ(8)
                            ' Frame 2 begins with frame 1's last four vertices and ends with the
                            ' planX(1), planX(9) face. Frame 3 begins with that face and ends with
                            ' the planX(5), planX(6) face on the narrowed end edge.
                            ProjectState.JointArray(jointIndex).Frames(2).Measure1 = backup.Frames(1).Measure1 : ProjectState.JointArray(jointIndex).Frames(2).Count1 = 8
                            ProjectState.JointArray(jointIndex).Frames(2).Count2 = backup.Frames(1).Count2 : ReDim ProjectState.JointArray(jointIndex).Frames(2).Vectors(8)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(1).X = worldX(8) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(1).Y = worldY(8) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(1).Z = worldZ(8)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(2).X = worldX(7) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(2).Y = worldY(7) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(2).Z = worldZ(7)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(3).X = shiftX(7) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(3).Y = shiftY(7) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(3).Z = shiftZ(7)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(4).X = shiftX(8) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(4).Y = shiftY(8) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(4).Z = shiftZ(8)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(5).X = worldX(1) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(5).Y = worldY(1) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(5).Z = worldZ(1)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(6).X = worldX(9) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(6).Y = worldY(9) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(6).Z = worldZ(9)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(7).X = shiftX(9) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(7).Y = shiftY(9) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(7).Z = shiftZ(9)
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(8).X = shiftX(1) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(8).Y = shiftY(1) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(8).Z = shiftZ(1)
                            ProjectState.JointArray(jointIndex).Frames(3).Measure1 = backup.Frames(1).Measure1 : ProjectState.JointArray(jointIndex).Frames(3).Count1 = 8
                            ProjectState.JointArray(jointIndex).Frames(3).Count2 = backup.Frames(1).Count2 : ReDim ProjectState.JointArray(jointIndex).Frames(3).Vectors(8)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(1).X = worldX(1) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(1).Y = worldY(1) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(1).Z = worldZ(1)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(2).X = worldX(9) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(2).Y = worldY(9) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(2).Z = worldZ(9)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(3).X = shiftX(9) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(3).Y = shiftY(9) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(3).Z = shiftZ(9)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(4).X = shiftX(1) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(4).Y = shiftY(1) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(4).Z = shiftZ(1)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(5).X = worldX(5) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(5).Y = worldY(5) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(5).Z = worldZ(5)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(6).X = worldX(6) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(6).Y = worldY(6) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(6).Z = worldZ(6)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(7).X = shiftX(6) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(7).Y = shiftY(6) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(7).Z = shiftZ(6)
                            ProjectState.JointArray(jointIndex).Frames(3).Vectors(8).X = shiftX(5) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(8).Y = shiftY(5) : ProjectState.JointArray(jointIndex).Frames(3).Vectors(8).Z = shiftZ(5)
                            ' centerX and centerY, both ByRef, are the mean of frame 3's first
                            ' four vertices; centerZ is only local.
                            centerX = 0.0# : centerY = 0.0# : centerZ = 0.0#
                            For k = 1 To 4
                                centerX += ProjectState.JointArray(jointIndex).Frames(3).Vectors(k).X
                                centerY += ProjectState.JointArray(jointIndex).Frames(3).Vectors(k).Y
                                centerZ += ProjectState.JointArray(jointIndex).Frames(3).Vectors(k).Z
                            Next k : centerX /= 4.0# : centerY /= 4.0# : centerZ /= 4.0#
                            ' far is the mean of frame 3's last four vertices, and deltaX, deltaY
                            ' run from the centre to it.
                            farX = 0.0# : farY = 0.0# : farZ = 0.0#
                            For k = 5 To 8
                                farX += ProjectState.JointArray(jointIndex).Frames(3).Vectors(k).X : farY += ProjectState.JointArray(jointIndex).Frames(3).Vectors(k).Y : farZ += ProjectState.JointArray(jointIndex).Frames(3).Vectors(k).Z
                            Next k
                            farX /= 4.0# : farY /= 4.0# : farZ /= 4.0# : deltaX = farX - centerX : deltaY = farY - centerY
                            ' The direction flag comes from the sign of deltaX, or from the sign
                            ' of deltaY when deltaX is within 0.00001 of zero. For example, delta
                            ' (0, −3) sets isDown and (2, 0) sets isRight. The deltas are then
                            ' stored as magnitudes.
                            If Math.Abs(deltaX) < 0.00001 Then : If deltaY >= 0.0# Then
                                    isUp = True
                                Else
                                    isDown = True
                                End If
                            ElseIf deltaX >= 0.0# Then : isRight = True
                            Else : isLeft = True
                            End If : deltaX = Math.Abs(deltaX) : deltaY = Math.Abs(deltaY) : length = (planX(5) - planX(6)) ^ 2 + (planY(5) - planY(6)) ^ 2
                            ' The narrowed end edge planX(5)–planX(6), e.g. from (0, 0) to (3, 4),
                            ' giving length 5, becomes outWidth in modes 1 and 2 or outHeight in
                            ' modes 3 and 4. The other output takes the panel's own size.
                            length = Math.Sqrt(length)
                            If pivotMode = 1 Or pivotMode = 2 Then
                                outWidth = length : outHeight = panelHeight
                            Else : outWidth = panelWidth : outHeight = length
                            End If : length = (planX(7) - projected(2).X) ^ 2 + (planY(7) - projected(2).Y) ^ 2
                            ' depthOffset is the plan distance from projected(2) to planX(7), and
                            ' edgeOffset is the distance from planX(1) to planX(8).
                            depthOffset = Math.Sqrt(length) : length = (planX(1) - planX(8)) ^ 2 + (planY(1) - planY(8)) ^ 2 : edgeOffset = Math.Sqrt(length)
                        ElseIf splitKind = 2 Then : centerX = 0.0# : centerY = 0.0# : centerZ = 0.0#
                            ' Kind 2 takes the centre from the face formed by planX(10), planX(11)
                            ' and their shift points, and far from the face formed by planX(5),
                            ' planX(6) and their shift points. No joint frames are written for
                            ' this kind.
                            centerX += worldX(10) : centerY += worldY(10) : centerZ += worldZ(10) : centerX += worldX(11) : centerY += worldY(11) : centerZ += worldZ(11) : centerX += shiftX(10) : centerY += shiftY(10) : centerZ += shiftZ(10) : centerX += shiftX(11)
                            centerY += shiftY(11) : centerZ += shiftZ(11) : centerX /= 4.0# : centerY /= 4.0# : centerZ /= 4.0# : farX = 0.0# : farY = 0.0# : farZ = 0.0#
                            farX += worldX(5) : farY += worldY(5) : farZ += worldZ(5) : farX += worldX(6) : farY += worldY(6) : farZ += worldZ(6) : farX += shiftX(6) : farY += shiftY(6)
                            farZ += shiftZ(6) : farX += shiftX(5) : farY += shiftY(5) : farZ += shiftZ(5) : farX /= 4.0# : farY /= 4.0# : farZ /= 4.0# : deltaX = farX - centerX : deltaY = farY - centerY
                            ' Direction flags are set from the deltas by the same rule as in kind
                            ' 1.
                            If Math.Abs(deltaX) < 0.00001 Then
                                If deltaY >= 0.0# Then : isUp = True
                                Else : isDown = True
                                End If
                            ElseIf deltaX >= 0.0# Then : isRight = True
                            Else : isLeft = True
                            End If : deltaX = Math.Abs(deltaX) : deltaY = Math.Abs(deltaY) : length = (planX(5) - planX(6)) ^ 2 + (planY(5) - planY(6)) ^ 2
                            length = Math.Sqrt(length)
                            ' outWidth or outHeight is the length planX(5)–planX(6), as in kind 1.
                            If pivotMode = 1 Or pivotMode = 2 Then : outWidth = length : outHeight = panelHeight
                            Else : outWidth = panelWidth : outHeight = length
                            End If : length = (planX(10) - planX(11)) ^ 2 + (planY(10) - planY(11)) ^ 2 : length = Math.Sqrt(length)
                            ' The ByRef panelWidth (modes 1 and 2) or panelHeight (modes 3 and 4)
                            ' is overwritten with the length planX(10)–planX(11). edgeOffset is
                            ' then the distance from projected(1) to planX(1), and depthOffset is
                            ' 0.
                            If pivotMode = 1 Or pivotMode = 2 Then : panelWidth = length
                            Else : panelHeight = length
                            End If : length = (planX(1) - projected(1).X) ^ 2 + (planY(1) - projected(1).Y) ^ 2 : edgeOffset = Math.Sqrt(length) : depthOffset = 0.0#
                        ElseIf (splitKind = 12 Or splitKind = 13 Or splitKind = 14) Then
                            ' Kinds 12 and 13 centre on the first four vertices of frame 1 of the
                            ' neighbouring joint at neighborIndex, and take far from the
                            ' planX(10), planX(11) face.
                            If (splitKind = 12 Or splitKind = 13) Then : centerX = 0.0# : centerY = 0.0# : centerZ = 0.0#
                                For j = 1 To 4
                                    centerX += ProjectState.JointArray(neighborIndex).Frames(1).Vectors(j).X
                                    centerY += ProjectState.JointArray(neighborIndex).Frames(1).Vectors(j).Y
                                    centerZ += ProjectState.JointArray(neighborIndex).Frames(1).Vectors(j).Z
                                Next j
                                centerX /= 4.0# : centerY /= 4.0# : centerZ /= 4.0# : farX = 0.0# : farY = 0.0#
                                farZ = 0.0# : farX += worldX(10) : farY += worldY(10) : farZ += worldZ(10) : farX += worldX(11) : farY += worldY(11)
                                farZ += worldZ(11) : farX += shiftX(10) : farY += shiftY(10) : farZ += shiftZ(10) : farX += shiftX(11) : farY += shiftY(11)
                                farZ += shiftZ(11) : farX /= 4.0# : farY /= 4.0# : farZ /= 4.0# : deltaX = farX - centerX : deltaY = farY - centerY
                            ElseIf splitKind = 14 Then : farX = 0.0# : farY = 0.0# : farZ = 0.0#
                                ' Kind 14 uses no neighbour for the direction: far is the
                                ' planX(10), planX(11) face, and the centre is the face of
                                ' planX(9), planX(1) and their shift points.
                                farX += worldX(10) : farY += worldY(10) : farZ += worldZ(10) : farX += worldX(11) : farY += worldY(11) : farZ += worldZ(11)
                                farX += shiftX(10) : farY += shiftY(10) : farZ += shiftZ(10) : farX += shiftX(11) : farY += shiftY(11) : farZ += shiftZ(11)
                                farX /= 4.0# : farY /= 4.0# : farZ /= 4.0# : centerX = 0.0# : centerY = 0.0# : centerZ = 0.0#
                                centerX += worldX(9) : centerY += worldY(9) : centerZ += worldZ(9) : centerX += worldX(1) : centerY += worldY(1) : centerZ += worldZ(1) : centerX += shiftX(9) : centerY += shiftY(9)
                                centerZ += shiftZ(9) : centerX += shiftX(1) : centerY += shiftY(1) : centerZ += shiftZ(1) : centerX /= 4.0# : centerY /= 4.0# : centerZ /= 4.0#
                                deltaX = farX - centerX : deltaY = farY - centerY
                            End If
                            ' Flags are set from the deltas by the same rule as in the other
                            ' kinds.
                            If Math.Abs(deltaX) < 0.00001 Then
                                If deltaY >= 0.0# Then
                                    isUp = True
                                Else : isDown = True
                                End If
                            ElseIf deltaX >= 0.0# Then : isRight = True
                            Else : isLeft = True
                            End If
                            ' Only kind 14 reports the deltas, as magnitudes; kinds 12 and 13
                            ' return zero deltas.
                            If splitKind = 14 Then : deltaX = Math.Abs(deltaX) : deltaY = Math.Abs(deltaY)
                            Else : deltaX = 0 : deltaY = 0
                            End If
                            ' Kind 14 sizes the output by planX(5)–planX(6) and takes edgeOffset
                            ' from planX(1)–planX(8). length is then reused as the distance from
                            ' projected(1) to planX(1).
                            If splitKind = 14 Then : length = (planX(5) - planX(6)) ^ 2 + (planY(5) - planY(6)) ^ 2 : length = Math.Sqrt(length)
                                If pivotMode = 1 Or pivotMode = 2 Then : outWidth = length : outHeight = panelHeight
                                Else : outWidth = panelWidth : outHeight = length
                                End If : length = (planX(1) - planX(8)) ^ 2 + (planY(1) - planY(8)) ^ 2
                                edgeOffset = Math.Sqrt(length) : length = (planX(1) - projected(1).X) ^ 2 + (planY(1) - projected(1).Y) ^ 2
                                length = Math.Sqrt(length) : centerZ = 0.0#
                                ' depthOffset is the neighbour's depth (mean Z of frame 1 vertices
                                ' 5 to 8 minus mean Z of vertices 1 to 4), less length and
                                ' edgeOffset. Example: means of 50 and 10, with length 5 and
                                ' edgeOffset 20, give 50 − 10 − 5 − 20 = 15.
                                For j = 1 To 4 : centerZ += ProjectState.JointArray(neighborIndex).Frames(1).Vectors(j).Z : Next j
                                centerZ /= 4.0# : farZ = 0.0#
                                For j = 5 To 8 : farZ += ProjectState.JointArray(neighborIndex).Frames(1).Vectors(j).Z : Next j : farZ /= 4.0# : depthOffset = farZ - centerZ - length - edgeOffset
                            ElseIf splitKind = 13 Then : length = (planX(1) - planX(9)) ^ 2 + (planY(1) - planY(9)) ^ 2 : length = Math.Sqrt(length)
                                ' Kind 13 sizes the output by planX(1)–planX(9) and takes
                                ' edgeOffset from planX(1)–planX(8), with no depth offset.
                                If pivotMode = 1 Or pivotMode = 2 Then : outWidth = length : outHeight = panelHeight
                                Else : outWidth = panelWidth : outHeight = length
                                End If : length = (planX(1) - planX(8)) ^ 2 + (planY(1) - planY(8)) ^ 2
                                edgeOffset = Math.Sqrt(length) : depthOffset = 0.0#
                            ElseIf splitKind = 12 Then : length = (planX(10) - planX(11)) ^ 2 + (planY(10) - planY(11)) ^ 2 : length = Math.Sqrt(length)
                                ' Kind 12 sizes the output by planX(10)–planX(11), the segment
                                ' both points cut on the start-edge line, and measures edgeOffset
                                ' from planX(11) to planX(8).
                                If pivotMode = 1 Or pivotMode = 2 Then : outWidth = length : outHeight = panelHeight
                                Else : outWidth = panelWidth : outHeight = length
                                End If
                                length = (planX(11) - planX(8)) ^ 2 + (planY(11) - planY(8)) ^ 2
                                edgeOffset = Math.Sqrt(length) : depthOffset = 0
                            End If
                        ElseIf splitKind = 3 Or splitKind = 4 Then : centerX = 0.0# : centerY = 0.0#
                            ' Kinds 3 and 4 find the direction from the same two faces as kind 2.
                            centerZ = 0.0# : centerX += worldX(10) : centerY += worldY(10) : centerZ += worldZ(10) : centerX += worldX(11)
                            centerY += worldY(11) : centerZ += worldZ(11) : centerX += shiftX(10) : centerY += shiftY(10) : centerZ += shiftZ(10) : centerX += shiftX(11)
                            centerY += shiftY(11) : centerZ += shiftZ(11) : centerX /= 4.0# : centerY /= 4.0# : centerZ /= 4.0#
                            farX = 0.0# : farY = 0.0# : farZ = 0.0# : farX += worldX(5) : farY += worldY(5)
                            farZ += worldZ(5) : farX += worldX(6) : farY += worldY(6) : farZ += worldZ(6) : farX += shiftX(6) : farY += shiftY(6)
                            farZ += shiftZ(6) : farX += shiftX(5) : farY += shiftY(5) : farZ += shiftZ(5) : farX /= 4.0# : farY /= 4.0# : farZ /= 4.0#
                            deltaX = farX - centerX : deltaY = farY - centerY
                            If Math.Abs(deltaX) < 0.00001 Then
                                If deltaY >= 0.0# Then
                                    isUp = True
                                Else : isDown = True
                                End If
                            ElseIf deltaX >= 0.0# Then : isRight = True
                            Else : isLeft = True
                            End If : deltaX = Math.Abs(deltaX) : deltaY = Math.Abs(deltaY)
                            length = (planX(5) - planX(6)) ^ 2 + (planY(5) - planY(6)) ^ 2 : length = Math.Sqrt(length)
                            ' Kinds 3 and 4 report the narrowed end edge through panelWidth or
                            ' panelHeight rather than outWidth and outHeight, which are zeroed
                            ' along with both offsets.
                            If pivotMode = 1 Or pivotMode = 2 Then
                                panelWidth = length
                            Else : panelHeight = length
                            End If : outWidth = 0 : outHeight = 0 : depthOffset = 0 : edgeOffset = 0
                        End If
                    ' Mode 5 lifts each start corner by _retryAttempts along +Z, the direction
                    ' from (0, 0, 0) to (0, 0, 1), into slots 1 to 4 of worldX to worldZ. That
                    ' distance is also reported as depthOffset.
                    Case 5 : For k = 1 To 4 : ax = backup.Frames(1).Vectors(k).X : ay = backup.Frames(1).Vectors(k).Y
                            az = backup.Frames(1).Vectors(k).Z : length = _retryAttempts : Call Geometry.OffsetPoint3D(ax, ay, az, 0.0#, 0.0#, 0.0#, _
                            0.0#, 0.0#, 1.0#, length, worldX(k), worldY(k), worldZ(k))
                        Next k : depthOffset = _retryAttempts : ProjectState.JointArray(jointIndex).Count2 = 2
                        ' Two scratch frames are built: frame 1 runs from the start corners to the
                        ' lifted ones, and frame 2 from the lifted corners to the end corners 5 to
                        ' 8. The copy-back at the end replaces both.
                        ReDim ProjectState.JointArray(jointIndex).Frames(2) : ProjectState.JointArray(jointIndex).Frames(1).Measure1 = backup.Frames(1).Measure1 : ProjectState.JointArray(jointIndex).Frames(1).Count1 = 8
                        ProjectState.JointArray(jointIndex).Frames(1).Count2 = backup.Frames(1).Count2 : ReDim ProjectState.JointArray(jointIndex).Frames(1).Vectors(8)
                        For k = 1 To 4 : ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).X = backup.Frames(1).Vectors(k).X
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).Y = backup.Frames(1).Vectors(k).Y : ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).Z = backup.Frames(1).Vectors(k).Z
                        Next k
                        For k = 5 To 8 : ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).X = worldX(k - 4)
                            ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).Y = worldY(k - 4) : ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).Z = worldZ(k - 4)
                        Next k
                        ProjectState.JointArray(jointIndex).Frames(2).Measure1 = backup.Frames(1).Measure1 : ProjectState.JointArray(jointIndex).Frames(2).Count1 = 8
                        ProjectState.JointArray(jointIndex).Frames(2).Count2 = backup.Frames(1).Count2 : ReDim ProjectState.JointArray(jointIndex).Frames(2).Vectors(8)
                        For k = 1 To 4
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).X = worldX(k) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).Y = worldY(k) : ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).Z = worldZ(k)
                        Next k
                        For k = 5 To 8 : ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).X = backup.Frames(1).Vectors(k).X
                            ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).Y = backup.Frames(1).Vectors(k).Y : ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).Z = backup.Frames(1).Vectors(k).Z
                        Next k
                        ' The centre is the mean start corner and far the mean end corner, so the
                        ' deltas give the signed start-to-end offset. Unlike modes 1 to 4, they
                        ' are not made absolute and no direction flag is set. For example, corners
                        ' centred on start (10, 5) and end (14, 2) give deltaX 4 and deltaY −3.
                        centerX = 0.0# : centerY = 0.0# : centerZ = 0.0#
                        For k = 1 To 4 : centerX += ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).X : centerY += ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).Y : centerZ += ProjectState.JointArray(jointIndex).Frames(1).Vectors(k).Z
                        Next k : centerX /= 4.0# : centerY /= 4.0# : centerZ /= 4.0# : farX = 0.0# : farY = 0.0# : farZ = 0.0#
                        For k = 5 To 8
                            farX += ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).X : farY += ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).Y : farZ += ProjectState.JointArray(jointIndex).Frames(2).Vectors(k).Z
                        Next k : farX /= 4.0# : farY /= 4.0# : farZ /= 4.0# : deltaX = farX - centerX : deltaY = farY - centerY
                        ' splitKind is 5 for this mode, or 0 when useNeighbor is set; the geometry
                        ' above is computed either way.
                        If useNeighbor Then : splitKind = 0
                        Else : splitKind = 5
                        End If
                End Select
            End If
        End If
        ' The copy-back gives the joint the snapshot's frame count and each frame's counts,
        ' Measure1 and vectors. This undoes the frames written for kinds 1 and 5 and leaves the
        ' rotated corner X and Y from the snapshot in frame 1. ReDim gives each frame a fresh
        ' vector array before the values are copied in.
        ProjectState.JointArray(jointIndex).Count2 = backup.Count2 : ReDim ProjectState.JointArray(jointIndex).Frames(backup.Count2)
        For i = 1 To backup.Count2 : ProjectState.JointArray(jointIndex).Frames(i).Count1 = backup.Frames(i).Count1 : ProjectState.JointArray(jointIndex).Frames(i).Measure1 = backup.Frames(i).Measure1
            ProjectState.JointArray(jointIndex).Frames(i).Count2 = backup.Frames(i).Count2 : ReDim ProjectState.JointArray(jointIndex).Frames(i).Vectors(ProjectState.JointArray(jointIndex).Frames(i).Count1)
            For j = 1 To ProjectState.JointArray(jointIndex).Frames(i).Count1 : ProjectState.JointArray(jointIndex).Frames(i).Vectors(j).X = backup.Frames(i).Vectors(j).X
                ProjectState.JointArray(jointIndex).Frames(i).Vectors(j).Y = backup.Frames(i).Vectors(j).Y : ProjectState.JointArray(jointIndex).Frames(i).Vectors(j).Z = backup.Frames(i).Vectors(j).Z
            Next j : Next i
        ' result is still the True it was given at the start, since nothing in the function
        ' assigns it again.
        Return result
    End Function
#End Region

End Class
End Namespace
