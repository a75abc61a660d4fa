' Checks the bending and pitting strength of a bevel gear pair, keeping all inputs, factors and
' results in module-level variables that these routines share. Each entry point first derives
' power, torque, speed, pitch-line velocity and tangential force from one of three loading cases.
' In forward mode (SC2 1 or 3) it computes safety factors and appends failure codes. In reverse
' mode (SC2 2) it fixes target safety factors and solves back for the fatigue limits that would
' reach them. Stdchoosen 1 uses a short formula set, and 2 to 4 use a factor chain; contact must
' run before bending, which copies its load factors.
Imports SEERCommon

Partial Module BevelGearAdv_Cal

    ''' <summary>
    ''' Bending-only check based on the allowable tangential force at the mean normal module.
    ''' Str_flag starts at 1, and only a pinion or gear safety factor below 1 clears it. Results
    ''' stay in the shared variables FS_Pinbend, FS_Gearbend and Sigma_Flim1/2. Any runtime error
    ''' jumps to the empty handler and skips the remaining steps.
    ''' </summary>
    Private Function getBend_strength(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts
        On Error GoTo ErrorHandler
        Str_flag = 1
        ' LC 1 takes power and pinion speed. Example: PW = 10 and N1 = 1000 give TQ_1 = 95.49;
        ' with u = 2, N2 = 500 and TQ_2 = 190.98, so torque rises by the ratio as speed drops. Any
        ' LC other than 1 to 3 leaves the previous load values in place.
        If inputs.LC = 1 Then
            PW = inputs.Power
            N1 = inputs.Speed1
            N2 = N1 / u
            TQ_1 = PW * 9549 / N1
            TQ_2 = PW * 9549 / N2
            vmt_1 = d_m1 * N1 / 19098
            vmt_2 = d_m2 * N2 / 19098
            ' Tangential force is 2000 times torque over the mean diameter, so TQ_1 = 95.49 on
            ' d_m1 = 100 gives 1909.8; d_m1 and d_m2 must already be set and non-zero.
            Fmt_1 = 2000 * TQ_1 / d_m1
            Fmt_2 = 2000 * TQ_2 / d_m2
        ElseIf inputs.LC = 2 Then
            ' LC 2 takes torque and speed and recovers power by the inverse of the LC 1 relation,
            ' so TQ_1 = 95.49 at N1 = 1000 gives back PW = 10.
            TQ_1 = inputs.Torque1
            N1 = inputs.Speed1
            N2 = N1 / u
            PW = N1 * TQ_1 / 9549
            TQ_2 = PW * 9549 / N2
            vmt_1 = d_m1 * N1 / 19098
            vmt_2 = d_m2 * N2 / 19098
            Fmt_1 = 2000 * TQ_1 / d_m1
            Fmt_2 = 2000 * TQ_2 / d_m2
        ElseIf inputs.LC = 3 Then
            ' LC 3 solves pinion speed from power and torque, and its gear speed divides by
            ' inputs.GearRatio where the other cases use u.
            PW = inputs.Power
            TQ_1 = inputs.Torque1
            N1 = PW * 9549 / TQ_1
            N2 = N1 / inputs.GearRatio
            TQ_2 = PW * 9549 / N2
            vmt_1 = d_m1 * N1 / 19098
            vmt_2 = d_m2 * N2 / 19098
            Fmt_1 = 2000 * TQ_1 / d_m1
            Fmt_2 = 2000 * TQ_2 / d_m2
        End If

        ' Formfactor
        ' Step 1

        Cal_FormFactor_YFa(inputs)

        'Step 2
        If inputs.SC2 = 1 Or inputs.SC2 = 3 Then 'Case 1, calculating initial guess
            ' In forward mode the input bending limits are cut to 60% before use, e.g. 500 becomes
            ' 300; reverse results are divided by 0.6 to come back on the uncut basis. YFa1 and
            ' YFa2 come from the form factor step just above.
            Sigma_Flim1 = inputs.BendFatLimt1
            Sigma_Flim1 = 0.6 * Sigma_Flim1
            Sigma_Flim2 = inputs.BendFatLimt2
            Sigma_Flim2 = 0.6 * Sigma_Flim2
            'Step 3
            Dim b As Double = b1
            Dim b9 As Double = b2

            ' Allowable force is module × face width × reduced limit × form factor / S_VGama; M_mn
            ' = 4, b = 30, limit 300, YFa = 2.5 and S_VGama = 1.5 give 6000.
            F_PinAllow = M_mn * b * Sigma_Flim1 * YFa1 * (1 / S_VGama)
            F_GearAllow = M_mn * b9 * Sigma_Flim2 * YFa2 * (1 / S_VGama)

            'Step 5
            FS_Pinbend = F_PinAllow / Fmt_1
            ' With 6000 allowed and Fmt_1 = 1909.8 the pinion factor is 3.14; both factors divide
            ' by the pinion force Fmt_1.
            FS_Gearbend = F_GearAllow / Fmt_1

            ' The factors are replaced by their two-decimal formatted value before the pass/fail
            ' test, so the comparison sees that value rather than the raw quotient.
            FS_Pinbend = regionalObj.FormatNumber(FS_Pinbend, "0.00")
            FS_Gearbend = regionalObj.FormatNumber(FS_Gearbend, "0.00")

            ' Codes 3 (pinion) and 4 (gear) are appended with a "##" separator; FailureString is
            ' only appended to here, never reset, so codes collect across calls.
            If FS_Pinbend < 1.0 Then
                Str_flag = 0
                FailureNumber = 3
                FailureString = FailureString & CStr(FailureNumber) & "##"
            End If
            If FS_Gearbend < 1.0 Then
                Str_flag = 0
                FailureNumber = 4
                FailureString = FailureString & CStr(FailureNumber) & "##"
            End If
        ElseIf inputs.SC2 = 2 Then
            ' Reverse mode fixes the target factors at 1.05 and 1.07 and inverts the
            ' allowable-force relation to find the limits that give exactly those factors.
            FS_Pinbend = 1.05
            FS_Gearbend = 1.07
            'calculating Reverse Bending Fatigue Limit Stress Numbers
            Dim B As Double = b1
            Dim B9 As Double = b2
            Sigma_Flim1 = Fmt_1 * FS_Pinbend * S_VGama / (M_mn * B * YFa1) / 0.6
            Sigma_Flim2 = Fmt_1 * FS_Gearbend * S_VGama / (M_mn * B9 * YFa2) / 0.6
        End If
        Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' Full check: loads the limits, derives the load case, computes the mean contact line length,
    ''' then runs contact before bending and merges the two flags into Str_flag. Bending reads
    ''' KH_beta and KH_alpha set by the contact step, so that order must be kept.
    ''' </summary>
    Private Function getStrength_ISO_SC1_CG1(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts
        On Error GoTo ErrorHandler

        'Step 1 - Contact Fatigue Limit
        Sigma_Hlim1 = inputs.ContFatLimt1
        ' Contact limits are taken unscaled while bending limits are cut to 60%, which matches the
        ' reverse solvers: they divide bending results by 0.6 but leave contact results as they
        ' are.
        Sigma_Hlim2 = inputs.ContFatLimt2
        'Step 2 - Bending Fatigue Limit
        Sigma_Flim1 = inputs.BendFatLimt1
        Sigma_Flim1 = 0.6 * Sigma_Flim1
        Sigma_Flim2 = inputs.BendFatLimt2
        Sigma_Flim2 = 0.6 * Sigma_Flim2

        ' Step 3 - BevelGearParameters
        If inputs.LC = 1 Then
            ' Same three loading cases as the bending-only routine; any other LC leaves the
            ' earlier load values.
            PW = inputs.Power
            N1 = inputs.Speed1
            N2 = N1 / u
            TQ_1 = PW * 9549 / N1
            TQ_2 = PW * 9549 / N2
            vmt_1 = d_m1 * N1 / 19098
            vmt_2 = d_m2 * N2 / 19098
            Fmt_1 = 2000 * TQ_1 / d_m1
            Fmt_2 = 2000 * TQ_2 / d_m2
        ElseIf inputs.LC = 2 Then
            TQ_1 = inputs.Torque1
            N1 = inputs.Speed1
            N2 = N1 / u
            PW = N1 * TQ_1 / 9549
            TQ_2 = PW * 9549 / N2
            vmt_1 = d_m1 * N1 / 19098
            vmt_2 = d_m2 * N2 / 19098
            Fmt_1 = 2000 * TQ_1 / d_m1
            Fmt_2 = 2000 * TQ_2 / d_m2
        ElseIf inputs.LC = 3 Then
            PW = inputs.Power
            TQ_1 = inputs.Torque1
            N1 = PW * 9549 / TQ_1
            N2 = N1 / inputs.GearRatio
            TQ_2 = PW * 9549 / N2
            vmt_1 = d_m1 * N1 / 19098
            vmt_2 = d_m2 * N2 / 19098
            Fmt_1 = 2000 * TQ_1 / d_m1
            Fmt_2 = 2000 * TQ_2 / d_m2
        End If

        ' Step 4 -Contact Pitting
        Dim m As Double = S_VGama ^ 2 - ((2 - S_VAlpha) * (1 - S_VBeta)) ^ 2
        ' t is the square-root term used only when S_VBeta < 1; m must be non-negative for a real
        ' result.
        Dim t As Double = m ^ 0.5

        ' length of the middle line of contact
        If S_VBeta < 1.0 Then
            ' Example: S_VGama = 2, S_VAlpha = 1.2 and S_VBeta = 0.5 give m = 4 − 0.16 = 3.84 and
            ' t = 1.96, so lbm = b1 × 1.2 × 1.96 / (cos Beta_vb × 4). lbm feeds the nominal
            ' contact stress for Stdchoosen 2 to 4, so it must be set before the contact call.
            lbm = b1 * S_VAlpha * t / (Math.Cos(Beta_vb * PI / 180) * S_VGama ^ 2)
        ElseIf S_VBeta >= 1.0 Then
            ' At S_VBeta = 1, m equals S_VGama² and t equals S_VGama, so both branches give the
            ' same length and the switch is continuous.
            lbm = b1 * S_VAlpha / (Math.Cos(Beta_vb * PI / 180) * S_VGama)
        End If

        ' Reverse mode runs no check, so both flags start as passed.
        Flag_Pitting = 1
        Flag_Bend = 1
        'Calling Contact Stress Calculation
        ISO_ContactStress(inputs)
        'Calling Bending Stress Calculation
        ISO_BendingStress(inputs)

        'Concatenating the logics pitting and bending flag
        If (Flag_Pitting = 0) And (Flag_Bend = 0) Then
            ' Str_flag becomes 1 only when both flags are 1; each 0/1 combination with a 0 sets it
            ' to 0.
            Str_flag = 0
        ElseIf (Flag_Pitting = 1) And (Flag_Bend = 0) Then
            Str_flag = 0
        ElseIf (Flag_Pitting = 0) And (Flag_Bend = 1) Then
            Str_flag = 0
        ElseIf (Flag_Pitting = 1) And (Flag_Bend = 1) Then
            Str_flag = 1
        End If
        Exit Function
ErrorHandler:
    End Function

    '-----------------------------------------------------------------------------
    '---------------ISO Contact stress Start here ----------------------------
    '****************************************************************************
    '****************************************************************************
    ' TYPE: Private
    ' PROCEDURE: Cal_ZoneFactor_ZH
    '
    ' PURPOSE: To calculate the zone factor
    '----------------------------------------------------------------------------
    Private Sub Cal_ZoneFactor_ZH()
        On Error GoTo ErrorHandler
        Dim t As Double
        ' ZH = 2·sqrt(cos Beta_vb / sin 2·Alpha_vt), with angles in degrees; Beta_vb = 0 and
        ' Alpha_vt = 20 give t = 1.556 and ZH = 2.495.
        t = Math.Cos(Beta_vb * PI / 180) / Math.Sin(2 * Alpha_vt * PI / 180)
        ZH = 2 * t ^ 0.5

        Exit Sub
ErrorHandler:
    End Sub

    ' TYPE: Private
    ' PROCEDURE: Cal_ElasticityFactor_ZE
    '
    ' PURPOSE: To calculate the elasticity factor
    '----------------------------------------------------------------------------
    Private Function Cal_ElasticityFactor_ZE(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        On Error GoTo ErrorHandler
        ' Only Stdchoosen 1 to 4 set ZE; any other value leaves ZE from an earlier call.
        If (inputs.Stdchoosen = 1) Or (inputs.Stdchoosen = 2) Or (inputs.Stdchoosen = 3) Or (inputs.Stdchoosen = 4) Then

            Dim Ep1, Ep2 As Double

            Ep1 = 206000   'Modulus of elasticity in (N / mm^2) for steel
            Ep2 = 206000   'Modulus of elasticity in (N / mm^2) for steel

            Mu1 = 0.3    'Poisson’s ratio for (Pinion) steel
            Mu2 = 0.3    'Poisson’s ratio for (Gear) steel

            Dim Numerator, Denominator As Double

            Numerator = 1
            ' Both moduli are 206000 and both ratios 0.3, so the denominator is π × 2 × 0.91 /
            ' 206000 = 2.776e-5 and ZE = sqrt(36028) ≈ 189.8.
            Denominator = (PI * ((1 - (Mu1 ^ 2)) / Ep1 + (1 - (Mu2 ^ 2)) / Ep2))

            ZE = (Numerator / Denominator) ^ 0.5
        End If
Exit_Path:
        Exit Function
ErrorHandler:
    End Function

    ' TYPE: Private
    ' PROCEDURE: Cal_HelixAngle_Zbeta
    '
    ' PURPOSE: To calculate the Helix Angle factor
    '----------------------------------------------------------------------------
    Private Function Cal_HelixAngle_Zbeta()
        ' Beta_m = 35 gives sqrt(0.819) = 0.905. There is no local error handler here, so an error
        ' passes to the caller's handler.
        Z_beta = Math.Cos(Beta_m * PI / 180) ^ 0.5
Exit_Path:
        Exit Function
ErrorHandler:
    End Function

    ' TYPE: Private
    ' PROCEDURE: Cal_LubricantFactor_ZL
    '
    ' PURPOSE: To calculate the Lubricant factor
    '----------------------------------------------------------------------------
    Private Function Cal_LubricantFactor_ZL(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        On Error GoTo ErrorHandler

        ' Forward modes interpolate Czl from the contact limit: 0.83 up to 850, 0.91 from 1200 and
        ' linear between, e.g. 1025 gives 0.83 + 0.08 × 175/350 = 0.87. Sigma_Hlim1/2 must be
        ' loaded before this runs.
        If (inputs.SC2 = 1) Or (inputs.SC2 = 3) Then

            If (Sigma_Hlim1 <= 850) Then
                Czl1 = 0.83
            ElseIf (Sigma_Hlim1 >= 850) And (Sigma_Hlim1 <= 1200) Then
                Czl1 = (0.08 * (Sigma_Hlim1 - 850) / (1200 - 850)) + 0.83
            ElseIf (Sigma_Hlim1 > 1200) Then
                Czl1 = 0.91
            End If

            If (Sigma_Hlim2 <= 850) Then
                Czl2 = 0.83
            ElseIf (Sigma_Hlim2 > 850) And (Sigma_Hlim2 < 1200) Then
                Czl2 = (0.08 * (Sigma_Hlim2 - 850) / (1200 - 850)) + 0.83
            ElseIf (Sigma_Hlim2 >= 1200) Then
                Czl2 = 0.91
            End If

        ElseIf inputs.SC2 = 2 Then
            ' Reverse mode sets Czl to 1, which zeroes the correction term, so Zlub1 = Zlub2 = 1
            ' and the solved limit carries no lubricant adjustment.
            Czl1 = 1.0
            Czl2 = 1.0
        End If

        ' The viscosity is a fixed value, not taken from inputs.
        v50 = 30 'lubricant viscosity at 50 deg C

        ' With v50 = 30 the divisor is (1.2 + 134 / 30) ^ 2 = 32.11. So Czl = 0.83 gives Zlub =
        ' 0.83 + 0.68 / 32.11 = 0.851.
        Zlub1 = Czl1 + 4 * (1 - Czl1) / (1.2 + (134 / v50)) ^ 2
        Zlub2 = Czl2 + 4 * (1 - Czl2) / (1.2 + (134 / v50)) ^ 2
Exit_Path:
        Exit Function
ErrorHandler:
    End Function

    ' TYPE: Private
    ' PROCEDURE: Cal_VelocityFactor_ZV
    '
    ' PURPOSE: To calculate the velocity factor
    '----------------------------------------------------------------------------
    Private Function Cal_VelocityFactor_ZV(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        On Error GoTo ErrorHandler

        ' Recomputes Czl with the same thresholds as the lubricant factor, so this factor does not
        ' depend on that routine having run first.
        If (inputs.SC2 = 1) Or (inputs.SC2 = 3) Then

            If (Sigma_Hlim1 <= 850) Then
                Czl1 = 0.83
            ElseIf (Sigma_Hlim1 > 850) And (Sigma_Hlim1 < 1200) Then
                Czl1 = (0.08 * (Sigma_Hlim1 - 850) / (1200 - 850)) + 0.83
            ElseIf (Sigma_Hlim1 >= 1200) Then
                Czl1 = 0.91
            End If

            If (Sigma_Hlim2 <= 850) Then
                Czl2 = 0.83
            ElseIf (Sigma_Hlim2 > 850) And (Sigma_Hlim2 < 1200) Then
                Czl2 = (0.08 * (Sigma_Hlim2 - 850) / (1200 - 850)) + 0.83
            ElseIf (Sigma_Hlim2 >= 1200) Then
                Czl2 = 0.91
            End If

        ElseIf inputs.SC2 = 2 Then
            Czl1 = 1.0
            Czl2 = 1.0
        End If

        ' Czl = 0.83 and vmt_1 = 10 give Czv = 0.85 and zv = 0.85 + 2 × 0.15 / sqrt(0.8 + 3.2) =
        ' 1.0; vmt_1 and vmt_2 come from the load case and must be non-zero.
        Czv1 = Czl1 + 0.02
        Czv2 = Czl2 + 0.02

        zv1 = Czv1 + 2 * (1 - Czv1) / (0.8 + (32 / vmt_1)) ^ 0.5
        zv2 = Czv2 + 2 * (1 - Czv2) / (0.8 + (32 / vmt_2)) ^ 0.5
Exit_Path:
        Exit Function
ErrorHandler:
    End Function

    ' TYPE: Private
    ' PROCEDURE: Cal_HardeningFactor_ZW
    '
    ' PURPOSE: To calculate the Hardening factor
    '----------------------------------------------------------------------------
    Private Function Cal_HardeningFactor_ZW(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        On Error GoTo ErrorHandler

        ' Stdchoosen 1 uses the hardness ratio; with both hardnesses fixed at 500 the ratio is 1,
        ' below 1.2, so ZW = 0 and ZW1 = ZW2 = 1 for any u.
        If inputs.Stdchoosen = 1 Then

            HB1 = 500    'Hardness of pinion
            HB2 = 500    'Hardness of gear
            Dim R_HB1 As Double
            Dim ZW As Double
            R_HB1 = HB1 / HB2

            If R_HB1 < 1.2 Then
                ZW = 0
            ElseIf R_HB1 > 1.2 And R_HB1 <= 1.7 Then
                ZW = 0.00898 * R_HB1 - 0.00829
            ElseIf R_HB1 > 1.7 Then
                ZW = 0.00698
            End If

            ZW1 = 1 + ZW * (u - 1)
            ZW2 = ZW1

        ElseIf inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then

            ' Stdchoosen 2 to 4 rate each hardness on its own, falling linearly from 1.2 at 130,
            ' e.g. 300 gives 1.2 − 170/1700 = 1.1; the fixed 500 is above 470, so both factors are
            ' 1.
            HB1 = 500    'Hardness of pinion
            HB2 = 500    'Hardness of gear

            If HB1 < 130 Then
                ZW1 = 1.2
            ElseIf HB1 > 130 And HB1 < 470 Then
                ZW1 = 1.2 - ((HB1 - 130) / 1700)
            ElseIf HB1 > 470 Then
                ZW1 = 1
            End If

            If HB2 < 130 Then
                ZW2 = 1.2
            ElseIf HB2 > 130 And HB2 < 470 Then
                ZW2 = 1.2 - ((HB2 - 130) / 1700)
            ElseIf HB2 > 470 Then
                ZW2 = 1
            End If

        End If

        ' Final Value is entered in Contact Stress Calculation
Exit_Path:
        Exit Function
ErrorHandler:
    End Function

    ' TYPE: Private
    ' PROCEDURE: ISO_ContactStress
    '
    ' PURPOSE: To calculate the contact stress of beveel gear based on ISO method
    '----------------------------------------------------------------------------
    Private Function ISO_ContactStress(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        On Error GoTo ErrorHandler 'Contact Stress
        'Step 1
        KA = inputs.App_Factor

        'Step2
        If inputs.Stdchoosen = 1 Then
            ' Stdchoosen 1 sets the geometry factor ZI and the size factor, fixes Z_xc at 1.5 and
            ' sets ZNT, K_theta and Z_z to 1.
            Cal_GeometryFactor_ZI(inputs)
            'Calculate Size factor for pitting resistannce(Zx)
            Cal_SizeFactor_Zx()
            'Taking Z xc=1.5 for Steel Gear
            Z_xc = 1.5

            ZNT = 1

            K_theta = 1

            Z_z = 1
        End If
        'Calculate single pair tooth contact factor(C gamma)
        C_Gama = Cal_C_Gama(inputs)

        ' C_Gama, KV, KH_beta, ZE and ZW are set for every standard; KH_beta later feeds bending
        ' through KF_beta.
        Cal_DynamicFactor_KV(inputs)

        Cal_FaceLoadFactor_KHbeta(inputs)

        Cal_ElasticityFactor_ZE(inputs)

        Cal_HardeningFactor_ZW(inputs)

        If inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then
            ' For Stdchoosen 2 to 4 this sets Zlub, zv, Z_LS, KH_alpha, ZH, Z_MB and Z_beta and
            ' fixes ZNT, Z_K, ZR1 and ZR2, all of which enter the stress products below.
            Cal_LubricantFactor_ZL(inputs)

            ZNT = 1
            Cal_VelocityFactor_ZV(inputs)

            Cal_LoadSharingFactor_Z_LS()
            Cal_FaceLoadFactor_KHalpha(inputs)
            Cal_ZoneFactor_ZH()
            Cal_MidZoneFactor_ZMB()
            Cal_HelixAngle_Zbeta()
            Z_K = 0.8
            ZR1 = 1
            ZR2 = 1
        End If

        If inputs.Stdchoosen = 1 Then

            ' Stress is ZE·sqrt(2000·TQ_1·KA·KV·KH_beta·Z_x·Z_xc / (b·d_e1²·ZI)), and the two
            ' sides differ only in face width; with the unit factors and ZW = 1 the safety factor
            ' reduces to Sigma_Hlim / stress.
            If inputs.SC2 = 1 Or inputs.SC2 = 3 Then
                'Calculate Safety Factor
                sigma_HP1 = ZE * ((2000 * TQ_1 * KA * KV * KH_beta * Z_x * Z_xc / (b1 * (d_e1 ^ 2) * ZI)) ^ 0.5)
                ' full Surface contact hardened gear teeth
                FS_PinPit = (Sigma_Hlim1 / sigma_HP1) * (ZNT * ZW1 / (K_theta * Z_z))

                'Calculate Safety Factor
                sigma_HP2 = ZE * ((2000 * TQ_1 * KA * KV * KH_beta * Z_x * Z_xc / (b2 * (d_e1 ^ 2) * ZI)) ^ 0.5)
                'gear
                FS_gearPit = (Sigma_Hlim2 / sigma_HP2) * (ZNT * ZW2 / (K_theta * Z_z))


                'Concatenating the pitting and bend flag
                If (FS_PinPit >= 1) And (FS_gearPit >= 1) Then
                    ' Flag_Pitting is 1 only when both sides reach 1; code 5 (pinion) or 6 (gear)
                    ' is appended for each side below 1.
                    Flag_Pitting = 1
                Else
                    Flag_Pitting = 0
                    If FS_PinPit < 1 Then
                        FailureNumber = 5
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                    If FS_gearPit < 1 Then
                        FailureNumber = 6
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                End If
            ElseIf inputs.SC2 = 2 Then
                ' In reverse mode the target safety factors are fixed, and the contact limits
                ' needed to reach them are solved for. They come back on the same basis as the
                ' input contact limits, which are not scaled.
                FS_PinPit = 1.4
                ' Inverts FS = Sigma_Hlim / sigma × ZNT·ZW / (K_theta·Z_z); a target of 1.4 on a
                ' stress of 1000 with all factors 1 needs a limit of 1400.
                FS_gearPit = 1.5
                'calculating Reverse Surface Contact Pinfatigue  Limit Stress Numbers
                'pinion
                'safety factor for pinion
                sigma_HP1 = ZE * ((2000 * TQ_1 * KA * KV * KH_beta * Z_x * Z_xc / (b1 * (d_e1 ^ 2) * ZI)) ^ 0.5)
                Sigma_Hlim1 = FS_PinPit * sigma_HP1 * (K_theta * Z_z) / (ZNT * ZW1)

                sigma_HP2 = ZE * ((2000 * TQ_1 * KA * KV * KH_beta * Z_x * Z_xc / (b2 * (d_e1 ^ 2) * ZI)) ^ 0.5)
                Sigma_Hlim2 = FS_gearPit * sigma_HP2 * (K_theta * Z_z) / (ZNT * ZW2)
            End If
        ElseIf inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then
            ' Step 8 Contact strength
            If inputs.SC2 = 1 Or inputs.SC2 = 3 Then
                'Calculate Safety Factor
                'pinion
                Sigma_HO1 = ((Fmt_1 * (((u ^ 2) + 1) ^ 0.5)) / (lbm * d_m1 * u)) ^ 0.5 * Z_MB * ZH * ZE * Z_LS * Z_beta * Z_K
                ' Nominal stress is sqrt(Fmt_1·sqrt(u²+1) / (lbm·d_m1·u)) times the Z factors, and
                ' the load factors then enter under a square root, so doubling KA raises the
                ' stress by about 41%.
                Sigma_H1 = Sigma_HO1 * (KA * KV * KH_beta * KH_alpha) ^ 0.5

                ' The permissible stress is the input limit times ZNT, Zlub, ZR, zv and ZW, and
                ' the safety factor is permissible over actual.
                sigma_HP1 = (Sigma_Hlim1 * ZNT * Zlub1 * ZR1 * zv1 * ZW1)

                'safety factor for pinion
                FS_PinPit = sigma_HP1 / Sigma_H1

                'gear
                Sigma_HO2 = ((Fmt_1 * (((u ^ 2) + 1) ^ 0.5)) / (lbm * d_m1 * u)) ^ 0.5 * Z_MB * ZH * ZE * Z_LS * Z_beta * Z_K
                ' The gear's nominal stress uses the same pinion force, mean diameter and lbm, so
                ' the two sides differ only through Zlub2, zv2, ZW2 and the gear limit.
                Sigma_H2 = Sigma_HO2 * (KA * KV * KH_beta * KH_alpha) ^ 0.5

                sigma_HP2 = (Sigma_Hlim2 * ZNT * Zlub2 * ZR2 * zv2 * ZW2)

                'safety factor
                FS_gearPit = sigma_HP2 / Sigma_H2

                'Concatenating the pitting and bend flag
                If (FS_PinPit >= 1) And (FS_gearPit >= 1) Then
                    Flag_Pitting = 1
                Else
                    Flag_Pitting = 0
                    If FS_PinPit < 1 Then
                        FailureNumber = 5
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                    If FS_gearPit < 1 Then
                        FailureNumber = 6
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                End If
            ElseIf inputs.SC2 = 2 Then
                FS_PinPit = 1.4
                FS_gearPit = 1.5
                'calculating Reverse Surface Contact Pinfatigue  Limit Stress Numbers
                'pinion
                'safety factor for pinion
                Sigma_HO1 = Z_MB * ZH * ZE * Z_LS * Z_beta * Z_K * ((Fmt_1 * (((u ^ 2) + 1) ^ 0.5)) / (lbm * d_m1 * u)) ^ 0.5
                Sigma_H1 = Sigma_HO1 * (KA * KV * KH_beta * KH_alpha) ^ 0.5

                ' The required permissible stress is the target factor times the actual stress,
                ' and the limit is that value divided by the factor product.
                sigma_HP1 = FS_PinPit * Sigma_H1
                Sigma_Hlim1 = (sigma_HP1 / (ZNT * Zlub1 * ZR1 * zv1 * ZW1))

                'gear
                Sigma_HO2 = (((Fmt_1 * (((u ^ 2) + 1) ^ 0.5)) / (lbm * d_m1 * u)) ^ 0.5) * Z_MB * ZH * ZE * Z_LS * Z_beta * Z_K
                Sigma_H2 = Sigma_HO2 * (KA * KV * KH_beta * KH_alpha) ^ 0.5

                sigma_HP2 = FS_gearPit * Sigma_H2
                Sigma_Hlim2 = (sigma_HP2 / (ZNT * Zlub2 * ZR2 * zv2 * ZW2))
            End If
        End If
Exit_Path:
        Exit Function
ErrorHandler:
    End Function

    ' TYPE: Private
    ' PROCEDURE: ISO_BendingStress
    '
    ' PURPOSE: To calculate the Bending Stress of bevel gear
    '----------------------------------------------------------------------------
    Private Function ISO_BendingStress(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        On Error GoTo ErrorHandler

        If inputs.Stdchoosen = 1 Then
            ' Stdchoosen 1 takes the size factor from the return value of the contact size routine
            ' and reuses it as Y_x, sets Y_b, YNT and Y_z to 1, and gets YJ_1 and YJ_2 from the
            ' geometry step.
            Z_x = Cal_SizeFactor_Zx()
            Y_x = Z_x
            Y_b = 1
            Cal_GeometryFactor_YJ(inputs)

            'Calculate Life factor for bending resistance
            YNT_1 = 1 'pinion
            YNT_2 = 1 'gear

            K_theta = 1

            Y_z = 1

        End If

        ' Stdchoosen 2 to 4 rebuild the form factor and set Y_sigma, YSa, Yx1/Yx2, Y_K and Y_LS
        ' before the stress products below use them.
        If inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then
            'including Life factor for bending resistance
            YNT_1 = 1 'pinion
            YNT_2 = 1 'gear
            Cal_FormFactor_YFa(inputs)
            Cal_ContRatioFactro_Ysigma()
            Cal_StressCorrFactor_YSa(inputs)

            'Calculating KF_alpha & KF_beta from KH_alpha & KH_beta
            KF_beta = KH_beta
            ' The bending load factors are copied from the contact ones, so the contact routine
            ' must run first or earlier values are used.
            KF_alpha = KH_alpha

            'Calculate relative notch sensitivity factor
            Ydelta_1 = 0.35 * YSa1 + 0.38
            ' Ydelta is linear in YSa, so YSa1 = 2 gives 0.35 × 2 + 0.38 = 1.08.
            Ydelta_2 = 0.35 * YSa2 + 0.38

            'Calculate size factor
            Cal_SizeFactor_YX(inputs)


            'Calculate bevel gear factor K
            Cal_BevelGearFactor_Y_K()

            'Calculating load sharing factor YLS
            Cal_LoadSharingFactor_Y_LS()

            'Relative surface factor
            YR = inputs.YR
        End If


        If inputs.Stdchoosen = 1 Then
            ' Sigma_FP holds the computed stress, 2000·TQ_1·KA·KV·KH_beta·Y_x over
            ' b·d_e1·Y_b·M_et·YJ, and the safety factor is the reduced limit over it times YNT /
            ' (K_theta·Y_z).
            If inputs.SC2 = 1 Or inputs.SC2 = 3 Then

                'calculating safety Factor
                Sigma_FP1 = (((2000 * TQ_1 * KA * KV * KH_beta * Y_x) / (b1 * d_e1 * Y_b * M_et * YJ_1)))
                FS_Pinbend = Sigma_Flim1 / Sigma_FP1 * (YNT_1 / (K_theta * Y_z))

                'calculating safety Factor
                Sigma_FP2 = (((2000 * TQ_1 * KA * KV * KH_beta * Y_x) / (b2 * d_e1 * Y_b * M_et * YJ_2)))
                FS_Gearbend = Sigma_Flim2 / Sigma_FP2 * (YNT_1 / (K_theta * Y_z))

                ' Flag_Bend is 1 only when both sides reach 1; codes 3 and 4 are appended per
                ' failing side, as in the bending-only routine.
                If (FS_Pinbend >= 1) And (FS_Gearbend >= 1) Then
                    Flag_Bend = 1
                Else
                    Flag_Bend = 0
                    If FS_Pinbend < 1 Then
                        FailureNumber = 3
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                    If FS_Gearbend < 1 Then
                        FailureNumber = 4
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                End If
            ElseIf inputs.SC2 = 2 Then
                ' The reverse targets are 1.3 and 1.4, and each solved limit is divided by 0.6 so
                ' it comes back on the basis of the uncut input limits.
                FS_Pinbend = 1.3
                FS_Gearbend = 1.4
                'calculating Reverse Bending Fatigue Limit Stress Numbers
                Sigma_FP1 = (((2000 * TQ_1 * KA * KV * KH_beta * Y_x) / (b1 * d_e1 * Y_b * M_et * YJ_1)))
                Sigma_Flim1 = FS_Pinbend * Sigma_FP1 * (K_theta * Y_z) / YNT_1 / 0.6
                Sigma_FP2 = (((2000 * TQ_1 * KA * KV * KH_beta * Y_x) / (b2 * d_e1 * Y_b * M_et * YJ_2)))
                Sigma_Flim2 = FS_Gearbend * Sigma_FP2 * (K_theta * Y_z) / YNT_2 / 0.6
            End If
        ElseIf inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then
            If inputs.SC2 = 1 Or inputs.SC2 = 3 Then

                'calculating safety Factor
                Sigma_FO1 = (Fmt_1 * YFa1 * YSa1 * Y_sigma * Y_K * Y_LS) / (b1 * M_mn)
                ' Unlike contact, the load factors multiply the nominal stress directly, not under
                ' a root; the nominal stress is Fmt_1·YFa·YSa·Y_sigma·Y_K·Y_LS over face width ×
                ' M_mn.
                Sigma_F1 = (Sigma_FO1 * KA * KV * KF_beta * KF_alpha)

                ' Limit 300 with Ydelta 1.08 and the other factors 1 gives a permissible stress of
                ' 324.
                Sigma_FP1 = Sigma_Flim1 * YNT_1 * Ydelta_1 * YR * Yx1
                FS_Pinbend = Sigma_FP1 / Sigma_F1

                'calculating safety Factor
                Sigma_FO2 = (Fmt_1 * YFa2 * YSa2 * Y_sigma * Y_K * Y_LS) / (b2 * M_mn)
                Sigma_F2 = Sigma_FO2 * KA * KV * KF_beta * KF_alpha
                Sigma_FP2 = Sigma_Flim2 * YNT_2 * Ydelta_2 * YR * Yx2
                FS_Gearbend = Sigma_FP2 / Sigma_F2

                If (FS_Pinbend >= 1) And (FS_Gearbend >= 1) Then
                    Flag_Bend = 1
                Else
                    Flag_Bend = 0
                    If FS_Pinbend < 1 Then
                        FailureNumber = 3
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                    If FS_Gearbend < 1 Then
                        FailureNumber = 4
                        FailureString = FailureString & CStr(FailureNumber) & "##"

                    End If

                End If
            ElseIf inputs.SC2 = 2 Then
                FS_Pinbend = 1.3
                FS_Gearbend = 1.4
                'caculating Reverse Bending Fatigue Limit Stress Numbers
                Sigma_FO1 = (Fmt_1 * YFa1 * YSa1 * Y_sigma * Y_K * Y_LS) / (b1 * M_mn)
                Sigma_F1 = (Sigma_FO1 * KA * KV * KF_beta * KF_alpha)
                ' Dividing by the factor product and then by 0.6 gives the input-basis limit: 324
                ' with Ydelta 1.08 and the others 1 becomes 300, then 500.
                Sigma_FP1 = Sigma_F1 * FS_Pinbend

                Sigma_Flim1 = Sigma_FP1 / (YNT_1 * Ydelta_1 * YR * Yx1) / 0.6
                Sigma_FO2 = (Fmt_1 * YFa2 * YSa2 * Y_sigma * Y_K * Y_LS) / (b2 * M_mn)
                Sigma_F2 = Sigma_FO2 * KA * KV * KF_beta * KF_alpha
                Sigma_FP2 = Sigma_F2 * FS_Gearbend

                Sigma_Flim2 = Sigma_FP2 / (YNT_2 * Ydelta_2 * YR * Yx2) / 0.6
            End If
        End If
Exit_Path:
        Exit Function
ErrorHandler:
    End Function

    '------------------------------Bevel Gear ISO Bending stress end here----------------------

    ' TYPE: Private
    ' PROCEDURE: Cal_FaceLoadFactor_KHbeta
    '
    ' PURPOSE: To calculate the face load factor
    '----------------------------------------------------------------------------
    Private Function Cal_FaceLoadFactor_KHbeta(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts
        On Error GoTo ErrorHandler
        If inputs.Stdchoosen = 1 Then
            ' Stdchoosen 1 grows with the square of face width, so b1 = 30 gives 1 + 0.0000056 ×
            ' 900 = 1.005; Stdchoosen 2 to 4 give a fixed 1.5, and other values leave KH_beta
            ' unchanged.
            KH_beta = 1 + 0.0000056 * b1 ^ 2
        ElseIf inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then
            Dim KH_beta_be As Double = 1
            KH_beta = 1.5 * KH_beta_be
        End If
        Exit Function
ErrorHandler:
    End Function

End Module
