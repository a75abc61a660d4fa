' Computes two rating factors for a pinion and gear pair, resets the module's shared calculation
' state, and finds extreme values among entries of the SS_1 array. Cal_SizeFactor_YX and
' Cal_RunAllowance_YAlpha read module-level values such as mn, d1, d2, v, Alpha_n and the
' Sigma_Hlim values, so those must be set before either is called. Both write their results into
' module fields. Cal_RunAllowance_YAlpha also reads the SpurGearFPB table through the shared
' SQLite connection rado. CLEAR_ALL_VAR zeroes the shared fields and SS_1, and the GetMin/GetMax
' helpers scan only the flagged entries among the first SS_cnt items of SS_1.
Imports System.Math
Imports System.Data.SQLite

Partial Module SpurGearAdv_Cal
#Region "Internal Variables"

    ''' <summary>
    ''' Declared as Object, so the 0 that CLEAR_ALL_VAR writes here is stored as a boxed integer
    ''' rather than a Double.
    ''' </summary>
    Dim FS_PinPit_last As Object
    Dim FS_gearPit_last As Object

#End Region

#Region "Load Configuration"

    ''' <summary>
    ''' Sets YX1 from the pinion material code Mat1 and YX2 from the gear material code Mat2, both
    ''' from the module-level mn. Codes outside the listed ranges (19, 20 and 37 to 40) leave the
    ''' previous YX value in place.
    ''' </summary>
    Private Function Cal_SizeFactor_YX(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        On Error GoTo ErrHandler
        Select Case inputs.Mat1
            Case 0 To 18, 21 To 26, 30
                ' The linear middle segment joins the flat ends, since 1.03 - 0.006 * 30 = 0.85.
                ' For example, mn = 10 gives 1.03 - 0.06 = 0.97.
                If mn <= 5 Then YX1 = 1 Else If mn > 5 And mn < 30 Then YX1 = 1.03 - 0.006 * mn Else If mn >= 30 Then YX1 = 0.85
            Case 27 To 29, 31 To 36
                ' Continuous at mn = 25, since 1.05 - 0.25 = 0.8. For example, mn = 10 gives 0.95.
                If mn <= 5 Then YX1 = 1 Else If mn > 5 And mn < 25 Then YX1 = 1.05 - 0.01 * mn Else If mn >= 25 Then YX1 = 0.8
            Case 41 To 46
                ' Continuous at mn = 25, since 1.075 - 0.375 = 0.7. For example, mn = 10 gives
                ' 0.925.
                If mn <= 5 Then YX1 = 1 Else If mn > 5 And mn < 25 Then YX1 = 1.075 - 0.015 * mn Else If mn >= 25 Then YX1 = 0.7
        End Select

        ' Uses the same three curves as the pinion, applied to the gear material so YX2 can differ
        ' from YX1.
        Select Case inputs.Mat2
            Case 0 To 18, 21 To 26, 30
                If mn <= 5 Then YX2 = 1 Else If mn > 5 And mn < 30 Then YX2 = 1.03 - 0.006 * mn Else If mn >= 30 Then YX2 = 0.85
            Case 27 To 29, 31 To 36
                If mn <= 5 Then YX2 = 1 Else If mn > 5 And mn < 25 Then YX2 = 1.05 - 0.01 * mn Else If mn >= 25 Then YX2 = 0.8
            Case 41 To 46
                If mn <= 5 Then YX2 = 1 Else If mn > 5 And mn < 25 Then YX2 = 1.075 - 0.015 * mn Else If mn >= 25 Then YX2 = 0.7
        End Select

ErrHandler:
    End Function

    ''' <summary>
    ''' Looks up a tabulated value for each wheel by accuracy grade, reference-diameter range and
    ''' module range. It converts each value to fpbP or fpbG, derives Y_alpha1 and Y_alpha2 from the
    ''' material and speed v, then averages them into Y_alpha. The shared connection rado must be
    ''' assigned first, because CLEAR_ALL_VAR sets it to Nothing.
    ''' </summary>
    Public Sub Cal_RunAllowance_YAlpha(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        On Error GoTo ErrHandler

        Dim sqlScript As String
        Dim rr As DataSet
        Dim ta As SQLiteDataAdapter
        Dim co As SQLiteCommand
        ta = New SQLiteDataAdapter
        rr = New DataSet
        co = New SQLiteCommand

        ' The accuracy grade chooses the column name (GA_ followed by the grade). Both lookups
        ' share the same ModuleRange, and only the diameter range changes between pinion and gear.
        GearAccuracy = inputs.cboSpecification
        ModuleRange = Cal_ModuleRange(mn)
        RefDiaRange = Cal_RefDiaRange(d1)

        sqlScript = "select GA_" & GearAccuracy & " from SpurGearFPB where RefDiaRange=@RefDiaRange and ModuleRange=@ModuleRange"

        co.Connection = rado
        co.CommandText = sqlScript
        co.Parameters.Clear()
        co.Parameters.AddWithValue("@RefDiaRange", RefDiaRange)
        co.Parameters.AddWithValue("@ModuleRange", ModuleRange)
        ta.SelectCommand = co
        ta.Fill(rr)

        ' If no row matches, fptP keeps whatever value it already had.
        If rr.Tables(0).Rows.Count <> 0 Then
            fptP = rr.Tables(0).Rows(0).Item(0)
        End If

        ' Recomputes the diameter range from the gear's diameter d2 for the second lookup.
        RefDiaRange = Cal_RefDiaRange(d2)

        sqlScript = "select GA_" & GearAccuracy & " from SpurGearFPB where RefDiaRange=@RefDiaRange and ModuleRange=@ModuleRange"
        co.Connection = rado
        co.CommandText = sqlScript
        co.Parameters.Clear()
        co.Parameters.AddWithValue("@RefDiaRange", RefDiaRange)
        co.Parameters.AddWithValue("@ModuleRange", ModuleRange)
        ta.SelectCommand = co
        ' Clearing is needed because Fill adds rows to the existing table. Without it, Rows(0)
        ' would still be the pinion's row and fptG would copy fptP.
        rr.Clear()
        ta.Fill(rr)
        If rr.Tables(0).Rows.Count <> 0 Then
            fptG = rr.Tables(0).Rows(0).Item(0)
        End If

        ' Converts to the base-circle value by multiplying by cos of the normal pressure angle in
        ' radians. For example, fptP = 10 with Alpha_n = 20 gives about 10 * 0.9397 = 9.40.
        fpbP = fptP * Cos(Alpha_n * Math.PI / 180)
        fpbG = fptG * Cos(Alpha_n * Math.PI / 180)

        Select Case inputs.Mat1
            Case 0 To 18, 21 To 36
                ' Base value for these materials is 160 * fpbP / Sigma_Hlim1. For example, fpbP =
                ' 20 and Sigma_Hlim1 = 1000 give 3.2. Sigma_Hlim1 must be nonzero, or the error
                ' jumps straight to cleanup.
                Y_alpha1 = 160 * fpbP / Sigma_Hlim1
                If v <= 5 Then
                    Y_alpha1 = 160 * fpbP / Sigma_Hlim1
                ElseIf v > 5 And v <= 10 Then
                    If Y_alpha1 > (12800 / Sigma_Hlim1) Then Y_alpha1 = (12800 / Sigma_Hlim1) Else Y_alpha1 = Y_alpha1
                Else If v > 10 Then
                    If Y_alpha1 > (6400 / Sigma_Hlim1) Then Y_alpha1 = (6400 / Sigma_Hlim1) Else Y_alpha1 = Y_alpha1
                End If
                ' An overall ceiling of 16 applies to this material group whatever the speed.
                If Y_alpha1 >= 16 Then Y_alpha1 = 16 Else Y_alpha1 = Y_alpha1
            Case 19, 20
                ' Materials 19 and 20 ignore speed: 0.075 * fpbP, limited to 3. For example, fpbP
                ' = 50 gives 3.75, which is cut to 3.
                Y_alpha1 = 0.075 * fpbP
                If Y_alpha1 >= 3 Then Y_alpha1 = 3 Else Y_alpha1 = Y_alpha1
            Case 41 To 46
                ' For codes 41 to 46 the value is 0.275 * fpbP, with speed caps of 22 (5 < v <=
                ' 10) and 11 (v > 10) and no ceiling of 16.
                Y_alpha1 = 0.275 * fpbP
                If v <= 5 Then
                    Y_alpha1 = 0.275 * fpbP
                ElseIf v > 5 And v <= 10 Then
                    If Y_alpha1 > 22 Then Y_alpha1 = 22 Else Y_alpha1 = Y_alpha1
                Else If v > 10 Then
                    If Y_alpha1 > 11 Then Y_alpha1 = 11 Else Y_alpha1 = Y_alpha1
                End If
        End Select

        ' Same rules as the pinion, applied to the gear material, fpbG and Sigma_Hlim2. Codes
        ' outside the listed ranges leave Y_alpha2 unchanged.
        Select Case inputs.Mat2
            Case 0 To 18, 21 To 36
                Y_alpha2 = 160 * fpbG / Sigma_Hlim2
                If v <= 5 Then
                    Y_alpha2 = 160 * fpbG / Sigma_Hlim2
                ElseIf v > 5 And v <= 10 Then
                    If Y_alpha2 > (12800 / Sigma_Hlim2) Then Y_alpha2 = (12800 / Sigma_Hlim2) Else Y_alpha2 = Y_alpha2
                Else If v > 10 Then
                    If Y_alpha2 > (6400 / Sigma_Hlim2) Then Y_alpha2 = (6400 / Sigma_Hlim2) Else Y_alpha2 = Y_alpha2
                End If
                If Y_alpha2 >= 16 Then Y_alpha2 = 16 Else Y_alpha2 = Y_alpha2
            Case 19, 20
                Y_alpha2 = 0.075 * fpbG
                If Y_alpha2 >= 3 Then Y_alpha2 = 3 Else Y_alpha2 = Y_alpha2
            Case 41 To 46
                Y_alpha2 = 0.275 * fpbG
                If v <= 5 Then
                    Y_alpha2 = 0.275 * fpbG
                ElseIf v > 5 And v <= 10 Then
                    If Y_alpha2 > 22 Then Y_alpha2 = 22 Else Y_alpha2 = Y_alpha2
                Else If v > 10 Then
                    If Y_alpha2 > 11 Then Y_alpha2 = 11 Else Y_alpha2 = Y_alpha2
                End If
        End Select

        ' The result is the plain mean. For example, 3.2 and 6.4 give Y_alpha = 4.8.
        Y_alpha = (Y_alpha1 + Y_alpha2) / 2
' Reached both on normal completion and on any error, so the command and adapter are disposed
' either way. Values assigned before the error stay set.
ErrHandler:
        If Not co Is Nothing Then co.Dispose()
        If Not ta Is Nothing Then ta.Dispose()
    End Sub

#End Region

#Region "CLEAR_ALL_VAR Function"

    ''' <summary>
    ''' Releases the shared object references and zeroes the numeric state so that a new calculation
    ''' starts from known values. Anything that needs rado, dbObj or regionalObj must have them
    ''' reassigned after this call.
    ''' </summary>
    Public Sub CLEAR_ALL_VAR()
        regionalObj = Nothing
        dbObj = Nothing
        rado = Nothing
        Dim ctr As Integer
        ' Loops to UBound rather than SS_cnt, so every allocated slot is cleared, including
        ' entries beyond the last count.
        For ctr = 0 To UBound(SS_1)
            SS_1(ctr).SS_Z1 = 0
            SS_1(ctr).SS_Z2 = 0
            SS_1(ctr).SS_CR = 0
            SS_1(ctr).SS_CD = 0
            SS_1(ctr).SS_GR = 0
            SS_1(ctr).SS_TCor = 0
            SS_1(ctr).SS_x1 = 0
            SS_1(ctr).SS_x2 = 0
            SS_1(ctr).SS_Wpcd1 = 0
            SS_1(ctr).SS_Wpcd2 = 0
            SS_1(ctr).SS_RootDia1 = 0
            SS_1(ctr).SS_RootDia2 = 0
            SS_1(ctr).SS_BaseDia1 = 0
            SS_1(ctr).SS_BaseDia2 = 0
            SS_1(ctr).SS_PitchDia1 = 0
            SS_1(ctr).SS_PitchDia2 = 0
            SS_1(ctr).SS_OuterDia1 = 0
            SS_1(ctr).SS_OuterDia2 = 0
            SS_1(ctr).SS_ToothThk1 = 0
            SS_1(ctr).SS_ToothThk2 = 0
            SS_1(ctr).SS_ChordLen1 = 0
            SS_1(ctr).SS_ChordLen2 = 0
            SS_1(ctr).SS_ChordH1 = 0
            SS_1(ctr).SS_ChordH2 = 0
            SS_1(ctr).SS_ChordDim1 = 0
            SS_1(ctr).SS_ChordDim2 = 0
            SS_1(ctr).SS_AlphaW = 0
            SS_1(ctr).SS_AlphaWT = 0
            SS_1(ctr).SS_PrdCD = 0
            SS_1(ctr).SS_flag = False
            SS_1(ctr).SS_diff = 0
            SS_1(ctr).SS_Index = 0
            SS_1(ctr).SS_flag_sum = 0

        Next ctr
        ' Resetting the count makes the GetMin/GetMax helpers see no entries until new ones are
        ' added.
        SS_cnt = 0

        PW = 0
        PW_G = 0
        Efficiency = 0
        TQ = 0
        TQ_G = 0
        N1 = 0
        N2 = 0
        v = 0
        Ft = 0
        ZV_P = 0
        ZV_G = 0
        Z1 = 0
        Z1_cal = 0
        Z2_cal = 0
        Z2 = 0
        U = 0
        SAlpha = 0
        SAlpha_1 = 0
        SAlpha_2 = 0
        SAlpha_n = 0
        SBeta = 0
        GSigma = 0
        m = 0
        mn = 0
        mt = 0
        d1 = 0
        d2 = 0
        Da1 = 0
        Da2 = 0
        Da2_Int = 0
        Dw1 = 0
        Dw2 = 0
        Dw2_int = 0
        Db1 = 0
        Db2 = 0
        Db2_Int = 0
        Dr1 = 0
        Dr2 = 0
        Dr2_Int = 0
        Alpha_n = 0
        Beta = 0
        Alpha_t = 0
        Alpha_w = 0
        Alpha_wt = 0
        Beta_B = 0
        Alpha_a1 = 0
        Alpha_a2 = 0
        inv_Alpha_n = 0
        inv_Alpha_t = 0
        inv_Alpha_a1 = 0
        inv_Alpha_a2 = 0
        inv_Alpha_w = 0
        inv_Alpha_wt = 0
        Tau_1 = 0
        Tau_2 = 0
        Alpha_ta1 = 0
        Alpha_ta2 = 0
        Beta_a1 = 0
        Beta_a2 = 0
        Alpha_an1 = 0
        Alpha_an2 = 0
        Phi1 = 0
        Phi2 = 0
        a = 0
        a_given = 0
        T_cor_given = 0
        x1_given = 0
        x2_given = 0
        b1 = 0
        b2 = 0
        hao1 = 0
        hao2 = 0
        hk1 = 0
        hk2 = 0
        hFa1 = 0
        hFa2 = 0
        Alpha_pro1 = 0
        Alpha_pro2 = 0
        Rho_ao1 = 0
        Rho_ao2 = 0
        SFn1 = 0
        SFn2 = 0
        Rho_f1 = 0
        Rho_f2 = 0
        ToothThk1 = 0
        ToothThk2 = 0
        ChordLen1 = 0
        ChordLen2 = 0
        ChordH1 = 0
        ChordH2 = 0
        ChordalDimension1 = 0
        ChordalDimension2 = 0
        SFn1_mn = 0
        SFn2_mn = 0
        hfa1_mn = 0
        hfa2_mn = 0
        F_PinAllow = 0
        F_GearAllow = 0
        Tooth_PinAllow = 0
        Tooth_GearAllow = 0
        Ft_pin = 0
        Ft_gear = 0
        Ft_pinAllow_last = 0
        Ft_gearAllow_last = 0
        Sigma_Hlim1 = 0
        Sigma_Hlim2 = 0
        Sigma_Flim1 = 0
        Sigma_Flim2 = 0
        Sigma_HO1 = 0
        Sigma_H1 = 0
        sigma_HP1 = 0
        Sigma_HO2 = 0
        Sigma_H2 = 0
        sigma_HP2 = 0
        Sigma_F1 = 0
        Sigma_F2 = 0
        Sigma_FO1 = 0
        Sigma_FO2 = 0
        Sigma_FP1 = 0
        Sigma_FP2 = 0
        KA = 0
        KV = 0
        KH_alpha = 0
        KH_beta = 0
        ZH = 0
        ZE = 0
        Z_sigma = 0
        Z_beta = 0
        ZNT1 = 0
        ZNT2 = 0
        Zlub1 = 0
        Zlub2 = 0
        Czl1 = 0
        Czl2 = 0
        v50 = 0
        zv1 = 0
        zv2 = 0
        Czv1 = 0
        Czv2 = 0
        ZW1 = 0
        ZW2 = 0
        HB1 = 0
        HB2 = 0
        ZS1 = 0
        ZS2 = 0
        ZR1 = 0
        ZR2 = 0
        Levis_F1 = 0
        Levis_F2 = 0
        Mu1 = 0
        Mu2 = 0
        CV = 0
        FS_PinPit = 0
        FS_gearPit = 0
        FS_PinPit_last = 0
        FS_gearPit_last = 0
        Y_theta = 0
        Y_Z = 0
        K_o = 0
        K_s1 = 0
        K_s2 = 0
        Z_Geo = 0
        d_w1 = 0
        K_B = 0
        Y_J = 0
        FS_Pinbend = 0
        FS_Gearbend = 0
        FS_Pinbend_last = 0
        FS_Gearbend_last = 0
        KF_alpha = 0
        KF_beta = 0
        YNT_1 = 0
        YNT_2 = 0
        YFa1 = 0
        YFa2 = 0
        YSa1 = 0
        YSa2 = 0
        Ydelta_1 = 0
        Ydelta_2 = 0
        YX1 = 0
        YX2 = 0
        YR = 0
        YK1 = 0
        YK2 = 0
        La1 = 0
        La2 = 0
        qn1 = 0
        qn2 = 0
        Y_sigma = 0
        Y_beta = 0
        Yn1 = 0
        Yn2 = 0
        YR1 = 0
        YR2 = 0
        YS1 = 0
        YS2 = 0
        x1 = 0
        x2 = 0
        T_cor = 0
        Cont_ratio = 0
        W1 = 0
        W2 = 0
        W3 = 0
        W4 = 0
        W5 = 0
        W6 = 0
        Db1_flag = 0
        a_last = 0
        mt_last = 0
        a_last_1 = 0
        a_last_2 = 0
        mt_last_1 = 0
        mt_last_2 = 0
        Z1_last = 0
        Z2_last = 0
        Var_1 = 0
        Var_2 = 0
        Var_3 = 0
        Var_4 = 0
        V_1 = 0
        ' GlobeArr is zeroed slot by slot, so its size is kept.
        For ctr = 0 To UBound(GlobeArr)
            GlobeArr(ctr) = 0
        Next ctr

        tempStr = Nothing
        str1 = Nothing

        Flag_1 = 0
        Flag_Bend = 0
        Flag_Pitting = 0
        Str_flag = 0
        T = 0
        TempRootRadius = 0
        MaxCalRootRadius = 0
        BasePitch = 0
        CircularPitch = 0
        ToothRootThk = 0
        Inverse_Alpha = 0
        retFromSelectBestSet = 0
        C_Gama = 0
        C_dash = 0
        Y_p = 0
        Y_alpha = 0
        Y_alpha1 = 0
        Y_alpha2 = 0
        fptP = 0
        fpbP = 0
        fptG = 0
        fpbG = 0
        F_bx = 0
        F_by = 0
        FH_beta = 0
        GearAccuracy = 0
        RefDiaRange = 0
        ModuleRange = 0
        FaceWidthRange = 0
        u_Act = 0
        GR_act = 0
        N_E1 = 0
        FailureNumber = 0
        FailureString = Nothing

    End Sub

