' Sizes a bevel gear pair and passes it to bending or pitting strength routines, keeping every
' intermediate value in module-level fields that later calls read. A_CALCULATE opens the database
' connection for the chosen standard. EX_Calculate_1 then picks a route by inputs.SC2 and builds
' the outputs from module state and CalFlag. Route 1 or 2 uses the given transverse module; route
' 3 walks the tabulated modules until a strength routine leaves Str_flag nonzero. Both routes
' derive cone angles, cone distances, mean modules and virtual-gear geometry in the same order
' before the strength call, and record problems as codes in FailureString.
Imports System.Data.SQLite
Imports SEERCommon

Partial Module BevelGearAdv_Cal
    Private Const PI As Double = 3.141592653589793
    ''' <summary>
    ''' Opened for each call in A_CALCULATE, then closed and released there after the calculation;
    ''' EX_CG3_SC1 runs its module query on it.
    ''' </summary>
    Private rado As New SQLiteConnection
    Private DbFilePath, DbPath, DbDriver, PartFilePath, qstr As String
    Private dbObj As New SEERDataBaseClass("DTSEERV19")
    Private regionalObj As New SEERReginalSetttingsClass("DTSEERV19")
    Private ZV_P, ZV_G As Double
    Private Z1, Z1_cal, Z2_cal, Z2, SAlpha_1, SAlpha_2, SAlpha_n As Double
    Private m, mn, mt, d1, d2, Da1, Da2, Da2_Int, Dw1, Dw2, Dw2_int, Db1, Db2, Db2_Int As Double
    Private Dr1, Dr2, Dr2_Int, Beta, Alpha_w, Alpha_wt, Beta_B As Double
    Private Alpha_a1, Alpha_a2, inv_Alpha_t, inv_Alpha_a1, inv_Alpha_a2, inv_Alpha_w, inv_Alpha_wt As Double
    Private Tau_1, Tau_2, Alpha_ta1, Alpha_ta2, Beta_a1, Beta_a2, Alpha_an1, Alpha_an2, Phi1, Phi2 As Double
    Private a, a_given As Double
    Private hao1, hao2, hk1, hk2, hFa1, hFa2 As Double
    Private Alpha_pro1, Alpha_pro2, Rho_ao1, Rho_ao2, SFn1, SFn2, Rho_F1, Rho_F2 As Double
    Private ToothThk1, ToothThk2, ChordLen1, ChordLen2, ChordH1, ChordH2 As Double
    Private ChordalDimension1, ChordalDimension2, SFn1_mn, SFn2_mn, hfa1_mn, hfa2_mn As Double
    Private F_PinAllow, F_GearAllow, Tooth_PinAllow, Tooth_GearAllow, Ft_pin, Ft_gear, Ft_pinAllow_last, Ft_gearAllow_last As Double
    Private Sigma_Hlim1, Sigma_Hlim2, Sigma_Flim1, Sigma_Flim2, Sigma_HO1, Sigma_H1, sigma_HP1, Sigma_HO2 As Double
    Private Sigma_H2, sigma_HP2, Sigma_F1, Sigma_F2 As Double
    Private Sigma_FO1, Sigma_FO2, Sigma_FP1, Sigma_FP2 As Double
    Private KA, KV, KH_alpha, KH_beta, ZE, Z_sigma, Z_beta, ZNT, Zlub1, Zlub2, Czl1, Czl2, v50, zv1, zv2, Czv1, Czv2 As Double
    Private ZW1, ZW2, HB1, HB2, ZS1, ZS2, ZR1, ZR2 As Double
    Private Levis_F1, Levis_F2, Mu1, Mu2, CV As Double
    Private FS_PinPit, FS_gearPit As Double, FS_PinPit_last, FS_gearPit_last As Object, FS_Pinbend, FS_Gearbend, FS_Pinbend_last, FS_Gearbend_last As Double
    Private KF_alpha, KF_beta, YNT_1, YNT_2, YFa1, YFa2, YSa1, YSa2, Ydelta_1, Ydelta_2, Yx1, Yx2, YR, YK1, YK2 As Double
    Private La1, La2, qn1, qn2, Y_sigma, Y_beta, Yn1, Yn2, YR1, YR2, YS1, YS2 As Double
    Private x1, x2, T_cor As Double
    Dim W1, W2, W3, W4, W5, W6 As Double
    Private mt_last_1, mt_last_2, Z1_last, Z2_last As Double
    Dim Var_1, Var_2, Var_3, Var_4 As Double
    Dim tempStr, str1 As String
    Private Flag_1 As Double
    Private Flag_Bend As Short
    Private Flag_Pitting As Short
    ''' <summary>
    ''' Read after each strength check in EX_CG3_SC1; a nonzero value stops the module search.
    ''' </summary>
    Private Str_flag As Short
    Private T As Short
    Private C_Gama, C_dash, Y_p, Y_alpha, Y_alpha1, Y_alpha2 As Double
    Private fp_t, fptP, fpbP, fptG, fpbG, F_bx, F_by, FH_beta As Double
    Private GearAccuracy, RefDiaRange, ModuleRange, FaceWidthRange As Short
    ''' <summary>
    ''' The adapter, data set and command below serve the module query in EX_CG3_SC1.
    ''' </summary>
    Private DataAdapter1 As New SQLiteDataAdapter
    Private DataSet1 As New DataSet
    Private SqlCommand As New SQLiteCommand
    Private GlobeArr(10) As Double
    Private Arr_AlphaInvolute(5000) As Double
    Private u_given, u_Act, GR_act, N_E1, PW, TQ_1, TQ_2, N1, N2, vmt_1, vmt_2, Fmt_1, Fmt_2 As Double
    Private u, u_v, Z_1, Z_2, ZV_1, ZV_2, ZV_n1, ZV_n2, b, b1, b2, b_eff, M_mn, M_et, M_mt, M_en, P_et As Double
    Private h_fo1, h_ao1, h_fo2, h_ao2, h_am1, h_fm1, h_am2, h_fm2, d_a1, d_a2, d_f1, d_f2, d_m1, d_m2, d_e1, d_e2, d_b1, d_b2 As Double
    Private d_v1, d_v2, d_vn1, d_vn2, d_va1, d_va2, d_van1, d_van2, d_vb1, d_vb2, d_vbn1, d_vbn2, d_vf1, d_vf2 As Double
    Private a_v, a_vn, R_m1, R_e1, R_m2, R_e2, Sigma, Delta_1, Delta_2, Delta_a1, Delta_a2, Delta_f1, Delta_f2 As Double
    Private Theta_a1, Theta_a2, Theta_f1, Theta_f2, Alpha_t, Alpha_n, inv_Alpha_n, Alpha_vt, AlphaFa_n1, AlphaFa_n2 As Double
    Private Beta_m, Beta_vb, x_hm1, x_hm2, x_sm1, x_sm2, Sa_mn1, Sa_mn2, S_mn1, S_mn2, ToothHeightP, ToothHeightG, Cont_ratio As Double
    Private G_VAlpha, G_VAlpha_n, S_VAlpha, S_VAlpha_n, S_VBeta, S_VGama As Double
    Private ZH, Z_MB, f, f_t, f_m, f_r, f_max, l_bt, l_bm, lbm, l_br, PStar_t, PStar_m, PStar_r, AStar_t, AStar_m, AStar_r As Double
    Private Z_LS, Y_LS, Z_K, Y_K, P_e, P_mbn1, P_mbn2, P_mn1, P_mn2, R_mpt1, R_mpt2, R_mpn1, R_mpn2, R_mbn1, R_mbn2, R_mne1, R_mne2 As Double
    Private ZI, GAlpha_n, GAlpha_n1, GAlpha_n2, P2, Kz, Beta_mb, Y_theta, K_theta, Y_z, Z_z, K_o, K_s, Z_Geo As Double
    Private d_w1, K_B, Y_J, Z_x, Z_xc, Y_x, Y_b, Y_I, YJ_1, YJ_2, YK_1, YK_2, Yf_1, Yf_2, Y_inertia, Y1, Y2, Sigma_NI As Double
    Dim Db1_flag As Short
    Private a_last, mt_last, a_last_1, a_last_2 As Double
    ''' <summary>
    ''' Each failure number is appended with "##" after it, so codes 2 and then 9 add "2##9##".
    ''' </summary>
    Dim FailureNumber As Integer, FailureString As String
    ''' <summary>
    ''' Set to 0 at the start of each route and to 1 on a runtime error or a nonpositive virtual
    ''' tooth count; EX_Calculate_1 passes it to GetOutputs_All.
    ''' </summary>
    Dim CalFlag As Short

    ''' <summary>
    ''' Creates fresh settings and database objects, opens the connection named by
    ''' inputs.Stdchoosen, and returns Nothing when no connection is obtained. The connection must
    ''' be open before EX_Calculate_1 runs, because route 3 queries it. Afterwards the connection is
    ''' closed and all three objects are released, so each call starts from new objects.
    ''' </summary>
    Public Function A_CALCULATE(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts


        regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
        dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")
        rado = dbObj.OpenConnection(inputs.Stdchoosen)

        If IsNothing(rado) Then
            If rado IsNot Nothing AndAlso rado.State = ConnectionState.Open Then rado.Close()
            Return Nothing
        End If


        ' Called before the route runs; each route calls it again at its own start.
        CLEAR_ALL_VAR()
        A_CALCULATE = EX_Calculate_1(inputs)

        If rado.State = ConnectionState.Open Then
            rado.Close()
        End If

        rado = Nothing
        regionalObj = Nothing
        dbObj = Nothing

    End Function

    ''' <summary>
    ''' Dispatches on inputs.SC2: 1 or 2 takes the given-module route, 3 takes the module search,
    ''' and any other value skips both. The route's own return value is ignored; the result is built
    ''' by GetOutputs_All from module fields and CalFlag. An error before that line leaves the
    ''' function with its default return value.
    ''' </summary>
    Private Function EX_Calculate_1(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts
        On Error GoTo err
        If inputs.SC2 = 1 Or inputs.SC2 = 2 Then
            EX_CG1_SC1(inputs)
        ElseIf inputs.SC2 = 3 Then
            EX_CG3_SC1(inputs)
        End If
        EX_Calculate_1 = GetOutputs_All(inputs, CalFlag)
        Exit Function
err:
    End Function

    ''' <summary>
    ''' Computes the geometry from the given transverse module M_et, then runs the strength check
    ''' chosen by inputs.SC (1 bending, 2 pitting, otherwise none). Results reach the caller through
    ''' module fields.
    ''' </summary>
    Private Function EX_CG1_SC1(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts
        On Error GoTo err

        CLEAR_ALL_VAR()
        CalFlag = 0

        Dim TermA, TermB As Double
        TermA = 0
        TermB = 0
        u = inputs.GearRatio
        Z1 = inputs.Teeth_1
        Z2 = inputs.Teeth_2
        Beta_m = inputs.HelixAng
        Sigma = inputs.ShaftAngle
        b1 = inputs.FaceWidth
        M_et = inputs.TanModule
        Alpha_t = inputs.TanAng
        ' Normal pressure angle from tan αn = tan αt·cos βm, so it equals αt when βm = 0. Beta_vb
        ' below is arcsin(sin βm·cos αn) written as an arctangent.
        Alpha_n = Math.Atan(Math.Tan(Alpha_t * PI / 180) * Math.Cos(Beta_m * PI / 180)) * 180 / PI
        TermA = Math.Tan(Alpha_t * PI / 180) / Math.Cos(Beta_m * PI / 180)
        Alpha_vt = Math.Atan(TermA) * 180 / PI
        TermB = Math.Sin(Beta_m * PI / 180) * Math.Cos(Alpha_n * PI / 180)
        Beta_vb = Math.Atan(TermB / Math.Sqrt(-TermB * TermB + 1)) * 180 / PI

        ' Pinion pitch cone angle from tan δ1 = sin Σ/(cos Σ + u). For Σ = 90 and u = 2, tan δ1 =
        ' 0.5, so δ1 ≈ 26.565° and δ2 ≈ 63.435°.
        TermA = Math.Sin(Sigma * PI / 180) / (Math.Cos(Sigma * PI / 180) + u)      'delta1
        Delta_1 = Math.Atan(TermA) * 180 / PI
        Delta_2 = Sigma - Delta_1
        ' A gear cone angle above 89° only records failure code 2; the calculation goes on.
        If Delta_2 > 89 Then
            EX_CG1_SC1.txtStrCheck = False
            FailureNumber = 2 'an issue 'input
            FailureString = FailureString & FailureNumber & "##"
        End If
        d_e1 = Z1 * M_et
        d_e2 = Z2 * M_et

        d_b1 = d_e1 * Math.Cos(Alpha_t * PI / 180)
        d_b2 = d_e2 * Math.Cos(Alpha_t * PI / 180)
        ' Outer cone distance is half the outer pitch diameter over sin δ. For example, Z1 = 20,
        ' M_et = 4 and δ1 = 26.565° give d_e1 = 80 and R_e1 ≈ 89.44.
        R_e1 = 0.5 * d_e1 / Math.Sin(Delta_1 * PI / 180)
        R_e2 = 0.5 * d_e2 / Math.Sin(Delta_2 * PI / 180)
        ' Mean cone distance uses the uncapped input width, because the cap below needs M_mn,
        ' which depends on R_m1. Both members subtract the same width.
        R_m1 = R_e1 - b1 / 2
        R_m2 = R_e2 - b1 / 2



        ' Mean modules scale M_et by R_m1/R_e1. In the example with width 30, R_m1 ≈ 74.44 and
        ' M_mt ≈ 3.329, which equals M_mn when βm = 0.
        M_mt = R_m1 / R_e1 * M_et
        M_mn = M_mt * Math.Cos(Beta_m * PI / 180)

        ' Face width is capped at nine mean normal modules. In the example, 9 × 3.329 ≈ 29.96 <
        ' 30, so both widths become 29.96.
        If inputs.FaceWidth > (9 * M_mn) Then
            b1 = (9 * M_mn)
            b2 = b1
        Else
            b1 = inputs.FaceWidth
            b2 = inputs.FaceWidth
        End If
        M_en = M_et * Math.Cos(Beta_m * PI / 180) ' Normal Module at side e(Large end)
        'Pressure Angle and Helix angle outside valve region

        'ToothHt_ExternalSpur
        Dim scaleProp = GearScale.Scale(CInt(inputs.Teeth_1))

        ' Addendum and whole depth proportions are looked up by pinion tooth count. Each member
        ' below takes its own addendum, and the whole depth less it as its dedendum.
        h_ao1 = scaleProp("PinionAddendum") * M_et
        h_fo1 = scaleProp("WholeDepth") * M_et - h_ao1
        h_ao2 = scaleProp("GearAddendum") * M_et
        h_fo2 = scaleProp("WholeDepth") * M_et - h_ao2
        ' Tip and root diameters add or subtract twice the addendum or dedendum, projected onto
        ' the diameter by cos δ.
        d_a1 = d_e1 + 2 * h_ao1 * Math.Cos(Delta_1 * PI / 180)
        d_a2 = d_e2 + 2 * h_ao2 * Math.Cos(Delta_2 * PI / 180)
        d_f1 = d_e1 - 2 * h_fo1 * Math.Cos(Delta_1 * PI / 180)
        d_f2 = d_e2 - 2 * h_fo2 * Math.Cos(Delta_2 * PI / 180)


        ' Mean pitch diameter; because M_mn/cos βm is M_mt, this equals Z·M_mt.
        d_m1 = M_mn * Z1 / Math.Cos(Beta_m * PI / 180)
        d_m2 = M_mn * Z2 / Math.Cos(Beta_m * PI / 180)

        ' Must run after the modules and diameters above. The lines below read ZV_1, u_v, d_v1,
        ' d_va1, d_v2, d_va2 and S_VAlpha, none of which this method assigns.
        Cal_ContactRatio(inputs)

        ' Virtual tooth counts in the normal section. The gear's count is the pinion's scaled by
        ' u_v, and d_vn2 follows the same ratio.
        ZV_n1 = ZV_1 / (Math.Cos(Beta_vb * PI / 180) ^ 2 * Math.Cos(Beta_m * PI / 180))
        ZV_n2 = u_v * ZV_n1

        'G_VAlpha[Normal]

        d_vn1 = ZV_n1 * M_mn
        d_vn2 = u_v * d_vn1

        a_vn = (d_vn1 + d_vn2) / 2

        ' Normal-section tip diameters keep the same tip-to-pitch difference as the transverse
        ' virtual gears.
        d_van1 = d_vn1 + d_va1 - d_v1
        d_van2 = d_vn2 + d_va2 - d_v2
        d_vbn1 = d_vn1 * Math.Cos(Alpha_n * PI / 180)
        d_vbn2 = d_vn2 * Math.Cos(Alpha_n * PI / 180)


        TermA = ((d_van1) ^ 2 - (d_vbn1) ^ 2) ^ 0.5
        TermB = ((d_van2) ^ 2 - (d_vbn2) ^ 2) ^ 0.5

        ' Length of path of contact in the normal section: half the sum of the two tip-circle
        ' tangent lengths to the base circles, minus a_vn·sin αn.
        G_VAlpha_n = (TermA + TermB) / 2 - (a_vn * Math.Sin(Alpha_n * PI / 180))
        S_VAlpha_n = S_VAlpha / (Math.Cos(Beta_vb * PI / 180) ^ 2)

        'Normal chordal tooth thickness

        x_sm1 = inputs.ToothThkModCoeff
        x_sm2 = -x_sm1
        ' Tooth thickness is M_en times (π/2 + 2·x_hm·tan αn + x_sm); with zero coefficients it is
        ' half the normal pitch at the outer end.
        Sa_mn1 = M_en * ((PI / 2) + (2 * x_hm1 * Math.Tan(Alpha_n * PI / 180)) + x_sm1)
        Sa_mn2 = M_en * ((PI / 2) + (2 * x_hm2 * Math.Tan(Alpha_n * PI / 180)) + x_sm2)
        AlphaFa_n1 = 20
        TermA = (Sa_mn1) * Math.Sin(AlphaFa_n1 * PI / 180)
        TermB = ((d_van1) * Math.Cos(AlphaFa_n1 * PI / 180)) - d_vbn1
        Dim C As Double
        C = TermB - TermA
        ' Steps the angle up from 20° by 0.1° until C = (d_van1·cos α − d_vbn1) − Sa_mn1·sin α
        ' drops below 0.1. C falls as the angle grows. The angle left after the loop is 0.1° past
        ' the one last tested, and it stays 20° if C is already below 0.1 there. Format rounds the
        ' angle to three decimals before each test.
        Do While C >= 0.1
            AlphaFa_n1 = Format(AlphaFa_n1, "0.000")
            TermA = (Sa_mn1) * Math.Sin(AlphaFa_n1 * PI / 180)
            TermB = ((d_van1) * Math.Cos(AlphaFa_n1 * PI / 180)) - d_vbn1
            C = TermB - TermA
            AlphaFa_n1 = AlphaFa_n1 + 0.1
        Loop

        ' AlphaFa_n2 searching
        AlphaFa_n2 = 20
        TermA = (Sa_mn2) * Math.Sin(AlphaFa_n2 * PI / 180)
        TermB = ((d_van2) * Math.Cos(AlphaFa_n2 * PI / 180)) - d_vbn2
        C = TermB - TermA
        Do While C >= 0.1
            AlphaFa_n2 = Format(AlphaFa_n2, "0.000")
            TermA = (Sa_mn2) * Math.Sin(AlphaFa_n2 * PI / 180)
            TermB = ((d_van2) * Math.Cos(AlphaFa_n2 * PI / 180)) - d_vbn2
            C = TermB - TermA
            AlphaFa_n2 = AlphaFa_n2 + 0.1
        Loop
        ' A nonpositive virtual tooth count flags code 9 and CalFlag = 1, then leaves before any
        ' strength check. The outputs built here are not kept, since EX_Calculate_1 builds them
        ' again from CalFlag.
        If ZV_n1 <= 0 Or ZV_n2 <= 0 Then
            FailureNumber = 9 ' input value is lessthan 1, tooth value can not lessthan 1
            FailureString = FailureString & FailureNumber & "##"
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Exit Function
        End If

        ' inputs.SC chooses the strength check; any other value returns with the geometry only.
        If inputs.SC = 1 Then           'BEVEL GEAR BEND
            EX_CG1_SC1 = getBend_strength(inputs)
        ElseIf inputs.SC = 2 Then           'BEVEL GEAR PITTING
            EX_CG1_SC1 = getStrength_ISO_SC1_CG1(inputs)
        End If

        Exit Function

' Any runtime error in the route ends it with CalFlag = 1, which EX_Calculate_1 then passes to
' GetOutputs_All.
err:
        CalFlag = 1
    End Function

    ''' <summary>
    ''' Searches the tabulated transverse modules for a suitable one. For each candidate it repeats
    ''' the geometry of EX_CG1_SC1, but with fixed tooth proportions instead of the scale lookup.
    ''' The search stops at the first module after which Str_flag is nonzero; otherwise module state
    ''' holds the last candidate tried.
    ''' </summary>
    Private Function EX_CG3_SC1(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs) As clsBevelGearC.Struct_BevelGearOutPuts
        On Error GoTo err

        CLEAR_ALL_VAR()
        CalFlag = 0

        Dim TermA, TermB, C As Double
        TermA = 0
        TermB = 0
        C = 0
        u = inputs.GearRatio
        Z1 = inputs.Teeth_1
        Z2 = inputs.Teeth_2
        Beta_m = inputs.HelixAng
        Sigma = inputs.ShaftAngle
        b1 = inputs.FaceWidth
        Alpha_t = inputs.TanAng
        Alpha_n = Math.Atan(Math.Tan(Alpha_t * PI / 180) * Math.Cos(Beta_m * PI / 180)) * 180 / PI
        TermA = Math.Tan(Alpha_t * PI / 180) / Math.Cos(Beta_m * PI / 180)
        Alpha_vt = Math.Atan(TermA) * 180 / PI
        TermB = Math.Sin(Beta_m * PI / 180) * Math.Cos(Alpha_n * PI / 180)
        Beta_vb = Math.Atan(TermB / Math.Sqrt(-TermB * TermB + 1)) * 180 / PI

        TermA = Math.Sin(Sigma * PI / 180) / (Math.Cos(Sigma * PI / 180) + u)      'delta1
        Delta_1 = Math.Atan(TermA) * 180 / PI
        Delta_2 = Sigma - Delta_1

        ' Checked once, before the search, because the cone angles do not depend on the module.
        If Delta_2 > 89 Then
            EX_CG3_SC1.txtStrCheck = False
            FailureNumber = 2 'an issue 'input
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Candidate modules come from the BevelGears table, limited to 0.5–50, and are tried in
        ' the order the query returns them.
        qstr = "select TanModule from BevelGears where TanModule >= 0.5 and TanModule <= 50"
        SqlCommand.Connection = rado
        SqlCommand.CommandText = qstr
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        Dim FailureString_cone As String = FailureString
        For i = 0 To DataSet1.Tables(0).Rows.Count - 1
            ' Cleared for each candidate, so only the last module's failure codes survive. The
            ' cone-angle code set above is kept.
            FailureString = FailureString_cone
            M_et = DataSet1.Tables(0).Rows(i)(0)
            ' Modules under 2 are skipped, so only modules from 2 to 50 are tried.
            If M_et < 2 Then GoTo a1
            d_e1 = Z1 * M_et
            d_e2 = Z2 * M_et

            d_b1 = d_e1 * Math.Cos(Alpha_t * PI / 180)
            d_b2 = d_e2 * Math.Cos(Alpha_t * PI / 180)
            R_e1 = 0.5 * d_e1 / Math.Sin(Delta_1 * PI / 180)
            R_e2 = 0.5 * d_e2 / Math.Sin(Delta_2 * PI / 180)
            ' Both members use the input face width here.
            R_m1 = R_e1 - inputs.FaceWidth / 2
            R_m2 = R_e2 - inputs.FaceWidth / 2

            ' A face width more than twice either outer cone distance gives a negative mean cone
            ' distance, and that candidate is skipped.
            If (R_m1 < 0 Or R_m2 < 0) Then GoTo a1

            M_mt = R_m1 / R_e1 * M_et
            M_mn = M_mt * Math.Cos(Beta_m * PI / 180)

            If inputs.FaceWidth > (9 * M_mn) Then
                b1 = (9 * M_mn)
                b2 = b1
            Else
                b1 = inputs.FaceWidth
                b2 = inputs.FaceWidth
            End If

            M_en = M_et * Math.Cos(Beta_m * PI / 180) ' Normal Module at side e(Large end)

            'Pressure Angle and Helix angle outside valve region
            h_fo1 = 1.25 * M_en
            ' Heights use M_en (addendum 1.0, dedendum 1.25), while the tip and root diameters
            ' below use M_et with factors 1 and 1.2. For Z1 = 20, M_et = 3 and δ1 = 26.565°, d_a1
            ' = 60 + 6 × 0.894 ≈ 65.37.
            h_ao1 = M_en
            h_fo2 = h_fo1
            h_ao2 = h_ao1
            d_a1 = d_e1 + 2 * M_et * Math.Cos(Delta_1 * PI / 180)
            d_a2 = d_e2 + 2 * M_et * Math.Cos(Delta_2 * PI / 180)
            d_f1 = d_e1 - 2 * (1.2 * M_et) * Math.Cos(Delta_1 * PI / 180)
            d_f2 = d_e2 - 2 * (1.2 * M_et) * Math.Cos(Delta_2 * PI / 180)

            d_m1 = M_mn * Z1 / Math.Cos(Beta_m * PI / 180)
            d_m2 = M_mn * Z2 / Math.Cos(Beta_m * PI / 180)

            Cal_ContactRatio(inputs)

            ZV_n1 = ZV_1 / (Math.Cos(Beta_vb * PI / 180) ^ 2 * Math.Cos(Beta_m * PI / 180))
            ZV_n2 = u_v * ZV_n1
            'G_VAlpha[Normal]

            d_vn1 = ZV_n1 * M_mn
            d_vn2 = u_v * d_vn1

            a_vn = (d_vn1 + d_vn2) / 2

            d_van1 = d_vn1 + d_va1 - d_v1
            d_van2 = d_vn2 + d_va2 - d_v2
            d_vbn1 = d_vn1 * Math.Cos(Alpha_n * PI / 180)
            d_vbn2 = d_vn2 * Math.Cos(Alpha_n * PI / 180)

            TermA = ((d_van1) ^ 2 - (d_vbn1) ^ 2) ^ 0.5
            TermB = ((d_van2) ^ 2 - (d_vbn2) ^ 2) ^ 0.5

            G_VAlpha_n = (TermA + TermB) / 2 - (a_vn * Math.Sin(Alpha_n * PI / 180))
            S_VAlpha_n = S_VAlpha / (Math.Cos(Beta_vb * PI / 180) ^ 2)

            'Normal chordal tooth thickness

            x_sm1 = inputs.ToothThkModCoeff
            x_sm2 = -x_sm1
            ' Same value as computed above; the thickness uses M_en as in the given-module route.
            M_en = M_et * Math.Cos(Beta_m * PI / 180)
            Sa_mn1 = M_en * ((PI / 2) + (2 * x_hm1 * Math.Tan(Alpha_n * PI / 180)) + x_sm1)
            Sa_mn2 = M_en * ((PI / 2) + (2 * x_hm2 * Math.Tan(Alpha_n * PI / 180)) + x_sm2)

            AlphaFa_n1 = 20
            TermA = (Sa_mn1) * Math.Sin(AlphaFa_n1 * PI / 180)
            TermB = ((d_van1) * Math.Cos(AlphaFa_n1 * PI / 180)) - d_vbn1
            C = TermB - TermA
            Do While C >= 0.1
                AlphaFa_n1 = Format(AlphaFa_n1, "0.000")
                TermA = (Sa_mn1) * Math.Sin(AlphaFa_n1 * PI / 180)
                TermB = ((d_van1) * Math.Cos(AlphaFa_n1 * PI / 180)) - d_vbn1
                C = TermB - TermA
                AlphaFa_n1 = AlphaFa_n1 + 0.1
            Loop

            ' AlphaFa_n2 searching
            AlphaFa_n2 = 20
            TermA = (Sa_mn2) * Math.Sin(AlphaFa_n2 * PI / 180)
            TermB = ((d_van2) * Math.Cos(AlphaFa_n2 * PI / 180)) - d_vbn2
            C = TermB - TermA
            Do While C >= 0.1
                AlphaFa_n2 = Format(AlphaFa_n2, "0.000")
                TermA = (Sa_mn2) * Math.Sin(AlphaFa_n2 * PI / 180)
                TermB = ((d_van2) * Math.Cos(AlphaFa_n2 * PI / 180)) - d_vbn2
                C = TermB - TermA
                AlphaFa_n2 = AlphaFa_n2 + 0.1
            Loop
            ' Leaves the whole search, not just this candidate.
            If ZV_n1 <= 0 Or ZV_n2 <= 0 Then
                FailureNumber = 9 ' input value is lessthan 1, tooth value can not lessthan 1
                FailureString = FailureString & FailureNumber & "##"
                CalFlag = 1
                GetOutputs_All(inputs, CalFlag)
                Exit Function
            End If

            ' Only the pitting result is assigned as the return value, and the caller ignores it
            ' either way. Str_flag, which this method does not assign, is read after each check to
            ' decide whether the search stops.
            If inputs.SC = 1 Then           'BEVEL GEAR BEND
                getBend_strength(inputs)
                If Str_flag <> 0 Then
                    Exit For
                End If
            ElseIf inputs.SC = 2 Then           'BEVEL GEAR PITTING
                EX_CG3_SC1 = getStrength_ISO_SC1_CG1(inputs)
                If Str_flag <> 0 Then
                    Exit For
                End If
            End If
' Skipped candidates jump here and move on to the next row.
a1:
        Next i
        Exit Function
err:
        CalFlag = 1
    End Function
End Module
