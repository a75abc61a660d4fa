' Builds one follower-motion segment of a cam and writes the results into shared module state.
' prepCamMSC50Roller first stores the scale values and calls modIOVariables.init_StrokeAngle. It
' then loops from the current J up to cSteps. Each pass picks one of five bands from the
' normalized position segmentLength, computes displacement, velocity, acceleration and jerk, then
' derives a radius, profile points, a radius of curvature and graph points. Nothing is reset here:
' J, segmentLength, segmentAngle, the counters and LastX carry over between calls, so segments
' must be prepared in order. Each call ends by handing its final radius and last graph index to
' the next call.
Namespace Cam
Module modMSC50

    ''' <summary>
    ''' Angles are in degrees. cBaseRadius is halved before any use. Comparing cInitialLift with
    ''' cFinalLift picks a rise or a fall, and cEccentricity is added to the base radius by
    ''' Pythagoras.
    ''' </summary>
    Public Sub prepCamMSC50Roller(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartinAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double, ByVal cScaleheight As Double, ByVal cScalewidth As Double, ByVal cprofile As Short, _
       ByVal cScaleheightProfileDisplay As Double, ByVal cScalewidthProfileDisplay As Double, ByVal cScaleleftProfileDisplay As Double, ByVal cScaletopProfileDisplay As Double, ByVal cEccentricity As Double)

        Try
            Dim count4 As Short = 0

            modIOVariables.Scaleheight = cScaleheight
            modIOVariables.Scalewidth = cScalewidth
            'THE DISPLACEMENT COEFFICIENTS, THE VELOCITY COEFFICIENTS, THE ACCELERATION COEFFICIENTS AND
            'THE RADIUS OF CURVATURE VALUES CANNOT BE CALCULATED IN THE DRAW TIME SUB. BECAUSE THIS SUB. IS
            'CALLED EVERYTIME ONE PIXEL HAS TO BE DRAWN IN THE PROFILE. ITS EXECUTION LOADS TOO HUGE AFFECTING
            'THE SPEED OF DISPLAY A GREAT DEAL. THEREFORE IT HAS TO BE DONE HERE.
            modIOVariables.init_StrokeAngle(cBaseRadius, cFollowerRadius, cMaximumLift, cInitialLift, cFinalLift, cStartinAngle, cEndAngle, cSteps, cCycleTime)


            'initialize basic cam parameters
            modIOVariables.Camshapebaseradius = cBaseRadius / 2
            ' This runs only when tempAngle3 is exactly 0.0. For example, cBaseRadius 100 and
            ' cFollowerRadius 10 give Camshapebaseradius 50, Camshapetempbaseradius 40 and
            ' Camshapesegmentstartradius 15.
            If modIOVariables.tempAngle3 = 0.0 Then
                modIOVariables.Camshapetempbaseradius = modIOVariables.Camshapebaseradius - cFollowerRadius
                modIOVariables.Camshapesegmentstartradius = (modIOVariables.Camshapebaseradius / 2) - cFollowerRadius
            End If

            ' J is not reset here, so the loop continues from the shared value. With J = 0 and
            ' cSteps = 10 it makes 11 passes, J = 0 to 10.
            Do While modIOVariables.J < (cSteps + 1)
                ' On the final pass tempAngle3 is forced to the rounded end angle, so the
                ' accumulated step sums still meet the band and 360 tests.
                If modIOVariables.J = cSteps Then
                    modIOVariables.tempAngle3 = System.Math.Round(cEndAngle, 1)
                End If
                'FIND BASE CIRCLE RADIUS
                modIOVariables.CamBaseRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5

                ' The first band uses π·segmentLength after formatting with a five-decimal
                ' pattern, and the second and third bands use the same formatted value. The fifth
                ' band computes its own from 1 − segmentLength.
                modIOVariables.formatedSegmentPoint1 = (Math.PI) * modIOVariables.segmentLength

                modIOVariables.formatedSegmentPoint2 = modIOVariables.regionalObj.FormatNumber(modIOVariables.formatedSegmentPoint1, "0.00000")

                ' Every band divides by this same constant. The fourth and fifth bands assign it
                ' again with an identical value, so changing it means changing all three places.
                Dim denominator As Double = 19.707963267948966

                ' The bands are separate Ifs over ranges that do not overlap. A segmentLength
                ' outside 0 to 1.1 matches none, and the actual* values from the previous pass are
                ' kept. At s = 1/16, segmentPoint is about π/2, so velocity is 2π/d and
                ' acceleration is 16π²/d. Band two starts at s = 1/16 with exactly those values,
                ' so both stay continuous across the boundary.
                If modIOVariables.segmentLength >= 0 And modIOVariables.segmentLength <= 1.0# / 16 Then

                    modIOVariables.segmentPoint = 8 * modIOVariables.formatedSegmentPoint2
                    modIOVariables.displacementFactor = (2 * modIOVariables.formatedSegmentPoint2 - 0.25 * (Math.Sin(modIOVariables.segmentPoint))) / denominator
                    ' The displacement scales with 2·segmentCamLift, and dividing by the same
                    ' product later recovers displacementFactor. If segmentCamLift is zero that
                    ' division gives NaN, since both values are Double.
                    modIOVariables.actualDisplacement = 2 * modIOVariables.segmentCamLift * modIOVariables.displacementFactor
                    modIOVariables.actualVelocity = 2 * Math.PI * (1 - Math.Cos(modIOVariables.segmentPoint)) / denominator
                    modIOVariables.Actualacceleration = 16 * Math.PI ^ 2 * Math.Sin(modIOVariables.segmentPoint) / denominator
                    modIOVariables.actualJerk = 128 * Math.PI ^ 3 * Math.Cos(modIOVariables.segmentPoint) / denominator
                End If
                ' segmentPoint runs from 0 at s = 1/16 to π/2 at s = 1/4. At the top end, velocity
                ' reaches (2π + 6π)/d and acceleration reaches cos(π/2) = 0, which matches the
                ' constant third band.
                If modIOVariables.segmentLength > 1.0# / 16 And modIOVariables.segmentLength <= 1.0# / 4 Then

                    modIOVariables.segmentPoint = 8 * Math.PI * (modIOVariables.segmentLength - 1.0# / 16) / 3
                    modIOVariables.displacementFactor = (2 * modIOVariables.formatedSegmentPoint2 + 2 - 2.25 * (Math.Cos(modIOVariables.segmentPoint))) / denominator
                    modIOVariables.actualDisplacement = 2 * modIOVariables.segmentCamLift * modIOVariables.displacementFactor
                    modIOVariables.actualVelocity = (2 * Math.PI + 6 * Math.PI * Math.Sin(modIOVariables.segmentPoint)) / denominator
                    modIOVariables.Actualacceleration = 16 * Math.PI ^ 2 * Math.Cos(modIOVariables.segmentPoint) / denominator
                    modIOVariables.actualJerk = -128 * Math.PI ^ 3 / 3 * Math.Sin(modIOVariables.segmentPoint) / denominator
                End If
                ' In this middle band velocity stays at 8π/d and acceleration and jerk are zero.
                ' segmentPoint is not recomputed here.
                If modIOVariables.segmentLength > 1.0# / 4 And modIOVariables.segmentLength <= 3.0# / 4 Then

                    modIOVariables.displacementFactor = (8 * modIOVariables.formatedSegmentPoint2 + 2 - 3 * 2 * Math.PI / 4) / denominator
                    modIOVariables.actualDisplacement = 2 * modIOVariables.segmentCamLift * modIOVariables.displacementFactor
                    modIOVariables.actualVelocity = (2 * Math.PI + 6 * Math.PI) / denominator
                    modIOVariables.Actualacceleration = CDbl(0)
                    modIOVariables.actualJerk = CDbl(0)

                End If
                ' This band mirrors the second band using 1 − s. At s = 3/4, segmentPoint =
                ' 8π(3/16)/3 = π/2, so velocity again starts at 8π/d. Displacement is taken as 1
                ' minus the mirrored rise.
                If modIOVariables.segmentLength > 3.0# / 4 And modIOVariables.segmentLength <= 15.0# / 16 Then

                    modIOVariables.segmentPoint = 8 * Math.PI * (1 - modIOVariables.segmentLength - 1.0# / 16) / 3
                    denominator = 19.707963267948966
                    modIOVariables.displacementFactor = 1 - ((2 * Math.PI * (1 - modIOVariables.segmentLength) + 2 - 2.25 * (Math.Cos((modIOVariables.segmentPoint)))) / denominator)
                    modIOVariables.actualDisplacement = 2 * modIOVariables.segmentCamLift * modIOVariables.displacementFactor
                    modIOVariables.actualVelocity = (2 * Math.PI + 6 * Math.PI * Math.Sin(modIOVariables.segmentPoint)) / denominator
                    modIOVariables.Actualacceleration = -(16 * Math.PI ^ 2 * Math.Cos(modIOVariables.segmentPoint) / denominator)
                    modIOVariables.actualJerk = -128 * Math.PI ^ 3 / 3 * Math.Sin(modIOVariables.segmentPoint) / denominator
                End If
                ' This band mirrors the first band using 1 − s. The upper bound of 1.1 lets a
                ' segmentLength that steps slightly past 1 still land here. At s = 1 the formatted
                ' value is 0, so displacementFactor is 1 and velocity is 0.
                If modIOVariables.segmentLength > 15.0# / 16 And modIOVariables.segmentLength <= 1.1 Then

                    modIOVariables.formatedSegmentPoint1 = (Math.PI) * (1 - modIOVariables.segmentLength)

                    modIOVariables.formatedSegmentPoint2 = modIOVariables.regionalObj.FormatNumber(modIOVariables.formatedSegmentPoint1, "0.00000")

                    denominator = 19.707963267948966
                    modIOVariables.segmentPoint = 8 * modIOVariables.formatedSegmentPoint2
                    modIOVariables.displacementFactor = 1 - ((2 * modIOVariables.formatedSegmentPoint2 - 0.25 * (Math.Sin(modIOVariables.segmentPoint))) / denominator)
                    modIOVariables.actualDisplacement = 2 * modIOVariables.segmentCamLift * modIOVariables.displacementFactor

                    modIOVariables.actualVelocity = 2 * Math.PI * (1 - Math.Cos(modIOVariables.segmentPoint)) / denominator
                    modIOVariables.Actualacceleration = -(16 * Math.PI ^ 2 * Math.Sin(modIOVariables.segmentPoint) / denominator)
                    modIOVariables.actualJerk = 128 * Math.PI ^ 3 * Math.Cos(modIOVariables.segmentPoint) / denominator
                End If
                ' The coefficients are stored per J before the fall sign flip, so for a fall these
                ' arrays hold the unflipped values.
                modIOVariables.DispCoefficient(modIOVariables.J) = modIOVariables.actualDisplacement / (2 * modIOVariables.segmentCamLift)
                modIOVariables.VelocityCoefficient(modIOVariables.J) = modIOVariables.actualVelocity
                modIOVariables.AccCoefficient(modIOVariables.J) = modIOVariables.Actualacceleration

                ' For a rise, the radius is the start radius plus the displacement, passed through
                ' two-decimal formatting. If the two lifts are equal, neither branch runs and
                ' segmentRadius keeps its previous value.
                If cInitialLift < cFinalLift Then
                    modIOVariables.segmentRadius = modIOVariables.segmentStartRadius + modIOVariables.actualDisplacement
                    modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")
                End If
                If cInitialLift > cFinalLift Then
                    modIOVariables.segmentRadius = modIOVariables.segmentStartRadius - Math.Abs(modIOVariables.actualDisplacement)
                    modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")
                End If
                modIOVariables.tempAngle2 = modIOVariables.segmentAngle 'temporary angle used to calculate points on the circle
                ' ANArray is indexed by angleCounter, which advances once per pass, not by J.
                modIOVariables.ANArray(modIOVariables.angleCounter) = modIOVariables.tempAngle2 'all angle values are stored in ANArray

                ' At angle zero the start radius is reset to the eccentric base radius, and this
                ' overrides the segmentRadius set above. One start point is also appended. For
                ' example, radius 40 and cMaximumLift 10 give (50, 90), stored as 0.05 and 0.09.
                If modIOVariables.tempAngle3 = 0 Then
                    modIOVariables.segmentStartRadius = ((cBaseRadius / 2 - cFollowerRadius) ^ 2 + cEccentricity ^ 2) ^ 0.5
                    modIOVariables.segmentRadius = modIOVariables.segmentStartRadius
                    modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")
                    modIOVariables.xPoint11 = cMaximumLift + modIOVariables.segmentStartRadius
                    modIOVariables.yPoint11 = cMaximumLift + 2 * modIOVariables.segmentStartRadius
                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2 'increment proceeding calculated array value by 2
                End If

                ' tempAngle3 only picks the band. The coordinates use segmentAngle through
                ' tempAngle2, with PI / 180 as the degrees to radians factor. The three band blocks
                ' run the same code, so a change must go into all of them.
                If (modIOVariables.tempAngle3 > 0.0) And (modIOVariables.tempAngle3 < 180.0) Then
                    '0 < ANGLE < 180
                    modIOVariables.xPoint111 = System.Math.Sin(modIOVariables.tempAngle2 * (System.Math.PI / 180)) * modIOVariables.segmentRadius
                    ' For example, at 90° with segmentRadius 45, CamBaseRadius 40 and cMaximumLift
                    ' 10, the raw x is 45 and the offset x is 10 + (40 − 45) = 5. The raw y is
                    ' about 0 and the offset y is 50. At 0° with segmentRadius 40 the same formula
                    ' gives (50, 90), which matches the zero-angle start point.
                    modIOVariables.xPoint111 = modIOVariables.xPoint111 'x coordinate and y coordinate of points on the circle
                    modIOVariables.xPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius - modIOVariables.xPoint111)
                    modIOVariables.yPoint111 = System.Math.Cos(modIOVariables.tempAngle2 * (System.Math.PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.yPoint111 = modIOVariables.yPoint111
                    modIOVariables.yPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius + modIOVariables.yPoint111)

                    ' pointArray gets the raw coordinates centred on the cam axis and advances by
                    ' one per point. gArray gets the offset values divided by 1000 as interleaved
                    ' x, y pairs, so modelCounter advances by two.
                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).X_Coordinate = modIOVariables.xPoint111
                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).Y_Coordinate = modIOVariables.yPoint111
                    modProfileDrawing.pointArrayCounter = modProfileDrawing.pointArrayCounter + 1

                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2 'increment proceeding calculated array value by 2
                End If

                ' This band catches a tempAngle3 that lands on 180 plus tiny floating-point
                ' residue from the summed steps.
                If (modIOVariables.tempAngle3 >= 180.0) And (modIOVariables.tempAngle3 < 180.0001) Then
                    '180 <= ANGLE < 180.0001
                    modIOVariables.xPoint111 = System.Math.Sin(modIOVariables.tempAngle2 * (System.Math.PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.xPoint111 = modIOVariables.xPoint111 'x coordinate and y coordinate of points on the circle

                    modIOVariables.xPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius - modIOVariables.xPoint111)
                    modIOVariables.yPoint111 = System.Math.Cos(modIOVariables.tempAngle2 * (System.Math.PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.yPoint111 = modIOVariables.yPoint111
                    modIOVariables.yPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius + modIOVariables.yPoint111)

                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).X_Coordinate = modIOVariables.xPoint111
                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).Y_Coordinate = modIOVariables.yPoint111
                    modProfileDrawing.pointArrayCounter = modProfileDrawing.pointArrayCounter + 1

                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2 'increment proceeding calculated array value by 2
                End If

                ' The upper bound is exclusive, so 360 itself is left to the closing-point test
                ' below.
                If (modIOVariables.tempAngle3 > 180.0001) And (modIOVariables.tempAngle3 < 360.0) Then
                    '180.0001 < ANGLE < 360
                    modIOVariables.xPoint111 = System.Math.Sin(modIOVariables.tempAngle2 * (System.Math.PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.xPoint111 = modIOVariables.xPoint111 'x coordinate and y coordinate of points on the circle

                    modIOVariables.xPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius - modIOVariables.xPoint111)
                    modIOVariables.yPoint111 = System.Math.Cos(modIOVariables.tempAngle2 * (System.Math.PI / 180)) * modIOVariables.segmentRadius
                    modIOVariables.yPoint111 = modIOVariables.yPoint111
                    modIOVariables.yPoint11 = cMaximumLift + (modIOVariables.CamBaseRadius + modIOVariables.yPoint111)

                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).X_Coordinate = modIOVariables.xPoint111
                    modProfileDrawing.pointArray(modProfileDrawing.pointArrayCounter).Y_Coordinate = modIOVariables.yPoint111
                    modProfileDrawing.pointArrayCounter = modProfileDrawing.pointArrayCounter + 1

                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2 'increment proceeding calculated array value by 2
                End If


                ' Rounding to four places lets a sum such as 359.99999 count as 360. The closing
                ' point uses CamBaseRadius, the same formula as the zero-angle start, so the
                ' profile closes onto its first point when the start radius equals CamBaseRadius.
                If System.Math.Round(modIOVariables.tempAngle3, 4) = 360.0 Then
                    modIOVariables.xPoint11 = cMaximumLift + modIOVariables.CamBaseRadius
                    modIOVariables.yPoint11 = cMaximumLift + 2 * modIOVariables.CamBaseRadius

                    modIOVariables.xPoint1 = modIOVariables.xPoint11
                    modIOVariables.yPoint1 = modIOVariables.yPoint11
                    modIOVariables.gArray(modIOVariables.modelCounter) = modIOVariables.xPoint1 / 1000
                    modIOVariables.gArray(modIOVariables.modelCounter + 1) = modIOVariables.yPoint1 / 1000
                    modIOVariables.modelCounter = modIOVariables.modelCounter + 2 'increment proceeding calculated array value by 2
                End If

                ' This flip happens after segmentRadius and the profile points are computed, so
                ' those use the unflipped magnitude. Only the curvature and graph values below see
                ' the negated signs.
                If cFinalLift < cInitialLift Then
                    'IF FINAL LIFT IS LESS THAN INITIAL LIFT THEN THE SIGNAL OF DISPLACEMENT ,
                    'VELOCITY , ACCELERATION AND JERK OF THE FOLLOWER IS CHANGED
                    modIOVariables.actualDisplacement = -modIOVariables.actualDisplacement
                    modIOVariables.Actualacceleration = -modIOVariables.Actualacceleration
                    modIOVariables.actualVelocity = -modIOVariables.actualVelocity
                    modIOVariables.actualJerk = -modIOVariables.actualJerk
                End If

                'TO REVIEW THE CALCULATED CAM SHAPE AND THE CAM SHAPE DESIGN TIME
                'CALCULATION OF CAM SHAPE
                Dim radiusofcurvature As Double
                Dim Displacement As Double
                Dim newVelocity As Double
                Dim NewAngle As Double
                Dim newRadius As Double
                Dim velocity1 As Double
                Dim acceleration1 As Double
                Dim newAcceleration As Double
                Dim DeltaTime As Double
                Displacement = 0
                Displacement = modIOVariables.actualDisplacement
                velocity1 = modIOVariables.actualVelocity
                acceleration1 = modIOVariables.Actualacceleration

                ' newVelocity and newAcceleration scale the unit-free velocity and acceleration by
                ' the lift change over the segment angle in radians, once and twice. Equal start
                ' and end angles divide by zero.
                newRadius = modIOVariables.segmentRadius
                ' Math.Abs removes the sign of the lift change, so any sign comes only from the
                ' flip above. For example, lift 10→20 over 0°→90° gives a factor of 10/(π/2) ≈
                ' 6.366. The middle band's 8π/d ≈ 1.2753 then becomes a newVelocity of about 8.12.
                newVelocity = Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (Math.PI / 180)) * modIOVariables.actualVelocity
                newAcceleration = Math.Abs(cFinalLift - cInitialLift) / ((cEndAngle - cStartinAngle) * (Math.PI / 180)) ^ 2 * modIOVariables.Actualacceleration
                ' NewAngle is the angle the segment spans (cEndAngle - cStartinAngle), not its end angle.
                NewAngle = (cEndAngle - cStartinAngle)
                ' DeltaTime is the cycle time's share of the span. For example, a cycle of 2 with
                ' a span of 90 gives 0.5. A zero cycle time or a zero span makes DeltaTime zero,
                ' and the graph divisions below then produce infinities or NaN.
                DeltaTime = cCycleTime * (NewAngle / 360)

                ' With eccentricity 0 this reduces to (r² + v²)^1.5 / (r² + 2v² − r·a). At s = 0,
                ' velocity and acceleration are both 0, so r = 45 gives 45³/45² = 45, meaning the
                ' curvature equals the radius. A zero denominator yields infinity, not an
                ' exception.
                radiusofcurvature = ((newRadius ^ 2 + newVelocity ^ 2 + (cEccentricity ^ 2 - 2 * cEccentricity * newVelocity)) ^ 1.5) / (newRadius ^ 2 + 2 * newVelocity ^ 2 - newRadius * _
                newAcceleration + (cEccentricity ^ 2 - 3 * cEccentricity * newVelocity))


                ' The first pass, J = 0, stores 0 instead of the computed curvature.
                If Not modIOVariables.J = 0 Then
                    modIOVariables.RadiusOfCurvature = radiusofcurvature
                Else
                    modIOVariables.RadiusOfCurvature = 0
                End If
                modIOVariables.RcArray(modIOVariables.J) = modIOVariables.RadiusOfCurvature
                'fullled arrays for graphical structure that draws profile
                modProfileGraphDrawing.ArrayDisplacement(modProfileGraphDrawing.ArrayDisplacementCounter).X_Coordinate = modIOVariables.segmentAngle
                ' The displacement curve is stacked on the y value stored at LastX, the last point
                ' of the previous call. For example, a previous end of 10 plus an
                ' actualDisplacement of 5 gives 15.
                modProfileGraphDrawing.ArrayDisplacement(modProfileGraphDrawing.ArrayDisplacementCounter).Y_Coordinate = modProfileGraphDrawing.ArrayDisplacement(CInt(modProfileGraphDrawing.LastX)).Y_Coordinate + modIOVariables.actualDisplacement
                modProfileGraphDrawing.ArrayDisplacementCounter = modProfileGraphDrawing.ArrayDisplacementCounter + 1

                modProfileGraphDrawing.ArrayAcceleration(modProfileGraphDrawing.ArrayAccelerationCounter).X_Coordinate = modIOVariables.segmentAngle
                ' The graphs are scaled by time, not by angle. For example, segmentCamLift 5, a
                ' velocity coefficient of 1.2753 and DeltaTime 0.5 give a velocity point of
                ' 2·5·1.2753/(0.5·1000) ≈ 0.0255.
                modProfileGraphDrawing.ArrayAcceleration(modProfileGraphDrawing.ArrayAccelerationCounter).Y_Coordinate = (2 * modIOVariables.segmentCamLift * modIOVariables.Actualacceleration / DeltaTime ^ 2 / 1000)
                modProfileGraphDrawing.ArrayAccelerationCounter = modProfileGraphDrawing.ArrayAccelerationCounter + 1

                modProfileGraphDrawing.ArrayVelocity(modProfileGraphDrawing.ArrayVelocityCounter).X_Coordinate = modIOVariables.segmentAngle
                modProfileGraphDrawing.ArrayVelocity(modProfileGraphDrawing.ArrayVelocityCounter).Y_Coordinate = 2 * modIOVariables.segmentCamLift * modIOVariables.actualVelocity / (DeltaTime * 1000)
                modProfileGraphDrawing.ArrayVelocityCounter = modProfileGraphDrawing.ArrayVelocityCounter + 1

                modProfileGraphDrawing.ArrayJerk(modProfileGraphDrawing.ArrayJerkCounter).X_Coordinate = modIOVariables.segmentAngle
                modProfileGraphDrawing.ArrayJerk(modProfileGraphDrawing.ArrayJerkCounter).Y_Coordinate = 2 * modIOVariables.segmentCamLift * modIOVariables.actualJerk / DeltaTime ^ 3 / 1000
                modProfileGraphDrawing.ArrayJerkCounter = modProfileGraphDrawing.ArrayJerkCounter + 1

                count4 = count4 + 2
                ' The shared counter1 to counter4 each advance by two per pass and stay in step
                ' with one another.
                modIOVariables.counter1 = modIOVariables.counter1 + 2
                modIOVariables.counter2 = modIOVariables.counter2 + 2
                modIOVariables.counter3 = modIOVariables.counter3 + 2
                modIOVariables.counter4 = modIOVariables.counter4 + 2


                ' tempAngle3 and segmentAngle take the same step, based on tempAngle1 from shared
                ' state. For example, an end of 90, tempAngle1 of 0 and 10 steps give 9° per pass.
                modIOVariables.tempAngle3 = modIOVariables.tempAngle3 + (cEndAngle - modIOVariables.tempAngle1) / cSteps

                modIOVariables.segmentAngle = modIOVariables.segmentAngle + ((cEndAngle - modIOVariables.tempAngle1) / cSteps)

                'DEGREE SHOULD BE STORED IN ANGLE
                modIOVariables.J = modIOVariables.J + 1
                ' The sum is passed through five-decimal formatting, so the band boundaries
                ' compare against a rounded value. With cSteps = 16, the steps of 0.0625 land
                ' exactly on 1/16, which falls inside the first band because of its <= test.
                modIOVariables.segmentLength = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentLength + (1.0# / cSteps), "0.00000")
                modIOVariables.velocityCounter = modIOVariables.velocityCounter + 1
                modIOVariables.accelerationCounter = modIOVariables.accelerationCounter + 1
                modIOVariables.jerkCounter = modIOVariables.jerkCounter + 1
                modIOVariables.angleCounter = modIOVariables.angleCounter + 1
                modIOVariables.displacementCounter = modIOVariables.displacementCounter + 1
                ' Picsegdisplacementfactor gains Picdisplacementfactor1 once per pass.
                modIOVariables.Picsegdisplacementfactor = modIOVariables.Picsegdisplacementfactor + modIOVariables.Picdisplacementfactor1
            Loop
            ' This makes the next call's displacement curve continue from this call's last point.
            modProfileGraphDrawing.LastX = modProfileGraphDrawing.ArrayDisplacementCounter - 1
            modIOVariables.segmentRadius = modIOVariables.regionalObj.FormatNumber(modIOVariables.segmentRadius, "0.00")
            ' The next segment starts from the radius this segment ended on.
            modIOVariables.segmentStartRadius = modIOVariables.segmentRadius

            modIOVariables.Camshapesegmentradius = modIOVariables.regionalObj.FormatNumber(modIOVariables.Camshapesegmentradius, "0.00")
            ' The same handoff is made for the Camshape radii. Camshapesegmentradius is not set
            ' inside this loop, so it comes from shared state.
            modIOVariables.Camshapesegmentstartradius = modIOVariables.Camshapesegmentradius
        Catch ex As Exception
            ' The exception is rethrown unchanged. Any shared counters and arrays updated before
            ' the failure keep their new values.
            Throw
        End Try

    End Sub

End Module
End Namespace
