' Computes the bending-stress check for a gear pair and several of the factors it uses, writing
' every result into module-level fields shared with the rest of SpurGearAdv_Cal rather than
' returning values. ISO_BendingStress is the driver: it calls the factor routines in a fixed
' order, then combines their fields with the tangential load into stresses and safety factors. The
' stdChoosen input picks between the formula set for 1 and the shared set for 2, 3 and 4. SC2
' picks between checking a design (computed safety factors against a pass flag) and sizing one
' (fixed safety factors, solved back to limit stresses). Two routines read accuracy-grade
' tolerances from SQLite tables through the connection rado.
Imports System.Data.SQLite
Imports SEERCommon.SEERCalculation
Imports SEERCommon.SEERMaterial
Imports PriteRa.clsSpurGearC

Partial Module SpurGearAdv_Cal

    ''' <summary>
    ''' Runs the bending check using fields set earlier: KH_beta and KH_alpha must already be
    ''' computed, because KF_beta is derived from KH_beta and KF_alpha is copied from KH_alpha.
    ''' Ft_pin, KV, KA and the limit stresses must also be set beforehand. Any runtime error jumps
    ''' to L0, so the factors after the failing step keep their previous values.
    ''' </summary>
    Private Sub ISO_BendingStress(inputs As Struct_SpurGearInputs)
        On Error GoTo L0
        Cal_LifeFactor_ZNT(inputs)
        ' The life factors from the contact calculation are reused for bending here; for
        ' stdChoosen 1 they are replaced by a fixed value a few lines below.
        YNT_1 = ZNT1
        YNT_2 = ZNT2
        Cal_FormFactor_YFa(inputs)
        Cal_ContRatioFactro_Ysigma(inputs)
        Cal_HelixAngFactor_Ybeta(inputs)
        Cal_StressCorrFactor_YSa(inputs)
        Cal_FaceLoadFactor_KFbeta(inputs)
        ' The transverse load factor for bending is taken as equal to the contact one, so
        ' Cal_FaceLoadFactor_KHalpha must run before this Sub.
        KF_alpha = KH_alpha
        Cal_NotchSensitivityFactor_Ydelta(inputs)
        YX1 = inputs.YX1
        YX2 = inputs.YX2
        YR = inputs.YR1
        ' For stdChoosen 1 these assignments override the factors computed above, so the second
        ' formula set's YFa, YSa and Ydelta values have no effect on this branch.
        If inputs.stdChoosen = 1 Then
            Y_theta = 1
            Y_Z = 1
            K_o = KA
            K_B = 1
            K_s1 = inputs.YX1
            K_s2 = inputs.YX2
            Y_J = 0.25
            YNT_1 = 0.83
            YNT_2 = 0.83
        End If
        If inputs.stdChoosen = 1 Then
            If inputs.SC2 = 1 Then
                ' Example: with Y_theta = Y_Z = 1 and YNT_1 = 0.83, a limit stress of 300 against
                ' a computed stress of 200 gives FS = 1.5 × 0.83 = 1.245, which passes.
                Sigma_FP1 = Ft_pin * K_o * KV * K_s1 * KF_beta * K_B / (Y_J * b1 * mt)
                FS_Pinbend = Sigma_Flim1 / Sigma_FP1 * (YNT_1 / (Y_theta * Y_Z))
                Sigma_FP2 = Ft_pin * K_o * KV * K_s2 * KF_beta * K_B / (Y_J * b2 * mt)
                FS_Gearbend = Sigma_Flim2 / Sigma_FP2 * (YNT_2 / (Y_theta * Y_Z))
                ' The flag is set to 1 only when both members reach at least 1. Each failing
                ' member appends its own code, 6 or 7 followed by "##", so FailureString can gain
                ' both codes in one call.
                If FS_Pinbend >= 1 And FS_Gearbend >= 1 Then
                    Flag_Bend = 1
                Else
                    Flag_Bend = 0
                    If FS_Pinbend < 1 Then
                        FailureNumber = 6
                        FailureString = FailureString & FailureNumber & "##" 'pinion bending stress is not satisfied
                    End If
                    If FS_Gearbend < 1 Then
                        FailureNumber = 7
                        FailureString = FailureString & FailureNumber & "##" 'gear bending stress is not satisfied
                    End If
                End If
            ElseIf inputs.SC2 = 2 Then
                ' Sizing mode: the safety factors are fixed inputs rather than results, and the
                ' permissible limit stresses are solved backwards from them.
                FS_Pinbend = 1.3
                FS_Gearbend = 1.4
                Sigma_FP1 = Ft_pin * K_o * KV * K_s1 * KF_beta * K_B / (Y_J * b1 * mt)
                ' Inverts the check formula above. For example, FS 1.3 with a stress of 200,
                ' Y_theta = Y_Z = 1 and YNT 0.83 gives 1.3 × 200 / 0.83 / 0.6 ≈ 522.
                Sigma_Flim1 = FS_Pinbend * Sigma_FP1 * (Y_theta * Y_Z) / YNT_1 / 0.6
                Sigma_FP2 = Ft_pin * K_o * KV * K_s2 * KF_beta * K_B / (Y_J * b2 * mt)
                Sigma_Flim2 = FS_Gearbend * Sigma_FP2 * (Y_theta * Y_Z) / YNT_2 / 0.6
            End If
        ElseIf inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            If inputs.SC2 = 1 Then
                ' The nominal tooth-root stress uses the normal module mn, whereas the stdChoosen
                ' 1 branch divides by mt.
                Sigma_FO1 = Ft_pin * YFa1 * YSa1 * Y_sigma * Y_beta / (b1 * mn)
                Sigma_F1 = Sigma_FO1 * KA * KV * KF_beta * KF_alpha
                ' The permissible stress scales the limit stress by life, notch, roughness and
                ' size factors. The safety factor is then permissible over actual, so values below
                ' 1 fail.
                Sigma_FP1 = Sigma_Flim1 * YNT_1 * Ydelta_1 * YR * YX1
                FS_Pinbend = Sigma_FP1 / Sigma_F1
                Sigma_FO2 = Ft_pin * YFa2 * YSa2 * Y_sigma * Y_beta / (b2 * mn)
                Sigma_F2 = Sigma_FO2 * KA * KV * KF_beta * KF_alpha
                Sigma_FP2 = Sigma_Flim2 * YNT_2 * Ydelta_2 * YR * YX2
                FS_Gearbend = Sigma_FP2 / Sigma_F2
                If FS_Pinbend >= 1 And FS_Gearbend >= 1 Then
                    Flag_Bend = 1
                Else
                    Flag_Bend = 0
                    If FS_Pinbend < 1 Then
                        FailureNumber = 6
                        FailureString = FailureString & FailureNumber & "##" 'pinion bending stress is not satisfied
                    End If
                    If FS_Gearbend < 1 Then
                        FailureNumber = 7
                        FailureString = FailureString & FailureNumber & "##" 'gear bending stress is not satisfied
                    End If
                End If
            ElseIf inputs.SC2 = 2 Then
                FS_Pinbend = 1.3
                FS_Gearbend = 1.4
                Sigma_FO1 = Ft_pin * YFa1 * YSa1 * Y_sigma * Y_beta / (b1 * mn)
                Sigma_F1 = Sigma_FO1 * KA * KV * KF_beta * KF_alpha
                ' Sizing mode: the permissible stress is set to the actual stress times the fixed
                ' safety factor, then divided by the same reduction factors to recover the needed
                ' limit stress.
                Sigma_FP1 = Sigma_F1 * FS_Pinbend
                Sigma_Flim1 = Sigma_FP1 / (YNT_1 * Ydelta_1 * YR * YX1) / 0.6
                Sigma_FO2 = Ft_gear * YFa2 * YSa2 * Y_sigma * Y_beta / (b2 * mn)
                Sigma_F2 = Sigma_FO2 * KA * KV * KF_beta * KF_alpha
                Sigma_FP2 = Sigma_F2 * FS_Gearbend
                Sigma_Flim2 = Sigma_FP2 / (YNT_2 * Ydelta_2 * YR * YX2) / 0.6
            End If
        End If
