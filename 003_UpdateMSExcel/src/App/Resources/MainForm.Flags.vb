' Derives movement flags and signed offsets for one sample in ProjectState.JointArray by
' averaging, bounding or projecting its joint points over a window of frames. The window comes
' from the pattern type and the segment in ProjectState.Settings.Patterns. ComputeSignalFlags and
' ComputeTrendFlags read this shared state but never write it, and they hand every result back
' through ByRef arguments. Both use Geometry for projections, distances and turn signs. The
' remaining functions map keys from StringTable to display names or normalized symbols, and map a
' pattern type to a Matrix.Step.
Namespace App.Resources
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Fills direction flags and up to four offsets for one sample. A segment of 1 takes the frame
    ''' window from the start of the sample, and any other value takes it from the end. Only the
    ''' first branch resets the outputs; the other branches only ever set flags to True, so the
    ''' caller must clear the flags beforehand or values from an earlier call will remain.
    ''' </summary>
    Private Sub ComputeSignalFlags(ByVal sampleIndex As Integer, ByVal patternName As String, ByRef movedRight As Boolean, ByRef movedLeft As Boolean, ByRef movedDown As Boolean, ByRef movedUp As Boolean, _
                    ByRef deltaY1 As Double, ByRef deltaY2 As Double, ByRef deltaX1 As Double, ByRef deltaX2 As Double, ByRef segment As Integer)
        ' The A values collect joint points 1 to 4 and the B values collect points 5 to 8 of each
        ' frame; center values are bounding-box midpoints, while early and late values come from
        ' separate parts of the window.
        Dim centerAX, earlyAX, lateAX, centerAY, earlyAY, lateAY, totalAZ, earlyAZ, lateAZ As Double
        Dim centerBX, earlyBX, lateBX, centerBY, earlyBY, lateBY, totalBZ, earlyBZ, lateBZ As Double
        Dim lastFrame, pointIndex, sampleCount, frameIndex As Integer
        Dim patternType As String
        Dim frameSpan As Integer
        ' The end window is placed from FrameCount; the code treats Frames(1) as the first frame,
        ' so frame indices here start at 1.
        Dim totalFrames As Integer = ProjectState.JointArray(sampleIndex).FrameCount
        centerBX = 0
        centerBY = 0
        totalBZ = 0
        centerAX = 0
        centerAY = 0
        totalAZ = 0
        earlyBX = 0
        earlyBY = 0
        earlyBZ = 0
        earlyAX = 0
        earlyAY = 0
        earlyAZ = 0
        lateBX = 0
        lateBY = 0
        lateBZ = 0
        lateAX = 0
        lateAY = 0
        lateAZ = 0
        pointIndex = 0
        patternType = ""
        ' The frame span comes from Patterns(1).StartType or EndType chosen by segment, not from
        ' the patternName argument, although the later branches test patternName.
        If segment = 1 Then
            patternType = ProjectState.Settings.Patterns(1).StartType
        Else
            patternType = ProjectState.Settings.Patterns(1).EndType
        End If
        Dim firstFrame As Integer
        Dim p1X, p1Y, p2X, p2Y, midAX, midAY, p3X, p3Y, p4X, p4Y, midBX, midBY, projX, projDistance, projY, projX2, projDistance2, projY2 As Double
        Dim maxAX, maxAY, maxBX, maxBY, minAX, minAY, minBX, minBY, curX, curY As Double
        Dim turn, halfX1, halfY1, halfX2, halfY2, halfX3, halfY3 As Double
        Dim handSide As String
        Dim pointX1, pointX2, pointX3, pointX4, pointX5, pointX6, pointY1, pointY2, pointY3, pointY4, pointY5, pointY6 As Double
        Dim turn2, halfX4, halfY4, halfX5, halfY5, halfX6, halfY6 As Double
        Dim handSide2 As String
        Dim pointX7, pointX8, pointX9, pointX10, pointX11, pointX12, pointY7, pointY8, pointY9, pointY10, pointY11, pointY12 As Double
        ' Only frameSpan is read later. A type that matches no case leaves frameSpan at the
        ' Integer default of 0.
        Select Case patternType
            Case CStr(StringTable.DecodeAt158Len2())
                sampleCount = 12
                frameSpan = 3
            Case CStr(StringTable.DecodeAt152Len2())
                sampleCount = 16
                frameSpan = 4
            Case CStr(StringTable.DecodeAt16Len2())
                sampleCount = 20
                frameSpan = 5
            Case CStr(StringTable.DecodeAt4Len2())
                sampleCount = 28
                frameSpan = 7
            Case CStr(StringTable.DecodeAt618Len2())
                sampleCount = 20
                frameSpan = 5
            Case CStr(StringTable.DecodeAt15718Len4())
                sampleCount = 16
                frameSpan = 4
            Case CStr(StringTable.DecodeAt15656Len4())
                sampleCount = 16
                frameSpan = 4
            Case CStr(StringTable.DecodeAt266Len2())
                sampleCount = 2
                frameSpan = 2
        End Select
        firstFrame = 0
        lastFrame = 0
        ' Worked case: segment 2, FrameCount 20, span 5 gives frames 16 to 20. With a span of 0,
        ' segment 1 gives the range 1 to 0, so every loop over the window runs zero times.
        If segment = 1 Then
            firstFrame = 1
            lastFrame = frameSpan
        Else
            firstFrame = totalFrames - frameSpan + 1
            lastFrame = totalFrames
        End If
        ' Five-frame layout: the early mean covers the first three frames of the window and the
        ' late mean covers its last frame.
        If patternType = CStr(StringTable.DecodeAt16Len2()) Then
            ' With a span of 5 this loop covers three frames, and 3 frames times 4 points gives
            ' the divisor of 12 below; any other span would make 12 disagree with the number of
            ' points summed.
            For frameIndex = firstFrame To lastFrame - 2
                For pointIndex = 5 To 8
                    earlyBX = earlyBX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    earlyBY = earlyBY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    earlyBZ = earlyBZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                Next
                For pointIndex = 1 To 4
                    earlyAX = earlyAX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    earlyAY = earlyAY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    earlyAZ = earlyAZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                Next
            Next
            earlyBX = earlyBX / 12
            earlyBY = earlyBY / 12
            earlyBZ = earlyBZ / 12
            earlyAX = earlyAX / 12
            earlyAY = earlyAY / 12
            earlyAZ = earlyAZ / 12
            ' This loop covers exactly one frame, so it sums 4 points, which matches the divisor
            ' of 4.
            For frameIndex = lastFrame To lastFrame
                For pointIndex = 5 To 8
                    lateBX = lateBX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    lateBY = lateBY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    lateBZ = lateBZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                Next
                For pointIndex = 1 To 4
                    lateAX = lateAX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    lateAY = lateAY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    lateAZ = lateAZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                Next
            Next
            lateBX = lateBX / 4
            lateBY = lateBY / 4
            lateBZ = lateBZ / 4
            lateAX = lateAX / 4
            lateAY = lateAY / 4
            lateAZ = lateAZ / 4
            ' This branch alone clears all eight outputs before setting them, so its results never
            ' mix with earlier values.
            movedRight = False
            movedLeft = False
            movedDown = False
            movedUp = False
            deltaY1 = 0
            deltaY2 = 0
            deltaX1 = 0
            deltaX2 = 0
            ' The reference line runs from the midpoint of frame 1 points 1 and 2 to the midpoint
            ' of frame 2 points 3 and 4. These frames are fixed whatever the segment is.
            p1X = ProjectState.JointArray(sampleIndex).Frames(1).Points(1).X
            p2X = ProjectState.JointArray(sampleIndex).Frames(1).Points(2).X
            p1Y = ProjectState.JointArray(sampleIndex).Frames(1).Points(1).Y
            p2Y = ProjectState.JointArray(sampleIndex).Frames(1).Points(2).Y
            p3X = ProjectState.JointArray(sampleIndex).Frames(2).Points(3).X
            p4X = ProjectState.JointArray(sampleIndex).Frames(2).Points(4).X
            p3Y = ProjectState.JointArray(sampleIndex).Frames(2).Points(3).Y
            p4Y = ProjectState.JointArray(sampleIndex).Frames(2).Points(4).Y
            midAX = (p1X + p2X) / 2
            midAY = (p1Y + p2Y) / 2
            midBX = (p3X + p4X) / 2
            midBY = (p3Y + p4Y) / 2
            ' StrComp with CompareMethod.Binary is a case-sensitive ordinal compare. The axis is
            ' chosen by EndDirection even when segment is 1.
            If StrComp(ProjectState.Settings.Patterns(1).EndDirection, CStr(StringTable.DecodeAt158Len2()), CompareMethod.Binary) <> 0 Then
                ' Equal Y values count as moving down. deltaX1 is set to lateAX minus earlyAX only
                ' to keep its sign; its magnitude is replaced below.
                If earlyAY <= lateAY Then
                    movedDown = True
                    deltaX1 = -(earlyAX - lateAX)
                Else
                    movedUp = True
                    deltaX1 = -(earlyAX - lateAX)
                End If
                projX = 0
                projY = 0
                ' projX and projY are zeroed and then receive the point that ProjectPoint derives
                ' from the late A mean and the midA–midB line. Its distance to the early A mean
                ' gives the magnitude. Example: a provisional deltaX1 of -2 and a distance of 3
                ' give -3.
                Geometry.ProjectPoint(lateAX, lateAY, midAX, midAY, midBX, midBY, projX, projY)
                projDistance = Geometry.Distance(projX, projY, earlyAX, earlyAY)
                ' A provisional value of exactly 0 takes the Else path, so the result is the
                ' positive distance.
                If deltaX1 < 0 Then
                    deltaX1 = projDistance * -1
                Else
                    deltaX1 = projDistance
                End If
            Else
                ' Horizontal case: a larger early X means moving left, and equal X values count as
                ' moving right. deltaY1 keeps the sign of lateAY minus earlyAY, and its magnitude
                ' comes from the same projected distance.
                If earlyAX > lateAX Then
                    movedLeft = True
                    deltaY1 = -(earlyAY - lateAY)
                Else
                    movedRight = True
                    deltaY1 = -(earlyAY - lateAY)
                End If
                projX2 = 0
                projY2 = 0
                Geometry.ProjectPoint(lateAX, lateAY, midAX, midAY, midBX, midBY, projX2, projY2)
                projDistance2 = Geometry.Distance(projX2, projY2, earlyAX, earlyAY)
                If deltaY1 < 0 Then
                    deltaY1 = projDistance2 * -1
                Else
                    deltaY1 = projDistance2
                End If
            End If
        ElseIf patternName = CStr(StringTable.DecodeAt4Len2()) Then
            maxAX = 0
            maxAY = 0
            minAX = 0
            minAY = 0
            maxBX = 0
            maxBY = 0
            minBX = 0
            minBY = 0
            curX = 0
            curY = 0
            ' The maximum is seeded from point 1 of the first frame and then raised. The next loop
            ' seeds the minimum from that finished maximum, so the two passes must stay in this
            ' order.
            For frameIndex = firstFrame To lastFrame
                If frameIndex = firstFrame Then
                    maxAX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(1).X
                End If
                If frameIndex = firstFrame Then
                    maxAY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(1).Y
                End If
                For pointIndex = 1 To 4
                    curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    If maxAX <= curX Then maxAX = curX
                    curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    If maxAY <= curY Then maxAY = curY
                    totalAZ = totalAZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                Next
            Next
            For frameIndex = firstFrame To lastFrame
                If frameIndex = firstFrame Then
                    minAX = maxAX
                End If
                If frameIndex = firstFrame Then
                    minAY = maxAY
                End If
                For pointIndex = 1 To 4
                    curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    If minAX > curX Then minAX = curX
                    curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    If minAY > curY Then minAY = curY
                Next
            Next
            For frameIndex = firstFrame To lastFrame
                If frameIndex = firstFrame Then
                    maxBX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(5).X
                End If
                If frameIndex = firstFrame Then
                    maxBY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(5).Y
                End If
                For pointIndex = 5 To 8
                    curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    If maxBX <= curX Then maxBX = curX
                    curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    If maxBY <= curY Then maxBY = curY
                    totalBZ = totalBZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                Next
            Next
            For frameIndex = firstFrame To lastFrame
                If frameIndex = firstFrame Then
                    minBX = maxBX
                End If
                If frameIndex = firstFrame Then
                    minBY = maxBY
                End If
                For pointIndex = 5 To 8
                    curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                    If minBX > curX Then minBX = curX
                    curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                    If minBY > curY Then minBY = curY
                Next
            Next
            ' Each center is the midpoint of its box, for example maxAX 8 and minAX 2 give
            ' centerAX 5. The Z totals are divided by 28, which is 7 frames of 4 points each.
            centerAX = (maxAX + minAX) / 2
            centerAY = (maxAY + minAY) / 2
            totalAZ = totalAZ / 28
            centerBX = (maxBX + minBX) / 2
            centerBY = (maxBY + minBY) / 2
            totalBZ = totalBZ / 28
            ' When Variation equals this key or is empty, the early part is the first three frames
            ' and the late part is the next four. Otherwise early is frames 4 to 6 of the window
            ' and late is the rest, and the offset outputs trade places.
            If ProjectState.Settings.Patterns(1).Variation = CStr(StringTable.DecodeAt26Len2()) Or ProjectState.Settings.Patterns(1).Variation = "" Then
                ' Three frames of 4 points each give the divisor of 12 for these means.
                For frameIndex = firstFrame To firstFrame + 2
                    For pointIndex = 1 To 4
                        earlyAX = earlyAX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        earlyAY = earlyAY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        earlyAZ = earlyAZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                    Next
                    For pointIndex = 5 To 8
                        earlyBX = earlyBX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        earlyBY = earlyBY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        earlyBZ = earlyBZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                    Next
                Next
                earlyBX = earlyBX / 12
                earlyBY = earlyBY / 12
                earlyBZ = earlyBZ / 12
                earlyAX = earlyAX / 12
                earlyAY = earlyAY / 12
                earlyAZ = earlyAZ / 12
                ' The bounding variables and Z totals are reused, so they are reset here; without
                ' this, the late box would start from the whole-window extremes.
                maxAX = 0
                maxAY = 0
                minAX = 0
                minAY = 0
                maxBX = 0
                maxBY = 0
                minBX = 0
                minBY = 0
                curX = 0
                curY = 0
                totalAZ = 0
                totalBZ = 0
                ' Frames firstFrame+3 to firstFrame+6 are four frames, or 16 points, which is the
                ' Z divisor below. Late X and Y are box midpoints, not means.
                For frameIndex = firstFrame + 3 To firstFrame + 6
                    If frameIndex = firstFrame + 3 Then
                        maxAX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(1).X
                    End If
                    If frameIndex = firstFrame + 3 Then
                        maxAY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(1).Y
                    End If
                    For pointIndex = 1 To 4
                        curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        If maxAX <= curX Then maxAX = curX
                        curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        If maxAY <= curY Then maxAY = curY
                        totalAZ = totalAZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                    Next
                Next
                For frameIndex = firstFrame + 3 To firstFrame + 6
                    If frameIndex = firstFrame + 3 Then
                        minAX = maxAX
                    End If
                    If frameIndex = firstFrame + 3 Then
                        minAY = maxAY
                    End If
                    For pointIndex = 1 To 4
                        curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        If minAX > curX Then minAX = curX
                        curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        If minAY > curY Then minAY = curY
                    Next
                Next
                For frameIndex = firstFrame + 3 To firstFrame + 6
                    If frameIndex = firstFrame + 3 Then
                        maxBX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(5).X
                    End If
                    If frameIndex = firstFrame + 3 Then
                        maxBY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(5).Y
                    End If
                    For pointIndex = 5 To 8
                        curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        If maxBX <= curX Then maxBX = curX
                        curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        If maxBY <= curY Then maxBY = curY
                        totalBZ = totalBZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                    Next
                Next
                For frameIndex = firstFrame + 3 To firstFrame + 6
                    If frameIndex = firstFrame + 3 Then
                        minBX = maxBX
                    End If
                    If frameIndex = firstFrame + 3 Then
                        minBY = maxBY
                    End If
                    For pointIndex = 5 To 8
                        curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        If minBX > curX Then minBX = curX
                        curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        If minBY > curY Then minBY = curY
                    Next
                Next
                lateAX = (maxAX + minAX) / 2
                lateAY = (maxAY + minAY) / 2
                lateAZ = totalAZ / 16
                lateBX = (maxBX + minBX) / 2
                lateBY = (maxBY + minBY) / 2
                lateBZ = totalBZ / 16
                deltaY1 = 0
                deltaY2 = 0
                deltaX1 = 0
                deltaX2 = 0
                ' Offsets are measured from the whole-window center: deltaY1 is lateAY minus
                ' centerAY, so centerAY 10 and lateAY 13 give 3. The 2-suffixed outputs use the
                ' early means.
                deltaY1 = -(centerAY - lateAY)
                deltaY2 = -(centerAY - earlyAY)
                deltaX1 = -(centerAX - lateAX)
                deltaX2 = -(centerAX - earlyAX)
            Else
                ' Early means here come from the three frames at positions firstFrame+3 to
                ' firstFrame+5, again 12 points.
                For frameIndex = firstFrame + 3 To firstFrame + 5
                    For pointIndex = 1 To 4
                        earlyAX = earlyAX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        earlyAY = earlyAY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        earlyAZ = earlyAZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                    Next
                    For pointIndex = 5 To 8
                        earlyBX = earlyBX + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                        earlyBY = earlyBY + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                        earlyBZ = earlyBZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                    Next
                Next
                earlyBX = earlyBX / 12
                earlyBY = earlyBY / 12
                earlyBZ = earlyBZ / 12
                earlyAX = earlyAX / 12
                earlyAY = earlyAY / 12
                earlyAZ = earlyAZ / 12
                maxAX = 0
                maxAY = 0
                minAX = 0
                minAY = 0
                maxBX = 0
                maxBY = 0
                minBX = 0
                minBY = 0
                curX = 0
                curY = 0
                totalAZ = 0
                totalBZ = 0
                ' The late box skips absolute frame numbers 4, 5 and 6. With firstFrame 1 that
                ' keeps frames 1, 2, 3 and 7, which is 16 points and matches the divisor of 16,
                ' and the seed frame firstFrame is among those kept.
                For frameIndex = firstFrame To lastFrame
                    If frameIndex <> 4 AndAlso frameIndex <> 5 AndAlso frameIndex <> 6 Then
                        If frameIndex = firstFrame Then
                            maxAX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(1).X
                        End If
                        If frameIndex = firstFrame Then
                            maxAY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(1).Y
                        End If
                        For pointIndex = 1 To 4
                            curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                            If maxAX <= curX Then maxAX = curX
                            curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                            If maxAY <= curY Then maxAY = curY
                            totalAZ = totalAZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                        Next
                    End If
                Next
                For frameIndex = firstFrame To lastFrame
                    If frameIndex <> 4 AndAlso frameIndex <> 5 AndAlso frameIndex <> 6 Then
                        If frameIndex = firstFrame Then
                            minAX = maxAX
                        End If
                        If frameIndex = firstFrame Then
                            minAY = maxAY
                        End If
                        For pointIndex = 1 To 4
                            curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                            If minAX > curX Then minAX = curX
                            curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                            If minAY > curY Then minAY = curY
                        Next
                    End If
                Next
                For frameIndex = firstFrame To lastFrame
                    If frameIndex <> 4 AndAlso frameIndex <> 5 AndAlso frameIndex <> 6 Then
                        If frameIndex = firstFrame Then
                            maxBX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(5).X
                        End If
                        If frameIndex = firstFrame Then
                            maxBY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(5).Y
                        End If
                        For pointIndex = 5 To 8
                            curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                            If maxBX <= curX Then maxBX = curX
                            curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                            If maxBY <= curY Then maxBY = curY
                            totalBZ = totalBZ + ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Z
                        Next
                    End If
                Next
                For frameIndex = firstFrame To lastFrame
                    If frameIndex <> 4 AndAlso frameIndex <> 5 AndAlso frameIndex <> 6 Then
                        If frameIndex = firstFrame Then
                            minBX = maxBX
                        End If
                        If frameIndex = firstFrame Then
                            minBY = maxBY
                        End If
                        For pointIndex = 5 To 8
                            curX = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).X
                            If minBX > curX Then minBX = curX
                            curY = ProjectState.JointArray(sampleIndex).Frames(frameIndex).Points(pointIndex).Y
                            If minBY > curY Then minBY = curY
                        Next
                    End If
                Next
                lateAX = (maxAX + minAX) / 2
                lateAY = (maxAY + minAY) / 2
                lateAZ = totalAZ / 16
                lateBX = (maxBX + minBX) / 2
                lateBY = (maxBY + minBY) / 2
                lateBZ = totalBZ / 16
                deltaY1 = 0
                deltaY2 = 0
                deltaX1 = 0
                deltaX2 = 0
                ' The outputs are swapped compared with the other variation: the 1-suffixed
                ' offsets come from the early means and the 2-suffixed ones from the late box.
                deltaY1 = -(centerAY - earlyAY)
                deltaY2 = -(centerAY - lateAY)
                deltaX1 = -(centerAX - earlyAX)
                deltaX2 = -(centerAX - lateAX)
            End If
        ElseIf patternName = CStr(StringTable.DecodeAt15718Len4()) Then
            handSide = ProjectState.Sides.StartSide
            pointX1 = ProjectState.JointArray(sampleIndex).Frames(1).Points(3).X
            pointY1 = ProjectState.JointArray(sampleIndex).Frames(1).Points(3).Y
            pointX2 = ProjectState.JointArray(sampleIndex).Frames(1).Points(4).X
            pointY2 = ProjectState.JointArray(sampleIndex).Frames(1).Points(4).Y
            pointX3 = ProjectState.JointArray(sampleIndex).Frames(2).Points(1).X
            pointY3 = ProjectState.JointArray(sampleIndex).Frames(2).Points(1).Y
            pointX4 = ProjectState.JointArray(sampleIndex).Frames(2).Points(2).X
            pointY4 = ProjectState.JointArray(sampleIndex).Frames(2).Points(2).Y
            pointX5 = ProjectState.JointArray(sampleIndex).Frames(3).Points(3).X
            pointY5 = ProjectState.JointArray(sampleIndex).Frames(3).Points(3).Y
            pointX6 = ProjectState.JointArray(sampleIndex).Frames(3).Points(4).X
            pointY6 = ProjectState.JointArray(sampleIndex).Frames(3).Points(4).Y
            halfX1 = (pointX1 - pointX2) / 2
            halfY1 = (pointY1 - pointY2) / 2
            halfX2 = (pointX3 - pointX4) / 2
            halfY2 = (pointY3 - pointY4) / 2
            halfX3 = (pointX5 - pointX6) / 2
            halfY3 = (pointY5 - pointY6) / 2
            ' A turn of exactly 0 takes the Else paths below.
            turn = Geometry.TurnDirection(halfX1, halfY1, halfX2, halfY2, halfX3, halfY3)
            ' Example: when StartSide matches the key and turn is 2, the flags are left and down;
            ' when StartSide differs, the same turn gives right and up.
            If handSide = CStr(StringTable.DecodeAt12Len2()) Then
                movedLeft = True
                If turn > 0 Then
                    movedDown = True
                Else
                    movedUp = True
                End If
            Else
                movedRight = True
                If turn > 0 Then
                    movedUp = True
                Else
                    movedDown = True
                End If
            End If
        ElseIf patternName = CStr(StringTable.DecodeAt15656Len4()) Then
            handSide2 = ProjectState.Sides.EndSide
            pointX7 = ProjectState.JointArray(sampleIndex).Frames(3).Points(3).X
            pointY7 = ProjectState.JointArray(sampleIndex).Frames(3).Points(3).Y
            pointX8 = ProjectState.JointArray(sampleIndex).Frames(3).Points(4).X
            pointY8 = ProjectState.JointArray(sampleIndex).Frames(3).Points(4).Y
            pointX9 = ProjectState.JointArray(sampleIndex).Frames(4).Points(1).X
            pointY9 = ProjectState.JointArray(sampleIndex).Frames(4).Points(1).Y
            pointX10 = ProjectState.JointArray(sampleIndex).Frames(4).Points(2).X
            pointY10 = ProjectState.JointArray(sampleIndex).Frames(4).Points(2).Y
            pointX11 = ProjectState.JointArray(sampleIndex).Frames(1).Points(3).X
            pointY11 = ProjectState.JointArray(sampleIndex).Frames(1).Points(3).Y
            pointX12 = ProjectState.JointArray(sampleIndex).Frames(1).Points(4).X
            pointY12 = ProjectState.JointArray(sampleIndex).Frames(1).Points(4).Y
            halfX4 = (pointX7 - pointX8) / 2
            halfY4 = (pointY7 - pointY8) / 2
            halfX5 = (pointX9 - pointX10) / 2
            halfY5 = (pointY9 - pointY10) / 2
            halfX6 = (pointX11 - pointX12) / 2
            halfY6 = (pointY11 - pointY12) / 2
            turn2 = Geometry.TurnDirection(halfX4, halfY4, halfX5, halfY5, halfX6, halfY6)
            If handSide2 = CStr(StringTable.DecodeAt12Len2()) Then
                movedUp = True
                If turn2 > 0 Then
                    movedLeft = True
                Else
                    movedRight = True
                End If
            Else
                movedDown = True
                If turn2 > 0 Then
                    movedRight = True
                Else
                    movedLeft = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets exactly one of sameSide or otherSide, and exactly one flag from either the up/down pair
    ''' or the left/right pair. Nothing is cleared first, so the caller must reset all flags
    ''' beforehand.
    ''' </summary>
    Private Sub ComputeTrendFlags(ByVal sampleIndex As Integer, ByVal patternName As String, ByRef movedRight As Boolean, ByRef movedLeft As Boolean, ByRef movedDown As Boolean, ByRef movedUp As Boolean, ByRef otherSide As Boolean, _
                    ByRef sameSide As Boolean, ByRef deltaY1 As Double, ByRef deltaY2 As Double, ByRef deltaX1 As Double, ByRef deltaX2 As Double, ByRef segment As Integer)
        Dim midAX, midAY, midBX, midBY, centerAX, earlyAX, lateAX, centerAY, earlyAY, lateAY, totalAZ As Double
        Dim earlyAZ, lateAZ, centerBX, earlyBX, lateBX, centerBY, earlyBY, lateBY, totalBZ, earlyBZ, lateBZ As Double
        Dim lastFrame As Integer
        Dim direction, startSide, endSide As String
        Dim midCX, midCY As Double
        Dim frameSpan As Integer
        Dim totalFrames As Integer = ProjectState.JointArray(sampleIndex).FrameCount
        centerBX = 0
        centerBY = 0
        totalBZ = 0
        centerAX = 0
        centerAY = 0
        totalAZ = 0
        earlyBX = 0
        earlyBY = 0
        earlyBZ = 0
        earlyAX = 0
        earlyAY = 0
        earlyAZ = 0
        lateBX = 0
        lateBY = 0
        lateBZ = 0
        lateAX = 0
        lateAY = 0
        lateAZ = 0
        direction = ""
        Dim firstFrame As Integer = 0
        lastFrame = 0
        ' patternName is passed ByVal, so overwriting it here does not change the caller's value.
        ' The segment chooses start or end settings from Patterns(1).
        If segment = 1 Then
            patternName = ProjectState.Settings.Patterns(1).StartType
            direction = ProjectState.Settings.Patterns(1).StartDirection
        Else
            patternName = ProjectState.Settings.Patterns(1).EndType
            direction = ProjectState.Settings.Patterns(1).EndDirection
        End If
        Dim p1X, p2X, p3X, p4X, p5X, p6X, p1Y, p2Y, p3Y, p4Y, p5Y, p6Y, turn, turn2 As Double
        ' This span table repeats the one in ComputeSignalFlags; a change to one should be made in
        ' both.
        Select Case patternName
            Case CStr(StringTable.DecodeAt158Len2())
                frameSpan = 3
            Case CStr(StringTable.DecodeAt152Len2())
                frameSpan = 4
            Case CStr(StringTable.DecodeAt16Len2())
                frameSpan = 5
            Case CStr(StringTable.DecodeAt4Len2())
                frameSpan = 7
            Case CStr(StringTable.DecodeAt618Len2())
                frameSpan = 5
            Case CStr(StringTable.DecodeAt15718Len4())
                frameSpan = 4
            Case CStr(StringTable.DecodeAt15656Len4())
                frameSpan = 4
            Case CStr(StringTable.DecodeAt266Len2())
                frameSpan = 2
        End Select
        If segment = 1 Then
            firstFrame = 1
            lastFrame = frameSpan
        Else
            firstFrame = totalFrames - frameSpan + 1
            lastFrame = totalFrames
        End If
        startSide = ""
        endSide = ""
        ' The three midpoints always come from frames 1, 2 and 4 whatever the segment is, so the
        ' sample needs at least four frames.
        p1X = ProjectState.JointArray(sampleIndex).Frames(1).Points(1).X
        p1Y = ProjectState.JointArray(sampleIndex).Frames(1).Points(1).Y
        p2X = ProjectState.JointArray(sampleIndex).Frames(1).Points(2).X
        p2Y = ProjectState.JointArray(sampleIndex).Frames(1).Points(2).Y
        p3X = ProjectState.JointArray(sampleIndex).Frames(2).Points(3).X
        p3Y = ProjectState.JointArray(sampleIndex).Frames(2).Points(3).Y
        p4X = ProjectState.JointArray(sampleIndex).Frames(2).Points(4).X
        p4Y = ProjectState.JointArray(sampleIndex).Frames(2).Points(4).Y
        p5X = ProjectState.JointArray(sampleIndex).Frames(4).Points(3).X
        p5Y = ProjectState.JointArray(sampleIndex).Frames(4).Points(3).Y
        p6X = ProjectState.JointArray(sampleIndex).Frames(4).Points(4).X
        p6Y = ProjectState.JointArray(sampleIndex).Frames(4).Points(4).Y
        midAX = (p1X + p2X) / 2
        midAY = (p1Y + p2Y) / 2
        midBX = (p3X + p4X) / 2
        midBY = (p3Y + p4Y) / 2
        midCX = (p5X + p6X) / 2
        midCY = (p5Y + p6Y) / 2
        ' Any of these three direction keys gives an up/down result based on StartSide. Every
        ' other direction, including an empty one, gives a left/right result based on EndSide.
        If direction = CStr(StringTable.DecodeAt158Len2()) Or direction = CStr(StringTable.DecodeAt9560Len4()) Or direction = CStr(StringTable.DecodeAt10288Len4()) Then
            startSide = ProjectState.Sides.StartSide
            ' sameSide is set only when the side string equals this key exactly; any other value,
            ' including an empty one, sets otherSide.
            If startSide = CStr(StringTable.DecodeAt12Len2()) Then
                sameSide = True
            Else
                otherSide = True
            End If
            ' A positive turn through midpoints A, B and C means up, and zero or a negative turn
            ' means down.
            turn = Geometry.TurnDirection(midAX, midAY, midBX, midBY, midCX, midCY)
            If turn > 0 Then
                movedUp = True
            Else
                movedDown = True
            End If
        Else
            endSide = ProjectState.Sides.EndSide
            If endSide = CStr(StringTable.DecodeAt12Len2()) Then
                sameSide = True
            Else
                otherSide = True
            End If
            turn2 = Geometry.TurnDirection(midAX, midAY, midBX, midBY, midCX, midCY)
            If turn2 > 0 Then
                movedLeft = True
            Else
                movedRight = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys are tested in order and the first match wins; a key that matches none of them returns
    ''' an empty string.
    ''' </summary>
    Private Function MapKeyToDisplayName(ByVal key As String) As String
        Dim result As String = ""
        If key = CStr(StringTable.DecodeAt150Len2()) Then
            result = CStr(StringTable.DecodeAt6340Len10())
        ElseIf key = CStr(StringTable.DecodeAt152Len2()) Then
            result = CStr(StringTable.DecodeAt7386Len12())
        ElseIf key = CStr(StringTable.DecodeAt4Len2()) Then
            result = CStr(StringTable.DecodeAt780Len10())
        ElseIf key = CStr(StringTable.DecodeAt20Len2()) Then
            result = CStr(StringTable.DecodeAt534Len10())
        ElseIf key = CStr(StringTable.DecodeAt132Len2()) Then
            result = CStr(StringTable.DecodeAt330Len12())
        ElseIf key = CStr(StringTable.DecodeAt370Len2()) Then
            result = CStr(StringTable.DecodeAt7610Len12())
        ElseIf key = CStr(StringTable.DecodeAt156Len2()) Then
            result = CStr(StringTable.DecodeAt16902Len12())
        ElseIf key = CStr(StringTable.DecodeAt158Len2()) Then
            result = CStr(StringTable.DecodeAt14612Len12())
        ElseIf key = CStr(StringTable.DecodeAt134Len2()) Then
            result = CStr(StringTable.DecodeAt14632Len10())
        ElseIf key = CStr(StringTable.DecodeAt3728Len2()) Then
            result = CStr(StringTable.DecodeAt14564Len12())
        ElseIf key = CStr(StringTable.DecodeAt130Len2()) Then
            result = CStr(StringTable.DecodeAt9268Len10())
        ElseIf key = CStr(StringTable.DecodeAt12714Len2()) Then
            result = CStr(StringTable.DecodeAt14424Len10())
        ElseIf key = CStr(StringTable.DecodeAt26Len2()) Then
            result = CStr(StringTable.DecodeAt14340Len8())
        ElseIf key = CStr(StringTable.DecodeAt610Len2()) Then
            result = CStr(StringTable.DecodeAt14308Len8())
        ElseIf key = CStr(StringTable.DecodeAt2142Len2()) Then
            result = CStr(StringTable.DecodeAt9032Len8())
        End If
        MapKeyToDisplayName = result
    End Function

    ''' <summary>
    ''' Prefixes are tested in order and the first match wins, so reordering the tests can change
    ''' results. Two different prefixes give the same result, and an unmatched symbol gives an empty
    ''' string. symbol must not be Nothing, because StartsWith is called on it.
    ''' </summary>
    Private Function NormalizeSymbol(ByVal symbol As String) As String
        Dim result As String = ""
        If symbol.StartsWith(CStr(StringTable.DecodeAt158Len2())) Then
            result = CStr(StringTable.DecodeAt10860Len10())
        ElseIf symbol.StartsWith(CStr(StringTable.DecodeAt130Len2())) Then
            result = CStr(StringTable.DecodeAt10754Len10())
        ElseIf symbol.StartsWith(CStr(StringTable.DecodeAt14Len2())) Then
            result = CStr(StringTable.DecodeAt10754Len10())
        ElseIf symbol.StartsWith(CStr(StringTable.DecodeAt0Len2())) Then
            result = CStr(StringTable.DecodeAt10026Len6())
        ElseIf symbol.StartsWith(CStr(StringTable.DecodeAt216Len2())) Then
            ' The longer prefix is only checked after the outer prefix has matched, and it chooses
            ' between two results.
            If symbol.StartsWith(CStr(StringTable.DecodeAt10286Len4())) Then
                result = CStr(StringTable.DecodeAt10286Len6())
            Else
                result = CStr(StringTable.DecodeAt10484Len8())
            End If
        Else
            result = ""
        End If
        NormalizeSymbol = result
    End Function

    ''' <summary>
    ''' The amount is compared with 0 exactly, as a Single, so a tiny non-zero amount counts as
    ''' non-zero. Mode is read from Patterns(0), while the flag routines read Patterns(1).
    ''' </summary>
    Private Function ClassifyPattern(ByVal patternType As String, ByVal direction As String, ByVal variation As String, ByVal amount As Single) As Matrix.Step
        If patternType = CStr(StringTable.DecodeAt158Len2()) Then
            ' Example: this type with an amount of 0 returns Step3, and any other amount returns
            ' Step2.
            If amount = 0 Then
                Return Matrix.Step.Step3
            End If
            Return Matrix.Step.Step2
        End If
        If patternType = CStr(StringTable.DecodeAt152Len2()) Then
            If ProjectState.Settings.Patterns(0).Mode = CStr(StringTable.DecodeAt44Len2()) Then
                If amount = 0 Then
                    Return Matrix.Step.Step7
                End If
                Return Matrix.Step.Step6
            End If
            If amount = 0 Then
                Return Matrix.Step.Step5
            End If
            Return Matrix.Step.Step4
        End If
        ' For this type only Mode decides the step; amount is not read.
        If patternType = CStr(StringTable.DecodeAt266Len2()) Then
            If ProjectState.Settings.Patterns(0).Mode = CStr(StringTable.DecodeAt44Len2()) Then
                Return Matrix.Step.Step9
            End If
            Return Matrix.Step.Step8
        End If
        If patternType = CStr(StringTable.DecodeAt16Len2()) Then
        ElseIf direction = CStr(StringTable.DecodeAt2972Len4()) Or direction = CStr(StringTable.DecodeAt18332Len4()) Then
        ElseIf patternType = CStr(StringTable.DecodeAt15656Len4()) Then
        End If
        ' Any pattern type not matched by the three tests above returns Step0.
        Return Matrix.Step.Step0
    End Function
End Class
End Namespace
