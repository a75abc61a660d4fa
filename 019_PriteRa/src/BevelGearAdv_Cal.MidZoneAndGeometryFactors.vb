' Computes bevel gear rating factors: the mid-zone factor Z_MB, the load sharing factors Z_LS and
' Y_LS, the bevel gear factor Y_K, the flank geometry factor ZI and the tooth geometry factors
' YJ_1 and YJ_2. Every routine reads its inputs from module-level fields of the partial module and
' writes its results back to module fields; none passes a result to the caller. Y_LS squares Z_LS,
' so Cal_LoadSharingFactor_Z_LS must run first. Most routines use On Error GoTo L0, so a runtime
' error skips every later step and leaves the remaining fields unchanged. ZI and the YJ factors
' are computed only when inputs.Stdchoosen is 1.
Imports SEERCommon

Partial Module BevelGearAdv_Cal

#Region "ISO 10300-4 Constants"

#End Region

#Region "Variable Declaration"

#End Region

#Region "Step 18 :Calculate the mid-zone factor and load sharing factors"

    ''' <summary>
    ''' Builds Z_MB from two root terms, t3 for the pinion and t4 for the wheel. Each term subtracts
    ''' a multiple of PI/ZV from the squared tip-to-base diameter ratio. The result is stored in
    ''' Z_MB, not returned.
    ''' </summary>
    Private Function Cal_MidZoneFactor_ZMB()
        Dim temp As Double, t2 As Double, t3 As Double, t4 As Double

        On Error GoTo L0
        'Step 18: ISO 10300 Page 34 Calculate the mid-zone factor (Table)Definition at the pitch point
        If S_VBeta = 0 Then
            ' temp and t2 blend continuously with S_VBeta: at 0 they are 2 and 2(S_VAlpha-1), and
            ' at 1 both equal S_VAlpha. Example: S_VAlpha=1.6 and S_VBeta=0.5 give
            ' temp=2+(-0.4)(0.5)=1.8 and t2=3.2-2+0.4*0.5=1.4. A negative S_VBeta matches no
            ' branch, so both stay 0.
            temp = 2 : t2 = 2 * (S_VAlpha - 1)
        ElseIf S_VBeta > 0.0 And S_VBeta < 1.0 Then
            temp = (2 + (S_VAlpha - 2) * S_VBeta) : t2 = 2 * S_VAlpha - 2 + (2 - S_VAlpha) * S_VBeta
        ElseIf S_VBeta >= 1.0 Then
            temp = S_VAlpha : t2 = S_VAlpha
        End If
        ' A radicand that is not positive is replaced by 1 instead of taking a square root, so
        ' Z_MB stays finite.
        t3 = (d_va1 / d_vb1) ^ 2 - 1 - temp * PI / ZV_1
        If t3 > 0 Then
            t3 = t3 ^ 0.5
        Else
            t3 = 1
        End If
        t4 = (d_va2 / d_vb2) ^ 2 - 1 - t2 * PI / ZV_2
        If t4 > 0 Then
            t4 = t4 ^ 0.5
        Else
            t4 = 1
        End If
        ' Alpha_vt is in degrees. A radicand replaced by 1 contributes a factor of 1 to the
        ' denominator.
        Z_MB = Math.Tan(Alpha_vt * (Math.PI / 180)) / (t3 * t4) ^ 0.5
L0:
    End Function

    ''' <summary>
    ''' Sets Z_LS from S_VGama and S_VBeta. It uses a closed form when S_VBeta exceeds 1, and an
    ''' area model over three contact lines when S_VBeta is below 1.
    ''' </summary>
    Private Function Cal_LoadSharingFactor_Z_LS()
        Dim temp As Double, t3 As Double

        On Error GoTo L0

        ' Up to and including S_VGama=2, no load sharing is applied and Z_LS is exactly 1.
        If S_VGama <= 2.0 Then
            Z_LS = 1.0
        ElseIf S_VGama > 2.0 And S_VBeta > 1.0 Then
            ' Example: S_VGama=4 gives temp=1-0.5^1.5=0.6464 and t3=sqrt(0.75)=0.8660. That makes
            ' Z_LS=(1+2*0.6464*0.8660)^-0.5, which is about 0.687.
            temp = 1 - (2 / S_VGama) ^ 1.5
            t3 = (1 - (4 / S_VGama ^ 2)) ^ 0.5
            Z_LS = (1 + 2 * temp * t3) ^ (-0.5)
        ElseIf S_VGama > 2.0 And S_VBeta < 1.0 Then
            If S_VBeta = 0 Then
                ' f_t, f_m and f_r are the offsets of the tip, middle and root lines, in units of
                ' P_et*cos(Beta_vb). Example: S_VBeta=0 and S_VAlpha=1.5 give f_m=-0.25, f_t=0.75
                ' and f_r=-1.25.
                f_t = -(P_et - 0.5 * P_et * S_VAlpha) * Math.Cos(Beta_vb * (Math.PI / 180)) + P_et * Math.Cos(Beta_vb * (Math.PI / 180))
                f_m = -(P_et - 0.5 * P_et * S_VAlpha) * Math.Cos(Beta_vb * (Math.PI / 180))
                f_r = -(P_et - 0.5 * P_et * S_VAlpha) * Math.Cos(Beta_vb * (Math.PI / 180)) - P_et * Math.Cos(Beta_vb * (Math.PI / 180))
            ElseIf S_VBeta > 0.0 And S_VBeta < 1.0 Then
                f_t = -(P_et - 0.5 * P_et * S_VAlpha) * Math.Cos(Beta_vb * (Math.PI / 180)) * (1 - S_VBeta) + P_et * Math.Cos(Beta_vb * (Math.PI / 180))
                f_m = -(P_et - 0.5 * P_et * S_VAlpha) * Math.Cos(Beta_vb * (Math.PI / 180))
                f_r = -(P_et - 0.5 * P_et * S_VAlpha) * Math.Cos(Beta_vb * (Math.PI / 180)) * (1 - S_VBeta) - P_et * Math.Cos(Beta_vb * (Math.PI / 180))
            ElseIf S_VBeta >= 1.0 Then
                f_t = P_et * Math.Cos(Beta_vb * (Math.PI / 180)) : f_m = 0.0
                f_r = -(P_et * Math.Cos(Beta_vb * (Math.PI / 180)))
            End If
            ' f_max and all offsets are made absolute, so each ratio f/f_max is non-negative.
            ' Example: with S_VGama=2.5 and f_m=0.25, the ratio is 0.1.
            f_max = S_VGama * P_et * Math.Cos(Beta_vb * (Math.PI / 180))
            f_max = Math.Abs(f_max) : f_t = Math.Abs(f_t) : f_m = Math.Abs(f_m) : f_r = Math.Abs(f_r)

            ' Each weight falls from 1 at the centre to 0 at f=f_max. Example: a ratio of 0.1
            ' gives PStar_m=1-0.1^1.5, about 0.968.
            PStar_t = 1 - (f_t / f_max) ^ 1.5
            PStar_m = 1 - (f_m / f_max) ^ 1.5
            PStar_r = 1 - (f_r / f_max) ^ 1.5

            ' Calculate the length of the contact line
            temp = (((G_VAlpha ^ 2) * (Math.Cos(Beta_vb * (Math.PI / 180)) ^ 2)) + (b1 ^ 2 * (Math.Sin(Beta_vb * (Math.PI / 180)) ^ 2)))
            'Exceptional handling: if the Temp is greter than 4*F_t^2 only square root function will work,Because in Negative number square root does'nt work
            If temp - (4 * f_t ^ 2) > 0 Then
                ' Line length is b1*G_VAlpha*sqrt(temp-4f^2)/temp. It is forced to 0 when the
                ' radicand is not positive, so a line outside the zone adds no area.
                l_bt = (b1 * G_VAlpha * (temp - 4 * f_t ^ 2) ^ 0.5) / temp
            ElseIf temp - (4 * f_t ^ 2) <= 0 Then
                l_bt = 0
            End If
            If temp - (4 * f_m ^ 2) > 0 Then
                l_bm = (b1 * G_VAlpha * (temp - 4 * f_m ^ 2) ^ 0.5) / temp
            ElseIf temp - (4 * f_m ^ 2) <= 0 Then
                l_bm = 0
            End If
            If temp - (4 * f_r ^ 2) > 0 Then
                l_br = (b1 * G_VAlpha * (temp - 4 * f_r ^ 2) ^ 0.5) / temp
            ElseIf temp - (4 * f_r ^ 2) <= 0 Then
                l_br = 0
            End If
            ' 0.25*PI*P*l has the form of the area of an ellipse with axes P and l. PI here is the
            ' module constant, not Math.PI.
            AStar_t = (0.25 * PStar_t * l_bt) * PI
            AStar_m = (0.25 * PStar_m * l_bm) * PI
            AStar_r = (0.25 * PStar_r * l_br) * PI
            ' Z_LS is the square root of the middle line's share of the total area. If all three
            ' lengths are 0, the ratio is 0/0 and gives NaN.
            temp = (AStar_m / (AStar_t + AStar_m + AStar_r)) ^ 0.5
            Z_LS = temp

        End If
L0:

    End Function

    ''' <summary>
    ''' With r=lbm*cos(Beta_vb)/b1, Y_K equals (1+r)^2/(4r). That is exactly 1 at r=1 and greater
    ''' than 1 for any other positive r. Example: r=0.8 gives 0.81/0.8=1.0125. Note that lbm is a
    ''' different field from l_bm1 and l_bm2.
    ''' </summary>
    Sub Cal_BevelGearFactor_Y_K()
        Dim temp As Double

        On Error GoTo L0
        'Step Almost 15 ISO 10300 part-2
        temp = lbm * Math.Cos((Beta_vb * (Math.PI / 180)))
        Y_K = (0.5 + 0.5 * (temp / b1)) ^ 2 * (b1 / temp)

