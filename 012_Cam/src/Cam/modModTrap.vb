' Builds one segment of a roller-follower cam profile using the modified trapezoidal motion law. A
' normalized position is stepped through five ranges to get factors for displacement, velocity,
' acceleration and jerk. Each step turns those factors into a follower radius and places a profile
' point. It also appends scaled kinematic values and a radius of curvature to module-wide arrays.
' The loop index, angles, counters and arrays are shared module state, so init_StrokeAngle runs
' first and each later call continues where the previous segment stopped.
Namespace Cam
Module modModTrap

    Public Sub prepCamModTrapRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double,
                           ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double,
                           ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double,
                           ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double,
                           ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double,
                           ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double,
                           ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)

        ' Any exception ends the segment and is passed to the caller. The arrays keep the steps
        ' already written, and the LastX and radius carry-over after the loop is skipped.
        Try
            ' Counts two per step but is never read in this routine.
            Dim fourPointCounter As Short = 0
            Scaleheight = cScaleheight 'Camshape Design values
            Scalewidth = cScalewidth

            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            ' cBaseRadius is treated as a diameter here: 100 gives a shape base radius of 50.
            Camshapebaseradius = cBaseRadius / 2

            ' Only a segment that starts at angle 0 seeds the shape radii, so later segments keep
            ' the values carried over from earlier ones.
            If tempAngle3 = 0 Then
                Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius
                Camshapesegmentstartradius = Camshapebaseradius / 2 - cFollowerRadius
            End If

            ' Runs from the shared J up to and including cSteps, so a segment starting at J = 0
            ' produces cSteps + 1 points.
            While J < (cSteps + 1)


                ' On the last step the accumulated angle is snapped to the end angle rounded to
                ' one decimal, so float drift from repeated increments cannot stop the 360 test
                ' below from matching.
                If J = cSteps Then tempAngle3 = System.Math.Round(cEndAngle, 1)

                ' Effective base-circle radius to the roller centre with offset. For example, base
                ' 100, roller 10 and eccentricity 30 give sqrt(40² + 30²) = 50; with no offset the
                ' result is 40.
                CamBaseRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5


                ' First range, 0 to 1/8: a sine ramp of acceleration. At 0.125, segmentPoint = π/2
                ' and the displacement factor is (0.25 − 0.159)/5.1416 ≈ 0.0177. Velocity is about
                ' 0.389, acceleration reaches its peak 8π/(2+π) ≈ 4.888, and jerk is 0.
                If segmentLength >= 0 And segmentLength <= 0.125 Then
                    segmentPoint = 4 * System.Math.PI * segmentLength
                    formatedSegmentPoint1 = (1 / (2 * System.Math.PI)) * System.Math.Sin(segmentPoint)
                    formatedSegmentPoint2 = (2 * segmentLength - formatedSegmentPoint1) / (2 + System.Math.PI)
                    actualDisplacement = formatedSegmentPoint2 * (2 * segmentCamLift)
                    actualVelocity = 2 * (1 - System.Math.Cos(segmentPoint)) / (2 + System.Math.PI)
                    Actualacceleration = 8 * System.Math.PI * System.Math.Sin(segmentPoint) / (2 + System.Math.PI)
                    actualJerk = (32 * System.Math.PI ^ 2) * System.Math.Cos(segmentPoint) / (2 + System.Math.PI)

                End If


                ' Second range, 1/8 to 3/8: acceleration is held at its peak, so jerk is zero and
                ' velocity grows linearly.
                If segmentLength > 0.125 And segmentLength <= 0.375 Then
                    segmentPoint = 4 * System.Math.PI * segmentLength
                    formatedSegmentPoint2 = ((segmentPoint * segmentLength) - (System.Math.PI - 2) * segmentLength + (System.Math.PI / 16) - (1 / (2 * System.Math.PI))) / (2 + System.Math.PI)
                    actualDisplacement = formatedSegmentPoint2 * (2 * segmentCamLift)
                    actualVelocity = ((8 * System.Math.PI * segmentLength) - System.Math.PI + 2) / (2 + System.Math.PI)
                    Actualacceleration = 8 * System.Math.PI / (2 + System.Math.PI)
                    actualJerk = 0
                End If

                ' Middle range, 3/8 to 5/8: acceleration swings through zero. At 0.5, segmentPoint
                ' = π/2, which gives displacement factor 0.5 and peak velocity (2π + 4)/(2 + π) =
                ' 2.
                If segmentLength > 0.375 And segmentLength <= 0.625 Then
                    segmentPoint = 4 * System.Math.PI * (segmentLength - 0.375)
                    formatedSegmentPoint1 = (1 / (2 * System.Math.PI)) * System.Math.Cos(segmentPoint)
                    formatedSegmentPoint2 = (((2 * System.Math.PI + 2) * segmentLength - 1.5708) - formatedSegmentPoint1) / (2 + System.Math.PI)
                    actualDisplacement = formatedSegmentPoint2 * (2 * segmentCamLift)
                    actualVelocity = (2 * System.Math.PI + 2 + 2 * System.Math.Sin(segmentPoint)) / (2 + System.Math.PI)
                    Actualacceleration = (8 * System.Math.PI * System.Math.Cos(segmentPoint)) / (2 + System.Math.PI)
                    actualJerk = (-32 * System.Math.PI ^ 2 * System.Math.Sin(segmentPoint)) / (2 + System.Math.PI)

                End If

                ' Fourth range: constant negative peak acceleration, mirroring the second range
                ' with 1 − segmentLength.
                If segmentLength > 0.625 And segmentLength <= 0.875 Then
                    formatedSegmentPoint1 = (System.Math.PI - 2) * (1 - segmentLength) + (System.Math.PI / 16) - (1 / (2 * System.Math.PI))
                    formatedSegmentPoint2 = 1 - (((4 * System.Math.PI * (1 - segmentLength) * (1 - segmentLength)) - formatedSegmentPoint1) / (2 + System.Math.PI))
                    actualDisplacement = formatedSegmentPoint2 * (2 * segmentCamLift)
                    actualVelocity = ((8 * System.Math.PI * (1 - segmentLength)) - System.Math.PI + 2) / (2 + System.Math.PI)
                    Actualacceleration = -8 * System.Math.PI / (2 + System.Math.PI)
                    actualJerk = 0
                End If

                ' Last range, mirrored from the first. The upper limit 1.1 keeps a final
                ' segmentLength slightly above 1 inside this range; at exactly 1 the displacement
                ' factor is 1.
                If segmentLength > 0.875 And segmentLength <= 1.1 Then
                    segmentPoint = 4 * System.Math.PI * (1 - segmentLength)
                    formatedSegmentPoint1 = (1 / (2 * System.Math.PI)) * System.Math.Sin(segmentPoint)
                    formatedSegmentPoint2 = 1 - ((2 * (1 - segmentLength) - formatedSegmentPoint1) / (2 + System.Math.PI))
                    actualDisplacement = formatedSegmentPoint2 * (2 * segmentCamLift)
                    actualVelocity = 2 * (1 - System.Math.Cos(segmentPoint)) / (2 + System.Math.PI)
                    Actualacceleration = -(8 * System.Math.PI * System.Math.Sin(segmentPoint)) / (2 + System.Math.PI)
                    actualJerk = (32 * System.Math.PI ^ 2 * System.Math.Cos(segmentPoint)) / (2 + System.Math.PI)
                End If

                'END DISPLACEMENT *************************************
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)
                ' The coefficient arrays are indexed by J, while the plot arrays below use their
                ' own running counters.
                VelocityCoefficient(J) = actualVelocity
                AccCoefficient(J) = Actualacceleration

                ' For a rise the radius grows from the segment's start radius, and for a return it
                ' shrinks. With equal lifts neither branch runs, and segmentRadius keeps its
                ' previous value.
                If cInitialLift < cFinalLift Then
                    segmentRadius = segmentStartRadius + actualDisplacement
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")

                End If

                If cInitialLift > cFinalLift Then
                    segmentRadius = segmentStartRadius - actualDisplacement
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If

                tempAngle2 = segmentAngle
                ANArray(angleCounter) = tempAngle2


                If tempAngle3 = 0 Then

                    ' At angle 0 the point is placed on the offset base radius itself, ignoring
                    ' the computed displacement.
                    segmentStartRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5
                    segmentRadius = segmentStartRadius
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")

                    ' Shape points are shifted by cMaximumLift plus a radius so the coordinates
                    ' stay positive, and they are stored in gArray at 1/1000 scale.
                    xPoint11 = cMaximumLift + segmentStartRadius
                    yPoint11 = cMaximumLift + 2 * segmentStartRadius

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If



                ' The three angle bands compute the same thing. x = lift + CamBaseRadius − r·sinθ
                ' and y = lift + CamBaseRadius + r·cosθ. For example, θ = 90, r = 30, lift 10 and
                ' base 30 give (10, 40), stored as 0.01 and 0.04. pointArray gets the unshifted
                ' offsets.
                If tempAngle3 > 0 And tempAngle3 < 180 Then
                    xPoint111 = System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111 'Y coord
                    xPoint11 = cMaximumLift + (CamBaseRadius + -xPoint111) 'X coord

                    yPoint111 = System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = pointArrayCounter + 1
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If

                If tempAngle3 >= 180 And tempAngle3 < 180.0001 Then
                    xPoint111 = System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111 'Y coord
                    xPoint11 = cMaximumLift + (CamBaseRadius + -xPoint111) 'X coord

                    yPoint111 = System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = pointArrayCounter + 1
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If

                If tempAngle3 > 180.0001 And tempAngle3 < 360 Then
                    xPoint111 = System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111 'Y coord
                    xPoint11 = cMaximumLift + (CamBaseRadius + -xPoint111) 'X coord

                    yPoint111 = System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = pointArrayCounter + 1
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2
                End If


                ' The closing point at 360 degrees is placed straight above the centre on the base
                ' radius, matching the angle-0 start.
                If System.Math.Round(tempAngle3, 4) = 360 Then

                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + 2 * CamBaseRadius

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If


                ' Negated only after the radius and point have been placed, so a return descends
                ' in the kinematic arrays without changing the geometry already computed.
                If cFinalLift < cInitialLift Then
                    actualDisplacement = -actualDisplacement
                    Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity
                    actualJerk = -actualJerk

                End If


                Dim followerLift As Double = 0
                Dim trueR As Double
                Dim trueV As Double
                Dim trueA As Double

                followerLift = actualDisplacement
                trueV = actualVelocity
                trueA = Actualacceleration


                'Calculation of actudata based on application
                trueR = segmentRadius
                ' Converts normalized factors to per-radian values by dividing by the stroke angle
                ' β in radians. For a lift of 10 over 90 degrees, β = 1.5708 and trueV = 6.366·v,
                ' so peak v = 2 gives about 12.73.
                trueV = System.Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (System.Math.PI / 180)) * actualVelocity
                trueA = System.Math.Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * (System.Math.PI / 180)) ^ 2) * Actualacceleration

                Dim CovAngle As Double
                Dim cycTimePrCovAngle As Double

                ' Time spent on this segment. For example, a cycle time of 2 over 90 degrees gives
                ' 0.5.
                CovAngle = cEndAngle - cStartinAngle
                cycTimePrCovAngle = cCycleTime * (CovAngle / 360)

                ' The radius of curvature is the ratio of these two terms, using the radius, the
                ' velocity and the offset.
                Dim Rc1 As Double = ((trueR) ^ 2 + (trueV) ^ 2 + ((cEccentricity) ^ 2 - 2 * cEccentricity * trueV)) ^ 1.5
                Dim Rc2 As Double = trueR ^ 2 + 2 * trueV ^ 2 - trueR * trueA + (cEccentricity ^ 2 - 3 * cEccentricity * trueV)

                ' The first step of each call records zero instead of a computed curvature.
                If J <> 0 Then
                    RadiusOfCurvature = Rc1 / Rc2
                Else
                    RadiusOfCurvature = 0
                End If


                RcArray(J) = RadiusOfCurvature
                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ' Y is chained onto the last displacement of the previous segment via LastX, so
                ' the displacement plot is continuous across segments.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement
                ArrayDisplacementCounter = ArrayDisplacementCounter + 1


                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle
                ' Acceleration is divided by time squared and jerk by time cubed, each scaled by
                ' 1/1000, so they share the time base used for velocity.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = ((2 * segmentCamLift * Actualacceleration) / (cycTimePrCovAngle ^ 2) / 1000)
                ArrayAccelerationCounter = ArrayAccelerationCounter + 1

                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = ((2 * segmentCamLift * actualVelocity) / (cycTimePrCovAngle * 1000))
                ArrayVelocityCounter = ArrayVelocityCounter + 1

                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = ((2 * segmentCamLift * actualJerk) / (cycTimePrCovAngle ^ 3) / 1000)
                ArrayJerkCounter = ArrayJerkCounter + 1

                fourPointCounter = fourPointCounter + 2


                counter1 = counter1 + 2
                counter2 = counter2 + 2
                counter3 = counter3 + 2
                counter4 = counter4 + 2
                ' Both angles advance by an equal step. For example, end angle 90, tempAngle1 of 0
                ' and 90 steps give 1 degree per step.
                tempAngle3 += (cEndAngle - tempAngle1) / cSteps
                segmentAngle += (cEndAngle - tempAngle1) / cSteps

                J = J + 1
                ' Rounding to five decimals lets step sums land on the range limits exactly. For
                ' example, 8 steps give 0, 0.125 and so on up to 1.
                segmentLength = regionalObj.FormatNumber(segmentLength + (1 / cSteps), "0.00000")

                velocityCounter = velocityCounter + 1
                accelerationCounter = accelerationCounter + 1
                jerkCounter = jerkCounter + 1
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1
                ' Adds Picdisplacementfactor1 to the running Picsegdisplacementfactor on every
                ' step.
                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1 'For getting the correct displacement for radius draw


            End While

            'reset y and x axis value 
            LastX = ArrayDisplacementCounter - 1

            ' The end radius becomes the next segment's start radius, so later calls must follow
            ' in angle order.
            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            segmentStartRadius = segmentRadius
            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius

        Catch ex As Exception
            Throw
        End Try

    End Sub

End Module
End Namespace
