#Region "Imports"
Option Explicit On
Imports System.Math
Imports System
Imports System.Drawing
Imports System.Data.SqlClient
Imports SEERCommon.CommonClass
Imports System.Windows.Forms
Imports SEERCommon
#End Region

Partial Module VBelts_Cal


#Region "Declaration of variables"

#End Region
    'DIN PulleyParameters
    Private Function DIN_PulleyParameters(ByVal pStandardChoosen As Short, ByVal pSectionID As Short, ByVal pRatio As Double, _
                                          ByVal pGrooveProfile As Short, ByVal cOutSideDia_P1 As Double, ByVal cOutSideDia_P2 As Double)
        ' The results are left in module-level fields, and this function never assigns a return
        ' value. query3 is built from out_stdBeltPitchLength as it stands on entry. Nothing here
        ' assigns that field, so every Tempstr2 filter uses the pitch length set by an earlier
        ' step.
        Dim query3 As String = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19").Convert_LocalisedDecimalNumToDecimalNum(out_stdBeltPitchLength)
        ' Only groove profiles 1 and 2 are handled. Any other value sets nothing at all, not even
        ' SpeedRange.
        If pGrooveProfile = 1 Then
            ' Profile 1 covers sections 0 to 6. Any other pSectionID sets no tables or limits, and
            ' the speed-band Select below has no matching case either.
            Select Case pSectionID
                ' Each section case fills the same set of fields, with a section suffix on every
                ' table and column name. Here the suffix is 5, which gives [P5], [5_cor],
                ' VBelts_PowerRating_5 and VBelts_PowerIncrement_5.
                Case 0
                    ' str1 reads only this section's column from the shared
                    ' VBelts_PowerRatingDiameters table. str2 and str3 read every row and column
                    ' of the section's own rating and increment tables.
                    str1 = "select [P5] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_5"
                    str3 = "select *from VBelts_PowerIncrement_5"

                    ' Every section shares one length table. Tempstr2 picks the section's own
                    ' correction column ([5_cor]) from the row whose [P5] equals the pitch length.
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    ' The filter is built by plain string concatenation. If query3 comes back as
                    ' 1250, the text becomes select [5_cor] from VBelts_BeltLenghts where [P5]
                    ' =1250, so only a row whose [P5] equals that number is picked.
                    Tempstr2 = "select [5_cor] from VBelts_BeltLenghts where [P5] =" & query3
                    ' tblName1 and tblName2 repeat the table names that str2 and str3 query.
                    ' Renaming a table in one pair without the other leaves the names and the
                    ' queries pointing at different tables.
                    tblName1 = "VBelts_PowerRating_5"
                    tblName2 = "VBelts_PowerIncrement_5"
                    ' tblName3 is the same table for every section and profile. Only the column
                    ' names in Tempstr2 change.
                    tblName3 = "VBelts_BeltLenghts"
                    ' For section 0, the power-rating diameter range set next (20 to 50) lies
                    ' inside this pitch diameter range of 20 to 80.
                    Start_PitchDia = 20
                    End_PitchDia = 80
                    Start_PowerPitchDia = 20
                    End_PowerPitchDia = 50
                    ' PowerDia_Limit is 8 for profile 1 sections 0 and 1, 10 for sections 2 and 3,
                    ' and 9 for sections 4 to 6. Every profile 2 section uses 10.
                    PowerDia_Limit = 8

                    ' B_density is 1275 in every case of both profiles.
                    BL_max = 500
                    ' B_CsArea grows with section size. It is 18.16 for sections 0 and 1, then
                    ' 56.68, 278.01, 476.6 (sections 4 and 5) and 681.4 for section 6.
                    B_CsArea = 18.16
                    B_density = 1275
                    ' A_var, B_var and C_var are set as a group. Every case that shares a B_CsArea
                    ' value, in either profile, also shares all three of these, so editing one
                    ' case breaks that pairing unless the matching case is edited too.
                    A_var = 0.132
                    B_var = 2.1
                    C_var = 0.000035
                    ' Max_SpeedLimit by section in profile 1 is 5000, 5000, 5000, 2500, 1600, 1600
                    ' and 1100. Profile 2 gives 5000, 5000, 3500 and 2500.
                    Max_SpeedLimit = 5000

                    ' The threshold is inclusive. An outside diameter of exactly 50 takes 32°, and
                    ' 50.1 takes 36°. The same check is repeated for each of the three pulleys.
                    If Val(out_OutsideDiameter_P1) <= 50 Then
                        ' The angles depend on the module-level out_OutsideDiameter_P1 to P3
                        ' fields as they stand on entry, so those fields have to be set before
                        ' this function runs.
                        out_GrooveAngle_P1 = 32
                    Else
                        out_GrooveAngle_P1 = 36
                    End If

                    ' Val reads leading digits and a period decimal point, whatever the regional
                    ' settings. Text such as 80mm reads as 80, and text that doesn't start with a
                    ' number reads as 0, which takes the smaller angle.
                    If Val(out_OutsideDiameter_P2) <= 50 Then
                        out_GrooveAngle_P2 = 32
                    Else
                        out_GrooveAngle_P2 = 36
                    End If

                    ' P3 follows the same threshold as P1 and P2. All three out_GrooveAngle fields
                    ' are overwritten in every section case.
                    If Val(out_OutsideDiameter_P3) <= 50 Then
                        out_GrooveAngle_P3 = 32
                    Else
                        out_GrooveAngle_P3 = 36
                    End If

                ' Same power range, PowerDia_Limit and belt constants as Case 0. Only the pitch
                ' diameter range and the groove threshold (63 instead of 50) differ.
                Case 1
                    str1 = "select [P6] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_6"
                    str3 = "select *from VBelts_PowerIncrement_6"


                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [6_cor] from VBelts_BeltLenghts where [P6] =" & query3
                    tblName1 = "VBelts_PowerRating_6"
                    tblName2 = "VBelts_PowerIncrement_6"
                    tblName3 = "VBelts_BeltLenghts"
                    ' Here Start_PitchDia (28) is above Start_PowerPitchDia (20). Unlike section
                    ' 0, the power range starts below the pitch range.
                    Start_PitchDia = 28
                    End_PitchDia = 125
                    Start_PowerPitchDia = 20
                    End_PowerPitchDia = 50
                    PowerDia_Limit = 8
                    ' BL_max rises with section across profile 1: 500, 500, 1420, 10700, 15200,
                    ' 15200 and 16800 for sections 0 to 6.
                    BL_max = 500
                    B_CsArea = 18.16
                    B_density = 1275
                    A_var = 0.132
                    B_var = 2.1
                    C_var = 0.000035
                    Max_SpeedLimit = 5000

                    ' With the 63 threshold, a diameter of 63 gives 32° and 63.5 gives 36°.
                    If Val(out_OutsideDiameter_P1) <= 63 Then
                        out_GrooveAngle_P1 = 32
                    Else
                        out_GrooveAngle_P1 = 36
                    End If

                    If Val(out_OutsideDiameter_P2) <= 63 Then
                        out_GrooveAngle_P2 = 32
                    Else
                        out_GrooveAngle_P2 = 36
                    End If

                    If Val(out_OutsideDiameter_P3) <= 63 Then
                        out_GrooveAngle_P3 = 32
                    Else
                        out_GrooveAngle_P3 = 36
                    End If

                ' Section 2 moves the power-rating diameter range up to 63 to 140 and
                ' PowerDia_Limit up to 10. These are the same values profile 2 section 0 uses.
                Case 2
                    str1 = "select [P8] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_8"
                    str3 = "select *from VBelts_PowerIncrement_8"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [8_cor] from VBelts_BeltLenghts where [P8] =" & query3
                    tblName1 = "VBelts_PowerRating_8"
                    tblName2 = "VBelts_PowerIncrement_8"
                    tblName3 = "VBelts_BeltLenghts"
                    ' Pitch diameters run from 40 to 200 here, far below the 500 upper end of
                    ' profile 2 section 0, even though the belt constants are shared.
                    Start_PitchDia = 40
                    End_PitchDia = 200
                    Start_PowerPitchDia = 63
                    End_PowerPitchDia = 140
                    PowerDia_Limit = 10

                    ' Case 2 uses the same B_CsArea, A_var, B_var and C_var as profile 2 section
                    ' 0. BL_max is 1420 here, while profile 2 section 0 allows 3550.
                    BL_max = 1420
                    B_CsArea = 56.68
                    B_density = 1275
                    A_var = 0.92
                    B_var = 33
                    C_var = 0.00015
                    Max_SpeedLimit = 5000

                    ' A diameter of exactly 75 still takes 32°. Anything above, such as 75.5,
                    ' takes 36°.
                    If Val(out_OutsideDiameter_P1) <= 75 Then
                        out_GrooveAngle_P1 = 32
                    Else
                        out_GrooveAngle_P1 = 36
                    End If

                    If Val(out_OutsideDiameter_P2) <= 75 Then
                        out_GrooveAngle_P2 = 32
                    Else
                        out_GrooveAngle_P2 = 36
                    End If

                    If Val(out_OutsideDiameter_P3) <= 75 Then
                        out_GrooveAngle_P3 = 32
                    Else
                        out_GrooveAngle_P3 = 36
                    End If

                ' Section 3 is the first in profile 1 whose End_PitchDia is 2000. Sections 4 to 6
                ' keep that upper end and only raise the lower one.
                Case 3
                    str1 = "select [P20] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_20"
                    str3 = "select *from VBelts_PowerIncrement_20"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [20_cor] from VBelts_BeltLenghts where [P20] =" & query3
                    tblName1 = "VBelts_PowerRating_20"
                    tblName2 = "VBelts_PowerIncrement_20"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 160
                    End_PitchDia = 2000
                    ' The power-rating range 224 to 560 sits inside the pitch range 160 to 2000.
                    ' Profile 2 section 3 uses the same power range.
                    Start_PowerPitchDia = 224
                    End_PowerPitchDia = 560
                    PowerDia_Limit = 10

                    ' BL_max jumps from 1420 for section 2 to 10700 here.
                    BL_max = 10700
                    B_CsArea = 278.01
                    B_density = 1275
                    A_var = 5.26
                    B_var = 598
                    C_var = 0.00029
                    ' Max_SpeedLimit drops from 5000 for sections 0 to 2 to 2500 here, and falls
                    ' further for the larger sections.
                    Max_SpeedLimit = 2500

                    ' From section 3 the groove angles switch to 34°/38°, where sections 0 to 2
                    ' use 32°/36°.
                    If Val(out_OutsideDiameter_P1) <= 250 Then
                        ' With the 250 threshold, 250 gives 34° and 251 gives 38°.
                        out_GrooveAngle_P1 = 34
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 250 Then
                        out_GrooveAngle_P2 = 34
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 250 Then
                        out_GrooveAngle_P3 = 34
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

                ' Section 4 is the first case with PowerDia_Limit 9 and Max_SpeedLimit 1600.
                Case 4
                    str1 = "select [P25] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_25"
                    str3 = "select *from VBelts_PowerIncrement_25"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [25_cor] from VBelts_BeltLenghts where [P25] =" & query3
                    tblName1 = "VBelts_PowerRating_25"
                    tblName2 = "VBelts_PowerIncrement_25"
                    tblName3 = "VBelts_BeltLenghts"
                    ' Sections 4 and 5 share every limit and constant except Start_PitchDia (250
                    ' vs 355), the groove threshold (355 vs 500) and the smaller angle (34° vs
                    ' 36°).
                    Start_PitchDia = 250
                    End_PitchDia = 2000
                    Start_PowerPitchDia = 355
                    End_PowerPitchDia = 600
                    PowerDia_Limit = 9

                    BL_max = 15200
                    B_CsArea = 476.6
                    B_density = 1275
                    A_var = 4.29
                    B_var = 690
                    C_var = 0.000648
                    Max_SpeedLimit = 1600

                    ' A diameter of 355 gives 34°, and 360 gives 38°.
                    If Val(out_OutsideDiameter_P1) <= 355 Then
                        out_GrooveAngle_P1 = 34
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 355 Then
                        out_GrooveAngle_P2 = 34
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 355 Then
                        out_GrooveAngle_P3 = 34
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

                ' Here Start_PitchDia and Start_PowerPitchDia are both 355, so the pitch range and
                ' the power range share their lower end.
                Case 5
                    str1 = "select [P32] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_32"
                    str3 = "select *from VBelts_PowerIncrement_32"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [32_cor] from VBelts_BeltLenghts where [P32] =" & query3
                    tblName1 = "VBelts_PowerRating_32"
                    tblName2 = "VBelts_PowerIncrement_32"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 355
                    End_PitchDia = 2000
                    Start_PowerPitchDia = 355
                    End_PowerPitchDia = 600
                    PowerDia_Limit = 9

                    BL_max = 15200
                    B_CsArea = 476.6
                    B_density = 1275
                    A_var = 4.29
                    B_var = 690
                    C_var = 0.000648
                    Max_SpeedLimit = 1600

                    ' Sections 5 and 6 use 36° up to the threshold and 38° above it.
                    If Val(out_OutsideDiameter_P1) <= 500 Then
                        ' A diameter of 500 gives 36°, and 501 gives 38°.
                        out_GrooveAngle_P1 = 36
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 500 Then
                        out_GrooveAngle_P2 = 36
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 500 Then
                        out_GrooveAngle_P3 = 36
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

                ' Section 6 has the largest BL_max (16800) and B_CsArea (681.4), and the lowest
                ' Max_SpeedLimit (1100), of any case in either profile.
                Case 6
                    str1 = "select [P40] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_40"
                    str3 = "select *from VBelts_PowerIncrement_40"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [40_cor] from VBelts_BeltLenghts where [P40] =" & query3
                    tblName1 = "VBelts_PowerRating_40"
                    tblName2 = "VBelts_PowerIncrement_40"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 500
                    End_PitchDia = 2000
                    ' The pitch range 500 to 2000 and the power range 500 to 900 again share their
                    ' lower end, as in section 5.
                    Start_PowerPitchDia = 500
                    End_PowerPitchDia = 900
                    PowerDia_Limit = 9

                    BL_max = 16800
                    B_CsArea = 681.4
                    B_density = 1275
                    A_var = 6.22
                    B_var = 1294
                    C_var = 0.000959
                    Max_SpeedLimit = 1100

                    ' A diameter of 630 gives 36°, and 631 gives 38°.
                    If Val(out_OutsideDiameter_P1) <= 630 Then
                        out_GrooveAngle_P1 = 36
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 630 Then
                        out_GrooveAngle_P2 = 36
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 630 Then
                        out_GrooveAngle_P3 = 36
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

            End Select

            ' Profile 1 uses two sets of speed bands. Sections 0 and 1 use one, and sections 2 to
            ' 6 use the other. The two sets differ only at the edges of bands 1/2 and 8/9.
            Select Case pSectionID
                Case 0, 1
                    ' Both bounds of each band are inclusive. For example, ratio 1.02 gives band 1
                    ' here but band 2 for sections 2 to 6. Ratio 1.51 gives band 9 here but band 8
                    ' there.
                    If pRatio >= 1 And pRatio <= 1.02 Then
                        ' The first matching branch wins. A ratio that falls between two bands,
                        ' such as 1.025, or a ratio below 1 matches no branch, and SpeedRange
                        ' keeps whatever value it held before the call.
                        SpeedRange = 1
                    ElseIf pRatio >= 1.03 And pRatio <= 1.04 Then
                        SpeedRange = 2
                    ElseIf pRatio >= 1.05 And pRatio <= 1.08 Then
                        SpeedRange = 3
                    ElseIf pRatio >= 1.09 And pRatio <= 1.12 Then
                        SpeedRange = 4
                    ElseIf pRatio >= 1.13 And pRatio <= 1.18 Then
                        SpeedRange = 5
                    ElseIf pRatio >= 1.19 And pRatio <= 1.24 Then
                        SpeedRange = 6
                    ElseIf pRatio >= 1.25 And pRatio <= 1.34 Then
                        SpeedRange = 7
                    ElseIf pRatio >= 1.35 And pRatio <= 1.5 Then
                        SpeedRange = 8
                    ElseIf pRatio >= 1.51 And pRatio <= 1.99 Then
                        ' Band 9 ends at 1.99 inclusive and band 10 starts at 2, so a ratio of
                        ' 1.995 matches neither and sets nothing.
                        SpeedRange = 9
                    ElseIf pRatio >= 2 Then
                        ' Band 10 has no upper bound, so a ratio of 5 or 50 both give 10.
                        SpeedRange = 10
                    End If
                    ' Ends the profile 1 path once SpeedRange is set.
                    Exit Function

                Case 2, 3, 4, 5, 6
                    ' Band 1 is narrower here (up to 1.01) and band 8 wider (up to 1.51) than for
                    ' sections 0 and 1.
                    If pRatio >= 1 And pRatio <= 1.01 Then
                        ' Here 1.015 lies between band 1 (up to 1.01) and band 2 (from 1.02), so
                        ' it leaves SpeedRange unchanged.
                        SpeedRange = 1
                    ElseIf pRatio >= 1.02 And pRatio <= 1.04 Then
                        SpeedRange = 2
                    ElseIf pRatio >= 1.05 And pRatio <= 1.08 Then
                        SpeedRange = 3
                    ElseIf pRatio >= 1.09 And pRatio <= 1.12 Then
                        SpeedRange = 4
                    ElseIf pRatio >= 1.13 And pRatio <= 1.18 Then
                        SpeedRange = 5
                    ElseIf pRatio >= 1.19 And pRatio <= 1.24 Then
                        SpeedRange = 6
                    ElseIf pRatio >= 1.25 And pRatio <= 1.34 Then
                        SpeedRange = 7
                    ElseIf pRatio >= 1.35 And pRatio <= 1.51 Then
                        SpeedRange = 8
                    ElseIf pRatio >= 1.52 And pRatio <= 1.99 Then
                        ' A ratio of 1.515 falls between band 8 (up to 1.51) and band 9 (from
                        ' 1.52) and sets no band.
                        SpeedRange = 9
                    ElseIf pRatio >= 2 Then
                        SpeedRange = 10
                    End If
                    Exit Function

            End Select

        ElseIf pGrooveProfile = 2 Then
            ' Profile 2 offers only sections 0 to 3. Any other pSectionID leaves tables and limits
            ' unchanged, but SpeedRange is still set below because that step sits outside this
            ' Select.
            Select Case pSectionID
                ' Profile 2 section cases use the suffixes 10, 13, 17 and 22 in their table and
                ' column names, following the same pattern as profile 1.
                Case 0
                    str1 = "select [P10] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_10"
                    str3 = "select *from VBelts_PowerIncrement_10"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    ' Profile 2 reads its own columns ([10_cor], [P10]) from the same
                    ' VBelts_BeltLenghts table that profile 1 uses.
                    Tempstr2 = "select [10_cor] from VBelts_BeltLenghts where [P10] =" & query3
                    tblName1 = "VBelts_PowerRating_10"
                    tblName2 = "VBelts_PowerIncrement_10"
                    tblName3 = "VBelts_BeltLenghts"
                    ' The pitch range 50 to 500 contains the power-rating range 63 to 140.
                    Start_PitchDia = 50
                    End_PitchDia = 500
                    Start_PowerPitchDia = 63
                    End_PowerPitchDia = 140
                    PowerDia_Limit = 10

                    ' Apart from BL_max (3550 here), PitchDia range and groove angles, the limits
                    ' and belt constants match profile 1 section 2.
                    BL_max = 3550
                    B_CsArea = 56.68
                    B_density = 1275
                    A_var = 0.92
                    B_var = 33
                    C_var = 0.00015
                    Max_SpeedLimit = 5000

                    ' Profile 2 uses 34°/38° for every section. Only the diameter threshold
                    ' changes: 80, 118, 190 and 315 for sections 0 to 3.
                    If Val(out_OutsideDiameter_P1) <= 80 Then
                        ' A diameter of 80 gives 34°, and 80.5 gives 38°.
                        out_GrooveAngle_P1 = 34
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 80 Then
                        out_GrooveAngle_P2 = 34
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 80 Then
                        out_GrooveAngle_P3 = 34
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

                ' Section 1 sits between sections 0 and 2 in every limit and constant, for example
                ' B_CsArea 93.55, BL_max 4500 and the pitch range 71 to 800.
                Case 1
                    str1 = "select [P13] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_13"
                    str3 = "select *from VBelts_PowerIncrement_13"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [13_cor] from VBelts_BeltLenghts where [P13] =" & query3
                    tblName1 = "VBelts_PowerRating_13"
                    tblName2 = "VBelts_PowerIncrement_13"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 71
                    End_PitchDia = 800
                    Start_PowerPitchDia = 90
                    End_PowerPitchDia = 200
                    PowerDia_Limit = 10

                    BL_max = 4500
                    B_CsArea = 93.55
                    B_density = 1275
                    A_var = 1.33
                    B_var = 56
                    C_var = 0.00037
                    Max_SpeedLimit = 5000

                    ' A diameter of 118 gives 34°, and 119 gives 38°.
                    If Val(out_OutsideDiameter_P1) <= 118 Then
                        out_GrooveAngle_P1 = 34
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 118 Then
                        out_GrooveAngle_P2 = 34
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 118 Then
                        out_GrooveAngle_P3 = 34
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

                ' Section 2 is the only case in either profile with a Max_SpeedLimit of 3500.
                Case 2
                    str1 = "select [P17] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_17"
                    str3 = "select *from VBelts_PowerIncrement_17"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [17_cor] from VBelts_BeltLenghts where [P17] =" & query3
                    tblName1 = "VBelts_PowerRating_17"
                    tblName2 = "VBelts_PowerIncrement_17"
                    tblName3 = "VBelts_BeltLenghts"
                    ' Start_PitchDia 112 is below Start_PowerPitchDia 140. The pitch range ends at
                    ' 800 and the power range at 315.
                    Start_PitchDia = 112
                    End_PitchDia = 800
                    Start_PowerPitchDia = 140
                    End_PowerPitchDia = 315
                    PowerDia_Limit = 10

                    BL_max = 8000
                    B_CsArea = 166.6
                    B_density = 1275
                    A_var = 2.65
                    B_var = 191
                    C_var = 0.00027
                    Max_SpeedLimit = 3500

                    ' A diameter of 190 gives 34°, and 191 gives 38°.
                    If Val(out_OutsideDiameter_P1) <= 190 Then
                        out_GrooveAngle_P1 = 34
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 190 Then
                        out_GrooveAngle_P2 = 34
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 190 Then
                        out_GrooveAngle_P3 = 34
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

                ' Section 3 reuses profile 1 section 3's power-rating range and Max_SpeedLimit of
                ' 2500 but reads its own _22 tables.
                Case 3
                    str1 = "select [P22] from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_22"
                    str3 = "select *from VBelts_PowerIncrement_22"

                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select [22_cor] from VBelts_BeltLenghts where [P22] =" & query3
                    tblName1 = "VBelts_PowerRating_22"
                    tblName2 = "VBelts_PowerIncrement_22"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 180
                    End_PitchDia = 2000
                    Start_PowerPitchDia = 224
                    End_PowerPitchDia = 560
                    PowerDia_Limit = 10

                    ' Same constants and power range as profile 1 section 3, but BL_max is 12500
                    ' instead of 10700 and Start_PitchDia is 180 instead of 160.
                    BL_max = 12500
                    B_CsArea = 278.01
                    B_density = 1275
                    A_var = 5.26
                    B_var = 598
                    C_var = 0.00029
                    Max_SpeedLimit = 2500

                    ' A diameter of 315 gives 34°, and 316 gives 38°.
                    If Val(out_OutsideDiameter_P1) <= 315 Then
                        out_GrooveAngle_P1 = 34
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 315 Then
                        out_GrooveAngle_P2 = 34
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 315 Then
                        out_GrooveAngle_P3 = 34
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

            End Select

            ' Profile 2 uses a single set of speed bands for all sections, and its bands are wider
            ' than profile 1's. For example, ratio 2.5 falls in 1.95–3.39 and gives band 9, and
            ' ratio 2 also gives band 9 here, where profile 1 would give band 10.
            If pRatio >= 1 And pRatio <= 1.01 Then
                ' Gaps work as in profile 1. Ratios such as 1.015 or 1.055 fall between bands, and
                ' any ratio below 1 matches nothing, leaving SpeedRange unchanged.
                SpeedRange = 1
            ElseIf pRatio >= 1.02 And pRatio <= 1.05 Then
                SpeedRange = 2
            ElseIf pRatio >= 1.06 And pRatio <= 1.11 Then
                SpeedRange = 3
            ElseIf pRatio >= 1.12 And pRatio <= 1.18 Then
                SpeedRange = 4
            ElseIf pRatio >= 1.19 And pRatio <= 1.26 Then
                SpeedRange = 5
            ElseIf pRatio >= 1.27 And pRatio <= 1.38 Then
                SpeedRange = 6
            ElseIf pRatio >= 1.39 And pRatio <= 1.57 Then
                SpeedRange = 7
            ElseIf pRatio >= 1.58 And pRatio <= 1.94 Then
                SpeedRange = 8
            ElseIf pRatio >= 1.95 And pRatio <= 3.39 Then
                ' A ratio of exactly 3.39 passes both this test and the next. The first match
                ' wins, so 3.39 gives band 9 and 3.4 gives band 10.
                SpeedRange = 9
            ElseIf pRatio >= 3.39 Then
                SpeedRange = 10
            End If
            ' This is the last statement of the profile 2 branch, so leaving here or falling
            ' through to End Function sets the same fields.
            Exit Function
        End If


    End Function
End Module
