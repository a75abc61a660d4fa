' Builds one segment of a cam profile for a roller follower, using a cycloidal rise or fall with a
' constant-velocity middle part. For each step it computes the normalised displacement, velocity,
' acceleration and jerk, turns the displacement into a polar radius and then into profile points,
' and records the radius of curvature and scaled motion curves for graphing. All progress lives in
' module-level variables and arrays shared with init_StrokeAngle, which runs first with the same
' inputs. J, segmentLength, segmentAngle, tempAngle3 and the array counters are advanced here and
' never reset, so each call continues from where the previous segment stopped.
Namespace Cam
Module modCycloidalC50
    ''' <summary>
    ''' cBaseRadius is halved wherever it is used, so it acts as a diameter; cprofile and the
    ''' profile-display scale arguments are not read in this body.
    ''' </summary>
    Sub prepCamCycloidalC50Roller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)
        ' Any exception ends the calculation and is passed to the caller, leaving the arrays filled
        ' up to the failing step.
        Try

            Dim cnt As Short
            cnt = 0
            'scaleheight of the screen
            Scaleheight = cScaleheight
            'scalewidth of screen
            Scalewidth = cScalewidth


            ' Runs before any shared state is read, so the loop starts from the step, angle and
            ' segment values it leaves.
            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            Camshapebaseradius = cBaseRadius / 2

            ' Runs only when the profile begins at angle zero, so later segments keep the
            ' cam-shape radii from earlier calls.
            If tempAngle3 = 0 Then
                Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius
                Camshapesegmentstartradius = (Camshapebaseradius / 2) - cFollowerRadius
            End If

            ' Runs J up to and including cSteps; starting from J = 0, this gives cSteps + 1
            ' points.
            Do While J < cSteps + 1
                ' On the last step the angle is snapped to cEndAngle, rounded to one decimal, so
                ' drift from repeated increments cannot miss the end-angle and 360 checks.
                If (J = cSteps) Then
                    tempAngle3 = Math.Round(cEndAngle, 1)
                End If

                ' Pitch base radius including offset. Example: cBaseRadius 100, follower 10,
                ' eccentricity 30 gives sqrt(40² + 30²) = 50.
                CamBaseRadius = (((cBaseRadius / 2) - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5

                formatedSegmentPoint1 = Math.PI * segmentLength
                formatedSegmentPoint2 = regionalObj.FormatNumber(formatedSegmentPoint1, "0.00000")
                ' First quarter: cycloidal ramp of acceleration. segmentPoint is 4πx, so sin and
                ' cos complete one half period over x = 0 to 0.25. At x = 0.25 the factor is 1/6
                ' and the velocity is 4/3, which match the middle part.
                If (segmentLength >= 0 And segmentLength <= 0.25) Then
                    segmentPoint = 4 * formatedSegmentPoint2

                    displacementFactor = ((2 / 3) * segmentLength) - ((1 / (6 * Math.PI)) * Math.Sin(segmentPoint))

                    actualDisplacement = 2 * segmentCamLift * displacementFactor

                    actualVelocity = (2 / 3) * (1 - Math.Cos(segmentPoint))

                    Actualacceleration = ((8 / 3) * Math.PI) * Math.Sin(segmentPoint)

                    actualJerk = ((32 / 3) * (Math.PI ^ 2)) * Math.Cos(segmentPoint)
                End If
                ' Middle half: constant velocity 4/3 with zero acceleration. The factor rises
                ' linearly from 1/6 at x = 0.25 to 5/6 at x = 0.75.
                If (segmentLength > 0.25 And segmentLength <= 0.75) Then
                    displacementFactor = ((((4 * segmentLength) - 0.5) / 3))

                    actualDisplacement = 2 * segmentCamLift * displacementFactor

                    actualVelocity = 4 / 3

                    Actualacceleration = 0

                    actualJerk = 0
                End If

                ' Last quarter mirrors the first: the factor goes from 5/6 at x = 0.75 to 1 at x =
                ' 1, where the velocity returns to 0. The limit of 1.1 tolerates a segmentLength a
                ' little above 1. Outside all three ranges the previous step's values are reused.
                If (segmentLength > 0.75 And segmentLength <= 1.1) Then
                    segmentPoint = 4 * formatedSegmentPoint2

                    displacementFactor = (((2 * segmentLength) + 1 - (1 / (2 * Math.PI) * Math.Sin(segmentPoint))) / 3)


                    actualDisplacement = 2 * segmentCamLift * displacementFactor


                    actualVelocity = (2 / 3) * (1 - Math.Cos(segmentPoint))

                    Actualacceleration = (8 * Math.PI) * Math.Sin(segmentPoint) / 3

                    actualJerk = ((32 / 3) * (Math.PI ^ 2)) * Math.Cos(segmentPoint)
                End If


                ' Stores the factor itself, from 0 to 1; a zero segmentCamLift makes this 0/0,
                ' which is NaN for Double.
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)

                VelocityCoefficient(J) = actualVelocity


                AccCoefficient(J) = Actualacceleration

                ' Rise adds and fall subtracts the displacement from the start radius; when the
                ' two lifts are equal, segmentRadius keeps its previous value.
                If cInitialLift < cFinalLift Then
                    segmentRadius = segmentStartRadius + (actualDisplacement) 'development 
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If

                If cInitialLift > cFinalLift Then
                    segmentRadius = segmentStartRadius - (actualDisplacement) 'development 
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If

                tempAngle2 = segmentAngle
                ANArray(angleCounter) = tempAngle2


                ' At angle zero the radius is forced to the pitch base radius. The first point
                ' (maxLift + R, maxLift + 2R) equals what the polar formula below gives at 0°, and
                ' the 360° branch repeats it to close the outline.
                If tempAngle3 = 0 Then
                    segmentStartRadius = (((cBaseRadius / 2) - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5
                    segmentRadius = segmentStartRadius
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                    xPoint11 = cMaximumLift + segmentStartRadius
                    yPoint11 = cMaximumLift + (2 * segmentStartRadius)

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    ' gArray holds x,y pairs scaled down by 1000, with modelCounter advancing by
                    ' two per point.
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If


                If (tempAngle3 > 0 And tempAngle3 < 180) Then

                    ' PI / 180 converts degrees to radians. Adding cMaximumLift and CamBaseRadius
                    ' places the cam centre at that offset in both axes of gArray. pointArray
                    ' keeps the unshifted values.
                    xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius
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
                ' All three angle bands use the same conversion; a tempAngle3 of exactly 180.0001
                ' falls in none of them and adds no point.
                If ((tempAngle3 >= 180) And (tempAngle3 < 180.0001)) Then

                    xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius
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
                If (tempAngle3 > 180.0001 And tempAngle3 < 360) Then
                    xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius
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

                ' Rounding to four decimals lets an accumulated angle such as 359.99999 count as
                ' 360.
                If (Math.Round(tempAngle3, 4) = 360) Then
                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + (2 * CamBaseRadius)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2
                End If



                'Graph

                If (cFinalLift < cInitialLift) Then


                    ' The sign flip affects only the graph and curvature values below; the
                    ' coefficients and the radius were already computed from the positive form.
                    actualDisplacement = (actualDisplacement) * -1
                    Actualacceleration = (Actualacceleration) * -1
                    actualVelocity = (actualVelocity) * -1
                    actualJerk = (actualJerk) * -1
                End If

                Dim reqB As Double
                Dim reqC As Double
                Dim reqF As Double
                Dim reqG As Double
                Dim reqH As Double
                Dim reqI As Double
                Dim reqJ As Double
                Dim reqK As Double

                reqK = 0

                reqK = actualDisplacement
                reqB = actualVelocity
                reqC = Actualacceleration

                reqH = segmentRadius
                ' First and second derivatives of lift with respect to cam angle in radians.
                ' Example: lift 20 over 90° (π/2) at velocity 4/3 gives reqI = 20 / 1.5708 × 4/3 ≈
                ' 16.98.
                reqI = (Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (Math.PI / 180))) * actualVelocity
                reqJ = (Math.Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * (Math.PI / 180)) ^ 2)) * Actualacceleration

                reqG = cEndAngle - cStartinAngle
                ' Time spent on the segment. Example: cycle 2 s over 90° gives reqF = 0.5.
                reqF = cCycleTime * (reqG / 360)
                Dim reqsquare1 As Double
                Dim reqsquare2 As Double


                ' With zero eccentricity this reduces to the polar curvature (r² + r'²)^1.5 / (r²
                ' + 2r'² − r·r''), where H is r and I, J are its derivatives. A zero denominator
                ' yields Infinity or NaN rather than an exception.
                reqsquare1 = ((reqH ^ 2) + (reqI ^ 2) + (cEccentricity ^ 2 - (2 * cEccentricity * reqI))) ^ (1.5)
                reqsquare2 = (reqH ^ 2) + (2 * (reqI ^ 2)) - (reqH * reqJ) + (cEccentricity ^ 2 - 3 * cEccentricity * reqI)

                If J <> 0 Then
                    RadiusOfCurvature = (reqsquare1 / reqsquare2) 'causes -ve rad
                Else
                    RadiusOfCurvature = 0
                End If

                RcArray(J) = RadiusOfCurvature


                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ' Displacements are offset by the last value of the previous segment (index
                ' LastX), so consecutive calls produce one continuous curve.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement
                ArrayDisplacementCounter = ArrayDisplacementCounter + 1

                'code for disp  ends here

                'code for acceleration

                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle
                ' Acceleration is divided by the segment time squared, velocity by the time, and
                ' jerk by its cube, converting from per-unit segment to per-second; each is then
                ' divided by 1000.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = (((2 * segmentCamLift * Actualacceleration) / ((reqF) ^ 2)) / 1000)
                ArrayAccelerationCounter = ArrayAccelerationCounter + 1
                'code for acceleration ends here

                'code for velocity

                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = ((2 * segmentCamLift * actualVelocity) / (reqF * 1000))

                ArrayVelocityCounter = ArrayVelocityCounter + 1
                'code for velocity ends here


                'code for jerk

                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = ((((2 * segmentCamLift * actualJerk) / ((reqF) ^ 3))) / 1000)
                ArrayJerkCounter = ArrayJerkCounter + 1
                'code for jerk ends here



                cnt = cnt + 2
                counter1 = counter1 + 2
                counter2 = counter2 + 2
                counter3 = counter3 + 2
                counter4 = counter4 + 2
                ' Angle step. Example: tempAngle1 0, cEndAngle 90, cSteps 90 advances one degree
                ' per pass.
                tempAngle3 = tempAngle3 + ((cEndAngle - tempAngle1) / cSteps)
                segmentAngle = segmentAngle + ((cEndAngle - tempAngle1) / cSteps)
                J = J + 1
                'formating segment length and resetting
                segmentLength = regionalObj.FormatNumber(segmentLength + (1 / cSteps), "0.00000")
                'incrementing array counters
                velocityCounter = velocityCounter + 1
                accelerationCounter = accelerationCounter + 1
                jerkCounter = jerkCounter + 1
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1
                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1
            Loop
            ' Saved for the next call's displacement offset.
            LastX = ArrayDisplacementCounter - 1
            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            ' The next segment starts from the final radius of this one.
            segmentStartRadius = segmentRadius
            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Module
End Namespace