#End Region

#Region "Cal_SelectBestSet Function"

    ''' <summary>
    ''' Returns the largest SS_CR among flagged entries in the first SS_cnt slots. It starts from 0,
    ''' so with no flagged entries, or after a runtime error, the result is 0. For example, flagged
    ''' values 1.4 and 1.6 give 1.6, and a larger unflagged value is ignored.
    ''' </summary>
    Private Function GetMax_ContR() As Double
        On Error GoTo ErrHandler
        Dim MaxCr As Double
        Dim mCount As Short
        MaxCr = 0
        ' CShort limits SS_cnt to the Short range. A count of 0 gives an upper bound of -1, so the
        ' loop body never runs.
        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                If MaxCr <= SS_1(mCount).SS_CR Then
                    MaxCr = SS_1(mCount).SS_CR
                End If
            End If
        Next mCount
        GetMax_ContR = MaxCr
        Exit Function
ErrHandler:
    End Function

    ''' <summary>
    ''' Seeds the minimum with the first flagged SS_GR, then scans again for smaller values. Seeding
    ''' avoids starting from 0, which would always win for positive values. With no flagged entry
    ''' the result is the Double default 0.
    ''' </summary>
    Private Function GetMin_GR() As Double
        On Error GoTo ErrHandler
        Dim MinGR As Double
        Dim mCount As Short
        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                MinGR = SS_1(mCount).SS_GR
                Exit For
            End If
        Next mCount

        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                ' Using >= means ties just reassign the same value. The result is a value, not an
                ' index.
                If MinGR >= SS_1(mCount).SS_GR Then
                    MinGR = SS_1(mCount).SS_GR
                End If
            End If
        Next mCount
        GetMin_GR = MinGR
        Exit Function
