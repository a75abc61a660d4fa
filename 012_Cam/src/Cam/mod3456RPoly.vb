' Builds one stroke segment of a cam profile for a roller follower by sampling the 3-4-5-6
' polynomial motion law at evenly spaced steps between a start and an end angle. After
' init_StrokeAngle prepares the stroke, each step turns the normalized position into displacement,
' velocity, acceleration and jerk. It then moves the follower radius up or down from the segment's
' starting radius and converts that radius into profile points. Results go into shared
' module-level arrays and counters, so successive calls append one segment after another. The
' final steps save the last index and radius so the next call continues from where this one ended.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Cam
Module mod3456RPoly
	
	
	''' <summary>
	''' Depends on J, segmentLength, segmentAngle, tempAngle3 and the array counters still holding
	''' the values from earlier setup or the previous segment. cprofile and the profile-display
	''' scale arguments are not read here.
	''' </summary>
	Public Sub prepCam3456RPolyRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)
		
		'This macro finds the follower's velocity and acceleration curve
		'It loops until the total number of steps are completed
        Try
            Scaleheight = cScaleheight
            Scalewidth = cScalewidth
            ' Runs before the loop, which reads segmentCamLift, segmentStartRadius, segmentLength
            ' and segmentAngle without assigning them here first.
            init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)

            Camshapebaseradius = (cBaseRadius / 2)
            
            ' tempAngle3 is zero only at the start of the first segment. For example, cBaseRadius
            ' 100 and follower 10 give 50 - 10 = 40 and 25 - 10 = 15.
            If (tempAngle3 = 0) Then
                Camshapetempbaseradius = (Camshapebaseradius - cFollowerRadius)
                Camshapesegmentstartradius = ((Camshapebaseradius / 2) - cFollowerRadius)
            End If


            ' Includes the step J = cSteps. Starting from J = 0 with cSteps = 10 gives 11 samples,
            ' and every indexed array must have room for them beyond its current counter.
            Do While J < (cSteps + 1)
                ' Replaces the accumulated angle with the rounded end angle on the last step, so
                ' the exact-angle tests below, such as the one for 360, can match despite
                ' floating-point drift.
                If J = cSteps Then
                    tempAngle3 = Math.Round(cEndAngle, 1)
                End If

                ' Offset pitch base radius, sqrt((cBaseRadius/2 - follower)^2 + e^2). For example,
                ' 100, 10 and 30 give sqrt(1600 + 900) = 50.
                CamBaseRadius = Math.Pow(Math.Pow(((cBaseRadius / 2) - cFollowerRadius), 2) + Math.Pow(cEccentricity, 2), 0.5)
                ' For u above 0.5 the curve is mirrored as 1 - f(1 - u), with f(u) = 13.33u^3 -
                ' 40u^4 + 64u^5 - 42.67u^6. f(0.5) = 0.5, so both halves meet there, and at u = 1
                ' the factor reaches 1, giving the full 2 * segmentCamLift.
                If segmentLength > 0.5 Then
                    displacementFactor = (13.3333333333333 * (1 - segmentLength) ^ 3 - 40 * (1 - segmentLength) ^ 4 + 64 * (1 - segmentLength) ^ 5 - 42.6666666666667 * (1 - segmentLength) ^ 6)
                    displacementFactor = 1 - displacementFactor
                    actualDisplacement = displacementFactor * 2 * segmentCamLift
                Else
                    displacementFactor = (13.3333333333333 * (segmentLength) ^ 3 - 40 * segmentLength ^ 4 + 64 * segmentLength ^ 5 - 42.6666666666667 * segmentLength ^ 6)
                    actualDisplacement = displacementFactor * 2 * segmentCamLift
                End If

                ' These are the first, second and third derivatives of f with respect to u. At u =
                ' 0.5 the velocity is 10 - 20 + 20 - 8 = 2 and the acceleration is 0. In the upper
                ' half, acceleration flips sign while jerk does not, because differentiating the
                ' mirrored term reverses the sign twice.
                If Math.Round(segmentLength, 4) <= 0.5 Then
                    actualVelocity = 40 * segmentLength ^ 2 - 160 * segmentLength ^ 3 + 320 * segmentLength ^ 4 - 256 * segmentLength ^ 5
                    Actualacceleration = 80 * segmentLength - 480 * segmentLength ^ 2 + 1280 * segmentLength ^ 3 - 1280 * segmentLength ^ 4
                    actualJerk = 80 - 960 * segmentLength + 3840 * segmentLength ^ 2 - 5120 * segmentLength ^ 3
                Else
                    actualVelocity = 40 * (1 - segmentLength) ^ 2 - 160 * (1 - segmentLength) ^ 3 + 320 * (1 - segmentLength) ^ 4 - 256 * (1 - segmentLength) ^ 5
                    Actualacceleration = -(80 * (1 - segmentLength) - 480 * (1 - segmentLength) ^ 2 + 1280 * (1 - segmentLength) ^ 3 - 1280 * (1 - segmentLength) ^ 4)
                    actualJerk = 80 - 960 * (1 - segmentLength) + 3840 * (1 - segmentLength) ^ 2 - 5120 * (1 - segmentLength) ^ 3
                End If

                ' Stored as the normalized factor, from 0 to 1, not scaled by lift.
                DispCoefficient(J) = actualDisplacement / (2 * segmentCamLift)
                VelocityCoefficient(J) = actualVelocity
                AccCoefficient(J) = Actualacceleration
                ' When the initial and final lifts are equal, neither branch runs and
                ' segmentRadius keeps its previous value.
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

                ' The first point of the profile lies on the offset base radius at angle 0. It
                ' matches the general formula below with sin = 0 and cos = 1.
                If tempAngle3 = 0 Then
                    segmentStartRadius = Math.Pow(Math.Pow(((cBaseRadius / 2) - cFollowerRadius), 2) + Math.Pow(cEccentricity, 2), 0.5)
                    segmentRadius = segmentStartRadius
                    segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")

                    xPoint11 = (cMaximumLift + (segmentStartRadius))
                    yPoint11 = (cMaximumLift + (2 * segmentStartRadius))
                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2
                End If

                ' Polar to Cartesian using segmentAngle. Adding cMaximumLift + CamBaseRadius
                ' shifts the profile into positive coordinates. gArray receives the value divided
                ' by 1000, and pointArray receives the unshifted offsets.
                If tempAngle3 > 0 And tempAngle3 < 180 Then
                    ' PI / 180 converts degrees to radians.
                    xPoint111 = (Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    xPoint111 = xPoint111
                    xPoint11 = (cMaximumLift + (CamBaseRadius - xPoint111))
                    yPoint111 = (Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = (cMaximumLift + (CamBaseRadius + yPoint111))
                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = pointArrayCounter + 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If


                ' Uses the same calculation as the band below 180, applied to a narrow tolerance
                ' band around 180.
                If (tempAngle3 >= 180) And tempAngle3 < 180.0001 Then
                    xPoint111 = (Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    xPoint111 = xPoint111
                    xPoint11 = (cMaximumLift + (CamBaseRadius - xPoint111))
                    yPoint111 = (Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = (cMaximumLift + (CamBaseRadius + yPoint111))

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
                    xPoint111 = (Math.Sin(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    xPoint111 = xPoint111
                    xPoint11 = (cMaximumLift + (CamBaseRadius - xPoint111))
                    yPoint111 = (Math.Cos(tempAngle2 * (Math.PI / 180)) * segmentRadius)
                    yPoint111 = yPoint111
                    yPoint11 = (cMaximumLift + (CamBaseRadius + yPoint111))

                    pointArray(pointArrayCounter).X_Coordinate = xPoint111
                    pointArray(pointArrayCounter).Y_Coordinate = yPoint111
                    pointArrayCounter = pointArrayCounter + 1

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11
                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2
                End If


                ' Closes the profile at the angle-0 start point but does not add it to pointArray.
                If (Math.Round(tempAngle3, 4) = 360) Then


                    xPoint11 = (cMaximumLift + CamBaseRadius)
                    yPoint11 = (cMaximumLift + (2 * CamBaseRadius))

                    xPoint1 = xPoint11
                    yPoint1 = yPoint11

                    gArray(modelCounter) = xPoint1 / 1000
                    gArray(modelCounter + 1) = yPoint1 / 1000
                    modelCounter = modelCounter + 2

                End If


                ' The sign is flipped only after the radius has been computed, so falling strokes
                ' subtract the positive displacement above while the stored kinematics and
                ' curvature see negative values.
                If cFinalLift < cInitialLift Then
                    actualDisplacement = -actualDisplacement
                    Actualacceleration = -Actualacceleration
                    actualVelocity = -actualVelocity
                    actualJerk = -actualJerk
                End If

                ' 3456-R-Polynomial Curve Settings

                Dim Actualdisplacement3456, ActualVelocity3456, Actualacceleration3456, L, alpha, beta, x, y, Cyclicdur, Rc, C As Double

                Cyclicdur = 0
                Actualdisplacement3456 = actualDisplacement
                ActualVelocity3456 = actualVelocity
                Actualacceleration3456 = Actualacceleration
                L = segmentRadius
                ' Converts the normalized derivatives to derivatives with respect to cam angle in
                ' radians; 0.0174532925199433 is PI / 180. For example, a lift of 10 over 90
                ' degrees (1.5708 rad) at v = 2 gives alpha = 12.73.
                alpha = Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * 0.0174532925199433) * ActualVelocity3456
                beta = (Math.Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * 0.0174532925199433) ^ 2)) * Actualacceleration3456
                x = (cEndAngle - cStartinAngle)
                ' The time spent on this segment. For example, a cycle time of 1 over 90 degrees
                ' gives 0.25. A zero span makes it zero, which turns the outputs below into
                ' infinities.
                Cyclicdur = (cCycleTime * (x / 360))

                ' Radius of curvature of the profile for a follower offset by cEccentricity. A
                ' zero denominator yields an infinite value or NaN rather than an exception.
                Rc = ((L ^ 2 + alpha ^ 2 + (cEccentricity ^ 2 - 2 * cEccentricity * alpha)) ^ (3 / 2)) / (L ^ 2 + (2 * alpha ^ 2) - L * beta + (cEccentricity ^ 2 - 3 * cEccentricity * alpha))
                ' The first sample of the whole run is recorded as zero curvature.
                If J <> 0 Then
                    RadiusOfCurvature = Rc
                Else
                    RadiusOfCurvature = 0
                End If
                RcArray(J) = RadiusOfCurvature
                ArrayDisplacement(ArrayDisplacementCounter).X_Coordinate = segmentAngle
                ' Adds to the last Y value of the previous segment, indexed by LastX, so
                ' displacement accumulates across segments.
                ArrayDisplacement(ArrayDisplacementCounter).Y_Coordinate = ArrayDisplacement(LastX).Y_Coordinate + actualDisplacement
                ArrayDisplacementCounter = (ArrayDisplacementCounter + 1)

                ArrayAcceleration(ArrayAccelerationCounter).X_Coordinate = segmentAngle
                ArrayAcceleration(ArrayAccelerationCounter).Y_Coordinate = 2 * segmentCamLift * Actualacceleration / Cyclicdur ^ 2 / 1000
                ArrayAccelerationCounter = (ArrayAccelerationCounter + 1)

                ArrayVelocity(ArrayVelocityCounter).X_Coordinate = segmentAngle
                ' Scales from normalized time to real time. For example, segmentCamLift 5, v = 2
                ' and Cyclicdur 0.25 give 20 / 250 = 0.08. Acceleration and jerk divide by
                ' Cyclicdur squared and cubed instead.
                ArrayVelocity(ArrayVelocityCounter).Y_Coordinate = 2 * segmentCamLift * actualVelocity / (Cyclicdur * 1000)
                ArrayVelocityCounter = ArrayVelocityCounter + 1


                ArrayJerk(ArrayJerkCounter).X_Coordinate = segmentAngle
                ArrayJerk(ArrayJerkCounter).Y_Coordinate = 2 * segmentCamLift * actualJerk / Cyclicdur ^ 3 / 1000
                ArrayJerkCounter = ArrayJerkCounter + 1

                counter1 = counter1 + 2
                counter2 = counter2 + 2
                counter3 = counter3 + 2
                counter4 = counter4 + 2
                ' Both angles advance by an equal share of the span from tempAngle1 to cEndAngle.
                tempAngle3 = tempAngle3 + (cEndAngle - tempAngle1) / cSteps
                segmentAngle = segmentAngle + (cEndAngle - tempAngle1) / cSteps
                J = J + 1
                ' Formatting to five decimals on every step keeps u from drifting. With cSteps =
                ' 10 it runs 0, 0.1, ... 1.0, so the test against 0.5 is reliable.
                segmentLength = regionalObj.FormatNumber(segmentLength + (1 / cSteps), "0.00000")
                angleCounter = angleCounter + 1
                displacementCounter = displacementCounter + 1

                Picsegdisplacementfactor = Picsegdisplacementfactor + Picdisplacementfactor1

            Loop

            ' Stores the last written displacement index and the final radius so the next segment
            ' starts from this segment's end.
            LastX = (ArrayDisplacementCounter - 1)
            segmentRadius = regionalObj.FormatNumber(segmentRadius, "0.00")
            segmentStartRadius = segmentRadius

            Camshapesegmentradius = regionalObj.FormatNumber(Camshapesegmentradius, "0.00")
            Camshapesegmentstartradius = Camshapesegmentradius

        Catch ex As Exception
            ' Rethrows unchanged, which keeps the original stack trace for the caller.
            Throw
        End Try
		
		
	End Sub
End Module
End Namespace
