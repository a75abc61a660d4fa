' Resets the shared state of the bevel gear calculation to a blank starting point, so that a run
' started after it carries no values from an earlier run. CLEAR_ALL_VAR writes zero into every
' numeric variable it names and the empty string into the string variables. It also zeroes the
' first eleven slots of GlobeArr and clears the failure number and failure text. None of these
' variables are declared here, so any variable added to the calculation stays uncleared until it
' is listed in this sub.
Imports SEERCommon

Partial Module BevelGearAdv_Cal

#Region "Common Variable decleration"

    ''' <summary>
    ''' Uses plain assignments and no branches, so every listed variable ends at 0 or "" whatever
    ''' its previous value was. Grouped assignments on one line are independent, so their order does
    ''' not matter.
    ''' </summary>
    Public Sub CLEAR_ALL_VAR()
        ZV_P = 0 : ZV_G = 0
        Z1 = 0 : Z1_cal = 0 : Z2_cal = 0 : Z2 = 0
        SAlpha_1 = 0 : SAlpha_2 = 0 : SAlpha_n = 0
        m = 0 : mn = 0 : mt = 0
        d1 = 0 : d2 = 0
        Da1 = 0 : Da2 = 0 : Da2_Int = 0
        Dw1 = 0 : Dw2 = 0 : Dw2_int = 0
        Db1 = 0 : Db2 = 0 : Db2_Int = 0
        Dr1 = 0 : Dr2 = 0 : Dr2_Int = 0
        Beta = 0 : Alpha_w = 0 : Alpha_wt = 0
        Beta_B = 0
        Alpha_a1 = 0 : Alpha_a2 = 0
        inv_Alpha_t = 0 : inv_Alpha_a1 = 0 : inv_Alpha_a2 = 0 : inv_Alpha_w = 0 : inv_Alpha_wt = 0
        Tau_1 = 0 : Tau_2 = 0 : Alpha_ta1 = 0 : Alpha_ta2 = 0 : Beta_a1 = 0 : Beta_a2 = 0 : Alpha_an1 = 0 : Alpha_an2 = 0

        Phi1 = 0 : Phi2 = 0
        a = 0 : a_given = 0
        hao1 = 0 : hao2 = 0
        hk1 = 0 : hk2 = 0
        hFa1 = 0 : hFa2 = 0
        Alpha_pro1 = 0 : Alpha_pro2 = 0
        Rho_ao1 = 0 : Rho_ao2 = 0
        SFn1 = 0 : SFn2 = 0
        Rho_F1 = 0 : Rho_F2 = 0
        ToothThk1 = 0 : ToothThk2 = 0
        ChordLen1 = 0 : ChordLen2 = 0
        ChordH1 = 0 : ChordH2 = 0
        ChordalDimension1 = 0 : ChordalDimension2 = 0
        SFn1_mn = 0 : SFn2_mn = 0
        hfa1_mn = 0 : hfa2_mn = 0
        F_PinAllow = 0 : F_GearAllow = 0
        Tooth_PinAllow = 0 : Tooth_GearAllow = 0
        Ft_pin = 0 : Ft_gear = 0
        ' The "_last" variables hold values carried from a previous step or iteration. They are
        ' zeroed so a new run cannot compare against, or fall back to, a figure from the last run.
        Ft_pinAllow_last = 0 : Ft_gearAllow_last = 0
        Sigma_Hlim1 = 0 : Sigma_Hlim2 = 0
        Sigma_Flim1 = 0 : Sigma_Flim2 = 0
        Sigma_HO1 = 0 : Sigma_H1 = 0 : sigma_HP1 = 0
        Sigma_HO2 = 0 : Sigma_H2 = 0 : sigma_HP2 = 0
        Sigma_F1 = 0 : Sigma_F2 = 0
        Sigma_FO1 = 0 : Sigma_FO2 = 0
        Sigma_FP1 = 0 : Sigma_FP2 = 0
        KA = 0 : KV = 0
        KH_alpha = 0 : KH_beta = 0
        ZE = 0 : Z_sigma = 0 : Z_beta = 0 : ZNT = 0
        Zlub1 = 0 : Zlub2 = 0 : Czl1 = 0 : Czl2 = 0
        v50 = 0 : zv1 = 0 : zv2 = 0 : Czv1 = 0 : Czv2 = 0
        ZW1 = 0 : ZW2 = 0
        HB1 = 0 : HB2 = 0
        ZS1 = 0 : ZS2 = 0
        ZR1 = 0 : ZR2 = 0
        Levis_F1 = 0 : Levis_F2 = 0
        Mu1 = 0 : Mu2 = 0
        CV = 0
        FS_PinPit = 0 : FS_gearPit = 0
        FS_Pinbend = 0 : FS_Gearbend = 0
        FS_Pinbend_last = 0 : FS_Gearbend_last = 0
        KF_alpha = 0 : KF_beta = 0
        YNT_1 = 0 : YNT_2 = 0
        YFa1 = 0 : YFa2 = 0
        YSa1 = 0 : YSa2 = 0
        Ydelta_1 = 0 : Ydelta_2 = 0
        Yx1 = 0 : Yx2 = 0 : YR = 0
        YK1 = 0 : YK2 = 0
        La1 = 0 : La2 = 0
        qn1 = 0 : qn2 = 0 : Y_sigma = 0 : Y_beta = 0
        Yn1 = 0 : Yn2 = 0
        YR1 = 0 : YR2 = 0
        YS1 = 0 : YS2 = 0
        x1 = 0 : x2 = 0 'Profile shift factor for pinion & gear
        T_cor = 0 : W1 = 0 : W2 = 0 : W3 = 0 : W4 = 0 : W5 = 0 : W6 = 0
        ' This flag is cleared with the values so a flag set during an earlier run cannot select a
        ' path in the next one.
        Db1_flag = 0
        a_last = 0 : mt_last = 0
        ' The numbered _1 and _2 copies of the remembered centre distance and module are cleared
        ' along with a_last and mt_last above, so none of these remembered pairs keeps an older
        ' value.
        a_last_1 = 0 : a_last_2 = 0 : mt_last_1 = 0 : mt_last_2 = 0
        Z1_last = 0 : Z2_last = 0
        Var_1 = 0 : Var_2 = 0
        Var_3 = 0 : Var_4 = 0

        ' "0 To 10" is inclusive, so eleven elements, indices 0 through 10, are cleared. GlobeArr
        ' must have an upper bound of at least 10, or index 10 throws IndexOutOfRangeException.
        ' Any slots above 10 are left as they were.
        For Counter As Integer = 0 To 10
            GlobeArr(Counter) = 0 'clearing the array
        Next

        ' These two are strings, so they are reset to the empty string rather than 0.
        tempStr = "" : str1 = ""
        Flag_1 = 0
        ' Both bending and pitting flags go back to 0 together, so neither check's result from an
        ' earlier run remains set.
        Flag_Bend = 0 : Flag_Pitting = 0
        Str_flag = 0 : T = 0
        C_Gama = 0 : C_dash = 0
        Y_p = 0 : Y_alpha = 0 : Y_alpha1 = 0 : Y_alpha2 = 0
        fp_t = 0 : fptP = 0 : fpbP = 0 : fptG = 0 : fpbG = 0
        F_bx = 0 : F_by = 0 : FH_beta = 0
        GearAccuracy = 0 : RefDiaRange = 0 : ModuleRange = 0 : FaceWidthRange = 0
        ' Given and actual values, such as u_given and u_Act, are cleared together so that a
        ' comparison between them cannot mix a new input with an old result.
        u_given = 0 : u_Act = 0 : GR_act = 0 : N_E1 = 0 : PW = 0 : TQ_1 = 0 : TQ_2 = 0 : N1 = 0 : N2 = 0 : vmt_1 = 0 : vmt_2 = 0 : Fmt_1 = 0 : Fmt_2 = 0
        u = 0 : u_v = 0 : Z_1 = 0 : Z_2 = 0 : ZV_1 = 0 : ZV_2 = 0 : ZV_n1 = 0 : ZV_n2 = 0
        b = 0 : b1 = 0 : b2 = 0 : b_eff = 0
        M_mn = 0 : M_et = 0 : M_mt = 0 : M_en = 0 : P_et = 0
        h_fo1 = 0 : h_ao1 = 0 : h_fo2 = 0 : h_ao2 = 0 : h_am1 = 0 : h_fm1 = 0 : h_am2 = 0 : h_fm2 = 0
        d_a1 = 0 : d_a2 = 0 : d_f1 = 0 : d_f2 = 0 : d_m1 = 0 : d_m2 = 0 : d_e1 = 0 : d_e2 = 0
        d_b1 = 0 : d_b2 = 0 : d_v1 = 0 : d_v2 = 0 : d_vn1 = 0 : d_vn2 = 0 : d_va1 = 0 : d_va2 = 0 : d_van1 = 0 : d_van2 = 0
        d_vb1 = 0 : d_vb2 = 0 : d_vbn1 = 0 : d_vbn2 = 0 : d_vf1 = 0 : d_vf2 = 0
        a_v = 0 : a_vn = 0 : R_m1 = 0 : R_e1 = 0 : R_m2 = 0 : R_e2 = 0 : Sigma = 0
        Delta_1 = 0 : Delta_2 = 0 : Delta_a1 = 0 : Delta_a2 = 0 : Delta_f1 = 0 : Delta_f2 = 0
        Theta_a1 = 0 : Theta_a2 = 0 : Theta_f1 = 0 : Theta_f2 = 0
        Alpha_t = 0 : Alpha_n = 0 : inv_Alpha_n = 0 : Alpha_vt = 0 : AlphaFa_n1 = 0 : AlphaFa_n2 = 0
        Beta_m = 0 : Beta_vb = 0
        x_hm1 = 0 : x_hm2 = 0 : x_sm1 = 0 : x_sm2 = 0 : Sa_mn1 = 0 : Sa_mn2 = 0 : S_mn1 = 0 : S_mn2 = 0 : ToothHeightP = 0 : ToothHeightG = 0
        Cont_ratio = 0 : G_VAlpha = 0 : G_VAlpha_n = 0 : S_VAlpha = 0 : S_VAlpha_n = 0 : S_VBeta = 0 : S_VGama = 0 : ZH = 0 : Z_MB = 0
        f = 0 : f_t = 0 : f_m = 0 : f_r = 0 : f_max = 0
        l_bt = 0 : l_bm = 0 : lbm = 0 : l_br = 0
        PStar_t = 0 : PStar_m = 0 : PStar_r = 0
        AStar_t = 0 : AStar_m = 0 : AStar_r = 0

        Z_LS = 0 : Y_LS = 0 : Z_K = 0 : Y_K = 0 : P_e = 0 : P_mbn1 = 0 : P_mbn2 = 0 : P_mn1 = 0 : P_mn2 = 0
        R_mpt1 = 0 : R_mpt2 = 0 : R_mpn1 = 0 : R_mpn2 = 0 : R_mbn1 = 0 : R_mbn2 = 0 : R_mne1 = 0 : R_mne2 = 0
        ZI = 0 : GAlpha_n = 0 : GAlpha_n1 = 0 : GAlpha_n2 = 0 : P2 = 0
        Kz = 0 : Beta_mb = 0 : Y_theta = 0 : K_theta = 0 : Y_z = 0 : Z_z = 0 : K_o = 0 : K_s = 0 : Z_Geo = 0 : d_w1 = 0
        K_B = 0 : Y_J = 0 : Z_x = 0 : Z_xc = 0 : Y_x = 0 : Y_b = 0 : Y_I = 0 : YJ_1 = 0 : YJ_2 = 0 : YK_1 = 0 : YK_2 = 0
        Yf_1 = 0 : Yf_2 = 0 : Y_inertia = 0
        Y1 = 0 : Y2 = 0

        Sigma_NI = 0

        ' The failure code and its text are cleared together at the end, so a failure recorded by
        ' a previous run is not reported again.
        FailureNumber = 0
        FailureString = ""

    End Sub
#End Region

End Module
