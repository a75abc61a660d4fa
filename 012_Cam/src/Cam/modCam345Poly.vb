' Computes one cam segment that follows a 3-4-5 polynomial motion law for a roller follower,
' stepping through the segment in cSteps increments. At each step it works out the normalised
' displacement, velocity, acceleration and jerk, turns the displacement into a pitch radius, and
' emits profile points, kinematic plot points and a radius of curvature. All progress lives in
' shared module-level state (J, segmentLength, tempAngle3, segmentAngle, the array counters,
' LastX, segmentStartRadius), which init_StrokeAngle prepares. Because that state carries over
' between calls, calling it once per segment in angular order chains the segments into one
' continuous profile and plot.
Option Explicit On
Imports System.Math
Namespace Cam
Module modCam345Poly
    ''' <summary>
    ''' The segment lifts when cInitialLift &lt; cFinalLift and falls when it is greater. The shared
    ''' arrays must hold cSteps + 1 more entries from their current counters, and cSteps must be
    ''' nonzero.
    ''' </summary>
    Public Sub prepCam345PolyRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)
        Try
            Scaleheight = cScaleheight
            Scalewidth = cScalewidth
            Dim c As Short = 0

            'initialise variables for 3-4-5 polynomial
            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)
            ' The Camshape values are set only when the profile starts at angle 0. The end of the
            ' method carries Camshapesegmentradius forward into Camshapesegmentstartradius.
            Camshapebaseradius = cBaseRadius / 2
            If tempAngle3 = 0 Then
                Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius 'BASE RADIUS
                Camshapesegmentstartradius = (Camshapebaseradius / 2) - cFollowerRadius
            End If

            ' Each pass is one step. If init_StrokeAngle leaves J at 0, there are cSteps + 1
            ' passes, so both segment ends are included.
            While J < cSteps + 1

                ' On the last step the accumulated angle is forced to the rounded end angle. This
                ' removes floating drift, so an end angle of 360 reliably reaches the
                ' closing-point branch below.
                If J = cSteps Then
                    tempAngle3 = Math.Round(cEndAngle, 1)
                End If

                ' Pitch base radius for an offset follower: sqrt((cBaseRadius/2 - follower)^2 +
                ' e^2). Example: 60, 5 and 0 give 25; with an offset of 5 the result is sqrt(650)
                ' ≈ 25.5.
                CamBaseRadius = ((((cBaseRadius / 2) - cFollowerRadius) ^ 2) + cEccentricity ^ 2) ^ 0.5 'Modified 14/04/2003
                ' The 3-4-5 displacement law in s = segmentLength. At s = 0.5 it gives 1.25 -
                ' 0.9375 + 0.1875 = 0.5, so the follower is at half the total rise
                ' 2*segmentCamLift.
                displacementFactor = 10 * (segmentLength ^ 3) - 15 * (segmentLength ^ 4) + 6 * (segmentLength ^ 5) 'Displacement Factor
                actualDisplacement = displacementFactor * 2 * segmentCamLift 'Actual Displacement
                ' The two branches give the same values. Velocity 30s²(1-s)² and jerk are
                ' symmetric about s = 0.5, and acceleration 60s(1-s)(1-2s) is antisymmetric, which
                ' the negation accounts for. At s = 0.5 this gives velocity 1.875, acceleration 0
                ' and jerk -30.
                If Math.Round(segmentLength, 4) <= 0.5 Then
                    actualVelocity = 30 * (segmentLength ^ 2) - 60 * (segmentLength ^ 3) + 30 * (segmentLength ^ 4)
                    Actualacceleration = 60 * (segmentLength) - 180 * (segmentLength ^ 2) + 120 * (segmentLength ^ 3)
                    actualJerk = 60 - 360 * (segmentLength) + 360 * (segmentLength ^ 2)
                Else
                    actualVelocity = 30 * ((1 - segmentLength) ^ 2) - 60 * ((1 - segmentLength) ^ 3) + 30 * ((1 - segmentLength) ^ 4)
                    Actualacceleration = -(60 * (1 - segmentLength) - 180 * ((1 - segmentLength) ^ 2) + 120 * ((1 - segmentLength) ^ 3))
                    actualJerk = 60 - 360 * (1 - segmentLength) + 360 * ((1 - segmentLength) ^ 2)

                End If

                ' This equals displacementFactor, stored before any sign flip for a fall. If
                ' segmentCamLift is 0 it becomes NaN rather than throwing.
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)
                VelocityCoefficient(J) = actualVelocity
                AccCoefficient(J) = Actualacceleration



                ' When the initial and final lifts are equal, neither branch runs and
                ' segmentRadius keeps its previous value.
                If cInitialLift < cFinalLift Then
                    segmentRadius = segmentStartRadius + actualDisplacement 'Segment radius for lobe
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If
                If cInitialLift > cFinalLift Then
                    segmentRadius = segmentStartRadius - actualDisplacement 'Segment radius for lobe
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If
                tempAngle2 = segmentAngle 'segmentAngle gives angle for each update
                ANArray(angleCounter) = tempAngle2

                ' This is the first point of a profile starting at 0°. It is placed at (lift + r,
                ' lift + 2r), and the same form is used for the closing point at 360°.
                If tempAngle3 = 0 Then
                    segmentStartRadius = ((((cBaseRadius / 2) - cFollowerRadius) ^ 2) + cEccentricity ^ 2) ^ 0.5
                    segmentRadius = segmentStartRadius
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                    xPoint11 = cMaximumLift + segmentStartRadius
                    yPoint11 = cMaximumLift + (2 * segmentStartRadius)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    ' Model points are stored as x,y pairs scaled by 1/1000, so modelCounter
                    ' always advances by two.
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000

                    modelCounter = CShort(modelCounter + 2)

                End If
                ' A point is emitted only for tempAngle3 in (0,180), [180,180.0001) or
                ' (180.0001,360); the three bodies are identical. The point is the cam centre
                ' (lift + CamBaseRadius in both axes) offset by (-sin, cos) × segmentRadius.
                ' Example: 90°, radius 30, lift 10 and CamBaseRadius 25 give x = 5, y ≈ 35.
                If tempAngle3 > 0 And tempAngle3 < 180 Then
                    ' PI / 180 converts degrees to radians.
                    xPoint111 = Sin(tempAngle2 * (PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)

                    yPoint111 = (Cos(tempAngle2 * (PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)
                    ' pointArray keeps the offsets relative to the cam centre, without the lift
                    ' and centre shift.
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = CShort(pointArrayCounter + 1)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = CShort(modelCounter + 2)

                End If
                If tempAngle3 >= 180 And tempAngle3 < 180.0001 Then
                    xPoint111 = Sin(tempAngle2 * (PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)
                    yPoint111 = (Cos(tempAngle2 * (PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = CShort(pointArrayCounter + 1)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = CShort(modelCounter + 2)
                End If
                If tempAngle3 > 180.0001 And tempAngle3 < 360 Then
                    xPoint111 = Sin(tempAngle2 * (PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)
                    yPoint111 = Cos(tempAngle2 * (PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = CShort(pointArrayCounter + 1)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = CShort(modelCounter + 2)

                End If
                ' The closing point at 360° repeats the start-point form, so the profile closes on
                ' itself.
                If Math.Round(tempAngle3, 4) = 360 Then
                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + (2 * CamBaseRadius)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = CShort(modelCounter + 2)
                End If

                ' For a fall the kinematic values are negated only after the radius and points are
                ' built, because those already subtracted the displacement.
                If cFinalLift < cInitialLift Then
                    actualDisplacement = -actualDisplacement
                    Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity
                    actualJerk = -actualJerk
                End If

                Dim cPinPosition, cVelocity, cAcceleration As Double

                cVelocity = actualVelocity
                cAcceleration = Actualacceleration
                cPinPosition = segmentRadius
                ' The dimensionless values become derivatives with respect to cam angle: multiply
                ' by h/β and h/β², with β in radians. Example: h = 10 and β = 90° give about 6.37
                ' × v, which is 11.94 at s = 0.5.
                cVelocity = Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (PI / 180)) * actualVelocity
                cAcceleration = Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * (PI / 180)) ^ 2) * Actualacceleration


                Dim sweepAngle, cPinStrokeAngle As Double
                sweepAngle = cEndAngle - cStartinAngle
                ' Time spent on this segment, as its share of the cycle: a cycle of 2 over 90°
                ' gives 0.5.
                cPinStrokeAngle = cCycleTime * (sweepAngle / 360)

                Dim p, q As Double
                ' Numerator and denominator of the radius of curvature for a follower offset by
                ' cEccentricity, using radius, first and second derivatives. If q is 0, floating
                ' division yields infinity rather than an error.
                p = ((cPinPosition ^ 2) + cVelocity ^ 2 + (cEccentricity ^ 2 - 2 * cEccentricity * cVelocity)) ^ 1.5
                q = cPinPosition ^ 2 + 2 * cVelocity ^ 2 - (cPinPosition * cAcceleration) + (cEccentricity ^ 2 - 3 * cEccentricity * cVelocity)

                ' The first step stores 0 instead of a computed curvature.
                If J <> 0 Then
                    RadiusOfCurvature = p / q
                Else
                    RadiusOfCurvature = 0
                End If

                RcArray(J) = RadiusOfCurvature

                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = CSng(segmentAngle)
                ' Displacement accumulates on the last plotted value from the previous segment
                ' (LastX), so successive segments continue one curve.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = CSng(ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement)
                ArrayDisplacementCounter = CShort(ArrayDisplacementCounter + 1)

                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = CSng(segmentAngle)
                ' Plot values divide by the segment time raised to the derivative's order, then
                ' scale by 1/1000.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = CSng(2 * segmentCamLift * (Actualacceleration) / (cPinStrokeAngle ^ 2) / 1000)
                ArrayAccelerationCounter = CShort(ArrayAccelerationCounter + 1)

                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = CSng(segmentAngle)
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = CSng(2 * segmentCamLift * (actualVelocity) / (cPinStrokeAngle * 1000))
                ArrayVelocityCounter = CShort(ArrayVelocityCounter + 1)

                ArrayJerk(ArrayJerkCounter).X_Coordinate = CSng(segmentAngle)
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = CSng(2 * segmentCamLift * (actualJerk) / (cPinStrokeAngle ^ 3) / 1000)
                ArrayJerkCounter = CShort(ArrayJerkCounter + 1)


                c = CShort(c + 2)
                ' These counters advance by two every step, whether or not a point was emitted.
                Counter1 = CShort(Counter1 + 2) ''TOGGLE FROM ORIGINAL 2
                Counter2 = CShort(Counter2 + 2) ' TOGGLE FROM ORIGINAL 2
                Counter3 = CShort(Counter3 + 2)
                Counter4 = CShort(Counter4 + 2)

                ' The step size is (cEndAngle - tempAngle1) / cSteps, where tempAngle1 is set
                ' outside this method. Example: 90, 0 and 90 give 1° per step.
                tempAngle3 = tempAngle3 + (cEndAngle - tempAngle1) / cSteps 'Set tempAngle3 to increament by change in angle/ change in step 
                segmentAngle = segmentAngle + (cEndAngle - tempAngle1) / cSteps 'Set segment angle to increament by change in angle / change in step 
                J = CShort(J + 1)
                ' segmentLength is re-formatted to five decimals each step so it lands on 1 at the
                ' end. With cSteps = 4 it goes 0, 0.25, 0.5, 0.75, 1 if it starts at 0.
                segmentLength = regionalObj.FormatNumber(segmentLength + (1 / cSteps), "0.00000")
                angleCounter = CShort(angleCounter + 1)
                displacementCounter = CShort(displacementCounter + 1)
                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1

            End While


            ' LastX and segmentStartRadius are left at this segment's end values, so the next call
            ' starts where this one stopped.
            LastX = ArrayDisplacementCounter - 1

            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            segmentStartRadius = segmentRadius

            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius


        Catch ex As Exception
            ' The exception is rethrown unchanged, and any shared counters already advanced stay
            ' advanced.
            Throw
        End Try

    End Sub

End Module
End Namespace
