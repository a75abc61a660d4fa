' Computes one cycloidal-motion segment of a roller-follower cam, stepping from the segment's
' start angle to its end angle and filling shared arrays with profile points, normalized motion
' coefficients, curvature radii and scaled graph values. prepCamCycloidalRoller reads and advances
' module-level state that it does not reset here (J, tempAngle3, segmentAngle, segmentLength and
' the array counters), so a later call continues where the previous segment stopped. When the loop
' ends, the final radius becomes the next segment's start radius, and LastX is set so the next
' displacement curve continues from this segment's last height. Comparing the initial and final
' lift sets the direction: a rise adds displacement, a return subtracts it, and equal lifts leave
' the radius unchanged.
Namespace Cam
Module modCamCycloidal
    Sub prepCamCycloidalRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)
        ' Any exception ends the segment and is passed to the caller, leaving the shared arrays
        ' filled only up to that step.
        Try
            Scaleheight = cScaleheight
            Scalewidth = cScalewidth
            Dim counter As Short = Nothing


            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            ' The base-radius input is halved here and in the radius formulas below, so it is
            ' handled as a diameter; for example, 100 gives 50.
            Camshapebaseradius = cBaseRadius / 2


            ' Only the very first segment (tempAngle3 still 0) sets the cam-shape radii, so later
            ' segments keep the values set at the start.
            If tempAngle3 = 0 Then : Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius
                Camshapesegmentstartradius = Camshapebaseradius / 2 - cFollowerRadius
            End If

            ' The condition J < cSteps + 1 includes the step where J equals cSteps, so the
            ' segment's closing angle is computed.
            While J < cSteps + 1

                If J = cSteps Then : tempAngle3 = Math.Round(cEndAngle, 1)
                End If

                'Find radius of base circle of the cam body

                CamBaseRadius = Math.Pow(Math.Pow((cBaseRadius / 2 - cFollowerRadius), 2) + Math.Pow(cEccentricity, 2), 0.5)

                ' Cycloidal law with x = segmentLength, which runs from 0 to 1: displacement
                ' 2·segmentCamLift·(x − sin(2πx)/2π), velocity 1 − cos 2πx, acceleration 2π·sin
                ' 2πx, jerk (2π)²·cos 2πx. At x = 0.5 the factor is 0.5, the velocity is 2, the
                ' acceleration is about 0 and the jerk is about −39.48.
                segmentPoint = Math.PI * segmentLength
                formatedSegmentPoint1 = regionalObj.FormatNumber(segmentPoint, "0.00000")
                formatedSegmentPoint2 = Math.Sin(2 * formatedSegmentPoint1) / (2 * Math.PI)

                displacementFactor = segmentLength - formatedSegmentPoint2
                actualDisplacement = 2 * segmentCamLift * displacementFactor

                actualVelocity = 1 - Math.Cos(2 * formatedSegmentPoint1)

                Actualacceleration = (2 * Math.PI) * Math.Sin(2 * formatedSegmentPoint1)

                actualJerk = ((2 * Math.PI) ^ 2) * Math.Cos(2 * formatedSegmentPoint1)

                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)
                VelocityCoefficient(J) = actualVelocity
                AccCoefficient(J) = Actualacceleration

                ' With equal initial and final lifts, neither branch runs and segmentRadius keeps
                ' its previous value, which gives a dwell at constant radius.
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


                ' Start point at angle 0, placed above the centre. With base 100, follower 10 and
                ' eccentricity 0 the radius is 40, giving (maxLift+40, maxLift+80). This matches
                ' the general formula below at θ = 0.
                If tempAngle3 = 0 Then
                    segmentStartRadius = Math.Pow(Math.Pow((cBaseRadius / 2 - cFollowerRadius), 2) + Math.Pow(cEccentricity, 2), 0.5)
                    segmentRadius = segmentStartRadius
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                    xPoint11 = cMaximumLift + segmentStartRadius
                    yPoint11 = cMaximumLift + (2 * segmentStartRadius)

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    ' gArray holds consecutive x,y pairs divided by 1000, so modelCounter always
                    ' advances by 2.
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2
                End If

                'Find values for quadrant I
                If tempAngle3 > 0 And tempAngle3 < 180 Then
                    xPoint111 = Math.Sin((tempAngle2 * (Math.PI / 180))) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = Math.Cos((tempAngle2 * (Math.PI / 180))) * segmentRadius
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


                'Find values for points 3/4 and points 4/3
                If tempAngle3 >= 180 And tempAngle3 < 180.0001 Then
                    xPoint111 = Math.Sin((tempAngle2 * (Math.PI / 180))) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = Math.Cos((tempAngle2 * (Math.PI / 180))) * segmentRadius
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

                'Find values for quadrant II
                If tempAngle3 > 180.0001 And tempAngle3 < 360 Then
                    xPoint111 = Math.Sin((tempAngle2 * (Math.PI / 180))) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)
                    yPoint111 = Math.Cos((tempAngle2 * (Math.PI / 180))) * segmentRadius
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
                ' Closing point at a full turn; it uses CamBaseRadius so the profile returns to
                ' the start point.
                If Math.Round(tempAngle3, 4) = 360 Then
                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + (2 * CamBaseRadius)

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2
                End If

                ' Signs are flipped only after the radius has been computed from the unsigned
                ' displacement. This way the graphs show a return stroke as negative motion.
                If cFinalLift < cInitialLift Then
                    actualDisplacement = -actualDisplacement
                    Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity
                    actualJerk = -actualJerk
                End If

                Dim rttheta As Double = segmentRadius
                ' The radius derivatives with respect to cam angle are the lift change divided by
                ' the segment angle in radians (squared for r''), times the velocity or
                ' acceleration factor.
                Dim rprimetheta As Double = (Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (Math.PI / 180))) * actualVelocity
                Dim rdbprimetheta As Double = (Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (Math.PI / 180)) ^ 2) * Actualacceleration
                Dim phi As Double = cEndAngle - cStartinAngle
                ' Segment duration is the cycle time scaled by the segment's share of a
                ' revolution; for example, a cycle of 2 and a 90-degree segment give 0.5.
                Dim t As Double = cCycleTime * (phi / 360)

                ' Pitch-curve radius of curvature including eccentricity: (r² + r'² + e² −
                ' 2e·r')^1.5 divided by (r² + 2r'² − r·r'' + e² − 3e·r').
                Dim RhoNumerator As Double = (((rttheta ^ 2 + rprimetheta ^ 2 + (cEccentricity ^ 2 - (2 * cEccentricity * rprimetheta))) ^ 1.5))
                Dim RhoDenominator As Double = ((rttheta ^ 2) + (2 * (rprimetheta ^ 2)) - (rttheta * rdbprimetheta) + ((cEccentricity ^ 2) - (3 * cEccentricity * rprimetheta)))

                'Radius of Curvature

                If J <> Nothing Then
                    RadiusOfCurvature = RhoNumerator / RhoDenominator
                Else
                    RadiusOfCurvature = 0
                End If
                RcArray(J) = RadiusOfCurvature

                'Array for Displacement Graph
                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement
                ArrayDisplacementCounter = ArrayDisplacementCounter + 1

                'Array for Acceleration Graph
                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle
                ' Acceleration is converted to time units by dividing by t², velocity by t and
                ' jerk by t³, and each is then divided by 1000.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = (((2 * segmentCamLift) * Actualacceleration) / (t ^ 2)) / 1000
                ArrayAccelerationCounter = ArrayAccelerationCounter + 1

                'Array for Velocity Graph
                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = ((2 * segmentCamLift) * actualVelocity) / (t * 1000)
                ArrayVelocityCounter = ArrayVelocityCounter + 1

                'Array for Jerk Graph
                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = (((2 * segmentCamLift) * actualJerk) / (t ^ 3)) / 1000
                ArrayJerkCounter = ArrayJerkCounter + 1


                counter = counter + 2
                counter1 = counter1 + 2
                counter2 = counter2 + 2
                counter3 = counter3 + 2
                counter4 = counter4 + 2

                ' Angle step is (cEndAngle − tempAngle1)/cSteps; for example, 90 − 0 over 45 steps
                ' gives 2 degrees.
                tempAngle3 = tempAngle3 + ((cEndAngle - tempAngle1) / cSteps)
                segmentAngle = segmentAngle + ((cEndAngle - tempAngle1) / cSteps)
                J = J + 1
                ' segmentLength advances by 1/cSteps and is re-rounded to five decimals each step;
                ' for 45 steps this is 0.02222.
                segmentLength = regionalObj.FormatNumber((segmentLength + (1 / cSteps)), "0.00000")

                velocityCounter = velocityCounter + 1
                accelerationCounter = accelerationCounter + 1
                jerkCounter = jerkCounter + 1
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1
                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1
            End While
            LastX = ArrayDisplacementCounter - 1

            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")

            ' The rounded final radius becomes the starting radius of the next segment, so the
            ' profile stays continuous.
            segmentStartRadius = segmentRadius

            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius

        Catch ex As Exception
            Throw
        End Try
    End Sub
End Module

End Namespace
