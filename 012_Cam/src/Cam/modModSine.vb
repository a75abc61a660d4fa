' Builds one modified-sine segment of a roller-follower cam and appends it to the program's shared
' result arrays. The single procedure steps a normalized segment position from its current value
' toward 1 in cSteps increments. At each step it works out displacement, velocity, acceleration
' and jerk coefficients, turns them into a pitch radius, profile points and a radius of curvature,
' and writes them into arrays held outside this module. Step indices, angles, counters and LastX
' are not declared here, so their values on entry decide where writing starts. Their values on
' exit let the next call continue the same curve.
#Region "IMPORTS"
#End Region

Namespace Cam
Module modModSine
#Region "PREP CAM MODIFIED SINE ROLLER FOLLOWER"
	''' <summary>
	''' Rises when cInitialLift &lt; cFinalLift, returns when it is greater, and leaves
	''' segmentRadius untouched when they are equal. cprofile and the profile-display scale
	''' arguments are accepted but not read in this body.
	''' </summary>
	Public Sub prepCamModSineRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, _
									ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, _
									ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, _
									ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)

		' Only receives actualDisplacement and is never read afterwards.
		Dim acce As Double

		' End angle minus start angle in degrees, used to work out how long the segment takes.
		Dim WAngle As Double
		' Time spent on this segment. It divides velocity once, acceleration squared and jerk
		' cubed.
		Dim WTime As Double

		' Numerator of the radius of curvature.
		Dim Covar As Double
		' Denominator of the radius of curvature.
		Dim Prime As Double
		' Grows by 2 per step and is not read in this body.
		Dim tempScalefactorCoeffcients As Short

        Try
            tempScalefactorCoeffcients = 0
            ' Stored in shared fields so code outside this procedure can scale its drawing.
            Scaleheight = cScaleheight
            Scalewidth = cScalewidth

            ' Runs before the loop so the shared stroke and angle state it fills in is ready for
            ' the first step.
            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            '/*** RE-INITIALIZE THE CAMSHAPEBASERADIUS OR LOBE RADIUS TO CALCULATE THE SEGMENT RADIUS... PLEASE TAKE A LOOK ON THE FORMULA...!
            Camshapebaseradius = cBaseRadius / 2

            ' A zero angle marks the start of the whole cam, so the base and segment-start radii
            ' are set only then.
            If tempAngle3 = 0 Then
                Camshapetempbaseradius = Camshapebaseradius - cFollowerRadius
                Camshapesegmentstartradius = Camshapebaseradius / 2 - cFollowerRadius
            End If

            ' STATE 1
            While J < cSteps + 1
                ' On the final step the angle snaps to the rounded end angle, so adding (end -
                ' start)/steps many times cannot leave it short.
                If J = cSteps Then
                    tempAngle3 = System.Math.Round(cEndAngle, 1)
                End If
                'Camseg ** calculate base radius for dwell or rise function
                CamBaseRadius = System.Math.Pow(System.Math.Pow((cBaseRadius / 2 - cFollowerRadius), 2) + System.Math.Pow(cEccentricity, 2), 0.5)

                ' First eighth of the modified-sine law: a quarter-period sine acceleration. At
                ' segmentLength 0.0625, segmentPoint = 0.19635 and sin(0.7854)/4 = 0.17678, giving
                ' a factor of (0.19635 - 0.17678)/7.1416 = 0.00274.
                If segmentLength <= 0.125 Then
                    segmentPoint = Math.PI * segmentLength
                    formatedSegmentPoint1 = regionalObj.FormatNumber(segmentPoint, "0.00000")

                    ' FormatNumber rounds the angle to five places before the sine is taken, so
                    ' every later value uses that rounded input.
                    formatedSegmentPoint2 = System.Math.Sin(4 * formatedSegmentPoint1) * (1 / 4)

                    ' Dividing by (PI + 4) makes the factor reach 1 at segmentLength = 1, so
                    ' displacement there is 2 * segmentCamLift.
                    displacementFactor = (formatedSegmentPoint1 - formatedSegmentPoint2) / (Math.PI + 4)
                    actualDisplacement = 2 * segmentCamLift * displacementFactor
                    ' Velocity, acceleration and jerk stay as unitless coefficients here and are
                    ' scaled by lift and WTime further down.
                    actualVelocity = (Math.PI * (1 - System.Math.Cos(4 * formatedSegmentPoint1))) / (Math.PI + 4)
                    Actualacceleration = ((4 * Math.PI ^ 2) * System.Math.Sin(4 * formatedSegmentPoint1)) / (Math.PI + 4)
                    actualJerk = ((16 * Math.PI ^ 3) * System.Math.Cos(4 * formatedSegmentPoint1)) / (Math.PI + 4)
                End If

                'Rise
                If (segmentLength > 0.125) And (segmentLength <= 0.875) Then
                    segmentPoint = Math.PI * segmentLength
                    formatedSegmentPoint1 = regionalObj.FormatNumber(segmentPoint, "0.00000")

                    ' Middle three quarters: a cosine with period 3/2 of the segment, since
                    ' 12.566370614359172 is 4 * PI. At 0.125 it gives 0.3927 + 2 - 2.25 = 0.1427,
                    ' and 0.1427/7.1416 = 0.01998, the same value the first piece ends on, so
                    ' displacement is continuous.
                    formatedSegmentPoint2 = (formatedSegmentPoint1 + (0.1e1 * 2) - (System.Math.Cos(12.566370614359172 * (segmentLength - 0.125) / 3) * (0.9e1 / 0.4e1)))

                    displacementFactor = formatedSegmentPoint2 / (Math.PI + 4)
                    actualDisplacement = 2 * segmentCamLift * displacementFactor
                    ' At 0.125 this gives PI/(PI + 4) = 0.4399, the same as the first piece's
                    ' velocity there.
                    actualVelocity = (Math.PI + System.Math.Sin(12.566370614359172 * (segmentLength - 0.125) / 3) * 3 * Math.PI) / (Math.PI + 4)
                    Actualacceleration = ((4 * Math.PI ^ 2) * System.Math.Cos(12.566370614359172 * (segmentLength - 0.125) / 3)) / (Math.PI + 4)
                    actualJerk = -((16 * Math.PI ^ 3) * System.Math.Sin(12.566370614359172 * (segmentLength - 0.125) / 3) / (3 * (Math.PI + 4)))
                End If
                'Dwell
                If (segmentLength > 0.875) And (segmentLength <= 1.1) Then
                    ' Last eighth. The upper bound of 1.1 lets a rounded segmentLength just past 1
                    ' still fall in this piece.
                    segmentPoint = Math.PI * segmentLength
                    formatedSegmentPoint1 = regionalObj.FormatNumber(segmentPoint, "0.00000")

                    ' At 0.875 the value is 2.7489 + 4 + 0.25 = 6.9989, matching the middle piece.
                    ' At 1 it is PI + 4, so the factor is 1.
                    formatedSegmentPoint2 = formatedSegmentPoint1 + (0.2e1 * 2) - System.Math.Sin(4 * formatedSegmentPoint1) * (0.1e1 / 0.4e1)
                    displacementFactor = (formatedSegmentPoint2) / (Math.PI + 4)
                    actualDisplacement = 2 * segmentCamLift * displacementFactor
                    actualVelocity = (Math.PI * (1 - System.Math.Cos(4 * formatedSegmentPoint1))) / (Math.PI + 4)
                    Actualacceleration = ((4 * Math.PI ^ 2) * System.Math.Sin(4 * formatedSegmentPoint1)) / (Math.PI + 4)
                    actualJerk = ((16 * Math.PI ^ 3) * System.Math.Cos(4 * formatedSegmentPoint1)) / (Math.PI + 4)
                End If

                ' Stored before any sign flip for a return, so these coefficients stay those of a
                ' rising motion. Displacement is normalized back to the 0..1 range.
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)
                VelocityCoefficient(J) = actualVelocity
                AccCoefficient(J) = Actualacceleration

                ' Rise: the pitch radius grows from segmentStartRadius by the displacement,
                ' rounded to two places.
                If cInitialLift < cFinalLift Then
                    segmentRadius = segmentStartRadius + actualDisplacement
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If

                ' Return: the pitch radius shrinks by the same displacement.
                If cInitialLift > cFinalLift Then
                    segmentRadius = segmentStartRadius - actualDisplacement
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                End If

                ' Records the current segment angle for this step.
                tempAngle2 = segmentAngle
                ANArray(angleCounter) = tempAngle2

                ' At the very start of the cam the pitch radius is the offset base radius,
                ' sqrt((base/2 - follower)^2 + e^2). Its point goes straight into gArray, and
                ' pointArray gets nothing for this step.
                If (tempAngle3 = 0) Then
                    segmentStartRadius = System.Math.Pow(System.Math.Pow((cBaseRadius / 2 - cFollowerRadius), 2) + System.Math.Pow(cEccentricity, 2), 0.5)
                    segmentRadius = segmentStartRadius
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
                    xPoint11 = cMaximumLift + segmentStartRadius
                    yPoint11 = cMaximumLift + (2 * segmentStartRadius)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    ' gArray holds x,y pairs divided by 1000, so modelCounter moves by 2 for each
                    ' point.
                    gArray(modelCounter) = (xPoint1 / 1000)
                    gArray(modelCounter + 1) = (yPoint1 / 1000)

                    modelCounter = modelCounter + 2
                End If

                'Rise or Dwell
                If (tempAngle3 > 0) And tempAngle3 < 180 Then
                    ' Polar-to-Cartesian step. x runs along sin and y along cos of the segment
                    ' angle, offset by maximum lift plus CamBaseRadius. pointArray keeps the
                    ' unshifted coordinates.
                    xPoint111 = System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)
                    yPoint111 = System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111

                    pointArrayCounter = pointArrayCounter + 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = (xPoint1 / 1000)
                    gArray(modelCounter + 1) = (yPoint1 / 1000)

                    modelCounter = modelCounter + 2
                End If

                ' Narrow window that catches an angle landing on 180 degrees after accumulation.
                If tempAngle3 >= 180 And tempAngle3 < 180.0001 Then
                    xPoint111 = System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)
                    yPoint111 = System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111

                    pointArrayCounter = pointArrayCounter + 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = (xPoint1 / 1000)
                    gArray(modelCounter + 1) = (yPoint1 / 1000)
                    modelCounter = modelCounter + 2
                End If

                ' Same point calculation for the second half of the turn.
                If tempAngle3 > 180.0001 And tempAngle3 < 360 Then
                    xPoint111 = System.Math.Sin(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    xPoint111 = xPoint111
                    xPoint11 = cMaximumLift + (CamBaseRadius - xPoint111)
                    yPoint111 = System.Math.Cos(tempAngle2 * (System.Math.PI / 180)) * segmentRadius
                    yPoint111 = yPoint111
                    yPoint11 = cMaximumLift + (CamBaseRadius + yPoint111)

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111

                    pointArrayCounter = pointArrayCounter + 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = (xPoint1 / 1000)
                    gArray(modelCounter + 1) = (yPoint1 / 1000)
                    modelCounter = modelCounter + 2
                End If

                ' At a full turn the point is pinned to the base-circle point, using CamBaseRadius
                ' rather than segmentRadius.
                If (System.Math.Round(tempAngle3, 4) = 360) Then
                    xPoint11 = cMaximumLift + CamBaseRadius
                    yPoint11 = cMaximumLift + (2 * CamBaseRadius)
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = (xPoint1 / 1000)
                    gArray(modelCounter + 1) = (yPoint1 / 1000)
                    modelCounter = modelCounter + 2
                End If

                ' For a return the kinematic values are negated after the profile points are
                ' written. Only the curves and curvature below see the sign.
                If cFinalLift < cInitialLift Then
                    actualDisplacement = -(actualDisplacement)
                    Actualacceleration = -(Actualacceleration)
                    actualVelocity = -(actualVelocity)
                    actualJerk = -(actualJerk)
                End If

                Dim ds As Double
                'Mod@22.04.12
                Dim Angle2 As Double
                Dim Angle3 As Double
                Dim Angle4 As Double

                'get from formulae
                acce = 0

                'Compute X,Y Axis
                acce = actualDisplacement
                Angle3 = actualVelocity
                Angle4 = Actualacceleration

                ' The y term below is lift over span in radians times the velocity coefficient,
                ' and the z term divides by the span squared and uses acceleration. Together with
                ' the pitch radius these act as r, r' and r''.
                WAngle = cEndAngle - cStartinAngle

                'x-axis use constant value

                Angle2 = segmentRadius
                'y-axis
                Angle3 = (Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * Math.PI / 180)) * actualVelocity
                'z-axis
                Angle4 = (Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * Math.PI / 180) ^ 2) * Actualacceleration

                'define ds

                ds = WAngle
                WTime = cCycleTime * (ds / 360)

                ' Polar radius of curvature (r^2 + r'^2)^1.5 / (r^2 + 2r'^2 - r r''), extended
                ' with eccentricity terms.
                Covar = (Angle2 ^ 2 + Angle3 ^ 2 + (cEccentricity ^ 2 - 2 * cEccentricity * Angle3)) ^ 1.5
                Prime = Angle2 ^ 2 + 2 * Angle3 ^ 2 - Angle2 * Angle4 + (cEccentricity ^ 2 - 3 * cEccentricity * Angle3)

                ' The first step is forced to zero instead of using the formula.
                If J <> 0 Then
                    RadiusOfCurvature = Covar / Prime
                Else
                    RadiusOfCurvature = 0
                End If

                RcArray(J) = RadiusOfCurvature

                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ' Displacement is offset by the value stored at LastX, so each call's curve starts
                ' where the previous call's curve ended.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(CInt(LastX)).Y_Coordinate + actualDisplacement
                ArrayDisplacementCounter = ArrayDisplacementCounter + 1

                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle
                ' Lift times the coefficient divided by WTime squared, then by 1000. For example,
                ' a 90 degree span with a cycle time of 1 gives WTime = 0.25.
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = (((2 * segmentCamLift) * Actualacceleration) / WTime ^ 2) / 1000
                ArrayAccelerationCounter = ArrayAccelerationCounter + 1

                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = ((2 * segmentCamLift) * (actualVelocity)) / (WTime * 1000)
                ArrayVelocityCounter = ArrayVelocityCounter + 1

                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = (((2 * segmentCamLift) * actualJerk) / WTime ^ 3) / 1000
                ArrayJerkCounter = ArrayJerkCounter + 1

                tempScalefactorCoeffcients = tempScalefactorCoeffcients + 2
                counter1 = counter1 + 2
                counter2 = counter2 + 2
                counter3 = counter3 + 2
                counter4 = counter4 + 2

                ' The angle advances by (end - tempAngle1)/steps, where tempAngle1 comes from the
                ' shared state, not cStartinAngle.
                tempAngle3 = tempAngle3 + (cEndAngle - tempAngle1) / cSteps
                segmentAngle = segmentAngle + (cEndAngle - tempAngle1) / cSteps
                J += 1
                ' Rounded to five places, so after many steps it can settle slightly above or
                ' below 1. The loop stops on J, not on this value.
                segmentLength = regionalObj.FormatNumber(segmentLength + 1 / cSteps, "0.00000")
                velocityCounter = velocityCounter + 1
                accelerationCounter = accelerationCounter + 1
                jerkCounter = jerkCounter + 1
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1
                'acumulate prime factor

                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1
            End While
            ' Index of the last displacement point written, which the next call uses as its offset
            ' base.
            LastX = ArrayDisplacementCounter - 1
            'check
            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            ' The rounded end radius becomes the next segment's start radius.
            segmentStartRadius = segmentRadius
            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius

        Catch ex As Exception
            ' Rethrows unchanged, so callers see the original exception and whatever shared arrays
            ' were already partly written.
            Throw
        End Try
	End Sub
#End Region

End Module
End Namespace
