Partial Module VBelts_Cal
    'Module level variables.

    'subroutine to select the values of different groove profiles
    Private Function ISO_PulleyParameters(ByVal pStandardChoosen As Short, ByVal pSectionID As Short, ByVal pRatio As Double, ByVal pGrooveProfile As Short, ByVal cOutSideDia_P1 As Double, ByVal cOutSideDia_P2 As Double)

        ' converting the local regional number format to the plain decimal format
        Dim pSEERSE As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        ' The section's query strings, table names, diameter ranges, limits, belt constants,
        ' groove angles and speed band are all written to module-level fields. The length text is
        ' built once here from out_stdBeltPitchLength, which Criteria_2 sets through getStdCBL. If
        ' that value has not been set yet, Tempstr2 carries whatever length the field held before.
        Dim new_stdBeltPitchLength As String
        ' CStr formats with the current culture, so in a locale with a comma decimal separator the
        ' length would not form a single numeric literal in the SQL where clause. The converted
        ' text is what every Tempstr2 query appends.
        new_stdBeltPitchLength = pSEERSE.Convert_LocalisedDecimalNumToDecimalNum(CStr(out_stdBeltPitchLength))

        'select the current groove and set the current values for groove profile.
        If pGrooveProfile = 1 Then
            ' Profile 1 covers section IDs 0 to 6, in the order Y, Z, A, B, C, D, E. Any other ID,
            ' or a profile other than 1 or 2, leaves every field from the previous call untouched.
            Select Case pSectionID
                ' Every section case assigns the same group of fields in the same order: three
                ' query strings, two length queries, three table names, two diameter ranges,
                ' PowerDia_Limit, BL_max, five belt constants, the speed limit and three groove
                ' angles. A new case that skips any of them leaves that field holding the previous
                ' section's value.
                Case 0
                    ' When a section is added or changed, str2 and tblName1 must name the same
                    ' table, as must str3 and tblName2. The length queries always use
                    ' VBelts_BeltLenghts.
                    str1 = "select Y from VBelts_PowerRatingDiameters"
                    ' str2 and str3 read the whole power-rating and power-increment tables for the
                    ' section, with no where clause, unlike Tempstr2.
                    str2 = "select * from VBelts_PowerRating_Y"
                    str3 = "select * from VBelts_PowerIncrement_Y"
                    ' Tempstr1 reads the shared length table unfiltered and is the same text in
                    ' every case. Only Tempstr2 depends on both the section and the standard
                    ' length.
                    Tempstr1 = "select * from VBelts_BeltLenghts"
                    ' The section letter picks both the length column and its _cor column in the
                    ' shared VBelts_BeltLenghts table. The where clause matches only a row whose
                    ' length equals the converted text.
                    Tempstr2 = "select Y_cor from VBelts_BeltLenghts where Y =" & new_stdBeltPitchLength
                    ' tblName3 names the same shared length table for every section of both
                    ' profiles, matching Tempstr1.
                    tblName1 = "VBelts_PowerRating_Y"
                    tblName2 = "VBelts_PowerIncrement_Y"
                    tblName3 = "VBelts_BeltLenghts"
                    ' The power-rating diameter range starts where the pitch-diameter range starts
                    ' but ends lower. Here it runs from 20 to 50, within 20 to 125.
                    Start_PitchDia = 20
                    ' End_PitchDia is the top of the section's pitch-diameter range. The ranges of
                    ' neighbouring sections overlap: C runs 200 to 2000 and D runs 355 to 2000, so
                    ' a diameter of 400 lies in both, and the section is chosen only by
                    ' pSectionID.
                    End_PitchDia = 125
                    Start_PowerPitchDia = 20
                    End_PowerPitchDia = 50
                    ' PowerDia_Limit is 8 for Y, A and B, 5 for Z and 9 for C, D and E. Unlike the
                    ' diameter ranges, it does not rise steadily with section size.
                    PowerDia_Limit = 8
                    ' BL_max is the same module-level field that Criteria_2 fills from
                    ' GetMaxBeltLength and then tests against the belt pitch length. After this
                    ' call it holds the fixed per-section maximum, 500 for Y, whatever
                    ' GetMaxBeltLength had returned earlier.
                    BL_max = 500
                    ' B_CsArea rises with every larger section: from 18.16 for Y to 681.4 for E
                    ' under profile 1, and from 56.68 for SPZ to 278.01 for SPC under profile 2.
                    B_CsArea = 18.16
                    ' B_density is 1275 for every section of both profiles. Only the cross-section
                    ' area and the A_var, B_var and C_var values vary between sections.
                    B_density = 1275
                    ' Under profile 1, A_var, B_var and C_var each rise from Y to E. For example,
                    ' A_var goes 0.132, 0.32, 0.61, 1.08, 2.01, 4.29 and 6.22.
                    A_var = 0.132
                    B_var = 2.1
                    C_var = 0.000035
                    ' Max_SpeedLimit falls as the sections grow: 5000 for Y, Z and A, then 4500,
                    ' 2800, 1600 and 1100 for B to E.
                    Max_SpeedLimit = 5000

                    ' The threshold is inclusive, so an outside diameter of exactly 60 takes 32
                    ' and 60.5 takes 36.
                    If Val(out_OutsideDiameter_P1) <= 60 Then
                        ' Each pulley is tested against its own outside diameter, so one call can
                        ' give mixed angles. With P1 at 55, P2 at 90 and P3 at 60, the angles come
                        ' out 32, 36 and 32.
                        out_GrooveAngle_P1 = 32
                    Else
                        out_GrooveAngle_P1 = 36
                    End If

                    If Val(out_OutsideDiameter_P2) <= 60 Then
                        out_GrooveAngle_P2 = 32
                    Else
                        out_GrooveAngle_P2 = 36
                    End If

                    If Val(out_OutsideDiameter_P3) <= 60 Then
                        out_GrooveAngle_P3 = 32
                    Else
                        out_GrooveAngle_P3 = 36
                    End If

                Case 1
                    str1 = "select Z from VBelts_PowerRatingDiameters"
                    str2 = "select * from VBelts_PowerRating_Z"
                    str3 = "select * from VBelts_PowerIncrement_Z"
                    Tempstr1 = "select * from VBelts_BeltLenghts"
                    ' If out_stdBeltPitchLength is 1000 and the conversion leaves "1000" as it is,
                    ' Tempstr2 becomes select Z_cor from VBelts_BeltLenghts where Z =1000. That
                    ' matches only the row whose Z column equals 1000.
                    Tempstr2 = "select Z_cor from VBelts_BeltLenghts where Z =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_Z"
                    tblName2 = "VBelts_PowerIncrement_Z"
                    tblName3 = "VBelts_BeltLenghts"
                    ' The Y range of 20 to 125 and the Z range of 50 to 630 overlap from 50 to
                    ' 125. A diameter in that span fits either section, and only pSectionID
                    ' decides which one is used.
                    Start_PitchDia = 50
                    End_PitchDia = 630
                    Start_PowerPitchDia = 50
                    End_PowerPitchDia = 90
                    PowerDia_Limit = 5
                    ' Under profile 1, BL_max rises with every section: 500, 1420, 2700, 6070,
                    ' 10700, 15200 and 16800 for Y to E.
                    BL_max = 1420
                    B_CsArea = 46.89
                    B_density = 1275
                    A_var = 0.32
                    B_var = 9
                    C_var = 0.000045
                    Max_SpeedLimit = 5000

                    ' Z uses 34 and 38 with an 80 threshold. A to C keep 34 and 38 with thresholds
                    ' 118, 190 and 315, while D and E switch to 36 and 38.
                    If Val(out_OutsideDiameter_P1) <= 80 Then
                        ' A Z pulley with an outside diameter of 80 gets 34, and one of 81 gets
                        ' 38. This is the same threshold SPZ uses under profile 2.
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

                ' Section A shares its groove threshold of 118 with SPA under profile 2. For the
                ' speed band it uses the table shared with sections 3 to 6, not the one for Y and
                ' Z.
                Case 2
                    str1 = "select A from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_A"
                    str3 = "select *from VBelts_PowerIncrement_A"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    ' The column names follow the section letter exactly, so for A this selects
                    ' A_cor where A equals the length. Any new section needs both a plain column
                    ' and a matching _cor column in the shared length table.
                    Tempstr2 = "select A_cor from VBelts_BeltLenghts where A =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_A"
                    tblName2 = "VBelts_PowerIncrement_A"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 75
                    End_PitchDia = 800
                    Start_PowerPitchDia = 75
                    End_PowerPitchDia = 125
                    PowerDia_Limit = 8
                    BL_max = 2700
                    B_CsArea = 80.7
                    B_density = 1275
                    A_var = 0.61
                    B_var = 26.68
                    C_var = 0.000104
                    Max_SpeedLimit = 5000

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

                ' B is the first profile-1 section whose Max_SpeedLimit drops below 5000. Its
                ' groove threshold of 190 is shared with SPB.
                Case 3
                    str1 = "select B from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_B"
                    str3 = "select *from VBelts_PowerIncrement_B"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select B_cor from VBelts_BeltLenghts where B =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_B"
                    tblName2 = "VBelts_PowerIncrement_B"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 125
                    End_PitchDia = 1120
                    Start_PowerPitchDia = 125
                    End_PowerPitchDia = 200
                    PowerDia_Limit = 8
                    BL_max = 6070
                    B_CsArea = 143
                    B_density = 1275
                    A_var = 1.08
                    B_var = 69.8
                    C_var = 0.000178
                    Max_SpeedLimit = 4500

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

                ' C shares its groove threshold of 315 with SPC, and its pitch range of 200 to
                ' 2000 ends where the ranges of D and SPC end.
                Case 4
                    str1 = "select C from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_C"
                    str3 = "select *from VBelts_PowerIncrement_C"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select C_cor from VBelts_BeltLenghts where C =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_C"
                    tblName2 = "VBelts_PowerIncrement_C"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 200
                    End_PitchDia = 2000
                    Start_PowerPitchDia = 200
                    End_PowerPitchDia = 400
                    PowerDia_Limit = 9
                    BL_max = 10700
                    B_CsArea = 236.7
                    B_density = 1275
                    A_var = 2.01
                    B_var = 194.8
                    C_var = 0.000318
                    Max_SpeedLimit = 2800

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

                ' D and E change the lower angle from 34 to 36 and keep 38 above the threshold. A
                ' D pulley of 475 gets 36, and one of 476 gets 38.
                Case 5
                    str1 = "select D from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_D"
                    str3 = "select *from VBelts_PowerIncrement_D"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select D_cor from VBelts_BeltLenghts where D =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_D"
                    tblName2 = "VBelts_PowerIncrement_D"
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

                    If Val(out_OutsideDiameter_P1) <= 475 Then
                        out_GrooveAngle_P1 = 36
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 475 Then
                        out_GrooveAngle_P2 = 36
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 475 Then
                        out_GrooveAngle_P3 = 36
                    Else
                        out_GrooveAngle_P3 = 38
                    End If

                ' E has the largest BL_max, 16800, and the lowest Max_SpeedLimit, 1100, of any
                ' section in either profile.
                Case 6
                    str1 = "select E from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_E"
                    str3 = "select *from VBelts_PowerIncrement_E"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select E_cor from VBelts_BeltLenghts where E =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_E"
                    tblName2 = "VBelts_PowerIncrement_E"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 500
                    End_PitchDia = 2500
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

                    ' The test includes its limit, so an E pulley with an outside diameter of
                    ' exactly 600 gets 36.
                    If Val(out_OutsideDiameter_P1) <= 600 Then
                        out_GrooveAngle_P1 = 36
                    Else
                        out_GrooveAngle_P1 = 38
                    End If

                    If Val(out_OutsideDiameter_P2) <= 600 Then
                        out_GrooveAngle_P2 = 36
                    Else
                        out_GrooveAngle_P2 = 38
                    End If

                    If Val(out_OutsideDiameter_P3) <= 600 Then
                        out_GrooveAngle_P3 = 36
                    Else
                        out_GrooveAngle_P3 = 38
                    End If
            End Select
            ' Sections 0 and 1 use band edges that differ from sections 2 to 6 at the first and
            ' eighth bands. A ratio of 1.02 is band 1 here but band 2 for sections 2 to 6, and
            ' 1.51 is band 9 here but band 8 there.
            Select Case pSectionID
                Case 0, 1
                    ' Bands are tested in order from the lowest, and no band starts below 1, so a
                    ' ratio under 1 leaves SpeedRange unchanged.
                    If pRatio >= 1 And pRatio <= 1.02 Then
                        ' The lower edge of 1 is inclusive, so a ratio of exactly 1.00 gives band
                        ' 1.
                        SpeedRange = 1
                    ElseIf pRatio >= 1.03 And pRatio <= 1.04 Then
                        ' The band edges have two decimals, so a ratio between two bands, such as
                        ' 1.025 or 1.505, matches no band, and SpeedRange keeps its previous
                        ' value.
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
                        SpeedRange = 9
                    ElseIf pRatio >= 2 Then
                        ' The last band has no upper edge, so any ratio of 2 or more, for example
                        ' 6, gives band 10.
                        SpeedRange = 10
                    End If

                ' These sections share bands 3 to 7 and band 10 with sections 0 and 1. Only the
                ' edges of bands 1, 2, 8 and 9 move.
                Case 2, 3, 4, 5, 6
                    If pRatio >= 1 And pRatio <= 1.01 Then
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
                        ' Here band 8 ends at 1.51 inclusive, so a ratio of 1.51 gives 8 and 1.52
                        ' gives 9.
                        SpeedRange = 8
                    ElseIf pRatio >= 1.52 And pRatio <= 1.99 Then
                        SpeedRange = 9
                    ElseIf pRatio >= 2 Then
                        SpeedRange = 10
                    End If
            End Select
        ElseIf pGrooveProfile = 2 Then '-----------Proflie of SPX belts---------------

            ' Profile 2 covers section IDs 0 to 3 (SPZ, SPA, SPB, SPC). IDs 4 and up set no
            ' section data, though the speed band below is still computed.
            Select Case pSectionID
                ' The SPZ pitch range of 63 to 630 ends where Z's range ends, and SPZ uses the
                ' same groove threshold of 80.
                Case 0
                    str1 = "select SPZ from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_SPZ"
                    str3 = "select *from VBelts_PowerIncrement_SPZ"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select SPZ_cor from VBelts_BeltLenghts where SPZ =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_SPZ"
                    tblName2 = "VBelts_PowerIncrement_SPZ"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 63
                    End_PitchDia = 630
                    Start_PowerPitchDia = 63
                    End_PowerPitchDia = 140
                    ' PowerDia_Limit is 10 for every section of profile 2, against 5 to 9 under
                    ' profile 1.
                    PowerDia_Limit = 10
                    ' Under profile 2, BL_max is 3550, 4500, 8000 and 12500 for SPZ to SPC. Each
                    ' is above the profile-1 section with the same groove threshold, for example
                    ' 3550 for SPZ against 1420 for Z.
                    BL_max = 3550
                    B_CsArea = 56.68
                    B_density = 1275
                    A_var = 0.92
                    B_var = 33
                    ' Under profile 2, C_var does not rise with section size. SPA has 0.00037,
                    ' above 0.00027 for SPB and 0.00029 for SPC, while A_var and B_var do rise
                    ' from SPZ to SPC.
                    C_var = 0.00015
                    ' SPZ and SPA share the 5000 speed limit. SPB and SPC drop to 3500 and 2500.
                    Max_SpeedLimit = 5000

                    ' Every profile-2 section uses 34 up to its threshold and 38 above it. The
                    ' thresholds 80, 118, 190 and 315 match the ones used by Z, A, B and C.
                    If Val(out_OutsideDiameter_P1) <= 80 Then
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

                ' The SPA pitch range of 90 to 800 ends where A's range ends, but it starts
                ' higher, at 90 rather than 75.
                Case 1
                    str1 = "select SPA from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_SPA"
                    str3 = "select *from VBelts_PowerIncrement_SPA"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select SPA_cor from VBelts_BeltLenghts where SPA =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_SPA"
                    tblName2 = "VBelts_PowerIncrement_SPA"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 90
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

                Case 2
                    str1 = "select SPB from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_SPB"
                    str3 = "select *from VBelts_PowerIncrement_SPB"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select SPB_cor from VBelts_BeltLenghts where SPB =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_SPB"
                    tblName2 = "VBelts_PowerIncrement_SPB"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 140
                    End_PitchDia = 1120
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

                ' SPC is the last section ID that profile 2 handles. Its power range of 224 to 560
                ' is 336 wide, the widest in the profile, against 77 for SPZ, 110 for SPA and 175
                ' for SPB.
                Case 3
                    str1 = "select SPC from VBelts_PowerRatingDiameters"
                    str2 = "select *from VBelts_PowerRating_SPC"
                    str3 = "select *from VBelts_PowerIncrement_SPC"
                    Tempstr1 = "select *from VBelts_BeltLenghts"
                    Tempstr2 = "select SPC_cor from VBelts_BeltLenghts where SPC =" & new_stdBeltPitchLength
                    tblName1 = "VBelts_PowerRating_SPC"
                    tblName2 = "VBelts_PowerIncrement_SPC"
                    tblName3 = "VBelts_BeltLenghts"
                    Start_PitchDia = 224
                    End_PitchDia = 2000
                    Start_PowerPitchDia = 224
                    End_PowerPitchDia = 560
                    PowerDia_Limit = 10
                    BL_max = 12500
                    B_CsArea = 278.01
                    B_density = 1275
                    A_var = 5.26
                    B_var = 598
                    C_var = 0.00029
                    Max_SpeedLimit = 2500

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

            ' Profile 2 uses one band table for all its sections, with edges unlike profile 1. For
            ' example, a ratio of 1.30 gives band 6 here but band 7 under profile 1, and 2.5 gives
            ' band 9 here but band 10 there.
            If pRatio >= 1 And pRatio <= 1.01 Then
                ' Band 1 here has the same edges as sections 2 to 6 under profile 1, while every
                ' higher band differs. As in profile 1, a ratio below 1 or between two edges, such
                ' as 1.055, sets no band.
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
                ' Band 9 spans 1.95 to 3.39, the widest band in this table.
                SpeedRange = 9
            ElseIf pRatio >= 3.39 Then
                ' The bands are tested in order, so a ratio of exactly 3.39 is caught by band 9
                ' first. Band 10 therefore receives only ratios above 3.39, such as 3.4.
                SpeedRange = 10
            End If
        End If
    End Function

End Module