L0:

    End Sub

    ''' <summary>
    ''' There is no error handler here. Whatever Z_LS holds at call time, including a stale value,
    ''' is squared.
    ''' </summary>
    Sub Cal_LoadSharingFactor_Y_LS()
        Y_LS = Z_LS ^ 2
    End Sub

#End Region

#Region "Step 21 :Calculate the tooth flank geometry factor Zi (Appendix-C)"
    ''' <summary>
    ''' Evaluates ZI only when inputs.Stdchoosen is 1. It combines the contact line length lq, the
    ''' relative curvature rho_rel and the load share Sigma_NI, which comes from the middle line and
    ''' its neighbouring lines. Local K variables are reused for different terms, so their meaning
    ''' changes from step to step.
    ''' </summary>
    Private Function Cal_GeometryFactor_ZI(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        Dim delta_fbm As Double, delta_Fol As Double
        Dim lq As Double, lbu As Double, h_Fr As Double
        Dim rho1 As Double, rho2 As Double, rho_rel As Double
        Dim temp As Double, K1 As Double, K2 As Double, K3 As Double, K4 As Double, K5 As Double
        Dim K6 As Double, K7 As Double, K8 As Double
        Dim Ysi As Double
        On Error GoTo L0
        If inputs.Stdchoosen = 1 Then
            'Step 21: ISO 10300 page 34 section C.3.1
            delta_fbm = GAlpha_n / 2 - P_mbn1  'C.16
            K1 = GAlpha_n ^ 2 * Math.Cos(Beta_mb * (Math.PI / 180)) ^ 4 'part of code Extract from Eq.C.7
            K2 = b1 ^ 2 * Math.Sin(Beta_mb * (Math.PI / 180)) ^ 2 'part of code Extract from Eq.C.7
            ' lq is the contact line length over face width b1. It is reused squared in the K1 and
            ' K4 denominators below.
            lq = (K1 + K2) ^ 0.5

            ' The curvature radii are the pitch radii scaled by sin(Alpha_n)/cos^2(Beta_mb). Both
            ' angles are in degrees.
            rho1 = (R_mpt1 * Math.Sin(Alpha_n * (Math.PI / 180))) / Math.Cos(Beta_mb * (Math.PI / 180)) ^ 2
            rho2 = (R_mpt2 * Math.Sin(Alpha_n * (Math.PI / 180))) / Math.Cos(Beta_mb * (Math.PI / 180)) ^ 2

            ' K3 becomes NaN if 4*delta_fbm^2 exceeds GAlpha_n^2. That NaN then flows through K2,
            ' K4, Sigma_NI and ZI.
            K3 = (GAlpha_n ^ 2 - 4 * delta_fbm ^ 2) ^ 0.5 ' part of code Extract from Eq.C.10
            ' The ratio is 0 for equal tooth counts. Example: Z1=20 and Z2=40 give 20/208, about
            ' 0.096.
            h_Fr = (Z2 - Z1) / (3.2 * Z2 + 4 * Z1)
            K1 = GAlpha_n ^ 2 * delta_fbm * Math.Cos(Beta_m * (Math.PI / 180)) ^ 2 / lq ^ 2 'part of code Extract from Eq.C.14
            K2 = b1 * GAlpha_n * K3 * h_Fr * Math.Sin(Beta_mb * (Math.PI / 180)) / GAlpha_n ^ 2 'part of code Extract from Eq.C.14
            K6 = GAlpha_n / 2 + K1 + K2 - GAlpha_n2
            K7 = rho1 + K6
            K8 = rho2 - K6
            ' rho_rel combines the two shifted radii like resistors in parallel, K7*K8/(K7+K8). It
            ' is infinite if K7+K8 is 0.
            rho_rel = K7 * K8 / (K7 + K8)
            K4 = b1 * GAlpha_n * K3 * Math.Cos(Beta_mb * (Math.PI / 180)) / lq ^ 2 'part of code Extract from Eq.C.15

            ' Ysi is above 1 only when S_VGama is below 2. Example: S_VGama=1.6 gives Ysi=1.25.
            If S_VGama < 2.0 Then Ysi = 2 / S_VGama Else Ysi = 1.0

            ' This loop evaluates the neighbouring line terms at one and two base pitches. It
            ' stops at the first x whose rounded radicand K3^2-4xP(xP+2*delta_fbm) is not
            ' positive.
            For x As Short = 1 To 2
                K1 = 4 * x * P_mbn1 * (x * P_mbn1 + 2 * delta_fbm) 'part of code Extract from Eq.C.11
                K1 = regionalObj.FormatNumber(K3 ^ 2 - K1, "0.0000")

                If K1 <= 0 Then
                    Exit For
                End If

                K2 = (K1 ^ 3) ^ 0.5 'part of code Extract from Eq.C.11
            Next
            ' This mirrors the loop above with -2*delta_fbm. A radicand that is not positive sets
            ' delta_Fol to 0 and stops, so a failure at x=2 also discards the x=1 term.
            For x As Short = 1 To 2
                K1 = 4 * x * P_mbn1 * (x * P_mbn1 - 2 * delta_fbm) 'part of code Extract from Eq.C.12
                K1 = regionalObj.FormatNumber(K3 ^ 2 - K1, "0.0000")
                If K1 <= 0 Then
                    delta_Fol = 0
                    Exit For
                End If
                delta_Fol = (K1 ^ 3) ^ 0.5 'part of code Extract from Eq.C.12
            Next

            ' When K2 and delta_Fol are non-negative, Sigma_NI lies in (0,1]. Example: K3^3=8,
            ' K2=1 and delta_Fol=1 give Sigma_NI=0.8.
            lbu = K3 ^ 3 + K2 + delta_Fol
            Sigma_NI = (K3 ^ 3 / lbu)

            'Step : 21 ISO 10300 PART - 4
            'Finall Equation  Eq.C15
            temp = K4 * rho_rel * Math.Cos(Beta_m * (Math.PI / 180)) * Math.Cos(Alpha_n * (Math.PI / 180)) * M_mt
            ' K5 collects the denominator. A zero b1, d_e1 or Sigma_NI makes ZI infinite or NaN
            ' rather than raising an error.
            K5 = b1 * d_e1 * Ysi * Sigma_NI
            ZI = temp / K5

        End If
L0:
    End Function


#End Region

#Region "Step 22 :Calculate the tooth form factors YJ_1,YJ_2 (Appendix-D)"
    ''' <summary>
    ''' Runs only when inputs.Stdchoosen is 1. For each member it locates the critical fillet point
    ''' by stepping a distance lbu until a slope ratio crosses 2. It then forms the form factor Y,
    ''' the stress factor Yf and the line length l_bm, and combines them into YJ_1 and YJ_2.
    ''' </summary>
    Private Function Cal_GeometryFactor_YJ(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)
        Dim eta1 As Double, eta2 As Double
        Dim A1 As Double, A2 As Double
        Dim erfa_1 As Double, erfa_2 As Double
        Dim X1 As Double, X2 As Double, X3 As Double, X4 As Double
        Dim X5 As Double, X6 As Double, X7 As Double, X8 As Double
        Dim rp1 As Double, rp2 As Double, rp_pr1 As Double, rp_pr2 As Double
        Dim xsi1 As Double, xsi2 As Double, sigma1 As Double, xsi_Pr1 As Double, sigma2 As Double, xsi_Pr2 As Double
        Dim x9 As Double, x10 As Double, x11 As Double, x12 As Double
        Dim h1 As Double, h2 As Double, s1 As Double, s2 As Double, ds1 As Double, ds2 As Double
        Dim u1 As Double, u2 As Double, w1 As Double, w2 As Double
        Dim theta_q1 As Double, theta_q2 As Double, theta__F_N1 As Double, theta__F_N2 As Double
        Dim y17 As Double, y18 As Double, x17 As Double, x18 As Double
        Dim Temp As Double, TempLimit As Double, sinTerm As Double, K1 As Double, K2 As Double, K3 As Double
        Dim K4 As Double, K5 As Double, K6 As Double, K7 As Double
        Dim Y_NS As Double, lbu1 As Double, lbu2 As Double, lbd1 As Double, lbd2 As Double, lbd3 As Double, lbd4 As Double
        Dim lbc1 As Double, lbc2 As Double, c1 As Double, c2 As Double, c3 As Double, c4 As Double
        Dim g_alpha1 As Double, g_alpha2 As Double, l_bm1 As Double, l_bm2 As Double

        On Error GoTo L0
        If inputs.Stdchoosen = 1 Then
            ' K1 is shared by both members. K2 uses face width b1 and K3 uses face width b2,
            ' giving a separate contact line length for each member.
            K1 = GAlpha_n ^ 2 * Math.Cos(Beta_mb * (Math.PI / 180)) ^ 4
            sinTerm = b1 ^ 2 * Math.Sin(Beta_mb * (Math.PI / 180)) ^ 2
            K2 = (K1 + sinTerm) ^ 0.5
            sinTerm = b2 ^ 2 * Math.Sin(Beta_mb * (Math.PI / 180)) ^ 2
            K3 = (K1 + sinTerm) ^ 0.5
            'step 22:Calculate form factors YJ1 and YJ2 according to equations(D.1) to (D.81) for each tooth of the pair (i.e.defined at point Pe  --> subscript"e")
            If S_VGama <= 2 Then
                eta1 = P_mbn1 - (K2 / 2)
                eta2 = P_mbn1 - (K3 / 2)
            Else
                eta1 = 0.0
                eta2 = 0.0
            End If


            A1 = (K2 ^ 2 - (4 * eta1 ^ 2)) ^ 0.5
            A2 = (K3 ^ 2 - (4 * eta2 ^ 2)) ^ 0.5
            ' g_alpha shifts half of GAlpha_n by eta. With eta=0 it is exactly GAlpha_n/2.
            g_alpha1 = GAlpha_n / 2 + ((GAlpha_n ^ 2 * eta1) / K2 ^ 2) 'Lenght of contact line
            g_alpha2 = GAlpha_n / 2 + ((GAlpha_n ^ 2 * eta2) / K3 ^ 2)

            X8 = (Z2 - Z1) / (3.2 * Z2 + 4 * Z1)
            K4 = b1 * GAlpha_n * A1 * X8 / K2 ^ 2
            K5 = b2 * GAlpha_n * A2 * X8 / K3 ^ 2

            'Step 22:Calculate form factors YJ1 and YJ2 according to equations (D.4) to (D.8) for each tooth of the pair (i.e.defined at point P_mn1/2
            X1 = (g_alpha1 + (R_mpn1 + R_mpn2) * (Math.Sin(Alpha_n * (Math.PI / 180))) - (R_mne2 ^ 2 - R_mbn2 ^ 2) ^ 0.5) / R_mbn1

            ' The angle is converted to degrees because every later trigonometric call converts
            ' back from degrees.
            erfa_1 = Math.Atan(X1) : erfa_1 = erfa_1 * (180 / Math.PI)

            X2 = (g_alpha2 + (R_mpn1 + R_mpn2) * (Math.Sin(Alpha_n * (Math.PI / 180))) - (R_mne1 ^ 2 - R_mbn1 ^ 2) ^ 0.5) / R_mbn2

            erfa_2 = Math.Atan(X2) : erfa_2 = erfa_2 * (180 / Math.PI)
            inv_Alpha_n = Math.Tan(Alpha_n * (Math.PI / 180)) - Alpha_n * (Math.PI / 180)
            xsi_Pr1 = Math.Tan(erfa_1 * (Math.PI / 180)) - (erfa_1 * (Math.PI / 180))
            xsi_Pr2 = Math.Tan(erfa_2 * (Math.PI / 180)) - (erfa_2 * (Math.PI / 180))
            'Step 22:Calculate form factors YJ1 and YJ2 according to equations (D.7) to (D.14) for each tooth of the pair (i.e.defined at point P_n1/2*)
            K6 = P_mn1 / 2
            K7 = P_mn2 / 2
            ' 57.2958 is 180/PI, so sigma1 and sigma2 are in degrees. Both are combined with the
            ' involute values xsi_Pr and inv_Alpha_n, which are in radians.
            sigma1 = 57.2958 * ((0.5 * K6 / R_mpn1) - xsi_Pr1 + inv_Alpha_n)
            sigma2 = 57.2958 * (0.5 * K7 / R_mpn2 - xsi_Pr2 + inv_Alpha_n)
            xsi1 = erfa_1 - sigma1
            xsi2 = erfa_2 - sigma2

            ' x9 is the gap between the radius R_mbn1/cos(xsi1) and the pitch radius R_mpn1. Later
            ' it forms the base of x17.
            x9 = R_mbn1 / (Math.Cos(xsi1 * (Math.PI / 180))) - R_mpn1
            x10 = R_mbn2 / (Math.Cos(xsi2 * (Math.PI / 180))) - R_mpn2
            x11 = R_mpn1 * ((R_m1 + K4) / R_m1) + x9
            x12 = R_mpn2 * ((R_m1 + K5) / R_m1) + x10
            'Step 22: Calculate form factors YJ1 and YJ2 according to equations (D.15)
            '1. Minimum Fillet Radius at Tool Tip rp_o
            rp1 = 0.25
            ' Both fillet radii are fixed at 0.25 regardless of the input geometry.
            rp2 = 0.25
            '2. Fillet Radius at sigma_N_pr rp Temp_rp_1 , Temp_rp_2
            rp_pr1 = ((h_fm1 - rp1) ^ 2) / (R_mpn1 + h_fm1 - rp1) + rp1
            rp_pr2 = ((h_fm2 - rp2) ^ 2) / (R_mpn2 + h_fm2 - rp1) + rp2
            ' i.  Y-coordinate of center of root fillet circle h1
            h1 = h_fm1 - rp1
            ' ii. X-coordinate of center of root fillet circle S1
            s1 = 0.5 * K6 + h_fm1 * Math.Tan(Alpha_n * (Math.PI / 180)) + rp1 * (1 / Math.Cos(Alpha_n * (Math.PI / 180)) - Math.Tan(Alpha_n * (Math.PI / 180))) 'Eq-D.59
            ' The search for gear 1 starts at lbu1=s1+h1, which makes ds1=h1. theta_q1 is the arc
            ' lbu1/R_mpn1 expressed in degrees.
            lbu1 = s1 + h1
            theta_q1 = 57.2958 * lbu1 / R_mpn1
            ds1 = lbu1 - s1
            u1 = h1 * Math.Cos(theta_q1 * (Math.PI / 180)) - ds1 * Math.Sin(theta_q1 * (Math.PI / 180)) 'Eq-61
            w1 = h1 * Math.Sin(theta_q1 * (Math.PI / 180)) + ds1 * Math.Cos(theta_q1 * (Math.PI / 180)) 'Eq-62
            'theta_F1' Direction of normal at point N
            theta__F_N1 = Math.Atan(u1 / w1)
            theta__F_N1 = theta__F_N1 * (180 / Math.PI)
            'Eq -D.64
            y17 = R_mpn1 * Math.Sin(theta_q1 * (Math.PI / 180)) - rp1 * Math.Cos(theta__F_N1 * (Math.PI / 180)) - w1
            'Eq-D.64
            x17 = x9 + R_mpn1 * (1 - Math.Cos(theta_q1 * (Math.PI / 180))) + rp1 * Math.Sin(theta__F_N1 * (Math.PI / 180)) + u1

            ' Temp=y17*cot(theta_F_N1)/x17 is driven to 2. If it starts above 2, lbu1 is reduced;
            ' otherwise lbu1 is increased. The loop has no iteration limit.
            Temp = y17 * (1 / Math.Tan(theta__F_N1 * (Math.PI / 180))) / x17
            If Temp > 2 Then
                Do While Temp > 2
                    theta_q1 = 57.2958 * lbu1 / R_mpn1
                    ds1 = lbu1 - s1
                    u1 = h1 * Math.Cos(theta_q1 * (Math.PI / 180)) - ds1 * Math.Sin(theta_q1 * (Math.PI / 180)) 'Eq-61
                    w1 = h1 * Math.Sin(theta_q1 * (Math.PI / 180)) + ds1 * Math.Cos(theta_q1 * (Math.PI / 180)) 'Eq-62
                    'theta_F1' Direction of normal at point N
                    theta__F_N1 = Math.Atan(u1 / w1)
                    theta__F_N1 = theta__F_N1 * (180 / Math.PI)
                    'Eq -D.64
                    y17 = R_mpn1 * Math.Sin(theta_q1 * (Math.PI / 180)) - rp1 * Math.Cos(theta__F_N1 * (Math.PI / 180)) - w1
                    'Eq-D.64
                    x17 = x9 + R_mpn1 * (1 - Math.Cos(theta_q1 * (Math.PI / 180))) + rp1 * Math.Sin(theta__F_N1 * (Math.PI / 180)) + u1
                    Temp = y17 * (1 / Math.Tan(theta__F_N1 * (Math.PI / 180))) / x17
                    ' lbu1 is stepped after Temp is computed. At loop exit, y17, x17 and the
                    ' angles therefore belong to the previous lbu1, which is one step behind.
                    lbu1 = lbu1 - 0.001
                Loop
            Else
                TempLimit = 2
                Do While TempLimit > Temp
                    theta_q1 = 57.2958 * lbu1 / R_mpn1
                    ds1 = lbu1 - s1
                    u1 = h1 * Math.Cos(theta_q1 * (Math.PI / 180)) - ds1 * Math.Sin(theta_q1 * (Math.PI / 180)) 'Eq-61
                    w1 = h1 * Math.Sin(theta_q1 * (Math.PI / 180)) + ds1 * Math.Cos(theta_q1 * (Math.PI / 180)) 'Eq-62
                    'theta_F1' Direction of normal at point N
                    theta__F_N1 = Math.Atan(u1 / w1)
                    theta__F_N1 = theta__F_N1 * (180 / Math.PI)
                    'Eq -D.64
                    y17 = R_mpn1 * Math.Sin(theta_q1 * (Math.PI / 180)) - rp1 * Math.Cos(theta__F_N1 * (Math.PI / 180)) - w1
                    'Eq-D.64
                    x17 = x9 + R_mpn1 * (1 - Math.Cos(theta_q1 * (Math.PI / 180))) + rp1 * Math.Sin(theta__F_N1 * (Math.PI / 180)) + u1
                    Temp = y17 * (1 / Math.Tan(theta__F_N1 * (Math.PI / 180))) / x17
                    ' The growing step is proportional to M_et: 0.005*M_et per pass. The shrinking
                    ' step above is a fixed 0.001.
                    lbu1 = lbu1 + (0.005 * M_et)
                Loop
            End If



            ' Gear 2 repeats the gear 1 search with its own radii. Its shrinking step is 0.002
            ' instead of 0.001.
            h2 = h_fm2 - rp2 'Eq-60
            s2 = 0.5 * K7 + h_fm2 * Math.Tan(Alpha_n * (Math.PI / 180)) + rp2 * (1 / Math.Cos(Alpha_n * (Math.PI / 180)) - Math.Tan(Alpha_n * (Math.PI / 180)))
            lbu2 = s2 + h2
            theta_q2 = 57.2958 * lbu2 / R_mpn2
            ds2 = lbu2 - s2
            u2 = h2 * Math.Cos(theta_q2 * (Math.PI / 180)) - ds2 * Math.Sin(theta_q2 * (Math.PI / 180)) 'Eq-61
            w2 = h2 * Math.Sin(theta_q2 * (Math.PI / 180)) + ds2 * Math.Cos(theta_q2 * (Math.PI / 180)) 'Eq-62
            'theta_F2' Direction of normal at point N
            theta__F_N2 = Math.Atan(u2 / w2)
            theta__F_N2 = theta__F_N2 * (180 / Math.PI)
            'Eq -D.64
            y18 = R_mpn2 * Math.Sin(theta_q2 * (Math.PI / 180)) - rp2 * Math.Cos(theta__F_N2 * (Math.PI / 180)) - w2
            'Eq-65-2
            x18 = x10 + R_mpn2 * (1 - Math.Cos(theta_q2 * (Math.PI / 180))) + rp2 * Math.Sin(theta__F_N2 * (Math.PI / 180)) + u2

            Temp = y18 * (1 / Math.Tan(theta__F_N2 * (Math.PI / 180))) / x18
            If Temp > 2 Then
                Do While Temp > 2
                    theta_q2 = 57.2958 * lbu2 / R_mpn2
                    ds2 = lbu2 - s2
                    u2 = h2 * Math.Cos(theta_q2 * (Math.PI / 180)) - ds2 * Math.Sin(theta_q2 * (Math.PI / 180)) 'Eq-61
                    w2 = h2 * Math.Sin(theta_q2 * (Math.PI / 180)) + ds2 * Math.Cos(theta_q2 * (Math.PI / 180)) 'Eq-62
                    'theta_F2' Direction of normal at point N
                    theta__F_N2 = Math.Atan(u2 / w2)
                    theta__F_N2 = theta__F_N2 * (180 / Math.PI)
                    'Eq -D.64
                    y18 = R_mpn2 * Math.Sin(theta_q2 * (Math.PI / 180)) - rp2 * Math.Cos(theta__F_N2 * (Math.PI / 180)) - w2
                    'Eq-65-2
                    x18 = x10 + R_mpn2 * (1 - Math.Cos(theta_q2 * (Math.PI / 180))) + rp2 * Math.Sin(theta__F_N2 * (Math.PI / 180)) + u2
                    Temp = y18 * (1 / Math.Tan(theta__F_N2 * (Math.PI / 180))) / x18
                    lbu2 = lbu2 - 0.002
                Loop
            Else
                TempLimit = 2
                Do While TempLimit > Temp
                    theta_q2 = 57.2958 * lbu2 / R_mpn2
                    ds2 = lbu2 - s2
                    u2 = h2 * Math.Cos(theta_q2 * (Math.PI / 180)) - ds2 * Math.Sin(theta_q2 * (Math.PI / 180)) 'Eq-61
                    w2 = h2 * Math.Sin(theta_q2 * (Math.PI / 180)) + ds2 * Math.Cos(theta_q2 * (Math.PI / 180)) 'Eq-62
                    'theta_F2' Direction of normal at point N
                    theta__F_N2 = Math.Atan(u2 / w2)
                    theta__F_N2 = theta__F_N2 * (180 / Math.PI)
                    'Eq -D.64
                    y18 = R_mpn2 * Math.Sin(theta_q2 * (Math.PI / 180)) - rp2 * Math.Cos(theta__F_N2 * (Math.PI / 180)) - w2
                    'Eq-65-2
                    x18 = x10 + R_mpn2 * (1 - Math.Cos(theta_q2 * (Math.PI / 180))) + rp2 * Math.Sin(theta__F_N2 * (Math.PI / 180)) + u2
                    Temp = y18 * (1 / Math.Tan(theta__F_N2 * (Math.PI / 180))) / x18
                    lbu2 = lbu2 + (0.005 * M_et) 'Increase in distance to maxinum stress point
                Loop
            End If


            'Step 22: Calculate form factors YJ1 and YJ2 according to equations(D.16)
            X5 = (Math.Pow(y17, 2)) / x17
            X6 = (Math.Pow(y18, 2)) / x18
            'Form Factors

            Y1 = 2 / 3 * (1 / (M_et * (((1 / X5) - (Math.Tan(xsi1 * (Math.PI / 180)) / (3 * y17))))))
            Y2 = 2 / 3 * (1 / (M_et * (((1 / X6) - (Math.Tan(xsi2 * (Math.PI / 180)) / (3 * y18))))))

            ' The exponents are linear in Alpha_n, in degrees. Example: Alpha_n=20 gives X3=0.18,
            ' X4=0.15 and X7=0.45.
            X3 = 0.3254545 - 0.0072727 * Alpha_n
            X4 = 0.3318182 - 0.0090909 * Alpha_n
            X7 = 0.2681818 + 0.0090909 * Alpha_n

            ' Yf grows as the ratio of critical height to fillet radius, 2*y17/rp_pr1, rises and
            ' as the ratio 2*y17/x17 rises.
            Yf_1 = X3 + (2 * y17 / rp_pr1) ^ X4 * (2 * y17 / x17) ^ X7  ' Sub factor
            Yf_2 = X3 + (2 * y18 / rp_pr2) ^ X4 * (2 * y18 / x18) ^ X7


            'STEP 22: ISO 10300 PART - 4

            YK_1 = Y1 / Yf_1
            YK_2 = Y2 / Yf_2

            'STEP 22 :ISO 10300 PART - 4

            If S_VGama < 2.0 Then Y_inertia = 2 / S_VGama Else Y_inertia = 1.0 'Stress correction factor

            ' Y_NS is fixed at 1, so it has no effect on the YJ denominators.
            Y_NS = 1.0
            'Basic rack tooth profile factor(alpha_Fen=20')   Reference sec.8.7.1 No-3
            lbc1 = (b1 * GAlpha_n1 * A1 * (Math.Cos(Beta_mb * (Math.PI / 180))) ^ 2) / (K2 ^ 2)

            ' c1 and c2 are the distances on either side of the central length lbc1, offset by
            ' K4/cos(Beta_mb). Their signs select how lbd1 and lbd2 are set.
            c1 = (b1 - lbc1) / (2 * Math.Cos(Beta_mb * (Math.PI / 180))) + K4 / Math.Cos(Beta_mb * (Math.PI / 180))
            c2 = (b1 - lbc1) / (2 * Math.Cos(Beta_mb * (Math.PI / 180))) - K4 / Math.Cos(Beta_mb * (Math.PI / 180))

            ' If c1 and c2 are both negative, no branch runs and lbd1 and lbd2 keep their local
            ' default of 0. Then l_bm1 reduces to lbc1.
            If c1 >= 0 And c2 >= 0 Then
                lbd1 = c1
            ElseIf c1 >= 0 And c2 < 0 Then
                lbd1 = (b1 - lbc1) / (Math.Cos(Beta_mb * (Math.PI / 180)))
            ElseIf c1 < 0 And c2 >= 0 Then
                lbd1 = 0
            End If

            If c1 >= 0 And c2 >= 0 Then
                lbd2 = c2
            ElseIf c2 >= 0 And c1 < 0 Then
                lbd2 = (b1 - lbc1) / (Math.Cos(Beta_mb * (Math.PI / 180)))
            ElseIf c2 < 0 And c1 >= 0 Then
                lbd2 = 0
            End If

            ' Each side adds x17*cos(Beta_mb)*atan(lbd/x17). This grows with lbd but never exceeds
            ' x17*cos(Beta_mb)*PI/2.
            l_bm1 = ((x17 * Math.Cos(Beta_mb * (Math.PI / 180))) * (Math.Atan(lbd1 / x17) + Math.Atan(lbd2 / x17))) + lbc1
            lbc2 = (b2 * GAlpha_n2 * A2 * (Math.Cos(Beta_mb * (Math.PI / 180))) ^ 2) / (K3 ^ 2)
            c3 = (b2 - lbc2) / (2 * Math.Cos(Beta_mb * (Math.PI / 180))) + K5 / Math.Cos(Beta_mb * (Math.PI / 180))
            c4 = (b2 - lbc2) / (2 * Math.Cos(Beta_mb * (Math.PI / 180))) - K5 / Math.Cos(Beta_mb * (Math.PI / 180))

            If c3 >= 0 And c4 >= 0 Then
                lbd3 = c3
            ElseIf c3 >= 0 And c4 < 0 Then
                lbd3 = (b2 - lbc2) / (Math.Cos(Beta_mb * (Math.PI / 180)))
            ElseIf c3 < 0 And c4 >= 0 Then
                lbd3 = 0
            End If

            If c3 >= 0 And c4 >= 0 Then
                lbd4 = c4
            ElseIf c4 >= 0 And c3 < 0 Then
                lbd4 = (b2 - lbc2) / (Math.Cos(Beta_mb * (Math.PI / 180)))
            ElseIf c4 < 0 And c3 >= 0 Then
                lbd4 = 0
            End If

            l_bm2 = ((x18 * Math.Cos(Beta_mb * (Math.PI / 180))) * (Math.Atan(lbd3 / x18) + Math.Atan(lbd4 / x18))) + lbc2


            ' YJ scales YK by x11, l_bm1 and M_mt/M_et, divided by the face width, the pitch
            ' radius and Y_inertia. Example: with Y_inertia=1.25, both YJ values drop by 20%.
            YJ_1 = (((YK_1 * x11) * l_bm1) * M_mt) / (Y_NS * Y_inertia * R_mpt1 * b1 * M_et)
            YJ_2 = (((YK_2 * x12) * l_bm2) * M_mt) / (Y_NS * Y_inertia * R_mpt2 * b2 * M_et)
        End If
L0:
    End Function

#End Region


End Module
