' Generates one rise or fall segment of a cam for a roller follower, using a seventh-degree
' polynomial motion law that is written for the first half and mirrored for the second. The single
' procedure first calls init_StrokeAngle with the stroke inputs, then loops while J < cSteps + 1,
' driven by module-wide state such as J, segmentLength, segmentAngle, tempAngle3 and
' segmentStartRadius rather than by locals. At each step it turns the normalised position into a
' follower radius, writes a polar point to pointArray and an offset, scaled point to gArray, and
' appends displacement, velocity, acceleration, jerk and radius of curvature to shared arrays. On
' exit it stores the final radius and displacement index so that a following segment starts where
' this one ended.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports System.Math
Namespace Cam
Module modCam34567RPoly

    ''' <summary>
    ''' cBaseRadius is halved wherever it is used, so it acts as a diameter. cEccentricity enters
    ''' both the prime radius and the curvature formula. Counters, angles and arrays are shared
    ''' fields, so this procedure must run after init_StrokeAngle.
    ''' </summary>
    Public Sub prepCam34567RPolyRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)

        Dim Res As Short
        Dim tempADVendY As Double, factk As Double, FactV As Double, factvy As Double
        Dim cConstprev As Double, Actualjerky As Double, Tempconst As Double, TempConst1 As Double
        Dim arcMaximumLift As Double
        Dim dblsegmentDisplacement1 As Double, dblsegmentDisplacement2 As Double
        Dim cpic As Double, ivelocity0 As Double, iaccel0 As Double, ijerk0 As Double
        Dim intnet As Double, intan As Double, j11 As Double, tempicivelocity As Double, tempicother As Double, tempicOther1 As Double
        Dim sumA As Double, Tempintict As Double, tempicirc As Double, tempicibend As Double
        Dim tempintict1 As Double, tempicicross As Double, tempcurv As Double, tempcurv1 As Double, tempcurv2 As Double
        Dim tempx2 As Double, tempx3 As Double, tempx4 As Double
        Dim xArcCenter As Double, yArcCenter As Double, xpi As Double, ypi As Double

        Dim Cos2thetan As Double
        Dim Cos2thetan1 As Double
        Dim t1 As Double, t2 As Double, t3 As Double

        Dim X1 As Double, X2 As Double
        Dim Y1 As Double, Y2 As Double
        Dim Angle1 As Double, Angle2 As Double
        Dim Nx As Double, Ny As Double, Angle As Double
        Dim NewX As Double, NewY As Double

        Try

            intnet = 0

            Scaleheight = cScaleheight
            Scalewidth = cScalewidth


            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            CamShapeBaseRadius = cBaseRadius / 2

            ' The cam-shape radii are set only when tempAngle3 is 0, which is the first segment of
            ' the profile.
            If tempAngle3 <> 0 Then GoTo skip1

            CamShapeTempBaseRadius = CamShapeBaseRadius - cFollowerRadius

            Camshapesegmentstartradius = CamShapeBaseRadius / 2 - cFollowerRadius

skip1:

            While J < cSteps + 1

                ' On the last step the angle is forced to the rounded end angle, so drift from
                ' repeated addition cannot push the final point into the wrong angle band below.
                If J = cSteps Then tempAngle3 = Round(cEndAngle, 1)


                ' Prime-circle radius sqrt((base/2 - follower)^2 + e^2). Example: base 100,
                ' follower 10, e 30 gives sqrt(40^2 + 30^2) = 50.
                CamBaseRadius = ((((cBaseRadius / 2) - cFollowerRadius) ^ 2) + (cEccentricity ^ 2)) ^ 0.5


                ' For u > 0.5 the factor is 1 - f(1 - u), so the curve is point-symmetric about u
                ' = 0.5. f(0.5) = 3.375 - 7.0625 + 7.0125 - 3.575 + 0.75 = 0.5, so both halves
                ' meet at 0.5.
                If Round(segmentLength, 4) > 0.5 Then

                    displacementFactor = (27 * (1 - segmentLength) ^ 3) - (113 * (1 - segmentLength) ^ 4) + (224.4 * (1 - segmentLength) ^ 5) - ((228.8 * (1 - segmentLength) ^ 6)) + (96 * (1 - segmentLength) ^ 7)

                    displacementFactor = 1 - displacementFactor

                Else

                    displacementFactor = (27 * (segmentLength) ^ 3) - (113 * segmentLength ^ 4) + (224.4 * segmentLength ^ 5) - 228.8 * segmentLength ^ 6 + (96 * segmentLength ^ 7)

                End If

                ' The factor runs from 0 to 1, so displacement runs from 0 to 2 * segmentCamLift
                ' and equals segmentCamLift at mid-stroke.
                actualDisplacement = displacementFactor * 2 * segmentCamLift

                ' Velocity, acceleration and jerk are the first, second and third derivatives of f
                ' with respect to u (for example 27*3 = 81 and 113*4 = 452). In the mirrored half,
                ' acceleration changes sign while velocity and jerk do not, as the chain rule
                ' through (1 - u) requires.
                If Round(segmentLength, 4) <= 0.5 Then

                    actualVelocity = (81 * segmentLength ^ 2 - 452 * segmentLength ^ 3 + 1122 * segmentLength ^ 4 - 1372.8 * segmentLength ^ 5 + 672 * segmentLength ^ 6)

                    Actualacceleration = (162 * segmentLength - 1356 * segmentLength ^ 2 + 4488 * segmentLength ^ 3 - 6864 * segmentLength ^ 4 + 4032 * segmentLength ^ 5)

                    actualJerk = (162 - 2712 * segmentLength + 13464 * segmentLength ^ 2 - 27456 * segmentLength ^ 3 + 20160 * segmentLength ^ 4)

                Else

                    actualVelocity = (81 * (1 - segmentLength) ^ 2 - 452 * (1 - segmentLength) ^ 3 + 1122 * (1 - segmentLength) ^ 4 - 1372.8 * (1 - segmentLength) ^ 5 + 672 * (1 - segmentLength) ^ 6)

                    Actualacceleration = -(162 * (1 - segmentLength) - 1356 * (1 - segmentLength) ^ 2 + 4488 * (1 - segmentLength) ^ 3 - 6864 * (1 - segmentLength) ^ 4 + 4032 * (1 - segmentLength) ^ 5)

                    actualJerk = (162 - (2712 * (1 - segmentLength)) + 13464 * (1 - segmentLength) ^ 2 - 27456 * (1 - segmentLength) ^ 3 + 20160 * (1 - segmentLength) ^ 4)


                End If

                ' This stores the dimensionless factor again. segmentCamLift = 0 would give NaN
                ' here rather than an exception.
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)

                VelocityCoefficient(J) = actualVelocity

                AccCoefficient(J) = Actualacceleration


                ' A rise adds displacement to the start radius and a fall subtracts it. Equal
                ' lifts leave segmentRadius unchanged. Because Option Strict is Off, the formatted
                ' result converts back to Double implicitly.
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

                ' At angle 0 the start radius is reset to the prime radius, so the first point
                ' lies on the prime circle, and a start point is written to gArray.
                If tempAngle3 <> 0 Then GoTo skip2


                segmentStartRadius = ((((cBaseRadius / 2) - cFollowerRadius) ^ 2) + (cEccentricity ^ 2)) ^ 0.5

                segmentRadius = segmentStartRadius

                segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")

                xPoint11 = cMaximumLift + segmentStartRadius

                ' This matches the general point formula at 0 degrees with r = R, namely x = lift
                ' + R and y = lift + 2R.
                yPoint11 = cMaximumLift + (2 * segmentStartRadius)
                xPoint1 = xPoint11

                yPoint1 = yPoint11

                gArray(modelCounter) = xPoint1 / 1000
                gArray(modelCounter + 1) = yPoint1 / 1000


                modelCounter += 2


skip2:

                ' The three angle bands run identical code. A value of exactly 180.0001 satisfies
                ' none of them, and angle 0 is covered by the start point above.
                If tempAngle3 > 0 And tempAngle3 < 180 Then

                    ' PI / 180 converts degrees to radians. Points are
                    ' scaled by 1/1000 for the model array.
                    xPoint111 = Sin(tempAngle2 * (PI / 180)) * segmentRadius
                    xPoint111 = xPoint111

                    ' Angles are measured from the +y axis, x = sin * r and y = cos * r, and x is
                    ' mirrored about R. Example: theta 90, r 50, lift 10, R 40 gives x = 10 + 40 -
                    ' 50 = 0 and y = 50, stored as 0 and 0.05.
                    xPoint11 = (cMaximumLift + (CamBaseRadius - xPoint111))

                    yPoint111 = Cos(tempAngle2 * (PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111

                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter += 1


                    xPoint1 = xPoint11

                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2

                End If
                If tempAngle3 >= 180 And tempAngle3 < 180.0001 Then


                    xPoint111 = Sin(tempAngle2 * (PI / 180)) * segmentRadius
                    xPoint111 = xPoint111

                    xPoint11 = (cMaximumLift + (CamBaseRadius - xPoint111))

                    yPoint111 = Cos(tempAngle2 * (PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111

                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter += 1


                    xPoint1 = xPoint11

                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2


                End If

                If tempAngle3 > 180.0001 And tempAngle3 < 360 Then


                    xPoint111 = Sin(tempAngle2 * (PI / 180)) * segmentRadius
                    xPoint111 = xPoint111

                    xPoint11 = (cMaximumLift + (CamBaseRadius - xPoint111))

                    yPoint111 = Cos(tempAngle2 * (PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111

                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter += 1


                    xPoint1 = xPoint11

                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2


                End If

                ' The closing point at 360 repeats the start point's formula, using CamBaseRadius.
                If Round(tempAngle3, 4) = 360 Then

                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + 2 * CamBaseRadius
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter += 2

                End If

                ' The signs are flipped only after the radius was computed, so for a fall the
                ' radius still subtracts a positive displacement, while the plotted values come
                ' out negative.
                If cFinalLift < cInitialLift Then
                    actualDisplacement = -actualDisplacement
                    Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity

                    actualJerk = -actualJerk

                End If


                Dim xo As Double, x0 As Double, yo As Double, y0 As Double, r As Double
                Dim FactDispX As Double, FactVelocityX As Double, FactAccX As Double
                Dim y22 As Double, angleDiff As Double, cycleTimeForSegment As Double
                Dim coefficient1 As Double, coefficient2 As Double


                FactDispX = 0
                FactDispX = actualDisplacement
                FactVelocityX = actualVelocity
                FactAccX = Actualacceleration
                'http://www.geometrictools.com/Documentation/MovingFrames.pdf  Radius of Curvature


                x2 = segmentRadius
                ' y2 is dr/dtheta and y22 is d2r/dtheta2: the lift change divided by the segment
                ' angle in radians, once or squared, times f' or f''. The sign of a fall comes
                ' from the negation above, not from Abs.
                y2 = ((Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * (PI / 180)))) * FactVelocityX)

                y22 = ((Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (PI / 180)) ^ 2) * FactAccX)

                angleDiff = cEndAngle - cStartinAngle

                ' Time spent in the segment. Example: a cycle of 1 s and a 90 degree segment give
                ' 0.25 s.
                cycleTimeForSegment = (cCycleTime) * (angleDiff / 360)

                coefficient1 = (cEccentricity ^ 2 - 2 * cEccentricity * y2)
                coefficient2 = (cEccentricity ^ 2 - 3 * cEccentricity * y2)

                ' With e = 0 this is the polar radius of curvature (r^2 + r'^2)^1.5 / (r^2 + 2r'^2
                ' - r r''). The coefficients add the eccentricity terms. A zero denominator yields
                ' infinity or NaN rather than an exception.
                Dim curvatureNumerator As Double = ((x2 ^ 2 + y2 ^ 2) + coefficient1) ^ 1.5
                Dim curvatureDenominator As Double = (x2 ^ 2 + 2 * y2 ^ 2) - x2 * y22 + coefficient2

                ' The first step (J = 0) records 0 instead of a curvature.
                If J <> 0 Then

                    RadiusOfCurvature = curvatureNumerator / curvatureDenominator

                Else

                    RadiusOfCurvature = 0

                End If

                RcArray(J) = RadiusOfCurvature


                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ' Each displacement is offset by the last value of the previous segment (index
                ' LastX), which makes the plotted displacement continuous across segments.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement

                ArrayDisplacementCounter += 1


                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = (segmentAngle)
                ' The dimensionless derivatives are scaled by the stroke 2 * segmentCamLift and by
                ' the segment time to the first, second or third power, then divided by 1000.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = (((2 * segmentCamLift) * Actualacceleration / (cycleTimeForSegment) ^ 2) / 1000)
                ArrayAccelerationCounter += 1


                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = (segmentAngle)
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = (((2 * segmentCamLift) * actualVelocity) / ((cycleTimeForSegment) * 1000))
                ArrayVelocityCounter += 1


                ArrayJerk(ArrayJerkCounter).X_Coordinate = (segmentAngle)
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = ((2 * segmentCamLift * actualJerk) / (cycleTimeForSegment ^ 3) / 1000)
                ArrayJerkCounter += 1


                Res += 2

                counter1 += 2
                counter2 += 2
                counter3 += 2
                counter4 += 2

                ' The angle step is (cEndAngle - tempAngle1) / cSteps. For example, 0 to 90
                ' degrees in 10 steps advances 9 degrees per step.
                tempAngle3 = tempAngle3 + ((cEndAngle - tempAngle1) / cSteps)

                segmentAngle = segmentAngle + ((cEndAngle - tempAngle1) / cSteps)

                J = J + 1

                ' u advances by 1/cSteps and is formatted to five decimals, which keeps the
                ' Round(u, 4) = 0.5 split test stable.
                segmentLength = regionalObj.FormatNumber((segmentLength + (1 / cSteps)), "0.00000")
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1

                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1

            End While
            ' LastX and segmentStartRadius carry this segment's end state into the next call.
            LastX = ArrayDisplacementCounter - 1

            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            segmentStartRadius = segmentRadius

            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius

        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace unchanged.
            Throw
        End Try


    End Sub
End Module
End Namespace
