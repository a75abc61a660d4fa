' Computes bevel gear rating factors and stores each result in module-level variables: the dynamic
' factor KV, the mesh stiffness values C_dash and C_Gama, the transverse load factor KH_alpha, the
' stress correction factors YSa1/YSa2, the contact ratio factor Y_sigma and the size factors
' Yx1/Yx2. Cal_C_Gama sets b1, C_dash and C_Gama, which Cal_DynamicFactor_KV reads;
' Cal_FaceLoadFactor_KHalpha then reads KV and C_Gama, so the three must run in that order. Both
' KV and KH_alpha call Cal_RunAllowance_YAlpha to refresh Y_alpha before using fpbP - Y_alpha.
' Each routine jumps to an empty error handler, so an error ends it quietly and leaves variables
' as far as they were set.
Partial Module BevelGearAdv_Cal

    ''' <summary>
    ''' The result goes to module-level KV. Stdchoosen 1 uses a formula based on the accuracy grade,
    ''' 2 to 4 branch on SC2, and any other value leaves KV untouched.
    ''' </summary>
    Private Function Cal_DynamicFactor_KV(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)

        On Error GoTo ErrHandler

        Dim Bp, B1p, B2p, B1_alphap, B2_alphap, B3p, B_1 As Double
        Dim Gz, Fa_pd1, Z_v1, GV_a, D_1 As Double
        Dim Ks1, Z_v2, K0, Y_1, Y_2 As Double

        Dim B4p As Double = 0.32
        Dim B4_1p As Double = 0.47

        ' With Cont_ratio at most 1 neither branch runs and all four coefficients stay 0; above 2
        ' each one depends on Cont_ratio.
        If Cont_ratio > 1 And Cont_ratio <= 2 Then
            B1p = 0.34
            B1_alphap = 0.23
            B2p = 0.9
            B2_alphap = 0.47
        ElseIf Cont_ratio > 2 Then
            B1p = 0.57 / (Cont_ratio - 0.3)
            B1_alphap = 0.096 / (Cont_ratio - 1.56)
            B2p = (0.57 - 0.05 * Cont_ratio) / (Cont_ratio - 1.44)
            B2_alphap = 0.12 / (Cont_ratio - 1.74)
        End If

        If Cont_ratio > 1 And Cont_ratio <= 1.5 Then
            B3p = 0.75
        ElseIf Cont_ratio > 1.5 And Cont_ratio <= 2.5 Then
            ' Cont_ratio 2 gives 0.875 and 2.5 gives 1.0. Above 2.5 B3p is 1.0; at most 1 it stays
            ' 0.
            B3p = 0.125 * Math.Sin(PI * (Cont_ratio - 2)) + 0.875
        ElseIf Cont_ratio > 2.5 Then
            B3p = 1.0
        End If

        If inputs.Stdchoosen = 1 Then

            GV_a = inputs.GearAccuracyGrade
            ' This overwrites the Cont_ratio-based B1_alphap. Example: grade 8 gives 0.25 *
            ' 4^0.667 ≈ 0.63 and D_1 ≈ 70.7, and with vmt_1 = 10, KV = (70.7 / 115.4)^-0.63 ≈
            ' 1.36.
            B1_alphap = 0.25 * (12 - GV_a) ^ 0.667

            D_1 = 50 + 56 * (1 - B1_alphap)

            KV = (D_1 / (D_1 + (200 * vmt_1) ^ 0.5)) ^ -B1_alphap

        ElseIf inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then


            If inputs.SC2 = 1 Or inputs.SC2 = 3 Then

                Gz = 0.00000786 * PI * d_m1 ^ 2 * u ^ 2 / (8 * (Math.Cos((Alpha_n) * (PI / 180)) ^ 2) * (1 + u ^ 2))
                ' Gz and the stored N_E1 depend on C_Gama, so Cal_C_Gama has to have run first.
                N_E1 = 30000 / (PI * Z1) * (C_Gama / Gz) ^ 0.5
                ' With Z1 = 20, vmt_1 = 10 and u = 2 this gives 0.168 * √(4/5) ≈ 0.15, which falls
                ' in the lowest band.
                Fa_pd1 = 0.084 * Z1 * vmt_1 / 100 * ((u ^ 2 / (1 + u ^ 2)) ^ 0.5)

                Bp = 1 / 18 * ((Sigma_Hlim1 / 97) - 18.45) ^ 2 - 1.5
                B_1 = 1 / 18 * ((Sigma_Hlim2 / 97) - 18.45) ^ 2 - 1.5

                ' Refreshes Y_alpha, which K0 subtracts from fpbP.
                Cal_RunAllowance_YAlpha(inputs)

                Ks1 = Y_alpha

                K0 = (fpbP - Ks1) / 1000
                Y_1 = (fpbP - Ks1) / 1000

                ' Bands on Fa_pd1. The term b1 * K0 * C_dash / (Fmt_1 * KA) needs b1 and C_dash
                ' from Cal_C_Gama.
                If Fa_pd1 <= 0.75 Then

                    Y_2 = (b1 * K0 * C_dash / (Fmt_1 * KA)) * (B4p + B1p) + B1_alphap
                    KV = Fa_pd1 * Y_2 + 1

                ElseIf Fa_pd1 > 0.75 And Fa_pd1 <= 1.25 Then

                    KV = (b1 * K0 * C_dash / (Fmt_1 * KA)) * (B4p + B1p) + B2p + 1

                ElseIf Fa_pd1 > 1.25 And Fa_pd1 < 1.5 Then
                    Z_v1 = (b1 * K0 * C_dash / (Fmt_1 * KA)) * (B4p + B1p) + B2p + 1
                    Z_v2 = (b1 * K0 * C_dash / (Fmt_1 * KA)) * (B4_1p + B2_alphap) + B3p

                    ' Linear blend across 1.25 to 1.5. At 1.25 the factor is 4, so KV = Z_v1; at
                    ' 1.5 it is 0, so KV = Z_v2. This keeps KV continuous with both neighbouring
                    ' bands.
                    KV = Z_v2 + ((Z_v1 - Z_v2) / 0.25) * (1.5 - Fa_pd1)

                ElseIf Fa_pd1 >= 1.5 Then

                    KV = (b1 * K0 * C_dash / (Fmt_1 * KA)) * (B4_1p + B2_alphap) + B3p

                End If

            ElseIf inputs.SC2 = 2 Then
                KV = 1
            End If
            ' The floor of 1 applies only to the Stdchoosen 2 to 4 paths; the grade-based path is
            ' not clamped.
            If KV <= 1 Then
                KV = 1
            End If

        End If

        Exit Function