L0:
    End Sub
    ''' <summary>
    ''' Sets KH_beta as a module field; nothing is assigned to the function's return value. For
    ''' stdChoosen 1 it uses an empirical formula based on face width. For 2, 3 and 4 it builds a
    ''' mesh misalignment from deflection and a tabulated tolerance, then converts it with C_Gama.
    ''' That means Cal_C_Gama must run first.
    ''' </summary>
    Private Function Cal_FaceLoadFactor_KHbeta(inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo L0
        Dim a As New SQLiteDataAdapter
        Dim d As New DataSet
        Dim c As New SQLiteCommand
        If inputs.stdChoosen = 1 Then
            Dim Kop As Double = 0.8 'from table 9-4 cylindrical gear
            Dim Fb As Double = a_given 'Face Width
            ' TG 1 divides by U + 1 and TG 2 by U − 1, so U = 1 with TG 2 divides by zero and the
            ' error handler skips the rest.
            If inputs.TG = 1 Then d_w1 = 2 * Fb / (U + 1)
            If inputs.TG = 2 Then d_w1 = 2 * Fb / (U - 1)
            Dim rd1 = b1 / (10 * d_w1)
            ' Example: b1 = 20 and d_w1 = 50 give 0.04, which is raised to the floor of 0.05.
            If rd1 < 0.05 Then rd1 = 0.05
            rd1 = rd1
            Dim FHb As Double 'ratio describing the running-in
            ' Face widths above 1020 match no band, so FHb stays 0.
            If b1 <= 25 Then FHb = rd1 - 0.025
            If b1 > 25 And b1 <= 432 Then FHb = rd1 - 0.0375 + 0.000492 * b1
            If b1 > 432 And b1 <= 1020 Then FHb = rd1 - 0.1109 + 0.000815 * b1 - 0.000000353 * b1 ^ 2
            Dim FMb As Double = 1 'for Mz1=Mz and cylindrical gear
            Dim FA1 As Double = 0.247, FA2 As Double = 0.000657
            Dim FA3 As Double = -0.0000001186
            ' Example for b1 = 20: 0.247 + 0.01314 − 0.0000474 ≈ 0.2601. With FHb = 0.025 from the
            ' floor above, KH_beta = 1 + 0.8 × 0.2851 ≈ 1.228.
            Dim FAb As Double = FA1 + FA2 * b1 + FA3 * b1 ^ 2
            ' The quadratic turns negative only for very wide faces; a non-positive value is
            ' replaced by 1 rather than being allowed to lower KH_beta.
            If FAb <= 0 Then FAb = 1
            Dim VH As Double = 1 ' for gear less than 1000 mm
            KH_beta = 1 + Kop * (FHb * FMb + FAb * VH)
        ElseIf inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            Dim zH1 As Double, zH2 As Double
            If inputs.SC2 = 1 Then
                ' Example: a limit stress of 1500 gives 1 − 320/1500 ≈ 0.787. A limit of 320 or
                ' less makes the result zero or negative, so it falls back to 0.85. The pair then
                ' uses the mean of the two values.
                zH1 = 1 - 320 / Sigma_Hlim1
                zH2 = 1 - 320 / Sigma_Hlim2
                If zH1 <= 0 Then zH1 = 0.85
                If zH2 <= 0 Then zH2 = 0.85
            ElseIf inputs.SC2 = 2 Then
                zH1 = 0.85
                zH2 = 0.85
            End If
            Dim zH As Double = (zH1 + zH2) / 2
            'stiffness expression for assembly
            Dim K_sub_gamma As Double 'stiffness expression for assembly
            ' The bracket on the next line simplifies to 1 + K_sub_gamma, so the misalignment
            ' grows linearly with this stiffness term and with the square of b1/Da1.
            K_sub_gamma = inputs.K_dash * inputs.Brg_span * inputs.Tooth_thk / Da1 ^ 2 * (Da1 / Dr1) ^ 4
            Dim f_sub_gamma_alpha_dash As Double
            f_sub_gamma_alpha_dash = (1 + K_sub_gamma - 3 + 3) * (b1 / Da1) ^ 2
            Dim Cal_f_ma_micro As Double
            Cal_f_ma_micro = 0.012 * f_sub_gamma_alpha_dash
            Dim Wm_tmp As Double
            Wm_tmp = Ft_pin * KA * KV
            Dim del_sub_alpha_dash_ma As Double
            del_sub_alpha_dash_ma = Cal_f_ma_micro * (Wm_tmp / b1)
            'assigned  values affects the gear accuracy
            GearAccuracy = inputs.cboSpecification
            RefDiaRange = Cal_RefDiaRange(d1)
            FaceWidthRange = Cal_FaceWidthRange(b1)
            ' The column comes from the accuracy grade and the row from the diameter and
            ' face-width range indices. If no row matches, FH_beta keeps whatever value it held
            ' before.
            Dim sqlstring As String = "select GA_" & GearAccuracy & " from SpurGearFHB " & "where RefDiaRange=" & RefDiaRange & " and FaceWidthRange=" & FaceWidthRange
            c.Connection = rado
            c.CommandText = sqlstring
            a.SelectCommand = c
            a.Fill(d)
            If d.Tables(0).Rows.Count <> 0 Then
                FH_beta = d.Tables(0).Rows(0).Item(0)
            End If
            Dim del_sub_alpha_dash_ybetalim As Double
            ' The running-in limit is the larger of half the tabulated tolerance and a term
            ' proportional to the load per unit width.
            If (0.5 * FH_beta) > (0.005 * (Wm_tmp / b1)) Then
                del_sub_alpha_dash_ybetalim = (0.5 * FH_beta)
            Else
                del_sub_alpha_dash_ybetalim = 0.005 * (Wm_tmp / b1)
            End If
            Dim Cal_y_beta_bar As Double
            Cal_y_beta_bar = 0.5 * FH_beta
            ' The effective misalignment is raised to that limit when it falls below it, so F_bx
            ' is never smaller than del_sub_alpha_dash_ybetalim.
            F_bx = 1.33 * del_sub_alpha_dash_ma + Cal_y_beta_bar
            If F_bx >= del_sub_alpha_dash_ybetalim Then
                F_bx = F_bx
            Else
                F_bx = del_sub_alpha_dash_ybetalim
            End If
            F_by = F_bx * zH
            Dim C_mf As Double
            ' The two formulas below meet at C_mf = 1: a product F_by·C_Gama·b1/Wm of 2 gives √4 =
            ' 2 and 1 + 1 = 2. A product of 4 gives C_mf = 2 and KH_beta = √8 ≈ 2.83.
            C_mf = b1 * F_by * C_Gama / (2 * Wm_tmp)

            If C_mf >= 1 Then
                KH_beta = (2 * F_by * C_Gama * b1 / Wm_tmp) ^ 0.5
            ElseIf C_mf < 1 Then
                KH_beta = 1 + F_by * C_Gama * b1 / (2 * Wm_tmp)
            End If
        End If
        'For crowning use eq (9-50)
L0:
        ' Reached both on normal completion and after an error, so the command, adapter and
        ' dataset are always disposed.
        If c IsNot Nothing Then c.Dispose()
        If a IsNot Nothing Then a.Dispose()
        If d IsNot Nothing Then d.Dispose()
    End Function
    ''' <summary>
    ''' Sets KV. For stdChoosen 1 it uses an accuracy number derived from the tabulated pitch
    ''' tolerance; for 2, 3 and 4 with SC2 1 it uses the speed ratio to resonance. Besides looking
    ''' up fptP and fptG, the stdChoosen 1 branch sets fpbP and fpbG, which the other branch and
    ''' KH_alpha read. That branch therefore needs fpbP from an earlier run.
    ''' </summary>
    Private Sub Cal_DynamicFactor_KV(inputs As Struct_SpurGearInputs)
        On Error GoTo L0
        Dim cpi As Double = 0.32, cpp As Double = 0.47
        Dim CZ_alpha_p As Double, CZ_alpha_G As Double, CZ_alpha_K As Double, CZ_gamma_alpha As Double, ev_alpha As Double
        ' For contact ratios above 2 the formulas stay close to the constants at the boundary; at
        ' 2 they give about 0.335, 0.218, 0.839 and 0.462. Ratios of 1 or less leave all four
        ' coefficients at 0.
        If Cont_ratio > 1 And Cont_ratio <= 2 Then
            CZ_alpha_p = 0.34
            CZ_alpha_G = 0.23
            CZ_alpha_K = 0.9
            CZ_gamma_alpha = 0.47
        ElseIf Cont_ratio > 2 Then
            CZ_alpha_p = 0.57 / (Cont_ratio - 0.3)
            CZ_alpha_G = 0.096 / (Cont_ratio - 1.56)
            CZ_alpha_K = (0.57 - 0.05 * Cont_ratio) / (Cont_ratio - 1.44)
            CZ_gamma_alpha = 0.12 / (Cont_ratio - 1.74)
        End If
        If Cont_ratio > 1 And Cont_ratio <= 1.5 Then
            ev_alpha = 0.75
        ElseIf Cont_ratio > 1.5 And Cont_ratio <= 2.5 Then
            ' The sine blend is continuous at both ends: a ratio of 1.5 gives 0.75, 2 gives 0.875
            ' and 2.5 gives 1.0.
            ev_alpha = 0.125 * Math.Sin(PI * (Cont_ratio - 2)) + 0.875
        ElseIf Cont_ratio > 2.5 Then
            ev_alpha = 1.0
        End If
        Dim a As New SQLiteDataAdapter
        Dim d As New DataSet
        Dim c As New SQLiteCommand
        If inputs.stdChoosen = 1 Then
            GearAccuracy = inputs.cboSpecification
            RefDiaRange = Cal_RefDiaRange(d1)
            ModuleRange = Cal_ModuleRange(mn)
            Dim sqlstring As String = "select GA_" & GearAccuracy & " from SpurGearFPB " & "where RefDiaRange=" & RefDiaRange & " and ModuleRange=" & ModuleRange
            c.Connection = rado
            c.CommandText = sqlstring
            a.SelectCommand = c
            a.Fill(d)
            If d.Tables(0).Rows.Count <> 0 Then
                fptP = d.Tables(0).Rows(0).Item(0)
            End If
            RefDiaRange = Cal_RefDiaRange(d2)
            ' Fill appends to the existing table, so without this Clear the second lookup would
            ' leave the pinion's row at Rows(0).
            d.Clear()
            sqlstring = "select GA_" & GearAccuracy & " from SpurGearFPB " & "where RefDiaRange=" & RefDiaRange & " and ModuleRange=" & ModuleRange
            c.Connection = rado
            c.CommandText = sqlstring
            a.SelectCommand = c
            a.Fill(d)
            If d.Tables(0).Rows.Count <> 0 Then
                fptG = d.Tables(0).Rows(0).Item(0)
            End If
            fpbP = fptP * Math.Cos(Alpha_n * (Math.PI / 180))
            fpbG = fptG * Math.Cos(Alpha_n * (Math.PI / 180))
            Dim D_ As Double = Da1 - 2 * mn
            Dim tq As Double
            ' Diameters outside 5 to 1000 leave tq at 0, which falls outside 6–12 below and gives
            ' KV = 1.
            If D_ > 5 And D_ <= 400 Then  'calculation based ison Dia -mod and S
                tq = Math.Log(fptP) - Math.Log(0.3 * mn + (0.003 * D_ + 5.2))
                tq = tq / 0.3466
                tq = tq + 5
            ElseIf D_ > 400 And D_ <= 1000 Then
                tq = Math.Log(fptP) - Math.Log(0.3 * mn + 0.12 * D_ ^ 0.5 + 4)
                tq = tq / 0.3466
                tq = tq + 5
            End If
            ' The accuracy number is rounded to a whole grade before the range test.
            tq = regionalObj.FormatNumber(tq, "0")
            Dim Kp As Double
            ' Example: tq = 7 gives ks = 0.25 × 2^0.667 ≈ 0.397, and KV = Kp^−0.397. Because Kp is
            ' below 1, KV is above 1.
            If tq >= 6 And tq <= 12 Then
                Dim ks As Double
                ks = 0.25 * (tq - 5) ^ 0.667
                Kp = (50 + 56 * (1 - ks)) / (50 + 56 * (1 - ks) + (196.85 * v) ^ 0.5)
                KV = (Kp) ^ (-ks)
            Else
                KV = 1
            End If
        ElseIf inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            If inputs.SC2 = 1 Then 'Based on clear Lack
                Dim roe1 As Double = 0.00000785
                ' The mean of the tip and root diameters and a fixed density are used to estimate
                ' a reduced mass. That feeds the resonance speed N_E1, and N_NES is the running
                ' speed divided by it.
                Dim Da_Dr As Double = (Da1 + Dr1) / 2
                Dim V_sigma_gamma As Double = Math.PI / 8 * (Da_Dr / Db1) ^ 2
                Dim m_red_gamma As Double = 1 / roe1 + 1 / (roe1 * U ^ 2)
                Dim m_red_area As Double = V_sigma_gamma * Da_Dr ^ 2 / m_red_gamma
                N_E1 = 30000 / (PI * Z1) * (C_Gama / m_red_area) ^ 0.5
                Dim N_NES As Double = N1 / N_E1
                'curve 1:Modulation is not known
                Dim KV_prime_x1 As Double
                ' The boundary of the lower speed band rises with the load per width, up to 0.85
                ' at 100 and above.
                If Ft_pin * KA / b1 < 100 Then
                    KV_prime_x1 = 0.5 + 0.35 * (Ft_pin * KA / (100 * b1)) ^ 0.5
                Else
                    KV_prime_x1 = 0.85
                End If

                Dim xm As Double, xm1 As Double, xm2 As Double
                ' Run-in values are averaged over pinion and gear, each derived from its own limit
                ' stress.
                xm1 = (1 / 18 * (Sigma_Hlim1 / 97 - 18.45) ^ 2) - 1.5
                xm2 = (1 / 18 * (Sigma_Hlim2 / 97 - 18.45) ^ 2) - 1.5
                xm = 0.5 * (xm1 + xm2)
                'Eq(9-40)
                'pinion
                Cal_RunAllowance_YAlpha(inputs)
                Dim fpb_y_alpha As Double, Fp_F1 As Double, Fp_F2 As Double
                fpb_y_alpha = Y_alpha
                Fp_F1 = (fpbP - fpb_y_alpha) / 1000
                Fp_F2 = (fpbP - fpb_y_alpha) / 1000
                'gamma
                Dim Fa1_cpa As Double, Fa2_Cpa As Double
                Fa1_cpa = C_dash * Fp_F1 / (KA * (Ft_pin / b1))
                Fa2_Cpa = C_dash * Fp_F2 / (KA * (Ft_pin / b1))
                Dim BK_alpha As Double
                ' The run-in reduction applies only to grades of 6 or finer; coarser grades use 1.
                ' A non-positive result is also reset to 1.
                If inputs.cboSpecification <= 6 Then
                    BK_alpha = 1 - C_dash * xm / (KA * (Ft_pin / b1))
                Else
                    BK_alpha = 1
                End If
                If BK_alpha <= 0 Then BK_alpha = 1
                Dim KV_sum As Double
                ' Speed bands: subcritical, main resonance up to 1.15, a transition up to 1.5, and
                ' supercritical above. A ratio exactly equal to 1.15 matches no band and leaves KV
                ' unchanged.
                If N_NES <= KV_prime_x1 Then
                    KV_sum = cpi * (Fa1_cpa) + CZ_alpha_p * (Fa2_Cpa) + CZ_alpha_G * (BK_alpha)
                    KV = N_NES * KV_sum + 1
                ElseIf N_NES > KV_prime_x1 And N_NES < 1.15 Then
                    KV = cpi * (Fa1_cpa) + CZ_alpha_p * (Fa2_Cpa) + CZ_alpha_K * (BK_alpha) + 1
                ElseIf N_NES > 1.15 And N_NES < 1.5 Then
                    Dim HH As Double, HH1 As Double, HH2 As Double
                    HH1 = cpi * (Fa1_cpa) + CZ_alpha_p * (Fa2_Cpa) + CZ_alpha_K * (BK_alpha) + 1
                    HH2 = cpp * (Fa1_cpa) + CZ_gamma_alpha * (Fa2_Cpa) + ev_alpha
                    ' Linear interpolation across the transition band: at N_NES = 1.5 the result
                    ' is HH2, and at 1.15 the factor becomes 0.35/0.35, so the result is HH1.
                    HH = HH2 + (HH1 - HH2) / (0.35) * (1.5 - N_NES)
                    KV = HH
                ElseIf N_NES >= 1.5 Then
                    KV = (cpp * (Fa1_cpa) + CZ_gamma_alpha * (Fa2_Cpa) + ev_alpha)
                End If
            ElseIf inputs.SC2 = 2 Then
                KV = 1
            End If
            ' KV is never allowed below 1 for these standards.
            If KV <= 1 Then KV = 1
        End If
L0:
        If c IsNot Nothing Then c.Dispose()
        If a IsNot Nothing Then a.Dispose()
        If d IsNot Nothing Then d.Dispose()
    End Sub
    ''' <summary>
    ''' Sets C_dash and C_Gama as module fields and returns C_Gama. For stdChoosen 2 and 4 the
    ''' single-pair stiffness comes from a polynomial in virtual tooth counts and profile shifts.
    ''' For 3, and for any load of at least 100 per unit width, it is 14. For other stdChoosen
    ''' values C_dash keeps its previous value.
    ''' </summary>
    Private Function Cal_C_Gama(inputs As Struct_SpurGearInputs) As Double
        On Error GoTo L0
        Dim y1 As Double = 1.25 * mn
        If inputs.stdChoosen = 2 Or inputs.stdChoosen = 4 Then
            Dim a As Double = 0.04723, b As Double = 0.15551, c As Double = 0.25791, d As Double = -0.00635, e As Double = -0.11654
            Dim f As Double = -0.00193, g As Double = -0.24188, h As Double = 0.00529, i As Double = 0.00182
            ZV_P = Z1 / Math.Cos(Beta * (Math.PI / 180)) ^ 3
            ZV_G = Z2 / Math.Cos(Beta * (Math.PI / 180)) ^ 3
            Dim B_ As Double = a + b / ZV_P + c / ZV_G + d * x1 + e * x1 / ZV_P + f * x2 + g * x2 / ZV_G + h * (x1 ^ 2) + i * (x2 ^ 2)
            Dim B_aster As Double = 1 / B_
            Dim i_aster As Double = 0.8
            Dim delf_bet_aster As Double = 1
            ' With y1 fixed at 1.25·mn this term is 0.975 for a 20° pressure angle: (1 − 0.025) ×
            ' (1 − 0).
            Dim delf_y_aster As Double = (1 + 0.5 * (1.2 - y1 / mn)) * (1 - (0.02) * (20 - Alpha_n))
            ' Below 100 per unit width, stiffness is reduced by the fourth root of load/100; at
            ' exactly 100 the factor would be 1.
            If Ft_pin * KA / (b1) < 100 Then
                C_dash = (B_aster) * (i_aster) * (delf_bet_aster) * (delf_y_aster) * Math.Cos(Beta * (Math.PI / 180)) * (Ft_pin * KA / b1 / 100) ^ 0.25
            Else
                C_dash = 14
            End If
        ElseIf inputs.stdChoosen = 3 Then
            C_dash = 14
        End If
        ' Example: C_dash 14 and SAlpha 1.6 give 14 × 1.45 = 20.3.
        C_Gama = C_dash * (0.75 * SAlpha + 0.25)
        Return C_Gama
L0:
    End Function
    ''' <summary>
    ''' Derives KF_beta from KH_beta, so KH_beta must be set first. L_Prime_b is the smaller of each
    ''' member's face width divided by its depth measure. For TG 2 the gear uses its root diameter
    ''' Dr2 instead of the tip diameter.
    ''' </summary>
    Private Sub Cal_FaceLoadFactor_KFbeta(inputs As Struct_SpurGearInputs)
        ' KFbeta is calculated from Khbeta by assuming KHa= KFa
        On Error GoTo L0
        Dim Lb1 As Double, Lb2 As Double
        If inputs.TG = 1 Then
            Lb1 = (Da1 - Db1) / 2
            Lb2 = (Da2 - Db2) / 2
        ElseIf inputs.TG = 2 Then
            Lb1 = (Da1 - Db1) / 2
            Lb2 = (Dr2 - Db2) / 2
        End If

        Dim x As Double
        Dim L_Prime_b As Double
        If (b1 / Lb1) > (b2 / Lb2) Then
            L_Prime_b = (b2 / Lb2)
        Else
            L_Prime_b = (b1 / Lb1)
        End If
        ' Example: L' = 2 gives x = 4/7 ≈ 0.571, and KH_beta 1.5 gives KF_beta ≈ 1.26. The
        ' exponent stays below 1, so KF_beta lies between 1 and KH_beta whenever KH_beta ≥ 1.
        x = L_Prime_b ^ 2 / (1 + L_Prime_b + L_Prime_b ^ 2)
        KF_beta = KH_beta ^ x
L0:
    End Sub
    ''' <summary>
    ''' Sets KH_alpha from the contact ratio and a term that compares meshing stiffness times the
    ''' pitch error less run-in to the load per width. This routine has no error handler, so
    ''' failures propagate to its caller.
    ''' </summary>
    Private Function Cal_FaceLoadFactor_KHalpha(inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        Dim FH As Double = Ft_pin * KA * KV * KH_beta
        Dim Rs As Double = C_Gama * (fpbP - Y_alpha) / (FH / b1)
        'CALCULATION OF KF ALPHA AND KH ALPHA:
        If Cont_ratio <= 2 Then
            ' Example: contact ratio 1.6 with Rs 0.5 gives 0.8 × 1.1 = 0.88, which the floor below
            ' lifts to 1.
            KH_alpha = (Cont_ratio / 2) * (0.9 + 0.4 * Rs)
        ElseIf Cont_ratio > 2 Then
            KH_alpha = 0.9 + 0.4 * ((2 * (Cont_ratio - 1) / Cont_ratio) ^ 0.5) * Rs
        End If
        GSigma = (Cont_ratio ^ 2 + SBeta ^ 2) ^ 0.5
        Dim GSigmaLimit As Double
        GSigmaLimit = (GSigma / (Cont_ratio * Z_sigma ^ 2))
        ' The result is capped at GSigma/(Cont_ratio·Z_sigma²) first and then floored at 1, so the
        ' floor wins if the cap is below 1.
        If KH_alpha > GSigmaLimit Then KH_alpha = GSigmaLimit
        If KH_alpha < 1 Then KH_alpha = 1
    End Function
    ''' <summary>
    ''' Computes the form factors YFa1 and YFa2 from the critical root-section thickness SFn and the
    ''' bending lever arm hfa, both in units of mn. It solves the tangent angle of the root section
    ''' iteratively. It writes SFn1_mn and SFn2_mn, which Cal_StressCorrFactor_YSa reads, so this
    ''' Sub must run first.
    ''' </summary>
    Private Sub Cal_FormFactor_YFa(inputs As Struct_SpurGearInputs)
        On Error GoTo L0
        Dim X As Double, Y As Double, a As Double, h As Double, k As Double, phi(3) As Double, omg(3) As Double, ITA As Double
        Dim cnt As Int16
        Dim phi_max As Double, Par_P As Double
        Dim Par_G As Double
        'PHI1>>REFRER TO PINION AND PH_2>>Mating gear
        hao1 = 1.25 'To be inputed
        hao2 = 1.25 'To be inputed
        ZV_P = Z1 / (Math.Cos(Beta * (Math.PI / 180))) ^ 3
        ZV_G = Z2 / (Math.Cos(Beta * (Math.PI / 180))) ^ 3
        Alpha_pro1 = Alpha_n
        Alpha_pro2 = Alpha_n
        hk1 = 0
        hk2 = 0
        ' The cutter addendum, protuberance and tip radius give the tooth-space parameter. hk is 0
        ' and the protuberance angle equals Alpha_n, so the protuberance term Y is always 0 here.
        X = hao1 * Math.Tan(Alpha_n * (Math.PI / 180))
        Y = hk1 * (Math.Tan(Alpha_n * (Math.PI / 180)) - Math.Tan(Alpha_pro1 * (Math.PI / 180)))
        a = (1 - Math.Sin(Alpha_n * (Math.PI / 180))) * (Rho_ao1 / Math.Cos(Alpha_pro1 * (Math.PI / 180)))
        Par_P = Math.PI / 4 * mn - X + Y - a
        '
        X = hao2 * Math.Tan(Alpha_n * (Math.PI / 180))
        Y = hk2 * (Math.Tan(Alpha_n * (Math.PI / 180)) - Math.Tan(Alpha_pro2 * (Math.PI / 180)))
        a = (1 - Math.Sin(Alpha_n * (Math.PI / 180))) * (Rho_ao2 / Math.Cos(Alpha_pro2 * (Math.PI / 180)))
        Par_G = Math.PI / 4 * mn - X + Y - a
        'Equ which where in function of Phi1 and Phi2
        h = Rho_ao1 / mn - hao1 / mn + x1
        k = Rho_ao2 / mn - hao2 / mn + x2
        a = ((2 / ZV_P) * ((Math.PI / 2) - (Par_P / mn))) - (Math.PI / 3)
        ITA = ((2 / ZV_G) * ((Math.PI / 2) - (Par_G / mn))) - (Math.PI / 3)
        Phi1 = 30 * (Math.PI / 180)
        Phi2 = 30 * (Math.PI / 180)
        ' Fixed-point iteration from 30° (in radians): four passes of Phi = 2h/ZV·tan(Phi) − a.
        ' Only the value after the fourth pass is used below.
        For cnt = 0 To 3
            Phi1 = 2 * h / ZV_P * Math.Tan(Phi1) - a
            Phi2 = 2 * k / ZV_G * Math.Tan(Phi2) - ITA
            phi(cnt) = Phi1
            omg(cnt) = Phi2
        Next
        phi_max = phi(0)
        For cnt = 1 To 3
            If phi_max >= phi(cnt) Then phi_max = phi(cnt)
        Next
        X = ZV_P * Math.Sin((Math.PI / 3) - Phi1)
        Y = 3 ^ 0.5 * ((h / (Math.Cos(Phi1))) - (Rho_ao1 / mn))
        SFn1_mn = X + Y
        X = ZV_G * Math.Sin((Math.PI / 3) - Phi2)
        Y = 3 ^ 0.5 * ((k / (Math.Cos(Phi2))) - (Rho_ao2 / mn))
        SFn2_mn = X + Y
        X = Math.Cos(Alpha_n * (Math.PI / 180))
        Y = 1 + ((Da1 - d1) / (mn * ZV_P))
        a = X / Y
        ' atan(−a/√(1−a²)) + π/2 equals arccos(a), so this gives the normal tip pressure angle in
        ' degrees.
        Alpha_an1 = (Math.Atan(-a / Math.Sqrt(-a * a + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)
        INV_alpha_n = Math.Tan(Alpha_n * (Math.PI / 180)) - Alpha_n * (Math.PI / 180)
        Dim INV_alpha_an1 As Double = Math.Tan(Alpha_an1 * (Math.PI / 180)) - Alpha_an1 * (Math.PI / 180)
        X = ((Math.PI * 0.5) + 2 * Math.Tan(Alpha_n * (Math.PI / 180)) * x1) / ZV_P
        Dim L As Double = X + INV_alpha_n - INV_alpha_an1
        Dim beta_p As Double = Alpha_an1 - L * (180 / Math.PI)
        X = Math.Cos(Phi1) * (ZV_P * ((Math.Cos(Phi1)) ^ 2) - (2 * h))
        Dim B_ As Double = (Rho_ao1 / mn) - (2 * (h ^ 2) / X)
        X = Math.Cos(Alpha_n * (Math.PI / 180)) / Math.Cos(beta_p * (Math.PI / 180))
        Y = Math.Cos((Math.PI / 3) - Phi1)
        hfa1_mn = 0.5 * ZV_P * (X - Y) + 0.5 * (B_ - h / Math.Cos(Phi1))
        hfa1_mn = Math.Abs(hfa1_mn)

        ' TG 1 computes the gear's lever arm the same way as the pinion's. TG 2 uses a separate
        ' construction based on Dr2 and Beta_B.
        If inputs.TG = 1 Then
            X = Math.Cos(Alpha_n * (Math.PI / 180))
            Y = 1 + ((Da2 - d2) / (mn * ZV_G))
            a = X / Y
            Alpha_an2 = (Math.Atan(-a / Math.Sqrt(-a * a + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)
            INV_alpha_n = Math.Tan(Alpha_n * (Math.PI / 180)) - Alpha_n * (Math.PI / 180)
            Dim INV_alpha_an2 As Double = Math.Tan(Alpha_an2 * (Math.PI / 180)) - Alpha_an2 * (Math.PI / 180)
            X = (Math.PI * 0.5 + 2 * Math.Tan(Alpha_n * (Math.PI / 180)) * x2) / ZV_G
            Dim INV_Gamma As Double = X + INV_alpha_n - INV_alpha_an2
            Dim Beta_pg2 As Double = Alpha_an2 - INV_Gamma * (180 / Math.PI)
            X = Math.Cos(Phi2) * (ZV_G * ((Math.Cos(Phi2)) ^ 2) - (2 * k))
            Dim Ez1 As Double = (Rho_ao2 / mn) - (2 * (k ^ 2) / X)
            X = Math.Cos(Alpha_n * (Math.PI / 180)) / Math.Cos(Beta_pg2 * (Math.PI / 180))
            Y = Math.Cos((Math.PI / 3) - Phi2)
            hfa2_mn = 0.5 * ZV_G * (X - Y) + 0.5 * (Ez1 - k / Math.Cos(Phi2))
            hfa2_mn = Math.Abs(hfa2_mn)
        ElseIf inputs.TG = 2 Then
            Dim Hi1 As Double = (Z2 / ((Math.Cos(Beta * (Math.PI / 180))) ^ 3)) * mn
            Dim Hi As Double = (Hi1 / ((Math.Cos(Beta_B * (Math.PI / 180))) ^ 2)) + Da2 - d2
            X = (Hi1 / ((Math.Cos(Beta_B * (Math.PI / 180))) ^ 2)) + Dr2 - d2 - Hi
            X = X / (2 * mn)
            Y = (hao2 / mn - X) * Math.Tan(Alpha_n * (Math.PI / 180))
            a = ((Math.PI / 4) + Y) * Math.Tan(Alpha_n * (Math.PI / 180))
            k = Rho_ao2 / mn * (1 - Math.Sin(Math.PI / 6))
            hfa2_mn = X - a - k
            hfa2_mn = Math.Abs(hfa2_mn)
        End If
        '#####################################################################
        X = Db1 * Math.Tan(Beta * (Math.PI / 180))
        Y = d1 * Math.Cos(Alpha_ta1 * (Math.PI / 180))
        Beta_a1 = Math.Atan(X / Y) * (180 / Math.PI)
        X = Db2 * Math.Tan(Beta * (Math.PI / 180))
        Y = d2 * Math.Cos(Alpha_ta2 * (Math.PI / 180))
        Beta_a2 = Math.Atan(X / Y) * (180 / Math.PI)
        ' Alpha_an1 and Alpha_an2 are overwritten here from the transverse tip angles, and these
        ' new values are the ones the form factors use.
        Alpha_an1 = Math.Atan(Math.Tan(Alpha_ta1 * (Math.PI / 180)) * Math.Cos(Beta_a1 * (Math.PI / 180))) * (180 / Math.PI)
        Alpha_an2 = Math.Atan(Math.Tan(Alpha_ta2 * (Math.PI / 180)) * Math.Cos(Beta_a2 * (Math.PI / 180))) * (180 / Math.PI)
        '
        X = 6 * hfa1_mn * Math.Cos(Alpha_an1 * (Math.PI / 180))
        Y = (SFn1_mn ^ 2) * Math.Cos(Alpha_n * (Math.PI / 180))
        YFa1 = X / Y
        X = 6 * hfa2_mn * Math.Cos(Alpha_an2 * (Math.PI / 180))
        Y = (SFn2_mn ^ 2) * Math.Cos(Alpha_n * (Math.PI / 180))
        YFa2 = X / Y
L0:
    End Sub
    ''' <summary>
    ''' Sets YSa1 and YSa2 from the root-section thickness and the notch parameter; it writes fields
    ''' rather than a return value. The test uses only the pinion's notch parameter, so both members
    ''' fall back to 1 together when it lies outside [1, 8).
    ''' </summary>
    Private Function Cal_StressCorrFactor_YSa(inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo L0
        Dim X_ As Double, Y_ As Double, Ys As Double, Yss As Double, Alpha As Double
        X_ = SFn1_mn / (2 * inputs.RootRad)
        Y_ = SFn2_mn / (2 * inputs.RootRad)
        If X_ >= 1 And X_ < 8 Then
            Ys = SFn1_mn / hfa1_mn
            Yss = SFn2_mn / hfa2_mn
            Alpha = 1 / (1.21 + (2.3 / Ys))
            ' Example: Ys = 2 gives exponent 1/(1.21 + 1.15) ≈ 0.424. With a notch parameter of 4
            ' this gives 1.46 × 4^0.424 ≈ 2.63.
            YSa1 = (1.2 + 0.13 * Ys) * X_ ^ Alpha
            Alpha = 1 / (1.21 + (2.3 / Yss))
            YSa2 = (1.2 + 0.13 * Yss) * Y_ ^ Alpha
        Else
            YSa1 = 1
            YSa2 = 1
        End If
L0:
    End Function
    ''' <summary>
    ''' Contact-ratio factor: for example, SAlpha 1.6 gives 0.25 + 0.469 ≈ 0.72. A stdChoosen
    ''' outside 1–4 leaves Y_sigma unchanged.
    ''' </summary>
    Private Sub Cal_ContRatioFactro_Ysigma(inputs As Struct_SpurGearInputs)
        On Error GoTo L0
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            Y_sigma = 0.25 + 0.75 / SAlpha
        End If
L0:
    End Sub
    ''' <summary>
    ''' Helix-angle factor in degrees: SBeta 1 with Beta 15 gives 1 − 0.125 = 0.875, and spur gears
    ''' (Beta 0) get 1. A stdChoosen outside 1–4 leaves Y_beta unchanged.
    ''' </summary>
    Public Sub Cal_HelixAngFactor_Ybeta(inputs As Struct_SpurGearInputs)
        On Error GoTo L0
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
            Y_beta = 1 - SBeta * (Beta / 120)
        End If
L0:
    End Sub


End Module
