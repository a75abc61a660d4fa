' Works out the geometry and contact ratio of a gear pair from shared module-level state, then
' hands off to a strength routine chosen by inputs.SC. EX_CG3_SC1 and Int_CG3_SC1 take both tooth
' counts and the module as given. Int_CG1_SC1 picks the module from the GearModules table, and
' Int_CG2_SC1 picks the pinion tooth count. Each entry point first fills Beta, Alpha_n, mn, mt,
' Z1, Z2, a and a_given, and only then runs the correction, contact-ratio and strength calls,
' because those read the same fields. Cal_ContRatio turns a centre distance into profile shifts,
' diameters and a contact ratio, and stores them in slot Cur_index of SS_1.
Imports System.Data.SQLite
Imports SEERCommon.SEERReginalSetttingsClass
Imports PriteRa.clsSpurGearC
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module SpurGearAdv_Cal


    ''' <summary>
    ''' Runs the given-teeth case with a centre distance worked out from the tooth counts. inputs.TG
    ''' chooses between the sum (TG = 1) and the difference (TG = 2) of the pitch radii. Any runtime
    ''' error jumps to FunctionError, and the function then returns an empty output structure.
    ''' </summary>
    Private Function EX_CG3_SC1(ByVal inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo FunctionError
        Dim View As Short
        Str_flag = 0

        Beta = inputs.cboHelixAng
        U = inputs.cboDGearRatio

        mn = inputs.cboModule        'mn-Normal module

        Alpha_n = inputs.cboTanAng
        Z1 = inputs.cboTeeth1
        Z2 = inputs.cboTeeth2

        ' Transverse module from the normal module, for example mn = 2 and Beta = 15° gives 2 /
        ' 0.96593 = 2.0706.
        mt = mn / Math.Cos(Beta * Math.PI / 180)
        ' FV_Renamed = 1 takes the face widths the user typed in. Otherwise the pinion gets 16·mn
        ' and the gear one module less, so mn = 2 gives 32 and 30.
        If inputs.FV_Renamed = 1 Then
            b1 = inputs.txtFaceW1     '16mn
            b2 = inputs.txtFaceW2     '16mn-mn 'choose gear width according to its pinion G=16mn
        Else
            b1 = 16 * mn              '16mn
            b2 = b1 - mn              '16mn-mn 'choose gear width according to its pinion G=16mn
        End If
        ' Transverse pressure angle is atan(tan αn / cos β). For αn = 20° and β = 15° this is
        ' atan(0.37681) = 20.647°, which rounds to 20.65.
        V_1 = Math.Tan(Alpha_n * Math.PI / 180) / Math.Cos(Beta * Math.PI / 180)
        Alpha_t = Math.Atan(V_1) * (180.0# / Math.PI)
        Alpha_t = regionalObj.FormatNumber(Alpha_t, "0.00") ' temperoray putted this function here for test
        V_1 = Math.Sin(Beta * Math.PI / 180) * Math.Cos(Alpha_n * Math.PI / 180)

        ' atan(V/√(1−V²)) is asin(V), so Beta_B = asin(sin β · cos αn). For β = 15° and αn = 20°
        ' that is asin(0.24321) = 14.076°.
        Beta_B = Math.Atan(V_1 / Math.Sqrt(-V_1 * V_1 + 1)) * (180.0# / Math.PI)
        Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")
        d1 = Z1 * mt
        d2 = Z2 * mt

        ' A TG value other than 1 or 2 leaves a holding whatever it held before.
        If inputs.TG = 1 Then
            a = (d1 + d2) / 2
        ElseIf inputs.TG = 2 Then
            a = (d2 - d1) / 2
        End If

        Dim inv_alpha, Alpha_wt_max, UU As Double
        UU = Z2 / Z1
        ' Starting a_given is the sum form (Z1+Z2)·mn/(2 cos β), which is handed to GetCorrection
        ' whatever the TG value is.
        a_given = (((Z1 + Z2) / (2 * Math.Cos(Beta * PI / 180)))) * mn
        GetCorrection(inputs, a_given)
        ' inv_alpha is the involute of the working angle: the involute of the transverse angle
        ' plus the part added by x1 + x2, using x1 and x2 as they stand after GetCorrection.
        inv_Alpha_t = (Math.Tan(Alpha_t * Math.PI / 180) - Alpha_t * Math.PI / 180)
        inv_alpha = 2 * (x1 + x2) * Math.Tan(Alpha_n * Math.PI / 180) / (Z1 + Z2) + inv_Alpha_t
        ' Finds the working transverse angle by stepping up from 1° in 0.0001° steps until its
        ' involute passes inv_alpha. Alpha_wt_max starts at 0, so the loop runs whenever inv_alpha
        ' ≥ 0. The step is added after each test, so the result lies one step past the crossing.
        ' About 200,000 passes are needed near 20°.
        Alpha_wt = 1
        Do While inv_alpha >= Alpha_wt_max
            Alpha_wt_max = Math.Tan(Alpha_wt * Math.PI / 180) - Alpha_wt * Math.PI / 180
            Alpha_wt += 0.0001
        Loop
        Alpha_wt = regionalObj.FormatNumber(Alpha_wt, "0.0000")
        ' Working centre distance from a·cos αt = a_w·cos αwt. With zero total shift, αwt is about
        ' αt, so a_given comes back about equal to a.
        a_given = a * Math.Cos(Alpha_t * Math.PI / 180) / Math.Cos(Alpha_wt * Math.PI / 180)
        a_given = regionalObj.FormatNumber(a_given, "0.000")
        W1 = (a / a_given) * Math.Cos(Alpha_n * Math.PI / 180)
        ' This expression equals acos(W1) in degrees. It has no guard, so a/a_given·cos αn above 1
        ' gives NaN here, unlike the guarded form in Cal_ContRatio.
        Alpha_w = (Math.Atan((-W1 / (Math.Sqrt(-W1 * W1 + 1)))) + 2 * Math.Atan(1)) * (180 / Math.PI)
        SS_cnt = 0
        ' SS_cnt = 0 marks the slot passed to Cal_ContRatio_1 for this single fixed pair.
        Cont_ratio = Cal_ContRatio_1(d1, d2, Z1, Z2, a_given, SS_cnt, 0, inputs)
        CircularPitch = PI * mn
        BasePitch = CircularPitch * Math.Cos(Alpha_t * PI / 180) 'base pitch
        Inverse_Alpha = Math.Tan(Alpha_n * PI / 180) - (Alpha_n * PI / 180)      'inverse of pressure angle
        ' Db2 comes from the last Cal_ContRatio run (or whatever set it), not from this method's
        ' d2. Any change to that order alters the root thickness.
        ToothRootThk = Db2 * ((CircularPitch / 2) / d2 + Inverse_Alpha)         'width of root circle
        MaxCalRootRadius = (BasePitch - ToothRootThk) / 2        'Maximum length of the radial root

        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao1 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao1 = 0.4 * mn
        Else
            Rho_ao1 = inputs.RootRad
        End If


        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao2 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao2 = 0.4 * mn
        Else
            Rho_ao2 = inputs.RootRad
        End If
        ' SC values other than 1 and 3 leave the return value at its default.
        If inputs.SC = 1 Then
            EX_CG3_SC1 = getBend_strength(inputs)
        ElseIf inputs.SC = 3 Then
            EX_CG3_SC1 = getStrength_ISO_SC1_CG1(Beta, U, Z1, Z2, Beta_B, View, inputs)
        End If
        Exit Function
FunctionError:
    End Function

    ''' <summary>
    ''' Searches modules from the database for a pair that reaches the requested centre distance,
    ''' builds three candidate tooth sets around it, and retries with the next module and one fewer
    ''' pinion tooth while T stays 0 after GetFinalCorrection.
    ''' </summary>
    Private Function Int_CG1_SC1(ByVal inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo FunctionError
        Dim Temp_Int_OutPuts As Struct_SpurGearOutPuts
        Dim View As Short
        Dim adapter As New SQLiteDataAdapter
        Dim ds As New DataSet
        Dim SQL As String
        Dim command As SQLiteCommand
        command = New SQLiteCommand
        CalFlag = 0
        Db1_flag = 0
        Dim Z1_s As Double, i As Integer, Z2_s As Double
        Str_flag = 0
        Beta = inputs.cboHelixAng
        U = inputs.cboDGearRatio

        N1 = inputs.txtSpeed1
        N2 = N1 / U
        Alpha_n = inputs.cboTanAng
        a_given = inputs.cboCentDist
        ' Only modules between 0.05 and 50 are read. They are tried in the order the query returns
        ' them.
        SQL = "select Module_1 from GearModules where Module_1 >= 0.05 and Module_1 <= 50"
        command.Connection = rado
        command.CommandText = SQL
        adapter.SelectCommand = command
        adapter.Fill(ds)
        ' The pinion is held at 25 teeth during the module search. Only the module changes between
        ' rows.
        Z1 = 25
        For i = 0 To ds.Tables.Item(0).Rows.Count - 1
            mn = ds.Tables(0).Rows(i).Item(0)
            mt = mn / Math.Cos(Beta * Math.PI / 180)

            V_1 = Math.Tan(Alpha_n * Math.PI / 180) / Math.Cos(Beta * Math.PI / 180)
            Alpha_t = Math.Atan(V_1) * (180.0# / Math.PI)
            V_1 = Math.Sin(Beta * Math.PI / 180) * Math.Cos(Alpha_n * Math.PI / 180)
            Beta_B = Math.Atan(V_1 / Math.Sqrt(-V_1 * V_1 + 1)) * (180.0# / Math.PI)
            Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")
            Z1 = Z1
            d1 = Z1 * mt
            ' The gear diameter is U·d1, not the rounded Z2·mt, so a depends on the exact ratio. a
            ' = 25·mt·(U−1)/2, so with U = 3 and Beta = 0, mn = 4 gives a = 100.
            d2 = U * d1
            Z2 = U * Z1
            Z2 = regionalObj.FormatNumber(Z2, "0")
            a = (d2 - d1) / 2 'Network Centre distance
            ' The search stops at the first module whose a equals or passes a_given. Modules that
            ' fall short call GetCorrection and are kept as the latest candidate. If the table is
            ' empty, the earlier _last values are used.
            If a = a_given Then
                a_last = a
                mt_last = mn
                Z1_last = Z1
                Z2_last = Z2
                Exit For
            ElseIf a < a_given Then
                GetCorrection(inputs, a_given)

                a_last = a
                mt_last = mn
                Z1_last = Z1
                Z2_last = Z2

            Else

                a_last = a
                mt_last = mn
                Z1_last = Z1
                Z2_last = Z2
                Exit For
            End If

        Next
        a = a_last
        mn = mt_last
        mt = mn / Math.Cos(Beta * Math.PI / 180)
        Z1 = Z1_last
        Z2 = Z2_last
        ' A zero module or tooth count after the search is reported as failure 12 through
        ' GetOutputs_All, and the method returns its default output.
        If mn = 0 Or Z1 = 0 Or Z2 = 0 Then
            FailureNumber = 12 : FailureString = FailureString & CStr(FailureNumber) & "##" : CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Exit Function
        End If
        If inputs.FV_Renamed = 1 Then
            b1 = inputs.txtFaceW1     '16mn
            b2 = inputs.txtFaceW2     '16mn-mn 'choose gear width according to its pinion G=16mn
        Else
            b1 = 16 * mn              '16mn
            b2 = b1 - mn              '16mn-mn 'choose gear width according to its pinion G=16mn
        End If

        Z1_s = Z1
        Z2_s = Z2
' Re-entry point for each retry. Z1_s is the lowest pinion count of the next three candidates.
Do1:
        SS_cnt = 1 'Saving the setsc
        For i = 0 To 2
            ' Gear teeth for candidate i are (Z1_s+i)·ratio minus 15 when that still leaves at
            ' least 9, otherwise Z1_s. With Z1_s = 25 and ratio 3: 75→60, 78→63, 81→66. With ratio
            ' 0.5: 12.5 fails the test and becomes 25.
            Z2_s = (Z1_s + i) * inputs.cboDGearRatio
            If (Z2_s - 15 >= 9) Then
                Z2_s = Z2_s - 15
            Else
                Z2_s = Z1_s
            End If
            Create_set1(Z1_s + i, Z2_s, mt, a_given, inputs)
        Next
        ' If retFromSelectBestSet is 0, no set was chosen and failure 12 is raised. Otherwise it
        ' indexes SS_1 for the chosen teeth and contact ratio.
        Temp_Int_OutPuts = SelectBestSet(1, inputs)
        If (retFromSelectBestSet = 0) Then
            FailureNumber = 12 : FailureString = FailureString & CStr(FailureNumber) & "##" : CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Return Temp_Int_OutPuts
        End If
        Z1 = SS_1(retFromSelectBestSet).SS_Z1
        Z2 = SS_1(retFromSelectBestSet).SS_Z2
        ' U is replaced by the ratio of the chosen set, and the strength routines receive that
        ' value.
        U = Z2 / Z1
        Cont_ratio = SS_1(retFromSelectBestSet).SS_CR
        Temp_Int_OutPuts = GetFinalCorrection(Z1, Z2, Cont_ratio, Beta, inputs)
        ' T = 0 with mt under 50 triggers a retry: getNext_mt changes mn, mt is worked out again,
        ' and Z1_s drops by one. Retries stop with failure once Z1_s is below 10, so at most a
        ' bounded number of passes run.
        If T = 0 And mt < 50 Then
            getNext_mt(inputs)
            mt = mn / Math.Cos(Beta * Math.PI / 180)
            If Z1_s >= 10 Then
                Z1_s -= 1
                GoTo Do1
            Else
                FailureNumber = 12 : FailureString = FailureString & CStr(FailureNumber) & "##"
                Temp_Int_OutPuts.CrashFlag = 1
                CalFlag = 1
                GetOutputs_All(inputs, CalFlag)
                Return Temp_Int_OutPuts
            End If
        ElseIf T = 0 And mt >= 50 Then
            FailureNumber = 12 : FailureString = FailureString & CStr(FailureNumber) & "##"
            Temp_Int_OutPuts.txtStrCheck = False
            Temp_Int_OutPuts.CrashFlag = 1
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Return Temp_Int_OutPuts
        End If
        CircularPitch = PI * mn
        BasePitch = CircularPitch * Math.Cos(Alpha_t * PI / 180)
        Inverse_Alpha = Math.Tan(Alpha_n * PI / 180) - (Alpha_n * PI / 180)
        ToothRootThk = Db2 * ((CircularPitch / 2) / d2 + Inverse_Alpha)
        MaxCalRootRadius = (BasePitch - ToothRootThk) / 2

        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao1 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao1 = 0.4 * mn
        Else
            Rho_ao1 = inputs.RootRad
        End If


        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao2 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao2 = 0.4 * mn
        Else
            Rho_ao2 = inputs.RootRad
        End If
        If inputs.SC = 1 Then
            Temp_Int_OutPuts = getBend_strength(inputs)
        ElseIf inputs.SC = 3 Then
            Temp_Int_OutPuts = getStrength_ISO_SC1_CG1(Beta, U, Z1, Z2, Beta_B, View, inputs)
        End If
        Return Temp_Int_OutPuts
FunctionError:
    End Function

    ''' <summary>
    ''' Keeps the user's module and raises the pinion count from 25 one tooth at a time until the
    ''' centre distance reaches a_given, then runs the same three-candidate selection as the
    ''' database search but with no retry.
    ''' </summary>
    Private Function Int_CG2_SC1(ByVal inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        Dim Temp_Int_OutPuts As Struct_SpurGearOutPuts
        Dim View As Short
        On Error GoTo FunctionError
        CalFlag = 0
        Db1_flag = 0
        Str_flag = 0
        Beta = inputs.cboHelixAng
        U = inputs.cboDGearRatio

        mn = inputs.cboModule        'mn-Normal module

        Alpha_n = inputs.cboTanAng
        a_given = inputs.cboCentDist
        Z1 = 25
        mt = mn / Math.Cos(Beta * Math.PI / 180)
        V_1 = Math.Tan(Alpha_n * Math.PI / 180) / Math.Cos(Beta * Math.PI / 180)
        Alpha_t = Math.Atan(V_1) * (180 / Math.PI)
        V_1 = Math.Sin(Beta * Math.PI / 180) * Math.Cos(Alpha_n * Math.PI / 180)

        Beta_B = Math.Atan(V_1 / Math.Sqrt(-V_1 * V_1 + 1)) * (180 / Math.PI)
        Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")
        ' Each pass adds mt·(U−1)/2 to a. With mt = 2 and U = 3, a_given = 60 is met exactly at Z1
        ' = 30 after starting from 50 at Z1 = 25.
        While (1)
            Z1 = Z1
            d1 = Z1 * mt
            d2 = U * d1
            Z2 = U * Z1
            Z2 = regionalObj.FormatNumber(Z2, "0")
            a = (d2 - d1) / 2 'Network Centre distance
            ' U ≤ 1 makes a zero or negative, and the loop could never reach a_given. The method
            ' leaves with its default output, and the flag set on the local copy is not returned.
            If a <= 0 Then
                Temp_Int_OutPuts.txtStrCheck = False
                Exit Function
            End If
            ' An exact match jumps past the loop. A short a calls GetCorrection and tries one more
            ' tooth. An overshoot keeps that pair and leaves the loop.
            If a = a_given Then
                a_last = a
                mt_last = mn
                Z1_last = Z1
                Z2_last = Z2
                GoTo nextEx
            ElseIf a < a_given Then
                GetCorrection(inputs, a_given)
                a_last = a
                mt_last = mn
                Z1_last = Z1
                Z2_last = Z2
                Z1 += 1
            Else
                a_last = a
                mt_last = mn
                Z1_last = Z1
                Z2_last = Z2
                Exit While
            End If
        End While
nextEx:
        a = a_last
        mn = mt_last
        Z1 = Z1_last
        Z2 = Z2_last
        mt = mn / Math.Cos(Beta * Math.PI / 180)
        If mn = 0 Or Z1 = 0 Or Z2 = 0 Then
            FailureNumber = 12 : FailureString = FailureString & CStr(FailureNumber) & "##" : CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Exit Function
        End If
        If inputs.FV_Renamed = 1 Then
            b1 = inputs.txtFaceW1     '16mn
            b2 = inputs.txtFaceW2     '16mn-mn 'choose gear width according to its pinion G=16mn
        Else
            b1 = 16 * mn              '16mn
            b2 = b1 - mn              '16mn-mn 'choose gear width according to its pinion G=16mn
        End If

        Dim Z1_s As Double
        Dim Z2_s As Double
        Z1_s = Z1
        Z2_s = Z2
        SS_cnt = 1
        ' Same candidate rule as the database search: three pinion counts, with gear teeth reduced
        ' by 15 when at least 9 remain.
        For i As Integer = 0 To 2
            Z2_s = (Z1_s + i) * inputs.cboDGearRatio
            If (Z2_s - 15 >= 9) Then
                Z2_s = Z2_s - 15
            Else
                Z2_s = Z1_s
            End If
            Create_set1(Z1_s + i, Z2_s, mt, a_given, inputs)
        Next
        Temp_Int_OutPuts = SelectBestSet(1, inputs)
        If (retFromSelectBestSet = 0) Then
            FailureNumber = 12 : FailureString = FailureString & CStr(FailureNumber) & "##" : CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Return Temp_Int_OutPuts
        End If
        Z1 = SS_1(retFromSelectBestSet).SS_Z1
        Z2 = SS_1(retFromSelectBestSet).SS_Z2
        U = Z2 / Z1
        Cont_ratio = SS_1(retFromSelectBestSet).SS_CR

        Temp_Int_OutPuts = GetFinalCorrection(Z1, Z2, Cont_ratio, Beta, inputs)
        ' T = 0 after GetFinalCorrection ends this method as a failure, because it has no module
        ' search to fall back on.
        If (T) = 0 Then
            FailureNumber = 12 : FailureString = FailureString & CStr(FailureNumber) & "##"
            Temp_Int_OutPuts.txtStrCheck = False
            Temp_Int_OutPuts.CrashFlag = 1
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Return Temp_Int_OutPuts
        End If
        CircularPitch = PI * mn
        BasePitch = CircularPitch * Math.Cos(Alpha_t * PI / 180)
        Inverse_Alpha = Math.Tan(Alpha_n * PI / 180) - (Alpha_n * PI / 180)
        ToothRootThk = Db2 * ((CircularPitch / 2) / d2 + Inverse_Alpha)
        MaxCalRootRadius = (BasePitch - ToothRootThk) / 2

        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao1 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao1 = 0.4 * mn
        Else
            Rho_ao1 = inputs.RootRad
        End If


        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao2 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao2 = 0.4 * mn
        Else
            Rho_ao2 = inputs.RootRad
        End If
        If inputs.SC = 1 Then
            Temp_Int_OutPuts = getBend_strength(inputs)
        ElseIf inputs.SC = 3 Then
            Temp_Int_OutPuts = getStrength_ISO_SC1_CG1(Beta, U, Z1, Z2, Beta_B, View, inputs)
        End If
        Return Temp_Int_OutPuts
FunctionError:
    End Function

    ''' <summary>
    ''' Given-teeth case with the gear-minus-pinion centre distance. It follows the same steps as
    ''' EX_CG3_SC1 but always uses the difference form and skips the Alpha_w step.
    ''' </summary>
    Private Function Int_CG3_SC1(ByVal inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts
        On Error GoTo FunctionError
        Str_flag = 0

        Beta = inputs.cboHelixAng
        U = inputs.cboDGearRatio

        mn = inputs.cboModule

        Alpha_n = inputs.cboTanAng
        Z1 = inputs.cboTeeth1
        Z2 = inputs.cboTeeth2

        mt = mn / Math.Cos(Beta * Math.PI / 180)
        If inputs.FV_Renamed = 1 Then
            b1 = inputs.txtFaceW1     '16mn
            b2 = inputs.txtFaceW2     '16mn-mn 'choose gear width according to its pinion G=16mn
        Else
            b1 = 16 * mn              '16mn
            b2 = b1 - mn              '16mn-mn 'choose gear width according to its pinion G=16mn
        End If
        V_1 = Math.Tan(Alpha_n * Math.PI / 180) / Math.Cos(Beta * Math.PI / 180)
        Alpha_t = Math.Atan(V_1) * (180.0# / Math.PI)
        Alpha_t = regionalObj.FormatNumber(Alpha_t, "0.00") ' temperoray putted this function here for test
        V_1 = Math.Sin(Beta * Math.PI / 180) * Math.Cos(Alpha_n * Math.PI / 180)

        Beta_B = Math.Atan(V_1 / Math.Sqrt(-V_1 * V_1 + 1)) * (180.0# / Math.PI)
        Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")
        d1 = Z1 * mt
        d2 = Z2 * mt

        ' Nominal centre distance from the difference of the pitch diameters.
        a = (d2 - d1) / 2
        Dim inv_alpha, Alpha_wt_max, UU As Double
        UU = Z2 / Z1
        ' (d1·Z2/Z1 − d1)/2 equals (d2 − d1)/2 apart from rounding, so GetCorrection sees the
        ' nominal difference distance.
        a_given = ((d1 * UU) - d1) / 2
        GetCorrection(inputs, a_given)
        inv_Alpha_t = (Math.Tan(Alpha_t * Math.PI / 180) - Alpha_t * Math.PI / 180)
        inv_alpha = 2 * (x1 + x2) * Math.Tan(Alpha_n * Math.PI / 180) / (Z1 + Z2) + inv_Alpha_t
        Alpha_wt = 1
        ' Same involute search as in EX_CG3_SC1: 0.0001° steps from 1° until inv(Alpha_wt) passes
        ' inv_alpha.
        Do While inv_alpha >= Alpha_wt_max
            Alpha_wt_max = Math.Tan(Alpha_wt * Math.PI / 180) - Alpha_wt * Math.PI / 180
            Alpha_wt += 0.0001
        Loop
        Alpha_wt = regionalObj.FormatNumber(Alpha_wt, "0.0000")
        a_given = a * Math.Cos(Alpha_t * Math.PI / 180) / Math.Cos(Alpha_wt * Math.PI / 180)
        a_given = regionalObj.FormatNumber(a_given, "0.000")
        SS_cnt = 0
        Cont_ratio = Cal_ContRatio_1(d1, d2, Z1, Z2, a_given, SS_cnt, 0, inputs)

        ' RootCrash stays 0 and is passed where the other callers pass View.
        Dim RootCrash As Short
        RootCrash = 0

        'Find out the component of bending strength
        CircularPitch = PI * mn
        BasePitch = CircularPitch * Math.Cos(Alpha_t * PI / 180) 'base pitch
        Inverse_Alpha = Math.Tan(Alpha_n * PI / 180) - (Alpha_n * PI / 180)      'inverse of pressure angle
        ToothRootThk = Db2 * ((CircularPitch / 2) / d2 + Inverse_Alpha)         'width of root circle
        MaxCalRootRadius = (BasePitch - ToothRootThk) / 2        'Maximum length of the radial root

        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao1 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao1 = 0.4 * mn
        Else
            Rho_ao1 = inputs.RootRad
        End If


        'Round the root corner value
        If inputs.RootRad < 0.3 * mn Then
            Rho_ao2 = 0.3 * mn
        ElseIf inputs.RootRad > 0.4 * mn Then
            Rho_ao2 = 0.4 * mn
        Else
            Rho_ao2 = inputs.RootRad
        End If
        If inputs.SC = 1 Then
            Int_CG3_SC1 = getBend_strength(inputs)
        ElseIf inputs.SC = 3 Then
            Int_CG3_SC1 = getStrength_ISO_SC1_CG1(Beta, U, Z1, Z2, Beta_B, RootCrash, inputs)
        End If
        Exit Function
FunctionError:
    End Function

    ''' <summary>
    ''' Works the sum of profile shifts back from a nominal distance a_p and a target CD_given. It
    ''' splits that sum between the two gears and derives tip, root, working, base and chord sizes.
    ''' It returns the contact ratio and copies everything into SS_1(Cur_index).
    ''' </summary>
    Private Function Cal_ContRatio(ByVal d1 As Double, ByVal d2 As Double, ByVal Z1_p As Double, ByVal Z2_p As Double, ByVal a_p As Double,
                                                                    ByVal Cur_index As Short, ByVal flag_CD As Short, ByVal CD_given As Double, ByVal inputs As Struct_SpurGearInputs) As Double
        On Error GoTo FunctionError
        Z1 = Z1_p
        Z2 = Z2_p
        d1 = d1
        d2 = d2
        a = a_p
        a_given = CD_given
        ' The ratio is rounded to three places before use in the shift split, so Z1 = 20 and Z2 =
        ' 41 give U = 2.05.
        inputs.txtAGearRatio1 = regionalObj.FormatNumber((Z2 / Z1), "0.000")
        U = inputs.txtAGearRatio1

        Dim Discriminate As Double
        W1 = (a / a_given) * Math.Cos(Alpha_n * PI / 180)

        ' W1 at or above 1 would make the square root negative. Forcing the divisor to 1 avoids
        ' NaN; otherwise the expression equals acos(W1).
        If W1 >= 1 Then
            Discriminate = 1
        Else
            Discriminate = Math.Sqrt(-W1 * W1 + 1)
        End If
        Alpha_w = (Math.Atan((-W1 / Discriminate)) + 2 * Math.Atan(1)) * (180 / PI)

        V_1 = Math.Tan(Alpha_n * PI / 180) / Math.Cos(Beta * PI / 180)
        Alpha_t = Math.Atan(V_1) * (180 / PI)
        ' Working transverse angle from a·cos αt = a_given·cos αwt. A target distance larger than
        ' a gives αwt > αt.
        W1 = (a / a_given) * Math.Cos(Alpha_t * PI / 180)

        If W1 >= 1 Then
            Discriminate = 1
        Else
            Discriminate = Math.Sqrt(-W1 * W1 + 1)
        End If
        Alpha_wt = (Math.Atan((-W1 / Discriminate)) + 2 * Math.Atan(1)) * (180 / PI)

        inv_Alpha_wt = Math.Tan(Alpha_wt * PI / 180) - (Alpha_wt * PI / 180)
        inv_Alpha_t = Math.Tan(Alpha_t * PI / 180) - (Alpha_t * PI / 180)

        ' Total shift from the involute relation, with Z1+Z2 for TG = 1 and Z2−Z1 for TG = 2.
        ' Another TG value leaves T_cor as it was.
        If inputs.TG = 1 Then
            T_cor = ((Z1 + Z2) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Math.Tan(Alpha_n * PI / 180)))
        ElseIf inputs.TG = 2 Then
            T_cor = ((Z2 - Z1) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Math.Tan(Alpha_n * PI / 180)))
        End If

        T_cor = regionalObj.FormatNumber(T_cor, "0.0000")

        ' A total shift outside −1 to 1.5 ends the call with a return value of 0, and SS_1 is not
        ' written for that slot.
        If (T_cor < -1) Then Exit Function
        If (T_cor > 1.5) Then Exit Function
        ' Pinion share of the shift. For T_cor = 0.5, U = 2 and Z2 = 40: 0.5/3 + 1/19 = 0.2193,
        ' leaving x2 = 0.2807 for TG = 1.
        x1 = (T_cor / (U + 1) + (U - 1) / (U + 1 + 0.4 * Z2))
        If inputs.TG = 1 Then
            x2 = T_cor - x1
        ElseIf inputs.TG = 2 Then
            x2 = T_cor + x1
        End If

        If inputs.TG = 1 Then
            ' For TG = 1, tip diameters are taken from the target centre distance minus the mating
            ' gear, so clearance holds at a_given. Root diameters use a 1.25·mn dedendum less the
            ' gear's own shift.
            Da1 = 2 * (a_given + mn - x2 * mn) - d2
            Da2 = 2 * (a_given + mn - x1 * mn) - d1
            Dr1 = d1 - 2 * (1.25 - x1) * mn
            Dr2 = d2 - 2 * (1.25 - x2) * mn

        ElseIf inputs.TG = 2 Then

            ' For TG = 2, the gear is internal, so its root lies outside the pitch circle: d2 +
            ' 2.5·mn + 2·x2·mn.
            Da1 = d2 - 2 * (a_given - mn - x2 * mn)
            Da2 = d1 + 2 * (a_given - mn - x1 * mn)
            Dr1 = d1 - 2 * (1.25 - x1) * mn
            Dr2 = d2 + 2.5 * mn + 2 * x2 * mn

        End If

        Dw1 = d1 * Math.Cos(Alpha_t * PI / 180) / Math.Cos(Alpha_wt * PI / 180)
        Dw2 = d2 * Math.Cos(Alpha_t * PI / 180) / Math.Cos(Alpha_wt * PI / 180)
        ' Dw·cos αwt reduces to d·cos αt, so the base diameters do not depend on the working
        ' angle.
        Db1 = Dw1 * Math.Cos(Alpha_wt * PI / 180)
        Db2 = Dw2 * Math.Cos(Alpha_wt * PI / 180)

        ' Tooth thickness is half the circular pitch plus 2·x·mn·tan αn. With mn = 2, αn = 20° and
        ' x = 0.2, that is 3.1416 + 0.2911 = 3.4327.
        ToothThk1 = ((PI * mn) / 2) + 2 * x1 * mn * Math.Tan(Alpha_n * PI / 180)
        ToothThk2 = ((PI * mn) / 2) + 2 * x2 * mn * Math.Tan(Alpha_n * PI / 180)

        ChordLen1 = ToothThk1 * (Math.Cos(Alpha_n * PI / 180) ^ 2)
        ChordLen2 = ToothThk2 * (Math.Cos(Alpha_n * PI / 180) ^ 2)

        ChordH1 = (Da1 - d1 - ChordLen1 * Math.Tan(Alpha_n * PI / 180)) / 2
        ChordH2 = Math.Abs((Da2 - d2 - ChordLen2 * Math.Tan(Alpha_n * PI / 180)) / 2)

        ChordalDimension1 = mn * Math.Cos(Alpha_n * PI / 180) * 7.853981633974483 + 2 * x1 * mn * Math.Sin(Alpha_n * PI / 180)
        ChordalDimension2 = mn * Math.Cos(Alpha_n * PI / 180) * 7.853981633974483 + 2 * x2 * mn * Math.Sin(Alpha_n * PI / 180)
        ' A base circle larger than the pinion tip leaves no involute for the tip-length root, so
        ' the call returns 0 and SS_1 is not written.
        If Db1 > Da1 Then
            Exit Function
        End If
        Dim ContactLen As Double
        If inputs.TG = 1 Then
            ' Var_3 and Var_4 are √(ra² − rb²), the distance from the base tangent point to the
            ' tip along the line of action. For Da1 = 54 and Db1 = 46.98: √(729 − 551.8) = 13.31.
            Var_3 = ((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2) ^ 0.5
            Var_4 = ((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2) ^ 0.5
        ElseIf inputs.TG = 2 Then
            Var_3 = ((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2) ^ 0.5
            ' For an internal gear whose base circle is not inside its listed tip, the radius
            ' mn·(Z2−1)/2 replaces the tip radius.
            If Db2 < Da2 Then
                Var_4 = ((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2) ^ 0.5
            Else
                Var_4 = ((Db2 / 2) ^ 2 - ((mn * (Z2 - 1)) / 2) ^ 2) ^ 0.5
            End If
        End If

        ' Spur case: path of contact over the transverse base pitch π·mt·cos αt. The internal form
        ' subtracts the gear length and adds the centre-line term.
        If Beta = 0 Then
            If inputs.TG = 1 Then
                Cal_ContRatio = (Var_3 + Var_4 - a_given * Math.Sin(Alpha_wt * Math.PI / 180)) / (PI * mt * Math.Cos(Alpha_t * Math.PI / 180))
            ElseIf inputs.TG = 2 Then
                Cal_ContRatio = (Var_3 - Var_4 + a_given * Math.Sin(Alpha_wt * Math.PI / 180)) / (PI * mt * Math.Cos(Alpha_t * Math.PI / 180))
            End If
        ElseIf Beta <> 0 Then
            If inputs.TG = 1 Then
                ContactLen = Var_3 + Var_4 - a_given * Math.Sin(Alpha_wt * Math.PI / 180)
                ContactLen *= Math.Cos(Beta * Math.PI / 180)
            ElseIf inputs.TG = 2 Then
                ContactLen = Var_3 - Var_4 + a_given * Math.Sin(Alpha_wt * Math.PI / 180)
                ContactLen *= Math.Cos(Beta * Math.PI / 180)
            End If

            ' Helical case: the contact length scaled by cos β, plus an overlap term b2·cos αt·sin
            ' β, all over π·mn·cos αt. It uses b2, so the face width must be set before this call.
            Cal_ContRatio = (b2 * Math.Cos(Alpha_t * Math.PI / 180) * Math.Sin(Beta * Math.PI / 180) + ContactLen) /
                            (PI * mn * Math.Cos(Alpha_t * Math.PI / 180))
        End If
        ' Cur_index must be a valid SS_1 slot. Here SS_1 is only written after a contact ratio was
        ' computed.
        SS_1(Cur_index).SS_TCor = T_cor
        SS_1(Cur_index).SS_x1 = x1
        SS_1(Cur_index).SS_x2 = x2
        SS_1(Cur_index).SS_PitchDia1 = d1
        SS_1(Cur_index).SS_PitchDia2 = d2
        SS_1(Cur_index).SS_OuterDia1 = Da1
        SS_1(Cur_index).SS_OuterDia2 = Da2
        SS_1(Cur_index).SS_Wpcd1 = Dw1
        SS_1(Cur_index).SS_Wpcd2 = Dw2
        SS_1(Cur_index).SS_BaseDia1 = Db1
        SS_1(Cur_index).SS_BaseDia2 = Db2
        SS_1(Cur_index).SS_RootDia1 = Dr1
        SS_1(Cur_index).SS_RootDia2 = Dr2
        SS_1(Cur_index).SS_ToothThk1 = ToothThk1
        SS_1(Cur_index).SS_ToothThk2 = ToothThk2
        SS_1(Cur_index).SS_ChordLen1 = ChordLen1
        SS_1(Cur_index).SS_ChordLen2 = ChordLen2
        SS_1(Cur_index).SS_ChordH1 = ChordH1
        SS_1(Cur_index).SS_ChordH2 = ChordH2
        SS_1(Cur_index).SS_ChordDim1 = ChordalDimension1
        SS_1(Cur_index).SS_ChordDim2 = ChordalDimension2
        SS_1(Cur_index).SS_AlphaW = regionalObj.FormatNumber(Alpha_w, "0.0000")
        SS_1(Cur_index).SS_AlphaWT = regionalObj.FormatNumber(Alpha_wt, "0.0000")

        SS_1(Cur_index).SS_PrdCD = regionalObj.FormatNumber(a, "0.00")
        ' SS_CD is written only when flag_CD is 1. Otherwise the slot keeps its earlier centre
        ' distance value.
        If flag_CD = 1 Then     'if user given both the center distance
            SS_1(Cur_index).SS_CD = regionalObj.FormatNumber(a_given, "0.00")
        End If
        ' The module-level Cont_ratio mirrors the return value for callers that read the shared
        ' field.
        Cont_ratio = Cal_ContRatio
        Exit Function
FunctionError:
    End Function
End Module
