' Finds the center distance of a three-pulley V-belt drive whose computed belt pitch length meets
' a target length. The three center distances form a triangle. The law of cosines gives each
' pulley's interior angle, and the diameter differences give the tilt of each straight span. From
' these come each pulley's wrap angle, its pitch arc and the three span lengths, and their sum is
' the pitch length. One side, CD_13 or CD_23 as chosen by the flags, is then stepped by 0.1:
' upward while the target still covers the length, and, after a foul or an over-long start,
' downward against the value from getPreviousCBL. Wrap angles, the chosen standard length and the
' final pitch length are written to variables declared outside this function, where the caller can
' read them.
Partial Module VBelts_Cal

    ''' <summary>
    ''' Returns the stepped CD_13 when CD13Flag is 1, otherwise the stepped CD_23 when CD23Flag is
    ''' 1. Every distance must be nonzero and each |dA − dB| / (2·CD) must be at most 1. Beyond
    ''' that, Math.Sqrt of a negative number turns the angles, and so the length, into NaN.
    ''' CriteriaFlag 1 lets an over-long start pick a new target through getNextCBL; CriteriaFlag 2
    ''' sends that case to the shrinking phase.
    ''' </summary>
    Function getCD_3(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double, _
                     ByVal PitchDia_P1 As Double, ByVal PitchDia_P2 As Double, ByVal PitchDia_P3 As Double, _
                     ByVal BeltPitchLen As Double, ByVal CD13Flag As Integer, ByVal CD23Flag As Integer, _
                     ByVal dStdchoosen As Short, ByVal dSectionID As Short, ByVal dGrooveProfile As Short, _
                     ByVal dMinCD_12 As Double, ByVal dMinCD_13 As Double, ByVal CalBeltPitchLen As Double, ByVal CriteriaFlag As Integer) As Double
        ' Pitch arc on each pulley: half its pitch diameter times its wrap angle in radians.
        Dim ArcLengthPulley1_P1_P3 As Double
        Dim ArcLengthPulley2_P1_P2 As Double
        Dim ArcLengthPulley3_P2_P3 As Double

        ' Straight belt spans between pulley pairs, each equal to its center distance times the
        ' cosine of that span's tilt.
        Dim TandCLenP1_P2 As Double
        Dim TandCLenP2_P3 As Double
        Dim TandCLenP1_P3 As Double

        ' Interior angles of the center-distance triangle. OPERATING_ANGLE_P1_P2 is the angle
        ' between sides CD_12 and CD_13, and OPERATING_ANGLE_P2_P3 is the angle between CD_12 and
        ' CD_23; both are in degrees.
        Dim OPERATING_ANGLE_P1_P3 As Double
        Dim OPERATING_ANGLE_P1_P2 As Double
        Dim OPERATING_ANGLE_P2_P3 As Double

        ' Sines of the span tilts, each |diameter difference| / (2 × center distance).
        ' TANGENT_LENGTH_P1_P2 belongs to span CD_23, TANGENT_LENGTH_P2_P3 to span CD_12 and
        ' TANGENT_LENGTH_P1_P3 to span CD_13. The matching _sqr variables hold the tilt angles
        ' themselves, in degrees.
        Dim TANGENT_LENGTH_P1_P2 As Double
        Dim TANGENT_LENGTH_P2_P3 As Double
        Dim TANGENT_LENGTH_P1_P3 As Double
        ' All four names are Double, because the trailing As applies to every name in the list.
        Dim CD13, TANGENT_LENGTH_P1_P2_sqr, TANGENT_LENGTH_P2_P3_sqr, TANGENT_LENGTH_P1_P3_sqr As Double
        ' Running pitch length; both loops compare it with BeltPitchLen, and it is copied to
        ' out_BeltPitchLength at the end.
        Dim dOverallPitchLength As Double
        ' A value of 1 routes control into the shrinking phase. It is set when CriteriaFlag 2
        ' finds the start too long, or when a foul ends the growing loop.
        Dim flag As Integer = 0

        Dim TanTheta As Double

        ' Law of cosines gives the cosine of the angle between CD_12 and CD_13. The next line
        ' turns it into acos in degrees, because atan(−x/√(1−x²)) + π/2 equals acos(x).
        TanTheta = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))
        If TanTheta < 1 Then ' This check has been made for some case where TanTheta becomes more than 1, and for which above formula was failing
            ' Example: an equilateral triangle gives x = 0.5, so atan(−0.5/0.866) = −30°, and
            ' adding 90° gives 60°. The 0 in the else branch equals acos(1), and it keeps x above
            ' 1 out of the square root.
            OPERATING_ANGLE_P1_P2 = ((Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1))) + 2 * Math.Atan(1)) * (180 / Math.PI)
        Else
            OPERATING_ANGLE_P1_P2 = 0
        End If

        ' Same acos conversion, here for the angle between CD_12 and CD_23.
        TanTheta = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))
        If TanTheta < 1 Then
            OPERATING_ANGLE_P2_P3 = ((Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1))) + 2 * Math.Atan(1)) * (180 / Math.PI)
        Else
            OPERATING_ANGLE_P2_P3 = 0
        End If

        ' Cosine of the third angle, between CD_23 and CD_13. The wrap of pulley 3 below is built
        ' from the other two angles instead, whose sum is 180° minus this one.
        TanTheta = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))
        If TanTheta < 1 Then
            OPERATING_ANGLE_P1_P3 = (Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1)))
            CD13 = (Math.Atan(1))
        Else
            CD13 = 0
        End If


        ' Calculating the TANGENT_LENGTH_P1_P2

        If (PitchDia_P2 >= PitchDia_P3) Then
            ' The code branches on which diameter is larger so that each asin argument stays
            ' non-negative. The direction of each tilt then comes from the branch taken, not from
            ' a sign.
            TANGENT_LENGTH_P1_P2 = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
            ' atan(x/√(1−x²)) equals asin(x), converted here to degrees. Example: diameters 200
            ' and 100 on a 500 center give x = 0.1, which is 5.739°.
            TANGENT_LENGTH_P1_P2_sqr = Math.Atan(TANGENT_LENGTH_P1_P2 / Math.Sqrt(-TANGENT_LENGTH_P1_P2 * TANGENT_LENGTH_P1_P2 + 1)) * (180 / Math.PI)

            ' Within each outer branch, the split on pulley 1 against pulley 2 and then pulley 3
            ' against pulley 1 covers every ordering of the three diameters.
            If PitchDia_P1 >= PitchDia_P2 Then
                TANGENT_LENGTH_P2_P3 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                ' Foul case detection starts
                If PitchDia_P3 >= PitchDia_P1 Then
                    ' This branch is reached only when P3 ≥ P1 ≥ P2 ≥ P3, that is, with all three
                    ' diameters equal, so every tilt here is 0.
                    TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)


                    ' Foul case detection ends

                    out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                    ' Each wrap is 180° minus that pulley's interior angle, plus the tilt of each
                    ' span where the pulley is the larger one and minus it where it is the
                    ' smaller. Pulley 3 uses OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3, which
                    ' equals 180° minus its own angle. The tilts cancel in pairs, so the three
                    ' wraps add to 360°.
                    out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                    out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)

                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    ' Order here is P1 largest, then P2, then P3: pulley 1 gains both of its tilts
                    ' and pulley 3 loses both.
                    TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)


                    out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                    out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                    out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)

                End If

            ElseIf PitchDia_P2 > PitchDia_P1 Then ' This is the foul case in which calculating tangent is +ve
                ' Pulley 2 is the larger one on span CD_12 here, so the difference is taken the
                ' other way round to keep the asin argument positive.
                TANGENT_LENGTH_P2_P3 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                ' Foul case detection starts
                If PitchDia_P3 >= PitchDia_P1 Then
                    TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                    ' Order P2 ≥ P3 ≥ P1: pulley 1 loses both tilts, and pulley 3 gains on span
                    ' CD_13 but loses on CD_23.
                    out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                    out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)

                    out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)

                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    ' Order P2 largest, then P1, then P3.
                    TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)


                    out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                    out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)

                    out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)

                End If
            End If

        ElseIf PitchDia_P2 < PitchDia_P3 Then
            ' Pulley 3 is larger on span CD_23 here, so the difference flips to P3 − P2.
            TANGENT_LENGTH_P1_P2 = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
            TANGENT_LENGTH_P1_P2_sqr = Math.Atan(TANGENT_LENGTH_P1_P2 / Math.Sqrt(-TANGENT_LENGTH_P1_P2 * TANGENT_LENGTH_P1_P2 + 1)) * (180 / Math.PI)

            If PitchDia_P1 >= PitchDia_P2 Then
                TANGENT_LENGTH_P2_P3 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                ' Foul case detection starts
                If PitchDia_P3 >= PitchDia_P1 Then
                    ' Order P3 ≥ P1 ≥ P2: pulley 3 is largest and pulley 2 is smallest.
                    TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)
                    ' Foul case detection ends

                    out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                    out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)
                    out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)

                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    ' Order P1 > P3 > P2: pulley 3 loses on span CD_13 and gains on CD_23.
                    TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                    out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                    out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)
                    out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)

                End If

            ElseIf PitchDia_P2 > PitchDia_P1 Then
                ' Here P1 < P2 < P3, so P3 < P1 cannot occur and no other inner branch is needed.
                TANGENT_LENGTH_P2_P3 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                ' Foul case detection starts
                If PitchDia_P3 >= PitchDia_P1 Then
                    TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)
                    ' Foul case detection ends

                    out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                    out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)
                    out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)

                End If
            End If
        End If

        ' Example: diameters of 100 on an equilateral triangle of side 300 give three 120° wraps,
        ' each 50 × 2.0944 = 104.72. The spans are 300 each, so the length is 314.16 + 900 =
        ' 1214.16, which is π·D plus the perimeter.
        ArcLengthPulley1_P1_P3 = Val((PitchDia_P1 / 2) * (out_ArcOfContact_P1 * (Math.PI / 180)))
        ArcLengthPulley2_P1_P2 = Val((PitchDia_P2 / 2) * (out_ArcOfContact_P2 * (Math.PI / 180)))
        ArcLengthPulley3_P2_P3 = Val((PitchDia_P3 / 2) * (out_ArcOfContact_P3 * (Math.PI / 180)))

        ' The cosine of the tilt shortens each span below its center distance. With the
        ' 200/100/500 example, 500 × cos 5.739° ≈ 497.49.
        TandCLenP1_P2 = Val(CD_12 * Math.Cos(TANGENT_LENGTH_P2_P3_sqr * (Math.PI / 180)))
        TandCLenP2_P3 = Val(CD_23 * Math.Cos(TANGENT_LENGTH_P1_P2_sqr * (Math.PI / 180)))
        TandCLenP1_P3 = Val(CD_13 * Math.Cos(TANGENT_LENGTH_P1_P3_sqr * (Math.PI / 180)))

        ' Pitch length at the starting distances; the checks below use it to decide which phase
        ' runs.
        dOverallPitchLength = Val(ArcLengthPulley1_P1_P3 + ArcLengthPulley2_P1_P2 + ArcLengthPulley3_P2_P3 + TandCLenP1_P2 + TandCLenP2_P3 + TandCLenP1_P3)

        ' CriteriaFlag decides what happens when the start is already longer than BeltPitchLen.
        ' Any other value leaves both the target and flag unchanged, so the growing loop then does
        ' not run.
        If CriteriaFlag = 1 Then
            ' till here now we get dOverAllPitchlength
            'while calculating get CBL in case1 and in 2 if length calculated is > max BL.
            ' which growth value to be added will decide in the while for insufficient case.
            If dOverallPitchLength > BeltPitchLen Then
                ' BeltPitchLen is passed ByVal, so replacing it affects only this call. The
                ' standard length is also kept in out_stdBeltPitchLength, and the growing loop
                ' then runs while this new target still covers the computed length.
                out_stdBeltPitchLength = getNextCBL(dStdchoosen, dGrooveProfile, dSectionID, dOverallPitchLength)
                BeltPitchLen = out_stdBeltPitchLength
            End If

        ElseIf CriteriaFlag = 2 Then
            ' till here for case2 we get dCalBeltPitchLen which is > max BL, which case to be handled then.

            If dOverallPitchLength > BeltPitchLen Then
                ' An over-long start under criteria 2 skips the growing loop, whose condition is
                ' already false, and goes straight to the shrinking phase.
                flag = 1

            End If
        End If

        ' Growing phase: it runs while the target still covers the computed length. Its first pass
        ' recomputes the starting geometry, so the foul check below also covers the starting
        ' distances.
        While BeltPitchLen >= dOverallPitchLength
            'Load the pitch arc length value of the ideal pulley wrap around the
            'pulley  for pitch circle   , POP_CD

            TanTheta = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))
            If TanTheta < 1 Then ' This check has been made for some case where TanTheta becomes more than 1, and for which above formula was failing
                OPERATING_ANGLE_P1_P2 = ((Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1))) + 2 * Math.Atan(1)) * (180 / Math.PI)
            Else
                OPERATING_ANGLE_P1_P2 = 0
            End If

            TanTheta = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))
            If TanTheta < 1 Then
                OPERATING_ANGLE_P2_P3 = ((Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1))) + 2 * Math.Atan(1)) * (180 / Math.PI)
            Else
                OPERATING_ANGLE_P2_P3 = 0
            End If

            TanTheta = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))
            If TanTheta < 1 Then
                OPERATING_ANGLE_P1_P3 = (Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1)))
                CD13 = (Math.Atan(1))
            Else
                CD13 = 0
            End If

            ' getFoulLength receives the current three distances, so the check follows each 0.1
            ' step.
            FoulLength = getFoulLength(CD_12, CD_23, CD_13)

            ' A result of −1 skips the foul test for this pass.
            If FoulLength <> -1 Then
                ' A foul length of 0, or one under half of pulley 1's outside diameter, stops
                ' growth at the current distances. In that case this pass does not recompute the
                ' length or step a distance before the shrinking phase takes over.
                If (FoulLength = 0 Or FoulLength < out_OutsideDiameter_P1 / 2) Then
                    flag = 1
                    Exit While
                End If
            End If

            ' Calculating the TANGENT_LENGTH_P1_P2
            If (PitchDia_P2 >= PitchDia_P3) Then

                ' Same diameter-ordering branch table as before the loop, now using the updated
                ' CD_13 or CD_23.
                TANGENT_LENGTH_P1_P2 = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
                TANGENT_LENGTH_P1_P2_sqr = Math.Atan(TANGENT_LENGTH_P1_P2 / Math.Sqrt(-TANGENT_LENGTH_P1_P2 * TANGENT_LENGTH_P1_P2 + 1)) * (180 / Math.PI)

                ' The wraps assigned under this split match those before the loop, case for case.
                If PitchDia_P1 >= PitchDia_P2 Then

                    TANGENT_LENGTH_P2_P3 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                    TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                    ' Foul case detection starts
                    If PitchDia_P3 >= PitchDia_P1 Then

                        TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)
                        ' Foul case detection ends

                        out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                        out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)

                        out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)

                    ElseIf PitchDia_P3 < PitchDia_P1 Then
                        TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                        TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)


                        out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                        out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                        'FOR INTERNAL -ve SIGN
                        out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)
                    End If

                ElseIf PitchDia_P2 > PitchDia_P1 Then
                    ' Pulley 2 is the larger one on span CD_12, so the difference is P2 − P1.
                    TANGENT_LENGTH_P2_P3 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                    TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                    ' Foul case detection starts
                    If PitchDia_P3 >= PitchDia_P1 Then

                        TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                        out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                        out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                        'FOR INTERNAL -ve SIGN
                        out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)


                    ElseIf PitchDia_P3 < PitchDia_P1 Then

                        TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                        TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                        out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                        out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                        'FOR INTERNAL -ve SIGN
                        out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)


                    End If
                End If
            ElseIf PitchDia_P2 < PitchDia_P3 Then
                ' Pulley 3 is the larger one on span CD_23, so the difference is P3 − P2.
                TANGENT_LENGTH_P1_P2 = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
                TANGENT_LENGTH_P1_P2_sqr = Math.Atan(TANGENT_LENGTH_P1_P2 / Math.Sqrt(-TANGENT_LENGTH_P1_P2 * TANGENT_LENGTH_P1_P2 + 1)) * (180 / Math.PI)

                If PitchDia_P1 >= PitchDia_P2 Then
                    TANGENT_LENGTH_P2_P3 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                    TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                    ' Foul case detection starts
                    If PitchDia_P3 >= PitchDia_P1 Then
                        TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                        out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                        out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)
                        out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)


                    ElseIf PitchDia_P3 < PitchDia_P1 Then
                        TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                        TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                        out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                        out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)
                        out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)
                    End If

                ElseIf PitchDia_P2 > PitchDia_P1 Then
                    ' P1 < P2 < P3 again, so only P3 ≥ P1 can occur.
                    TANGENT_LENGTH_P2_P3 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                    TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                    ' Foul case detection starts
                    If PitchDia_P3 >= PitchDia_P1 Then
                        TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                        out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                        out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)
                        out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)

                    End If
                End If

            End If


            ' The length is recomputed before the step below, so the test at the top of the next
            ' pass compares the target with the length at the distance before that step.
            ArcLengthPulley1_P1_P3 = Val((PitchDia_P1 / 2) * (out_ArcOfContact_P1 * (Math.PI / 180)))
            ArcLengthPulley2_P1_P2 = Val((PitchDia_P2 / 2) * (out_ArcOfContact_P2 * (Math.PI / 180)))
            ArcLengthPulley3_P2_P3 = Val((PitchDia_P3 / 2) * (out_ArcOfContact_P3 * (Math.PI / 180)))

            TandCLenP1_P2 = Val(CD_12 * Math.Cos(TANGENT_LENGTH_P2_P3_sqr * (Math.PI / 180)))
            TandCLenP2_P3 = Val(CD_23 * Math.Cos(TANGENT_LENGTH_P1_P2_sqr * (Math.PI / 180)))
            TandCLenP1_P3 = Val(CD_13 * Math.Cos(TANGENT_LENGTH_P1_P3_sqr * (Math.PI / 180)))

            dOverallPitchLength = Val(ArcLengthPulley1_P1_P3 + ArcLengthPulley2_P1_P2 + ArcLengthPulley3_P2_P3 + TandCLenP1_P2 + TandCLenP2_P3 + TandCLenP1_P3)

            ' The step follows the length update, so on exit the distance is 0.1 past the one
            ' whose length ended the loop. CD13Flag wins when both flags are 1. With neither flag
            ' set, nothing would change between passes, so the loop ends after this pass.
            If CD13Flag = 1 Then
                CD_13 = CD_13 + 0.1
            ElseIf CD23Flag = 1 Then
                CD_23 = CD_23 + 0.1
            Else
                Exit While
            End If
        End While


        ' Thic condition is for Standard case
        If flag = 1 Then
            ' Shrinking phase: the target becomes the value getPreviousCBL returns for
            ' CalBeltPitchLen, which is also stored in out_stdBeltPitchLength.
            out_stdBeltPitchLength = getPreviousCBL(dStdchoosen, dGrooveProfile, dSectionID, CalBeltPitchLen)
            BeltPitchLen = out_stdBeltPitchLength
            ' Seeding the length with CalBeltPitchLen, not the last computed length, decides
            ' entry. The loop runs only if CalBeltPitchLen is at least the new target; otherwise
            ' the distances stay as they were.
            dOverallPitchLength = CalBeltPitchLen
            ' Cleared here so the distance is returned below. Nothing in the shrinking loop sets
            ' flag again, so it is 0 at the final check on every path.
            flag = 0
            ' Runs while the computed length is still at or above the target. No foul check is
            ' made while shrinking.
            While dOverallPitchLength >= BeltPitchLen
                ' Angles are recomputed each pass because the previous pass changed CD_13 or
                ' CD_23.
                TanTheta = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))
                If TanTheta < 1 Then ' This check has been made for some case where TanTheta becomes more than 1, and for which above formula was failing
                    OPERATING_ANGLE_P1_P2 = ((Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1))) + 2 * Math.Atan(1)) * (180 / Math.PI)
                Else
                    OPERATING_ANGLE_P1_P2 = 0
                End If

                TanTheta = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))
                If TanTheta < 1 Then
                    OPERATING_ANGLE_P2_P3 = ((Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1))) + 2 * Math.Atan(1)) * (180 / Math.PI)
                Else
                    OPERATING_ANGLE_P2_P3 = 0
                End If

                TanTheta = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))
                If TanTheta < 1 Then
                    OPERATING_ANGLE_P1_P3 = (Math.Atan(-TanTheta / Math.Sqrt(-TanTheta * TanTheta + 1)))
                    CD13 = (Math.Atan(1))
                Else
                    CD13 = 0
                End If


                ' Calculating the TANGENT_LENGTH_P1_P2
                If (PitchDia_P2 >= PitchDia_P3) Then
                    ' Same branch table as in the other two passes; only the distances differ.
                    TANGENT_LENGTH_P1_P2 = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
                    TANGENT_LENGTH_P1_P2_sqr = Math.Atan(TANGENT_LENGTH_P1_P2 / Math.Sqrt(-TANGENT_LENGTH_P1_P2 * TANGENT_LENGTH_P1_P2 + 1)) * (180 / Math.PI)

                    If PitchDia_P1 >= PitchDia_P2 Then
                        TANGENT_LENGTH_P2_P3 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                        TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                        ' Foul case detection starts
                        If PitchDia_P3 >= PitchDia_P1 Then
                            TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)
                            ' Foul case detection ends

                            out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                            out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                            out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)

                        ElseIf PitchDia_P3 < PitchDia_P1 Then

                            TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)


                            out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                            out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                            'FOR INTERNAL -ve SIGN
                            out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)
                        End If

                    ElseIf PitchDia_P2 > PitchDia_P1 Then
                        TANGENT_LENGTH_P2_P3 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                        TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                        ' Foul case detection starts
                        If PitchDia_P3 >= PitchDia_P1 Then
                            TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                            out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                            out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                            'FOR INTERNAL -ve SIGN
                            out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)
                        ElseIf PitchDia_P3 < PitchDia_P1 Then
                            TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                            out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                            out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P2_sqr)
                            'FOR INTERNAL -ve SIGN
                            out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr - TANGENT_LENGTH_P1_P2_sqr)
                        End If
                    End If
                ElseIf PitchDia_P2 < PitchDia_P3 Then
                    TANGENT_LENGTH_P1_P2 = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
                    TANGENT_LENGTH_P1_P2_sqr = Math.Atan(TANGENT_LENGTH_P1_P2 / Math.Sqrt(-TANGENT_LENGTH_P1_P2 * TANGENT_LENGTH_P1_P2 + 1)) * (180 / Math.PI)

                    If PitchDia_P1 >= PitchDia_P2 Then
                        TANGENT_LENGTH_P2_P3 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                        TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                        ' Foul case detection starts
                        If PitchDia_P3 >= PitchDia_P1 Then
                            TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                            out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                            out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)

                            out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)

                        ElseIf PitchDia_P3 < PitchDia_P1 Then
                            TANGENT_LENGTH_P1_P3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                            out_ArcOfContact_P1 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 + TANGENT_LENGTH_P1_P3_sqr)
                            out_ArcOfContact_P2 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)
                            out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)
                        End If

                    ElseIf PitchDia_P2 > PitchDia_P1 Then
                        TANGENT_LENGTH_P2_P3 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                        TANGENT_LENGTH_P2_P3_sqr = Math.Atan(TANGENT_LENGTH_P2_P3 / Math.Sqrt(-TANGENT_LENGTH_P2_P3 * TANGENT_LENGTH_P2_P3 + 1)) * (180 / Math.PI)

                        ' Foul case detection starts
                        If PitchDia_P3 >= PitchDia_P1 Then
                            TANGENT_LENGTH_P1_P3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            TANGENT_LENGTH_P1_P3_sqr = Math.Atan(TANGENT_LENGTH_P1_P3 / Math.Sqrt(-TANGENT_LENGTH_P1_P3 * TANGENT_LENGTH_P1_P3 + 1)) * (180 / Math.PI)

                            out_ArcOfContact_P1 = Val(180 - TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P1_P2 - TANGENT_LENGTH_P1_P3_sqr)
                            out_ArcOfContact_P2 = Val(180 + TANGENT_LENGTH_P2_P3_sqr - OPERATING_ANGLE_P2_P3 - TANGENT_LENGTH_P1_P2_sqr)

                            out_ArcOfContact_P3 = Val(OPERATING_ANGLE_P1_P2 + OPERATING_ANGLE_P2_P3 + TANGENT_LENGTH_P1_P3_sqr + TANGENT_LENGTH_P1_P2_sqr)
                        End If
                    End If

                End If


                ' Arcs and spans are formed exactly as in the growing phase.
                ArcLengthPulley1_P1_P3 = Val((PitchDia_P1 / 2) * (out_ArcOfContact_P1 * (Math.PI / 180)))
                ArcLengthPulley2_P1_P2 = Val((PitchDia_P2 / 2) * (out_ArcOfContact_P2 * (Math.PI / 180)))
                ArcLengthPulley3_P2_P3 = Val((PitchDia_P3 / 2) * (out_ArcOfContact_P3 * (Math.PI / 180)))

                TandCLenP1_P2 = Val(CD_12 * Math.Cos(TANGENT_LENGTH_P2_P3_sqr * (Math.PI / 180)))
                TandCLenP2_P3 = Val(CD_23 * Math.Cos(TANGENT_LENGTH_P1_P2_sqr * (Math.PI / 180)))
                TandCLenP1_P3 = Val(CD_13 * Math.Cos(TANGENT_LENGTH_P1_P3_sqr * (Math.PI / 180)))

                ' This length is tested after the step below, so on exit the distance is 0.1 below
                ' the one whose length fell under the target. Example: a length of 1250.2 at CD_13
                ' = 400.0 against a target of 1251 ends the loop with CD_13 = 399.9.
                dOverallPitchLength = Val(ArcLengthPulley1_P1_P3 + ArcLengthPulley2_P1_P2 + ArcLengthPulley3_P2_P3 + TandCLenP1_P2 + TandCLenP2_P3 + TandCLenP1_P3)
                ' till here now we get dOverAllPitchlength
                'while calculating get CBL in case1 and in 2 if length calculated is > max BL.
                ' which growth value to be added will decide in the while for insufficient case.
                If CD13Flag = 1 Then
                    ' As in the growing loop, CD13Flag is checked first when both flags are 1.
                    CD_13 = CD_13 - 0.1
                ElseIf CD23Flag = 1 Then
                    CD_23 = CD_23 - 0.1
                End If
            End While
        End If
        ' Only the stepped distance is returned. When neither CD flag is 1, nothing is assigned
        ' and the function returns Double's default of 0.
        If flag = 0 Then
            If CD13Flag = 1 Then
                getCD_3 = CD_13
            ElseIf CD23Flag = 1 Then
                getCD_3 = CD_23
            End If
        End If


        ' The last computed length, or CalBeltPitchLen if the shrinking phase began but its loop
        ' did not run; the caller reads it alongside the returned distance.
        out_BeltPitchLength = dOverallPitchLength
    End Function
End Module
