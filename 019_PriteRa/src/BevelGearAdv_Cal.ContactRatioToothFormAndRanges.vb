' Computes the geometry of a bevel gear pair through fields of the module rather than through
' arguments or return values. Cal_ContactRatio turns pitch angles, cone distances and diameters
' into profile shift, heights, virtual diameters and contact ratios. Cal_FormFactor_YFa then reads
' the shifts and virtual data from those fields, so it must be called after Cal_ContactRatio, with
' the other fields it reads already set. Cal_SizeFactor_Zx and the three range functions map a
' single dimension to a factor or class number. prepGetInvoluteCurve_BevelGear tabulates flank
' points into Arr_AlphaInvolute.
Partial Module BevelGearAdv_Cal


    ''' <summary>
    ''' Writes base spiral angle, tip and root cone angles, virtual gear data, shift, heights,
    ''' contact ratios, tooth thickness and chordal height into module fields. The declared Object
    ''' result is never assigned, so callers get Nothing and must read the fields. From the argument
    ''' it reads only Stdchoosen, DC and UnitCorrection. A Stdchoosen outside 1 to 4 skips both
    ''' formula blocks but still runs the failure check and the thickness steps on whatever the
    ''' fields hold.
    ''' </summary>
    Private Function Cal_ContactRatio(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As Object

        Dim RootTerm As Double
        Dim RootTerm_Rb As Double

        ' A runtime error jumps to the closing label, leaving fields set so far updated and later
        ' ones unchanged. Dividing a Double by zero or taking the root of a negative gives
        ' Infinity or NaN rather than raising, so those results pass through without reaching the
        ' handler.
        On Error GoTo ErrorHandler

        If Beta_m <> 0 Then
            ' RootTerm is cos Alpha_n·sqrt(cos²Beta_m + tan²Alpha_n), and the Atan form below is
            ' arccos of it in degrees. Example: Alpha_n = 20 and Beta_m = 35 give
            ' 0.9397·sqrt(0.6710 + 0.1325) ≈ 0.842, so Beta_mb ≈ 32.6.
            RootTerm = (Math.Cos(Alpha_n * (Math.PI / 180))) * ((Math.Cos(Beta_m * (Math.PI / 180)) ^ 2 + Math.Tan(Alpha_n * (Math.PI / 180)) ^ 2) ^ 0.5)
            ' Pinning the root term at 1 keeps the division finite when RootTerm reaches or passes
            ' 1; the angle is then 90 degrees plus atan(−RootTerm).
            If RootTerm >= 1 Then
                RootTerm_Rb = 1
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
            End If
            Beta_mb = (Math.Atan(-RootTerm / RootTerm_Rb) + 2 * Math.Atan(1)) * (180 / Math.PI)
        Else
            ' A zero mean spiral angle sets the base spiral angle to zero directly, without
            ' evaluating the root.
            Beta_mb = 0
        End If

        If inputs.Stdchoosen = 1 Then
            'Equations (6-69) .. (6-84) , (6-64)
            'Please do not change the order of equations. To calculate values,you need an eqauion whichever will involve values solved in another equation
            'e.g. you can only calculate Delta_a1  if you have the value d_a1 which you have calculated in previous equation.
            'Because of this eventhough all referenced equations are bundled in one place but we have to consider the above fact.
            'Please do not change the order, if you change make sure that it has no dependency on later equations.

            RootTerm = (d_a1 / 2) / R_e1
            If RootTerm >= 1 Then
                RootTerm_Rb = 1
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
            End If

            ' atan(x / sqrt(1 − x²)) is arcsin x, so Delta_a1 is the arcsine of tip radius over
            ' outer cone distance. d_a1 and d_a2 are read as they stand on entry, and this branch
            ' reassigns them further down, so a later call works from the newer diameters. A ratio
            ' of 1 or more pins the denominator at 1 and gives atan of the ratio.
            Delta_a1 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)

            RootTerm = (d_a2 / 2) / R_e2
            ' For the second member a ratio of 1 or more is inverted and passed through arccos.
            ' For example, 1.25 becomes 0.8 and gives Delta_a2 ≈ 36.87, while exactly 1 gives 0
            ' through an infinite quotient.
            If RootTerm >= 1 Then
                RootTerm = R_e2 / (d_a2 / 2)
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
                Delta_a2 = (Math.Atan(-RootTerm / RootTerm_Rb) + 2 * Math.Atan(1)) * (180 / Math.PI)
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
                Delta_a2 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)
            End If

            RootTerm = (d_f1 / 2) / R_e1
            If RootTerm >= 1 Then
                RootTerm_Rb = 1
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
            End If
            Delta_f1 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)

            RootTerm = (d_f2 / 2) / R_e2
            If RootTerm >= 1 Then
                RootTerm_Rb = 1
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
            End If
            Delta_f2 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)

            ' Tip angles are the tip cone angle less the pitch cone angle, and root angles the
            ' pitch cone angle less the root cone angle. Branches 2 to 4 feed these into the
            ' mid-face heights.
            Theta_a1 = Delta_a1 - Delta_1
            Theta_a2 = Delta_a2 - Delta_2

            Theta_f1 = Delta_1 - Delta_f1
            Theta_f2 = Delta_2 - Delta_f2


            ' Virtual tooth counts and diameters divide by cos of the pitch angle. Example: Z1 =
            ' 20 and Delta_1 = 30 give ZV_1 ≈ 23.09. a_v is the mean of the two virtual diameters.
            ZV_1 = Z1 / Math.Cos(Delta_1 * (Math.PI / 180))
            d_v1 = d_m1 / Math.Cos(Delta_1 * (Math.PI / 180))
            ZV_2 = Z2 / Math.Cos(Delta_2 * (Math.PI / 180))
            u_v = ZV_2 / ZV_1
            d_v2 = d_m2 / Math.Cos(Delta_2 * (Math.PI / 180))
            a_v = (d_v1 + d_v2) / 2

            ' DC = 1 takes the profile shift from input; otherwise it comes from the virtual tooth
            ' count. Example: ZV_1 = 20 gives (14 − 20) / 17 ≈ −0.353. The gear always gets the
            ' opposite shift, and each member's tooth height stays its h_fo + h_ao, whatever shift.
            If inputs.DC = 1 Then
                x_hm1 = inputs.UnitCorrection
                x_hm2 = -x_hm1
                h_am1 = h_fo1 + x_hm1
                h_am2 = h_fo2 + x_hm2
                h_fm1 = h_ao1 - x_hm1
                h_fm2 = h_ao2 - x_hm2
            Else
                x_hm1 = (14.0# - ZV_1) / 17.0#
                x_hm2 = -x_hm1
                h_am1 = h_fo1 + x_hm1
                h_am2 = h_fo2 + x_hm2
                h_fm1 = h_ao1 - x_hm1
                h_fm2 = h_ao2 - x_hm2
            End If

            ToothHeightP = h_am1 + h_fm1
            ToothHeightG = h_am2 + h_fm2

            ' Tip and root diameters add or subtract the shifted height projected by cos of the
            ' pitch angle. The cone angles at the top of this branch see these values only on a
            ' later call.
            d_a1 = d_e1 + 2 * (h_ao1 + x_hm1) * Math.Cos(Delta_1 * (Math.PI / 180))
            d_a2 = d_e2 + 2 * (h_ao2 + x_hm2) * Math.Cos(Delta_2 * (Math.PI / 180))
            d_f1 = d_e1 - 2 * (h_fo1 + x_hm1) * Math.Cos(Delta_1 * (Math.PI / 180))
            d_f2 = d_e2 - 2 * (h_fo2 + x_hm2) * Math.Cos(Delta_2 * (Math.PI / 180))

            ' Virtual tip, base and root diameters; the base diameters use Alpha_vt, which must
            ' already be set.
            d_va1 = d_v1 + 2 * h_am1
            d_va2 = d_v2 + 2 * h_am2
            d_vb1 = d_v1 * Math.Cos(Alpha_vt * (Math.PI / 180))
            d_vb2 = d_v2 * Math.Cos(Alpha_vt * (Math.PI / 180))
            d_vf1 = d_v1 - 2 * h_fm1
            d_vf2 = d_v2 - 2 * h_fm2

            ' The outer transverse pitch π·M_et is scaled to mid face by R_m/R_e and reduced by
            ' cos Beta_m and cos Alpha_n to a normal base pitch. Dividing by cos Alpha_n again
            ' gives the mid-face normal pitch.
            P_e = PI * M_et
            P_mbn1 = (R_m1 / R_e1) * P_e * Math.Cos(Beta_m * (Math.PI / 180)) * Math.Cos(Alpha_n * (Math.PI / 180))
            P_mn1 = P_mbn1 / Math.Cos(Alpha_n * (Math.PI / 180))

            P_mbn2 = (R_m2 / R_e2) * P_e * Math.Cos(Beta_m * (Math.PI / 180)) * Math.Cos(Alpha_n * (Math.PI / 180))
            P_mn2 = P_mbn2 / Math.Cos(Alpha_n * (Math.PI / 180))

            ' P2 divides the pinion's mid-face normal pitch by the same cos²Beta_m + tan²Alpha_n
            ' sum used for Beta_mb. It is the divisor of S_VAlpha, and the gear's pitches are not
            ' used in it.
            P2 = P_mn1 / (Math.Pow(Math.Cos(Beta_m * (Math.PI / 180)), 2) + Math.Pow(Math.Tan(Alpha_n * (Math.PI / 180)), 2))

            ' Mid-face transverse pitch radius is the outer reference radius over cos Delta,
            ' scaled by R_m/R_e. Dividing by cos²Beta_m gives the normal radius, cos Alpha_n gives
            ' its base radius, and adding the mid-face addendum gives the tip radius.
            R_mpt1 = (d_e1 * R_m1) / (2 * Math.Cos(Delta_1 * (Math.PI / 180)) * R_e1)
            R_mpt2 = (d_e2 * R_m2) / (2 * Math.Cos(Delta_2 * (Math.PI / 180)) * R_e2)

            R_mpn1 = R_mpt1 / Math.Pow(Math.Cos(Beta_m * (Math.PI / 180)), 2)
            R_mpn2 = R_mpt2 / Math.Pow(Math.Cos(Beta_m * (Math.PI / 180)), 2)
            R_mbn1 = R_mpn1 * Math.Cos(Alpha_n * (Math.PI / 180))
            R_mbn2 = R_mpn2 * Math.Cos(Alpha_n * (Math.PI / 180))

            R_mne1 = R_mpn1 + h_am1
            R_mne2 = R_mpn2 + h_am2

            ' Each root is the tangent length from base to tip circle, and it becomes NaN if a tip
            ' radius falls below its base radius. Subtracting R_mpn·sin Alpha_n leaves each
            ' member's share of the path of contact, summed into GAlpha_n.
            RootTerm = (R_mne1 ^ 2 - R_mbn1 ^ 2) ^ 0.5
            RootTerm_Rb = (R_mne2 ^ 2 - R_mbn2 ^ 2) ^ 0.5

            GAlpha_n1 = RootTerm - R_mpn1 * Math.Sin(Alpha_n * (Math.PI / 180))
            GAlpha_n2 = RootTerm_Rb - R_mpn2 * Math.Sin(Alpha_n * (Math.PI / 180))

            GAlpha_n = GAlpha_n1 + GAlpha_n2
            S_VAlpha = GAlpha_n / P2

            ' Kz depends only on b1/R_e1; a ratio of 0.3 gives 0.3·1.7/1.4 ≈ 0.364. S_VBeta takes
            ' Kz·tan Beta_m less a third of its cube, over the outer pitch. With Beta_m = 0 it is
            ' zero and S_VGama equals S_VAlpha.
            Kz = (b1 / R_e1) * ((2 - (b1 / R_e1)) / (2 * (1 - (b1 / R_e1))))
            S_VBeta = (1 / (PI * M_et)) * (Kz * Math.Tan(Beta_m * (Math.PI / 180)) - ((Kz ^ 3) / 3) * (Math.Tan(Beta_m * (Math.PI / 180))) ^ 3)

            S_VGama = (S_VAlpha ^ 2 + S_VBeta ^ 2) ^ 0.5

        ElseIf inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then
            'Equations (6-88) .. (6-109)
            'Please do not change the order of equations. To calculate values,you need an eqauion whichever will involve values solved in another equation
            'e.g. you can only have value b1 if you have calculated it in previous equation.
            'Because of this eventhough all referenced equations are bundled in one place but we have to consider the above fact.
            'Please do not change the order.
            ZV_1 = Z1 / Math.Cos(Delta_1 * (Math.PI / 180))
            ' Virtual counts come first in this branch because the Stdchoosen 3 shift formula
            ' under DC = 2 needs ZV_1.
            ZV_2 = Z2 / Math.Cos(Delta_2 * (Math.PI / 180))
            u_v = ZV_2 / ZV_1
            d_v1 = d_m1 / Math.Cos(Delta_1 * (Math.PI / 180))
            d_v2 = d_m2 / Math.Cos(Delta_2 * (Math.PI / 180))
            a_v = (d_v1 + d_v2) / 2

            ' These cone-angle steps match those of the first branch and likewise read the tip and
            ' root diameters held on entry.
            RootTerm = (d_a1 / 2) / R_e1
            If RootTerm >= 1 Then
                RootTerm_Rb = 1
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
            End If

            Delta_a1 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)

            RootTerm = (d_a2 / 2) / R_e2
            If RootTerm >= 1 Then
                RootTerm = R_e2 / (d_a2 / 2)
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
                Delta_a2 = (Math.Atan(-RootTerm / RootTerm_Rb) + 2 * Math.Atan(1)) * (180 / Math.PI)
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
                Delta_a2 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)
            End If

            RootTerm = (d_f1 / 2) / R_e1
            If RootTerm >= 1 Then
                RootTerm_Rb = 1
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
            End If
            Delta_f1 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)

            RootTerm = (d_f2 / 2) / R_e2
            If RootTerm >= 1 Then
                RootTerm_Rb = 1
            Else
                RootTerm_Rb = (-RootTerm * RootTerm + 1) ^ 0.5
            End If
            Delta_f2 = Math.Atan(RootTerm / RootTerm_Rb) * (180 / Math.PI)

            Theta_a1 = Delta_a1 - Delta_1
            Theta_a2 = Delta_a2 - Delta_2

            Theta_f1 = Delta_1 - Delta_f1
            Theta_f2 = Delta_2 - Delta_f2

            ' DC = 1 takes the shift from input and derives heights as in the first branch. A DC
            ' other than 1 or 2 leaves shift and heights from the previous call.
            If inputs.DC = 1 Then
                x_hm1 = inputs.UnitCorrection
                x_hm2 = -x_hm1
                h_am1 = h_fo1 + x_hm1
                h_am2 = h_fo2 + x_hm2
                h_fm1 = h_ao1 - x_hm1
                h_fm2 = h_ao2 - x_hm2

                ToothHeightP = h_am1 + h_fm1
                ToothHeightG = h_am2 + h_fm2
            ElseIf inputs.DC = 2 Then
                If inputs.Stdchoosen = 3 Then
                    x_hm1 = (14.0# - ZV_1) / 17.0#
                    x_hm2 = -x_hm1
                    h_am1 = h_fo1 + x_hm1
                    h_am2 = h_fo2 + x_hm2
                    h_fm1 = h_ao1 - x_hm1
                    h_fm2 = h_ao2 - x_hm2
                Else
                    ' Outside Stdchoosen 3, DC = 2 derives mid-face heights from the outer
                    ' heights. Each is reduced by half the face width times tan of the tip or root
                    ' angle. The shift is half the addendum difference in mid normal modules:
                    ' h_am1 = 5, h_am2 = 3 and M_mn = 4 give x_hm1 = 0.25 and x_hm2 = −0.25.
                    h_am1 = h_ao1 - (b1 / 2) * Math.Tan(Theta_a1 * (Math.PI / 180))
                    h_am2 = h_ao2 - (b2 / 2) * Math.Tan(Theta_a2 * (Math.PI / 180))
                    h_fm1 = h_fo1 - (b1 / 2) * Math.Tan(Theta_f1 * (Math.PI / 180))
                    h_fm2 = h_fo2 - (b2 / 2) * Math.Tan(Theta_f2 * (Math.PI / 180))
                    x_hm1 = (h_am1 - h_am2) / (2 * M_mn)
                    x_hm2 = (h_am2 - h_am1) / (2 * M_mn)
                End If
            End If

            ' Heights are summed again here so every DC path, including DC = 2, ends with tooth
            ' heights matching its addenda and dedenda.
            ToothHeightP = h_am1 + h_fm1
            ToothHeightG = h_am2 + h_fm2

            d_a1 = d_e1 + 2 * (h_ao1 + x_hm1) * Math.Cos(Delta_1 * (Math.PI / 180))
            d_a2 = d_e2 + 2 * (h_ao2 + x_hm2) * Math.Cos(Delta_2 * (Math.PI / 180))
            d_f1 = d_e1 - 2 * (h_fo1 + x_hm1) * Math.Cos(Delta_1 * (Math.PI / 180))
            d_f2 = d_e2 - 2 * (h_fo2 + x_hm2) * Math.Cos(Delta_2 * (Math.PI / 180))

            d_va1 = d_v1 + 2 * h_am1
            d_va2 = d_v2 + 2 * h_am2

            d_vb1 = d_v1 * Math.Cos(Alpha_vt * (Math.PI / 180))
            d_vb2 = d_v2 * Math.Cos(Alpha_vt * (Math.PI / 180))
            d_vf1 = d_v1 - 2 * h_fm1
            d_vf2 = d_v2 - 2 * h_fm2

            ' The roots work on diameters, so half their sum equals the sum of the radius-based
            ' tangent lengths. Subtracting a_v·sin Alpha_vt gives the transverse path of contact
            ' G_VAlpha.
            RootTerm = (d_va1 ^ 2 - d_vb1 ^ 2) ^ 0.5
            RootTerm_Rb = (d_va2 ^ 2 - d_vb2 ^ 2) ^ 0.5
            G_VAlpha = ((RootTerm) + (RootTerm_Rb)) / 2 - (a_v * Math.Sin(Alpha_vt * (Math.PI / 180)))
            ' Transverse base pitch comes from the mid transverse module; the resulting profile
            ' ratio is then multiplied by cos Beta_m.
            P_et = (M_mt * PI) * Math.Cos(Alpha_vt * (Math.PI / 180))
            S_VAlpha = G_VAlpha / P_et
            S_VAlpha = S_VAlpha * Math.Cos(Beta_m * (Math.PI / 180))

            ' The overlap ratio is b1·sin Beta_m / (π·M_mn). Cont_ratio is a plain sum while
            ' S_VGama is the root of the sum of squares: S_VAlpha 1.4 and S_VBeta 1.2 give 2.6 and
            ' ≈ 1.84.
            S_VBeta = (b1 * Math.Sin(Beta_m * (Math.PI / 180))) / (M_mn * PI)
            Cont_ratio = S_VAlpha + S_VBeta

            S_VGama = (S_VAlpha ^ 2 + S_VBeta ^ 2) ^ 0.5
        End If

        'Check for failure
        If x_hm1 > 0.5 Then
            ' A pinion shift above 0.5 appends code 1 and the separator ## to FailureString. The
            ' string is only appended to here, so earlier codes remain.
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Thickness at the outer module is half the circular pitch plus 2·x·M_et·tan Alpha_n.
        ' Example: M_et = 5, x = 0.3 and Alpha_n = 20 give 7.854 + 1.092 ≈ 8.946, and ChordLen
        ' multiplies that by cos²Alpha_n to ≈ 7.90. The chordal height is half of the virtual
        ' addendum span less ChordLen·tan Alpha_n.
        ToothThk1 = ((PI * M_et) / 2) + (2 * x_hm1 * M_et * Math.Tan(Alpha_n * (Math.PI / 180)))
        ToothThk2 = ((PI * M_et) / 2) + (2 * x_hm2 * M_et * Math.Tan(Alpha_n * (Math.PI / 180)))
        ChordLen1 = ToothThk1 * Math.Cos(Alpha_n * (Math.PI / 180)) ^ 2
        ChordLen2 = ToothThk2 * Math.Cos(Alpha_n * (Math.PI / 180)) ^ 2
        ChordH1 = (d_va1 - d_v1 - ChordLen1 * Math.Tan(Alpha_n * (Math.PI / 180))) / 2
        ChordH2 = (d_va2 - d_v2 - ChordLen2 * Math.Tan(Alpha_n * (Math.PI / 180))) / 2

ErrorHandler:
    End Function


    ''' <summary>
    ''' Maps face width b1 to Z_x: 0.5 up to 12.7, then a line rising to about 1.0 at 114.3, then
    ''' 1.0. The line meets both constants, and b1 = 50 gives 0.6835. The value is also kept in Z_x,
    ''' and a NaN b1 matches no branch and returns the previous Z_x.
    ''' </summary>
    Private Function Cal_SizeFactor_Zx() As Double

        On Error GoTo ErrorHandler
        'equations (6-114) .. (6-116), page no. 6-43
        If b1 <= 12.7 Then
            Z_x = 0.5
        ElseIf b1 > 12.7 And b1 < 114.3 Then
            Z_x = 0.00492 * b1 + 0.4375
        ElseIf b1 >= 114.3 Then
            Z_x = 1.0#
        End If

        Return Z_x
ErrorHandler:

    End Function


    ''' <summary>
    ''' Computes root thickness SFn/M_mn, bending arm hfa/M_mn and form factors YFa1 and YFa2 for
    ''' both members from a fixed tool profile, all in module fields. The Object result is never
    ''' assigned. It reads x_hm1 and x_hm2 from Cal_ContactRatio, plus ZV_n1, ZV_n2, d_a1, d_m1,
    ''' d_vbn2, d_van2 and x_sm1, which must be set beforehand.
    ''' </summary>
    Private Function Cal_FormFactor_YFa(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As Object

        Dim term_a, term_b, term_c, term_d, term_2_e, term_2_a, term_2_b, term_2_c, term_2_d As Double
        Dim term_Rb, term_Rb2 As Double
        Dim d_a1_check, d_a2_check As Double
        Dim Phi1_check() As Double
        Dim Phi2_check() As Double
        Const Alpha_kp = 0

        On Error GoTo ErrorHandler

        ReDim Phi1_check(3)
        ReDim Phi2_check(3)
        ' Tool data are fixed here and overwrite any earlier values: addendum 1.25, tip radius
        ' 0.25, no protuberance and a tool angle equal to Alpha_n, which makes term_b and term_2_b
        ' zero.
        hao1 = 1.25
        hao2 = 1.25
        Alpha_pro1 = Alpha_n
        Alpha_pro2 = Alpha_n
        Rho_ao1 = 0.25
        Rho_ao2 = 0.25
        hk1 = 0
        hk2 = 0

        term_a = hao1 * Math.Tan(Alpha_n * (Math.PI / 180))
        term_b = hk1 * (Math.Tan(Alpha_n * (Math.PI / 180)) - Math.Tan(Alpha_pro1 * (Math.PI / 180)))
        term_c = (1 - Math.Sin(Alpha_n * (Math.PI / 180))) * (Rho_ao1 / Math.Cos(Alpha_pro1 * (Math.PI / 180)))
        ' term_d is a quarter of the normal pitch less the addendum flank offset and the
        ' tip-radius term; it sets v_1 below.
        term_d = (PI * M_mn / 4) - term_a + term_b - term_c

        term_2_a = hao2 * Math.Tan(Alpha_n * (Math.PI / 180))
        term_2_b = hk2 * (Math.Tan(Alpha_n * (Math.PI / 180)) - Math.Tan(Alpha_pro2 * (Math.PI / 180)))
        term_2_c = (1 - Math.Sin(Alpha_n * (Math.PI / 180))) * (Rho_ao2 / Math.Cos(Alpha_pro2 * (Math.PI / 180)))
        term_2_d = (PI * M_mn / 4) - term_2_a + term_2_b - term_2_c

        term_2_e = d_m1 / Math.Cos(Delta_1 * (Math.PI / 180))

        ' term_Rb is ρ/M_mn − hao/M_mn + x; with the fixed tool and M_mn = 4 that is x_hm1 − 0.25.
        term_Rb = Rho_ao1 / M_mn - hao1 / M_mn + x_hm1
        term_Rb2 = Rho_ao2 / M_mn - hao2 / M_mn + x_hm2

        Dim Phi = 60 * (Math.PI / 180)
        Dim v_1 As Double
        Dim v_2 As Double
        ' v_1 and v_2 are in radians, with Phi, the 60-degree tangent angle, subtracted.
        v_1 = 2 * (Math.PI / 2 - term_d / M_mn) / ZV_n1 - Phi
        v_2 = 2 * (Math.PI / 2 - term_2_d / M_mn) / ZV_n2 - Phi

        Phi1 = 30 * (Math.PI / 180)
        Phi2 = 30 * (Math.PI / 180)

        ' Runs four fixed-point passes of Phi = 2·term_Rb/ZV·tan Phi − v, starting from 30
        ' degrees, with no convergence test. SFn and hfa use the fourth pass as it stands.
        For i As Short = 0 To 3

            Phi1 = 2 * term_Rb / ZV_n1 * Math.Tan(Phi1) - v_1
            Phi2 = 2 * term_Rb2 / ZV_n2 * Math.Tan(Phi2) - v_2
            Phi1_check(i) = Phi1
            Phi2_check(i) = Phi2

        Next

        Dim phi1_min As Double = Phi1_check(0)
        For i As Short = 1 To 3
            If phi1_min >= Phi1_check(i) Then
                phi1_min = Phi1_check(i)
            End If
        Next

        ' Root chord thickness over M_mn is ZV·sin(π/3 − Phi1) plus √3 times (term_Rb/cos Phi1 −
        ' ρ/M_mn), using the last iterate Phi1.
        term_a = ZV_n1 * Math.Sin(Phi - Phi1)
        term_b = (3 ^ 0.5) * (term_Rb / Math.Cos(Phi1) - Rho_ao1 / M_mn)
        SFn1_mn = term_a + term_b

        Dim phi2_min As Double = Phi2_check(0)
        For i As Short = 1 To 3
            If phi2_min >= Phi2_check(i) Then
                phi2_min = Phi2_check(i)
            End If
        Next

        term_2_a = ZV_n2 * Math.Sin(Phi - Phi2)
        term_2_b = (3 ^ 0.5) * (term_Rb2 / Math.Cos(Phi2) - Rho_ao2 / M_mn)
        SFn2_mn = term_2_a + term_2_b

        term_a = Math.Cos(Alpha_n * (Math.PI / 180))
        term_b = 1 + (d_a1 - d_m1) / (M_mn * ZV_n1)
        term_c = term_a / term_b
        ' The Atan form is arccos, in degrees, of cos Alpha_n over 1 + (d_a1 − d_m1)/(M_mn·ZV_n1).
        ' A quotient above 1 makes the root negative and the angle NaN.
        Alpha_an1 = (Math.Atan(-term_c / Math.Sqrt(-term_c * term_c + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)

        inv_Alpha_n = (Math.Tan(Alpha_n * Math.PI / 180) - (Alpha_n * PI / 180))
        Dim Alpha_vn1, Alpha_vn2, term_x_sm1_1, term_x_sm1_2 As Double
        Dim inv_Alpha_an1 = (Math.Tan(Alpha_an1 * Math.PI / 180) - (Alpha_an1 * PI / 180))

        term_a = (PI / 2 + ((2 * ((Math.Tan(Alpha_n * Math.PI / 180)) * x_hm1)) + x_sm1)) / ZV_n1
        term_x_sm1_1 = term_a + inv_Alpha_n - inv_Alpha_an1
        Alpha_vn1 = Alpha_an1 - term_x_sm1_1

        term_a = Math.Cos(Phi1)
        term_b = ZV_n1 * ((Math.Cos(Phi1) ^ 2)) - 2 * term_Rb

        ' term_2_b here is ρ/M_mn plus 2·term_Rb² over cos Phi1·(ZV_n1·cos²Phi1 − 2·term_Rb), and
        ' it serves as the fillet term of hfa1_mn.
        term_2_b = Rho_ao1 / M_mn + (2 * (term_Rb ^ 2) / (term_a * term_b))

        term_c = Math.Cos(PI / 2 - Phi1) ' ( == sin(Phi) )

        term_a = Math.Cos(Alpha_n * (Math.PI / 180))
        term_b = Math.Cos(Alpha_vn1 * (Math.PI / 180))
        term_c = term_a / term_b

        term_d = Math.Cos(PI / 3 - Phi1)

        ' The bending arm is half ZV_n1 times the absolute gap between cos Alpha_n/cos Alpha_vn1
        ' and cos(π/3 − Phi1). To that it adds half of the fillet term less term_Rb/cos Phi1.
        hfa1_mn = 1 / 2 * ZV_n1 * Math.Abs(term_c - term_d) + 1 / 2 * (term_2_b - term_Rb / Math.Cos(Phi1))

        term_a = d_vbn2
        term_b = d_van2
        term_c = term_a / term_b
        ' The gear's load angle takes d_vbn2/d_van2 straight from module fields; the same arccos
        ' form and NaN rule apply.
        Alpha_an2 = (Math.Atan(-term_c / Math.Sqrt(-term_c * term_c + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)

        inv_Alpha_n = (Math.Tan(Alpha_n * Math.PI / 180) - (Alpha_n * PI / 180))
        Dim inv_Alpha_an2 = (Math.Tan(Alpha_an2 * Math.PI / 180) - (Alpha_an2 * PI / 180))
        term_a = ((PI / 2) + (2 * (Math.Tan(Alpha_n * (PI / 180))) * x_hm2)) / ZV_n2
        term_x_sm1_2 = term_a + inv_Alpha_n - inv_Alpha_an2
        Alpha_vn2 = Alpha_an2 - term_x_sm1_2

        term_a = Math.Cos(Phi2)
        term_b = ZV_n2 * ((Math.Cos(Phi2) ^ 2)) - 2 * term_Rb2
        term_2_b = Rho_ao2 / M_mn + (2 * (term_Rb2 ^ 2) / (term_a * term_b))

        term_a = Math.Cos(Alpha_n * (Math.PI / 180))
        term_b = Math.Cos(Alpha_vn2 * (Math.PI / 180))
        term_c = term_a / term_b

        term_d = Math.Cos(PI / 3 - Phi2)

        hfa2_mn = 1 / 2 * ZV_n2 * Math.Abs(term_c - term_d) + 1 / 2 * (term_2_b - term_Rb2 / Math.Cos(Phi2))

        hfa2_mn = Math.Abs(hfa2_mn)

        ' YFa = 6·hfa·cos Alpha_an / (SFn²·cos Alpha_n), with lengths over M_mn. Example: hfa 1.0,
        ' SFn 2.0, cos Alpha_an 0.8 and Alpha_n 20 give 4.8 / (4·0.9397) ≈ 1.277.
        term_a = 6 * hfa1_mn * Math.Cos(Alpha_an1 * (Math.PI / 180))
        term_b = ((SFn1_mn) ^ 2) * Math.Cos(Alpha_n * (Math.PI / 180))
        YFa1 = term_a / term_b

        term_a = 6 * hfa2_mn * Math.Cos(Alpha_an2 * (Math.PI / 180))
        term_b = ((SFn2_mn) ^ 2) * Math.Cos(Alpha_n * (Math.PI / 180))
        YFa2 = term_a / term_b

ErrorHandler:

    End Function

    ''' <summary>
    ''' Buckets a reference diameter into classes 1 to 12, each upper limit inclusive: 20 gives 1,
    ''' 20.01 gives 2 and 100 gives 3. The class is kept in RefDiaRange, so a diameter below 5 or
    ''' above 10000 returns whatever an earlier call left there.
    ''' </summary>
    Public Function Cal_RefDiaRange(ByVal RefDia As Double) As Double
        If RefDia >= 5 And RefDia <= 20 Then
            RefDiaRange = 1
        ElseIf RefDia > 20 And RefDia <= 50 Then
            RefDiaRange = 2
        ElseIf RefDia > 50 And RefDia <= 125 Then
            RefDiaRange = 3
        ElseIf RefDia > 125 And RefDia <= 280 Then
            RefDiaRange = 4
        ElseIf RefDia > 280 And RefDia <= 560 Then
            RefDiaRange = 5
        ElseIf RefDia > 560 And RefDia <= 1000 Then
            RefDiaRange = 6
        ElseIf RefDia > 1000 And RefDia <= 1600 Then
            RefDiaRange = 7
        ElseIf RefDia > 1600 And RefDia <= 2500 Then
            RefDiaRange = 8
        ElseIf RefDia > 2500 And RefDia <= 4000 Then
            RefDiaRange = 9
        ElseIf RefDia > 4000 And RefDia <= 6000 Then
            RefDiaRange = 10
        ElseIf RefDia > 6000 And RefDia <= 8000 Then
            RefDiaRange = 11
        ElseIf RefDia > 8000 And RefDia <= 10000 Then
            RefDiaRange = 12
        End If

        Return RefDiaRange
    End Function


    ''' <summary>
    ''' Classes 1 to 8 span 0.5 to 70 with inclusive upper limits, so 3.5 gives 2 and 3.6 gives 3.
    ''' Outside that span ModuleRange keeps and returns its earlier value.
    ''' </summary>
    Public Function Cal_ModuleRange(ByVal RefModule As Double) As Double

        If RefModule >= 0.5 And RefModule <= 2 Then
            ModuleRange = 1
        ElseIf RefModule > 2 And RefModule <= 3.5 Then
            ModuleRange = 2
        ElseIf RefModule > 3.5 And RefModule <= 6 Then
            ModuleRange = 3
        ElseIf RefModule > 6 And RefModule <= 10 Then
            ModuleRange = 4
        ElseIf RefModule > 10 And RefModule <= 16 Then
            ModuleRange = 5
        ElseIf RefModule > 16 And RefModule <= 25 Then
            ModuleRange = 6
        ElseIf RefModule > 25 And RefModule <= 40 Then
            ModuleRange = 7
        ElseIf RefModule > 40 And RefModule <= 70 Then
            ModuleRange = 8
        End If

        Return (ModuleRange)

    End Function

    ''' <summary>
    ''' Classes 1 to 9 span 4 to 1000 with inclusive upper limits, so 40 gives 3 and 41 gives 4.
    ''' Widths outside the span return FaceWidthRange unchanged.
    ''' </summary>
    Public Function Cal_FaceWidthRange(ByVal RefFaceWidth As Double) As Double
        If RefFaceWidth >= 4 And RefFaceWidth <= 10 Then
            FaceWidthRange = 1
        ElseIf RefFaceWidth > 10 And RefFaceWidth <= 20 Then
            FaceWidthRange = 2
        ElseIf RefFaceWidth > 20 And RefFaceWidth <= 40 Then
            FaceWidthRange = 3
        ElseIf RefFaceWidth > 40 And RefFaceWidth <= 80 Then
            FaceWidthRange = 4
        ElseIf RefFaceWidth > 80 And RefFaceWidth <= 160 Then
            FaceWidthRange = 5
        ElseIf RefFaceWidth > 160 And RefFaceWidth <= 250 Then
            FaceWidthRange = 6
        ElseIf RefFaceWidth > 250 And RefFaceWidth <= 400 Then
            FaceWidthRange = 7
        ElseIf RefFaceWidth > 400 And RefFaceWidth <= 650 Then
            FaceWidthRange = 8
        ElseIf RefFaceWidth > 650 And RefFaceWidth <= 1000 Then
            FaceWidthRange = 9
        End If
        Return FaceWidthRange
    End Function


    ''' <summary>
    ''' Tabulates six flank points in the virtual plane, from the base circle outward, into
    ''' Arr_AlphaInvolute as x, y pairs negated and divided by 1000. cPressureAngle is used in
    ''' radians while cPitchAngle is in degrees. GearNumber 0 bases the half-thickness term cPitchP
    ''' on this member's own pitch diameter, and any other value uses cPitchDiaP. There is no error
    ''' handler, so a runtime error raises to the caller.
    ''' </summary>
    Private Sub prepGetInvoluteCurve_BevelGear(ByVal cPressureAngle As Double, ByVal cNumberofTeeth As Double, ByVal cOutsideDiameter As Double, ByVal cBaseDiameter As Double, ByVal cPitchDiameter As Double, ByVal cRootDiameter As Double, ByVal GearNumber As Short, ByVal cPitchAngle As Double, ByVal cTanModule As Double, ByVal cPitchDiaP As Double)
        'Initializing variables
        Dim Alpha_ak As Double
        Dim Alpha_stak As Double
        Dim Phi_1 As Double
        Dim DeltaPhi_1 As Double
        Dim Alpha_st As Double

        Dim count As Short

        Dim InvInc As Double
        Dim SizeInv2Arr() As Double
        SizeInv2Arr = New Double(5000) {}

        Dim cTooth2Space As Double
        Dim cOutsideRadius As Double
        Dim cPitchRadius As Double
        Dim cBaseRadius As Double
        Dim cRootRadius As Double
        Dim cModule As Double
        Dim cPitchB As Double
        Dim cPitchP As Double
        Dim DeltaXInvolute As Double
        Dim DeltaYinvolute As Double
        Dim gInvCtrPresent As Double
        Dim cInvCtrPresent As Double
        Dim cInvCtr As Double
        Dim cInvCtr2 As Double
        Dim gInvCtr2 As Double
        Dim cInvPhi As Double
        Dim cInvAlphaK As Double
        Dim cInvCtrP As Double
        Dim aInvIndex As Short
        Dim dInvIndex As Short
        Dim bInvIndex As Short

        ' Each diameter becomes a virtual radius by dividing by cos of the pitch angle and
        ' halving; 100 at 30 degrees gives ≈ 57.74.
        cPitchRadius = cPitchDiameter / Math.Cos(cPitchAngle * (Math.PI / 180)) / 2.0#

        cModule = cTanModule
        cBaseRadius = cBaseDiameter / Math.Cos(cPitchAngle * (Math.PI / 180)) / 2.0#
        cOutsideRadius = cOutsideDiameter / Math.Cos(cPitchAngle * (Math.PI / 180)) / 2.0#
        ' Alpha_ak is the involute of the pressure angle, tan α − α in radians.
        Alpha_ak = Math.Tan(cPressureAngle) - cPressureAngle
        cRootRadius = cRootDiameter / Math.Cos(cPitchAngle * (Math.PI / 180)) / 2.0#
        If GearNumber = 0 Then
            cTooth2Space = cNumberofTeeth / Math.Cos(cPitchAngle * (Math.PI / 180))
            cPitchB = ((Math.PI * (2 * cPitchRadius)) / cTooth2Space)
            cPitchP = 2 * cPitchRadius * Math.Cos(cPressureAngle) * (cPitchB / 2 / (2 * cPitchRadius) + Alpha_ak)
            ' When the root circle lies outside the base circle, the base radius moves to 0.2
            ' modules above the root, so the flank starts above the root.
            If cRootRadius > cBaseRadius Then cBaseRadius = cRootRadius + (0.2 * cModule)
        Else
            cTooth2Space = cNumberofTeeth / Math.Cos(cPitchAngle * (Math.PI / 180))
            cPitchB = ((Math.PI * (2 * cPitchRadius)) / cTooth2Space)
            Dim cPitchRadiusP As Double = cPitchDiaP / Math.Cos(cPitchAngle * (Math.PI / 180)) / 2.0#
            cPitchP = 2 * cPitchRadiusP * Math.Cos(cPressureAngle) * (cPitchB / 2 / (2 * cPitchRadiusP) + Alpha_ak)
            If cRootRadius > cBaseRadius Then cBaseRadius = cRootRadius + (0.2 * cModule)
        End If
        DeltaXInvolute = 5
        ' The clearing loop relies on dInvIndex starting at zero and writes indices 0 to 5000, so
        ' Arr_AlphaInvolute needs at least 5001 elements.
        For aInvIndex = 0 To 5000
            Arr_AlphaInvolute(dInvIndex) = (0)
            SizeInv2Arr(dInvIndex) = 0
            dInvIndex = dInvIndex + 1
        Next
        InvInc = (360 / cTooth2Space)
        DeltaYinvolute = ((cPitchP / 2) / cBaseRadius)
        Alpha_stak = 90 - (Math.Atan(-DeltaYinvolute / Math.Sqrt(-DeltaYinvolute * DeltaYinvolute + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)
        DeltaYinvolute = ((cBaseRadius) / (cOutsideRadius + 0.1))
        ' Alpha_st is the pressure angle at a radius 0.1 past the virtual tip, as arccos of base
        ' over that radius. A fifth of it becomes the angle step, and a fifth of its involute in
        ' degrees the involute step. Both running values are then reset so the points start on the
        ' base circle.
        Alpha_st = (Math.Atan(-DeltaYinvolute / Math.Sqrt(-DeltaYinvolute * DeltaYinvolute + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)
        DeltaPhi_1 = Alpha_st / DeltaXInvolute
        gInvCtrPresent = Math.Tan(Alpha_st * (Math.PI / 180)) - Alpha_st * (Math.PI / 180)
        gInvCtrPresent = gInvCtrPresent * (180 / Math.PI)
        cInvCtrPresent = gInvCtrPresent / DeltaXInvolute
        gInvCtrPresent = 0
        Alpha_st = 0
        count = 0
        dInvIndex = 0
        bInvIndex = 0
        DeltaYinvolute = Math.Cos(Alpha_stak * (Math.PI / 180))
        cInvCtr = (cPitchP / 2)
        DeltaYinvolute = (((cPitchP / 2)) / cBaseRadius)
        ' Alpha_stak is arccos of half cPitchP over the base radius and is subtracted from each
        ' point's angle at the base-circle end.
        Alpha_stak = (Math.Atan(-DeltaYinvolute / Math.Sqrt(-DeltaYinvolute * DeltaYinvolute + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)
        ' Runs for count 0 to 5, six points, filling pairs 0–1 through 10–11. At count 0 the
        ' radius equals the base radius, so cInvCtr2 is 0 and the point is (−cInvAlphaK/2000, 0)
        ' with cInvAlphaK = 2·r_b·(cPitchB/(4·r_pitch) + inv α).
        While count <= DeltaXInvolute
            ' The test reads cOutsideRadius from the previous pass, and on the first pass the
            ' virtual tip radius. At count 1 the involute is therefore not recomputed and the
            ' increment added at the loop end stands; from count 2 it comes from Alpha_st.
            If cOutsideRadius > cBaseRadius Then
                gInvCtrPresent = Math.Tan(Alpha_st * (Math.PI / 180)) - Alpha_st * (Math.PI / 180)
                gInvCtrPresent = gInvCtrPresent * (180 / Math.PI)
            End If
            Phi_1 = cBaseRadius * (((Alpha_st + gInvCtrPresent)) * (Math.PI / 180))
            ' cOutsideRadius is overwritten with the radius of the current flank point: the
            ' hypotenuse of the base radius and the arc Phi_1 unrolled from the base circle.
            cOutsideRadius = System.Math.Pow(Math.Pow((cBaseRadius), 2) + Math.Pow((Phi_1), 2), 0.5)
            gInvCtr2 = Math.Tan(Alpha_st * (Math.PI / 180)) - Alpha_st * (Math.PI / 180)
            If cOutsideRadius > cBaseRadius Then
                ' By the law of cosines, cInvCtr2 is the chord from base-circle point to flank
                ' point, with gInvCtrPresent as their angle at the centre. The inverse form below
                ' then gives the angle at the base-circle end, less Alpha_stak.
                cInvCtr2 = System.Math.Pow(Math.Pow((cBaseRadius), 2) + Math.Pow((cOutsideRadius), 2) - (2 * cBaseRadius * cOutsideRadius * Math.Cos(gInvCtrPresent * (Math.PI / 180))), 0.5)
            Else
                cInvCtr2 = 0
            End If
            If cInvCtr2 <> 0 Then
                DeltaYinvolute = (Math.Pow((cBaseRadius), 2) + Math.Pow((cInvCtr2), 2) - Math.Pow((cOutsideRadius), 2)) / (2 * cBaseRadius * cInvCtr2)
                cInvPhi = (Math.Atan(-DeltaYinvolute / Math.Sqrt(-DeltaYinvolute * DeltaYinvolute + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)
                cInvPhi = cInvPhi - Alpha_stak
            End If
            ' cInvAlphaK is the tooth thickness at this radius from 2r·(s/(2d) + inv α − inv
            ' α_point). Half of it becomes x, and the chord's component at angle 180 − cInvPhi
            ' becomes y.
            cInvAlphaK = (2 * cOutsideRadius * ((((cPitchB / 2) / (2 * cPitchRadius))) + Alpha_ak - gInvCtr2))
            cInvCtrP = (cInvCtr2 * Math.Sin((180 - cInvPhi) * (Math.PI / 180)))
            Arr_AlphaInvolute(dInvIndex) = -((cInvAlphaK / 2) / 1000)
            Arr_AlphaInvolute(dInvIndex + 1) = -cInvCtrP / 1000
            SizeInv2Arr(bInvIndex) = Arr_AlphaInvolute(dInvIndex)
            SizeInv2Arr(bInvIndex + 1) = Arr_AlphaInvolute(dInvIndex + 1)
            gInvCtrPresent = gInvCtrPresent + cInvCtrPresent
            Alpha_st = Alpha_st + DeltaPhi_1
            count = count + 1
            dInvIndex = dInvIndex + 2
            bInvIndex = bInvIndex + 2
        End While
    End Sub

End Module
