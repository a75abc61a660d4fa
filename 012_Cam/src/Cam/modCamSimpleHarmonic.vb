' Computes one simple-harmonic rise or fall segment of a roller-follower cam profile, stepping
' from the current angle to the segment end angle in cSteps equal increments. Each step derives
' normalized displacement, velocity, acceleration and jerk from a cosine law, turns the
' follower-centre radius into Cartesian profile points and scaled model points, and records radius
' of curvature and graph values. Progress lives in fields such as J, segmentLength, tempAngle3,
' LastX and segmentStartRadius that persist between calls. Segments must therefore be prepared in
' angle order, each call continuing from the radius and displacement the previous one left.
Namespace Cam
Module modCamSimpleHarmonic


    ''' <summary>
    ''' cBaseRadius is halved before use, so it acts as a diameter; the follower-centre base radius
    ''' is sqrt((cBaseRadius/2 - cFollowerRadius)^2 + cEccentricity^2), e.g. 100, 10 and 0 give 40.
    ''' </summary>
    Public Sub prepCamSimpleHarmonicRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)
        Try
            Scaleheight = cScaleheight
            Scalewidth = cScalewidth
            Dim ecount As Short = 0

            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            Camshapebaseradius = cBaseRadius / 2
            ' The shape radii are reset only when the profile starts at angle 0; later segments
            ' keep the values carried over.
            If tempAngle3 = 0 Then
                Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius
                Camshapesegmentstartradius = Camshapebaseradius / 2 - cFollowerRadius
            End If

            ' J is not reset here, so the loop runs from its carried value up to and including
            ' cSteps; starting at 0 it makes cSteps + 1 passes, covering both segment endpoints.
            Do While J < (cSteps + 1)

                ' On the last step the angle is snapped to the end angle, rounded to one decimal,
                ' so drift from repeated addition cannot make the 180 and 360 tests below miss.
                If J = cSteps Then tempAngle3 = Math.Round(cEndAngle, 1)

                CamBaseRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5

                '**************************************************************************************************************
                '************************************Velocity, Acceleration,Jerk************************************
                segmentPoint = Math.PI * segmentLength
                ' The phase pi * segmentLength goes through FormatNumber with five decimals, and
                ' that one value feeds the cosine and sine below, so all derived quantities share
                ' it.
                formatedSegmentPoint1 = regionalObj.FormatNumber(segmentPoint, "0.00000")
                formatedSegmentPoint2 = Math.Cos(formatedSegmentPoint1)
                ' Worked numbers: segmentLength 0 gives factor 0, 0.5 gives about 0.5 and 1 gives
                ' 1, so displacement grows from 0 to 2 * segmentCamLift across the segment.
                displacementFactor = (1 - formatedSegmentPoint2) / 2
                actualDisplacement = (2 * segmentCamLift) * displacementFactor
                ' Velocity, acceleration and jerk are the first three derivatives of the
                ' displacement factor with respect to segmentLength: (pi/2)sin, (pi^2/2)cos and
                ' -(pi^3/2)sin.
                actualVelocity = Math.Sin(formatedSegmentPoint1) * (Math.PI / 2)
                Actualacceleration = Math.Cos(formatedSegmentPoint1) * (Math.PI ^ 2 / 2)
                actualJerk = (Math.Sin(formatedSegmentPoint1) * -(Math.PI ^ 3 / 2))
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)
                VelocityCoefficient(J) = actualVelocity
                AccCoefficient(J) = Actualacceleration

                ' When initial and final lift are equal neither branch runs, and segmentRadius
                ' keeps whatever value it already held.
                If cInitialLift < cFinalLift Then       'rise
                    segmentRadius = segmentStartRadius + actualDisplacement
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If
                If cInitialLift > cFinalLift Then 'fall
                    segmentRadius = segmentStartRadius - actualDisplacement
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If

                tempAngle2 = segmentAngle
                ANArray(angleCounter) = tempAngle2
                ' At angle 0 the radius is forced to the base circle and only a model point is
                ' written, with no pointArray entry.
                If tempAngle3 = 0 Then
                    segmentStartRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5
                    segmentRadius = segmentStartRadius
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                    '**** Convert to Model Mode ****
                    xPoint11 = cMaximumLift + segmentStartRadius
                    yPoint11 = cMaximumLift + (2 * segmentStartRadius)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    ' gArray holds interleaved x, y pairs divided by 1000, which is why
                    ' modelCounter advances by 2.
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2
                End If
                'for the region angle greater than 0 but less than 180
                If tempAngle3 > 0 And tempAngle3 < 180 Then
                    'conversion to cartesian system
                    xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    ' The angle is measured from the vertical: sine gives x and cosine gives y, so
                    ' 90 degrees at radius 40 gives x 40, y 0. The model point is offset by
                    ' cMaximumLift + CamBaseRadius, with x subtracted from that offset and y
                    ' added.
                    xPoint11 = cMaximumLift + ((CamBaseRadius - xPoint111))
                    yPoint111 = (Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + ((CamBaseRadius + yPoint111))
                    '***** Creating Array for Profile Drawing
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    ' pointArray keeps the unshifted centre-relative coordinates, while gArray
                    ' receives the offset ones.
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter += 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2
                End If

                'for the angle of 180 degree
                If tempAngle3 >= 180 And tempAngle3 < 180.0001 Then
                    'Conversion to cartesian system
                    xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    ' This narrow window catches an angle of 180 reached by repeated addition; its
                    ' conversion is the same as in the branch before.
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + ((CamBaseRadius - xPoint111))
                    yPoint111 = (Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + ((CamBaseRadius + yPoint111))
                    '***** Creating Array for Profile Drawing
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter += 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2
                End If

                'for angle greater than 180 degree and less than 360 degree
                If tempAngle3 > 180.0001 And tempAngle3 < 360 Then
                    'Conversion to cartesian system
                    xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + ((CamBaseRadius - xPoint111))
                    yPoint111 = (Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + ((CamBaseRadius + yPoint111))
                    '***** Creating Array for Profile Drawing
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter += 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2
                End If
                'one more point is needed to display for the blank region
                If (Math.Round(tempAngle3, 4) = 360) Then
                    ' The closing point uses the same formula as the angle-0 point, so the outline
                    ' ends where it began.
                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + (CamBaseRadius * 2)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2
                End If
                '**************** Graph Drawing *************************
                If cFinalLift < cInitialLift Then
                    ' Negating for a fall affects only the graph values; the profile radius was
                    ' already reduced by subtraction above.
                    actualDisplacement = -actualDisplacement
                    Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity
                    actualJerk = -actualJerk
                End If
                'Radius of Curvature
                Dim r As Double
                Dim x As Double
                Dim xDash As Double
                Dim xDoubleDash As Double
                Dim m As Double
                Dim totalTimeRequired As Double
                r = 0
                r = actualDisplacement
                x = actualVelocity
                xDash = Actualacceleration
                x = segmentRadius
                ' Converts the normalized derivatives into derivatives with respect to cam angle
                ' in radians by scaling with lift over the span beta and over beta squared; for
                ' example, lift 10 over 90 degrees gives beta about 1.5708 and a first factor of
                ' about 6.366.
                xDash = (Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (Math.PI / 180)) * actualVelocity)
                xDoubleDash = (Math.Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * (Math.PI / 180)) ^ 2) * Actualacceleration)

                'For calculating total time taken by the segment
                m = cEndAngle - cStartinAngle
                ' Time for the segment is its share of one cycle; a cycle of 2 over a 90-degree
                ' span gives 0.5.
                totalTimeRequired = cCycleTime * ((m / 360))

                Dim numerator As Double
                Dim denominator As Double
                ' Roller radius-of-curvature terms include eccentricity; a zero denominator gives
                ' infinity or NaN under Double division rather than an exception.
                numerator = (x ^ 2 + xDash ^ 2 + (cEccentricity ^ 2 - 2 * cEccentricity * xDash)) ^ 1.5
                denominator = (x ^ 2) + 2 * (xDash ^ 2) - (x * xDoubleDash) + (cEccentricity ^ 2 - 3 * cEccentricity * xDash)

                ' The first step of the segment is recorded as 0 instead of evaluating the
                ' formula.
                If J <> 0 Then
                    RadiusOfCurvature = numerator / denominator
                Else
                    RadiusOfCurvature = 0
                End If
                RcArray(J) = RadiusOfCurvature

                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ' Each Y value is added onto the last Y of the previous segment, found through
                ' LastX, so the displacement curve continues across segments.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement
                ArrayDisplacementCounter += 1

                'For acceleration
                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle
                ' Velocity, acceleration and jerk are scaled by 2 * segmentCamLift and divided by
                ' the segment time to the first, second and third power respectively, then by
                ' 1000.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = ((2 * segmentCamLift) * (Actualacceleration) / ((totalTimeRequired) ^ 2)) / 1000
                ArrayAccelerationCounter += 1

                'For velocity
                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = ((2 * segmentCamLift) * (actualVelocity)) / ((totalTimeRequired) * 1000)
                ArrayVelocityCounter += 1

                'For jerk
                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = ((2 * segmentCamLift) * (actualJerk) / ((totalTimeRequired) ^ 3)) / 1000
                ArrayJerkCounter += 1
                ecount = ecount + 2
                counter1 += 2
                counter2 += 2
                counter3 += 2
                counter4 += 2
                ' The angle step is the remaining span divided by cSteps; an end of 180 with
                ' tempAngle1 0 and 90 steps gives 2 degrees per step.
                tempAngle3 = tempAngle3 + ((cEndAngle - tempAngle1) / cSteps)
                segmentAngle = (segmentAngle) + ((cEndAngle - tempAngle1) / cSteps)
                J = J + 1
                ' segmentLength rises by 1/cSteps, rounded to five decimals, so over the segment
                ' it rises by 1 and the cosine sweeps half a period.
                segmentLength = regionalObj.FormatNumber(segmentLength + (1 / cSteps), "0.00000")
                velocityCounter += 1
                accelerationCounter += 1
                jerkCounter += 1
                angleCounter += 1
                displacementCounter += 1
                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1
            Loop
            ' LastX points at the last displacement entry written, which the next call builds on.
            LastX = ArrayDisplacementCounter - 1
            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            ' The next segment starts from this segment's final radius.
            segmentStartRadius = segmentRadius
            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius
        Catch myException As Exception
            ' A bare Throw rethrows the original exception with its stack trace intact.
            Throw
        End Try
    End Sub

End Module
End Namespace
