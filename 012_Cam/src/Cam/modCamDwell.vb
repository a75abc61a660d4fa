' Builds the dwell part of a cam profile for a roller follower, with one sample per angular step
' between a start angle and an end angle. The routine reads and advances module-level state: point
' buffers, counters, the running segment radius, and the motion values actualDisplacement,
' actualVelocity, Actualacceleration and actualJerk, which it uses but never computes. Each step
' writes a profile point into pointArray and gArray, a radius of curvature into RcArray, and chart
' points for displacement, velocity, acceleration and jerk. Calls chain together: a nonzero start
' angle continues from the previous segment's stored values, and the final radius is left as the
' next segment's start radius.
Namespace Cam
Module modCamDwell

    ''' <summary>
    ''' Angles are in degrees, and cSteps is the number of intervals. cMaximumLift is passed ByVal,
    ''' so the roundings applied to it below change only this call's copy.
    ''' </summary>
    Public Sub prepCamDwellRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)
        Try
            Dim segmentStep As Short = 0
            Scaleheight = cScaleheight
            Scalewidth = cScalewidth
            ' Half the lift change is kept here. The chart formulas multiply it by 2 to get back
            ' |final − initial|; for example, lifts 0 and 10 give 5 here and 10 there.
            segmentCamLift = Math.Abs(cFinalLift - cInitialLift) / 2

            tempAngle1 = 180 / cSteps
            tempAngle2 = cEndAngle / cSteps

            displacementCounter1 = origin2


            ' The first segment needs cSteps+1 slots. Each later segment adds only cSteps, because
            ' its first sample coincides with the previous segment's last one.
            If BufferSize = 0 Then
                BufferSize = cSteps + 1
            Else
                BufferSize = BufferSize + cSteps
            End If


            segmentStep = 0
            tempAngle1 = cStartinAngle
            tempAngle3 = cStartinAngle
            J = 0
            segmentAngle = tempAngle1
            segmentLength = 0
            ' This sets the per-step display offset that accumulates into
            ' Picsegdisplacementfactor. For example, a span from 0 to 90 over 10 steps gives 9 *
            ' 0.7 / 2 = 3.15.
            Picdisplacementfactor1 = ((cEndAngle - tempAngle3) / cSteps * 0.7) / 2

            Picdisplacementfactor1 = regionalObj.FormatNumber(Picdisplacementfactor1, "0.00")

            ' When continuing from an earlier segment, the routine takes the last stored values at
            ' counter−1. It then advances angle, J and segmentLength by one step so that the
            ' shared start sample is not written twice.
            If (tempAngle3) <> 0 Then
                segmentStep = segmentStep + 2
                displacementCounter1 = DArray(counter1 - 1)
                velocitycounter1 = VArray(counter2 - 1)
                accelerationCounter1 = Aarray(counter3 - 1)
                jerkCounter1 = JArray(counter4 - 1)
                ' The step size is (end − start) / cSteps because tempAngle1 now holds the start
                ' angle. For example, 90 to 180 over 10 steps advances 9° each time.
                tempAngle3 = tempAngle3 + (cEndAngle - tempAngle1) / cSteps
                segmentAngle = segmentAngle + (cEndAngle - tempAngle1) / cSteps
                J = J + 1
                segmentLength = regionalObj.FormatNumber(segmentLength + 1 / cSteps, "0.00000")
            End If

            xPoint2 = cMaximumLift + (cBaseRadius / 2 - cFollowerRadius)
            yPoint2 = cMaximumLift + (cBaseRadius / 2 - cFollowerRadius)
            Camshapebaseradius = cBaseRadius / 2

            If tempAngle3 = 0 Then
                Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius
                Camshapesegmentstartradius = Camshapebaseradius / 2 - cFollowerRadius
            End If
            Picdisplacementfactor1 = ((cEndAngle - cStartinAngle) / cSteps * 0.7) / 2
            Picdisplacementfactor1 = regionalObj.FormatNumber(Picdisplacementfactor1, "0.00")
            displacementCounter1 = origin2
            Dim motionSignApplied As Boolean = False

            ' Loop J from 0 up to cSteps.
            While J < (cSteps + 1)


                ' On the last step the accumulated angle is snapped to the end angle. This stops
                ' floating-point drift from leaving it slightly short of the end and missing the
                ' 360 test.
                If (J = cSteps) Then
                    tempAngle3 = Math.Round(cEndAngle, 1)
                End If

                ' plot start point of cam profile
                DispCoefficient(J) = 0
                VelocityCoefficient(J) = 0
                AccCoefficient(J) = 0
                ' The effective base circle radius combines the pitch radius (half the base
                ' diameter minus the follower radius) with the eccentricity offset, using
                ' Pythagoras.
                CamBaseRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + (cEccentricity) ^ 2) ^ 0.5
                ' Only a segment starting at 0° resets segmentStartRadius. Later segments keep the
                ' radius carried over from the previous call.
                If tempAngle3 = 0 Then
                    segmentStartRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + (cEccentricity) ^ 2) ^ 0.5
                    segmentStartRadius = regionalObj.FormatNumber(segmentStartRadius, "0.00")
                    cMaximumLift = regionalObj.FormatNumber(cMaximumLift, "0")


                    segmentRadius = segmentStartRadius
                    tempAngle2 = segmentAngle

                    ANArray(angleCounter) = tempAngle2
                    If tempAngle2 = 0 Then
                        xPoint11 = cMaximumLift + segmentStartRadius
                        yPoint11 = cMaximumLift + 2 * segmentStartRadius
                    Else
                        ' Points are measured clockwise from the vertical: sin gives the
                        ' horizontal offset and cos gives the vertical offset from the cam centre
                        ' at (lift + R, lift + R).
                        xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                        xPoint111 = xPoint111

                        xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                        yPoint111 = Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius
                        yPoint111 = yPoint111


                        yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                        pointArray(pointArrayCounter).X_Coordinate = xPoint111 : pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                        pointArrayCounter = pointArrayCounter + 1
                    End If

                    xPoint1 = xPoint11 : yPoint1 = yPoint11
                    ' gArray stores interleaved x,y pairs divided by 1000. modelCounter advances
                    ' by 2 per step to stay aligned with this layout.
                    gArray(modelCounter) = xPoint1 / 1000 : gArray(modelCounter + 1) = yPoint1 / 1000

                End If

                If tempAngle3 > 0 And tempAngle3 < 360 Then
                    segmentRadius = segmentStartRadius
                    tempAngle2 = segmentAngle
                    ANArray(angleCounter) = tempAngle2
                    'plot segment radial line

                    xPoint111 = Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)
                    yPoint111 = Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111 : pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = pointArrayCounter + 1

                    xPoint1 = xPoint11 : yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000 : gArray(modelCounter + 1) = yPoint1 / 1000

                End If
                ' The angle is rounded to 4 decimals before comparing so that accumulated steps
                ' still count as exactly 360. The closing point repeats the 0° position, (lift +
                ' R, lift + 2R), where sin is 0 and cos is 1.
                If (Math.Round(tempAngle3, 4) = 360) Then
                    cMaximumLift = regionalObj.FormatNumber(cMaximumLift, "0.0")
                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + 2 * CamBaseRadius
                    xPoint1 = xPoint11 : yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000 : gArray(modelCounter + 1) = yPoint1 / 1000
                End If

                ' The shared motion values persist across loop iterations. The flag makes sure
                ' they are negated once per call for a falling segment; negating them every pass
                ' would flip the sign back and forth.
                If cFinalLift < cInitialLift AndAlso Not motionSignApplied Then
                    actualDisplacement = -actualDisplacement : Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity : actualJerk = -actualJerk
                    motionSignApplied = True
                End If
                If cFinalLift = 0 Then
                    actualDisplacement = 0
                End If

                Dim TempDisplacement As Double = 0

                TempDisplacement = actualDisplacement


                Dim theta As Double
                Dim omega As Double


                'calculating the non circular angle and the rate of change
                '--------------------------------------------------------------------------------------
                Dim Angle As Double

                Angle = (cEndAngle - cStartinAngle)



                Dim Xp As Double
                Dim Yp As Double
                Dim Ypp As Double

                ' Angle times π/180 converts the span to radians. Xp and Ypp scale the normalised
                ' velocity and acceleration to first and second derivatives of lift with respect
                ' to cam angle.
                Xp = (cFinalLift - cInitialLift) / (Angle * 0.017453292519943295) * actualVelocity
                Ypp = (cFinalLift - cInitialLift) / (0.017453292519943295 * Angle) ^ 2 * Actualacceleration
                Yp = segmentRadius + (cFinalLift - cInitialLift) * TempDisplacement

                omega = cEndAngle - cStartinAngle
                ' theta is the segment's share of the cycle time. For example, a 2 s cycle and a
                ' 90° segment give 0.5. It divides the chart values, so a zero span or zero cycle
                ' time produces non-finite Doubles.
                theta = cCycleTime * (omega / 360)


                Dim b As Double
                Dim A As Double
                ' A is the numerator and b the denominator of the polar curvature formula,
                ' including terms for the eccentric offset.
                A = Math.Pow((Math.Pow(Yp, 2) + Math.Pow(Xp, 2) + (Math.Pow(cEccentricity, 2) - 2 * cEccentricity * Xp)), 1.5)
                b = Math.Pow(Yp, 2) + 2 * (Math.Pow(Xp, 2)) - Yp * Ypp + ((Math.Pow(cEccentricity, 2)) - 3 * cEccentricity * Xp)
                '--------------------------------------------------------------------------------------------------------------

                If (J <> 0) Then
                    ' The first sample has no preceding step, so its radius of curvature is stored
                    ' as 0.
                    RadiusOfCurvature = A / b
                Else
                    RadiusOfCurvature = 0
                End If
                RcArray(J) = RadiusOfCurvature

                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle : ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = actualDisplacement : ArrayDisplacementCounter = ArrayDisplacementCounter + 1
                ' Each chart value is scaled by lift / theta to the power of its derivative order
                ' (θ², θ, θ³), then divided by 1000. Displacement is stored unscaled.
                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle : ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = 2 * segmentCamLift * Actualacceleration / theta ^ 2 / 1000 : ArrayAccelerationCounter = ArrayAccelerationCounter + 1
                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle : ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = 2 * segmentCamLift * actualVelocity / (theta * 1000) : ArrayVelocityCounter = ArrayVelocityCounter + 1
                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle : ArrayJerk(ArrayJerkCounter).Y_Coordinate = 2 * segmentCamLift * actualJerk / theta ^ 3 / 1000 : ArrayJerkCounter = ArrayJerkCounter + 1

                ' The parallel counters advance by 2 to match the pair layout of the arrays they
                ' index. The single-step counters below advance by 1.
                segmentStep = segmentStep + 2
                modelCounter = modelCounter + 2
                counter1 = counter1 + 2
                counter2 = counter2 + 2
                counter3 = counter3 + 2
                counter4 = counter4 + 2

                tempAngle3 = tempAngle3 + (cEndAngle - tempAngle1) / cSteps
                segmentAngle = segmentAngle + (cEndAngle - tempAngle1) / cSteps
                J = J + 1
                segmentLength = regionalObj.FormatNumber(segmentLength + 1 / cSteps, "0.00000")


                velocityCounter = velocityCounter + 1
                accelerationCounter = accelerationCounter + 1
                jerkCounter = jerkCounter + 1
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1
                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1

            End While
            ' LastX records the index of the last displacement point written, for code that draws
            ' the charts.
            LastX = ArrayDisplacementCounter - 1
            ' The final radius becomes the start radius for the next chained segment.
            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            segmentStartRadius = segmentRadius

            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius

            xPoint2 = cMaximumLift + (cBaseRadius / 2 - cFollowerRadius)
            yPoint2 = cMaximumLift + (cBaseRadius / 2 - cFollowerRadius)
            '------------------------------------------------------------------------------------------------

        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace, so this handler
            ' adds no recovery.
            Throw
        End Try
    End Sub

End Module
End Namespace
