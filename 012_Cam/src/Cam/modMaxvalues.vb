' Computes the peak figures for one cam segment: velocity, acceleration and jerk extremes from
' sampled curves, pressure angle, follower and normal force, torque and specific pressure. The
' extreme-value functions scan an index range of shared sampled arrays. The force, torque and
' pressure functions pass results to each other through private module fields rather than through
' parameters. Call order therefore matters: the acceleration peaks come before GetMaxFollowerForce
' and GetTorque, a pressure-angle function and GetMaxFollowerForce come before GetNormalForce, and
' GetNormalForce comes before GetSpecificPressure. Every function catches all exceptions and
' returns whatever its result holds, which is 0 if it was never assigned.
Imports System.Math

Namespace Cam
Module modMaxvalues

    ''' <summary>
    ''' GetCvCaAsPerProfile writes these three fields, and the pressure-angle functions read
    ''' mCalculatedVelocity right after calling it. The values persist until the next lookup
    ''' overwrites them.
    ''' </summary>
    Private mCalculatedVelocity As Double
    Private mCalculatedAcceleration As Double
    Private mCalculatedJerk As Double
    ''' <summary>
    ''' GetMaxAcceleration and GetMaxAcceleration_Negative store these peaks. GetMaxFollowerForce
    ''' chooses between them and GetTorque reads the positive one, so both scans must run first for
    ''' the current segment.
    ''' </summary>
    Private lmaxAcceleration_Positive As Double
    Private lmaxAcceleration_Negative As Double
    ''' <summary>
    ''' Both pressure-angle functions write this field, so GetNormalForce sees whichever ran last.
    ''' Cosine is even, so the negative sign from the second variant does not change the normal
    ''' force.
    ''' </summary>
    Private lMaxPressureAngle As Double
    ''' <summary>
    ''' lTotalForce comes from GetMaxFollowerForce and feeds GetNormalForce and GetTorque. For
    ''' profile 1, GetTorque overwrites it with lTotalForce_DoubleHarmonic, which also changes any
    ''' later GetNormalForce result.
    ''' </summary>
    Private lTotalForce As Double
    ''' <summary>
    ''' Set by GetNormalForce and read by GetSpecificPressure as the contact load.
    ''' </summary>
    Private lNormalForce As Double
    Private lTotalForce_DoubleHarmonic As Double
    Private lTorque As Double
    ''' <summary>
    ''' GetTorque's intermediates: stroke, angular span, segment time and the frequency term. They
    ''' stay in the module after each call.
    ''' </summary>
    Private lstroke As Double
    Private langle As Double
    Private ltime As Double
    Private lFrequency As Double
    ''' <summary>
    ''' Ratios used in the torque chain. GetTorque assigns TorsionFactor, lInertiaRatio and
    ''' lPreLoadCoefficient only when their guard conditions hold; otherwise the values from an
    ''' earlier call stay in effect.
    ''' </summary>
    Private TorsionFactor As Double
    Private lInertiaForce As Double
    Private lNonInertiaLoad_max As Double
    Private lNonInertiaLoad_min As Double
    Private lInertiaRatio As Double
    Private lPreLoadCoefficient As Double
    Private lLoadMixCoefficient As Double
    Private lInputTorqueCoefficient As Double
    ''' <summary>
    ''' Per-sample scratch values for the two coefficient subs. MaxAccCoefficient is set by
    ''' GetTorque's profile switch and is the divisor that normalizes each sampled acceleration
    ''' coefficient.
    ''' </summary>
    Private MaxAccCoefficient As Double
    Private MaxDisplacementCoefficient As Double
    Private MAcceleration As Double
    Private MVelocity As Double
    Private MDisplacement As Double

    '******************************************************************************
    '*Method             : GetCvCaAsPerProfile                                     *
    '*Description        : This procedure sets the velocity, acceleration and jerk *
    '*                      coefficients for the respective profile                *
    '******************************************************************************

    Private Sub GetCvCaAsPerProfile(Profile As Short, InitialLift As Double, FinalLift As Double, cFlag As Short)
        Try
            ' Profile selects a fixed set of coefficients, and cFlag 0 picks the positive set
            ' while 1 picks the negative set; InitialLift and FinalLift do not affect the result.
            ' Most profiles mirror the sign exactly, but profiles 1, 6 and 7 use different
            ' magnitudes on the negative side (profile 6 jerk is 69.5 versus -23.2). A profile
            ' outside 0 to 11, or a cFlag other than 0 or 1, assigns nothing and leaves the
            ' previous values in the fields.
            Select Case Profile
                Case 0
                    If cFlag = 0 Then
                        mCalculatedVelocity = 1.5708
                        mCalculatedAcceleration = 4.9348
                        mCalculatedJerk = 15.5
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -1.5708
                        mCalculatedAcceleration = -4.9348
                        mCalculatedJerk = -15.5
                    End If
                Case 1
                    If cFlag = 0 Then
                        mCalculatedAcceleration = 5.5516
                        mCalculatedVelocity = 2.04052
                        mCalculatedJerk = 20.57
                    ElseIf cFlag = 1 Then
                        mCalculatedAcceleration = -9.86961
                        mCalculatedVelocity = -2.04052
                        mCalculatedJerk = -42.41
                    End If
                Case 2
                    If cFlag = 0 Then
                        mCalculatedVelocity = 2
                        mCalculatedAcceleration = 6.2831
                        mCalculatedJerk = 39.5
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -2
                        mCalculatedAcceleration = -6.2831
                        mCalculatedJerk = -39.5
                    End If
                Case 3
                    If cFlag = 0 Then
                        mCalculatedVelocity = 1.3333
                        mCalculatedAcceleration = 8.3775
                        mCalculatedJerk = 105.3
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -1.3333
                        mCalculatedAcceleration = -8.3775
                        mCalculatedJerk = -105.3
                    End If
                Case 4
                    If cFlag = 0 Then
                        mCalculatedVelocity = 2
                        mCalculatedAcceleration = 4
                        mCalculatedJerk = 0
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -2
                        mCalculatedAcceleration = -4
                        mCalculatedJerk = 0
                    End If
                Case 5
                    If cFlag = 0 Then
                        mCalculatedVelocity = 2
                        mCalculatedAcceleration = 4.88812
                        mCalculatedJerk = 61.4
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -2
                        mCalculatedAcceleration = -4.88812
                        mCalculatedJerk = -61.4
                    End If
                Case 6
                    If cFlag = 0 Then
                        mCalculatedVelocity = 1.7596
                        mCalculatedAcceleration = 5.52796
                        mCalculatedJerk = 69.5
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -1.7596
                        mCalculatedAcceleration = -5.52796
                        mCalculatedJerk = -23.2
                    End If
                Case 7
                    If cFlag = 0 Then
                        mCalculatedVelocity = 1.2752
                        mCalculatedAcceleration = 8.0078
                        mCalculatedJerk = 201.4
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -1.2752
                        mCalculatedAcceleration = -8.0078
                        mCalculatedJerk = -67.1
                    End If
                Case 8
                    If cFlag = 0 Then
                        mCalculatedVelocity = 1.875
                        mCalculatedAcceleration = 5.7735
                        mCalculatedJerk = 60
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -1.875
                        mCalculatedAcceleration = -5.7735
                        mCalculatedJerk = -60
                    End If
                Case 9
                    If cFlag = 0 Then
                        mCalculatedVelocity = 2
                        mCalculatedAcceleration = 5
                        mCalculatedJerk = 80
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -2
                        mCalculatedAcceleration = -5
                        mCalculatedJerk = -80
                    End If
                Case 10
                    If cFlag = 0 Then
                        mCalculatedVelocity = 1.475
                        mCalculatedAcceleration = 6.48192
                        mCalculatedJerk = 162
                    ElseIf cFlag = 1 Then
                        mCalculatedVelocity = -1.475
                        mCalculatedAcceleration = -6.48192
                        mCalculatedJerk = -162
                    End If
                ' Profile 11 zeroes all three regardless of cFlag. With a non-zero angle span the
                ' pressure angles then come out as 0°.
                Case 11
                    mCalculatedAcceleration = 0
                    mCalculatedVelocity = 0
                    mCalculatedJerk = 0
            End Select

        Catch ex As Exception

        End Try
    End Sub

    '******************************************************************************
    '*Method             : GetMaxVelocity                                          *
    '*Description        : This function is to retrieve the maximum velocity       *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum Velocity                                        *
    '******************************************************************************


    Function GetMaxVelocity(cprofile As Short, cCycleTime As Double, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cStart As Short, cEnd As Short) As Double

        Try



            ' Only cStart and cEnd affect the result; the other parameters are not read. The scan
            ' starts from 0, so the result is the largest ArrayVelocity Y value in cStart..cEnd
            ' but never below 0. For example, points 3, -2 and 5 give 5, and all-negative points
            ' give 0. If cStart is greater than cEnd, the loop is skipped and the result is also
            ' 0.
            Dim index As Short
            Dim MxVelocity As Double = 0
            For index = cStart To cEnd
                If MxVelocity <= ArrayVelocity(index).Y_Coordinate Then
                    MxVelocity = ArrayVelocity(index).Y_Coordinate

                End If

            Next
            GetMaxVelocity = MxVelocity

        Catch ex As Exception

        End Try

    End Function

    '******************************************************************************
    '*Method             : GetMaxVelocity_Negative                                 *
    '*Description        : This function is to retrieve the minimum velocity       *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Minimum Velocity                                        *
    '******************************************************************************

    Function GetMaxVelocity_Negative(cprofile As Short, cCycleTime As Double, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cStart As Short, cEnd As Short) As Double

        Try
            ' Mirrors GetMaxVelocity: the running value starts at 0 and takes any point at or
            ' below it. Points 3, -2 and 5 give -2, and an all-positive range gives 0.
            Dim index As Short
            Dim MxVelocity_Negative As Double = 0
            For index = cStart To cEnd
                If MxVelocity_Negative >= ArrayVelocity(index).Y_Coordinate Then
                    MxVelocity_Negative = ArrayVelocity(index).Y_Coordinate

                End If

            Next
            GetMaxVelocity_Negative = MxVelocity_Negative

        Catch ex As Exception

        End Try

    End Function

    '******************************************************************************
    '*Method             : GetMaxAcceleration                                      *
    '*Description        : This function is to retrieve the maximum acceleration   *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum Acceleration                                    *
    '******************************************************************************

    Function GetMaxAcceleration(cprofile As Short, cCycleTime As Double, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cStart As Short, cEnd As Short) As Double

        Try
            Dim index As Short

            ' The peak goes into the module field rather than a local so that GetMaxFollowerForce
            ' and GetTorque can read it later. It is reset to 0 first, so a range with no positive
            ' point stores 0.
            lmaxAcceleration_Positive = 0.0
            For index = cStart To cEnd
                If lmaxAcceleration_Positive <= ArrayAcceleration(index).Y_Coordinate Then
                    lmaxAcceleration_Positive = ArrayAcceleration(index).Y_Coordinate

                End If

            Next
            GetMaxAcceleration = lmaxAcceleration_Positive

        Catch ex As Exception

        End Try

    End Function


    '******************************************************************************
    '*Method             : GetMaxAcceleration_Negative                             *
    '*Description        : This function is to retrieve the minimum acceleration   *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Minimum Acceleration                                    *
    '******************************************************************************

    Function GetMaxAcceleration_Negative(cprofile As Short, cCycleTime As Double, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cStart As Short, cEnd As Short) As Double

        Try
            Dim index As Short
            ' Reset and stored like the positive peak. GetMaxFollowerForce uses this value when
            ' the final lift is below the initial lift.
            lmaxAcceleration_Negative = 0.0
            For index = cStart To cEnd
                If lmaxAcceleration_Negative >= ArrayAcceleration(index).Y_Coordinate Then
                    lmaxAcceleration_Negative = ArrayAcceleration(index).Y_Coordinate

                End If

            Next
            GetMaxAcceleration_Negative = lmaxAcceleration_Negative
        Catch ex As Exception

        End Try

    End Function


    '******************************************************************************
    '*Method             : GetMAxPressureAngle                                     *
    '*Description        : This function is to retrieve the maximum pressure angle *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum Pressure Angle                                  *
    '******************************************************************************

    Function GetMAxPressureAngle(cprofile As Short, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cPitchRadius As Double) As Double
        'Max. Pressure angle = arc tan(∆s/∆α) * (ωo/Ro)
        Try
            Dim lvalue As Double
            Dim lvalue1 As Double
            Dim A As Double
            Dim B As Double
            Dim lvalue3 As Double

            ' Only the velocity coefficient from the lookup is used. cFlag 0 gives the positive
            ' coefficient, so a non-zero lift and span give a positive angle.
            GetCvCaAsPerProfile(cprofile, cInitialLift, cFinalLift, 0)
            lvalue3 = mCalculatedVelocity

            ' The lift difference is taken as an absolute value, so a falling segment gives the
            ' same magnitude and only the coefficient sets the sign.
            A = Math.Abs(cFinalLift - cInitialLift)
            B = cEndAngle - cStartingAngle

            ' Lift per radian of cam angle, times the profile coefficient. For profile 2 with lift
            ' 0 to 10 over 90°: 10 / 1.5708 = 6.366, times 2 = 12.73.
            lvalue = ((A / (B * Math.PI / 180)) * lvalue3)

            lvalue1 = cPitchRadius + (cInitialLift + cFinalLift) * 0.5
            ' The follower stands at the segment's middle lift, (initial + final) / 2. With pitch
            ' radius 50 and lifts 0 to 10: 12.73 / (50 + 5) ≈ 0.2315, and its arctangent is about
            ' 13.0°. An angle span of 0 divides by zero; with a non-zero lift and
            ' coefficient the angle then comes out as ±90°.
            lMaxPressureAngle = Math.Atan(lvalue / lvalue1)
            'converting radian to degree
            lMaxPressureAngle = lMaxPressureAngle * (180 / Math.PI)
            ' The result is in degrees. The same value stays in lMaxPressureAngle for
            ' GetNormalForce.
            GetMAxPressureAngle = lMaxPressureAngle

        Catch ex As Exception

        End Try
    End Function

    '******************************************************************************
    '*Method             : GetMAxPressureAngle_Negative                            *
    '*Description        : This function is to retrieve the Minimum pressure angle *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Minimum Pressure Angle                                  *
    '******************************************************************************

    Function GetMAxPressureAngle_Negative(cprofile As Short, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cPitchRadius As Double) As Double
        'Max. Pressure angle = arc tan(∆s/∆α) * (ωo/Ro)
        Try

            Dim lvalue As Double
            Dim lvalue1 As Double
            Dim A As Double
            Dim B As Double
            Dim lvalue3 As Double

            ' Same computation as GetMAxPressureAngle but with the cFlag 1 coefficient, which is
            ' negative for profiles 0 to 10. The same inputs as that function's example therefore
            ' give about -13.0°.
            GetCvCaAsPerProfile(cprofile, cInitialLift, cFinalLift, 1)
            lvalue3 = mCalculatedVelocity

            A = Math.Abs(cFinalLift - cInitialLift)
            B = cEndAngle - cStartingAngle

            lvalue = ((A / (B * Math.PI / 180)) * lvalue3)
            lvalue1 = cPitchRadius + (cInitialLift + cFinalLift) * 0.5
            ' Overwrites the shared lMaxPressureAngle, so GetNormalForce uses this angle if this
            ' function ran after the positive one.
            lMaxPressureAngle = Math.Atan(lvalue / lvalue1)
            'converting radian to degree
            lMaxPressureAngle = lMaxPressureAngle * (180 / Math.PI)
            GetMAxPressureAngle_Negative = lMaxPressureAngle
        Catch ex As Exception

        End Try
    End Function

    '******************************************************************************
    '*Method             : GetMaxFollowerForce                                     *
    '*Description        : This function is to retrieve the maximum follower force *
    '*                      for respective profile curve EntityID                  *
    '       'TF = [a * (Ri-Rfc)]+[k * s] + [p * abs(Arel)]                        *
    'input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum Follower Force                                  *
    '******************************************************************************

    Function GetMaxFollowerForce(cRollerForce As Double, cSpringRate As Double, cWeightOfAcceElement As Double, cFinalLift As Double, cInitialLift As Double, cRollerRadius As Double, cRollerWidth As Double, cPitchRadius As Double) As Double
        ' Only the lifts, roller force, spring rate and accelerated weight are read; the roller
        ' and pitch dimensions do not enter the result.
        Dim Difference As Double
        Dim lvalue3 As Double
        Try
            Difference = cFinalLift - cInitialLift
            ' A rising segment uses the positive acceleration peak and a falling one uses the
            ' negative peak. Equal lifts leave lvalue3 at 0, so the inertia term drops out.
            If Difference > 0 Then
                lvalue3 = lmaxAcceleration_Positive
            ElseIf Difference < 0 Then
                lvalue3 = lmaxAcceleration_Negative
            End If

            Difference = Math.Abs(Difference)


            ' The spring term grows with the lift difference, and the inertia term uses the
            ' acceleration magnitude. Roller force 100, spring rate 5, lift 0 to 10, peak
            ' acceleration 20 and weight 2 give 100 + 50 + 40 = 190.
            lTotalForce = cRollerForce + (cSpringRate * Difference) + (Math.Abs(lvalue3) * cWeightOfAcceElement)
            ' This variant always uses the positive peak, without Abs, whatever the lift
            ' direction. GetTorque substitutes it for profile 1.
            lTotalForce_DoubleHarmonic = cRollerForce + (cSpringRate * Difference) + (lmaxAcceleration_Positive * cWeightOfAcceElement)

            GetMaxFollowerForce = lTotalForce

        Catch ex As Exception

        End Try

    End Function

    '******************************************************************************
    '*Method             : GetMaxPulse                                             *
    '*Description        : This function is to retrieve the Maximum Pulse          *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum Pulse value                                     *
    '******************************************************************************

    Public Function GetMaxPulse(cprofile As Short, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cCycleTime As Double, cStart As Short, cEnd As Short) As Double

        Try


            ' Same scan as GetMaxVelocity, but over ArrayJerk: the largest jerk point in
            ' cStart..cEnd, floored at 0. The other parameters are not read.
            Dim index As Short
            Dim Mxpulse As Double = 0

            For index = cStart To cEnd

                'Calculating the maximum jerk.

                If Mxpulse <= ArrayJerk(index).Y_Coordinate Then
                    Mxpulse = ArrayJerk(index).Y_Coordinate
                End If

            Next
            GetMaxPulse = Mxpulse

        Catch ex As Exception

        End Try

    End Function


    '******************************************************************************
    '*Method             : GetMaxPulse_Negative                                    *
    '*Description        : This function is to retrieve the Maximum Pulse          *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum Pulse value                                     *
    '******************************************************************************

    Public Function GetMaxPulse_Negative(cprofile As Short, cFinalLift As Double, cInitialLift As Double, cEndAngle As Double, cStartingAngle As Double, cCycleTime As Double, cStart As Short, cEnd As Short) As Double

        Try


            ' The smallest jerk point in cStart..cEnd, capped at 0 from above, so a range of only
            ' positive jerk returns 0.
            Dim index As Short
            Dim Mxpulse As Double = 0

            For index = cStart To cEnd

                'Calculating the minimum jerk.
                If Mxpulse >= ArrayJerk(index).Y_Coordinate Then
                    Mxpulse = ArrayJerk(index).Y_Coordinate
                End If

            Next
            GetMaxPulse_Negative = Mxpulse
        Catch ex As Exception
        End Try

    End Function


    '******************************************************************************
    '*Method             : GetNormalForce                                          *
    '*Description        : This function is to retrieve the Normal Force          *
    '*                      for respective profile curve EntityID                  *
    '       'Normal Force = Total Force/ Cos(Maximum Pressure Angle)              *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum Normal Force value                              *
    '******************************************************************************

    Public Function GetNormalForce(cRollerForce As Double, cSpringRate As Double, cWeightOfAcceElement As Double, cFinalLift As Double, cInitialLift As Double, cRollerRadius As Double, cRollerWidth As Double, cPitchRadius As Double, cprofile As Short, cEndAngle As Double, cStartingAngle As Double) As Double
        Try


            ' No parameter is read: the result depends only on lTotalForce and lMaxPressureAngle,
            ' so GetMaxFollowerForce and a pressure-angle function must run first. The angle is
            ' converted from degrees to radians, so 190 / cos(13.0°) = 190 / 0.9744 ≈ 195.0. An
            ' angle near ±90° drives the cosine toward 0 and the force very high.
            lNormalForce = lTotalForce / Cos(lMaxPressureAngle * (2.0 * PI / 360.0))
            GetNormalForce = lNormalForce

        Catch ex As Exception

        End Try

    End Function


    '******************************************************************************
    '*Method             : GetTorque                                               *
    '*Description        : This function is to retrieve the Torque                 *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Maximum torque value                                    *
    '******************************************************************************

    Public Function GetTorque(Profile As Short, cCycleTime As Double,
                              cFinalLift As Double, cInitialLift As Double,
                              cEndAngle As Double, cStartingAngle As Double,
                              cSpringRate As Double, cWeightAcc As Double,
                              cForceOnRoller As Double) As Double
        Try

            'calculating stroke
            Dim a, b, c, d As Double
            Dim t1, t2, t4, t5 As Double

            ' The stroke is the absolute lift difference, stored for the torque formula below.
            a = Math.Abs(cFinalLift - cInitialLift)
            lstroke = a

            b = cEndAngle - cStartingAngle
            langle = b
            'calculating Time
            c = (cCycleTime * (b / 360))
            ltime = c
            'calculating Frequency
            If (cSpringRate = 0) = False And (cWeightAcc = 0) = False Then
                d = (0.15915494309189535 * ((cSpringRate * 1000) / cWeightAcc) ^ 0.5)
                lFrequency = d

                ' t1 is the product of frequency and segment time that the torsion factor uses. t2
                ' reads the positive acceleration peak, so GetMaxAcceleration must have run.
                t1 = (d * c)
                t2 = (cWeightAcc * lmaxAcceleration_Positive * 9.81)
                lInertiaForce = t2
            End If

            ' Non-inertia load at each end lift. Spring rate 5, final lift 10, initial lift 0 and
            ' roller force 100 give a maximum of 150 and a minimum of 100.
            t4 = (cSpringRate * cFinalLift) + cForceOnRoller
            lNonInertiaLoad_max = t4

            t5 = (cSpringRate * cInitialLift) + cForceOnRoller
            lNonInertiaLoad_min = t5

            Dim Z As Double
            Dim X As Double
            Dim Y As Double

            ' Z, X and Y shape the torsion-factor curve. Profile 11 sets only MaxAccCoefficient,
            ' to 0, leaving Z, X and Y at 0. A profile outside 0 to 11 leaves MaxAccCoefficient
            ' from the previous call.
            Select Case Profile
                Case 0
                    Z = 0.2
                    X = 0.65
                    Y = 2
                    MaxAccCoefficient = 4.934803
                Case 1
                    Z = 0.2
                    X = 0.65
                    Y = 1
                    MaxAccCoefficient = 5.5516
                Case 2
                    Z = 1.5
                    X = 1
                    Y = 1
                    MaxAccCoefficient = 6.283185
                Case 3
                    Z = 8.57
                    X = 1.07
                    Y = 1
                    MaxAccCoefficient = 8.377581
                Case 4
                    ' With Z and X at 0, the torsion factor is 0 / t1^0 + 4 = 4 for any non-zero
                    ' t1.
                    Z = 0
                    X = 0
                    Y = 4
                    MaxAccCoefficient = 4
                Case 5
                    Z = 17.8
                    X = 1.94
                    Y = 1.1
                    MaxAccCoefficient = 4.888124
                Case 6
                    Z = 3.87
                    X = 1.13
                    Y = 1
                    MaxAccCoefficient = 5.527957
                Case 7
                    Z = 7.75
                    X = 1
                    Y = 1
                    MaxAccCoefficient = 8.0078
                Case 8
                    Z = 0.2
                    X = 0.65
                    Y = 1
                    MaxAccCoefficient = 5.7735
                Case 9
                    Z = 0.2
                    X = 0.65
                    Y = 1
                    MaxAccCoefficient = 5.0
                Case 10
                    Z = 0.2
                    X = 0.65
                    Y = 1
                    MaxAccCoefficient = 6.48192
                Case 11
                    MaxAccCoefficient = 0
            End Select

            '------------To calculate the Torsion factor If condition is given--------------

            If t1 <> 0 Then
                TorsionFactor = (Z / (t1 ^ X)) + Y
                lInertiaRatio = ((TorsionFactor * lInertiaForce) / ((TorsionFactor * lInertiaForce) + lNonInertiaLoad_max))
            End If

            '------------To calculate the Preload ratio If condition is given--------------

            If (lNonInertiaLoad_max = 0) = False And (lNonInertiaLoad_min = 0) = False Then
                lPreLoadCoefficient = (lNonInertiaLoad_min / lNonInertiaLoad_max)
            End If

            ' Order matters: GetInputTorqueCoefficient divides by lLoadMixCoefficient, which
            ' GetLoadMixCoefficient must first reduce to its peak over all samples.
            GetLoadMixCoefficient()
            GetInputTorqueCoefficient()

            ' For profile 1, the force built from the positive acceleration peak replaces
            ' lTotalForce in the shared field itself, not just for this calculation.
            If Profile = 1 Then
                lTotalForce = lTotalForce_DoubleHarmonic
            End If
            ' Torque is coefficient × force × stroke / 1000 / span in radians. Coefficient 1.2,
            ' force 190, stroke 10 and a 90° span give 1.2 × 190 × 0.01 / 1.5708 ≈ 1.452, and the
            ' factor below makes it about 1.277. A span of 0 divides by zero.
            lTorque = (lInputTorqueCoefficient * (lTotalForce * (lstroke / 1000) / (langle * ((2 * [PI]) / 360))))

            'Mechanical efficiency factor for the torque
            lTorque = 0.88 * lTorque

            GetTorque = lTorque

        Catch ex As Exception

        End Try

    End Function


    '******************************************************************************
    '*Method             : GetInputTorqueCoefficient                               *
    '*Description        : This function is to retrieve the Torque Coeefficient   *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : None (sets the input torque coefficient)                *
    '******************************************************************************

    Private Sub GetInputTorqueCoefficient()
        Try

            ' Walks the 5001 samples, 0 to 5000, of VelocityCoefficient, DispCoefficient and
            ' AccCoefficient, so each of them must hold that many entries.
            Dim l As Short = 0
            For l = 0 To 5000
                MVelocity = VelocityCoefficient(l)
                MaxDisplacementCoefficient = DispCoefficient(l)
                MAcceleration = AccCoefficient(l)
                If MaxAccCoefficient <> 0 Then
                    ' The bracket is the same per-sample load mix that GetLoadMixCoefficient
                    ' computes, so each entry is velocity × mix(l) / peak mix. Velocity
                    ' coefficient 1.5, mix 0.8 and peak 1.0 give 1.2. When MaxAccCoefficient is 0,
                    ' the previous value is written to every sample.
                    lInputTorqueCoefficient = MVelocity * (MAcceleration * lInertiaRatio / MaxAccCoefficient + (1 - lInertiaRatio) * (MaxDisplacementCoefficient + lPreLoadCoefficient * (1 - MaxDisplacementCoefficient))) / lLoadMixCoefficient
                End If
                TorqueCoefficient(l) = lInputTorqueCoefficient
            Next
            ' The largest sample, floored at 0, becomes the input torque coefficient that
            ' GetTorque uses. TorqueCoefficient keeps the whole curve.
            Dim lTorqueCoeff As Double = 0
            For l = 0 To 5000
                If lTorqueCoeff <= TorqueCoefficient(l) Then
                    lTorqueCoeff = TorqueCoefficient(l)
                End If
            Next
            lInputTorqueCoefficient = lTorqueCoeff

        Catch ex As Exception

        End Try


    End Sub

    '******************************************************************************
    '*Method             : GetLoadMixCoefficient                                   *
    '*Description        : This function is to retrieve the Load Mix Coefficient  *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Load Mix Coefficient value                              *
    '******************************************************************************

    Private Sub GetLoadMixCoefficient()

        Try


            Dim l As Short = 0

            ' Each sample mixes two terms. The first is the normalized acceleration, weighted by
            ' the inertia ratio. The second is the displacement lifted by the preload, weighted by
            ' the rest. Inertia ratio 0.75, acceleration equal to MaxAccCoefficient, displacement
            ' 0.5 and preload 0.667 give 0.75 + 0.25 × (0.5 + 0.333) ≈ 0.958.
            For l = 0 To 5000

                MaxDisplacementCoefficient = DispCoefficient(l)
                MAcceleration = AccCoefficient(l)
                If MaxAccCoefficient <> 0 Then
                    lLoadMixCoefficient = (lInertiaRatio * MAcceleration / MaxAccCoefficient) + ((1 - lInertiaRatio) * (MaxDisplacementCoefficient + (lPreLoadCoefficient * (1 - MaxDisplacementCoefficient))))
                End If

                LoadMixCoefficient(l) = lLoadMixCoefficient

            Next
            ' The peak over all samples, floored at 0, replaces lLoadMixCoefficient.
            ' GetInputTorqueCoefficient divides by this value, so it must be non-zero for a finite
            ' result.
            Dim lLoadFactor As Double = 0
            For l = 0 To 5000
                If lLoadFactor <= LoadMixCoefficient(l) Then
                    lLoadFactor = LoadMixCoefficient(l)
                End If
            Next
            lLoadMixCoefficient = lLoadFactor
        Catch ex As Exception

        End Try

    End Sub

    '******************************************************************************
    '*Method             : GetSpecificPressure                                     *
    '*Description        : This function is to retrieve the Specific Pressure     *
    '*                      for respective profile curve EntityID                  *
    '*input Parameters   : All the values from the database                        *
    '*Return Value       : Specific Pressure                                       *
    '******************************************************************************

    Public Function GetSpecificPressure(cCamWidth As Double, cRollerWidth As Double, cFollowerRadius As Double, cModOfElasticity1 As Double, cModOfElasticity2 As Double, cPoissonsRatio1 As Double, cPoissonsRatio2 As Double) As Double

        Try


            Dim lr0 As Double
            Dim lred As Double
            Dim lrc As Double
            Dim Lcontact As Double
            Dim Min_ro As Double

            ' Starting at 100000 lets the scan keep the smallest non-zero RcArray value, skipping
            ' zero entries. If all 5001 entries are zero, 100000 stays as the radius.
            Min_ro = 100000 'or a large value

            For i As Short = 0 To 5000
                If RcArray(i) <> 0.0 Then
                    If Min_ro >= RcArray(i) Then
                        Min_ro = RcArray(i)
                    End If
                Else
                    Min_ro = Min_ro
                End If
            Next
            ' With a smallest radius of 80 and a follower radius of 0.02 (scaled to 20), lr0 = 60.
            ' The combined radius is then 60 × 20 / (60 + 20) = 15.
            lr0 = Math.Abs(Min_ro - (cFollowerRadius * 1000))

            lrc = (lr0 * (cFollowerRadius * 1000) / (lr0 + (cFollowerRadius * 1000)))
            ' The contact length is the narrower of cam and roller width, scaled by 1000. Equal
            ' widths take the roller branch, with the same result.
            If cRollerWidth > cCamWidth Then
                Lcontact = cCamWidth * 1000
            Else
                Lcontact = cRollerWidth * 1000
            End If

            ' Load per unit of combined radius and length: normal force 195 over 15 × 20 gives
            ' 0.65. This reads lNormalForce, so GetNormalForce must run first.
            lred = lNormalForce / (lrc * Lcontact)

            Dim ls1 As Double
            ' Combined elastic term from both materials. Moduli of 210000 and Poisson ratios of
            ' 0.3 for both give 1 / (0.5 × 2 × 0.91 / 210000) ≈ 230769.
            ls1 = 1 / (0.5 * ((1 - ((cPoissonsRatio1) ^ 2)) / cModOfElasticity1 + (1 - ((cPoissonsRatio2) ^ 2)) / cModOfElasticity2))
            ' Square root of load × elastic term / 2π: 0.65 × 230769 / 6.2832 ≈ 23873, so the
            ' result is about 154.5.
            GetSpecificPressure = (((lred * ls1) / (2 * [PI])) ^ 0.5)

        Catch ex As Exception

        End Try

    End Function


End Module
End Namespace
