' Sizes a gear pair for surface durability the ISO way. A candidate set is chosen from the SS_1
' table by contact ratio and centre distance. The strength routine turns the chosen load condition
' into speeds, torques and tangential forces, then calls ISO_ContactStress and ISO_BendingStress.
' All routines pass data through shared module fields rather than return values, so call order
' matters: SelectBestSet must set retFromSelectBestSet before the strength routine reads SS_1, and
' v, d1, the diameters and the forces must exist before the factor routines run. Most routines
' trap errors with On Error and return at their closing label, and the results end up in
' Flag_Pitting, Flag_Bend, Str_flag and FailureString.
Partial Module SpurGearAdv_Cal

#Region ""

#Region "Common Variable Declaration"

#End Region
#End Region '----------Methods and Functions----------

#Region "Strength of gears - ISO (9 variables correspondind to gear 1 parameters)"

    'To Calculate contact Stress (Mpa), Bending stress (Mpa),for both gear1 and gear 2 as per ISO and for CG1 
    Private Function getStrength_ISO_SC1_CG1(ByVal Beta As Double, ByVal U As Double, ByVal Z1 As Double, ByVal Z2 As Double, ByVal Beta_B As Double, ByVal Position As Short, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        ' Works out the operating load for the selected pair and runs the contact and bending
        ' checks. The results are left in shared fields, and the returned structure is the local
        ' tempStruct as declared.
        Dim tempStruct As clsSpurGearC.Struct_SpurGearOutPuts
        On Error GoTo DbErrorHandler
        ' N2 here uses the U passed in. It is recomputed inside each load-condition branch once U
        ' is reset from the tooth counts below.
        N1 = inputs.txtSpeed1
        N2 = N1 / U
        Alpha_n = inputs.cboTanAng
        Sigma_Hlim1 = inputs.txtContFatLimt1
        Sigma_Hlim2 = inputs.txtContFatLimt2
        Sigma_Flim1 = inputs.txtBendFatLimt1
        ' Bending fatigue limits are scaled to 60 percent of the entered values before any bending
        ' check sees them, so 500 MPa becomes 300 MPa.
        Sigma_Flim1 = 0.6 * Sigma_Flim1
        Sigma_Flim2 = inputs.txtBendFatLimt2
        Sigma_Flim2 = 0.6 * Sigma_Flim2
        ' Transverse pressure angle from the normal one: tan(alpha_t) = tan(alpha_n) / cos(beta),
        ' in radians and back to degrees. With alpha_n = 20 and beta = 15, 0.36397 / 0.96593 =
        ' 0.37681, so alpha_t = 20.65. For a spur gear (beta = 0) it equals alpha_n.
        Alpha_t = Math.Atan(Math.Tan(Alpha_n * PI / 180) / Math.Cos(Beta * PI / 180)) * 180 / PI

        ' Rounded to two decimals, so the later factors all work with the same angle.
        Alpha_t = regionalObj.FormatNumber(Alpha_t, "0.00")
        ' For CG 1 and 2 the tooth counts and contact ratio come from the set SelectBestSet
        ' picked, so that function must have run first. CG 3 uses the entered teeth and keeps the
        ' contact ratio already held. Any other CG keeps the Z1 and Z2 arguments.
        If (inputs.CG = 1 Or inputs.CG = 2) Then
            Z1 = SS_1(retFromSelectBestSet).SS_Z1
            Z2 = SS_1(retFromSelectBestSet).SS_Z2
            Cont_ratio = regionalObj.FormatNumber(SS_1(retFromSelectBestSet).SS_CR, "0.0000")
        ElseIf inputs.CG = 3 Then
            Z1 = inputs.cboTeeth1
            Z2 = inputs.cboTeeth2
            Cont_ratio = Cont_ratio
        End If

        ' Reference diameters use the shared transverse module mt, which must already be set; 20
        ' teeth at mt = 3 gives d1 = 60.
        d1 = Z1 * mt
        d2 = Z2 * mt
        ' Load Condition 1: Driver's Power - Rated output Power and speed 
        Efficiency = inputs.txtEfficiency
        ' U is reset from the tooth counts, overriding the argument, so every speed below follows
        ' the actual pair.
        U = Z2 / Z1

        If inputs.LC = 1 Then

            '  Load Conditions 1 : Driver's Power - Rated Output Power and Speed
            PW = inputs.txtPower
            N1 = inputs.txtSpeed1
            N2 = N1 / U
            ' With power in kW and speed in rpm, torque = P*60000/(2*pi*N), so 10 kW at 1500 rpm
            ' gives 63.66 N·m.
            TQ = (PW * 60 * 1000) / (2 * N1 * PI)
            ' Pitch-line speed in m/s from d1 in mm and rpm: d1 = 60 at 1500 rpm gives
            ' pi*60*1500/60000 = 4.712 m/s. With 10 kW that gives Ft_pin = 10/4.712*1000 = 2122 N.
            v = PI * d1 * N1 / 60000
            Ft_pin = (PW / v) * 1000
            ' Gear-side force and power carry the efficiency loss, while TQ_G converts the full
            ' input power at gear speed N2.
            Ft_gear = (PW * Efficiency / v) * 1000
            PW_G = PW * Efficiency
            TQ_G = (PW * 60 * 1000) / (2 * N2 * PI)
        ElseIf inputs.LC = 2 Then

            '    'Load Conditions 2:  Driver's Rated Torque and Speed
            TQ = inputs.txtTorque1
            N1 = inputs.txtSpeed1
            N2 = N1 / U
            ' Power is the inverse of the LC1 relation, so 63.66 N·m at 1500 rpm gives back 10 kW.
            PW = (2 * N1 * PI * TQ) / (60 * 1000)
            v = PI * d1 * N1 / 60000
            Ft_pin = (PW / v) * 1000
            Ft_gear = (PW * Efficiency / v) * 1000
            PW_G = (PW * Efficiency)
            TQ_G = (PW * 60 * 1000) / (2 * N2 * PI)
        ElseIf inputs.LC = 3 Then

            '    'Load Conditions 3 : Driver's Rated Power and Torque 
            PW = inputs.txtPower
            TQ = inputs.txtTorque1
            ' Speed is derived from power and torque, and the gear speed uses the entered ratio
            ' cboDGearRatio rather than U.
            N1 = PW * 60 * 1000 / (2 * PI * TQ)
            N2 = N1 / inputs.cboDGearRatio
            v = PI * d1 * N1 / 60000
            Ft_pin = (PW / v) * 1000
            Ft_gear = (PW * Efficiency / v) * 1000
            PW_G = (PW * Efficiency)
            TQ_G = (PW * 60 * 1000) / (2 * N2 * PI)
        End If

        Beta_B = Beta_B
        ' CG 1 and 2 take base and tip diameters from the selected set. CG 3 keeps whatever Db1,
        ' Db2, Da1 and Da2 already hold, so they must be set before this call.
        If inputs.CG = 1 Or inputs.CG = 2 Then
            Db1 = SS_1(retFromSelectBestSet).SS_BaseDia1
            Db2 = SS_1(retFromSelectBestSet).SS_BaseDia2
            Da1 = SS_1(retFromSelectBestSet).SS_OuterDia1
            Da2 = SS_1(retFromSelectBestSet).SS_OuterDia2
        ElseIf inputs.CG = 3 Then
            Db1 = Db1
            Db2 = Db2
            Da1 = Da1
            Da2 = Da2
        End If

        Dim temp1 As Double
        Dim temp2 As Double
        Dim temp6 As Double
        ' Tip pressure angle alpha_a = arccos(Db/Da), written as atan(-x/sqrt(1-x^2)) + pi/2,
        ' where 2*atan(1) is pi/2. For x = 0.9, sqrt(0.19) = 0.4359 and atan(-2.0647) = -64.16
        ' degrees, so adding 90 gives 25.84.
        temp1 = Db1 / Da1
        temp2 = Db2 / Da2
        ' A ratio of 1 or more would make the root invalid or zero, so the denominator is set to 1
        ' and the angle stays finite.
        If temp1 >= 1 Then
            temp6 = 1.0#
        Else
            temp6 = Math.Sqrt(-temp1 * temp1 + 1)
        End If
        Alpha_a1 = (Math.Atan(-temp1 / temp6) + 2 * Math.Atan(1.0#)) * 180 / Math.PI

        If temp2 >= 1 Then
            temp6 = 1.0#
        Else
            temp6 = Math.Sqrt(-temp2 * temp2 + 1)
        End If
        Alpha_a2 = (Math.Atan(-temp2 / temp6) + 2 * Math.Atan(1.0#)) * 180 / Math.PI

        '    'Calculation for Contact Stress

        ISO_ContactStress(inputs)

        '    '    'Calculation for Bending Stress 

        ISO_BendingStress(inputs)
        '    'Stength - if else loop
        If (Flag_Pitting = 0 And Flag_Bend = 0) Then
            ' Str_flag becomes 1 only when both the pitting and the bending flags are 1. Any other
            ' 0/1 mix gives 0, and values outside 0 and 1 leave it unchanged.
            Str_flag = 0
        ElseIf (Flag_Pitting = 1 And Flag_Bend = 0) Then
            Str_flag = 0
        ElseIf (Flag_Pitting = 0 And Flag_Bend = 1) Then
            Str_flag = 0
        ElseIf (Flag_Pitting = 1 And Flag_Bend = 1) Then
            Str_flag = 1
        End If


        getStrength_ISO_SC1_CG1 = tempStruct
        Exit Function
DbErrorHandler:

    End Function
    ''' <summary>
    ''' Follows the same load and check sequence as getStrength_ISO_SC1_CG1 but leaves the geometry
    ''' alone. Alpha_t, d1, Db1, Db2, Da1, Da2 and the contact ratio are used as they stand, and U
    ''' comes from the Z1 and Z2 arguments. Under LC3 the speed stays the entered txtSpeed1 instead
    ''' of being derived from power and torque.
    ''' </summary>
    Private Function getStrength_ISO_SC1_CG1_AdvanceCalculations(ByVal Beta As Double, ByVal U As Double, ByVal Z1 As Double, ByVal Z2 As Double, ByVal Beta_B As Double, ByVal Position As Short, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        Dim tempStruct As clsSpurGearC.Struct_SpurGearOutPuts
        On Error GoTo DbErrorHandler
        N1 = inputs.txtSpeed1
        N2 = N1 / U
        Alpha_n = inputs.cboTanAng
        Sigma_Hlim1 = inputs.txtContFatLimt1
        Sigma_Hlim2 = inputs.txtContFatLimt2
        Sigma_Flim1 = inputs.txtBendFatLimt1
        Sigma_Flim1 = 0.6 * Sigma_Flim1
        Sigma_Flim2 = inputs.txtBendFatLimt2
        Sigma_Flim2 = 0.6 * Sigma_Flim2

        Efficiency = inputs.txtEfficiency
        U = Z2 / Z1

        N1 = inputs.txtSpeed1
        N2 = N1 / U
        If inputs.LC = 1 Then

            '  Load Conditions 1 : Driver's Power - Rated Output Power and Speed
            PW = inputs.txtPower
            TQ = PW * 60 * 1000 / (2 * N1 * PI)
            v = PI * d1 * N1 / 60000
            Ft_pin = (PW / v) * 1000
            Ft_gear = (PW * Efficiency / v) * 1000
            PW_G = (PW * Efficiency)
            TQ_G = (PW * 60 * 1000) / (2 * N2 * PI)
        ElseIf inputs.LC = 2 Then

            '    'Load Conditions 2:  Driver's Rated Torque and Speed
            TQ = inputs.txtTorque1
            PW = (2 * N1 * PI * TQ) / (60 * 1000)
            v = PI * d1 * N1 / 60000
            Ft_pin = (PW / v) * 1000
            Ft_gear = (PW * Efficiency / v) * 1000
            PW_G = (PW * Efficiency)
            TQ_G = (PW * 60 * 1000) / (2 * N2 * PI)
        ElseIf inputs.LC = 3 Then

            '    'Load Conditions 3 : Driver's Rated Power and Torque 
            PW = inputs.txtPower
            TQ = inputs.txtTorque1
            v = PI * d1 * N1 / 60000
            Ft_pin = (PW / v) * 1000
            Ft_gear = (PW * Efficiency / v) * 1000
            PW_G = (PW * Efficiency)
            TQ_G = (PW * 60 * 1000) / (2 * N2 * PI)
        End If

        Beta_B = Beta_B

        Dim temp1 As Double
        Dim temp2 As Double
        Dim temp6 As Double
        ' Tip angles are taken from the shared diameters, so these must be valid before this runs.
        temp1 = Db1 / Da1
        temp2 = Db2 / Da2
        If temp1 >= 1 Then
            temp6 = 1.0#
        Else
            temp6 = Math.Sqrt(-temp1 * temp1 + 1)
        End If
        Alpha_a1 = (Math.Atan(-temp1 / temp6) + 2 * Math.Atan(1.0#)) * 180 / Math.PI

        If temp2 >= 1 Then
            temp6 = 1.0#
        Else
            temp6 = Math.Sqrt(-temp2 * temp2 + 1)
        End If
        Alpha_a2 = (Math.Atan(-temp2 / temp6) + 2 * Math.Atan(1.0#)) * 180 / Math.PI

        '    'Calculation for Contact Stress

        ISO_ContactStress(inputs)

        '    '    'Calculation for Bending Stress 

        ISO_BendingStress(inputs)
        '    'Stength - if else loop
        If (Flag_Pitting = 0 And Flag_Bend = 0) Then
            Str_flag = 0
        ElseIf (Flag_Pitting = 1 And Flag_Bend = 0) Then
            Str_flag = 0
        ElseIf (Flag_Pitting = 0 And Flag_Bend = 1) Then
            Str_flag = 0
        ElseIf (Flag_Pitting = 1 And Flag_Bend = 1) Then
            Str_flag = 1
        End If

        getStrength_ISO_SC1_CG1_AdvanceCalculations = tempStruct
        Exit Function
DbErrorHandler:

    End Function

    ''' <summary>
    ''' For positive values with a fractional part, raises a tooth count to the next whole number.
    ''' It cuts the invariant-culture text at the decimal point and adds 1, so 17.2 gives 17 + 1 =
    ''' 18, while 17 has no point and stays 17. The invariant culture keeps "." as the separator in
    ''' any user locale. The value is also left in the shared Z1_cal, and a result beyond Short
    ''' range jumps to the handler and returns 0.
    ''' </summary>
    Private Function RoundOff_1(ByVal MyZ As Double, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As Short
        On Error GoTo DbErrorHandler
        Dim cM As Double
        Dim TempStr As String
        Dim TempInt As Short

        cM = MyZ
        TempStr = cM.ToString(System.Globalization.CultureInfo.InvariantCulture)
        TempInt = CShort(InStr(TempStr, "."))
        If (TempInt > 0) Then
            Z1_cal = CDbl(Left(TempStr, TempInt - 1)) + 1
        Else
            Z1_cal = CDbl(TempStr)
        End If

        RoundOff_1 = CShort(Z1_cal)

        Exit Function
DbErrorHandler:
    End Function

    ''' <summary>
    ''' Marks the SS_1 sets (indices 1 to SS_cnt) whose SS_TCor lies in (-1, 1] and whose contact
    ''' ratio lies between ULimit and LLimit, counting them in the shared T. It then passes the
    ''' centre distance to Find_N, whose result becomes retFromSelectBestSet, the index the strength
    ''' routines read.
    ''' </summary>
    Private Function SelectBestSet(ByVal flag As Short, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        Dim DRShort As Short
        Dim Tempstruct As clsSpurGearC.Struct_SpurGearOutPuts
        Dim ULimit As Double
        Dim LLimit As Double
        On Error GoTo DbErrorHandler
        ' Resetting first means an empty search leaves index 0, never the index from a previous
        ' run.
        retFromSelectBestSet = 0

        ' cBetaLoop is the upper contact-ratio bound for TG 1 and doubles as a retry marker. It
        ' starts at 2 and is widened at most once.
        Dim cBetaLoop As Double = 2
ExtendRange_CR:
        If inputs.TG = 1 Then
            ' ULimit is the lower bound and LLimit the upper one in the test below. TG 1 accepts
            ' 1.2 to 2 on the first pass, and TG 2 accepts 1.2 to 3.0.
            ULimit = 1.2
            LLimit = cBetaLoop

        ElseIf inputs.TG = 2 Then
            ULimit = 1.2
            LLimit = 3.0#
        End If

        For DRShort = 1 To SS_cnt
            SS_1(DRShort).SS_flag = False
            If SS_1(DRShort).SS_TCor > -1 And SS_1(DRShort).SS_TCor <= 1 Then
                If SS_1(DRShort).SS_CR >= ULimit And SS_1(DRShort).SS_CR <= LLimit Then
                    SS_1(DRShort).SS_flag = True
                    ' T is added to and not reset in this function, so counting starts from
                    ' whatever the shared field holds.
                    T = 1 + T
                End If
            End If
        Next
        ' If the first pass finds nothing, the bound widens to 2.5 when Beta is 0 or to 1000
        ' otherwise, and the scan repeats. Only the TG 1 bound changes. A second empty pass
        ' returns with the index still 0.
        If T = 0 Then
            If cBetaLoop <> 2 Then
                Exit Function
            End If
            If Beta = 0 Then
                cBetaLoop = 2.5
            ElseIf Beta <> 0 Then
                cBetaLoop = 1000
            End If
            GoTo ExtendRange_CR
        End If
        '**************************************************************
        'Get the nearest set and assign its value to the main
        If (T <> 0) Then

            ' CG 1, 2 and 4 match against the entered centre distance, and CG 3 against the shared
            ' computed a.
            If inputs.CG = 1 Or inputs.CG = 2 Or inputs.CG = 4 Then
                a_given = inputs.cboCentDist

                retFromSelectBestSet = CShort(Find_N(a_given, 1, inputs))
            ElseIf (inputs.CG = 3) Then
                a_given = a
                retFromSelectBestSet = CShort(Find_N(a_given, 1, inputs))
            End If
        End If
        SelectBestSet = Tempstruct
DbErrorHandler:
    End Function

#End Region

#Region "Contact Strength Factors"
#End Region

#Region " Zone Factor Calculation - ZH"
    ''' <summary>
    ''' Zone factor ZH = sqrt(2*cos(beta_b)*cos(alpha_wt) / (cos^2(alpha_t)*sin(alpha_wt))). For a
    ''' spur pair with alpha_t = alpha_wt = 20, 1.8794 over 0.8830*0.3420 = 0.3020 gives 6.223, so
    ''' ZH = 2.495. Standards outside 1 to 4 leave ZH unchanged.
    ''' </summary>
    Private Sub Cal_ZoneFactor_ZH(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        On Error GoTo DbErrorHandler
        Dim ZH_n As Double
        Dim ZH_d As Double
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            ZH_n = 2 * Math.Cos(Beta_B * PI / 180) * Math.Cos(Alpha_wt * PI / 180)
            ZH_d = (Math.Cos(Alpha_t * PI / 180)) ^ 2 * Math.Sin(Alpha_wt * PI / 180)
            ZH = (ZH_n / ZH_d) ^ 0.5
        End If
DbErrorHandler:
    End Sub
#End Region

#Region " Elasticity Factor Calculation - ZE"
    ''' <summary>
    ''' Elasticity factor ZE = sqrt(1 / (pi*((1-mu1^2)/E1 + (1-mu2^2)/E2))), with Poisson's ratio
    ''' fixed at 0.3 for both members. Two steels at E = 206000 MPa give 2*0.91/206000 = 8.835e-6,
    ''' times pi = 2.776e-5, so ZE = sqrt(36028) = 189.8.
    ''' </summary>
    Private Sub Cal_ElasticityFactor_ZE(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        Dim E1 As Double
        Dim E2 As Double
        Dim ZE_n As Double
        Dim ZE_d As Double
        On Error GoTo DbErrorHandler
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            E1 = inputs.txtModElasticityP
            E2 = inputs.txtModElasticityG
            Mu1 = 0.3
            Mu2 = 0.3
            ZE_n = 1
            ZE_d = PI * ((1 - (Mu1) ^ 2) / E1 + ((1 - (Mu2) ^ 2) / E2))
            ZE = (ZE_n / ZE_d) ^ 0.5
        End If

DbErrorHandler:

    End Sub
#End Region

#Region "Helix Angle Factor Calculation - Zbeta"
    ''' <summary>
    ''' Helix angle factor sqrt(cos(beta)) from the shared Beta: 1 for spur gears and 0.9828 at 15
    ''' degrees. Unlike its neighbours it has no standard check and no error trap.
    ''' </summary>
    Private Sub Cal_HelixAngle_Zbeta()
        Z_beta = Math.Cos(Beta * PI / 180) ^ 0.5
    End Sub
#End Region

#Region "Contact Ratio Factor Calculation - Z_sigma(SBeta,SAlpha)"
    ''' <summary>
    ''' Computes the transverse contact ratio SAlpha, the overlap ratio SBeta and then Z_sigma.
    ''' SAlpha is the contact length over the transverse base pitch pi*mt*cos(alpha_t). For TG 1
    ''' that length is half the sum of sqrt(Da^2 - Db^2) for both members minus a*sin(alpha_wt). For
    ''' TG 2 it is the absolute value of half their difference minus the same term. SAlpha stays
    ''' shared because ISO_ContactStress reads it right after this call.
    ''' </summary>
    Private Function Cal_ConRatioFactor_Zsigma(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        Dim tempStruct As clsSpurGearC.Struct_SpurGearOutPuts
        Dim TA_1 As Double
        Dim TA_2 As Double
        Dim TA_3 As Double
        Dim TA_n As Double
        On Error GoTo DbErrorHandler
        '    '  Contact ratio in the plane of transverse section (SAlpha_n)
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            Dim d As Double
            d = mt * PI * Math.Cos(Alpha_t * PI / 180)

            If inputs.TG = 1 Then
                TA_1 = ((Da1) ^ 2 - (Db1) ^ 2) ^ 0.5
                TA_2 = ((Da2) ^ 2 - (Db2) ^ 2) ^ 0.5
            ElseIf inputs.TG = 2 Then
                TA_1 = ((Da1) ^ 2 - (Db1) ^ 2) ^ 0.5
                ' The larger diameter goes first so the square root never sees a negative number.
                If Db2 > Da2 Then
                    TA_2 = ((Db2) ^ 2 - (Da2) ^ 2) ^ 0.5
                Else
                    TA_2 = ((Da2) ^ 2 - (Db2) ^ 2) ^ 0.5
                End If
            End If
            Dim TA As Double
            TA = a * Math.Sin(Alpha_wt * PI / 180)
            If inputs.TG = 1 Then
                TA_n = (TA_1 + TA_2) / 2 - TA
            ElseIf inputs.TG = 2 Then
                TA_3 = (TA_1 - TA_2) / 2 - TA
                TA_n = Math.Abs(TA_3)
            End If
            SAlpha = TA_n / d
            ' Overlap ratio b1*sin(beta)/(pi*mn): b1 = 20, beta = 15 and mn = 2 give 5.176/6.283 =
            ' 0.824.
            SBeta = (b1 * Math.Sin(Beta * PI / 180)) / (PI * mn)
            If Beta = 0 Then    'Spur Gear
                ' Spur case: sqrt((4 - SAlpha)/3), so SAlpha = 1.6 gives sqrt(0.8) = 0.894. Above
                ' 4 the factor is held at 1 so the root stays real. A negative Beta matches
                ' neither branch and Z_sigma keeps its old value.
                If SAlpha <= 4 Then
                    Z_sigma = (((4 - SAlpha) / 3)) ^ 0.5
                Else
                    Z_sigma = 1
                End If
            ElseIf Beta > 0 Then    'Helical Gear
                If SBeta < 1 Then
                    ' With overlap below 1 both ratios are blended: SAlpha = 1.6 and SBeta = 0.824
                    ' give sqrt(2.4*0.176/3 + 0.515) = sqrt(0.6558) = 0.810.
                    Z_sigma = (((4.0# - SAlpha) * (1.0# - SBeta)) / 3.0# + (SBeta / SAlpha)) ^ 0.5
                ElseIf SBeta >= 1 Then
                    Z_sigma = (1 / SAlpha) ^ 0.5
                End If
            End If

        End If
        Cal_ConRatioFactor_Zsigma = tempStruct
        Exit Function
DbErrorHandler:
    End Function
#End Region

#Region "Lubricant Factor Calculation - ZL"
    ''' <summary>
    ''' Lubricant factor: CZL is read from each member's contact fatigue limit. It is 0.83 below 850
    ''' MPa, 0.91 above 1200 and linear in between. The line meets both ends, since 850/4374 +
    ''' 0.6357 = 0.83 and 1200/4374 + 0.6357 = 0.91. In SC2 mode 2 CZL is 1, which makes Zlub
    ''' exactly 1.
    ''' </summary>
    Private Sub Cal_LubricantFactor_ZL(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        On Error GoTo DbErrorHandler
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            If inputs.SC2 = 1 Then

                '      ###Pinion###
                If Sigma_Hlim1 < 850 Then
                    Czl1 = 0.83
                ElseIf Sigma_Hlim1 >= 850 And Sigma_Hlim1 <= 1200 Then
                    Czl1 = (Sigma_Hlim1 / 4374) + 0.6357
                ElseIf Sigma_Hlim1 > 1200 Then
                    Czl1 = 0.91
                End If


                '      ###Gear###
                If Sigma_Hlim2 < 850 Then
                    Czl2 = 0.83
                ElseIf Sigma_Hlim2 >= 850 And Sigma_Hlim2 <= 1200 Then
                    Czl2 = (Sigma_Hlim2 / 4374) + 0.6357
                ElseIf Sigma_Hlim2 > 1200 Then
                    Czl2 = 0.91
                End If

            ElseIf inputs.SC2 = 2 Then

                Czl1 = 1
                Czl2 = 1
            End If
            v50 = 30
            ' With v50 = 30 the divisor is (1.2 + 80 / 30)^2 = 14.95. So Czl1 = 0.83 gives 0.83 +
            ' 0.68 / 14.95 = 0.875.
            Zlub1 = Czl1 + ((4 * (1 - Czl1)) / (1.2 + (80 / v50)) ^ 2)
            Zlub2 = Czl2 + ((4 * (1 - Czl2)) / (1.2 + (80 / v50)) ^ 2)
        End If
DbErrorHandler:
    End Sub

#End Region

#Region "Velocity Factor Calculation - Zv"
    ''' <summary>
    ''' Velocity factor: CZL is rebuilt by the lubricant rules, so this does not depend on that
    ''' call. CZV = CZL + 0.02 and ZV = CZV + 2*(1-CZV)/sqrt(0.8 + 32/v), using the shared
    ''' pitch-line speed v, which must already be set. With CZL = 0.83 and v = 4.712, 32/4.712 + 0.8
    ''' = 7.591 with root 2.755, so ZV = 0.85 + 0.30/2.755 = 0.959.
    ''' </summary>
    Private Sub Cal_VelocityFactor_ZV(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        On Error GoTo DbErrorHandler
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            If inputs.SC2 = 1 Then


                '      ###Pinion###
                If Sigma_Hlim1 < 850 Then
                    Czl1 = 0.83
                ElseIf Sigma_Hlim1 >= 850 And Sigma_Hlim1 <= 1200 Then
                    Czl1 = (Sigma_Hlim1 / 4374) + 0.6357
                ElseIf Sigma_Hlim1 > 1200 Then
                    Czl1 = 0.91
                End If


                '      ###Gear###
                If Sigma_Hlim2 < 850 Then
                    Czl2 = 0.83
                ElseIf Sigma_Hlim2 >= 850 And Sigma_Hlim2 <= 1200 Then
                    Czl2 = (Sigma_Hlim2 / 4374) + 0.6357
                ElseIf Sigma_Hlim2 > 1200 Then
                    Czl2 = 0.91
                End If

            ElseIf inputs.SC2 = 2 Then

                Czl1 = 1
                Czl2 = 1
            End If
            Czv1 = Czl1 + 0.02
            Czv2 = Czl2 + 0.02
            zv1 = Czv1 + (2 * (1 - Czv1)) / (0.8 + (32 / v)) ^ 0.5
            zv2 = Czv2 + (2 * (1 - Czv2)) / (0.8 + (32 / v)) ^ 0.5
        End If
DbErrorHandler:
    End Sub
#End Region

#Region "Hardening Factor Calculation - ZW"
    ''' <summary>
    ''' Work hardening factor with Brinell hardness fixed at 500 for both members. Standards 2 to 4
    ''' fall linearly from 1.2 at 130 HB to 1 at 470 HB; 300 HB would give 1.2 - 170/1700 = 1.1, and
    ''' 500 HB gives 1.
    ''' </summary>
    Private Sub Cal_HardeningFactor_ZW(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        Dim Hcon As Double
        On Error GoTo DbErrorHandler
        If inputs.stdChoosen = 1 Then
            HB1 = 500
            HB2 = 500
            Hcon = HB1 / HB2
            Dim Fhc As Double
            ' A ratio below 1.2 gives Fhc = 0. A ratio of exactly 1.2 matches no branch and keeps
            ' the local's initial 0.
            If Hcon < 1.2 Then
                Fhc = 0.0#
            ElseIf Hcon > 1.2 And Hcon <= 1.7 Then
                Fhc = 0.00898 * Hcon - 0.00829
            ElseIf Hcon > 1.7 Then
                Fhc = 0.00698
            End If
            ' Fhc scales with (U - 1), so a 1:1 pair gets no hardening gain whatever the hardness
            ' ratio.
            ZW1 = 1 + Fhc * (U - 1)
            ZW2 = ZW1
        ElseIf inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            HB1 = 500
            HB2 = 500
            '      For Pinion
            If HB1 < 130 Then
                ZW1 = 1.2
            ElseIf HB1 > 130 And HB1 < 470 Then
                ZW1 = 1.2 - ((HB1 - 130) / 1700)
            ElseIf HB1 > 470 Then
                ZW1 = 1
            End If


            '      For Gear
            If HB2 < 130 Then
                ZW2 = 1.2
            ElseIf HB2 > 130 And HB2 < 470 Then
                ZW2 = 1.2 - ((HB2 - 130) / 1700)
            ElseIf HB2 > 470 Then
                ZW2 = 1
            End If
        End If
DbErrorHandler:
    End Sub
#End Region


#Region "Sub ISO_ContactStress(inputs)"
    'To calculate Contact Stress - ISO Standard
    Private Sub ISO_ContactStress(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        ' Builds the pitting factors in a fixed order. It then either checks the pair (SC2 = 1) or
        ' back-solves the fatigue limits the pair would need (SC2 = 2).
        On Error GoTo DbErrorHandler
        KA = inputs.txtApplFact

        Cal_LubricantFactor_ZL(inputs)
        Cal_LifeFactor_ZNT(inputs)
        Cal_ConRatioFactor_Zsigma(inputs)
        ' Needs SAlpha from Cal_ConRatioFactor_Zsigma, so that call must stay before this line.
        ' Dividing by cos^2(beta_b) gives the ratio on the normal section, which equals SAlpha for
        ' spur gears.
        SAlpha_n = SAlpha / (Math.Cos(Beta_B * PI / 180)) ^ 2
        C_Gama = Cal_C_Gama(inputs)
        Cal_DynamicFactor_KV(inputs)
        Cal_VelocityFactor_ZV(inputs)
        Cal_FaceLoadFactor_KHbeta(inputs)
        Cal_ElasticityFactor_ZE(inputs)
        Cal_FaceLoadFactor_KHalpha(inputs)

        Cal_ZoneFactor_ZH(inputs)
        Cal_HelixAngle_Zbeta()
        Cal_HardeningFactor_ZW(inputs)
        ZS1 = inputs.ZS1
        ZS2 = inputs.ZS2
        ZR1 = inputs.YR1
        ZR2 = inputs.YR1
        ' Standard 1 overrides the life factor from Cal_LifeFactor_ZNT with 0.83 and sets the two
        ' reference factors to 1.
        If inputs.stdChoosen = 1 Then
            Y_theta = 1 'Reference
            Y_Z = 1 'Reference
            K_o = KA
            K_s1 = inputs.ZS1
            K_s2 = inputs.ZS2
            ' Geometry factor sin(alpha_n)*cos(alpha_n)/2 * U/(U+1): alpha_n = 20 and U = 3 give
            ' 0.1607*0.75 = 0.1205.
            Z_Geo = (Math.Sin(Alpha_n * PI / 180) * Math.Cos(Alpha_n * PI / 180)) / 2 * (U / (U + 1))
            ZNT1 = 0.83
            ZNT2 = 0.83

        End If


        'Contact Stress Calcualtion starts here following the ISo standard

        'Calculation of Calculated Contact Stress for Pinion and Gear depends on Standard
        If inputs.stdChoosen = 1 Then

            ''Pinion
            If inputs.SC2 = 1 Then
                sigma_HP1 = ZE * (Ft_pin * K_o * KV * K_s1 * KH_beta * ZR1 / (d_w1 * b1 * Z_Geo)) ^ 0.5
                ' Safety is the fatigue limit over the calculated stress, corrected by the life
                ' and hardening factors.
                FS_PinPit = (Sigma_Hlim1 / sigma_HP1) * (ZNT1 * ZW1 / (Y_theta * Y_Z))

                ''Gear

                sigma_HP2 = ZE * (Ft_pin * K_o * KV * K_s2 * KH_beta * ZR2 / (d_w1 * b2 * Z_Geo)) ^ 0.5
                FS_gearPit = (Sigma_Hlim2 / sigma_HP2) * (ZNT2 * ZW2 / (Y_theta * Y_Z))

                ' The pair passes only if both members reach 1. Each failing member appends its
                ' code to the shared FailureString with "##" as separator: 8 for the pinion, 9 for
                ' the gear. This routine never clears FailureString.
                If FS_PinPit >= 1 And FS_gearPit >= 1 Then
                    Flag_Pitting = 1
                Else
                    Flag_Pitting = 0
                    If (FS_PinPit < 1) Then
                        FailureNumber = 8
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If

                    If (FS_gearPit < 1) Then
                        FailureNumber = 9
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                End If
            ElseIf inputs.SC2 = 2 Then
                ' Design mode: fixed targets of 1.4 for the pinion and 1.5 for the gear back-solve
                ' the needed limits, with a further division by 0.6. The results overwrite
                ' Sigma_Hlim1 and Sigma_Hlim2, and Flag_Pitting is not set in this branch.
                FS_PinPit = 1.4
                FS_gearPit = 1.5
                sigma_HP1 = ZE * (Ft_pin * K_o * KV * K_s1 * KH_beta * ZR1 / (d_w1 * b1 * Z_Geo)) ^ 0.5

                Sigma_Hlim1 = ((FS_PinPit * sigma_HP1 * (Y_theta * Y_Z)) / (ZNT1 * ZW1)) / 0.6

                sigma_HP2 = ZE * (Ft_pin * K_o * KV * K_s2 * KH_beta * ZR2 / (d_w1 * b2 * Z_Geo)) ^ 0.5
                Sigma_Hlim2 = ((FS_gearPit * sigma_HP2 * (Y_theta * Y_Z)) / (ZNT2 * ZW2)) / 0.6
            End If


        ElseIf inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then


            ''Pinion
            If inputs.SC2 = 1 Then
                ' Nominal stress is ZH*ZE*Z_sigma*Z_beta times sqrt(Ft*(U+1)/(b*d*U)). It is then
                ' raised by the square root of the product of the four load factors.
                Sigma_HO1 = (ZH * ZE * Z_sigma * Z_beta) * ((Ft_pin * (U + 1)) / (b1 * Dr1 * U)) ^ 0.5

                Sigma_H1 = Sigma_HO1 * ((KA * KV * KH_beta * KH_alpha) ^ 0.5)

                sigma_HP1 = Sigma_Hlim1 * ZNT1 * Zlub1 * ZR1 * ZS1 * zv1 * ZW1

                ' Safety is permissible over calculated stress, so 1200 MPa permissible against
                ' 1000 MPa calculated gives 1.2, a pass.
                FS_PinPit = sigma_HP1 / Sigma_H1

                ''Gear
                Sigma_HO2 = (ZH * ZE * Z_sigma * Z_beta) * ((Ft_pin * (U + 1)) / (b2 * d1 * U)) ^ 0.5

                Sigma_H2 = Sigma_HO2 * ((KA * KV * KH_beta * KH_alpha) ^ 0.5)

                sigma_HP2 = Sigma_Hlim2 * ZNT2 * Zlub2 * ZR2 * ZS2 * zv2 * ZW2

                FS_gearPit = sigma_HP2 / Sigma_H2

                If FS_PinPit >= 1 And FS_gearPit >= 1 Then
                    Flag_Pitting = 1
                Else
                    Flag_Pitting = 0
                    If (FS_PinPit < 1) Then
                        FailureNumber = 8
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If

                    If (FS_gearPit < 1) Then
                        FailureNumber = 9
                        FailureString = FailureString & CStr(FailureNumber) & "##"
                    End If
                End If
            ElseIf inputs.SC2 = 2 Then
                FS_PinPit = 1.4
                FS_gearPit = 1.5
                Sigma_HO1 = (ZH * ZE * Z_sigma * Z_beta) * ((Ft_pin * (U + 1)) / (b1 * Dr1 * U)) ^ 0.5

                Sigma_H1 = Sigma_HO1 * ((KA * KV * KH_beta * KH_alpha) ^ 0.5)

                ' The required permissible stress is the target safety times the calculated
                ' stress. Dividing by the factor product and by 0.6 gives the needed limit: 1000
                ' MPa at 1.4 gives 1400, and with all factors 1 the limit becomes 1400/0.6 = 2333
                ' MPa.
                sigma_HP1 = FS_PinPit * Sigma_H1

                Sigma_Hlim1 = (sigma_HP1 / (ZNT1 * Zlub1 * ZR1 * ZS1 * zv1 * ZW1)) / 0.6

                Sigma_HO2 = (ZH * ZE * Z_sigma * Z_beta) * ((Ft_pin * (U + 1)) / (b2 * d1 * U)) ^ 0.5

                Sigma_H2 = Sigma_HO2 * ((KA * KV * KH_beta * KH_alpha) ^ 0.5)

                sigma_HP2 = FS_gearPit * Sigma_H2

                Sigma_Hlim2 = (sigma_HP2 / (ZNT2 * Zlub2 * ZR2 * ZS2 * zv2 * ZW2)) / 0.6

            End If
        End If
DbErrorHandler:
    End Sub

#End Region

#Region " Helper Subroutines "

#End Region

End Module