ErrHandler:
    End Function

    ''' <summary>
    ''' Same two-pass search as GetMin_GR, over SS_CD. For example, flagged values 120, 100 and 110
    ''' give 100.
    ''' </summary>
    Private Function GetMin_CD() As Double
        On Error GoTo ErrHandler
        Dim MinCD As Double
        Dim mCount As Short
        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                MinCD = SS_1(mCount).SS_CD
                Exit For
            End If
        Next mCount

        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                If MinCD >= SS_1(mCount).SS_CD Then
                    MinCD = SS_1(mCount).SS_CD
                End If
            End If
        Next mCount
        GetMin_CD = MinCD
        Exit Function
ErrHandler:

    End Function

    ''' <summary>
    ''' Same two-pass search over SS_TCor. It returns 0 if nothing is flagged or if an error occurs,
    ''' so callers cannot tell those cases apart from a true minimum of 0.
    ''' </summary>
    Private Function GetMin_TCorr() As Double
        On Error GoTo ErrHandler
        Dim MinTC As Double
        Dim mCount As Short
        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                MinTC = SS_1(mCount).SS_TCor
                Exit For
            End If
        Next mCount

        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                If MinTC >= SS_1(mCount).SS_TCor Then
                    MinTC = SS_1(mCount).SS_TCor
                End If
            End If
        Next mCount
        GetMin_TCorr = MinTC
        Exit Function
ErrHandler:

    End Function

    ''' <summary>
    ''' Same two-pass search over SS_Z1, returned as a Double. For example, flagged values 18, 17
    ''' and 20 give 17.
    ''' </summary>
    Private Function GetMin_Z1() As Double
        On Error GoTo ErrHandler
        Dim MinZ1 As Double
        Dim mCount As Short
        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                MinZ1 = SS_1(mCount).SS_Z1
                Exit For
            End If
        Next mCount

        For mCount = 0 To CShort(SS_cnt) - 1
            If SS_1(mCount).SS_flag Then
                If MinZ1 >= SS_1(mCount).SS_Z1 Then
                    MinZ1 = SS_1(mCount).SS_Z1
                End If
            End If
        Next mCount
        GetMin_Z1 = MinZ1
        Exit Function
ErrHandler:

    End Function

#End Region

End Module
