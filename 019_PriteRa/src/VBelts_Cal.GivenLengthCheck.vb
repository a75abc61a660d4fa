' Checks a given belt pitch length against a three-pulley V-belt layout and records failure codes.
' Criteria_2 copies its inputs into module-level out_ variables, computes minimum centre
' distances, and flags codes 6 and 7 when the given 1-2 or 1-3 distance is too small. It then
' checks the given length against the length needed at the minimum 2-3 spacing and against the
' maximum length. Only when no code has been recorded does it solve the 2-3 distance and run the
' foul checks.
Partial Module VBelts_Cal
    Dim BT, BL_max, MinCD_12, MinCD_13, MinCD_23, FoulLength As Double


    Public Function Criteria_2(ByVal t2StdChoosen As Short, t2GrooveProfile As Short, ByVal t2SectionID As Short, ByVal t2PitchDiameter_P1 As Double, ByVal t2PitchDiameter_P2 As Double, ByVal t2PitchDiameter_P3 As Double, ByVal t2CenterDistance12 As Double, ByVal t2CenterDistance13 As Double, ByVal t2CDFlag13 As Integer, ByVal t2CDFlag23 As Integer, ByVal t2out_BeltPitchLength As Double)
        out_PitchDiameter_P1 = t2PitchDiameter_P1 : out_PitchDiameter_P2 = t2PitchDiameter_P2 : out_PitchDiameter_P3 = t2PitchDiameter_P3 : out_CenterDistance_12 = t2CenterDistance12 : out_CenterDistance_13 = t2CenterDistance13

        ' Minimum distance is 0.55 times the diameter sum plus BT. For example, diameters 100 and
        ' 200 with BT at 0 give 165.
        MinCD_12 = 0.55 * (t2PitchDiameter_P1 + out_PitchDiameter_P2) + BT
        MinCD_13 = 0.55 * (t2PitchDiameter_P1 + out_PitchDiameter_P3) + BT
        MinCD_23 = 0.55 * (out_PitchDiameter_P2 + out_PitchDiameter_P3) + BT

        ' Codes are appended with a "##" separator, so codes 6 and 12 give "6##12##".
        If MinCD_12 > t2CenterDistance12 Then
            FailureNumber = 6 : FailureString = FailureString & FailureNumber & "##"
        End If

        If MinCD_13 > t2CenterDistance13 Then
            FailureNumber = 7 : FailureString = FailureString & FailureNumber & "##"
        End If

        BL_max = GetMaxBeltLength(t2StdChoosen, t2SectionID, t2GrooveProfile)

        out_BeltPitchLength = t2out_BeltPitchLength
        ' Seeding the 2-3 distance with its minimum makes beltLengthBF the length needed at the
        ' tightest spacing.
        out_CenterDistance_23 = MinCD_23

        Dim beltLengthBF As Double = getCBL_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3)
        out_stdBeltPitchLength = getStdCBL(t2StdChoosen, t2GrooveProfile, t2SectionID, beltLengthBF, BL_max)

        ' When the given length is too short, code 12 is recorded and the computed length replaces
        ' it.
        If beltLengthBF > out_BeltPitchLength Then
            FailureNumber = 12 : FailureString = FailureString & FailureNumber & "##" : out_BeltPitchLength = beltLengthBF
        End If

        If out_BeltPitchLength > BL_max Then
            FailureNumber = 2 : FailureString = FailureString & FailureNumber & "##" : out_BeltPitchLength = beltLengthBF
        End If

        ' FailureString is not cleared here, so codes from earlier calls also block these checks.
        If FailureString = "" Then
            t2CDFlag13 = 0 : t2CDFlag23 = 1
            out_CenterDistance_23 = getCD_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_BeltPitchLength, t2CDFlag13, t2CDFlag23, t2StdChoosen, t2SectionID, t2GrooveProfile, MinCD_23, MinCD_13, out_BeltPitchLength, 2)
            FoulLength = getFoulLength(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13)
            ' A value of -1 skips both foul tests.
            If Not FoulLength = -1 Then
                If FoulLength = 0 Then
                    FailureNumber = 11 : FailureString = FailureString & FailureNumber & "##"
                ElseIf Not FoulLength = 0 Then
                    If FoulLength < out_OutsideDiameter_P1 / 2 Then
                        FailureNumber = 10 : FailureString = FailureString & FailureNumber & "##"
                    End If
                End If
            End If
        End If
    End Function
End Module
