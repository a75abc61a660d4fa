' Computes one parabolic, constant-acceleration rise or fall segment of a roller-follower cam, one
' step at a time, and writes the results into shared state in modIOVariables, modProfileDrawing
' and modProfileGraphDrawing. At each step it takes the normalized position segmentLength and
' derives displacement, velocity and acceleration coefficients. It turns the displacement into a
' follower radius, converts radius and angle into profile and model points, and adds a radius of
' curvature and scaled graph values. All state lives in those shared modules, so each call
' continues from the counters, angles and radii that earlier calls left behind. The end of the
' routine passes its final radius and graph index on to the next segment.
Option Strict Off
Option Explicit On
Imports System.Math
Namespace Cam
Module modParabolic
    ''' <summary>
    ''' The direction of motion comes only from comparing cInitialLift with cFinalLift: a higher
    ''' final lift is a rise and a lower one is a fall. When the two lifts are equal, segmentRadius
    ''' keeps its old value. In that case DSArray, VLArray, ACarray and JRArray are written only at
    ''' angle zero. Several inputs that the loop reads, such as J, segmentLength, segmentAngle,
    ''' tempAngle1, tempAngle3 and segmentCamLift, are not set before the loop here, so they must
    ''' already hold this segment's starting values.
    ''' </summary>
    Public Sub prepCamParabolicRoller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)
        ' Any exception, such as an index past an array's bounds, is passed to the caller. The
        ' arrays and counters stay filled up to the step that failed.
        Try
            Dim modelCounter As Short = 0

            'Module/Function Name     prepCamParabolicRoller()
            'All are Input Arguements
            'Data Type	Argument Name	                Purpose
            'Double	    ByVal cBaseRadius As Double		Used to store Base radius.
            'Double	    ByVal cFollowerRadius As Double	Used to store Roller Radius of the follower.
            'Double	    ByVal cMaximumLift As Double	Used to store Max. lift.
            'Double	    ByVal cInitialLift As Double	Used to store initial lift.	
            'Double	    ByVal cFinalLift As Double	    Used to store Final lift.	
            'Double	    ByVal cStartinAngle As Double	Used to store Start Angle
            'Double	    ByVal cEndAngle As Double	    Used to store End Angle of Cam
            'Double	    ByVal cSteps As Double	        Used to store the no of divisions.
            'Double	    ByVal cCycleTime As Double 	    Used to store Cycle time of cam.
            'Double	    ByVal cScaleheight As Double	Used to store scale height of cam plot.
            'Double	    ByVal cScalewidth As Double	    Used to store scale width of cam plot.
            'Short	    ByVal cprofile As Short	        Used to store Cam Profile Type
            'Double	    ByVal cScaleheightProfileDisplay As Double	Used to store profile scale height
            'Double	    ByVal cScalewidthProfileDisplay As Double	Used to store profile scale width	
            'Double	    ByVal cScaleleftProfileDisplay As Double	Used to store profile scale left
            'Double	    ByVal cScaletopProfileDisplay As Double	    Used to store profile scale top	
            'Double	    ByVal cEccentricity As Double	            Used to store eccentricity

            'Detailed Description:- 
            'This function is used to obtain the profile of the roller cam

            modIOVariables.Scaleheight = cScaleheight
            modIOVariables.Scalewidth = cScalewidth
            ' init_StrokeAngle receives the geometry, lift and timing inputs before any step runs,
            ' so whatever shared values it prepares are in place when the loop starts.
            modIOVariables.init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)
            ' Camshapebaseradius is half of cBaseRadius. The other two Camshape radii are set only
            ' when tempAngle3 is 0, that is, when the profile starts at angle zero. With
            ' cBaseRadius 100 and a roller radius of 10, the results are 50, 40 and 50 / 2 - 10 =
            ' 15.
            modIOVariables.Camshapebaseradius = cBaseRadius / 2
            If modIOVariables.tempAngle3 = 0 Then
                modIOVariables.Camshapetempbaseradius = modIOVariables.Camshapebaseradius - cFollowerRadius
                modIOVariables.Camshapesegmentstartradius = modIOVariables.Camshapebaseradius / 2 - cFollowerRadius
            End If

            ' The loop stops once J reaches cSteps + 1, so the last pass has J = cSteps. If J is 0
            ' on entry and cSteps is 4, passes run for J = 0 to 4, giving five points that include
            ' both ends of the segment.
            Do Until modIOVariables.J >= cSteps + 1


                ' On the last pass the accumulated angle is replaced by cEndAngle rounded to one
                ' decimal, so summed increments cannot leave it just short of the end; with an end
                ' angle of 360 this lets the 360 branch fire. Only the branch choice reads
                ' tempAngle3, while the coordinates use segmentAngle, which is not snapped.
                If modIOVariables.J = cSteps Then modIOVariables.tempAngle3 = Math.Round(cEndAngle, 1)

                ' CamBaseRadius is the hypotenuse of half cBaseRadius less the roller radius and
                ' the eccentricity. For example, cBaseRadius 100, roller 10 and eccentricity 30
                ' give sqrt(40^2 + 30^2) = 50. The value is the same on every pass and offsets the
                ' model points.
                modIOVariables.CamBaseRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5

                modIOVariables.formatedSegmentPoint1 = Math.PI * modIOVariables.segmentLength
                modIOVariables.formatedSegmentPoint2 = modIOVariables.regionalObj.FormatNumber(modIOVariables.formatedSegmentPoint1, "0.00000")

                'This will find the displacement,velocity,acceleration,jerk values as per the segment t.
                If modIOVariables.segmentLength >= 0 And modIOVariables.segmentLength <= 0.5 Then
                    ' First half, 0 ≤ t ≤ 0.5: the displacement fraction is 2t², the velocity
                    ' coefficient is 4t and the acceleration coefficient is a constant 4. At t =
                    ' 0.25 the fraction is 0.125 and the velocity is 1. At t = 0.5 the fraction is
                    ' 0.5 and velocity peaks at 2, while acceleration is forced to 0 at the switch
                    ' point. Displacement is this fraction of 2 × segmentCamLift.
                    modIOVariables.displacementFactor = 2 * modIOVariables.segmentLength * modIOVariables.segmentLength
                    modIOVariables.actualDisplacement = (2 * modIOVariables.segmentCamLift) * modIOVariables.displacementFactor
                    modIOVariables.actualVelocity = 4 * modIOVariables.segmentLength
                    modIOVariables.Actualacceleration = 4
                    If modIOVariables.segmentLength = 0.5 Then modIOVariables.Actualacceleration = 0
                    modIOVariables.actualJerk = 0
                End If
                ' Second half, 0.5 < t ≤ 1.1: the fraction is 1 - 2(1 - t)², velocity is 4(1 - t)
                ' and acceleration is -4, mirroring the first half so that t = 1 ends at fraction
                ' 1 with zero velocity; t = 0.75 gives 0.875 and velocity 1. A t outside 0 to 1.1
                ' matches neither block, so the previous pass's values are reused.
                If modIOVariables.segmentLength > 0.5 And modIOVariables.segmentLength <= 1.1 Then
                    modIOVariables.displacementFactor = 1 - 2 * (1 - modIOVariables.segmentLength) * (1 - modIOVariables.segmentLength)
                    modIOVariables.actualDisplacement = (2 * modIOVariables.segmentCamLift) * modIOVariables.displacementFactor
                    modIOVariables.actualVelocity = 4 * (1 - modIOVariables.segmentLength)
                    modIOVariables.Actualacceleration = -4
                    ' Inside this block t is already above 0.5, so the zero applies only to t
                    ' values less than 1e-10 above 0.5.
                    If modIOVariables.segmentLength >= 0.5 And modIOVariables.segmentLength < 0.5000000001 Then modIOVariables.Actualacceleration = 0
                    modIOVariables.actualJerk = 0
                End If

                ' The coefficients are stored by step index J before any sign flip, so a fall gets
                ' the same positive coefficients as a rise. DispCoefficient equals
                ' displacementFactor. A zero segmentCamLift makes it 0/0, which is NaN under
                ' Double division rather than an error.
                modIOVariables.DispCoefficient(modIOVariables.J) = modIOVariables.actualDisplacement / (2 * modIOVariables.segmentCamLift)
                modIOVariables.VelocityCoefficient(modIOVariables.J) = modIOVariables.actualVelocity
                modIOVariables.AccCoefficient(modIOVariables.J) = modIOVariables.Actualacceleration

                ' The radius moves away from segmentStartRadius by the displacement, outward for a
                ' rise and inward for a fall, and is then rounded to two decimals. With a start
                ' radius of 50, segmentCamLift 5 and t = 0.75, a rise gives 50 + 10 × 0.875 =
                ' 58.75.
                If cInitialLift < cFinalLift Then
                    modIOVariables.segmentRadius = modIOVariables.segmentStartRadius + modIOVariables.actualDisplacement
                    modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")

                End If
                If cInitialLift > cFinalLift Then
                    modIOVariables.segmentRadius = modIOVariables.segmentStartRadius - modIOVariables.actualDisplacement
                    modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")
                End If

                'This will find the xPoint1,yPoint1,xPoint11,and yPoint11 values as the segment goes on increasing for each segment.
                modIOVariables.tempAngle2 = modIOVariables.segmentAngle
                ' ANArray records each step's angle, indexed by angleCounter rather than by J.
                modIOVariables.ANArray(modIOVariables.angleCounter) = modIOVariables.tempAngle2
                ' At angle zero the start radius is reset to the eccentric base radius, which
                ' overrides the radius just computed from the old segmentStartRadius. The point is
                ' placed at (maxLift + R, maxLift + 2R): with maxLift 20 and R 40 that is (60,
                ' 100), stored as 0.06 and 0.1. No pointArray entry is added here, and DSArray and
                ' the rate arrays are written whatever the lift direction, with no sign change.
                If modIOVariables.tempAngle3 = 0 Then
                    modIOVariables.segmentStartRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5
                    modIOVariables.segmentRadius = modIOVariables.segmentStartRadius
                    modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")
                    modIOVariables.xPoint11 = cMaximumLift + modIOVariables.segmentStartRadius
                    modIOVariables.yPoint11 = cMaximumLift + 2 * modIOVariables.segmentStartRadius
                    'This code will insert the value of segment radius for tempAngle3=0
                    modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                    ' The time-based values scale the coefficients by 2 × segmentCamLift over
                    ' powers of cCycleTime. With segmentCamLift 5, a velocity coefficient of 2 and
                    ' cCycleTime 1, the velocity entry is 20. Both formula blocks set actualJerk
                    ' to 0.
                    modIOVariables.VLArray(modIOVariables.velocityCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                    modIOVariables.ACarray(modIOVariables.accelerationCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                    modIOVariables.JRArray(modIOVariables.jerkCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    ' gArray holds model points as consecutive X, Y pairs divided by 1000, and
                    ' modelCounter advances by two so the next pair follows on.
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2

                End If
                ' The angle is measured from the Y axis, with sin giving X and cos giving Y.
                ' The model point mirrors X about lift + R and shifts Y by lift + R, while
                ' pointArray gets the unshifted point.
                If (modIOVariables.tempAngle3 > 0 And modIOVariables.tempAngle3 < 180) Then
                    ' The three angle bands run the same code. With segmentAngle 90, segmentRadius
                    ' 50, maxLift 20 and CamBaseRadius 40, xPoint111 is 50 and yPoint111 is about
                    ' 0, so the model point is (20 + 40 - 50, 20 + 40) = (10, 60). A tempAngle3
                    ' below 0, or above 360 without rounding to 360, adds no point or array entry,
                    ' although the counters still advance.
                    modIOVariables.xPoint111 = Sin(modIOVariables.tempAngle2 * (PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.xPoint111 = modIOVariables.xPoint111
                    modIOVariables.xPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius - modIOVariables.xPoint111)
                    modIOVariables.yPoint111 = Cos(modIOVariables.tempAngle2 * (PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.yPoint111 = modIOVariables.yPoint111
                    modIOVariables.yPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius + modIOVariables.yPoint111)

                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).X_Coordinate = modIOVariables.xPoint111
                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).Y_Coordinate = modIOVariables.yPoint111
                    modProfileDrawing.pointArrayCounter = modProfileDrawing.pointArrayCounter + 1

                    ' For a rise the rates keep the sign of the coefficients. For a fall they are
                    ' negated here because actualVelocity, Actualacceleration and actualJerk are
                    ' flipped only later in the pass, after these arrays have been written.
                    If cInitialLift < cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    If cInitialLift > cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2
                End If
                ' This band is a ten-thousandth of a degree wide, so it catches a step that lands
                ' on 180 give or take a small rounding error.
                If (modIOVariables.tempAngle3 >= 180 And modIOVariables.tempAngle3 < 180.0001) Then
                    modIOVariables.xPoint111 = Sin(modIOVariables.tempAngle2 * (PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.xPoint111 = modIOVariables.xPoint111
                    modIOVariables.xPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius - modIOVariables.xPoint111)
                    modIOVariables.yPoint111 = Cos(modIOVariables.tempAngle2 * (PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.yPoint111 = modIOVariables.yPoint111
                    modIOVariables.yPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius + modIOVariables.yPoint111)

                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).X_Coordinate = modIOVariables.xPoint111
                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).Y_Coordinate = modIOVariables.yPoint111
                    modProfileDrawing.pointArrayCounter = modProfileDrawing.pointArrayCounter + 1

                    If cInitialLift < cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    If cInitialLift > cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2
                End If

                If (modIOVariables.tempAngle3 > 180.0001 And modIOVariables.tempAngle3 < 360) Then
                    modIOVariables.xPoint111 = Sin(modIOVariables.tempAngle2 * (PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.xPoint111 = modIOVariables.xPoint111
                    modIOVariables.xPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius - modIOVariables.xPoint111)
                    modIOVariables.yPoint111 = Cos(modIOVariables.tempAngle2 * (PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.yPoint111 = modIOVariables.yPoint111
                    modIOVariables.yPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius + modIOVariables.yPoint111)

                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).X_Coordinate = modIOVariables.xPoint111
                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).Y_Coordinate = modIOVariables.yPoint111
                    modProfileDrawing.pointArrayCounter = modProfileDrawing.pointArrayCounter + 1

                    If cInitialLift < cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    If cInitialLift > cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2
                End If
                ' Rounding to four decimals lets an accumulated angle such as 359.99999 count as
                ' 360. The closing point is built from CamBaseRadius alone, which uses the same
                ' formula as the angle-zero start radius. So, for the same lift, radii and
                ' eccentricity, it repeats the first model point. No pointArray entry is added.
                If Math.Round(modIOVariables.tempAngle3, 4) = 360 Then
                    modIOVariables.xPoint11 = cMaximumLift + modIOVariables.CamBaseRadius
                    modIOVariables.yPoint11 = cMaximumLift + 2 * modIOVariables.CamBaseRadius
                    If cInitialLift < cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = (2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    If cInitialLift > cFinalLift Then
                        modIOVariables.DSArray(modIOVariables.displacementCounter) = modIOVariables.segmentRadius
                        modIOVariables.VLArray(modIOVariables.velocityCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / cCycleTime
                        modIOVariables.ACarray(modIOVariables.accelerationCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTime ^ 2)
                        modIOVariables.JRArray(modIOVariables.jerkCounter) = -(2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTime ^ 3)
                    End If
                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2

                End If
                ' The negation happens after the per-step arrays are written and before the
                ' curvature and graph values, so only the latter see negative values for a fall.
                ' Each pass recomputes these shared variables from segmentLength, so the flips do
                ' not pile up while segmentLength stays inside a formula block.
                If cFinalLift < cInitialLift Then
                    modIOVariables.actualDisplacement = -modIOVariables.actualDisplacement
                    modIOVariables.Actualacceleration = -modIOVariables.Actualacceleration
                    modIOVariables.actualVelocity = -modIOVariables.actualVelocity
                    modIOVariables.actualJerk = -modIOVariables.actualJerk
                End If


                Dim displacementC, velocityC, accelerationC, segmentRadiusC, resolutionOfVelocity, resolutionOfAcceleration, CamStrokeAngle, cCycleTimeC As Double
                Dim numerator As Double = 0.0
                Dim denominator As Double = 0.0
                displacementC = modIOVariables.actualDisplacement
                velocityC = modIOVariables.actualVelocity
                accelerationC = modIOVariables.Actualacceleration
                ' segmentRadius already holds the displacement, and the flipped velocity and
                ' acceleration carry the sign of a fall.
                segmentRadiusC = modIOVariables.segmentRadius
                ' These turn the coefficients into first and second derivatives of lift with
                ' respect to cam angle in radians: |h| / β × v and |h| / β² × a. With h = 10, a
                ' 90° stroke (β ≈ 1.5708), v = 1 and a = 4, they come to about 6.366 and 16.211. A
                ' zero stroke makes both divisions Infinity or NaN rather than raising an error.
                resolutionOfVelocity = Abs(cFinalLift - cInitialLift) / (((cEndAngle - cStartinAngle) * Math.PI / 180)) * modIOVariables.actualVelocity
                resolutionOfAcceleration = Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * Math.PI / 180) ^ 2 * modIOVariables.Actualacceleration
                CamStrokeAngle = (cEndAngle - cStartinAngle)
                ' cCycleTimeC is the full cycle time scaled by the stroke's share of 360°, so a
                ' 90° stroke of a cycle time of 2 gives 0.5. The graph arrays use this value,
                ' while VLArray, ACarray and JRArray use the full cCycleTime.
                cCycleTimeC = cCycleTime * (CamStrokeAngle / 360)

                ' With radius r, eccentricity e and derivatives s' and s'', the radius of
                ' curvature is (r² + s'² + e² - 2e·s')^(3/2) divided by (r² + 2s'² - r·s'' + e² -
                ' 3e·s'). With r = 50, e = 0 and the values above, this is about 128053 / 1770.5 ≈
                ' 72.3. The numerator base equals r² + (s' - e)², so it is never negative. A
                ' negative denominator gives a negative radius, and a zero denominator gives an
                ' infinite one.
                numerator = (segmentRadiusC ^ 2 + resolutionOfVelocity ^ 2 + (cEccentricity ^ 2 - 2 * cEccentricity * resolutionOfVelocity)) ^ (3 / 2)
                denominator = (segmentRadiusC ^ 2 + 2 * resolutionOfVelocity ^ 2 - segmentRadiusC * resolutionOfAcceleration + (cEccentricity ^ 2 - 3 * cEccentricity * resolutionOfVelocity))
                ' The first step, J = 0, stores 0 in place of the formula's value. RcArray is
                ' indexed by J, like the coefficient arrays.
                If modIOVariables.J <> 0 Then
                    modIOVariables.RadiusOfCurvature = numerator / denominator
                Else
                    modIOVariables.RadiusOfCurvature = 0
                End If
                modIOVariables.RcArray(modIOVariables.J) = modIOVariables.RadiusOfCurvature
                ' LastX does not change inside the loop, and after its loop this routine sets it
                ' to the last point it wrote. Each displacement point is therefore that earlier
                ' point plus this step's signed displacement. For example, a fall of 10 after a
                ' rise ending at 10 runs from 10 back to 0.
                modProfileGraphDrawing.ArrayDisplacement(modProfileGraphDrawing.ArrayDisplacementCounter).X_Coordinate = modIOVariables.segmentAngle
                modProfileGraphDrawing.ArrayDisplacement(modProfileGraphDrawing.ArrayDisplacementCounter).Y_Coordinate = modProfileGraphDrawing.ArrayDisplacement(CInt(modProfileGraphDrawing.LastX)).Y_Coordinate + modIOVariables.actualDisplacement
                modProfileGraphDrawing.ArrayDisplacementCounter = modProfileGraphDrawing.ArrayDisplacementCounter + 1

                modProfileGraphDrawing.ArrayAcceleration(modProfileGraphDrawing.ArrayAccelerationCounter).X_Coordinate = modIOVariables.segmentAngle
                ' The graph values use the stroke time cCycleTimeC and are divided by 1000. The
                ' velocity line's division by cCycleTimeC × 1000 applies the same scaling.
                modProfileGraphDrawing.ArrayAcceleration(modProfileGraphDrawing.ArrayAccelerationCounter).Y_Coordinate = (2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration) / (cCycleTimeC ^ 2) / 1000
                modProfileGraphDrawing.ArrayAccelerationCounter = modProfileGraphDrawing.ArrayAccelerationCounter + 1

                modProfileGraphDrawing.ArrayVelocity(modProfileGraphDrawing.ArrayVelocityCounter).X_Coordinate = modIOVariables.segmentAngle
                modProfileGraphDrawing.ArrayVelocity(modProfileGraphDrawing.ArrayVelocityCounter).Y_Coordinate = (2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity) / (cCycleTimeC * 1000)
                modProfileGraphDrawing.ArrayVelocityCounter = modProfileGraphDrawing.ArrayVelocityCounter + 1

                modProfileGraphDrawing.ArrayJerk(modProfileGraphDrawing.ArrayJerkCounter).X_Coordinate = modIOVariables.segmentAngle
                modProfileGraphDrawing.ArrayJerk(modProfileGraphDrawing.ArrayJerkCounter).Y_Coordinate = (2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk) / (cCycleTimeC ^ 3) / 1000
                modProfileGraphDrawing.ArrayJerkCounter = modProfileGraphDrawing.ArrayJerkCounter + 1
                modelCounter += 2
                modIOVariables.counter1 += 2
                modIOVariables.counter2 += 2
                modIOVariables.counter3 += 2
                modIOVariables.counter4 += 2
                ' Both angles advance by (cEndAngle - tempAngle1) / cSteps, so an end angle of 90,
                ' a tempAngle1 of 30 and 6 steps give 10° per pass. tempAngle3 selects the branch,
                ' while segmentAngle supplies the coordinates and the graph X values.
                modIOVariables.tempAngle3 = modIOVariables.tempAngle3 + (cEndAngle - modIOVariables.tempAngle1) / cSteps
                modIOVariables.segmentAngle = modIOVariables.segmentAngle + (cEndAngle - modIOVariables.tempAngle1) / cSteps
                modIOVariables.J = modIOVariables.J + 1
                ' segmentLength is rounded to five decimals after each step, so the rounding
                ' carries over from pass to pass. Starting from 0 with cSteps 3, it goes 0.33333,
                ' 0.66666 and then 0.99999. The last step therefore lands just below 1, inside the
                ' second-half block.
                modIOVariables.segmentLength = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentLength + 1 / cSteps, "0.00000")
                ' The array counters advance once per pass, even when no band matched and nothing
                ' was written at that index.
                modIOVariables.velocityCounter = modIOVariables.velocityCounter + 1
                modIOVariables.accelerationCounter = modIOVariables.accelerationCounter + 1
                modIOVariables.jerkCounter = modIOVariables.jerkCounter + 1
                modIOVariables.angleCounter = modIOVariables.angleCounter + 1
                modIOVariables.displacementCounter = modIOVariables.displacementCounter + 1
                modIOVariables.Picsegdisplacementfactor = modIOVariables.Picsegdisplacementfactor + modIOVariables.Picdisplacementfactor1
            Loop
            ' LastX now marks the last displacement point written, and segmentStartRadius takes
            ' the final rounded radius, so a following segment continues its radius and curve from
            ' here. Camshapesegmentradius is rounded and copied into Camshapesegmentstartradius in
            ' the same way.
            modProfileGraphDrawing.LastX = modProfileGraphDrawing.ArrayDisplacementCounter - 1
            modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")
            modIOVariables.segmentStartRadius = modIOVariables.segmentRadius
            modIOVariables.Camshapesegmentradius = modIOVariables.regionalObj.FormatNumber(modIOVariables.Camshapesegmentradius, "0.00")
            modIOVariables.Camshapesegmentstartradius = modIOVariables.Camshapesegmentradius
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Module
End Namespace
