' Fills module-level state for one JIS belt section. The state covers the SQL text and table names
' for the power rating, power increment and belt length tables, pitch diameter ranges, per-section
' belt constants, an upper speed limit, a groove angle for each of three pulleys and a speed-ratio
' band. pGrooveProfile picks the family: 1 for the lettered sections M to E, 2 for 3V, 5V and 8V.
' pSectionID picks the section inside that family. Groove angles are read from the module's
' out_OutsideDiameter_P1 to P3 values, and the length lookup uses out_stdBeltPitchLength, so those
' must hold their values before the call. The query strings are only built here, never executed.
Partial Module VBelts_Cal

  '-------------------------------------------------------------------------------------------------------
  '   Sets the JIS pulley table queries, belt section data, groove angles and speed range
  '-------------------------------------------------------------------------------------------------------
  Private Function JIS_PulleyParameters(ByVal pStandardChoosen As Short, ByVal pSectionID As Short, ByVal pRatio As Double, ByVal pGrooveProfile As Short, ByVal cOutSideDia_P1 As Double, ByVal cOutSideDia_P2 As Double) As Object

    ' The converted pitch length is appended unquoted to every Tempstr2 WHERE clause below, so it
    ' must come out as a plain numeric literal; a value that is not numeric makes that query text
    ' invalid.
    Dim stdBeltLength As String = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19").Convert_LocalisedDecimalNumToDecimalNum(CStr(out_stdBeltPitchLength))

    ' Only profiles 1 and 2 are handled; any other value assigns nothing, so every module variable
    ' keeps whatever an earlier call left in it.
    If pGrooveProfile = 1 Then

      ' Sections 0 to 5 map to the columns M, A, B, C, D and E. A section number outside 0 to 5
      ' matches no Case here or in the speed-range Select below, so every variable stays
      ' unchanged.
      Select Case pSectionID
        ' Each Case assigns the same variables in the same order, so a new section must fill every
        ' one of them. str1 reads only this section's column of VBelts_PowerRatingDiameters, while
        ' str2 and str3 read whole per-section tables whose names are repeated in tblName1 and
        ' tblName2.
        Case 0
          str1 = "select M from VBelts_PowerRatingDiameters"
          str2 = "select *from VBelts_PowerRating_M"
          str3 = "select *from VBelts_PowerIncrement_M"
          Tempstr1 = "select *from VBelts_BeltLenghts"
          ' Tempstr2 returns the M_cor correction from the belt length row whose M column equals
          ' the standard pitch length exactly; a length not present in that column yields no rows.
          Tempstr2 = "select M_cor from VBelts_BeltLenghts where M =" + stdBeltLength
          tblName1 = "VBelts_PowerRating_M"
          tblName2 = "VBelts_PowerIncrement_M"
          tblName3 = "VBelts_BeltLenghts"
          ' The overall pitch diameter range, here 50 to 630, is wider than the power table range
          ' of 50 to 90. B_density is 1275 in every section of both profiles, while the other
          ' constants differ per section.
          Start_PitchDia = 50
          End_PitchDia = 630
          Start_PowerPitchDia = 50
          End_PowerPitchDia = 90
          PowerDia_Limit = 5
          BL_max = 1420
          B_CsArea = 46.89
          B_density = 1275
          A_var = 0.32
          B_var = 9
          C_var = 0.000045
          Max_SpeedLimit = 5000
          ' Each pulley takes its angle from bands on its outside diameter, here up to 71, above
          ' 71 up to 90, and above 90; for example 80 gives 36 and exactly 71 gives 34. Val reads
          ' only the leading numeric part of the text and returns 0 when there is none, so such
          ' input lands in the smallest band.
          If Val(out_OutsideDiameter_P1) <= 71 Then
            out_GrooveAngle_P1 = 34
          ElseIf Val(out_OutsideDiameter_P1) > 71 And Val(out_OutsideDiameter_P1) <= 90 Then
            out_GrooveAngle_P1 = 36
          Else
            out_GrooveAngle_P1 = 38
          End If
          If Val(out_OutsideDiameter_P2) <= 71 Then
            out_GrooveAngle_P2 = 34
          ElseIf Val(out_OutsideDiameter_P2) > 71 And Val(out_OutsideDiameter_P2) <= 90 Then
            out_GrooveAngle_P2 = 36
          Else
            out_GrooveAngle_P2 = 38
          End If
          ' P3 is banded exactly like P1 and P2, so all three angles are refreshed whenever a
          ' section matches.
          If Val(out_OutsideDiameter_P3) <= 71 Then
            out_GrooveAngle_P3 = 34
          ElseIf Val(out_OutsideDiameter_P3) > 71 And Val(out_OutsideDiameter_P3) <= 90 Then
            out_GrooveAngle_P3 = 36
          Else
            out_GrooveAngle_P3 = 38
          End If

        ' Section A follows the same pattern with band edges at 100 and 125, so a diameter of 110
        ' gives 36 and 130 gives 38.
        Case 1
          str1 = "select A from VBelts_PowerRatingDiameters"
          str2 = "select *from VBelts_PowerRating_A"
          str3 = "select *from VBelts_PowerIncrement_A"
          Tempstr1 = "select *from VBelts_BeltLenghts"
          ' The correction column and the WHERE column change with the section letter, here A_cor
          ' and A, while the belt length table stays the same for all sections.
          Tempstr2 = "select A_cor from VBelts_BeltLenghts where A =" + stdBeltLength
          tblName1 = "VBelts_PowerRating_A"
          tblName2 = "VBelts_PowerIncrement_A"
          tblName3 = "VBelts_BeltLenghts"
          Start_PitchDia = 71
          End_PitchDia = 800
          Start_PowerPitchDia = 71
          End_PowerPitchDia = 125
          PowerDia_Limit = 8
          BL_max = 2700
          B_CsArea = 80.7
          B_density = 1275
          A_var = 0.61
          B_var = 26.68
          C_var = 0.000104
          Max_SpeedLimit = 5000
          If Val(out_OutsideDiameter_P1) <= 100 Then
            out_GrooveAngle_P1 = 34
          ElseIf Val(out_OutsideDiameter_P1) > 100 And Val(out_OutsideDiameter_P1) <= 125 Then
            out_GrooveAngle_P1 = 36
          Else
            out_GrooveAngle_P1 = 38
          End If
          If Val(out_OutsideDiameter_P2) <= 100 Then
            out_GrooveAngle_P2 = 34
          ElseIf Val(out_OutsideDiameter_P2) > 100 And Val(out_OutsideDiameter_P2) <= 125 Then
            out_GrooveAngle_P2 = 36
          Else
            out_GrooveAngle_P2 = 38
          End If
          If Val(out_OutsideDiameter_P3) <= 100 Then
            out_GrooveAngle_P3 = 34
          ElseIf Val(out_OutsideDiameter_P3) > 100 And Val(out_OutsideDiameter_P3) <= 125 Then
            out_GrooveAngle_P3 = 36
          Else
            out_GrooveAngle_P3 = 38
          End If

        ' Section B uses band edges at 160 and 200 and is the first lettered section whose
        ' Max_SpeedLimit drops below 5000.
        Case 2
          str1 = "select B from VBelts_PowerRatingDiameters"
          str2 = "select *from VBelts_PowerRating_B"
          str3 = "select *from VBelts_PowerIncrement_B"
          Tempstr1 = "select *from VBelts_BeltLenghts"
          Tempstr2 = "select B_cor from VBelts_BeltLenghts where B =" + stdBeltLength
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
          If Val(out_OutsideDiameter_P1) <= 160 Then
            out_GrooveAngle_P1 = 34
          ElseIf Val(out_OutsideDiameter_P1) > 160 And Val(out_OutsideDiameter_P1) <= 200 Then
            out_GrooveAngle_P1 = 36
          Else
            out_GrooveAngle_P1 = 38
          End If
          If Val(out_OutsideDiameter_P2) <= 160 Then
            out_GrooveAngle_P2 = 34
          ElseIf Val(out_OutsideDiameter_P2) > 160 And Val(out_OutsideDiameter_P2) <= 200 Then
            out_GrooveAngle_P2 = 36
          Else
            out_GrooveAngle_P2 = 38
          End If
          If Val(out_OutsideDiameter_P3) <= 160 Then
            out_GrooveAngle_P3 = 34
          ElseIf Val(out_OutsideDiameter_P3) > 160 And Val(out_OutsideDiameter_P3) <= 200 Then
            out_GrooveAngle_P3 = 36
          Else
            out_GrooveAngle_P3 = 38
          End If

        ' Section C uses band edges at 250 and 315, so 300 gives 36, and it lowers Max_SpeedLimit
        ' to 2800.
        Case 3
          str1 = "select C from VBelts_PowerRatingDiameters"
          str2 = "select *from VBelts_PowerRating_C"
          str3 = "select *from VBelts_PowerIncrement_C"
          Tempstr1 = "select *from VBelts_BeltLenghts"
          Tempstr2 = "select C_cor from VBelts_BeltLenghts where C =" + stdBeltLength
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
          If Val(out_OutsideDiameter_P1) <= 250 Then
            out_GrooveAngle_P1 = 34
          ElseIf Val(out_OutsideDiameter_P1) > 250 And Val(out_OutsideDiameter_P1) <= 315 Then
            out_GrooveAngle_P1 = 36
          Else
            out_GrooveAngle_P1 = 38
          End If
          If Val(out_OutsideDiameter_P2) <= 250 Then
            out_GrooveAngle_P2 = 34
          ElseIf Val(out_OutsideDiameter_P2) > 250 And Val(out_OutsideDiameter_P2) <= 315 Then
            out_GrooveAngle_P2 = 36
          Else
            out_GrooveAngle_P2 = 38
          End If
          If Val(out_OutsideDiameter_P3) <= 250 Then
            out_GrooveAngle_P3 = 34
          ElseIf Val(out_OutsideDiameter_P3) > 250 And Val(out_OutsideDiameter_P3) <= 315 Then
            out_GrooveAngle_P3 = 36
          Else
            out_GrooveAngle_P3 = 38
          End If

        ' Sections D and E have only two bands and start at 36 rather than 34. For D, a diameter
        ' at or below 450 gives 36 and anything larger gives 38.
        Case 4
          str1 = "select D from VBelts_PowerRatingDiameters"
          str2 = "select *from VBelts_PowerRating_D"
          str3 = "select *from VBelts_PowerIncrement_D"
          Tempstr1 = "select *from VBelts_BeltLenghts"
          Tempstr2 = "select D_cor from VBelts_BeltLenghts where D =" + stdBeltLength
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
          If Val(out_OutsideDiameter_P1) <= 450 Then
            out_GrooveAngle_P1 = 36
          Else
            out_GrooveAngle_P1 = 38
          End If
          If Val(out_OutsideDiameter_P2) <= 450 Then
            out_GrooveAngle_P2 = 36
          Else
            out_GrooveAngle_P2 = 38
          End If
          If Val(out_OutsideDiameter_P3) <= 450 Then
            out_GrooveAngle_P3 = 36
          Else
            out_GrooveAngle_P3 = 38
          End If

        ' Section E has the widest ranges and the lowest Max_SpeedLimit of the lettered family;
        ' its single band edge is at 630.
        Case 5
          str1 = "select E from VBelts_PowerRatingDiameters"
          str2 = "select *from VBelts_PowerRating_E"
          str3 = "select *from VBelts_PowerIncrement_E"
          Tempstr1 = "select *from VBelts_BeltLenghts"
          Tempstr2 = "select E_cor from VBelts_BeltLenghts where E =" + stdBeltLength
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

      ' pRatio is matched against closed bands on two-decimal steps and mapped to SpeedRange 1 to
      ' 10. A ratio below 1, or one lying between two bands such as 1.025, matches no branch, and
      ' SpeedRange keeps its previous value.
      Select Case pSectionID
        Case 0
          ' Section 0 has its own band edges: the first band ends at 1.02 and the eighth at 1.5,
          ' where sections 1 to 5 use 1.01 and 1.51. For example, 1.02 gives 1 here but 2 in the
          ' other sections, and 1.51 gives 9 here but 8 there.
          If pRatio >= 1 And pRatio <= 1.02 Then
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
            SpeedRange = 9
          ElseIf pRatio >= 2 Then
            SpeedRange = 10
          End If

        Case 1, 2, 3, 4, 5
          ' From the third band to the seventh the edges match section 0, so only ratios near 1.02
          ' and 1.51 are treated differently.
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
            SpeedRange = 8
          ElseIf pRatio >= 1.52 And pRatio <= 1.99 Then
            SpeedRange = 9
          ElseIf pRatio >= 2 Then
            SpeedRange = 10
          End If
      End Select

    ElseIf pGrooveProfile = 2 Then

      ' Sections 0, 1 and 2 of this profile map to 3V, 5V and 8V. Groove angles run from 36 up to
      ' 42; 3V uses four diameter bands while 5V and 8V use three.
      Select Case pSectionID
        Case 0
          ' Column names that begin with a digit are bracketed, as [3] here and [3V_cor] below,
          ' because SQL identifiers starting with a digit must be delimited.
          str1 = "select [3] from VBelts_PowerRatingDiameters"
          str2 = "select *from VBelts_PowerRating_3V"
          str3 = "select *from VBelts_PowerIncrement_3V"
          Tempstr1 = "select *from VBelts_BeltLenghts"
          Tempstr2 = "select [3V_cor] from VBelts_BeltLenghts where [3] =" + stdBeltLength
          tblName1 = "VBelts_PowerRating_3V"
          tblName2 = "VBelts_PowerIncrement_3V"
          tblName3 = "VBelts_BeltLenghts"
          ' As in profile 1, the power table diameter range starts at the same value as the full
          ' pitch diameter range; here both begin at 67.
          Start_PitchDia = 67
          End_PitchDia = 630
          Start_PowerPitchDia = 67
          End_PowerPitchDia = 140
          PowerDia_Limit = 10
          BL_max = 3550
          B_CsArea = 56.68
          B_density = 1275
          A_var = 0.92
          B_var = 33
          C_var = 0.00015
          Max_SpeedLimit = 5000
          ' For 3V, up to 90 gives 36, above 90 up to 150 gives 38, above 150 up to 300 gives 40,
          ' and anything larger gives 42; for example 200 gives 40.
          If Val(out_OutsideDiameter_P1) <= 90 Then
            out_GrooveAngle_P1 = 36
          ElseIf Val(out_OutsideDiameter_P1) > 90 And Val(out_OutsideDiameter_P1) <= 150 Then
            out_GrooveAngle_P1 = 38
          ElseIf Val(out_OutsideDiameter_P1) > 150 And Val(out_OutsideDiameter_P1) <= 300 Then
            out_GrooveAngle_P1 = 40
          Else
            out_GrooveAngle_P1 = 42
          End If
          If Val(out_OutsideDiameter_P2) <= 90 Then
            out_GrooveAngle_P2 = 36
          ElseIf Val(out_OutsideDiameter_P2) > 90 And Val(out_OutsideDiameter_P2) <= 150 Then
            out_GrooveAngle_P2 = 38
          ElseIf Val(out_OutsideDiameter_P2) > 150 And Val(out_OutsideDiameter_P2) <= 300 Then
            out_GrooveAngle_P2 = 40
          Else
            out_GrooveAngle_P2 = 42
          End If
          If Val(out_OutsideDiameter_P3) <= 90 Then
            out_GrooveAngle_P3 = 36
          ElseIf Val(out_OutsideDiameter_P3) > 90 And Val(out_OutsideDiameter_P3) <= 150 Then
            out_GrooveAngle_P3 = 38
          ElseIf Val(out_OutsideDiameter_P3) > 150 And Val(out_OutsideDiameter_P3) <= 300 Then
            out_GrooveAngle_P3 = 40
          Else
            out_GrooveAngle_P3 = 42
          End If

        ' For 5V the band edges are 250 and 400, so a diameter of 300 gives 40 and 450 gives 42.
        Case 1
          str1 = "select [5] from VBelts_PowerRatingDiameters"
          str2 = "select * from VBelts_PowerRating_5V"
          str3 = "select * from VBelts_PowerIncrement_5V"
          Tempstr1 = "select * from VBelts_BeltLenghts"
          Tempstr2 = "select [5V_cor] from VBelts_BeltLenghts where [5] =" + stdBeltLength
          tblName1 = "VBelts_PowerRating_5V"
          tblName2 = "VBelts_PowerIncrement_5V"
          tblName3 = "VBelts_BeltLenghts"
          Start_PitchDia = 180
          End_PitchDia = 1120
          Start_PowerPitchDia = 180
          End_PowerPitchDia = 315
          PowerDia_Limit = 10
          BL_max = 8000
          B_CsArea = 166.6
          B_density = 1275
          A_var = 2.65
          B_var = 191
          C_var = 0.00027
          Max_SpeedLimit = 3500
          If Val(out_OutsideDiameter_P1) <= 250 Then
            out_GrooveAngle_P1 = 38
          ElseIf Val(out_OutsideDiameter_P1) > 250 And Val(out_OutsideDiameter_P1) <= 400 Then
            out_GrooveAngle_P1 = 40
          Else
            out_GrooveAngle_P1 = 42
          End If
          If Val(out_OutsideDiameter_P2) <= 250 Then
            out_GrooveAngle_P2 = 38
          ElseIf Val(out_OutsideDiameter_P2) > 250 And Val(out_OutsideDiameter_P2) <= 400 Then
            out_GrooveAngle_P2 = 40
          Else
            out_GrooveAngle_P2 = 42
          End If
          If Val(out_OutsideDiameter_P3) <= 250 Then
            out_GrooveAngle_P3 = 38
          ElseIf Val(out_OutsideDiameter_P3) > 250 And Val(out_OutsideDiameter_P3) <= 400 Then
            out_GrooveAngle_P3 = 40
          Else
            out_GrooveAngle_P3 = 42
          End If

        ' For 8V the band edges are 400 and 560, and Max_SpeedLimit is 2500, the lowest of this
        ' profile.
        Case 2
          str1 = "select [8] from VBelts_PowerRatingDiameters"
          str2 = "select * from VBelts_PowerRating_8V"
          str3 = "select * from VBelts_PowerIncrement_8V"
          Tempstr1 = "select * from VBelts_BeltLenghts"
          Tempstr2 = "select [8V_cor] from VBelts_BeltLenghts where [8] =" + stdBeltLength
          tblName1 = "VBelts_PowerRating_8V"
          tblName2 = "VBelts_PowerIncrement_8V"
          tblName3 = "VBelts_BeltLenghts"
          Start_PitchDia = 315
          End_PitchDia = 2000
          Start_PowerPitchDia = 315
          End_PowerPitchDia = 560
          PowerDia_Limit = 10
          BL_max = 12500
          B_CsArea = 278.01
          B_density = 1275
          A_var = 5.26
          B_var = 598
          C_var = 0.00029
          Max_SpeedLimit = 2500
          If Val(out_OutsideDiameter_P1) <= 400 Then
            out_GrooveAngle_P1 = 38
          ElseIf Val(out_OutsideDiameter_P1) > 400 And Val(out_OutsideDiameter_P1) <= 560 Then
            out_GrooveAngle_P1 = 40
          Else
            out_GrooveAngle_P1 = 42
          End If
          If Val(out_OutsideDiameter_P2) <= 400 Then
            out_GrooveAngle_P2 = 38
          ElseIf Val(out_OutsideDiameter_P2) > 400 And Val(out_OutsideDiameter_P2) <= 560 Then
            out_GrooveAngle_P2 = 40
          Else
            out_GrooveAngle_P2 = 42
          End If
          If Val(out_OutsideDiameter_P3) <= 400 Then
            out_GrooveAngle_P3 = 38
          ElseIf Val(out_OutsideDiameter_P3) > 400 And Val(out_OutsideDiameter_P3) <= 560 Then
            out_GrooveAngle_P3 = 40
          Else
            out_GrooveAngle_P3 = 42
          End If
      End Select

      ' This band table sits outside the section Select, so it runs on every profile-2 call, even
      ' when pSectionID matched no Case. Its edges differ from profile 1 from the second band
      ' onward; for example 1.05 gives 2 here but 3 in profile 1.
      If pRatio >= 1 And pRatio <= 1.01 Then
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
        ' The value 3.39 bounds both the ninth and the tenth band. Because the ElseIf chain stops
        ' at its first match, exactly 3.39 gives 9 and only larger ratios give 10, while a ratio
        ' between 1.94 and 1.95 matches no band.
        SpeedRange = 9
      ElseIf pRatio >= 3.39 Then
        SpeedRange = 10
      End If

    End If

  End Function

End Module
