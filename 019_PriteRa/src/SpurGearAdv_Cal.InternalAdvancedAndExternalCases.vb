' Sizes internal spur and helical gear pairs and derives their corrected geometry, sharing all
' working values through module-level fields with the rest of SpurGearAdv_Cal. EX_CG1_SC1 searches
' the GearModules table for a module, while EX_CG2_SC1 keeps the user's module fixed. Both step
' tooth counts until the standard centre distance, the tip and base diameters, and the contact
' ratio or total correction fit the given centre distance. They then build three candidate sets,
' pick the best, apply the final correction and call the strength routine chosen by inputs.SC.
' AdvanceCalculations_InternalGear instead starts from fixed Z1, Z2 and centre distance, gets x1
' and x2 from the correction dialog or a saved load, and computes diameters, span and chordal
' sizes. Failures set CalFlag, append code 12 and "##" to FailureString and call GetOutputs_All.
Imports System.Math
Imports System.Data.SQLite
Imports SolidEdge.Framework.Interop

Partial Module SpurGearAdv_Cal

#Region "ADVANCE CALCULATIONS : Internal Gear"

    ''' <summary>
    ''' Computes the full geometry of a given internal pair and leaves the results in module fields
    ''' and outputs; the function itself returns no value. Alpha_wt stays in radians until near the
    ''' end, where it is turned into degrees for the strength routines, so the steps that use it
    ''' must keep their order. The internal gear's tip diameter is d2 minus twice its addendum and
    ''' its root diameter is Da2 plus twice the full depth, the reverse of the pinion.
    ''' </summary>
    Private Function AdvanceCalculations_InternalGear(inputs As clsSpurGearC.Struct_SpurGearInputs)
        Try
            ' Transverse module from the given centre distance and the tooth-count sum: a_given 60
            ' with Z1 20 and Z2 40 gives 60*2/60 = 2.
            mt = a_given * 2 / (Z1 + Z2)
            ' Calculate Tangent of pressure angle in transverse plane
            temp = Tan(Alpha_n * (PI / 180)) / Cos(Beta * (PI / 180))
            Alpha_t = Atan(temp) * (180 / PI)
            ' *** Calculation Contact ratio ***
            ' Calculate Contact ratio
            Y = a_given / mn - (Z2 - Z1) / (2 * Cos(Beta * (PI / 180)))

            ' Y is the centre-distance modification in normal modules, so this is cos Alpha_t
            ' times the ratio of the standard internal centre distance to the given one; its
            ' arccos is Alpha_wt in radians.
            temp = Cos(Alpha_t * (PI / 180)) / ((2 * Y * Cos(Beta * (PI / 180)) / (Z2 - Z1)) + 1)
            Alpha_wt = Acos(temp)

            ' inv_Alpha_t converts degrees inline, while inv_Alpha_wt uses the radian value
            ' directly.
            inv_Alpha_t = Tan(Alpha_t * PI / 180) - (Alpha_t * PI / 180)
            inv_Alpha_wt = Tan(Alpha_wt) - Alpha_wt

            ' Total Correction is calculated for internal gears
            T_cor = Round(((Z2 - Z1) * (inv_Alpha_wt - inv_Alpha_t)) / (2 * Tan(Alpha_n * (PI / 180))), 4)
            ' The dialog lets the user split T_cor into x1 and x2; every caption set below comes
            ' from the label strings carried in inputs.
            Dim FORM_X1X2 As New frmCorrectionMethods
            Dim objSE As SolidEdgeDocument
            Dim strText As String
            FORM_X1X2.Text = inputs.lblAC_CorrectionMethods
            FORM_X1X2.Label6.Text = inputs.lblAC_CorrectionMethods
            FORM_X1X2.Label1.Text = inputs.lblAC_TotalCorrection

            FORM_X1X2.chkBacklash.Text = inputs.lblAC_BacklashCalculations

            FORM_X1X2.Label8.Text = inputs.lblAC_X1
            FORM_X1X2.Label10.Text = inputs.lblAC_X1
            FORM_X1X2.Label2.Text = inputs.lblAC_X1
            FORM_X1X2.Label5.Text = inputs.lblAC_X1

            FORM_X1X2.Label7.Text = inputs.lblAC_X2
            FORM_X1X2.Label9.Text = inputs.lblAC_X2
            FORM_X1X2.Label3.Text = inputs.lblAC_X2
            FORM_X1X2.Label4.Text = inputs.lblAC_X2

            FORM_X1X2.GRB1.Text = inputs.lblAC_X1Eqlto0
            FORM_X1X2.GRB2.Text = inputs.lblAC_ProportionatewithSizes
            FORM_X1X2.GRB3.Text = inputs.lblAC_SetX1
            FORM_X1X2.GRB4.Text = inputs.lblAC_Percentage

            FORM_X1X2.lblAC_X1Eqlto0 = inputs.lblAC_X1Eqlto0
            FORM_X1X2.lblAC_ProportionatewithSizes = inputs.lblAC_ProportionatewithSizes
            FORM_X1X2.lblAC_X1Asinput = inputs.lblAC_X1asinput
            FORM_X1X2.lblAC_Percentage = inputs.lblAC_Percentage
            FORM_X1X2.btn_Apply.Text = inputs.lblAC_Apply
            ' Get the Solid Edge document object.
            objSE = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
            ' When a saved command is reloaded, the stored corrections and backlash choice are
            ' reused without showing the dialog, and LastCommandLoad is cleared.
            If inputs.LastCommandLoad Then
                x1 = inputs.txtUnitCorr1
                x2 = inputs.txtUnitCorr2
                BacklashFlag = inputs.BacklashCal
                inputs.LastCommandLoad = False
            Else

                ' Formatting zero in the document's length unit gives a reference string; the text
                ' after its first character is treated as the unit suffix and removed from the
                ' formatted total correction.
                strText = (CStr(objSE.UnitsOfMeasure.FormatUnit(1, 0, 0)))
                Dim totcor As String = ""
                Try
                    ' T_cor is divided by 1000 before formatting, and the dialog results are
                    ' multiplied by 1000 after parsing, so the shown value and the x1 and x2 read
                    ' back use the same scale.
                    totcor = (CStr(objSE.UnitsOfMeasure.FormatUnit(1, T_cor / 1000, 5)))
                    FORM_X1X2.txtTotalCor.Text = totcor.Replace(strText.Substring(1), "")
                Catch ex As Exception
                    ' If formatting or stripping throws, the field shows whatever totcor holds,
                    ' which is empty when FormatUnit itself failed.
                    FORM_X1X2.txtTotalCor.Text = totcor
                End Try

                FORM_X1X2.Z1 = CInt(Z1)
                FORM_X1X2.Z2 = CInt(Z2)
                ' The form gets gear type 1 and the tooth counts; when inputs.TG is 2, backlash
                ' calculation is switched off and locked.
                FORM_X1X2.Geartype = 1
                If inputs.TG = 2 Then
                    FORM_X1X2.chkBacklash.Checked = False
                    FORM_X1X2.chkBacklash.Enabled = False
                End If
                ' ShowDialog blocks until the form closes, so Fin_X1 and Fin_X2 are read only
                ' after that.
                FORM_X1X2.ShowDialog()
                x1 = objSE.UnitsOfMeasure.ParseUnit(1, FORM_X1X2.Fin_X1) * 1000
                x2 = objSE.UnitsOfMeasure.ParseUnit(1, FORM_X1X2.Fin_X2) * 1000

                If FORM_X1X2.chkBacklash.Checked Then
                    BacklashFlag = True
                Else
                    BacklashFlag = False
                End If

            End If
            ' The form is disposed on both paths, including the reload path where it was never
            ' shown.
            FORM_X1X2.Dispose()


            ' ***** Calculate Pitch Dia *****
            d1 = Z1 * mn / Cos(Beta * (PI / 180))
            d2 = Z2 * mn / Cos(Beta * (PI / 180))
            ' Calculate Base Circle Diamitor
            Db1 = d1 * Cos(Alpha_t * PI / 180)
            ' Dw1 and Dw2 below divide these base diameters by cos Alpha_wt, which is still in
            ' radians here.
            Db2 = d2 * Cos(Alpha_t * PI / 180)

            ' *** Calculate Work Mating Diameter of the pair ***
            ' Work Mating Dia of Pinion
            Dw1 = Db1 / Cos(Alpha_wt)
            ' Work Mating Dia of Gear
            Dw2 = Db2 / Cos(Alpha_wt)
            ' **** Calculate Addendum, Dedendum, Tip Dia, Root Dia ****
            'Smaller Rigid gear Addendum
            hkk1 = (1 + Y - x2) * mn
            ' Larger Rigid Gear Addendum
            hkk2 = (1 + Y - x1) * mn
            ' Full Depth Tooth Profile
            h = (2.25 + Y - T_cor) * mn
            ' Calculate Tip Dia
            ' Smaller Rigid gear Tip Dia
            Da1 = d1 + (2 * hkk1)
            'Larger Rigid gear Tip Dia
            Da2 = d2 - (2 * hkk2)

            ' Calculate Root Dia
            ' Smaller Rigid Gear Root Dia
            Dr1 = Da1 - (2 * h)
            ' Larger Rigid Gear Root Dia
            Dr2 = Da2 + (2 * h)

            ' Calculate Factors
            ' Calculate zm11 and zm12  ' S Values
            ' Calculate Zm11 and Zm12
            temp1 = 1 + ((Sin(Beta * PI / 180) ^ 2) / ((Cos(Beta * PI / 180) ^ 2) + (Tan(Alpha_n * PI / 180) ^ 2)))
            ' Kf1 and the rounding below give the pinion's span (base tangent) measurement. Zm1th
            ' is the theoretical number of teeth spanned, and Floor and Ceiling give the whole
            ' counts on either side, each with its length from mn cos Alpha_n [PI(k − 0.5) + Z1
            ' inv Alpha_t] + 2 x1 mn sin Alpha_n.
            temp2 = Sqrt((((Cos(Beta * PI / 180) ^ 2) + (Tan(Alpha_n * PI / 180) ^ 2)) * ((1 / Cos(Beta * PI / 180)) + (2 * (x1 / Z1))) ^ 2) - 1)
            temp3 = inv_Alpha_t + (2 * (x1 / Z1) * Tan(Alpha_n * PI / 180))
            Kf1 = (1 / PI) * ((temp1 * temp2) - temp3)

            Zm1th = (Z1 * Kf1) + 0.5

            ' If Zm1th is 3.4, Zm11 is 3 and Zm12 is 4; when Zm1th is already whole, both
            ' candidates are the same count.
            Zm11 = Floor(Zm1th)
            temp1 = PI * (Zm11 - 0.5) + (Z1 * inv_Alpha_t)
            temp2 = mn * Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x1 * mn * Sin(Alpha_n * PI / 180)
            Sm11 = temp2 + temp3
            ' Zm12 is to be used in diameter calculation for Smaller Rigid gear when Zm11 does not satisfy the condition.
            Zm12 = Ceiling(Zm1th)
            temp1 = PI * (Zm12 - 0.5) + (Z1 * inv_Alpha_t)
            temp2 = mn * Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x1 * mn * Sin(Alpha_n * PI / 180)
            Sm12 = temp2 + temp3
            ' Calculate Zm21 and Zm22
            temp1 = 1 + ((Sin(Beta * PI / 180) ^ 2) / ((Cos(Beta * PI / 180) ^ 2) + (Tan(Alpha_n * PI / 180) ^ 2)))
            ' The same span calculation for the internal gear, using x2 and Z2.
            temp2 = Sqrt((((Cos(Beta * PI / 180) ^ 2) + (Tan(Alpha_n * PI / 180) ^ 2)) * ((1 / Cos(Beta * PI / 180)) + (2 * (x2 / Z2))) ^ 2) - 1)
            temp3 = inv_Alpha_t + (2 * (x2 / Z2) * Tan(Alpha_n * PI / 180))
            Kf2 = (1 / PI) * ((temp1 * temp2) - temp3)

            Zm2th = (Z2 * Kf2) + 0.5

            Zm21 = Floor(Zm2th)
            temp1 = PI * (Zm21 - 0.5) + (Z2 * inv_Alpha_t)
            temp2 = mn * Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x2 * mn * Sin(Alpha_n * PI / 180)
            Sm21 = temp2 + temp3
            Zm22 = Ceiling(Zm2th)
            temp1 = PI * (Zm22 - 0.5) + (Z2 * inv_Alpha_t)
            temp2 = mn * Cos(Alpha_n * PI / 180) * temp1
            temp3 = 2 * x2 * mn * Sin(Alpha_n * PI / 180)
            Sm22 = temp2 + temp3

            ' Calculate Toothtip thickness
            Son1 = ((PI / 2) + (2 * x1 * Tan(Alpha_n * PI / 180))) * mn
            ' Arc tooth thickness on the pitch circle in the normal section: half the normal pitch
            ' plus the widening from the profile shift.
            Son2 = ((PI / 2) + (2 * x2 * Tan(Alpha_n * PI / 180))) * mn
            ' Calculate Zvv1 and Zvv2
            Zvv1 = Z1 / (Cos(Beta * PI / 180) ^ 3)
            Zvv2 = Z2 / (Cos(Beta * PI / 180) ^ 3)

            ' Calculate Theta_V1 and Theta_V2 in degrees
            Theta_V1 = (90 / Zvv1) + (360 * x1 * Tan(Alpha_n * PI / 180) / (PI * Zvv1))
            ' Theta_V is the half tooth angle, in degrees, on the virtual gear Zvv = Z/cos³Beta.
            ' Sj is the chordal thickness 2·(Zvv mn/2)·sin Theta_V, and hj is the chordal height
            ' from the tip, which adds the addendum.
            Theta_V2 = (90 / Zvv2) + (360 * x2 * Tan(Alpha_n * PI / 180) / (PI * Zvv2))

            ' Calculate Sj1 and Sj2
            Sj1 = Zvv1 * mn * Sin(Theta_V1 * PI / 180)
            Sj2 = Zvv2 * mn * Sin(Theta_V2 * PI / 180)

            'For Boundary Conditions
            ' Note : Here Sj has been taken in milimeters
            hj1 = ((Zvv1 * mn / 2) * (1 - Cos(Theta_V1 * PI / 180))) + hkk1
            hj2 = ((Zvv2 * mn / 2) * (1 - Cos(Theta_V2 * PI / 180))) + hkk2

            ' ...... Set limits of Rho_ao........
            If inputs.RootRad < (0.3 * mn) Then
                ' Rho_ao1 takes RootRad limited to the range 0.3 mn to 0.4 mn, while Rho_ao2 is
                ' 0.3 mn in every branch. With mn 2, RootRad 0.7 gives 0.7 and 0.6, and RootRad 1
                ' gives 0.8 and 0.6.
                Rho_ao1 = 0.3 * mn
                Rho_ao2 = 0.3 * mn
            ElseIf inputs.RootRad > (0.4 * mn) Then
                Rho_ao1 = 0.4 * mn
                Rho_ao2 = 0.3 * mn
            Else
                Rho_ao1 = inputs.RootRad
                Rho_ao2 = 0.3 * mn
            End If


            Cont_ratio = 0
            W1 = (((d2 - d1) / 2) / a_given) * (Cos(Alpha_n * (PI / 180)))
            ' Atan(−x/√(1 − x²)) + π/2 is arccos x, with x the ratio of the standard centre
            ' distance (d2 − d1) / 2 to the given one times cos Alpha_n.
            Alpha_w = (Atan(-W1 / Sqrt(-W1 * W1 + 1)) + 2 * Atan(1)) * (180 / PI)
            ' From here on Alpha_wt holds degrees; any later use that needs radians must convert
            ' again.
            Alpha_wt = Alpha_wt * 180 / PI
            ' SC 1 selects the bending-strength routine and SC 3 the ISO routine; any other value
            ' leaves outputs as it was.
            If inputs.SC = 1 Then
                outputs = getBend_strength_AdvanceCalculations(inputs)
            ElseIf inputs.SC = 3 Then
                outputs = getStrength_ISO_SC1_CG1_AdvanceCalculations(Beta, U, Z1, Z2, Beta_B, ret, inputs)
            End If

            FORM_X1X2 = Nothing
        Catch ex As Exception
            ' Throw without an argument rethrows the original exception with its stack trace.
            Throw
        End Try

    End Function
#End Region

#Region "Standard Calculations : Internal Gear :  Case 1 , Class 1"

    ''' <summary>
    ''' Picks a module from the GearModules table and tooth counts that fit an internal pair to the
    ''' given centre distance, then refines the result with candidate sets, the final correction and
    ''' a strength check. Any runtime error jumps to errHnd.
    ''' </summary>
    Private Function EX_CG1_SC1(inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        On Error GoTo errHnd

        Dim da As New SQLiteDataAdapter
        Dim sqlQuery As String
        Dim dt As New DataSet
        Dim cmd As New SQLiteCommand
        Dim i, k As Integer
        Dim N, l As Double
        Dim retOutput As clsSpurGearC.Struct_SpurGearOutPuts
        Dim ret As Short
        ' These flags are module fields, so they are reset on each call rather than carried over.
        CalFlag = 0
        Dim Reset_Unit As Short
        Reset_Unit = 0
        Db1_flag = 0
        Str_flag = 0


        Beta = inputs.cboHelixAng
        U = inputs.cboDGearRatio
        N1 = inputs.txtSpeed1
        ' Gear speed from pinion speed and ratio: 1500 at ratio 3 gives 500.
        N2 = N1 / U
        Alpha_n = inputs.cboTanAng
        a_given = inputs.cboCentDist

        ' Retrieve the module set from database
        sqlQuery = "select Module_1 from GearModules where Module_1 >= 0.05 and Module_1 <= 50"
        ' The rows are visited in the order the query returns them, since no ORDER BY is given.
        cmd.Connection = rado
        cmd.CommandText = sqlQuery
        da.SelectCommand = cmd
        da.Fill(dt)

        ' Starting pinion count is 12 for pressure angles up to 14.5 degrees and 14 above that.
        If Alpha_n <= 14.5 Then
            Z1 = 12
        Else
            Z1 = 14
        End If
        ' Decreasing module from the table values
        For i = 0 To dt.Tables(0).Rows.Count - 1
            ' For each module the standard pair Z1 and Z1·U is sized; Z2 is not rounded here,
            ' unlike inside the Do loop.
            mn = dt.Tables(0).Rows(i)(0)
            mt = mn / Cos(Beta * (PI / 180))
            Z2 = Z1 * U
            ' Dummy Calculation
            d1 = Z1 * mt
            d2 = Z2 * mt
            ' Calculate Centre Distance
            a = (d1 + d2) / 2

            ' Calculation Base circle
            ' Calculate Tangent of pressure angle in transverse plane
            V_1 = Tan(Alpha_n * (PI / 180)) / Cos(Beta * (PI / 180))
            Alpha_t = Atan(V_1) * (180 / PI)
            ' Calculate base helix angle
            V_1 = Sin(Beta * (PI / 180)) * Cos(Alpha_n * (PI / 180))
            ' Atan(x/√(1 − x²)) is arcsin x, so Beta_B = arcsin(sin Beta · cos Alpha_n), then
            ' rounded to three decimals through the regional formatter.
            Beta_B = Atan(V_1 / Sqrt(-V_1 * V_1 + 1)) * (180 / PI)
            Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")

            ' An exact match of the standard centre distance is accepted at once and ends the
            ' module search.
            If a = a_given Then
                a_last = a
                mt_last = mn
                Z1_last = Z1
                Z2_last = Z2
                Exit For
            ElseIf a < a_given Then
                ' When the standard pair falls short, GetCorrection runs for the given centre
                ' distance. A negative Da1 records the current values and moves to the next
                ' module; otherwise the last recorded pair is restored before the tooth-count
                ' loop.
                GetCorrection(inputs, a_given)
                If Da1 < 0 Then
                    a_last = a
                    mt_last = mn
                    Z1_last = Z1
                    Z2_last = Z2
                    Continue For
                Else
                    a = a_last
                    mn = mt_last
                    Z1 = Z1_last
                    Z2 = Z2_last
                End If
            End If

            ' Adjusts tooth counts for the current module while the standard centre distance is
            ' below the given one. With Reset_Unit 0, Z2 follows round(U·Z1); once Reset_Unit is
            ' 1, Z2 is kept and U is recomputed as Z2/Z1. Reset_Unit is not cleared for later
            ' modules in this call.
            Do
                mt = mn / Cos(Beta * (PI / 180))
                If Reset_Unit = 0 Then
                    Z1 = Z1
                    Z2 = U * Z1
                    Z2 = regionalObj.FormatNumber(Z2, "0")
                    ' Dummy Calculation
                    d1 = Z1 * mt
                    d2 = Z2 * mt
                ElseIf Reset_Unit = 1 Then
                    Z1 = Z1
                    d1 = Z1 * mt
                    Z2 = Z2
                    U = Z2 / Z1
                    ' Dummy Calculation
                    d2 = mt * Z2
                End If

                ' Calculate Centre Distance
                a = (d1 + d2) / 2

                ' A base–tip gap of 1.5 or less only adds a pinion tooth. Db1 above Da1 records
                ' the pair, sets Db1_flag and adds a pinion tooth. Db1 below Da1 records the pair
                ' and switches to growing Z2.
                If a < a_given Then
                    GetCorrection(inputs, a_given)
                    If System.Math.Abs(Db1 - Da1) <= 1.5 Then
                        Z1 = Z1 + 1
                    ElseIf Db1 > Da1 Then
                        a_last = a
                        mt_last = mn
                        Z1_last = Z1
                        Z2_last = Z2
                        Db1_flag = 1
                        Z1 = Z1 + 1
                    ElseIf Db1 < Da1 Then
                        Reset_Unit = 1
                        a_last = a
                        mt_last = mn
                        Z1_last = Z1
                        Z2_last = Z2
                        Var_3 = ((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2) ^ 0.5
                        Var_4 = ((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2) ^ 0.5
                        If Beta = 0 Then
                            ' Spur contact ratio: the tip-to-base tangent lengths Var_3 and Var_4,
                            ' less the a·sin Alpha_t term, over the transverse base pitch. The
                            ' loop stops at 2 or less, otherwise Z2 grows; helical pairs stop once
                            ' T_cor is 1.5 or less.
                            Cont_ratio = (Var_3 + Var_4 - (a * Sin(Alpha_t * (PI / 180)))) / (PI * mt * Cos(Alpha_t * (PI / 180)))
                            If Cont_ratio <= 2 Then
                                Exit Do
                            Else
                                Z2 = Z2 + 1
                            End If
                        ElseIf Beta <> 0 Then
                            If T_cor <= 1.5 Then
                                Exit Do
                            Else
                                Z2 = Z2 + 1 '' for increasing T_cor
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

        Next
        ' The recorded pair is used from here on; a zero in any of the four values is reported as
        ' failure 12 and returns the default output.
        a = a_last
        mn = mt_last
        mt = mn / Cos(Beta * (PI / 180))
        Z1 = Z1_last
        Z2 = Z2_last
        If a = 0 Or mn = 0 Or Z1 = 0 Or Z2 = 0 Then
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Exit Function
        End If

        ' Face widths are the user's values when FV_Renamed is 1; otherwise b1 is 16 mn and b2 is
        ' one module narrower, so mn 2 gives 32 and 30.
        If inputs.FV_Renamed = 1 Then
            ' Check for Face Width Ratio [B1 & B2]
            b1 = inputs.txtFaceW1
            b2 = inputs.txtFaceW2
        Else
            b1 = 16 * mn
            b2 = b1 - mn
        End If

        ' Calculating no of sets
        l = Z1
        N = Z2

        ' Each pass builds three candidate sets with pinions l, l+1 and l+2 and picks the best. If
        ' GetFinalCorrection leaves T at 0, the next module is taken and l drops by one, until l
        ' is below 10 or mt reaches 50.
        Do
            'Create Z1 & Z2
            SS_cnt = 0
            SS_cnt = 1
            For k = 0 To 2
                ' A candidate's gear count is its pinion count times the ratio, less 15, or the
                ' pinion count itself when that result is under 9. With l 20 and ratio 2, k 0
                ' gives 40 − 15 = 25; with l 12 and ratio 1.2, 14.4 − 15 is under 9, so N is 12.
                N = (l + k) * inputs.cboDGearRatio
                If N - 15 >= 9 Then
                    N = N - 15
                Else
                    N = l
                End If
                Create_set1(l + k, N, mt, a_given, inputs)
            Next
            ' select best set
            retOutput = SelectBestSet(1, inputs)

            ' The index in retFromSelectBestSet selects the SS_1 entry whose tooth counts and
            ' contact ratio replace the working values.
            Z1 = SS_1(retFromSelectBestSet).SS_Z1
            Z2 = SS_1(retFromSelectBestSet).SS_Z2
            U = Z2 / Z1
            Cont_ratio = SS_1(retFromSelectBestSet).SS_CR

            retOutput = GetFinalCorrection(Z1, Z2, Cont_ratio, Beta, inputs)
            If T = 0 And mt < 50 Then
                getNext_mt(inputs)
                mt = mn / Cos(Beta * (PI / 180))
                If l >= 10 Then
                    l = l - 1
                Else
                    FailureNumber = 12
                    FailureString = FailureString & FailureNumber & "##"
                    retOutput.CrashFlag = 1
                    CalFlag = 1
                    GetOutputs_All(inputs, CalFlag)
                    Exit Function
                End If
            Else
                Exit Do
            End If
        Loop

        ' Arriving here with T still 0 means the module limit ended the search, which is reported
        ' as failure 12.
        If T = 0 And mt >= 50 Then
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
            retOutput.txtStrCheck = False
            retOutput.CrashFlag = 1
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
        Else
            CircularPitch = PI * mn
            BasePitch = CircularPitch * Cos(Alpha_t * (PI / 180))
            Inverse_Alpha = (Tan(Alpha_n * (PI / 180)) - (Alpha_n * (PI / 180)))
            ToothRootThk = Db2 * ((CircularPitch / 2 / d2) + Inverse_Alpha)
            ' Half of what remains of the base pitch after the gear's tooth thickness on its base
            ' circle, which is Db2 times (half pitch over d2 plus inv Alpha_n).
            MaxCalRootRadius = (BasePitch - ToothRootThk) / 2
            ' Both root radii are RootRad limited to the range 0.3 mn to 0.4 mn; with mn 3,
            ' RootRad 0.5 gives 0.9 for each.
            If inputs.RootRad < (0.3 * mn) Then
                Rho_ao1 = 0.3 * mn
            ElseIf inputs.RootRad > (0.4 * mn) Then
                Rho_ao1 = 0.4 * mn
            Else
                Rho_ao1 = inputs.RootRad
            End If

            If inputs.RootRad < (0.3 * mn) Then
                Rho_ao2 = 0.3 * mn
            ElseIf inputs.RootRad > (0.4 * mn) Then
                Rho_ao2 = 0.4 * mn
            Else
                Rho_ao2 = inputs.RootRad
            End If


            retOutput.lblPitchDiaP = SS_1(retFromSelectBestSet).SS_PitchDia1
            retOutput.lblPitchDiaG = SS_1(retFromSelectBestSet).SS_PitchDia2

            If inputs.SC = 1 Then
                retOutput = getBend_strength(inputs)
            ElseIf inputs.SC = 3 Then
                retOutput = getStrength_ISO_SC1_CG1(Beta, U, Z1, Z2, Beta_B, ret, inputs)

            End If
            Return retOutput
        End If

        Exit Function
' Any runtime error lands here, and the partly filled output is returned with CrashFlag and
' CalFlag set to 1.
errHnd:
        retOutput.CrashFlag = 1
        CalFlag = 1
        Return retOutput

    End Function
#End Region

#Region "Standard Calculations : Internal Gear : Case 2, Class 1"

    ''' <summary>
    ''' Works like EX_CG1_SC1 but holds the user's module fixed, so only tooth counts are searched,
    ''' and a failed final correction ends the calculation instead of trying another module.
    ''' </summary>
    Private Function EX_CG2_SC1(inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        On Error GoTo errHnd
        Dim flagZ As Short
        Dim i As Double
        Dim j As Integer
        Dim N As Double
        Dim retOutput As clsSpurGearC.Struct_SpurGearOutPuts
        Dim ret As Short
        CalFlag = 0
        flagZ = 0
        Db1_flag = 0
        Str_flag = 0
        Beta = inputs.cboHelixAng
        U = inputs.cboDGearRatio
        mn = inputs.cboModule
        Alpha_n = inputs.cboTanAng
        a_given = inputs.cboCentDist

        If Alpha_n <= 14.5 Then
            Z1 = 12
        Else
            Z1 = 14
        End If

        mt = mn / Cos(Beta * (PI / 180))
        Z2 = Z1 * U

        ' Raises Z1 while GetCorrection gives a negative Da1, remembering the last such pair. An
        ' exact centre-distance match jumps to 206, and a usable Da1 jumps to Skip with the
        ' current counts. A standard distance above the given one leaves the loop and restores the
        ' remembered pair.
        Do
            Z2 = Z1 * U
            ' Dummy Calculation
            d1 = Z1 * mt
            d2 = Z2 * mt
            ' Calculate Centre Distance
            a = (d1 + d2) / 2
            ' Calculation Base circle
            ' Calculate Tangent of pressure angle in transverse plane
            V_1 = Tan(Alpha_n * (PI / 180)) / Cos(Beta * (PI / 180))
            Alpha_t = Atan(V_1) * (180 / PI)
            ' Calculate base helix angle
            V_1 = Sin(Beta * (PI / 180)) * Cos(Alpha_n * (PI / 180))
            Beta_B = Atan(V_1 / Sqrt(-V_1 * V_1 + 1)) * (180 / PI)
            Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")


            mt = mn / Cos(Beta * (PI / 180))

            If a = a_given Then
                GoTo 206
            ElseIf a < a_given Then
                GetCorrection(inputs, a_given)
                If Da1 < 0 Then
                    Z1_last = Z1
                    Z2_last = Z2
                    Z1 = Z1 + 1
                Else
                    GoTo Skip
                End If
            Else
                Exit Do
            End If

        Loop

        Z1 = Z1_last
        Z2 = Z2_last
Skip:
        ' Adjusts counts as in EX_CG1_SC1, but with standard tip diameters d + 2 mn and base
        ' diameters from the normal pressure angle. flagZ chooses between Z2 following U·Z1 and Z2
        ' held with U recomputed.
        Do
            mt = mn / Cos(Beta * (PI / 180))
            If flagZ = 0 Then
                Z1 = Z1
                Z2 = U * Z1
                Z2 = regionalObj.FormatNumber(Z2, "0")
                ' Dummy Calculation
                d1 = Z1 * mt
                d2 = Z2 * mt
            ElseIf flagZ = 1 Then
                Z1 = Z1
                ' Dummy Calculation
                d1 = Z1 * mt
                Z2 = Z2
                U = Z2 / Z1
                ' Dummy Calculation
                d2 = Z2 * mt
            End If

            ' Calculate Centre Distance
            a = (d1 + d2) / 2

            If a < a_given Then

                ' Calculate Tip Dia Da1 and Da2
                Da1 = d1 + (2 * mn)
                Da2 = d2 + (2 * mn)
                ' Calculate Base circle diameter
                Db1 = d1 * Cos(Alpha_n * (PI / 180))
                Db2 = d2 * Cos(Alpha_n * (PI / 180))
                If System.Math.Abs(Db1 - Da1) <= 1.5 Then
                    Z1 = Z1 + 1
                ElseIf Db1 > Da1 Then
                    Z1 = Z1 + 1
                ElseIf Db1 < Da1 Then

                    ' Calculate Contact ratio
                    Var_3 = ((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2) ^ 0.5
                    Var_4 = ((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2) ^ 0.5

                    ' Var_3 and Var_4 come from the standard diameters computed before
                    ' GetCorrection runs.
                    GetCorrection(inputs, a_given)
                    If Beta = 0 Then
                        ' For spur pairs, a ratio below 2 adds a pinion tooth with Z2 following
                        ' the ratio, above 2 holds Z2's link and adds a gear tooth, and exactly 2
                        ' ends the loop. Helical pairs stop once T_cor is 1.5 or less, else add a
                        ' pinion tooth.
                        Cont_ratio = (Var_3 + Var_4 - (a * Sin(Alpha_t * (PI / 180)))) / (PI * mn * Cos(Alpha_n * (PI / 180)))
                    End If
                    ' Loop Conditions for UC and LC

                    If Beta = 0 And Cont_ratio < 2 Then
                        flagZ = 0
                        Z1 = Z1 + 1
                    ElseIf Beta = 0 And Cont_ratio > 2 Then
                        flagZ = 1
                        Z2 = Z2 + 1
                    ElseIf Beta <> 0 Then
                        If T_cor <= 1.5 Then
                            Exit Do
                        Else
                            Z1 = Z1 + 1
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

            Else
                Exit Do
            End If
        Loop
206:
        ' Both the exact-match jump and the end of the adjustment loop arrive here, and the pair
        ' recorded is copied straight back below.
        a_last = a
        mt_last = mn
        Z1_last = Z1
        Z2_last = Z2
207:
        a = a_last ' Always bigger value of a is considered
        mn = mt_last
        Z1 = Z1_last
        Z2 = Z2_last
        mt = mn / Cos(Beta * (PI / 180))
        If a = 0 Or mn = 0 Or Z1 = 0 Or Z2 = 0 Then
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Exit Function
        End If
        If inputs.FV_Renamed = 1 Then
            ' Check for Face Width Ratio [B1 & B2]
            b1 = inputs.txtFaceW1
            b2 = inputs.txtFaceW2
        Else
            b1 = 16 * mn
            b2 = b1 - mn
        End If

        ' Calculating no of sets
        i = Z1 - 1
        N = Z2

        ' Create Set 1
        SS_cnt = 1
        ' Candidates are centred on the found pinion count: Z1 − 1, Z1 and Z1 + 1. For example, Z1
        ' 15 at ratio 2 gives gear counts 13, 15 and 17.
        For j = 0 To 2
            N = (i + j) * inputs.cboDGearRatio
            If N - 15 >= 9 Then
                N = N - 15
            Else
                N = i
            End If
            Create_set1(i + j, N, mt, a_given, inputs)
        Next

        ' select best set
        retOutput = SelectBestSet(1, inputs)
        ' A zero index from SelectBestSet counts as no usable set and is reported as failure 12.
        If retFromSelectBestSet = 0 Then
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
            Return retOutput
        End If
        Z1 = SS_1(retFromSelectBestSet).SS_Z1
        Z2 = SS_1(retFromSelectBestSet).SS_Z2
        U = Z2 / Z1
        Cont_ratio = SS_1(retFromSelectBestSet).SS_CR

        retOutput = GetFinalCorrection(Z1, Z2, Cont_ratio, Beta, inputs)
        ' With the module fixed there is no retry, so T of 0 after the final correction fails the
        ' calculation.
        If T = 0 Then
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"

            retOutput.txtStrCheck = False
            retOutput.CrashFlag = 1
            CalFlag = 1
            GetOutputs_All(inputs, CalFlag)
        Else
            CircularPitch = PI * mn
            BasePitch = CircularPitch * Cos(Alpha_t * (PI / 180))
            Inverse_Alpha = (Tan(Alpha_n * (PI / 180)) - (Alpha_n * (PI / 180)))
            ToothRootThk = Db2 * ((CircularPitch / 2 / d2) + Inverse_Alpha)
            MaxCalRootRadius = (BasePitch - ToothRootThk) / 2
            If inputs.RootRad < (0.3 * mn) Then
                Rho_ao1 = 0.3 * mn
            ElseIf inputs.RootRad > (0.4 * mn) Then
                Rho_ao1 = 0.4 * mn
            Else
                Rho_ao1 = inputs.RootRad
            End If
            If inputs.RootRad < (0.3 * mn) Then
                Rho_ao2 = 0.3 * mn
            ElseIf inputs.RootRad > (0.4 * mn) Then
                Rho_ao2 = 0.4 * mn
            Else
                Rho_ao2 = inputs.RootRad
            End If
            If inputs.SC = 1 Then
                retOutput = getBend_strength(inputs)
            ElseIf inputs.SC = 3 Then
                retOutput = getStrength_ISO_SC1_CG1(Beta, U, Z1, Z2, Beta_B, ret, inputs)
            End If
            Return retOutput
        End If

        Exit Function
errHnd:
        retOutput.CrashFlag = 1
        CalFlag = 1
        Return retOutput
    End Function
#End Region
End Module
