' Computes spur and helical gear geometry for external and internal gear pairs. It runs a base
' calculation and, when advanced calculation is requested, recomputes the geometry from finalized
' tooth counts, module, centre distance and profile-shift split. A_CALCULATE opens the database
' connection and picks the external or internal path from inputs.TG. Each path runs a base routine
' chosen by inputs.CG and collects its outputs, then may show dialogs to confirm parameters and
' divide the total correction. Every intermediate value lives in module-level fields shared across
' calls, so the order of assignments matters. Work must enter through A_CALCULATE, which first
' calls CLEAR_ALL_VAR and creates the regional and database helpers that later steps use.
Imports System.Data.SQLite
Imports PriteRa.clsSpurGearC
Imports SEERCommon

Partial Module SpurGearAdv_Cal

    ''' <summary>
    ''' A_CALCULATE replaces this helper on each call and sets it to Nothing at the end, so its
    ''' FormatNumber, used for the base helix angle, is only usable while that call runs.
    ''' </summary>
    Dim regionalObj As New SEERReginalSetttingsClass("DTSEERV19")
    Dim dbObj As New SEERDataBaseClass("DTSEERV19")
    ''' <summary>
    ''' Replaced by the connection that dbObj.OpenConnection returns; A_CALCULATE closes it if it is
    ''' still open after the calculation.
    ''' </summary>
    Dim rado As SQLiteConnection = New SQLiteConnection
    Const PI As Double = 3.141592653589793 'Pie Value
    Dim SS_1(200) As SelectSet

    Dim GlobeArr(10) As Double
    Dim Arr_AlphaInvolute(5000) As Double

    Dim SS_cnt As Int16

    Dim BacklashFlag As Boolean = False

    'Common Variables definitions starts 
    Dim PW As Double
    Dim PW_G As Double
    Dim Efficiency As Double
    Dim TQ As Double
    Dim TQ_G As Double
    Dim N1 As Double
    Dim N2 As Double
    Dim v As Double
    Dim Ft As Double
    Dim ZV_P As Double
    Dim ZV_G As Double
    Dim Z1 As Double
    Dim Z1_cal As Double
    Dim Z2_cal As Double
    Dim Z2 As Double
    Dim U As Double
    Dim SAlpha As Double
    Dim SAlpha_1 As Double        'pinion Section 
    Dim SAlpha_2 As Double        'Gear Section 
    Dim SAlpha_n As Double
    Dim SBeta As Double
    Dim GSigma As Double
    Dim m As Double
    Dim mn As Double
    Dim mt As Double
    Dim d1 As Double
    Dim d2 As Double
    Dim Da1 As Double
    Dim Da2 As Double
    Dim Da2_Int As Double
    Dim Dw1 As Double
    Dim Dw2 As Double
    Dim Dw2_int As Double
    Dim Db1 As Double
    Dim Db2 As Double
    Dim Db2_Int As Double
    Dim Dr1 As Double
    Dim Dr2 As Double
    Dim Dr2_Int As Double
    Dim Alpha_n As Double
    Dim Beta As Double
    Dim Alpha_t As Double
    ''' <summary>
    ''' Working pressure angle in degrees, taken as the arccosine of the centre-distance ratio W1.
    ''' </summary>
    Dim Alpha_w As Double
    ''' <summary>
    ''' Working transverse pressure angle. AdvanceCalculations_ExternalGear holds it in radians
    ''' while it derives T_cor and the working diameters, then converts it to degrees in place.
    ''' </summary>
    Dim Alpha_wt As Double
    Dim Beta_B As Double
    Dim Alpha_a1 As Double
    Dim Alpha_a2 As Double
    Dim inv_Alpha_n As Double
    Dim inv_Alpha_t As Double
    Dim inv_Alpha_a1 As Double
    Dim inv_Alpha_a2 As Double
    Dim inv_Alpha_w As Double
    Dim inv_Alpha_wt As Double
    Dim Tau_1 As Double
    Dim Tau_2 As Double
    Dim Alpha_ta1 As Double
    Dim Alpha_ta2 As Double
    Dim Beta_a1 As Double
    Dim Beta_a2 As Double
    Dim Alpha_an1 As Double
    Dim Alpha_an2 As Double
    Dim Phi1 As Double
    Dim Phi2 As Double
    Dim a As Double
    Dim a_given As Double
    Dim T_cor_given As Double
    Dim x1_given As Double
    Dim x2_given As Double
    Dim b1 As Double
    Dim b2 As Double
    Dim hao1 As Double
    Dim hao2 As Double
    Dim hk1 As Double
    Dim hk2 As Double
    Dim hFa1 As Double
    Dim hFa2 As Double
    Dim Alpha_pro1 As Double
    Dim Alpha_pro2 As Double
    Dim Rho_ao1 As Double
    Dim Rho_ao2 As Double
    Dim SFn1 As Double
    Dim SFn2 As Double
    Dim Rho_f1 As Double
    Dim Rho_f2 As Double
    Dim ToothThk1 As Double
    Dim ToothThk2 As Double
    Dim ChordLen1 As Double
    Dim ChordLen2 As Double
    Dim ChordH1 As Double
    Dim ChordH2 As Double
    Dim ChordalDimension1 As Double
    Dim ChordalDimension2 As Double
    Dim SFn1_mn As Double
    Dim SFn2_mn As Double
    Dim hfa1_mn As Double
    Dim hfa2_mn As Double
    Dim F_PinAllow As Double
    Dim F_GearAllow As Double
    Dim Tooth_PinAllow As Double
    Dim Tooth_GearAllow As Double
    Dim Ft_pin As Double
    Dim Ft_gear As Double
    Dim Ft_pinAllow_last As Double
    Dim Ft_gearAllow_last As Double
    Dim Sigma_Hlim1 As Double
    Dim Sigma_Hlim2 As Double
    Dim Sigma_Flim1 As Double
    Dim Sigma_Flim2 As Double
    Dim Sigma_HO1 As Double
    Dim Sigma_H1 As Double
    Dim sigma_HP1 As Double
    Dim Sigma_HO2 As Double
    Dim Sigma_H2 As Double
    Dim sigma_HP2 As Double
    Dim Sigma_F1 As Double
    Dim Sigma_F2 As Double
    Dim Sigma_FO1 As Double
    Dim Sigma_FO2 As Double
    Dim Sigma_FP1 As Double
    Dim Sigma_FP2 As Double
    Dim KA As Double
    Dim KV As Double
    Dim KH_alpha As Double
    Dim KH_beta As Double
    Dim ZH As Double
    Dim ZE As Double
    Dim Z_sigma As Double
    Dim Z_beta As Double
    Dim ZNT1 As Double
    Dim ZNT2 As Double
    Dim Zlub1 As Double
    Dim Zlub2 As Double
    Dim Czl1 As Double
    Dim Czl2 As Double
    Dim v50 As Double
    Dim zv1 As Double
    Dim zv2 As Double
    Dim Czv1 As Double
    Dim Czv2 As Double
    Dim ZW1 As Double
    Dim ZW2 As Double
    Dim HB1 As Double
    Dim HB2 As Double
    Dim ZS1 As Double
    Dim ZS2 As Double
    Dim ZR1 As Double
    Dim ZR2 As Double
    Dim Levis_F1 As Double
    Dim Levis_F2 As Double
    Dim Mu1 As Double
    Dim Mu2 As Double
    Dim CV As Double
    Dim FS_PinPit As Double
    Dim FS_gearPit As Double
    Dim Y_theta As Double
    Dim Y_Z As Double
    Dim K_o As Double
    Dim K_s1 As Double
    Dim K_s2 As Double
    Dim Z_Geo As Double
    Dim d_w1 As Double
    Dim K_B As Double
    Dim Y_J As Double
    Dim FS_Pinbend As Double
    Dim FS_Gearbend As Double
    Dim FS_Pinbend_last As Double
    Dim FS_Gearbend_last As Double
    Dim KF_alpha As Double
    Dim KF_beta As Double
    Dim YNT_1 As Double
    Dim YNT_2 As Double
    Dim YFa1 As Double
    Dim YFa2 As Double
    Dim YSa1 As Double
    Dim YSa2 As Double
    Dim Ydelta_1 As Double
    Dim Ydelta_2 As Double
    Dim YX1 As Double
    Dim YX2 As Double
    Dim YR As Double
    Dim YK1 As Double
    Dim YK2 As Double
    Dim La1 As Double
    Dim La2 As Double
    Dim qn1 As Double
    Dim qn2 As Double
    Dim Y_sigma As Double
    Dim Y_beta As Double
    Dim Yn1 As Double
    Dim Yn2 As Double
    Dim YR1 As Double
    Dim YR2 As Double
    Dim YS1 As Double
    Dim YS2 As Double
    ''' <summary>
    ''' Profile-shift values for pinion and gear, either chosen in the correction dialog or replayed
    ''' from inputs; the dialog is seeded with their intended total, T_cor.
    ''' </summary>
    Dim x1 As Double
    Dim x2 As Double
    ''' <summary>
    ''' Total profile shift implied by the given centre distance. It is zero when that distance
    ''' equals the standard one, and it is forced to zero when the involute equation yields NaN or
    ''' infinity.
    ''' </summary>
    Dim T_cor As Double
    Dim Cont_ratio As Double
    Dim W1 As Double
    Dim W2 As Double
    Dim W3 As Double
    Dim W4 As Double
    Dim W5 As Double
    Dim W6 As Double
    Dim Db1_flag As Int16

    Dim a_last As Double
    Dim mt_last As Double
    Dim a_last_1 As Double
    Dim a_last_2 As Double
    Dim mt_last_1 As Double
    Dim mt_last_2 As Double
    Dim Z1_last As Double
    Dim Z2_last As Double

    Dim Var_1 As Double
    Dim Var_2 As Double
    Dim Var_3 As Double
    Dim Var_4 As Double
    Dim V_1 As Double
    Dim tempStr As String
    Dim str1 As String
    Dim Flag_1 As Double
    Dim Flag_Bend As Int16
    Dim Flag_Pitting As Int16
    Dim Str_flag As Int16
    Dim T As Int16
    Dim outputs As clsSpurGearC.Struct_SpurGearOutPuts
    Dim ret As Int16
    Dim TempRootRadius As Double
    Dim MaxCalRootRadius As Double
    Dim BasePitch As Double
    Dim CircularPitch As Double
    Dim ToothRootThk As Double
    Dim Inverse_Alpha As Double
    Dim retFromSelectBestSet As Int16

    'Common Variables definitions ends 

    'Common Variables definitions starts 
    Dim C_Gama As Double
    Dim C_dash As Double
    Dim Y_p As Double
    Dim Y_alpha As Double
    Dim Y_alpha1 As Double
    Dim Y_alpha2 As Double
    Dim fptP As Double
    Dim fpbP As Double
    Dim fptG As Double
    Dim fpbG As Double
    Dim F_bx As Double
    Dim F_by As Double
    Dim FH_beta As Double
    Dim GearAccuracy As Int16
    Dim RefDiaRange As Int16
    Dim ModuleRange As Int16
    Dim FaceWidthRange As Int16
    Dim u_Act As Double
    Dim GR_act As Double
    Dim N_E1 As Double
    Dim FailureNumber As Integer
    Dim FailureString As String
    Dim CalFlag As Int16
    ''' <summary>
    ''' Selects the addendum and whole-depth factors: 0 gives 1 and 2.25, 1 gives 0.8 and 1.9, 2
    ''' gives 1.1 and 2.6, all in modules. Any other value leaves hkk1, hkk2 and h as they were.
    ''' </summary>
    Dim TeethType As Int16 = 0
    ''' <summary>
    ''' Centre-distance modification in modules: the given centre distance divided by mn, minus the
    ''' standard distance (Z1 + Z2) / (2 cos Beta).
    ''' </summary>
    Dim Y As Double
    'Common Variables definitions ends 

    Dim temp As Double
    Dim temp1 As Double
    Dim temp2 As Double
    Dim temp3 As Double
    ''' <summary>
    ''' Pinion and gear addenda; each is built from the mating member's shift, so hkk1 uses x2 and
    ''' hkk2 uses x1.
    ''' </summary>
    Dim hkk1 As Double
    Dim hkk2 As Double
    Dim h As Double
    Dim Kf1 As Double
    Dim Kf2 As Double

    ''' <summary>
    ''' Candidate numbers of spanned teeth, the floor and ceiling of Zm1th and Zm2th, with their
    ''' span lengths in Sm11 to Sm22.
    ''' </summary>
    Dim Zm11 As Double
    Dim Zm12 As Double
    Dim Zm21 As Double
    Dim Zm22 As Double
    Dim Zm1th As Double
    Dim Zm2th As Double
    Dim Sm11 As Double
    Dim Sm12 As Double
    Dim Sm21 As Double
    Dim Sm22 As Double
    Dim Son1 As Double
    Dim Son2 As Double
    Dim Zvv1 As Double
    Dim Zvv2 As Double
    Dim Theta_V1 As Double
    Dim Theta_V2 As Double
    Dim Sj1 As Double
    Dim Sj2 As Double
    Dim hj1 As Double
    Dim hj2 As Double

    ''' <summary>
    ''' Entry point: routes to the external or internal path and releases the helpers afterwards.
    ''' Because all state is module-level, calls must not overlap.
    ''' </summary>
    Public Function A_CALCULATE(inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo ErrHandler

        ' Clears the shared fields so that values left by a previous calculation do not leak into
        ' this one.
        CLEAR_ALL_VAR()
        tempStr = ""
        str1 = ""
        Flag_1 = 0
        Str_flag = 0
        T = 0

        regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
        dbObj = New SEERDataBaseClass("DTSEERV19")
        ' Which database opens depends on inputs.stdChoosen. If no connection comes back, the
        ' function returns an output with IsGeometryFail set. That early Return skips the
        ' ErrHandler block, so warnMsg stays unset there.
        rado = dbObj.OpenConnection(inputs.stdChoosen)
        If IsNothing(rado) Then

            If Not IsNothing(rado) AndAlso rado.State = ConnectionState.Open Then
                rado.Close()
            End If

            Dim op As New Struct_SpurGearOutPuts
            op.IsGeometryFail = True
            op.txtStrCheck = False
            Return op
        End If
        ' TG 1 selects the external path and TG 2 the internal one. Any other value produces the
        ' same failure output as a missing connection, but still closes the connection and reaches
        ' ErrHandler.
        If inputs.TG = 1 Then
            A_CALCULATE = EX_Calculate_1(inputs)
        ElseIf inputs.TG = 2 Then
            A_CALCULATE = Int_Calculate_1(inputs)
        Else

            Dim op As New Struct_SpurGearOutPuts
            op.IsGeometryFail = True
            op.txtStrCheck = False
            A_CALCULATE = op
        End If

        If rado.State = ConnectionState.Open Then
            rado.Close()
        End If
' Reached both by normal fall-through and by an error jump, so the helpers are released and
' warnMsg is set to 1 on every path except the early return. After an error, the result holds
' whatever A_CALCULATE had been assigned, possibly nothing.
ErrHandler:

        regionalObj = Nothing
        dbObj = Nothing

        A_CALCULATE.warnMsg = 1


    End Function
    ''' <summary>
    ''' Runs the base calculation chosen by inputs.CG and gathers its outputs. When inputs.AC is 1,
    ''' it then fixes Z1, Z2, mn, Beta, Alpha_n and a_given, recomputes the geometry and returns the
    ''' advanced outputs instead.
    ''' </summary>
    Private Function EX_Calculate_1(inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo ErrHandler
        ' CG values other than 1 to 3 run no base routine, and GetOutputs_All then reads whatever
        ' the fields already hold.
        If inputs.CG = 1 Then
            EX_CG1_SC1(inputs)
        ElseIf inputs.CG = 2 Then
            EX_CG2_SC1(inputs)
        ElseIf inputs.CG = 3 Then
            EX_CG3_SC1(inputs)
        End If


        Dim o1 As New Struct_SpurGearOutPuts
        o1 = GetOutputs_All(inputs, CalFlag)

        If (inputs.AC = 1) Then

            ' Replay path: takes the finalized parameters straight from inputs, without showing
            ' the dialog.
            If (inputs.LastCommandLoad = True) Then

                Z1 = inputs.cboTeeth1
                Z2 = inputs.cboTeeth2
                U = Z2 / Z1
                mn = inputs.cboModule
                a_given = inputs.cboCentDist
                a_last = a_given
                Beta = inputs.cboHelixAng
                Alpha_n = inputs.cboTanAng
                TeethType = inputs.TeethType
            Else
                ' The finalize dialog shows the base results with captions taken from inputs, and
                ' the user may edit them before applying.
                Dim oForm As New frmFinalizeResult()

                oForm.Text = inputs.lblAC_FinalizeOutputResults
                oForm.GroupBox1.Text = inputs.lblAC_AppendOutputParameters
                oForm.Label14.Text = inputs.lblAC_NoOfTeethOnPinion
                oForm.Label13.Text = inputs.lblAC_NoOfTeethOnGear
                oForm.Label12.Text = inputs.lblAC_Module
                oForm.Label10.Text = inputs.lblAC_HelixAngle
                oForm.Label9.Text = inputs.lblAC_PressureAngle
                oForm.Label11.Text = inputs.lblAC_CenterDistance
                oForm.Label6.Text = inputs.lblAC_TeethTypes

                oForm.lblAC_NA = inputs.lblAC_NA
                oForm.lblAC_StubbedGear = inputs.lblAC_StubbedGear
                oForm.lblAC_LongGear = inputs.lblAC_LongGear
                oForm.btn_Apply.Text = inputs.lblAC_Apply
                oForm.TempZ1 = CStr(o1.cboTeeth1)
                oForm.TempZ2 = CStr(o1.cboTeeth2)
                oForm.TempMn = CStr(o1.cboModule)
                oForm.TempCD = CStr(o1.cboCentDist)
                oForm.TempHA = CStr(o1.cboHelixAng)
                ' The pressure angle is seeded from the field Alpha_n, not from o1.
                oForm.TempPA = CStr(Alpha_n)
                oForm.Geartype = 0
                oForm.ShowDialog()

                ' CInt and CDbl raise on text that is not numeric. On Error then jumps to
                ' ErrHandler, and the function returns without a result.
                Z1 = CInt(oForm.TempZ1)
                Z2 = CInt(oForm.TempZ2)
                mn = CDbl(oForm.TempMn)
                a_given = CDbl(oForm.TempCD)
                Beta = CDbl(oForm.TempHA)
                Alpha_n = CDbl(oForm.TempPA)
                TeethType = oForm.TeethType
                oForm.Dispose()

                ' U is computed before the positive-value guard. In Double arithmetic, Z1 = 0
                ' yields infinity or NaN rather than an exception.
                U = Z2 / Z1
                ' Writes the finalized values back into inputs before
                ' AdvanceCalculations_ExternalGear and GetOutputs_All_AdvanceCalculations read
                ' them.
                inputs.cboDGearRatio = U
                inputs.cboHelixAng = Beta
                inputs.cboModule = mn
                inputs.cboTanAng = Alpha_n
                inputs.cboTeeth1 = Z1
                inputs.cboTeeth2 = Z2
                inputs.cboCentDist = a_given
                a_last = a_given
            End If
            ' The advanced geometry runs only with positive tooth counts and module. Otherwise
            ' GetOutputs_All_AdvanceCalculations still runs on the current field values.
            If (Z1 > 0 And Z2 > 0 And mn > 0) Then
                AdvanceCalculations_ExternalGear(inputs)
            End If

            o1 = GetOutputs_All_AdvanceCalculations(inputs, CalFlag)
        End If

        Return o1

' Any runtime error in this function or its callees lands here, and the function ends without an
' assigned result.
ErrHandler:
    End Function

    ''' <summary>
    ''' Internal-gear counterpart of EX_Calculate_1, with the same base, finalize and
    ''' advanced-output sequence.
    ''' </summary>
    Private Function Int_Calculate_1(inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo ErrHandler
        If inputs.CG = 1 Then
            Int_Calculate_1 = Int_CG1_SC1(inputs)
        ElseIf inputs.CG = 2 Then
            Int_Calculate_1 = Int_CG2_SC1(inputs)
        ElseIf inputs.CG = 3 Then
            Int_Calculate_1 = Int_CG3_SC1(inputs)
        End If

        Dim o1 As New Struct_SpurGearOutPuts
        o1 = GetOutputs_All(inputs, CalFlag)

        If (inputs.AC = 1) Then

            If (inputs.LastCommandLoad = True) Then
                Z1 = inputs.cboTeeth1
                Z2 = inputs.cboTeeth2
                U = Z2 / Z1
                mn = inputs.cboModule
                a_given = inputs.cboCentDist
                a_last = a_given
                Beta = inputs.cboHelixAng
                Alpha_n = inputs.cboTanAng
                TeethType = inputs.TeethType
            Else
                Dim oForm As New frmFinalizeResult()
                oForm.Text = inputs.lblAC_FinalizeOutputResults
                oForm.GroupBox1.Text = inputs.lblAC_AppendOutputParameters
                oForm.Label14.Text = inputs.lblAC_NoOfTeethOnPinion
                oForm.Label13.Text = inputs.lblAC_NoOfTeethOnGear
                oForm.Label12.Text = inputs.lblAC_Module
                oForm.Label10.Text = inputs.lblAC_HelixAngle
                oForm.Label9.Text = inputs.lblAC_PressureAngle
                oForm.Label11.Text = inputs.lblAC_CenterDistance
                oForm.Label6.Text = inputs.lblAC_TeethTypes

                oForm.lblAC_NA = inputs.lblAC_NA
                oForm.lblAC_StubbedGear = inputs.lblAC_StubbedGear
                oForm.lblAC_LongGear = inputs.lblAC_LongGear
                oForm.btn_Apply.Text = inputs.lblAC_Apply

                oForm.TempZ1 = CStr(o1.cboTeeth1)
                oForm.TempZ2 = CStr(o1.cboTeeth2)
                oForm.TempMn = CStr(o1.cboModule)
                oForm.TempCD = CStr(o1.cboCentDist)
                oForm.TempHA = CStr(o1.cboHelixAng)
                oForm.TempPA = CStr(Alpha_n)
                oForm.Geartype = 1
                ' For internal gears, the dialog opens with the helix-angle and teeth-type inputs
                ' disabled and Geartype set to 1.
                oForm.txt_HelixAngle.Enabled = False
                oForm.Cmb_TeethType.Enabled = False
                oForm.ShowDialog()

                Z1 = CInt(oForm.TempZ1)
                Z2 = CInt(oForm.TempZ2)
                mn = CDbl(oForm.TempMn)
                a_given = CDbl(oForm.TempCD)
                Beta = CDbl(oForm.TempHA)
                Alpha_n = CDbl(oForm.TempPA)
                TeethType = oForm.Geartype
                oForm.Dispose()
                U = Z2 / Z1
                inputs.cboDGearRatio = U
                inputs.cboHelixAng = Beta
                inputs.cboModule = mn
                inputs.cboTanAng = Alpha_n
                inputs.cboTeeth1 = Z1
                inputs.cboTeeth2 = Z2
                inputs.cboCentDist = a_given
                a_last = a_given
            End If
            If (Z1 > 0 And Z2 > 0 And mn > 0) Then
                ' Reached only with positive Z1, Z2 and mn, as on the external path.
                AdvanceCalculations_InternalGear(inputs)
            End If

            o1 = GetOutputs_All_AdvanceCalculations(inputs, CalFlag)
        End If

        Return o1

ErrHandler:
    End Function


    ''' <summary>
    ''' Declared without a return type; all its results go into module fields and into outputs. It
    ''' derives angles and the total shift from the given centre distance, lets the user split the
    ''' shift, builds diameters, span and chordal dimensions, then calls a strength routine.
    ''' </summary>
    Private Function AdvanceCalculations_ExternalGear(inputs As Struct_SpurGearInputs)
        Try
            ' Transverse module from the given centre distance: a_given = 60 with Z1 + Z2 = 60
            ' gives mt = 2.
            mt = a_given * 2 / (Z1 + Z2)
            ' Transverse pressure angle from tan Alpha_t = tan Alpha_n / cos Beta; for Beta = 0,
            ' Alpha_t equals Alpha_n.
            temp = Math.Tan(Alpha_n * 0.017453292519943295) / (System.Math.Cos(Beta * 0.017453292519943295))
            Alpha_t = Math.Atan(temp) * (180 / System.Math.PI)
            ' Example: Z1 = 20, Z2 = 40, mn = 2, Beta = 0 and a_given = 61 give Y = 30.5 - 30 =
            ' 0.5. With a_given = 60, Y is 0.
            Y = a_given / mn - (Z1 + Z2) / (2 * Math.Cos(Beta * 0.017453292519943295))
            ' Working transverse angle in radians. For the example, cos 20° / (2 * 0.5 / 60 + 1) =
            ' 0.9243, giving about 22.46°. An argument above 1 makes Acos return NaN.
            temp = Math.Cos(Alpha_t * 0.017453292519943295) / (2 * Y * System.Math.Cos(Beta * 0.017453292519943295) / (Z1 + Z2) + 1)
            Alpha_wt = Math.Acos(temp)

            ' Involute functions, tan minus the angle in radians: inv 20° is about 0.0149 and inv
            ' 22.46° about 0.0214.
            inv_Alpha_t = Math.Tan(Alpha_t * PI / 180) - Alpha_t * PI / 180
            inv_Alpha_wt = Math.Tan(Alpha_wt) - Alpha_wt
            ' For the example, 60 * (0.0214 - 0.0149) / (2 * tan 20°) gives T_cor of about 0.535,
            ' rounded to four decimals. With Y = 0 the two angles match and T_cor is 0.
            T_cor = Math.Round(((Z1 + Z2) * (inv_Alpha_wt - inv_Alpha_t)) / (2 * Math.Tan(Alpha_n * 0.017453292519943295)), 4) 'in mm
            ' Stops a NaN from the Acos above spreading through the dialog and every later result.
            If (Double.IsInfinity(T_cor) Or Double.IsNaN(T_cor)) Then T_cor = 0

            Dim oForm As New frmCorrectionMethods

            oForm.Text = inputs.lblAC_CorrectionMethods
            oForm.Label6.Text = inputs.lblAC_CorrectionMethods
            oForm.Label1.Text = inputs.lblAC_TotalCorrection
            oForm.chkBacklash.Text = inputs.lblAC_BacklashCalculations
            oForm.Label8.Text = inputs.lblAC_X1
            oForm.Label10.Text = inputs.lblAC_X1
            oForm.Label2.Text = inputs.lblAC_X1
            oForm.Label5.Text = inputs.lblAC_X1
            oForm.Label7.Text = inputs.lblAC_X2
            oForm.Label9.Text = inputs.lblAC_X2
            oForm.Label3.Text = inputs.lblAC_X2
            oForm.Label4.Text = inputs.lblAC_X2

            oForm.GRB1.Text = inputs.lblAC_X1Eqlto0
            oForm.GRB2.Text = inputs.lblAC_ProportionatewithSizes
            oForm.GRB3.Text = inputs.lblAC_SetX1
            oForm.GRB4.Text = inputs.lblAC_Percentage

            oForm.lblAC_X1Eqlto0 = inputs.lblAC_X1Eqlto0
            oForm.lblAC_ProportionatewithSizes = inputs.lblAC_ProportionatewithSizes
            oForm.lblAC_X1Asinput = inputs.lblAC_X1asinput
            oForm.lblAC_Percentage = inputs.lblAC_Percentage
            oForm.btn_Apply.Text = inputs.lblAC_Apply
            Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
            ' GetObject needs a running Solid Edge instance; otherwise it raises, and the Catch
            ' passes the error on to EX_Calculate_1, which then returns no result.
            oDoc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

            ' Replay path: reuses the saved shifts and backlash choice without the dialog, then
            ' clears the replay flag on inputs.
            If (inputs.LastCommandLoad = True) Then
                x1 = inputs.txtUnitCorr1
                x2 = inputs.txtUnitCorr2
                BacklashFlag = inputs.BacklashCal
                inputs.LastCommandLoad = False
            Else
                ' units holds the formatted zero; dropping its first character leaves the unit
                ' suffix, which is removed from value so that the box shows a bare number. T_cor
                ' is divided by 1000 before formatting in the document's length units.
                Dim units As String = oDoc.UnitsOfMeasure.FormatUnit(1, 0, 0)
                Dim value As String = oDoc.UnitsOfMeasure.FormatUnit(1, T_cor / 1000, 5)
                oForm.txtTotalCor.Text = value.Replace(units.Substring(1), "")
                oForm.Z1 = Z1
                oForm.Z2 = Z2
                oForm.Geartype = 0
                oForm.ShowDialog()
                ' ParseUnit reads the edited text back, and the factor 1000 undoes the division
                ' applied when the box was filled.
                x1 = oDoc.UnitsOfMeasure.ParseUnit(1, oForm.Fin_X1) * 1000
                x2 = oDoc.UnitsOfMeasure.ParseUnit(1, oForm.Fin_X2) * 1000
                If (oForm.chkBacklash.Checked = True) Then
                    BacklashFlag = True
                Else
                    BacklashFlag = False
                End If
            End If
            oForm.Dispose()

            ' Reference diameters Z mn / cos Beta: Z1 = 20, mn = 2 and Beta = 0 give d1 = 40.
            d1 = Z1 * mn / (System.Math.Cos(Beta * (PI / 180)))
            d2 = Z2 * mn / (Math.Cos(Beta * (PI / 180)))


            Db1 = d1 * Math.Cos(Alpha_t * PI / 180)
            Db2 = d2 * Math.Cos(Alpha_t * PI / 180)

            ' Working diameters divide by cos Alpha_wt while it is still in radians, so this must
            ' come before the conversion to degrees further down.
            Dw1 = Db1 / Math.Cos(Alpha_wt)
            Dw2 = Db2 / Math.Cos(Alpha_wt)

            If (TeethType = 0) Then
                hkk1 = (1 + Y - x2) * mn
                hkk2 = (1 + Y - x1) * mn
                h = (2.25 + Y - T_cor) * mn
            ElseIf (TeethType = 1) Then
                hkk1 = (0.8 + Y - x2) * mn
                hkk2 = (0.8 + Y - x1) * mn
                h = (1.9 + Y - T_cor) * mn
            ElseIf (TeethType = 2) Then
                hkk1 = (1.1 + Y - x2) * mn
                hkk2 = (1.1 + Y - x1) * mn
                h = (2.6 + Y - T_cor) * mn
            End If

            ' Tip diameter adds twice the addendum; root diameter subtracts twice the whole depth
            ' h from the tip. For the example with Y = 0, standard teeth and no shift, Da1 = 44
            ' and Dr1 = 35.
            Da1 = d1 + 2 * hkk1
            Da2 = d2 + 2 * hkk2
            Dr1 = Da1 - 2 * h
            Dr2 = Da2 - 2 * h

            ' temp1, temp2 and temp3 together give Kf1, which sets how many teeth a span
            ' measurement covers. For Z1 = 20, x1 = 0, Beta = 0 and Alpha_n = 20°: temp1 = 1,
            ' temp2 = 0.364 and temp3 = 0.0149, so Kf1 is about 0.111.
            temp1 = 1 + Math.Pow(Math.Sin(Beta * PI / 180), 2) / (Math.Pow(Math.Cos(Beta * PI / 180), 2) + Math.Pow(Math.Tan(Alpha_n * PI / 180), 2))
            temp2 = Math.Sqrt((Math.Pow(Math.Cos(Beta * PI / 180), 2) + Math.Pow(Math.Tan(Alpha_n * PI / 180), 2)) * Math.Pow(((1 / Math.Cos(Beta * PI / 180)) + (2 * (x1 / Z1))), 2) - 1)

            temp3 = inv_Alpha_t + 2 * (x1 / Z1) * Math.Tan(Alpha_n * PI / 180)
            Kf1 = (1 / PI) * ((temp1 * temp2) - temp3)                      '#---------Kf1-#
            ' The floor and ceiling of Z1 Kf1 + 0.5 give two candidate span counts; for the
            ' example, 2.72 gives 2 and 3. An exact integer makes both candidates equal.
            Zm1th = Z1 * Kf1 + 0.5
            Zm11 = Math.Floor(Zm1th)                                          '#---------Zm11-#
            ' Span length mn cos Alpha_n (pi (Zm - 0.5) + Z inv Alpha_t) + 2 x mn sin Alpha_n. For
            ' the example with mn = 2 this gives Sm11 of about 9.42 and Sm12 of about 15.32.
            temp1 = PI * (Zm11 - 0.5) + (Z1 * inv_Alpha_t)
            temp2 = mn * Math.Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x1 * mn * Math.Sin(Alpha_n * PI / 180)
            Sm11 = temp2 + temp3                                               '#---------Sm11-#
            Zm12 = Math.Ceiling(Zm1th)                                         '#---------Zm12-#
            temp1 = PI * (Zm12 - 0.5) + (Z1 * inv_Alpha_t)
            temp2 = mn * Math.Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x1 * mn * Math.Sin(Alpha_n * PI / 180)
            Sm12 = temp2 + temp3                                            '#---------Sm12-#


            ' The same span calculation for the gear, using Z2 and x2.
            temp1 = 1 + Math.Pow(Math.Sin(Beta * PI / 180), 2) / (Math.Pow(Math.Cos(Beta * PI / 180), 2) + Math.Pow(Math.Tan(Alpha_n * PI / 180), 2))
            temp2 = Math.Sqrt((Math.Pow(Math.Cos(Beta * PI / 180), 2) + Math.Pow(Math.Tan(Alpha_n * PI / 180), 2)) * Math.Pow(((1 / Math.Cos(Beta * PI / 180)) + (2 * (x2 / Z2))), 2) - 1)
            temp3 = inv_Alpha_t + (2 * (x2 / Z2) * Math.Tan(Alpha_n * PI / 180))
            Kf2 = (1 / PI) * ((temp1 * temp2) - temp3)
            Zm2th = Z2 * Kf2 + 0.5
            Zm21 = Math.Floor(Zm2th)                                                  '#---------Zm21-#
            temp1 = PI * (Zm21 - 0.5) + (Z2 * inv_Alpha_t)
            temp2 = mn * Math.Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x2 * mn * Math.Sin(Alpha_n * PI / 180)

            Sm21 = temp2 + temp3                                               '#---------Sm21-#
            Zm22 = Math.Ceiling(Zm2th)                                                  '#---------Zm22-#
            temp1 = PI * (Zm22 - 0.5) + (Z2 * inv_Alpha_t)
            temp2 = mn * Math.Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x2 * mn * Math.Sin(Alpha_n * PI / 180)
            Sm22 = temp2 + temp3                                                '#---------Sm22-#
            ' Normal tooth thickness at the reference circle; it is pi mn / 2, about 3.14 for mn =
            ' 2, when the shift is zero.
            Son1 = ((PI / 2) + (2 * x1 * Math.Tan(Alpha_n * PI / 180))) * mn              '#--------Son1-#
            Son2 = ((PI / 2) + (2 * x2 * Math.Tan(Alpha_n * PI / 180))) * mn      '#---------Son2-#
            ' Virtual tooth count Z / cos³ Beta, used for the chordal dimensions of helical teeth;
            ' it equals Z for spur gears.
            Zvv1 = Z1 / Math.Pow(Math.Cos(Beta * PI / 180), 3)
            Zvv2 = Z2 / Math.Pow(Math.Cos(Beta * PI / 180), 3)
            ' Half the tooth angle in degrees on the virtual gear: Zvv1 = 20 with x1 = 0 gives
            ' 4.5°.
            Theta_V1 = 90 / Zvv1 + (360 * x1 * Math.Tan(Alpha_n * PI / 180) / (PI * Zvv1))     '#---------theta_v1-#
            Theta_V2 = 90 / Zvv2 + (360 * x2 * Math.Tan(Alpha_n * PI / 180) / (PI * Zvv2))     '#---------theta_v2-#
            ' Chordal thickness: 20 * 2 * sin 4.5° is about 3.14.
            Sj1 = Zvv1 * mn * Math.Sin(Theta_V1 * PI / 180)             '#---------Sj1-#
            Sj2 = Zvv2 * mn * Math.Sin(Theta_V2 * PI / 180)             '#---------Sj2-#
            ' Chordal height adds the arc rise to the addendum: 20 * (1 - cos 4.5°) is about
            ' 0.062, plus hkk1 = 2, giving about 2.062.
            hj1 = (Zvv1 * mn / 2) * (1 - Math.Cos(Theta_V1 * PI / 180)) + hkk1        '#---------hj1-#
            hj2 = (Zvv2 * mn / 2) * (1 - Math.Cos(Theta_V2 * PI / 180)) + hkk2        '#---------hj2-#
            ' Keeps the pinion's root radius between 0.3 mn and 0.4 mn, while the gear always gets
            ' 0.3 mn. With mn = 2, RootRad values of 0.5, 0.7 and 1.0 give 0.6, 0.7 and 0.8.
            If (inputs.RootRad < (0.3 * mn)) Then
                Rho_ao1 = 0.3 * mn
                Rho_ao2 = 0.3 * mn
            ElseIf (inputs.RootRad > (0.4 * mn)) Then
                Rho_ao1 = 0.4 * mn
                Rho_ao2 = 0.3 * mn
            Else
                Rho_ao1 = inputs.RootRad
                Rho_ao2 = 0.3 * mn
            End If

            Cont_ratio = 0
            ' Ratio of the standard centre distance (d1 + d2) / 2 to the given one.
            ' With a_given = 0 it is infinite.
            W1 = ((((d1 + d2) / 2) / a_given) * Math.Cos(Alpha_n * 0.017453292519943295))
            ' atan(-W / sqrt(1 - W²)) + pi / 2 equals arccos W, converted to degrees. A W1 above 1
            ' makes the square root NaN.
            Alpha_w = (Math.Atan(-W1 / Math.Sqrt(-W1 * W1 + 1)) + 2 * Math.Atan(1)) * (180 / System.Math.PI)
            ' Converted to degrees in place; the strength routines below receive it in that form.
            Alpha_wt = Alpha_wt * 180 / PI

            V_1 = Math.Tan(Alpha_n * 0.017453292519943295) / (Math.Cos(Beta * 0.017453292519943295))
            ' Recomputes the transverse angle with the same formula as at the start of the method.
            Alpha_t = (Math.Atan(V_1)) * (180 / Math.PI)

            V_1 = Math.Sin(Beta * (0.017453292519943295)) * (Math.Cos(Alpha_n * 0.017453292519943295)) 'Deg to rad conversion
            ' Base helix angle as arcsine of sin Beta cos Alpha_n, with the arcsine written
            ' through atan; Beta = 0 gives 0.
            Beta_B = Math.Atan(V_1 / Math.Sqrt(-V_1 * V_1 + 1)) * (180 / Math.PI) 'rad to deg.
            ' Passes the angle through the regional helper with the pattern 0.000, which needs the
            ' regionalObj created by A_CALCULATE.
            Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")
            ' SC 1 and 3 select the strength routine; any other value leaves outputs from earlier
            ' work unchanged.
            If (inputs.SC = 1) Then
                outputs = getBend_strength_AdvanceCalculations(inputs) 'AGMA method Bending & Pitting strengths.
            ElseIf inputs.SC = 3 Then
                outputs = getStrength_ISO_SC1_CG1_AdvanceCalculations(Beta, U, Z1, Z2, Beta_B, ret, inputs)
            End If
            oForm = Nothing


        Catch ex As Exception
            Throw
        End Try
    End Function

End Module
