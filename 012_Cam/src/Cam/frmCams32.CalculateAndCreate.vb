' Computes the motion and load results for a three-section cam and builds a 3D part from them. The
' Calculate handler walks sections 1 to 3 in order. For each section it scales the lifts and radii
' by 1000 and converts angles from radians to degrees. It then runs the prep routine that matches
' the section's profile code and derives the section's peak velocity, acceleration, pulse,
' pressure angle, force, torque and specific pressure. Counter1, Seg1_LastPoint, Seg2_LastPoint
' and ArrayDisplacementCounter are shared, and they mark each section's point range, so the
' sections must run in sequence. The Create handler, enabled by a successful calculation, attaches
' to a running Solid Edge, calls CreatePart, and inserts the result into an active assembly when
' EditFlag is False.
Imports System.Drawing.Drawing2D
Imports PriteRa

Namespace Cam
Partial Class frmCams32
    Inherits System.Windows.Forms.Form

    ''' <param name="sender">The control firing the event</param>
    ''' <param name="e">Event Arguments</param>
    Private Sub btnCalculate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        ' The wait cursor is restored on both the success path and the Catch path.
        Me.Cursor = Cursors.WaitCursor
        ' This call sits outside the Try, so an exception raised inside it is not handled by this
        ' method's Catch and no input message is shown.
        Call clearAllVariables()

        Dim SectionNo As Short
        Dim SectionProfile As Short
        Dim Infinity_Result As Double
        ' SP_Flag records whether the current section's specific pressure exceeded the allowed
        ' value; it is copied into SP_Flag1, SP_Flag2 or SP_Flag3 at the end of each pass.
        Dim SP_Flag As Short

        Try
            ' Reset at the start of every calculation; nothing in this handler sets it back to
            ' True.
            InfinityResultPresent = False
            ' Cam.Section is read with indexes 1 to 3, and later passes depend on point markers
            ' written by earlier ones, so this order must be kept.
            For SectionNo = 1 To 3

                ' Cleared on each pass so a flag raised by an earlier section does not carry into
                ' this one.
                SP_Flag = 0
                ' The profile code drives two choices: which prep routine fills the point data,
                ' and which peak values are derived in the second Select.
                SectionProfile = Cam.Section(SectionNo).Profiles
                ' Signed lift change scaled by 1000. For example, an initial lift of 0.01 and a
                ' final lift of 0.03 give 20, while reversing them gives -20.
                Infinity_Result = (Cam.Section(SectionNo).FinalLift - Cam.Section(SectionNo).InitialLift) * 1000
                ' These six working values are zeroed for every section before being handed to the
                ' prep routine, so one section never starts from another section's leftovers.
                Dim tempLift1, tempLift2, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius As Double
                tempLift1 = 0
                tempLift2 = 0
                tempInterD2 = 0
                tempInterD1 = 0
                tempInterD1_3 = 0
                tempInterRadius = 0

                ' Every case passes the same argument list: twice the pitch radius, the follower
                ' radius, the required, initial and final lifts (all times 1000), the start and
                ' end angles converted to degrees (π/2 rad × 180/π = 90), the step, the cycle
                ' time, the working values, the profile code and the eccentricity times 1000. A
                ' code outside 0 to 11 matches no case, so no prep routine runs for that section.
                Select Case SectionProfile
                    Case 0
                        Call prepCamSimpleHarmonicRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 1
                        Call prepCamDoubleHarmonicRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 2
                        Call prepCamCycloidalRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 3
                        Call prepCamCycloidalC50Roller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 4
                        Call prepCamParabolicRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 5
                        Call prepCamModTrapRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 6
                        Call prepCamModSineRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 7
                        Call prepCamMSC50Roller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 8
                        Call prepCam345PolyRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 9
                        Call prepCam3456RPolyRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 10
                        Call prepCam34567RPolyRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                    Case 11
                        Call prepCamDwellRoller(2 * Cam.PitchRadius * 1000, Cam.FollowerRadius * 1000, Cam.Section(SectionNo).MaxRequiredLiftInput * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).Step_Renamed, Cam.cycleTime, tempLift1, tempLift2, Cam.Section(SectionNo).Profiles, tempInterD2, tempInterD1, tempInterD1_3, tempInterRadius, Cam.Eccentricity * 1000)
                End Select

                Infinity_Result = (Cam.Section(SectionNo).FinalLift - Cam.Section(SectionNo).InitialLift) * 1000
                'Getmax values for input data
                Dim tempFirstPoint, tempSecondPoint As Short

                ' Each section's point range is taken from the shared counters as they stand after
                ' its prep call. For example, if Counter1 is 200 after section 1, that section
                ' covers points 0 to 100. If Counter1 is then 500 after section 2, section 2
                ' covers points 100 to 250.
                If SectionNo = 1 Then
                    Seg1_LastPoint = Counter1 / 2
                    tempFirstPoint = 0
                    tempSecondPoint = Seg1_LastPoint
                ElseIf SectionNo = 2 Then
                    Seg2_LastPoint = Counter1 / 2
                    tempFirstPoint = Seg1_LastPoint
                    tempSecondPoint = Seg2_LastPoint
                ElseIf SectionNo = 3 Then
                    tempFirstPoint = Seg2_LastPoint
                    ' Section 3 starts at section 2's marker and ends at ArrayDisplacementCounter,
                    ' so it relies on Seg2_LastPoint having been set on the previous pass.
                    tempSecondPoint = ArrayDisplacementCounter
                End If

                ' Each peak value has a positive and a negative (N) member. Depending on the
                ' profile code and the sign of the lift change, a member is either computed or set
                ' to zero.
                Select Case SectionProfile
                    Case 0, 4
                        ' A zero change counts as non-negative. For a change of 20 this branch
                        ' fills MaxVelocity and MaxPressureAngle, zeroes their N counterparts, and
                        ' for pulse fills MaxPulseN and zeroes MaxPulse; a change of -20 takes the
                        ' mirror branch.
                        If Infinity_Result >= 0 Then
                            ' not a negative infinityresult
                            Cam.Section(SectionNo).MaxVelocity = GetMaxVelocity(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                            Cam.Section(SectionNo).MaxVelocityN = 0
                            Cam.Section(SectionNo).MaxPulseN = GetMaxPulse_Negative(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                            Cam.Section(SectionNo).MaxPulse = 0
                            ' The pressure-angle routine's result is multiplied by π/180, so the
                            ' stored value is in radians even though the angles were passed in
                            ' degrees.
                            Cam.Section(SectionNo).MaxPressureAngle = GetMAxPressureAngle(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                            Cam.Section(SectionNo).MaxPressureAngleN = 0
                        Else
                            'Infinity_Result < 0  'negative infinity result
                            Cam.Section(SectionNo).MaxVelocity = 0
                            Cam.Section(SectionNo).MaxVelocityN = GetMaxVelocity_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                            Cam.Section(SectionNo).MaxPulseN = 0
                            Cam.Section(SectionNo).MaxPulse = GetMaxPulse(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                            Cam.Section(SectionNo).MaxPressureAngleN = GetMAxPressureAngle_Negative(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                            Cam.Section(SectionNo).MaxPressureAngle = 0
                        End If
                        ' For profiles 0 and 4, both acceleration values are computed whatever the
                        ' sign of the lift change.
                        Cam.Section(SectionNo).MaxAcceleration = GetMaxAcceleration(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxAccelerationN = GetMaxAcceleration_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                    ' Profile 1 computes all eight peak values without checking the sign of the
                    ' lift change.
                    Case 1
                        Cam.Section(SectionNo).MaxVelocity = GetMaxVelocity(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxVelocityN = GetMaxVelocity_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPulse = GetMaxPulse(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPulseN = GetMaxPulse_Negative(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxAcceleration = GetMaxAcceleration(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxAccelerationN = GetMaxAcceleration_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPressureAngle = GetMAxPressureAngle(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                        Cam.Section(SectionNo).MaxPressureAngleN = GetMAxPressureAngle_Negative(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                    ' For these profiles only velocity depends on the sign; acceleration, pulse
                    ' and pressure angle are computed in both directions below.
                    Case 2, 3, 5, 6, 7, 8, 9, 10
                        If Infinity_Result >= 0 Then
                            ' not a negative infinityresult
                            Cam.Section(SectionNo).MaxVelocity = GetMaxVelocity(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                            Cam.Section(SectionNo).MaxVelocityN = 0
                        Else
                            'Infinity_Result < 0  'negative infinity result
                            Cam.Section(SectionNo).MaxVelocity = 0
                            Cam.Section(SectionNo).MaxVelocityN = GetMaxVelocity_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        End If
                        Cam.Section(SectionNo).MaxAcceleration = GetMaxAcceleration(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxAccelerationN = GetMaxAcceleration_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPulse = GetMaxPulse(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPulseN = GetMaxPulse_Negative(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPressureAngle = GetMAxPressureAngle(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                        Cam.Section(SectionNo).MaxPressureAngleN = GetMAxPressureAngle_Negative(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                    ' Profile 11 is handled like profile 1: all eight values are computed with no
                    ' sign check.
                    Case 11
                        Cam.Section(SectionNo).MaxVelocity = GetMaxVelocity(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxVelocityN = GetMaxVelocity_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPulse = GetMaxPulse(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPulseN = GetMaxPulse_Negative(Cam.Section(SectionNo).Profiles, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.cycleTime, tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxAcceleration = GetMaxAcceleration(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxAccelerationN = GetMaxAcceleration_Negative(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), tempFirstPoint, tempSecondPoint)
                        Cam.Section(SectionNo).MaxPressureAngle = GetMAxPressureAngle(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                        Cam.Section(SectionNo).MaxPressureAngleN = GetMAxPressureAngle_Negative(SectionProfile, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.PitchRadius * 1000) * (Math.PI / 180)
                End Select

                ' MaxLift takes the unscaled final lift, unlike the values passed to the routines,
                ' which are multiplied by 1000.
                Cam.Section(SectionNo).MaxLift = Cam.Section(SectionNo).FinalLift
                ' The force routines receive no profile-dependent point range, and the N
                ' counterparts of force, normal force and torque are always set to zero here.
                Cam.Section(SectionNo).MaxFollowerForce = GetMaxFollowerForce(Cam.ForceOnRoller, Cam.SpringRating, Cam.WeightOfAccElement, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.FollowerRadius * 1000, Cam.RollerWidth * 1000, Cam.PitchRadius * 1000)
                Cam.Section(SectionNo).MaxFollowerForceN = 0
                Cam.Section(SectionNo).MaxNormalForce = GetNormalForce(Cam.ForceOnRoller, Cam.SpringRating, Cam.WeightOfAccElement, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.FollowerRadius * 1000, Cam.RollerWidth * 1000, Cam.PitchRadius * 1000, SectionProfile, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI))
                Cam.Section(SectionNo).MaxNormalForceN = 0
                ' Torque uses the section's angles and lifts together with the spring rating,
                ' accelerated weight and roller force.
                Cam.Section(SectionNo).MaxTorque = GetTorque(SectionProfile, Cam.cycleTime, Cam.Section(SectionNo).FinalLift * 1000, Cam.Section(SectionNo).InitialLift * 1000, Cam.Section(SectionNo).EndingAngle * (180 / Math.PI), Cam.Section(SectionNo).StartingAngle * (180 / Math.PI), Cam.SpringRating, Cam.WeightOfAccElement, Cam.ForceOnRoller)
                Cam.Section(SectionNo).MaxTorqueN = 0

                ' The inputs are passed unscaled, and none of them belongs to the section, so each
                ' pass gets the same value; the result is multiplied by 1,000,000 before the
                ' comparison.
                Cam.Section(SectionNo).MaxSpecificPressure = GetSpecificPressure(Cam.CamWidth, Cam.RollerWidth, Cam.FollowerRadius, Cam.ModOfElasticity1, Cam.ModOfElasticity2, Cam.PoissonsRatio1, Cam.PoissonsRatio2) * 1000 * 1000

                ' The comparison is strict, so a pressure exactly equal to the allowed value
                ' leaves the flag at 0.
                If Cam.Section(SectionNo).MaxSpecificPressure > Cam.AllSpecficPressure Then
                    SP_Flag = 1
                End If


                ' The per-section flag is kept in shared fields so that code elsewhere can read it
                ' after the loop ends.
                If SectionNo = 1 Then
                    SP_Flag1 = SP_Flag
                ElseIf SectionNo = 2 Then
                    SP_Flag2 = SP_Flag
                ElseIf SectionNo = 3 Then
                    SP_Flag3 = SP_Flag
                End If
            Next SectionNo

            ' The combo text is converted for comparison with 1 and 2. When it matches,
            ' SelectedIndex is set to that same number, which can change the text that CShort
            ' reads below.
            Select Case cboSegment.Text
                Case 1
                    cboSegment.SelectedIndex = 1
                Case 2
                    cboSegment.SelectedIndex = 2
            End Select

            ' These build calls read the section results written by the loop. A combo text that
            ' CShort cannot convert throws an exception, which lands in the Catch.
            buildMaxValResults(CShort(cboSegment.Text))
            buildCamParameters()
            buildCamLoads()
            buildSegSettings(CShort(cboSegment.Text))
            ' The four checkbox states are passed straight through and decide which curves the
            ' graph is set up for.
            InitCamProfileGraph(chkDisplacement.CheckState, chkAcceleration.CheckState, chkVelocity.CheckState, chkJerk.CheckState)
            InitCamProfile()
            'DETERMINE THE SCALING PARAMETER
            If loadStatus = 1 Then
                Call AdjustGraphScale()
                Call DrawProfileGraph()
                Call AdjustScale()
                Call DrawCamProfile()

                picGraphDisplay.Refresh()
                picCamProfileDisplay.Refresh()
            End If
            ' Switching to the second tab and enabling Create happen only when every step above
            ' finished without throwing.
            TabControl1.SelectedIndex = 1
            btnCreate.Enabled = True


            ' Pending window messages are processed before the cursor is reset.
            Application.DoEvents()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Any exception raised inside the Try, from arithmetic, a routine or a conversion,
            ' produces the same generic input message, and the partially filled section values are
            ' left as they are.
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
            Me.Cursor = Cursors.Default
        Finally
            ' Runs on both success and failure, so the graph and test picture are repainted either
            ' way.
            picGraphDisplay.Refresh()
            testPBox.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Creates a .par file and generates a 3D part and assembly in Solid Edge
    ''' </summary>
    ''' <param name="sender">The control firing the event</param>
    ''' <param name="e">Event Arguments</param>
    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreate.Click

        ' Every runtime error in this method is skipped and execution continues with the next
        ' statement, so no failure here reaches the user as a message.
        On Error Resume Next
        ' The form is hidden before any Solid Edge call and is closed at the end rather than shown
        ' again.
        Me.Hide()
        Dim objSolidedgeApplication As SolidEdge.Framework.Interop.Application
        ' With the first argument omitted, GetObject attaches to an already running instance
        ' instead of starting a new one.
        objSolidedgeApplication = GetObject(, "SolidEdge.Application")
        Dim objSEAssemblyDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim objSESyncAssemblyDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim objSEADoc3 As Object
        If objSolidedgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objSEADoc3 = objSEAssemblyDoc
        ElseIf objSolidedgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objSEADoc3 = objSESyncAssemblyDoc
        End If

        ' Both the ordinary assembly type and the synchronous assembly type count as an assembly
        ' here.
        If objSolidedgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or objSolidedgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then

            ' The active document replaces whatever was assigned above, so the insertion targets
            ' the assembly the user currently has open.
            objSEADoc3 = objSolidedgeApplication.ActiveDocument
            ' CreatePart returns a file path; an empty string means there is nothing to insert.
            Dim pathToDoc2 As String = CreatePart()
            If pathToDoc2 <> "" Then
                Application.DoEvents()
                ' When EditFlag is True the part is built but not inserted again.
                If EditFlag = False Then
                    ' The part is added with zero translation and zero rotation, so it sits at the
                    ' assembly origin in its own orientation.
                    objSEADoc3.Occurrences.AddWithTransform(pathToDoc2, 0, 0, 0, 0, 0, 0)
                End If
            End If
        Else
            ' With no assembly active, the part is still created, but the returned path is
            ' discarded.
            CreatePart()
        End If
        ' The form is closed and both Solid Edge references are cleared whichever branch ran.
        Me.Close()
        objSEADoc3 = Nothing
        objSolidedgeApplication = Nothing

    End Sub


End Class
End Namespace
