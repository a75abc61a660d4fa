' Computes one double-harmonic rise or return segment of a roller-follower cam by sampling it at
' evenly spaced cam angles. For each sample it turns a 0-to-1 position into displacement,
' velocity, acceleration and jerk factors. It then places a profile point around the base circle
' and estimates the radius of curvature. All results go into shared module arrays and counters, so
' init_StrokeAngle must reset the per-segment state first. The final radius and last displacement
' index are left behind for the next segment to continue from.
Namespace Cam
Module modDoubleHarmonic

    ''' <summary>
    ''' Direction comes from comparing cInitialLift with cFinalLift: a rise adds displacement to the
    ''' running radius, a return subtracts it, and equal lifts leave the radius unchanged.
    ''' </summary>
    Public Sub prepCamDoubleHarmonicRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double) 'Cycletime, speed'
        Try

            Dim i As Short
            'Scaling of the static diagram'
            Scaleheight = cScaleheight
            Scalewidth = cScalewidth

            ' Must run first: it sets segmentCamLift to half the lift change, sets the angle
            ' trackers to the start angle and J to 0, and for a nonzero start angle pre-advances
            ' one step, skipping the segment's 0th sample.
            Call init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            Camshapebaseradius = cBaseRadius / 2
            ' Camshape radii are derived only when the segment starts at 0 degrees.
            If tempAngle3 = 0 Then

                Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius
                Camshapesegmentstartradius = (Camshapebaseradius / 2) - cFollowerRadius

            End If

            ' Runs J up to cSteps inclusive, so a segment starting at 0 gets cSteps + 1 samples
            ' and one pre-advanced to J = 1 gets cSteps.
            Do While J < cSteps + 1
                ' Snaps the last angle to the end angle rounded to one decimal, so accumulated
                ' step error does not move the final sample into the wrong angle band.
                If J = cSteps Then
                    tempAngle3 = System.Math.Round(cEndAngle, 1)
                End If
                ' Distance from cam centre to roller centre on the base circle with offset; e.g.
                ' base 100, roller 10, eccentricity 30 gives sqrt(40^2 + 30^2) = 50.
                CamBaseRadius = System.Math.Pow((((cBaseRadius / 2) - cFollowerRadius) ^ 2) + (cEccentricity ^ 2), (0.5))

                ' segmentLength runs from 0 to 1 across the segment, so this phase runs from 0 to
                ' pi.
                segmentPoint = PI * segmentLength
                formatedSegmentPoint1 = regionalObj.FormatNumber(segmentPoint, "0.00000")

                ' Normalised displacement: 0 at phase 0 and 1 at phase pi; at pi/2 it is 0.5 -
                ' 0.125*2 = 0.25.
                displacementFactor = (0.5 * (1 - System.Math.Cos(formatedSegmentPoint1)) - 0.125 * (1 - System.Math.Cos(2 * formatedSegmentPoint1)))

                ' 2 * segmentCamLift is the full lift change, so a lift from 0 to 10 gives 2.5 at
                ' mid-segment.
                actualDisplacement = (displacementFactor * 2 * segmentCamLift)

                ' This and the next two lines are the first three derivatives of the displacement
                ' factor with respect to the 0-to-1 position, not yet scaled by lift or time.
                actualVelocity = (PI / 2 * System.Math.Sin(formatedSegmentPoint1) - (PI / 4) * System.Math.Sin(2 * formatedSegmentPoint1))

                Actualacceleration = ((PI * PI / 2) * System.Math.Cos(formatedSegmentPoint1) - (PI * PI / 2) * System.Math.Cos(2 * formatedSegmentPoint1))

                actualJerk = ((-PI * PI * PI / 2) * System.Math.Sin(formatedSegmentPoint1) + (PI ^ 3) * System.Math.Sin(2 * formatedSegmentPoint1))

                ' Dividing out the lift stores the bare 0-to-1 factor.
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)
                VelocityCoefficient(J) = actualVelocity
                AccCoefficient(J) = Actualacceleration

                'displacement calculation'
                If cInitialLift < cFinalLift Then
                    segmentRadius = segmentStartRadius + (actualDisplacement)
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If
                If cInitialLift > cFinalLift Then
                    segmentRadius = segmentStartRadius - (actualDisplacement)
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If

                'Angle Calculation'
                tempAngle2 = segmentAngle

                ANArray(angleCounter) = tempAngle2

                ' At exactly 0 degrees the point sits on the base circle: the radius computed
                ' above is replaced by the base radius, and the point is offset by maximum lift
                ' plus that radius in x and twice it in y.
                If tempAngle3 = 0 Then

                    segmentStartRadius = (((cBaseRadius / 2) - cFollowerRadius) ^ 2 + (cEccentricity ^ 2)) ^ (0.5)
                    segmentRadius = segmentStartRadius

                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")


                    xPoint11 = cMaximumLift + segmentStartRadius
                    yPoint11 = cMaximumLift + 2 * segmentStartRadius

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2


                End If

                'fourth Quardrant'
                If tempAngle3 > 0 And tempAngle3 < 180 Then
                    ' All three angle bands use x = maxLift + CamBaseRadius - sin(a)*r and y =
                    ' maxLift + CamBaseRadius + cos(a)*r. The band is chosen by tempAngle3 and the
                    ' trig uses segmentAngle, which advance together. At 90 degrees x drops by r
                    ' and y stays at the centre.
                    xPoint111 = (System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius)
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = (System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    ' pointArray keeps offsets relative to the cam centre, while gArray keeps the
                    ' shifted point divided by 1000.
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = pointArrayCounter + 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If

                'boundary- 180 degree'

                If tempAngle3 >= 180 And tempAngle3 < 180.0001 Then
                    xPoint111 = (System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius)
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = (System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius)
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
                'Third Quadrant'
                If tempAngle3 > 180.0001 And tempAngle3 < 360 Then
                    xPoint111 = (System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius)
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = (System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius)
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

                'third quadrant boundary'
                If System.Math.Round(tempAngle3, 4) = 360 Then

                    ' The angle is rounded to four places because repeated step additions rarely
                    ' land exactly on 360. This point matches the 0-degree point, so the profile
                    ' closes on the base circle.
                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + 2 * CamBaseRadius

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If

                ' The radius above already used the unsigned displacement; negating afterwards
                ' makes the plotted return curves fall.
                If cFinalLift < cInitialLift Then
                    actualDisplacement = -actualDisplacement
                    Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity
                    actualJerk = -actualJerk
                End If

                'Velocity Calculation'
                Dim X, Y, Z, R, Rc As Double

                'velocity'
                Dim NVeloc As Double = actualVelocity
                'Acceleration'
                Dim Nacc As Double = Actualacceleration

                ' displacement    
                X = segmentRadius
                ' Dividing by the segment angle in radians turns per-position derivatives into
                ' per-radian ones; lift 10 over 180 degrees with velocity factor pi/2 gives 10/pi
                ' * pi/2 = 5.
                Y = System.Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (PI / 180)) * actualVelocity
                Z = System.Math.Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * (PI / 180)) ^ 2) * Actualacceleration

                ' time calculation

                R = cEndAngle - cStartinAngle
                ' Segment duration as its share of the cycle; a 2 s cycle with a 180-degree
                ' segment gives R = 1 s.
                R = cCycleTime * (R / 360)

                'Radius of curvature'
                Rc = ((X ^ 2 + Y ^ 2 + (cEccentricity ^ 2 - (2 * cEccentricity * Y))) ^ 1.5) / (X ^ 2 + 2 * (Y ^ 2) - (X * Z) + ((cEccentricity ^ 2) - (3 * cEccentricity * Y)))

                ' The curvature combines the current radius X, the first and second angle
                ' derivatives Y and Z, and the eccentricity; the first sample is recorded as 0.
                If J <> 0 Then
                    RadiusOfCurvature = Rc
                Else
                    RadiusOfCurvature = 0

                End If

                RcArray(J) = RadiusOfCurvature


                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ' Adds to the last displacement of the previous segment, indexed by LastX, so
                ' segments stack into one continuous curve.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement
                ArrayDisplacementCounter = ArrayDisplacementCounter + 1


                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle
                ' Time-based values are lift times the derivative factor over R, R^2 or R^3, then
                ' scaled down by 1000.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = 2 * segmentCamLift * Actualacceleration / (R ^ 2) / 1000
                ArrayAccelerationCounter = ArrayAccelerationCounter + 1

                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = 2 * segmentCamLift * actualVelocity / (R * 1000)
                ArrayVelocityCounter = ArrayVelocityCounter + 1

                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = 2 * segmentCamLift * actualJerk / (R ^ 3) / 1000
                ArrayJerkCounter = ArrayJerkCounter + 1

                i = i + 2


                ' These counters advance by two per sample; init_StrokeAngle reads the entry
                ' before each one when a later segment starts away from 0.
                counter1 = counter1 + 2
                counter2 = counter2 + 2
                counter3 = counter3 + 2
                counter4 = counter4 + 2


                ' After init_StrokeAngle, tempAngle1 holds the start angle, so each step is
                ' span/cSteps; 0 to 180 degrees in 36 steps gives 5 degrees.
                tempAngle3 = tempAngle3 + (cEndAngle - tempAngle1) / cSteps
                segmentAngle = segmentAngle + (cEndAngle - tempAngle1) / cSteps


                J = J + 1
                ' Position advances by 1/cSteps and is rounded to five decimals, the same as the
                ' phase.
                segmentLength = regionalObj.FormatNumber(segmentLength + (1 / cSteps), "0.00000")

                velocityCounter = velocityCounter + 1
                accelerationCounter = accelerationCounter + 1
                jerkCounter = jerkCounter + 1
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1

                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1
            Loop

            ' Index of the last displacement written, which the next segment uses as its base.
            LastX = ArrayDisplacementCounter - 1

            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            ' The next segment starts from this segment's final radius.
            segmentStartRadius = segmentRadius

            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius

        Catch ex As Exception
            ' Rethrows the caught exception with its original stack trace.
            Throw
        End Try
    End Sub


End Module
End Namespace
