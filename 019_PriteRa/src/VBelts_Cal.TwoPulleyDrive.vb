Option Strict Off
Option Explicit On
Imports SEERCommon
Imports PriteRa.VBelts.VBeltInterpolation
Imports System.Math
Imports System.Data
Imports System.Data.SQLite
Partial Module VBelts_Cal

    Const PI As Double = 3.1415926535897931
    'Global Variables for Retrived Values'
    ''' <summary>
    ''' Results are left in the module-level out_ fields and FailureString; nothing is returned.
    ''' cDCriteriaFlag 0 takes a given center distance and 1 a given belt length. cDMethodFlag 0
    ''' takes the driven diameter directly and 1 derives it from the ratio.
    ''' </summary>
    Public Function prepVBelts_CD_2(ByVal StdChoosen As Short, ByVal cDCriteriaFlag As Short, ByVal cDMethodFlag As Short, ByVal cLoadFlag As Short, ByVal cPower As Double, ByVal cTorque As Double, ByVal cSpeed As Double, ByVal cEfficiency As Double, ByVal cServiceFactor As Double, ByVal cSectionID As Short, ByVal cPitchDiameter_P1 As Double, ByVal cTrRatio12 As Double, ByVal cBeltNo As Short, ByVal cCenterDistance12 As Double, ByVal cGrooveProfile As Short)
        Dim Adp As New SQLiteDataAdapter
        Dim Records As New DataSet
        Dim Cmd As New SQLiteCommand
        Dim str As String
        Dim str2 As String
        Dim TheoRetrivedVal As Double
        Dim ExpRetrivedVal As Double
        Dim exp As Double
        Dim StartRange As Double
        Dim EndRange As Double
        Dim exp1 As Double
        Dim Dependent1 As Double
        Dim DependentVal As Double
        Dim Dependent2 As Double
        Dim GrooveFieldNo As Integer
        Dim arr(30) As Double
        Dim j As Integer
        '	'counter variables
        '	'initializations
        '	'belt being used
        '	'1.)***************DETERMINE THE CORRECTION FACTORS****************
        '	'belt speed
        '	'circumferential velocity
        '	'****************END OF DETERMINE THE CORRECTION FACTORS**********
        '	'2.)************************SELECT BELT SECTION*************************
        'power rating factor, cpw
        '	'find beltlength factor, KL
        '	'All the computations are over and we need to declare its result if the program runs successfully.

        E1 = 0
        E2 = 0
        E3 = 0

        GrooveFieldNo = 0
        j = 0
        Do
            arr(30) = 0
            j = j + 1
        Loop While j <= 30
        j = 0
        '*********************************************************************
        '	'get power
        If cLoadFlag = 0 Then
            ' Power in kW from rpm and N·m. Example: 1450 rpm and 100 N·m give about 15.18 kW. The
            ' parameters are ByVal, so the derived value lives only inside this call.
            cPower = 2 * PI * cSpeed * cTorque / 60000
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 1 Then
            cTorque = (cPower * 60000) / (2 * PI * cSpeed)
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 2 Then
            cSpeed = (cPower * 60000) / (2 * PI * cTorque)
            out_DesignPower = Val(cPower * cServiceFactor)
        End If
        '*********************************************************************
        '****************************CENTER DISTANCE APPROACH*********************
        'get center distance
        If cDCriteriaFlag = 0 And cDMethodFlag = 0 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            ' With cDMethodFlag = 0 this parameter carries the driven pitch diameter itself, not a
            ' ratio; the ratio is derived from the two diameters below.
            out_PitchDiameter_P2 = cTrRatio12
            out_CenterDistance_12 = cCenterDistance12
            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            ' BT is module state not set here. Example: d1 = 100, d2 = 300, BT = 10 give a minimum
            ' of 230.
            MinCD_12 = 0.55 * (cPitchDiameter_P1 + out_PitchDiameter_P2) + BT
            If Val(MinCD_12) > Val(cCenterDistance12) Then
                'failure='FAILURE,WANT A GREATER CENTER DISTANCE, UNDER SIZED DRIVE'
                FailureNumber = 1
                ' FailureString is only appended to in this function and never reset, so codes
                ' from an earlier call remain unless the caller clears it. Each code is followed
                ' by "##", e.g. "1##2##".
                FailureString = FailureString & FailureNumber & "##"
            End If
            ' 1.57 stands for π/2. Example: C = 500, d1 = 100, d2 = 300 give 1000 + 628 + 20 =
            ' 1648.
            out_BeltPitchLength = (2 * cCenterDistance12) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * cCenterDistance12)))
            BL_max = GetMaxBeltLength(StdChoosen, cSectionID, cGrooveProfile) ''** Get the maximum Belt Length ***
            ''**** Get the next standard Belt Pitch Length ***'''
            out_stdBeltPitchLength = getStdCBL(StdChoosen, cGrooveProfile, cSectionID, out_BeltPitchLength, BL_max)
            ' When the belt is too long the correction is skipped and out_CD12Corrected keeps its
            ' value from an earlier call.
            If out_BeltPitchLength > BL_max Then
                'failure="BELT LENGTH TOO LONG"
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            Else
                'get std bke
                L_Exp = out_stdBeltPitchLength
                R_Exp = (2 * out_CenterDistance_12) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CenterDistance_12)))
                out_CD12Corrected = out_CenterDistance_12
                'if 1

                If L_Exp > R_Exp Then
                    ' Steps of 0.1 until the computed length passes the standard length. The
                    ' increment follows the computation, so out_CD12Corrected ends one step beyond
                    ' the value whose length crossed. Equal lengths skip both loops and keep the
                    ' given center distance.
                    Do While (L_Exp >= R_Exp)
                        R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                        out_CD12Corrected = out_CD12Corrected + 0.1
                    Loop
                ElseIf L_Exp < R_Exp Then
                    Do While (R_Exp >= L_Exp)
                        R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                        out_CD12Corrected = out_CD12Corrected - 0.1
                    Loop
                End If
            End If
            '****************************COMPLETE APPROACH*********************************
            'get center distance
        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 0 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            out_PitchDiameter_P2 = cTrRatio12
            out_TrRatio_12 = out_PitchDiameter_P2 / cPitchDiameter_P1
            out_CenterDistance_12 = 0.55 * (cPitchDiameter_P1 + out_PitchDiameter_P2) + BT
            'get RETRIEVES BELT LENGTH
            L_Exp = cCenterDistance12
            out_stdBeltPitchLength = L_Exp
            'get calculated value at this point
            R_Exp = (2 * out_CenterDistance_12) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CenterDistance_12)))
            'get corrected center distance
            out_CD12Corrected = out_CenterDistance_12
            'get primary sheave belt length
            If R_Exp > L_Exp Then
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            Else
                If L_Exp > R_Exp Then
                    Do While (L_Exp >= R_Exp)
                        'get calculated value at this point
                        R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                        'get corrected center distance
                        out_CD12Corrected = out_CD12Corrected + 0.1
                    Loop
                    out_CenterDistance_12 = out_CD12Corrected
                ElseIf L_Exp < R_Exp Then
                    Do While (R_Exp >= L_Exp)
                        'get calculated value at this point
                        R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                        'get corrected center distance
                        out_CD12Corrected = out_CD12Corrected - 0.1
                    Loop
                    out_CenterDistance_12 = out_CD12Corrected
                End If
            End If
            out_BeltPitchLength = R_Exp
            'SELECTED P1 AND P2  DIA WITH TR-RATIO CONTRIDG***********************
        ElseIf cDCriteriaFlag = 0 And cDMethodFlag = 1 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            out_PitchDiameter_P2 = Val(cPitchDiameter_P1 * cTrRatio12)
            out_TrRatio_12 = cTrRatio12 'we are declaring this after calculating the pitch dia2 by multiplying dia1 with trRatio
            out_CenterDistance_12 = cCenterDistance12
            'get minimum center distance
            MinCD_12 = 0.55 * (cPitchDiameter_P1 + out_PitchDiameter_P2) + BT
            If Val(MinCD_12) > Val(cCenterDistance12) Then
                'failure='FAILURE,WANT A GREATER CENTER DISTANCE, UNDER SIZED DRIVE'
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            'get theoretical center distance
            'get length
            out_BeltPitchLength = (2 * cCenterDistance12) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * cCenterDistance12)))
            BL_max = GetMaxBeltLength(StdChoosen, cSectionID, cGrooveProfile) ''** Get the maximum Belt Length ***
            ''**** Get the next standard Belt Pitch Length ***'''
            out_stdBeltPitchLength = getStdCBL(StdChoosen, cGrooveProfile, cSectionID, out_BeltPitchLength, BL_max)
            If out_BeltPitchLength > BL_max Then
                'failure="BELT LENGTH TOO LONG"
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            Else
                'get std bke
                L_Exp = out_stdBeltPitchLength
                R_Exp = (2 * out_CenterDistance_12) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CenterDistance_12)))
                out_CD12Corrected = out_CenterDistance_12
                'if 1

                If L_Exp > R_Exp Then
                    Do While (L_Exp >= R_Exp)
                        R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                        out_CD12Corrected = out_CD12Corrected + 0.1
                    Loop
                ElseIf L_Exp < R_Exp Then
                    Do While (R_Exp >= L_Exp)
                        R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                        out_CD12Corrected = out_CD12Corrected - 0.1
                    Loop
                End If
            End If
            'SELECTED P1 AND P2  DIA WITH TR-RATIO COMPLETE APPROACH** *********************
            'get center distance
        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 1 Then
            out_PitchDiameter_P1 = cPitchDiameter_P1
            out_PitchDiameter_P2 = Val(cPitchDiameter_P1 * cTrRatio12)
            out_TrRatio_12 = cTrRatio12
            out_CenterDistance_12 = 0.55 * (cPitchDiameter_P1 + out_PitchDiameter_P2) + BT
            R_Exp = (2 * out_CenterDistance_12) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CenterDistance_12)))
            'get RETRIEVES BELT LENGTH
            L_Exp = cCenterDistance12
            out_stdBeltPitchLength = L_Exp
            out_CD12Corrected = out_CenterDistance_12
            'get primary sheave belt length
            If R_Exp > L_Exp Then
                'failure="BELT LENGTH TOO LONG"
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If

            ' This stepping still runs when code 3 was just raised.
            If L_Exp > R_Exp Then
                Do While (L_Exp >= R_Exp)
                    'get calculated value at this point
                    R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                    'get corrected center distance
                    out_CD12Corrected = out_CD12Corrected + 0.1
                Loop
                out_CenterDistance_12 = out_CD12Corrected
            ElseIf L_Exp < R_Exp Then
                Do While (R_Exp >= L_Exp)
                    'get calculated value at this point
                    R_Exp = (2 * out_CD12Corrected) + (1.57 * (cPitchDiameter_P1 + out_PitchDiameter_P2)) + ((Pow(out_PitchDiameter_P2 - cPitchDiameter_P1, 2) / (4 * out_CD12Corrected)))
                    'get corrected center distance
                    out_CD12Corrected = out_CD12Corrected - 0.1
                Loop
                ' The shortening loop can pass below zero, so the center distance is floored at 0.
                If (out_CD12Corrected < 0) Then out_CD12Corrected = 0
                out_CenterDistance_12 = out_CD12Corrected
            End If
            ' The reported pitch length is the last computed value, not the belt length that was
            ' given.
            out_BeltPitchLength = R_Exp
            'end complete approach
        End If
        'get wc
        If out_PitchDiameter_P2 >= cPitchDiameter_P1 Then
            X = (out_PitchDiameter_P2 - cPitchDiameter_P1) / (2 * out_CenterDistance_12)
        Else
            X = (cPitchDiameter_P1 - out_PitchDiameter_P2) / (2 * out_CenterDistance_12)
        End If
        ' X above 1, or NaN from a zero center distance with equal diameters, falls to the else
        ' branch and sets both arcs to 0.
        If X <= 1 Then
            ' This is 2·acos(X) in degrees, built from Atan. Example: pitch diameters 100 and 300
            ' at center distance 500 give X = 0.2 and an arc of about 156.9, so 157, and 203 for
            ' the other pulley. X = 1 makes the Sqrt zero and the Atan argument -Infinity, which
            ' still yields an arc of 0 rather than an error.
            out_ArcOfContact_P1 = 2 * (((Atan(-X / Sqrt(-X * X + 1)) + 2 * Atan(1)) * (180 / PI)))
            ' The arc is rounded to whole degrees before the larger arc, the contact correction
            ' and the tensions use it.
            out_ArcOfContact_P1 = regionalObj.FormatNumber(out_ArcOfContact_P1, "0")
            out_ArcOfContact_P2 = 360 - out_ArcOfContact_P1
        Else
            'failures
            out_ArcOfContact_P1 = 0
            out_ArcOfContact_P2 = 0
        End If
        out_Speed_P1 = cSpeed
        ' Example: a ratio of 3 at 1450 rpm gives about 483.3 rpm.
        out_Speed_P2 = Val(out_Speed_P1 / out_TrRatio_12)
        ' Pitch line velocity in m/s from a diameter in mm and rpm. Example: 100 mm at 1450 rpm
        ' gives about 7.59 m/s.
        out_circumferetialVelocity = (PI * cPitchDiameter_P1 * out_Speed_P1) / 60000 ''including constant

        ''*********** As per flow chart getting A,B,C,Value from the table regarding Belts and assgning to variables**************

        BeltType = getBeltType(StdChoosen, cSectionID, cGrooveProfile)
        ' Single quotes in the belt type are doubled so the value stays one SQL string literal.
        Tempstr1 = "select * from VBelts_GrooveDimensions where Belt_Type= '" & Replace(BeltType, "'", "''") & "'"
        Cmd.Connection = rado
        Cmd.CommandText = Tempstr1
        Adp.SelectCommand = Cmd
        Adp.Fill(Records)
        ' With several rows the last one wins; with none, the groove dimensions keep values from
        ' an earlier call.
        For i As Integer = 0 To Records.Tables(0).Rows.Count - 1
            out_GroovePitch = Records.Tables(0).Rows(i).Item(5)
            out_PitchWidth = Records.Tables(0).Rows(i).Item(7)
            out_FaceDistance = Val(Records.Tables(0).Rows(i).Item(6))
            out_GrooveHeight = Val(Records.Tables(0).Rows(i).Item(9))
            out_GrooveDepth = Records.Tables(0).Rows(i).Item(10)
            out_BeltWidth = Records.Tables(0).Rows(i).Item(1)
            out_BeltHeight = Records.Tables(0).Rows(i).Item(2)
            out_IncludedAngle_belt = Records.Tables(0).Rows(i).Item(4)
        Next
        Records.Clear()
        'get bbo
        out_OutsideDiameter_P1 = regionalObj.FormatNumber(cPitchDiameter_P1 + (2 * out_GrooveHeight), "0.00")
        'get bbo
        out_OutsideDiameter_P2 = regionalObj.FormatNumber(out_PitchDiameter_P2 + (2 * out_GrooveHeight), "0.00")

        ' Standards 1 and 2 share the ISO parameters, 3 uses DIN and 4 uses JIS. Other values skip
        ' this step.
        If StdChoosen = 1 Or StdChoosen = 2 Then
            ISO_PulleyParameters(StdChoosen, cSectionID, out_TrRatio_12, cGrooveProfile, out_OutsideDiameter_P1, out_OutsideDiameter_P2)
        ElseIf StdChoosen = 3 Then
            DIN_PulleyParameters(StdChoosen, cSectionID, out_TrRatio_12, cGrooveProfile, out_OutsideDiameter_P1, out_OutsideDiameter_P2)
        ElseIf StdChoosen = 4 Then
            JIS_PulleyParameters(StdChoosen, cSectionID, out_TrRatio_12, cGrooveProfile, out_OutsideDiameter_P1, out_OutsideDiameter_P2)
        End If

        ' Small pulleys take the power per belt from interpolated tables. Larger ones use the
        ' belt-constant formula, but only up to Max_SpeedLimit. Both bounds are module state set
        ' outside this function.
        If out_PitchDiameter_P1 <= End_PowerPitchDia Then
            Dim LeftVar35 As String
            Dim RightVar35 As String
            LeftVar35 = tblName1
            RightVar35 = "Speed"
            TheoRetrivedVal = GetInterPolationResult(out_Speed_P1, out_PitchDiameter_P1, LeftVar35, RightVar35)
            ' A result of 0 or -1 means no usable table value. It is reported as code 18 and CPW
            ' keeps its earlier value.
            If TheoRetrivedVal = 0 Or TheoRetrivedVal = -1 Then
                'failure = "UNDERSIZED DRIVE, TOO SMALL PULLEY OD OR TOO FEW BELTS SELECTED"
                FailureNumber = 18
                FailureString = FailureString & FailureNumber & "##"
            Else

                CPW = TheoRetrivedVal
                Dim LeftVar36 As String
                Dim RightVar36 As String
                LeftVar36 = tblName2
                RightVar36 = "Speed"
                ExpRetrivedVal = GetInterPolationResult(out_Speed_P1, SpeedRange, LeftVar36, RightVar36)
                ' The speed-range term is optional: a negative result counts as 0 instead of
                ' failing.
                If ExpRetrivedVal = -1 Or ExpRetrivedVal < 0 Then
                    ExpRetrivedVal = 0
                End If
                exp = ExpRetrivedVal
                CPW = CPW + exp

            End If
        ElseIf out_Speed_P1 <= Max_SpeedLimit Then
            Kb = Kb_cal(out_TrRatio_12)
            'reiterate belt constants"
            'e1
            E1 = A_var * Pow(out_circumferetialVelocity, -0.09)
            'e2
            E2 = B_var / (Kb * cPitchDiameter_P1)
            'e3
            E3 = C_var * Pow(out_circumferetialVelocity, 2)
            'get power per beltstep-6
            CPW = (0.7335 * (E1 - E2 - E3) * (out_circumferetialVelocity))
        Else
            'failure="UNDERSIZED DRIVE TOO SLOW PITCH LINE SPEED" + mspeedlimit + "" ref line 13
            FailureNumber = 18
            FailureString = FailureString & FailureNumber & "##"

        End If
        'begin highlight line
        If (cDCriteriaFlag = 0 And cDMethodFlag = 0) Or (cDCriteriaFlag = 0 And cDMethodFlag = 1) Then
            'get bk
            '*********************************
            Records.Tables.Clear()
            Cmd.Connection = rado
            Cmd.CommandText = Tempstr1
            Adp.SelectCommand = Cmd
            Adp.Fill(Records)
            If StdChoosen = 1 Or StdChoosen = 2 Or StdChoosen = 3 Then
                If cGrooveProfile = 1 Then
                    ' Each section takes two adjacent columns, the second read through
                    ' GrooveFieldNo + 1. Example: profile 1, section 3 gives columns 7 and 8. A
                    ' profile other than 1 or 2 leaves the index at 0.
                    GrooveFieldNo = 1 + 2 * cSectionID
                ElseIf cGrooveProfile = 2 Then
                    GrooveFieldNo = 15 + 2 * cSectionID
                    ' need ang'
                End If
            ElseIf StdChoosen = 4 Then
                If cGrooveProfile = 1 Then
                    GrooveFieldNo = 1 + 2 * cSectionID
                ElseIf cGrooveProfile = 2 Then
                    GrooveFieldNo = 13 + 2 * cSectionID
                End If
            End If
            ' Tempstr1 is the belt length table here, set by the pulley parameter routine above,
            ' and row 0 holds the shortest standard length of the section. Code 5 is
            ' raised when the value in that column exceeds the computed pitch length.
            If CDbl(Records.Tables(0).Rows(0).Item(GrooveFieldNo)) > out_BeltPitchLength Then
                FailureNumber = 5
                FailureString = FailureString & FailureNumber & "##"
            End If
            str = getFieldNameForFieldNumber(tblName3, GrooveFieldNo)
            str2 = getFieldNameForFieldNumber(tblName3, GrooveFieldNo + 1)
            '**** A=GrooveFieldNo B=tblName3
            StartRange = out_BeltPitchLength
            FetchRecords(tblName3, str2, str, out_BeltPitchLength, False, exp1, StartRange, EndRange, DependentVal, Dependent1, Dependent2)
            'find
            Select Case Dependent1
                Case -1
                    'end find
                    'failure="DATA NOT FOUND for Load Correction"
                Case 1
                    'get 1-k
                    'end find
                    Dependent1 = GetInterpolForMiddleY1(exp1, StartRange, EndRange, DependentVal, Dependent2)
            End Select
            ExpRetrivedVal = Dependent1 'added after thought
            out_BLenCorrFactor = ExpRetrivedVal
            Records.Clear()

        ElseIf (cDCriteriaFlag = 1 And cDMethodFlag = 0) Or (cDCriteriaFlag = 1 And cDMethodFlag = 1) Then
            ' GrooveFieldNo is only assigned in the criteria-0 branch, so here it is still 0 from
            ' the start of the function. Tempstr2 is not set in this function and keeps whatever
            ' the module holds.
            Cmd.Connection = rado
            Cmd.CommandText = Tempstr2
            Adp.SelectCommand = Cmd
            Adp.Fill(Records)
            For i As Integer = 0 To Records.Tables(0).Rows.Count - 1
                out_BLenCorrFactor = Records.Tables(0).Rows(i).Item(GrooveFieldNo)
            Next
            Records.Clear()
        End If
        out_NoOfBelts = cBeltNo
        ' The factor falls from 1 to 0.85 as belts are added. A count below 1 leaves the factor
        ' from an earlier call.
        If cBeltNo = 1 Then
            out_BeltNoFactor = 1
        ElseIf cBeltNo >= 2 And cBeltNo <= 3 Then
            out_BeltNoFactor = 0.95
        ElseIf cBeltNo >= 4 And cBeltNo <= 6 Then
            out_BeltNoFactor = 0.9
        ElseIf cBeltNo >= 7 Then
            out_BeltNoFactor = 0.85
        End If
        'get theo load
        out_TheoroticalLoad = (60000000 * CPW) / (PI * out_Speed_P1 * out_PitchDiameter_P1)
        'find pulley contact correction factor for belt - large pulley
        out_ContCorrFactor_P1 = Angarc_correction(out_ArcOfContact_P1)
        out_ContCorrFactor_P2 = Angarc_correction(out_ArcOfContact_P2)
        'get power
        out_InputPower = cPower
        'begin highlight
        'get pwr r
        out_PowerRating = CPW * out_BLenCorrFactor * out_ContCorrFactor_P1 * out_BeltNoFactor * cBeltNo 'PowerRating p1
        out_PowerRating = Val(out_PowerRating * cEfficiency)
        out_AllowableLoad = (60000000 * out_PowerRating) / (PI * out_Speed_P1 * out_PitchDiameter_P1)
        out_CalculatedLoad = (60000000 * cPower * cServiceFactor) / (PI * out_Speed_P1 * out_PitchDiameter_P1)
        'if 6
        If out_DesignPower > out_PowerRating Then
            'fialure="PW($*PWP).0) '...calculated design power was > than powerrating 'PW>PWPh16
            FailureNumber = 13
            FailureString = FailureString & FailureNumber & "##"
        ElseIf out_DesignPower < out_PowerRating Then
            out_StrengthCheck = True
        End If
        out_Torque_P1 = (cPower * 60000) / (2 * PI * out_Speed_P1)
        out_Torque_P2 = (cPower * 60000) / (2 * PI * out_Speed_P2)
        'end highlight
        If cBeltNo = 1 Then
            'oshw
            out_SheaveWidth = 2 * out_FaceDistance
        ElseIf cBeltNo > 1 Then
            'oshw=(2*floatface_Distance (floatcbeno-1) *groove_pitch) i think there's a typo and if 7 is a parenthesis oversight
            out_SheaveWidth = 2 * out_FaceDistance
            out_SheaveWidth = out_SheaveWidth + ((cBeltNo - 1) * out_GroovePitch)
        End If 'end of if 7
        out_TangentialForce = Val(1000 * cPower / out_circumferetialVelocity)
        ''begin highlight
        out_CentrifugalForce = Val(B_density * B_CsArea * Pow(out_circumferetialVelocity, 2) * 0.000001)
        ''end highlight
        Mu = 0.17
        E_x = Val(Pow(2.718, Mu * (out_ArcOfContact_P1 * (PI / 180)) / Math.Sin(out_GrooveAngle_P1 * (PI / 180)))) ''coz of 2 values out_GrooveAngle_P1 or out_GrooveAngleP2
        ' An arc of 0 makes E_x equal 1, so this denominator becomes zero.
        out_TightSideTension = Val((E_x * (out_TangentialForce + out_CentrifugalForce) + out_CentrifugalForce) / (E_x - 1))
        out_SlackSideTension = Val(out_TightSideTension - out_TangentialForce)
        out_MinOperatingTension = Val((out_TightSideTension + out_SlackSideTension) / 2)
        ' Law of cosines on the two strand tensions. Example: 1000 N and 400 N at an arc of 180°
        ' give 1400 N.
        out_BearingLoad = Val(Pow((Pow(out_TightSideTension, 2)) + (Pow(out_SlackSideTension, 2)) - (2 * out_TightSideTension * out_SlackSideTension * System.Math.Cos(out_ArcOfContact_P1 * (PI / 180))), 0.5))
        '''Ending function aquired from Vbbelt section
        Cmd.Dispose()
        Adp.Dispose()

    End Function

End Module
