' Sizes a V-belt drive that runs over three pulleys. prepVBelts_CD_3 works out the missing load
' quantity and looks up groove dimensions for the belt type. It then fixes pulley diameters and
' centre distances according to two flags and finds the basic power per belt, either by table
' interpolation or by formula. It applies correction factors from Kb_cal, Angarc_correction and
' the belt-length table, and ends with loads, forces and tensions. Results go into module-level
' out_ fields, and failure codes are appended to FailureString with "##" after each. getFoulLength
' is a separate geometric helper built on the triangle formed by the three centre distances.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.SQLite
Imports System.Data
Imports System.Windows.Forms

Imports PriteRa.VBelts
Imports SEERCommon
Partial Module VBelts_Cal
    'STD Declaration

    Public Function prepVBelts_CD_3(ByVal StdChoosen As Short, ByVal cDCriteriaFlag As Short, ByVal cDMethodFlag As Short, ByVal cLoadFlag As Short, ByVal cPower As Double, ByVal cTorque As Double, ByVal cSpeed As Double, ByVal cEfficiency As Double, ByVal cServiceFactor As Double, ByVal cSectionID As Short, ByVal cPitchDiameter_P1 As Double, ByVal cTrRatio12 As Double, ByVal cTrRatio13 As Double, ByVal cBeltNo As Short, ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double, ByVal cCenterDistance23 As Double, ByVal cGrooveProfile As Short, ByVal cCDFlag13 As Integer, ByVal cCDFlag23 As Integer) As Double

        Dim DA As New SQLiteDataAdapter
        Dim DS As New DataSet
        Dim DA1 As New SQLiteDataAdapter
        Dim DS1 As New DataSet
        ' This one command object serves every query below, and its connection, text and
        ' parameters carry over between fills, so the Tempstr2 branch clears the parameters before
        ' reusing it.
        Dim CMD As New SQLiteCommand
        ' E1 to E3 are module-level, and resetting them here keeps them at zero whenever the table
        ' path is taken for the power rating instead of the formula.
        E1 = 0
        E2 = 0
        E3 = 0
        Dim Colid As Integer = 0
        Dim i As Integer = 0, FieldValue As Double
        Dim InterPolVal As Double
        Dim BLenStdVal(30) As Double
        For i = 0 To 30
            BLenStdVal(30) = 0
        Next
        i = 0
        ' Power is in kW, torque in N·m and speed in rpm, with P = 2πnT/60000. For example, 100
        ' N·m at 1450 rpm gives 15.18 kW, and a service factor of 1.2 makes the design power 18.22
        ' kW. Any other flag value leaves all three inputs and out_DesignPower untouched.
        If cLoadFlag = 0 Then
            cPower = (2 * PI * cSpeed * cTorque) / 60000
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 1 Then
            cTorque = cPower * 60000 / (2 * PI * cSpeed)
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 2 Then
            cSpeed = cPower * 60000 / (2 * PI * cTorque)
            out_DesignPower = Val(cPower * cServiceFactor)
        End If
        BeltType = getBeltType(StdChoosen, cSectionID, cGrooveProfile)
        Tempstr1 = "select * from VBelts_GrooveDimensions where Belt_Type= @BeltType"
        CMD.Connection = VBeltInterpolation.rado
        CMD.CommandText = Tempstr1
        CMD.Parameters.AddWithValue("@BeltType", BeltType)
        DA.SelectCommand = CMD
        DA.Fill(DS)
        ' Each row overwrites the same fields, so if the belt type matches several rows, the last
        ' one wins; if none match, the groove fields keep their earlier values.
        For p As Integer = 0 To DS.Tables(0).Rows.Count - 1
            out_GroovePitch = DS.Tables(0).Rows(p).Item(5)
            out_PitchWidth = DS.Tables(0).Rows(p).Item(7)
            out_FaceDistance = Val(DS.Tables(0).Rows(p).Item(6))
            out_GrooveHeight = Val(DS.Tables(0).Rows(p).Item(9))
            out_GrooveDepth = DS.Tables(0).Rows(p).Item(10)
            out_BeltWidth = DS.Tables(0).Rows(p).Item(1)
            out_BeltHeight = DS.Tables(0).Rows(p).Item(2)
            out_IncludedAngle_belt = DS.Tables(0).Rows(p).Item(4)
        Next
        DS.Clear()

        ' The criteria flag picks whether all three centre distances are given (0, Criteria_1) or
        ' only 1-2 and 1-3 (1, Criteria_2). The method flag picks whether cTrRatio12 and
        ' cTrRatio13 carry pitch diameters (0) or ratios (1).
        If cDCriteriaFlag = 0 And cDMethodFlag = 0 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            ' With method flag 0, the ratio arguments are taken as the pitch diameters of pulleys
            ' 2 and 3, and the ratios are then derived by dividing by the P1 diameter.
            out_PitchDiameter_P2 = cTrRatio12
            out_PitchDiameter_P3 = cTrRatio13
            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13
            out_CenterDistance_23 = cCenterDistance23
            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            out_TrRatio_13 = out_PitchDiameter_P3 / out_PitchDiameter_P1
            ' Outside diameter is pitch diameter plus twice the groove height, rounded to two
            ' decimals; a 100 mm pitch diameter with a 2.5 mm groove height gives 105.00.
            out_OutsideDiameter_P1 = regionalObj.FormatNumber(out_PitchDiameter_P1 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber(out_PitchDiameter_P2 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber(out_PitchDiameter_P3 + 2 * out_GrooveHeight, "0.00")
            Criteria_1(StdChoosen, cGrooveProfile, cSectionID, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, out_CenterDistance_23, cCDFlag13, cCDFlag23)
        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 0 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            out_PitchDiameter_P2 = cTrRatio12
            out_PitchDiameter_P3 = cTrRatio13
            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13
            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            out_TrRatio_13 = out_PitchDiameter_P3 / out_PitchDiameter_P1
            out_OutsideDiameter_P1 = regionalObj.FormatNumber(out_PitchDiameter_P1 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber(out_PitchDiameter_P2 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber(out_PitchDiameter_P3 + 2 * out_GrooveHeight, "0.00")
            ' A lower bound for the 2-3 centre distance is set before Criteria_2 runs: 0.55 times
            ' the sum of the P2 and P3 diameters, plus BT.
            MinCD_23 = 0.55 * (out_PitchDiameter_P2 + out_PitchDiameter_P3) + BT
            Criteria_2(StdChoosen, cGrooveProfile, cSectionID, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, cCDFlag13, cCDFlag23, cCenterDistance23)
        ElseIf cDCriteriaFlag = 0 And cDMethodFlag = 1 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            ' With method flag 1, the diameters come from the ratios, so a 100 mm driver with
            ' ratio 2.5 gives a 250 mm P2.
            out_PitchDiameter_P2 = Val(cPitchDiameter_P1 * cTrRatio12)
            out_PitchDiameter_P3 = Val(cPitchDiameter_P1 * cTrRatio13)
            out_TrRatio_12 = cTrRatio12
            out_TrRatio_13 = cTrRatio13
            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13
            out_CenterDistance_23 = cCenterDistance23
            out_OutsideDiameter_P1 = regionalObj.FormatNumber(out_PitchDiameter_P1 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber(out_PitchDiameter_P2 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber(out_PitchDiameter_P3 + 2 * out_GrooveHeight, "0.00")
            Criteria_1(StdChoosen, cGrooveProfile, cSectionID, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, out_CenterDistance_23, cCDFlag13, cCDFlag23)
        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 1 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            out_PitchDiameter_P2 = Val(cPitchDiameter_P1 * cTrRatio12)
            out_PitchDiameter_P3 = Val(cPitchDiameter_P1 * cTrRatio13)
            out_TrRatio_12 = cTrRatio12
            out_TrRatio_13 = cTrRatio13
            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13
            out_OutsideDiameter_P1 = regionalObj.FormatNumber(out_PitchDiameter_P1 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber(out_PitchDiameter_P2 + 2 * out_GrooveHeight, "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber(out_PitchDiameter_P3 + 2 * out_GrooveHeight, "0.00")
            MinCD_23 = 0.55 * (out_PitchDiameter_P2 + out_PitchDiameter_P3) + BT
            Criteria_2(StdChoosen, cGrooveProfile, cSectionID, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, cCDFlag13, cCDFlag23, cCenterDistance23)
        End If

        out_Speed_P1 = cSpeed
        ' Driven speeds are the driver speed divided by each ratio, so a zero ratio would make
        ' these divisions blow up.
        out_Speed_P2 = Val(cSpeed / out_TrRatio_12)
        out_Speed_P3 = Val(cSpeed / out_TrRatio_13)

        ' Belt speed in m/s comes from diameter in mm and speed in rpm; 100 mm at 1450 rpm gives
        ' π·100·1450/60000 = 7.59 m/s.
        out_circumferetialVelocity = PI * cPitchDiameter_P1 * cSpeed / 60000

        ' Standards 1 and 2 share the ISO routine, 3 uses DIN and 4 uses JIS; any other value
        ' skips this step. Only the 1-2 ratio and the P1 and P2 outside diameters are passed on.
        If StdChoosen = 1 Or StdChoosen = 2 Then 'ISO
            ISO_PulleyParameters(StdChoosen, cSectionID, out_TrRatio_12, cGrooveProfile, out_OutsideDiameter_P1, out_OutsideDiameter_P2)
        ElseIf StdChoosen = 3 Then
            DIN_PulleyParameters(StdChoosen, cSectionID, out_TrRatio_12, cGrooveProfile, out_OutsideDiameter_P1, out_OutsideDiameter_P2)
        ElseIf StdChoosen = 4 Then
            JIS_PulleyParameters(StdChoosen, cSectionID, out_TrRatio_12, cGrooveProfile, out_OutsideDiameter_P1, out_OutsideDiameter_P2)
        End If

        ' Small drivers, up to End_PowerPitchDia, take their basic rating from tblName1,
        ' interpolated by speed and diameter. A result of 0 or -1 means no usable table value and
        ' records failure 18.
        If out_PitchDiameter_P1 <= End_PowerPitchDia Then
            Dim tbl As String = tblName1
            Dim Col As String = "Speed"
            InterPolVal = VBeltInterpolation.GetInterPolationResult(out_Speed_P1, out_PitchDiameter_P1, tbl, Col)
            If InterPolVal = 0 Or InterPolVal = -1 Then
                FailureNumber = 18
                FailureString = FailureString & FailureNumber & "##"
            Else
                CPW = InterPolVal
                tbl = tblName2
                Col = "Speed"
                ' The extra power from tblName2 is added on top of the basic rating, and any
                ' negative result is treated as no addition.
                InterPolVal = VBeltInterpolation.GetInterPolationResult(out_Speed_P1, SpeedRange, tbl, Col)
                If InterPolVal = -1 Or InterPolVal < 0 Then
                    InterPolVal = 0
                End If
                FieldValue = InterPolVal
                CPW = CPW + FieldValue
            End If
        ElseIf out_Speed_P1 < Max_SpeedLimit Then
            Kb = Kb_cal(out_TrRatio_12)
            E1 = A_var * ((out_circumferetialVelocity) ^ (-0.09))
            E2 = B_var / (Kb * cPitchDiameter_P1)
            E3 = C_var * out_circumferetialVelocity ^ 2

            CPW = 0.7335 * (E1 - E2 - E3) * out_circumferetialVelocity
        Else
            FailureNumber = 18
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Criteria 0 reads the correction factor from the belt length table, using column pairs:
        ' the lengths in Colid and the factors in Colid + 1.
        If (cDCriteriaFlag = 0 And cDMethodFlag = 0) Or (cDCriteriaFlag = 0 And cDMethodFlag = 1) Then
            Dim DA2 As New SQLiteDataAdapter
            Dim DS2 As New DataSet
            CMD.Connection = VBeltInterpolation.rado
            ' Tempstr1 is reused here. The pulley parameter routine above has set it to the
            ' belt length table (tblName3), so this fill returns the length rows; the unused
            ' @BeltType parameter stays on CMD until the Clear before Tempstr2.
            CMD.CommandText = Tempstr1
            DA2.SelectCommand = CMD
            DA2.Fill(DS2)
            ' Each section takes two columns, so standard 1 with profile 1 and section 2 gives
            ' Colid 5 for lengths and column 6 for factors. Profile 2 starts at column 15 for
            ' standards 1 to 3 and at column 13 for standard 4.
            If StdChoosen = 1 Or StdChoosen = 2 Or StdChoosen = 3 Then 'ISO
                If cGrooveProfile = 1 Then '10/14
                    Colid = 1 + (2 * cSectionID)
                ElseIf cGrooveProfile = 2 Then '20/14
                    Colid = 15 + (2 * cSectionID)
                End If
            ElseIf StdChoosen = 4 Then
                If cGrooveProfile = 1 Then '10/16
                    Colid = 1 + (2 * cSectionID)
                ElseIf cGrooveProfile = 2 Then '20/16
                    Colid = 13 + (2 * cSectionID)
                End If
            End If
            ' If even the first tabulated length is longer than the computed pitch length, failure
            ' 5 is recorded, but the lookup still goes ahead.
            If CDbl(DS2.Tables(0).Rows(0).Item(Colid)) > out_BeltPitchLength Then
                FailureNumber = 5
                FailureString = FailureString & FailureNumber & "##"
            End If

            Dim x1, x, y1, y, x2, y2 As Double
            Dim ColNamex As String = VBeltInterpolation.getFieldNameForFieldNumber(tblName3, Colid)
            Dim ColNamey As String = VBeltInterpolation.getFieldNameForFieldNumber(tblName3, Colid + 1)

            x = out_BeltPitchLength

            ' After FetchRecords, x2 acts as a status. When it is 1, the factor is interpolated
            ' between the surrounding table points; otherwise x2 is taken as it stands.
            VBeltInterpolation.FetchRecords(tblName3, ColNamey, ColNamex, out_BeltPitchLength, False, x1, x, y1, y, x2, y2)
            Select Case x2
                Case -1
                Case 1
                    x2 = VBeltInterpolation.GetInterpolForMiddleY1(x1, x, y1, y, y2)
            End Select
            InterPolVal = x2
            out_BLenCorrFactor = InterPolVal

            DS2.Clear()
            DA2.Dispose()
        ElseIf (cDCriteriaFlag = 1 And cDMethodFlag = 0) Or (cDCriteriaFlag = 1 And cDMethodFlag = 1) Then
            ' Colid keeps its initial 0 on this path, so the factor is column 0 of the last row
            ' that Tempstr2 returns.
            CMD.Parameters.Clear()
            CMD.Connection = VBeltInterpolation.rado
            CMD.CommandText = Tempstr2
            DA1.SelectCommand = CMD
            DA1.Fill(DS1)
            For p As Integer = 0 To DS1.Tables(0).Rows.Count - 1
                out_BLenCorrFactor = DS1.Tables(0).Rows(p).Item(Colid)
            Next
            DS1.Clear()
        End If
        out_NoOfBelts = cBeltNo
        'Interpolation for No of Belts Factors:
        If cBeltNo = 1 Then
            out_BeltNoFactor = 1
        ElseIf cBeltNo >= 2 And cBeltNo <= 3 Then
            out_BeltNoFactor = 0.95
        ElseIf cBeltNo >= 4 And cBeltNo <= 6 Then
            out_BeltNoFactor = 0.9
        ElseIf cBeltNo >= 7 Then
            out_BeltNoFactor = 0.85
        End If
        ' 6·10^7·P/(π·n·d) turns kW into a tangential force in N for a diameter in mm. It equals
        ' 1000·P/v; for example, 3 kW at 7.59 m/s gives about 395 N.
        out_TheoroticalLoad = 6 * 10 ^ 7 * (CPW) / (PI * out_Speed_P1 * out_PitchDiameter_P1)
        ' The arc-of-contact angles are not assigned in this function, so they come from the
        ' module state left by the earlier calls.
        out_ContCorrFactor_P1 = Angarc_correction(out_ArcOfContact_P1)
        out_ContCorrFactor_P2 = Angarc_correction(out_ArcOfContact_P2)
        out_ContCorrFactor_P3 = Angarc_correction(out_ArcOfContact_P3)
        out_InputPower = cPower
        ' Only the P1 arc factor enters the rating. For example, CPW 3 × 1.0 × 0.99 × 0.95 × 3
        ' belts gives 8.46, and an efficiency of 0.95 brings it to 8.04 kW.
        out_PowerRating = CPW * out_BLenCorrFactor * out_ContCorrFactor_P1 * out_BeltNoFactor * cBeltNo 'Power rating
        out_PowerRating = Val(out_PowerRating * cEfficiency)
        out_AllowableLoad = 6 * 10 ^ 7 * out_PowerRating / (PI * out_Speed_P1 * out_PitchDiameter_P1)
        out_CalculatedLoad = 6 * 10 ^ 7 * cPower * cServiceFactor / (PI * out_Speed_P1 * out_PitchDiameter_P1)

        ' If design power exactly equals the rating, neither branch runs and out_StrengthCheck
        ' keeps its earlier value.
        If out_DesignPower > out_PowerRating Then
            FailureNumber = 13
            FailureString = FailureString & FailureNumber & "##"
        ElseIf out_DesignPower < out_PowerRating Then
            out_StrengthCheck = True
        End If

        'Output torque
        out_Torque_P1 = (cPower * 60000) / (2 * PI * out_Speed_P1)
        ' Torques use the input power, not the design power, so the P2 torque is the P1 torque
        ' multiplied by the 1-2 ratio.
        out_Torque_P2 = (cPower * 60000) / (2 * PI * out_Speed_P2)
        ' Sheave width is two edge distances plus one groove pitch for each extra belt; with a
        ' face distance of 10, a pitch of 15 and 3 belts, it is 20 + 30 = 50.
        If cBeltNo = 1 Then
            out_SheaveWidth = 2 * out_FaceDistance
        ElseIf cBeltNo > 1 Then
            out_SheaveWidth = 2 * out_FaceDistance
            out_SheaveWidth = out_SheaveWidth + ((cBeltNo - 1) * out_GroovePitch)
        End If

        'force calculations
        out_TangentialForce = Val(1000 * cPower / out_circumferetialVelocity)
        ' The tangential force just above uses cPower and belt speed. The centrifugal term scales
        ' with the square of belt speed, so doubling the speed quadruples it.
        out_CentrifugalForce = Val(B_density * B_CsArea * (out_circumferetialVelocity ^ 2) * 10 ^ -6)

        Mu = 0.17
        ' Friction is fixed at 0.17, and the wedge effect enters as the sine of
        ' out_GrooveAngle_P1. In the tension lines below, slack side is tight side minus
        ' tangential force, so their difference always equals that force. The bearing load
        ' combines the two tensions by the law of cosines at the P1 arc, which gives T1 + T2 at
        ' 180°.
        E_x = Val(2.718 ^ (Mu * (out_ArcOfContact_P1 * (PI / 180)) / (Math.Sin(out_GrooveAngle_P1 * (PI / 180)))))

        'Tightside Tension
        out_TightSideTension = Val((((E_x * (out_TangentialForce + out_CentrifugalForce)) + out_CentrifugalForce) / (E_x - 1)))

        'Slackside Tension
        out_SlackSideTension = Val(out_TightSideTension - out_TangentialForce)

        'Minimum Operating Tension:
        out_MinOperatingTension = Val(((out_TightSideTension + out_SlackSideTension) / 2))

        'Bearing Load:
        out_BearingLoad = Val(((out_TightSideTension ^ 2) + (out_SlackSideTension ^ 2) - (2 * out_TightSideTension * out_SlackSideTension * Math.Cos(out_ArcOfContact_P1 * (PI / 180)))) ^ 0.5)
        DA.Dispose()
        DA1.Dispose()
        CMD.Dispose()
    End Function

    ''' <summary>
    ''' Kb is the module-level field, so a ratio below 1 or in a gap such as 1.0195 returns whatever
    ''' Kb held from the previous call.
    ''' </summary>
    Private Function Kb_cal(ByVal Ratio As Double) As Double
        On Error GoTo L0
        If Ratio >= 1 And Ratio <= 1.019 Then
            Kb = 1
        ElseIf Ratio >= 1.02 And Ratio <= 1.032 Then
            Kb = 1.01
        ElseIf Ratio >= 1.033 And Ratio <= 1.055 Then
            Kb = 1.02
        ElseIf Ratio >= 1.056 And Ratio <= 1.081 Then
            Kb = 1.03
        ElseIf Ratio >= 1.082 And Ratio <= 1.109 Then
            Kb = 1.04
        ElseIf Ratio >= 1.11 And Ratio <= 1.142 Then
            Kb = 1.05
        ElseIf Ratio >= 1.143 And Ratio <= 1.178 Then
            Kb = 1.06
        ElseIf Ratio >= 1.179 And Ratio <= 1.222 Then
            Kb = 1.07
        ElseIf Ratio >= 1.223 And Ratio <= 1.274 Then
            Kb = 1.08
        ElseIf Ratio >= 1.275 And Ratio <= 1.34 Then
            Kb = 1.09
        ElseIf Ratio >= 1.341 And Ratio <= 1.429 Then
            Kb = 1.1
        ElseIf Ratio >= 1.43 And Ratio <= 1.562 Then
            Kb = 1.11
        ElseIf Ratio >= 1.563 And Ratio <= 1.814 Then
            Kb = 1.12
        ElseIf Ratio >= 1.815 And Ratio <= 2.948 Then
            Kb = 1.13
        ElseIf Ratio >= 2.948 Then
            Kb = 1.14
        End If
        Return Kb
L0:
    End Function

    ''' <summary>
    ''' The arc-of-contact factor of a V-belt on two grooved pulleys, 1.25 (1 - 5^(-angle/180)),
    ''' at the lower table angle of each row: 1 from 180 up, 0.99 at 177 from the 176-180 branch.
    ''' Ranges overlap and the first match wins. Angles below 84, or in gaps such as 136.5, return
    ''' whatever Kd held before.
    ''' </summary>
    Private Function Angarc_correction(ByVal cAng_C As Double) As Double
        On Error Resume Next
        If cAng_C >= 180 Then
            Kd = 1
        ElseIf cAng_C < 180 And cAng_C >= 176 Then
            Kd = 0.99
        ElseIf cAng_C <= 177 And cAng_C >= 173 Then
            Kd = 0.99
        ElseIf cAng_C <= 174 And cAng_C >= 170 Then
            Kd = 0.98
        ElseIf cAng_C <= 171 And cAng_C >= 168 Then
            Kd = 0.97
        ElseIf cAng_C <= 169 And cAng_C >= 165 Then
            Kd = 0.97
        ElseIf cAng_C <= 166 And cAng_C >= 162 Then
            Kd = 0.96
        ElseIf cAng_C <= 163 And cAng_C >= 159 Then
            Kd = 0.95
        ElseIf cAng_C <= 160 And cAng_C >= 156 Then
            Kd = 0.94
        ElseIf cAng_C <= 157 And cAng_C >= 153 Then
            Kd = 0.93
        ElseIf cAng_C <= 154 And cAng_C >= 150 Then
            Kd = 0.93
        ElseIf cAng_C <= 151 And cAng_C >= 147 Then
            Kd = 0.92
        ElseIf cAng_C <= 148 And cAng_C >= 144 Then
            Kd = 0.91
        ElseIf cAng_C <= 145 And cAng_C >= 141 Then
            Kd = 0.9
        ElseIf cAng_C <= 142 And cAng_C >= 138 Then
            Kd = 0.89
        ElseIf cAng_C <= 139 And cAng_C >= 137 Then
            Kd = 0.88
        ElseIf cAng_C <= 136 And cAng_C >= 132 Then
            Kd = 0.87
        ElseIf cAng_C <= 133 And cAng_C >= 129 Then
            Kd = 0.86
        ElseIf cAng_C <= 130 And cAng_C >= 126 Then
            Kd = 0.85
        ElseIf cAng_C <= 127 And cAng_C >= 122 Then
            Kd = 0.83
        ElseIf cAng_C <= 123 And cAng_C >= 119 Then
            Kd = 0.82
        ElseIf cAng_C <= 120 And cAng_C >= 116 Then
            Kd = 0.81
        ElseIf cAng_C <= 117 And cAng_C >= 112 Then
            Kd = 0.8
        ElseIf cAng_C <= 113 And cAng_C >= 109 Then
            Kd = 0.78
        ElseIf cAng_C <= 110 And cAng_C >= 105 Then
            Kd = 0.77
        ElseIf cAng_C <= 106 And cAng_C >= 102 Then
            Kd = 0.75
        ElseIf cAng_C <= 103 And cAng_C >= 98 Then
            Kd = 0.73
        ElseIf cAng_C <= 99 And cAng_C >= 94 Then
            Kd = 0.72
        ElseIf cAng_C <= 95 And cAng_C >= 90 Then
            Kd = 0.7
        ElseIf cAng_C <= 91 And cAng_C >= 86 Then
            Kd = 0.68
        ElseIf cAng_C <= 87 And cAng_C >= 84 Then
            Kd = 0.65
        End If

        Return Kd
    End Function

    ''' <summary>
    ''' Uses the three centre distances as a triangle, with pulley 1 between sides 12 and 13, and
    ''' returns how far a pulley sits from the line through the other two. It returns -1 when the
    ''' angles at both pulley 1 and pulley 2 are below 90°, and 0 when a cosine exceeds 1, which
    ''' means the lengths cannot form a triangle.
    ''' </summary>
    Public Function getFoulLength(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double) As Double
        Dim Ang_Calc As Double
        Dim Err_flag As Integer = 0
        Dim ANG_12, ANG_13, ANG_23 As Double
        'Angle- 1
        Ang_Calc = Val(((CD_12 ^ 2) + (CD_13 ^ 2) - (CD_23 ^ 2)) / (2 * CD_12 * CD_13))
        If Ang_Calc > 1 Then
            Err_flag = 1
        End If
        ' atan(−x/√(1−x²)) + π/2 is arccos(x). At x = 1 the division gives −infinity and the angle
        ' comes out as 0.
        ANG_13 = (Math.Atan(-Ang_Calc / Math.Sqrt(-Ang_Calc * Ang_Calc + 1)) + 2 * Math.Atan(1)) * (180 / PI)

        'Angle- 2
        Ang_Calc = Val(((CD_12 ^ 2) + (CD_23 ^ 2) - (CD_13 ^ 2)) / (2 * CD_12 * CD_23))
        If Ang_Calc > 1 Then
            Err_flag = 1
        End If
        ANG_12 = (Math.Atan(-Ang_Calc / Math.Sqrt(-Ang_Calc * Ang_Calc + 1)) + 2 * Math.Atan(1)) * (180 / PI)

        'Angle- 3
        Ang_Calc = Val(((CD_23 ^ 2) + (CD_13 ^ 2) - (CD_12 ^ 2)) / (2 * CD_23 * CD_13))
        If Ang_Calc > 1 Then
            Err_flag = 1
        End If
        ANG_23 = Math.Atan(-Ang_Calc / Math.Sqrt(-Ang_Calc * Ang_Calc + 1)) + 2 * Math.Atan(1)

        If Err_flag <> 1 Then
            If ANG_13 < 90 And ANG_12 < 90 Then
                Err_flag = -1
            End If
        End If
        ' Take the sides 12 = 3, 13 = 4 and 23 = 5. The angle at pulley 1 is 90° and the angle at
        ' pulley 2 is 53.13°, so the result is 3·sin 53.13° = 2.4, the distance from pulley 1 to
        ' the line through pulleys 2 and 3.
        If Err_flag = 0 Then 'No Error
            If ANG_13 >= 90 Then
                FoulLength = CD_12 * Math.Sin(ANG_12 * (PI / 180))
            End If
            If ANG_12 >= 90 Then
                FoulLength = CD_12 * Math.Sin(ANG_13 * (PI / 180))
            End If
        End If
        If Err_flag = -1 Then 'No foulingpoint
            getFoulLength = -1
        ElseIf Err_flag = 0 Then
            getFoulLength = FoulLength
        ElseIf Err_flag = 1 Then 'No-foul
            getFoulLength = 0
        End If

    End Function



End Module