ErrHandler:

    End Function

    ''' <summary>
    ''' Returns C_Gama and also sets module-level b1, C_dash and C_Gama. For Stdchoosen outside 2 to
    ''' 4 it returns whatever C_Gama already holds.
    ''' </summary>
    Private Function Cal_C_Gama(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As Double

        On Error GoTo ErrHandler

        Dim C_m, C_pb, Ka_beta, KHb_c, MP_C_dash, KHa As Double
        Dim B_0 As Double = 0.04723
        Dim B_1 As Double = 0.15551
        Dim B_2 As Double = 0.25791
        Dim B_3 As Double = -0.00635
        Dim B_3_1 As Double = -0.11654
        Dim B_4 As Double = -0.00193
        Dim B_4_1 As Double = -0.24188
        Dim B_5 As Double = 0.00529
        Dim B_5_1 As Double = 0.00182

        C_m = 1.25 * M_mn
        b1 = inputs.FaceWidth

        If inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then

            ' Fitted polynomial in the virtual tooth counts and profile shifts; its reciprocal is
            ' used as KHb_c.
            MP_C_dash = B_0 + B_1 / ZV_1 + B_2 / ZV_2 + B_3 * x_hm1 + B_3_1 * x_hm1 / ZV_1 _
                        + B_4 * x_hm2 + B_4_1 * x_hm2 / ZV_2 + B_5 * x_hm1 ^ 2 + B_5_1 * x_hm2 ^ 2

            KHb_c = 1 / MP_C_dash
            Ka_beta = 0.8
            KHa = 1
            ' Because C_m is 1.25 * M_mn, C_m / M_mn is always 1.25 and the first bracket is
            ' 0.975. With Alpha_n = 20 the second bracket is 1, so C_pb = 0.975.
            C_pb = (1 + 0.5 * (1.2 - C_m / M_mn)) * (1 - 0.02 * (20 - Alpha_n))
            ' When the load per face width is below 100, C_dash is computed; at or above 100 the
            ' fixed value 14 is used.
            If (Fmt_1 * KA / b1) < 100 Then
                C_dash = KHb_c * Ka_beta * KHa * C_pb * Math.Cos(Beta_vb * (PI / 180))
            Else
                C_dash = 14
            End If

            C_Gama = C_dash * (0.75 * S_VAlpha + 0.25)

        End If
        Cal_C_Gama = C_Gama
        Exit Function
ErrHandler:
    End Function

    Private Function Cal_FaceLoadFactor_KHalpha(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts

        On Error GoTo ErrHandler

        Dim B_F, K_F As Double

        ' Needs KV and KH_beta already set, plus b1 and C_Gama from Cal_C_Gama.
        B_F = (Fmt_1 * KA * KV * KH_beta)
        Cal_RunAllowance_YAlpha(inputs)

        K_F = C_Gama * (fpbP - Y_alpha) / (B_F / b1)

        ' The branch tests Cont_ratio while the formulas use S_VGama. Example: S_VGama 1.8 and K_F
        ' 0.5 give 0.9 * 1.1 = 0.99, which the floor below raises to 1.
        If Cont_ratio <= 2 Then
            KH_alpha = (S_VGama) / (2) * (0.9 + 0.4 * K_F)
        ElseIf Cont_ratio > 2 Then
            KH_alpha = 0.9 + 0.4 * (2 * (S_VGama - 1) / S_VGama) ^ 0.5 * K_F
        End If

        If KH_alpha < 1 Then
            KH_alpha = 1
        End If

        Exit Function
ErrHandler:

    End Function

    Private Function Cal_StressCorrFactor_YSa(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts

        On Error GoTo ErrHandler

        Dim Sao_n1, Sao_n2, ppao_n1, ppao_n2 As Double
        Dim q_s1, q_s2, L, q_sa1, q_sa2 As Double

        ' Fixed tool values are written to module-level hao and Rho_ao for both gears. With zero
        ' shift, Sao_n is 0.25 - 1.25 = -1.
        hao1 = 1.25
        hao2 = 1.25
        Rho_ao1 = 0.25
        Rho_ao2 = 0.25
        Sao_n1 = Rho_ao1 - hao1 - x_hm1
        Sao_n2 = Rho_ao2 - hao2 - x_hm2

        L = Math.Cos(Phi1 * (PI / 180)) * (ZV_n1 * Math.Cos(Phi1 * (PI / 180)) ^ 2 - 2 * Sao_n1)
        ppao_n1 = Rho_ao1 + ((2 * Sao_n1 ^ 2) / L)
        L = Math.Cos(Phi2 * (PI / 180)) * (ZV_n2 * Math.Cos(Phi2 * (PI / 180)) ^ 2 - 2 * Sao_n2)
        ppao_n2 = Rho_ao2 + (2 * Sao_n2 ^ 2) / L
        q_s1 = SFn1_mn / (2 * ppao_n1)
        q_s2 = SFn2_mn / (2 * ppao_n2)

        ' Only q_s1 is tested, but the result decides both gears. Outside the range from 1 up to
        ' below 8, both factors are 1.
        If q_s1 >= 1 And q_s1 < 8 Then
            q_sa1 = SFn1_mn / hfa1_mn
            q_sa2 = SFn2_mn / hfa2_mn

            Dim val1 As Double = 1 / (1.21 + (2.3 / q_sa1))
            ' Example: q_sa 2.3 and q_s 2 give an exponent of 1 / 2.21 ≈ 0.452 and YSa ≈ 1.499 *
            ' 1.368 ≈ 2.05.
            YSa1 = (1.2 + 0.13 * q_sa1) * (q_s1 ^ val1)
            val1 = 1 / (1.21 + (2.3 / q_sa2))
            YSa2 = (1.2 + 0.13 * q_sa2) * (q_s2 ^ val1)
        Else
            YSa1 = 1
            YSa2 = 1
        End If

        'Measures for transitory ranges of q_s according to ISO 21771  are recommended to be taken

        Exit Function
ErrHandler:
    End Function

    Private Function Cal_ContRatioFactro_Ysigma()

        On Error GoTo ErrHandler

        ' At S_VBeta = 1 the middle formula gives exactly 0.625, matching the top band, and a
        ' negative S_VBeta leaves Y_sigma as it was. Example: S_VAlpha 1.5 and S_VBeta 0.5 give
        ' 0.75 - 0.0625 = 0.6875.
        If (S_VBeta = 0) Then
            Y_sigma = 0.25 + 0.75 / S_VAlpha
        ElseIf S_VBeta > 0 And S_VBeta <= 1 Then
            Y_sigma = 0.25 + 0.75 / S_VAlpha - S_VBeta * (0.75 / S_VAlpha - 0.375)
        ElseIf S_VBeta > 1 Then
            Y_sigma = 0.625
        End If


        Exit Function
ErrHandler:

    End Function

    Private Function Cal_SizeFactor_YX(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts

        On Error GoTo ErrHandler

        'calculating Size factor for gear 1
        Select Case inputs.Mat1

            ' Three material groups share one mean normal module, M_mn. Each ramp starts at 1.0 at
            ' module 5 and meets its end value exactly, here 1.03 - 0.006 * 30 = 0.85. A Mat1 code
            ' in no listed case leaves Yx1 unchanged.
            Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30

                If M_mn <= 5 Then
                    Yx1 = 1
                ElseIf M_mn > 5 And M_mn < 30 Then
                    Yx1 = 1.03 - 0.006 * M_mn
                ElseIf M_mn >= 30 Then
                    Yx1 = 0.85
                End If

            Case 27, 28, 29, 31, 32, 33, 34, 35, 36

                If M_mn <= 5 Then
                    Yx1 = 1
                ElseIf M_mn > 5 And M_mn < 25 Then
                    Yx1 = 1.05 - 0.01 * M_mn
                ElseIf M_mn >= 25 Then
                    Yx1 = 0.8
                End If

            Case 41, 42, 43, 44, 45, 46
                If M_mn <= 5 Then
                    Yx1 = 1
                ElseIf M_mn > 5 And M_mn < 25 Then
                    ' 1.075 - 0.015 * 25 = 0.7, so the ramp joins the fixed value.
                    Yx1 = 1.075 - 0.015 * M_mn
                ElseIf M_mn >= 25 Then
                    Yx1 = 0.7
                End If
        End Select

        'calculating Size factor for gear 2
        Select Case inputs.Mat2

            ' Same grouping and limits as gear 1, applied to Mat2; an unlisted code leaves Yx2
            ' unchanged.
            Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30

                If M_mn <= 5 Then
                    Yx2 = 1
                ElseIf M_mn > 5 And M_mn < 30 Then
                    Yx2 = 1.03 - 0.006 * M_mn
                ElseIf M_mn >= 30 Then
                    Yx2 = 0.85
                End If

            Case 27, 28, 29, 31, 32, 33, 34, 35, 36

                If M_mn <= 5 Then
                    Yx2 = 1
                ElseIf M_mn > 5 And M_mn < 25 Then
                    Yx2 = 1.05 - 0.01 * M_mn
                ElseIf M_mn >= 25 Then
                    Yx2 = 0.8
                End If

            Case 41, 42, 43, 44, 45, 46

                If M_mn <= 5 Then
                    Yx2 = 1
                ElseIf M_mn > 5 And M_mn < 25 Then
                    Yx2 = 1.075 - 0.015 * M_mn
                ElseIf M_mn >= 25 Then
                    Yx2 = 0.7
                End If

        End Select


        Exit Function
ErrHandler:

    End Function

End Module
