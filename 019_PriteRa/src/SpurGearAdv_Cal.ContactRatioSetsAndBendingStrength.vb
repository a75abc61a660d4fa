' Computes transverse contact ratios for external and internal spur or helical gear pairs, builds
' and filters candidate tooth-count sets, and checks tooth bending strength, all through
' module-level variables shared across the partial SpurGearAdv_Cal module. Create_set1 writes
' candidates into SS_1 from index SS_cnt upward with tooth counts, centre distance, contact ratio
' and ratio deviation. Find_N narrows the flagged sets by centre distance and then by ratio
' deviation. Find_N2 runs the strength check on the surviving sets and records the first passing
' index in retFromSelectBestSet. The geometry routines read and overwrite shared values such as
' Z1, Z2, d1, x1, x2, Da1 and Cont_ratio, so mn, mt, the pressure angles and Beta must be set
' before they run, and results are read from those variables afterwards.
Option Explicit On
Imports System.Data.SQLite
Imports System.Math
Imports SEERCommon

Partial Module SpurGearAdv_Cal
    'Regional setting

    Private Function Cal_ContRatio_1(ByVal D_1 As Double, ByVal D_2 As Double, ByVal Z1_p As Double, ByVal Z2_p As Double, ByVal a_p As Double, ByVal Cur_index As Int16, ByVal flag_CD As Int16, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As Double
        ' Returns the contact ratio for the given pitch diameters and tooth counts and also stores
        ' it in Cont_ratio. CR stays 0 when TG is neither 1 nor 2, or when an error jumps to label
        ' 100 before CR is assigned, so a 0 result means no ratio was computed.
        Dim CR As Double
        Dim Var_7 As Double
        On Error GoTo 100
        Z1 = Z1_p
        Z2 = Z2_p
        d1 = D_1
        d2 = D_2
        ' The ratio is rounded to three decimals and U is read back from that rounded value, so
        ' later formulas use 2.105 rather than 40/19=2.10526.
        inputs.txtAGearRatio1 = regionalObj.FormatNumber(Z2 / Z1, "0.000")
        U = inputs.txtAGearRatio1
        ' Runs before the geometry below, which reads x1, x2, a_given and Alpha_wt; this function
        ' assigns none of them itself.
        GetCorrection(inputs, a_p)
        If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a gear
            ' External pair: each tip diameter comes from the centre distance minus the mate's
            ' pitch diameter, which leaves a gap of 0.25*mn between this tip and the mate's Dr2.
            ' Example a_given=60, mn=2, x2=0, d2=80: Da1=2*(60+2)-80=44.
            Da1 = 2 * (a_given + mn - x2 * mn) - d2
            Da2 = 2 * (a_given + mn - x1 * mn) - d1
            ' Roots sit 1.25 modules inside the pitch circle, moved outward by the profile shift;
            ' d=40, mn=2, x=0 gives 35.
            Dr1 = D_1 - (2 * (1.25 - x1) * mn)
            Dr2 = D_2 - (2 * (1.25 - x2) * mn)
        ElseIf (inputs.TG = 2) Then 'For internal gear
            ' Internal pair: the ring gear's Da2 and Dr2 use opposite signs to the pinion's, so
            ' its tip lies inside its pitch circle and its root outside it.
            Da1 = d1 + (2 * mn) + (2 * x1 * mn)
            Da2 = d2 - (2 * mn) + (2 * x2 * mn)
            Dr1 = d1 - (2 * (1.25 - x1) * mn)
            Dr2 = d2 + (2.5 * mn) + (2 * x2 * mn)
        End If
        ' Working diameters scale d by cos(Alpha_t)/cos(Alpha_wt); multiplying back by
        ' cos(Alpha_wt) leaves Db equal to d*cos(Alpha_t), e.g. 40*cos 20° = 37.59, whatever the
        ' working angle.
        Dw1 = d1 * Cos(Alpha_t * (PI / 180)) / Cos(Alpha_wt * (PI / 180))
        Dw2 = d2 * Cos(Alpha_t * (PI / 180)) / Cos(Alpha_wt * (PI / 180))
        Db1 = Dw1 * Cos(Alpha_wt * (PI / 180))
        Db2 = Dw2 * Cos(Alpha_wt * (PI / 180))
        ' Pitch-circle tooth thickness is half the circular pitch plus the shift widening
        ' 2*x*mn*tan(Alpha_n); x=0.5, mn=2 and 20° give 3.1416+0.728=3.870.
        ToothThk1 = ((PI * mn) / 2) + (2 * x1 * mn * (Math.Tan(Alpha_n * (PI / 180))))
        ToothThk2 = ((PI * mn) / 2) + (2 * x2 * mn * (Math.Tan(Alpha_n * (PI / 180))))
        ChordLen1 = ToothThk1 * (Math.Pow(Cos(Alpha_n * (PI / 180)), 2))
        ChordLen2 = ToothThk2 * (Math.Pow(Cos(Alpha_n * (PI / 180)), 2))
        ChordH1 = ((Da1 - D_1) - (ChordLen1 * (Tan(Alpha_n * (PI / 180))))) / 2
        ' Abs keeps the height positive for an internal gear, whose Da2 is smaller than D_2.
        ChordH2 = Abs(((Da2 - D_2) - (ChordLen2 * (Tan(Alpha_n * (PI / 180))))) / 2)
        ' The chordal dimension spans 2.5 normal base pitches (mn*cos(Alpha_n)*pi each), plus a
        ' term for the profile shift.
        ChordalDimension1 = (mn * Cos(Alpha_n * (PI / 180)) * (PI * 2.5)) + (2 * x1 * mn * (Sin(Alpha_n * (PI / 180))))
        ChordalDimension2 = (mn * Cos(Alpha_n * (PI / 180)) * (PI * 2.5)) + (2 * x2 * mn * (Sin(Alpha_n * (PI / 180))))
        If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a external gear
            ' Var_3 is the length along the line of action from the base-circle tangent point to
            ' the tip circle, sqrt(ra^2-rb^2). The operands are swapped when the base circle is
            ' larger, so the root never gets a negative argument and never yields NaN. Example
            ' Da1=44, Db1=37.59: sqrt(484-353.2)=11.44.
            If Db1 > Da1 Then
                Var_3 = ((((Db1 / 2) ^ 2 - (Da1 / 2) ^ 2)) ^ 0.5)
            Else
                Var_3 = ((((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2)) ^ 0.5)
            End If
            If Db2 < Da2 Then
                Var_4 = ((((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2)) ^ 0.5)
            Else
                Var_4 = ((((Db2 / 2) ^ 2 - (Da2 / 2) ^ 2)) ^ 0.5)
            End If
        ElseIf (inputs.TG = 2) Then 'For internal gear
            If Db1 > Da1 Then
                Var_3 = ((((Db1 / 2) ^ 2 - (Da1 / 2) ^ 2)) ^ 0.5)
            Else
                Var_3 = ((((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2)) ^ 0.5)
            End If
            If Db2 < Da2 Then
                Var_4 = ((((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2)) ^ 0.5)
            Else
                ' When the ring gear's base circle is not inside its tip circle, a radius of
                ' mn*(Z2-1)/2 is used in place of Da2/2.
                Var_4 = ((((Db2 / 2) ^ 2 - (mn * (Z2 - 1) / 2) ^ 2)) ^ 0.5)
            End If
        End If
        If ((Beta = 0)) Then 'ie for spur gear
            If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a gear
                ' Spur case: the path of contact is divided by the transverse base pitch
                ' pi*mt*cos(Alpha_t). For mt=2 and 20° that pitch is 5.904, so a path of 10 gives
                ' a CR of about 1.69.
                CR = ((Var_3 + Var_4 - (a_given * Sin(Alpha_wt * (PI / 180)))) / (PI * mt * Cos(Alpha_t * (PI / 180))))
            ElseIf (inputs.TG = 2) Then 'For internal gear
                ' Internal pair: the ring gear's tip length is subtracted and the centre-distance
                ' term is added, mirroring the external formula.
                CR = ((Var_3 - Var_4 + (a_given * Sin(Alpha_wt * (PI / 180)))) / (PI * mt * Cos(Alpha_t * (PI / 180))))
            End If
        ElseIf ((Beta <> 0)) Then 'ie for helical gear
            If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a gear
                Var_7 = Var_3 + Var_4 - (a_given * Sin(Alpha_wt * (PI / 180)))
                Var_7 = Var_7 * Cos(Beta * (PI / 180))
            ElseIf (inputs.TG = 2) Then 'For internal gear
                Var_7 = Var_3 - Var_4 + (a_given * Sin(Alpha_wt * (PI / 180)))
                Var_7 = Var_7 * Cos(Beta * (PI / 180))
            End If
            ' Helical case: the transverse path is scaled by cos(Beta), and
            ' b2*cos(Alpha_t)*sin(Beta) is added before dividing by the same base pitch, so a
            ' wider b2 or a larger Beta raises CR.
            CR = ((((b2 * Cos(Alpha_t * (PI / 180)) * Sin(Beta * (PI / 180))) + Var_7) / (PI * mt * Cos(Alpha_t * (PI / 180)))))
        End If
        ' Published as well for code that reads the shared Cont_ratio after the call.
        Cont_ratio = CR
100:
        Return CR
    End Function
    Private Sub Cal_ContRatio_Helix(ByVal d1 As Double, ByVal d2 As Double, ByVal Z1_p As Double, ByVal Z2_p As Double, ByVal U_p As Double, ByVal Corr_p As Double, ByVal CD_given As Double, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        ' Uses the same geometry as Cal_ContRatio_1, but takes the centre distance, ratio and
        ' total correction directly and splits the correction itself. Its only result is
        ' Cont_ratio, which keeps its previous value when either base circle is larger than its
        ' tip circle.
        Dim Var_7 As Double
        On Error GoTo 100
        a_given = CD_given
        U = U_p
        T_cor = Corr_p
        ' Splits the total correction T_cor between pinion and gear using the ratio and the
        ' module-level Z2. Example T_cor=0.5, U=2, Z2=40: x1=0.5/3+1/19=0.219 and x2=0.281. x1+x2
        ' always equals T_cor.
        x1 = (T_cor / (U + 1)) + ((U - 1) / (U + 1 + (0.4 * Z2))) ''here for r1 U=Z2/Z1
        x2 = T_cor - x1
        If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a gear  
            Da1 = 2 * (a_given + mn - x2 * mn) - d2
            Da2 = 2 * (a_given + mn - x1 * mn) - d1
            Dr1 = d1 - (2 * (1.25 - x1) * mn)
            Dr2 = d2 - (2 * (1.25 - x2) * mn)
        ElseIf (inputs.TG = 2) Then 'For internal gear 
            ' Here the internal tip diameters are derived from the centre distance, unlike the
            ' pitch-plus-module form in Cal_ContRatio_1.
            Da1 = d2 - (2 * (a_given - mn - x2 * mn))
            Da2 = d1 + (2 * (a_given - mn - x1 * mn))
            Dr1 = d1 - (2 * (1.25 - x1) * mn)
            Dr2 = d2 + (2.5 * mn) + (2 * x2 * mn)
        End If
        Dw1 = (d1 * Cos(Alpha_t * (PI / 180)) / Cos(Alpha_wt * (PI / 180)))  'Not required in Spur Gear Rating
        Dw2 = (d2 * Cos(Alpha_t * (PI / 180)) / Cos(Alpha_wt * (PI / 180)))  'Not required in Spur Gear Rating
        Db1 = Dw1 * Cos(Alpha_wt * (PI / 180))
        Db2 = Dw2 * Cos(Alpha_wt * (PI / 180))
        ToothThk1 = ((PI * mn) / 2) + (2 * x1 * mn * (Math.Tan(Alpha_n * (PI / 180))))
        ToothThk2 = ((PI * mn) / 2) + (2 * x2 * mn * (Math.Tan(Alpha_n * (PI / 180))))
        ChordLen1 = ToothThk1 * (Math.Pow(Cos(Alpha_n * (PI / 180)), 2))
        ChordLen2 = ToothThk2 * (Math.Pow(Cos(Alpha_n * (PI / 180)), 2))
        ChordH1 = ((Da1 - d1) - (ChordLen1 * (Tan(Alpha_n * (PI / 180))))) / 2
        ChordH2 = Abs(((Da2 - d2) - (ChordLen2 * (Tan(Alpha_n * (PI / 180))))) / 2)
        ChordalDimension1 = (mn * Cos(Alpha_n * (PI / 180)) * (PI * 2.5)) + (2 * x1 * mn * (Sin(Alpha_n * (PI / 180))))
        ChordalDimension2 = (mn * Cos(Alpha_n * (PI / 180)) * (PI * 2.5)) + (2 * x2 * mn * (Sin(Alpha_n * (PI / 180))))
        ' Both tip circles must reach beyond their base circles; otherwise the square roots below
        ' are skipped and no ratio is written.
        If Db1 <= Da1 Then 'this two lines commn for both gear & pinion
            If Db2 <= Da2 Then
                If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a gear
                    Var_3 = ((((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2)) ^ 0.5)
                    Var_4 = ((((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2)) ^ 0.5)
                ElseIf (inputs.TG = 2) Then 'For internal gear
                    Var_3 = ((((Da1 / 2) ^ 2 - (Db1 / 2) ^ 2)) ^ 0.5)
                    Var_4 = ((((Da2 / 2) ^ 2 - (Db2 / 2) ^ 2)) ^ 0.5)
                End If
                If ((Beta = 0)) Then 'ie for spur gear
                    If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a gear                               
                        Cont_ratio = (((Var_3 + Var_4 - (a_given * Sin(Alpha_wt * (PI / 180)))) / (PI * mt * Cos(Alpha_t * (PI / 180)))))
                    ElseIf (inputs.TG = 2) Then 'For internal gear                              
                        Cont_ratio = (((Var_3 - Var_4 + (a_given * Sin(Alpha_wt * (PI / 180)))) / (PI * mt * Cos(Alpha_t * (PI / 180)))))
                    End If
                ElseIf ((Beta <> 0)) Then 'ie for helical gear
                    If (inputs.TG = 1) Then 'if z1 is a pinion and z2 is a gear
                        Var_7 = Var_3 + Var_4 - (a_given * Sin(Alpha_wt * (PI / 180)))
                        Var_7 = Var_7 * Cos(Beta * (PI / 180))
                    ElseIf (inputs.TG = 2) Then 'For internal gear
                        Var_7 = Var_3 - Var_4 + (a_given * Sin(Alpha_wt * (PI / 180)))
                        Var_7 = Var_7 * Cos(Beta * (PI / 180))
                    End If
                    Cont_ratio = (((((b2 * Cos(Alpha_t * (PI / 180)) * Sin(Beta * (PI / 180))) + Var_7) / (PI * mt * Cos(Alpha_t * (PI / 180))))))
                End If
            End If
        End If
100:
    End Sub
    Private Sub Create_set1(ByVal L_Z1 As Double, ByVal L_Z2 As Double, ByVal L_mt As Double, ByVal CD_given As Double, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        ' Writes 51 candidate sets, with gear teeth from the rounded L_Z2 up to L_Z2+50 inclusive,
        ' into SS_1 starting at the current SS_cnt, so SS_1 must hold at least SS_cnt+51 entries.
        ' Pitch diameters use the module-level mt.
        Dim Range_set As Int16 '' No. of seleted sets
        Dim D_3, D_4, CR, a As Double
        Dim GD As Double 'Gear ratio
        On Error GoTo 100
        Range_set = 50
        L_Z2 = RoundOff_1(L_Z2, inputs)
        D_3 = L_Z1 * mt
        ' y is not declared in this routine, so the loop counter is a variable shared at module
        ' level.
        For y = L_Z2 To L_Z2 + Range_set

            D_4 = y * mt
            If (inputs.TG = 1) Then
                ' Example L_Z1=20, y=40, mt=2: D_3=40 and D_4=80, so a=60 for an external pair or
                ' 20 for an internal one.
                a = (D_3 + D_4) / 2 'if z1 is a pinion and z2 is a external gear
            ElseIf (inputs.TG = 2) Then 'For internal gear
                a = (D_4 - D_3) / 2
            End If
            CR = Cal_ContRatio(D_3, D_4, L_Z1, y, a, SS_cnt, 1, CD_given, inputs) 'cont_ratio is public variable
            ' GD is the absolute deviation of the actual ratio from the desired one; desired 2.1
            ' with 40/20 gives 0.1. Find_N later keeps the smallest.
            GD = Abs(inputs.cboDGearRatio - (y / L_Z1))
            SS_1(SS_cnt).SS_Z1 = L_Z1
            SS_1(SS_cnt).SS_Z2 = y
            SS_1(SS_cnt).SS_CD = regionalObj.FormatNumber(a, "0.0000")
            SS_1(SS_cnt).SS_CR = regionalObj.FormatNumber(CR, "0.0000") 'contrtio
            SS_1(SS_cnt).SS_GR = regionalObj.FormatNumber(GD, "0.0000") ''gear ratio
            ' After the loop SS_cnt is one past the last written index; Find_N and Find_N2 loop up
            ' to SS_cnt inclusive.
            SS_cnt += 1 ''here as it is incremented torugh out the variable, it will give the rigth No.
        Next
100:
    End Sub
    Private Function Find_N(ByVal Given As Double, ByVal flag As Int16, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As Double
        ' Narrows the flagged sets in SS_1 by clearing SS_flag and returns an index. With flag=1
        ' it first keeps only the sets whose centre distance is nearest Given. Among those it then
        ' keeps the sets with the smallest ratio deviation and returns the first survivor. Index 0
        ' is never examined, and an error skips every Return and yields 0.
        Dim Least As Double ''To store least 
        Dim I As Int16
        Dim Flag_temp As Int16
        Dim Result_N As Int16

        On Error GoTo 100
        If ((flag = 1)) Then
            ' Least starts at a_given, so a difference must fall below a_given to become the
            ' minimum. Result_N is set on both branches and ends at the last flagged index.
            ' Example Given=60 with SS_CD 59.5, 60.25 and 61: the differences 0.5, 0.25 and 1 give
            ' Least=0.25.
            Least = a_given
            For I = 1 To SS_cnt
                If (SS_1(I).SS_flag) Then
                    SS_1(I).SS_diff = Abs(Given - SS_1(I).SS_CD)
                    If (Abs(Least) <= Abs(SS_1(I).SS_diff)) Then
                        Least = Least
                        Result_N = I
                    Else
                        Least = SS_1(I).SS_diff
                        Result_N = I
                    End If
                End If
            Next
            ' The second pass clears every set whose difference is not the minimum. Tied sets all
            ' stay flagged, and Flag_temp=1 records that at least one survived. If every
            ' difference is above a_given, all sets are cleared and the next stage is skipped.
            For I = 1 To SS_cnt
                If (SS_1(I).SS_flag) Then
                    If ((SS_1(I).SS_diff) <> Least) Then
                        SS_1(I).SS_flag = False 'then set flag = false
                    Else
                        Flag_temp = 1
                    End If
                End If
            Next

        End If
        ' Reached only when a set survived. Sets whose SS_GR exceeds cboDGearRatio are cleared,
        ' and Least tracks the smallest remaining SS_GR below a_given in the same way as above.
        If ((Flag_temp = 1)) Then
            Least = a_given
            For I = 1 To SS_cnt
                If (SS_1(I).SS_flag) Then
                    If SS_1(I).SS_GR > inputs.cboDGearRatio Then
                        SS_1(I).SS_flag = False
                    Else


                        If (Abs(Least) <= Abs(SS_1(I).SS_GR)) Then
                            Least = Least
                            Result_N = I
                        Else
                            Least = SS_1(I).SS_GR
                            Result_N = I
                        End If
                    End If
                End If
            Next
            'at last one set will be selected
            For I = 1 To SS_cnt
                If (SS_1(I).SS_flag) Then
                    If ((SS_1(I).SS_GR) > Least) Then
                        SS_1(I).SS_flag = False 'then set flag = false
                    Else
                        ' Flag_temp=2 marks that one survivor has already been seen. Meeting a
                        ' second survivor returns the first one's index, so ties resolve to the
                        ' lowest index.
                        If (Flag_temp = 2) Then
                            Return Result_N
                        Else
                            Flag_temp = 2
                            Result_N = I
                        End If
                    End If
                End If
            Next
        End If
        ' When flag is not 1, nothing is filtered and 0 is returned.
        Return Result_N 'Return the loop value

100:
    End Function

    Private Function Find_N2(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        ' Runs the strength check over the flagged sets 0 through SS_cnt and returns formatted
        ' allowable loads and strength factors. For SC2=1 it stops at the first set whose pinion
        ' and gear factors both reach 1 and stores that index in retFromSelectBestSet. For SC2=2
        ' every flagged set is evaluated, the last result is kept, and Str_flag stays 0.
        Dim M_temp As Int16
        Dim I As Int16
        Dim outputs As clsSpurGearC.Struct_SpurGearOutPuts

        On Error GoTo 100
        M_temp = 0
        Str_flag = 0
        For I = 0 To SS_cnt
            If (SS_1(I).SS_flag) Then ''Loop At 1 and SS_cnt as Zeroth position has been used for all temporary purpose 
                Z1 = SS_1(I).SS_Z1
                Z2 = SS_1(I).SS_Z2
                ' Diameters use mt; getBend_strength_AdvanceCalculations reads these Z1, Z2 and d1
                ' rather than setting them.
                d1 = Z1 * mt
                d2 = Z2 * mt
                If (inputs.SC2 = 1) Then 'For first calculation and Code=BS366Rule  
                    'Main calculation start from here
                    getBend_strength_AdvanceCalculations(inputs)
                    If (FS_Pinbend >= 1 And FS_Gearbend >= 1) Then 'Checking Strength
                        Str_flag = 1
                        retFromSelectBestSet = I
                        Exit For
                    End If
                ElseIf (inputs.SC2 = 2) Then 'By using Strenfth Procedure ST-A and SC1-CG1
                    outputs = getStrength_ISO_SC1_CG1(Beta, U, Z1, Z2, Beta_B, M_temp, inputs)
                End If
            End If
        Next

        ' txtStrCheck is True only after a passing SC2=1 check. The fields below come from the
        ' last set evaluated, which is the passing set when one was found.
        If Str_flag = 0 Then
            outputs.txtStrCheck = False
        ElseIf Str_flag = 1 Then
            outputs.txtStrCheck = True
        End If
        outputs.txtAllLoad1 = regionalObj.FormatNumber(F_PinAllow, "0.00")
        outputs.txtAllLoad2 = regionalObj.FormatNumber(F_GearAllow, "0.00")
        outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.00")
        outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.00")

        Return outputs

100:
        ' On error the default output value is returned, with no strength fields filled.
        Return Nothing
    End Function

    Private Function getBend_strength(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        ' Derives the drive loads for the chosen tooth counts. It then either rates bending
        ' strength from the entered fatigue limits or, using fixed factors 1.2 and 1.3, works back
        ' to the limits those factors need. Only the CG=4 branch fills the returned outputs; the
        ' other branches leave their results in module-level variables.
        On Error GoTo 100

        Dim outputs As clsSpurGearC.Struct_SpurGearOutPuts
        If (inputs.CG = 1 Or inputs.CG = 2) Then
            ' CG 1 or 2 use the set picked earlier through retFromSelectBestSet; CG 3 uses the
            ' teeth typed in.
            Z1 = SS_1(retFromSelectBestSet).SS_Z1
            Z2 = SS_1(retFromSelectBestSet).SS_Z2
        ElseIf (inputs.CG = 3) Then 'For manual input all three elements will be used
            Z1 = inputs.cboTeeth1
            Z2 = inputs.cboTeeth2 'Selct set Variable
        End If
        ' The pinion pitch diameter here uses mn, whereas Find_N2 uses mt.
        d1 = Z1 * mn
        Efficiency = inputs.txtEfficiency
        U = (Z2 / Z1)
        If (inputs.LC = 1) Then 'if power is given
            PW = inputs.txtPower1
            N1 = inputs.txtSpeed1
            N2 = (N1 / U)

            ' Example PW=10, N1=1000, d1=40: TQ=600000/6283.2=95.49, v=2.094 and
            ' Ft_pin=(10/2.094)*1000=4775, the same as TQ/(d1/2000).
            TQ = (PW * 60000 / (2 * N1 * PI)) 'Torque and speed and power are related in one easy formula*60000
            v = (PI * d1 * N1 / 60000)
            Ft_pin = (PW / v) * 1000
            Ft_gear = Ft_pin / U
            PW_G = PW * Efficiency
            ' PW_G applies the efficiency, while TQ_G is computed from PW and the slower gear
            ' speed N2=N1/U.
            TQ_G = ((PW * 60000) / (2 * N2 * PI))
        ElseIf (inputs.LC = 2) Then 'If Torque is given
            TQ = inputs.txtTorque1
            N1 = inputs.txtSpeed1
            N2 = (N1 / U)
            PW = (2 * N1 * PI * TQ / 60000)
            v = (PI * d1 * N1 / 60000)
            Ft_pin = (PW / v) * 1000
            Ft_gear = Ft_pin / U
            PW_G = PW * Efficiency
            TQ_G = ((PW * 60000) / (2 * N2 * PI))
        ElseIf (inputs.LC = 3) Then 'If both power and torque is given.
            PW = inputs.txtPower1
            TQ = inputs.txtTorque1
            ' With power and torque both given, the speed is derived from them instead of being
            ' read from txtSpeed1.
            N1 = ((PW * 60000) / (2 * PI * TQ))
            N2 = (N1 / U)
            v = (PI * d1 * N1 / 60000)
            Ft_pin = (PW / v) * 1000
            Ft_gear = Ft_pin / U
            PW_G = PW * Efficiency
            TQ_G = ((PW * 60000) / (2 * N2 * PI))
        End If

        If ((inputs.CG = 1) Or (inputs.CG = 2) Or (inputs.CG = 3)) Then 'If the user selects any of the three inputs
            If inputs.SC2 = 1 Then
                Sigma_Flim1 = inputs.txtBendFatLimt1
                ' The entered fatigue limit is scaled by 0.6, then by 0.065 to give an allowable
                ' tooth stress, which is multiplied by pi*b*mt to give the allowable load. Example
                ' limit 500, b1=20, mt=2: 300, then 19.5, then F_PinAllow=pi*19.5*40=2450.4.
                Sigma_Flim1 = (0.6 * Sigma_Flim1)
                Sigma_Flim2 = inputs.txtBendFatLimt2
                Sigma_Flim2 = (0.6 * Sigma_Flim2)
                Tooth_PinAllow = (0.065 * Sigma_Flim1)
                Tooth_GearAllow = (0.065 * Sigma_Flim2)
                F_PinAllow = (PI * Tooth_PinAllow * b1 * mt)
                F_GearAllow = (PI * Tooth_GearAllow * b2 * mt)
                ' Both factors divide by the pinion load Ft_pin. A factor below 1 appends code 6
                ' for the pinion or 7 for the gear, each followed by ##, to FailureString, which
                ' is not cleared here.
                FS_Pinbend = (F_PinAllow / Ft_pin)
                FS_Gearbend = (F_GearAllow / Ft_pin)
                If ((FS_Pinbend < 1)) Then
                    FailureNumber = 6
                    FailureString = String.Concat(FailureString, CStr(FailureNumber), "##")
                End If
                If ((FS_Gearbend < 1)) Then
                    FailureNumber = 7
                    FailureString = String.Concat(FailureString, CStr(FailureNumber), "##")
                End If
            ElseIf inputs.SC2 = 2 Then
                ' The fixed factors reverse the same chain: the loads follow from Ft_pin, and the
                ' stress and limit are recovered by dividing out pi*b*mt, 0.065 and 0.6. Example
                ' Ft_pin=4775, b1=20, mt=2: 5730, then 45.6, then a limit of 1169.
                FS_Pinbend = 1.2 : FS_Gearbend = 1.3
                F_PinAllow = Ft_pin * FS_Pinbend
                F_GearAllow = Ft_pin * FS_Gearbend
                Tooth_PinAllow = F_PinAllow / (PI * b1 * mt)
                Tooth_GearAllow = F_GearAllow / (PI * b2 * mt)
                Sigma_Flim1 = Tooth_PinAllow / 0.065 / 0.6
                Sigma_Flim2 = Tooth_GearAllow / 0.065 / 0.6
            End If
        ElseIf (inputs.CG = 4) Then 'if the user select manual method 
            FS_Pinbend = 1.2 : FS_Gearbend = 1.3
            F_PinAllow = Ft_pin * FS_Pinbend
            F_GearAllow = Ft_pin * FS_Gearbend
            Tooth_PinAllow = F_PinAllow / (PI * b1 * mt)
            Tooth_GearAllow = F_GearAllow / (PI * b2 * mt)
            ' Unlike the SC2=2 branch, no division by 0.6 is made here, so for the same load the
            ' limit is 0.6 times that figure (701.5 instead of 1169).
            Sigma_Flim1 = Tooth_PinAllow / 0.065
            Sigma_Flim2 = Tooth_GearAllow / 0.065
            outputs.txtAllLoad1 = regionalObj.FormatNumber(F_PinAllow, "0.00")
            outputs.txtAllLoad2 = regionalObj.FormatNumber(F_GearAllow, "0.00")
            outputs.txtMV1 = regionalObj.FormatNumber(Sigma_Flim1, "0")
            outputs.txtMV2 = regionalObj.FormatNumber(Sigma_Flim2, "0")
            outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.00")
            outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.00")
        End If
        Return outputs
100:
        ' On error a fresh default output value is returned.
        Dim voutputs As clsSpurGearC.Struct_SpurGearOutPuts
        Return voutputs
    End Function

    Private Function getBend_strength_AdvanceCalculations(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
        ' Applies the same load and strength rules as getBend_strength, but keeps the Z1, Z2 and
        ' d1 already set by the caller, as Find_N2 does for each candidate. This lets sets that
        ' have not been selected yet be rated.
        On Error GoTo 100

        Dim outputs As clsSpurGearC.Struct_SpurGearOutPuts
        Efficiency = inputs.txtEfficiency
        ' U is recomputed here without rounding, replacing the three-decimal value stored by
        ' Cal_ContRatio_1.
        U = (Z2 / Z1)
        If (inputs.LC = 1) Then 'if power is given
            PW = inputs.txtPower1
            N1 = inputs.txtSpeed1
            N2 = (N1 / U)
            TQ = (PW * 60000 / (2 * N1 * PI)) 'Torque and speed and power are related in one easy formula*60000
            v = (PI * d1 * N1 / 60000)
            Ft_pin = (PW / v) * 1000
            Ft_gear = Ft_pin / U
            PW_G = PW * Efficiency 'As it is a public variable so transferred
            TQ_G = ((PW * 60000) / (2 * N2 * PI))
        ElseIf (inputs.LC = 2) Then 'If Torque is given
            TQ = inputs.txtTorque1
            N1 = inputs.txtSpeed1
            N2 = (N1 / U)
            PW = (2 * N1 * PI * TQ / 60000)
            v = (PI * d1 * N1 / 60000)
            Ft_pin = (PW / v) * 1000
            Ft_gear = Ft_pin / U
            PW_G = PW * Efficiency
            TQ_G = ((PW * 60000) / (2 * N2 * PI))
        ElseIf (inputs.LC = 3) Then 'If both power and torque is given.
            PW = inputs.txtPower1
            TQ = inputs.txtTorque1
            N1 = ((PW * 60000) / (2 * PI * TQ))
            N2 = (N1 / U)
            v = (PI * d1 * N1 / 60000)
            Ft_pin = (PW / v) * 1000
            Ft_gear = Ft_pin / U
            PW_G = PW * Efficiency
            TQ_G = ((PW * 60000) / (2 * N2 * PI))
        End If
        If ((inputs.CG = 1) Or (inputs.CG = 2) Or (inputs.CG = 3)) Then 'If the user selects any of the three inputs
            If inputs.SC2 = 1 Then
                Sigma_Flim1 = inputs.txtBendFatLimt1
                Sigma_Flim1 = (0.6 * Sigma_Flim1)
                Sigma_Flim2 = inputs.txtBendFatLimt2
                Sigma_Flim2 = (0.6 * Sigma_Flim2)
                Tooth_PinAllow = (0.065 * Sigma_Flim1)
                Tooth_GearAllow = (0.065 * Sigma_Flim2)
                F_PinAllow = (PI * Tooth_PinAllow * b1 * mt)
                F_GearAllow = (PI * Tooth_GearAllow * b2 * mt)
                FS_Pinbend = (F_PinAllow / Ft_pin)
                FS_Gearbend = (F_GearAllow / Ft_pin)
                If ((FS_Pinbend < 1)) Then
                    FailureNumber = 6    'Pinoin bending failure
                    FailureString = String.Concat(FailureString, CStr(FailureNumber), "##")
                End If
                If ((FS_Gearbend < 1)) Then
                    FailureNumber = 7    'Gear bending failure
                    FailureString = String.Concat(FailureString, CStr(FailureNumber), "##")
                End If
            ElseIf inputs.SC2 = 2 Then
                FS_Pinbend = 1.2 : FS_Gearbend = 1.3

                F_PinAllow = Ft_pin * FS_Pinbend
                F_GearAllow = Ft_pin * FS_Gearbend
                Tooth_PinAllow = F_PinAllow / (PI * b1 * mt)
                Tooth_GearAllow = F_GearAllow / (PI * b2 * mt)
                Sigma_Flim1 = Tooth_PinAllow / 0.065 / 0.6
                Sigma_Flim2 = Tooth_GearAllow / 0.065 / 0.6
            End If
        ElseIf (inputs.CG = 4) Then 'if the user select manual method 
            FS_Pinbend = 1.2 : FS_Gearbend = 1.3
            F_PinAllow = Ft_pin * FS_Pinbend
            F_GearAllow = Ft_pin * FS_Gearbend
            Tooth_PinAllow = F_PinAllow / (PI * b1 * mt)
            Tooth_GearAllow = F_GearAllow / (PI * b2 * mt)
            Sigma_Flim1 = Tooth_PinAllow / 0.065
            Sigma_Flim2 = Tooth_GearAllow / 0.065
            outputs.txtAllLoad1 = regionalObj.FormatNumber(F_PinAllow, "0.00")
            outputs.txtAllLoad2 = regionalObj.FormatNumber(F_GearAllow, "0.00")
            outputs.txtMV1 = regionalObj.FormatNumber(Sigma_Flim1, "0")
            outputs.txtMV2 = regionalObj.FormatNumber(Sigma_Flim2, "0")
            outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.00")
            outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.00")
        End If
        Return outputs
100:
        Dim voutputs As clsSpurGearC.Struct_SpurGearOutPuts
        Return voutputs
    End Function
    Public Sub getNext_mt(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
        ' Replaces mn with a larger module from the GearModules table, no more than 50, taking the
        ' first row the query returns. When no row qualifies, mn stays as it is. The shared
        ' connection rado is used as it stands and is neither opened nor closed here.
        On Error GoTo 100

        Dim da As SQLiteDataAdapter = New SQLiteDataAdapter()
        Dim ds As DataSet = New DataSet() 'result of the query goes here                   
        Dim cmd As SQLiteCommand = New SQLiteCommand()

        Dim sql As String = "select Module_1 from GearModules where Module_1 > @mn and Module_1 <= 50"

        cmd.Connection = rado
        cmd.CommandText = sql
        ' mn is bound as a parameter rather than being joined into the SQL text.
        cmd.Parameters.AddWithValue("@mn", mn)
        da.SelectCommand = cmd
        da.Fill(ds)
        If ds.Tables(0).Rows.Count <> 0 Then
            mn = CDbl(ds.Tables(0).Rows(0).Item(0))
        End If
100:
        ' Label 100 is reached on both the normal and the error path, so the command and adapter
        ' are disposed either way.
        If cmd IsNot Nothing Then cmd.Dispose()
        If da IsNot Nothing Then da.Dispose()
    End Sub
End Module
