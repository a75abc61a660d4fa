Partial Module SpurGearAdv_Cal
    ''' <summary>
    ''' Copies the module-level calculation results into the output structure. Each value that is
    ''' infinite or NaN is replaced by 0, and the others are formatted to a fixed precision. The
    ''' method also adds failure codes for out-of-range geometry and checks that the involute
    ''' profile of both gears can be built.
    ''' </summary>
    Private Function GetOutputs_All_AdvanceCalculations(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs, ByVal sCalFlag As Short) As clsSpurGearC.Struct_SpurGearOutPuts
        ' Any runtime error, such as a bad index or conversion, jumps to ErrorHandler and leaves
        ' the function result unassigned.
        On Error GoTo ErrorHandler
        ' CalFlag is reset on every call before any result is copied.
        CalFlag = 0

        Select Case inputs.SC
            Case 1

                Select Case inputs.SC2
                    Case 1
                        ' The check passes only when both bending safety factors are at least 1;
                        ' exactly 1.0 passes. This line only raises Str_flag, so a failing case
                        ' depends on Str_flag already being 0 on entry.
                        If FS_Pinbend >= 1 And FS_Gearbend >= 1 Then
                            Str_flag = 1
                        End If
                        If Str_flag = 0 Then
                            outputs.txtStrCheck = False
                        ElseIf Str_flag = 1 Then
                            outputs.txtStrCheck = True
                        End If
                        ' Every output below follows the same rule: an infinite or NaN result, for
                        ' example from a division by zero upstream, is shown as 0 instead of being
                        ' formatted.
                        If Double.IsInfinity(F_PinAllow) Or Double.IsNaN(F_PinAllow) Then
                            outputs.txtAllLoad1 = 0
                        Else
                            ' The allowable loads are formatted to four decimals through
                            ' regionalObj. The tangential force, the derived forces and the
                            ' circular speed below are stored as raw numbers instead.
                            outputs.txtAllLoad1 = regionalObj.FormatNumber(F_PinAllow, "0.0000")
                        End If

                        If Double.IsInfinity(F_GearAllow) Or Double.IsNaN(F_GearAllow) Then
                            outputs.txtAllLoad2 = 0
                        Else
                            outputs.txtAllLoad2 = regionalObj.FormatNumber(F_GearAllow, "0.0000")
                        End If

                        ' These are the same values tested in the Str_flag check above. A factor
                        ' such as 0.99996 fails that check but is shown here as 1.0000 after
                        ' rounding to four decimals.
                        If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then
                            outputs.txtStrFact1 = 0
                        Else
                            outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.0000")
                        End If

                        If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then
                            outputs.txtStrFact2 = 0
                        Else
                            outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.0000")
                        End If

                        ' Ft_pin feeds all four force outputs in this branch. If it is infinite or
                        ' NaN, each derived force also fails its own test and is shown as 0.
                        If Double.IsInfinity(Ft_pin) Or Double.IsNaN(Ft_pin) Then
                            outputs.txtTanForce = 0
                        Else
                            outputs.txtTanForce = Ft_pin
                        End If

                        ' The angle is converted from degrees to radians before Math.Tan. For
                        ' Ft_pin = 1000 and Alpha_wt = 20, the radial force is 1000 × 0.3640 ≈
                        ' 364.0.
                        If Double.IsInfinity((Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Or Double.IsNaN((Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Then
                            outputs.txtRadForce = 0
                        Else
                            outputs.txtRadForce = (Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))
                        End If

                        ' For a spur gear Beta is 0, so the axial force is 0. For Beta = 15 and
                        ' Ft_pin = 1000 it is 1000 × 0.2679 ≈ 267.9.
                        If Double.IsInfinity((Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Or Double.IsNaN((Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Then
                            outputs.txtAxilForce = 0
                        Else
                            outputs.txtAxilForce = (Ft_pin * Math.Tan(Beta * 0.017453292519943295))
                        End If

                        ' Dividing by both cosines lifts the tangential force onto the tooth
                        ' normal. For Ft_pin = 1000, Alpha_w = 20 and Beta = 15, this is 1000 /
                        ' (0.9397 × 0.9659) ≈ 1101.7. The result becomes infinite, and is shown as
                        ' 0, when either angle is 90.
                        If Double.IsInfinity(Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Or Double.IsNaN(Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Then
                            outputs.txtNormalForce = 0
                        Else
                            outputs.txtNormalForce = Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))
                        End If

                        ' v goes into the circular speed field as a raw number, with no
                        ' formatting.
                        If Double.IsInfinity(v) Or Double.IsNaN(v) Then
                            outputs.txtCircV = 0
                        Else
                            outputs.txtCircV = v
                        End If

                    Case 2
                        ' This True can still be replaced by False near the end of the method when
                        ' FailureString is not empty.
                        outputs.txtStrCheck = True

                        ' The allowable value is the limit divided by the safety factor. For
                        ' example 300 / 1.5 = 200. A safety factor of 0 makes the result infinite,
                        ' so it is shown as 0.
                        If Double.IsInfinity(Sigma_Flim1 / FS_Pinbend) Or Double.IsNaN(Sigma_Flim1 / FS_Pinbend) Then
                            outputs.txtAllLoad1 = 0
                        Else
                            outputs.txtAllLoad1 = regionalObj.FormatNumber(Sigma_Flim1 / FS_Pinbend, "0.0000")
                        End If

                        If Double.IsInfinity(Sigma_Flim2 / FS_Gearbend) Or Double.IsNaN(Sigma_Flim2 / FS_Gearbend) Then
                            outputs.txtAllLoad2 = 0
                        Else
                            outputs.txtAllLoad2 = regionalObj.FormatNumber(Sigma_Flim2 / FS_Gearbend, "0.0000")
                        End If

                        ' This branch also shows the raw bending limits next to the allowable
                        ' loads derived from them. The case 1 branch does not write these two
                        ' fields.
                        If Double.IsInfinity(Sigma_Flim1) Or Double.IsNaN(Sigma_Flim1) Then
                            outputs.txtMV1 = 0
                        Else
                            outputs.txtMV1 = regionalObj.FormatNumber(Sigma_Flim1, "0.0000")
                        End If

                        If Double.IsInfinity(Sigma_Flim2) Or Double.IsNaN(Sigma_Flim2) Then
                            outputs.txtMV2 = 0
                        Else
                            outputs.txtMV2 = regionalObj.FormatNumber(Sigma_Flim2, "0.0000")
                        End If

                        If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then
                            outputs.txtStrFact1 = 0
                        Else
                            outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.0000")
                        End If

                        If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then
                            outputs.txtStrFact2 = 0
                        Else
                            outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.0000")
                        End If

                        ' From here the force and speed outputs repeat the case 1 formulas, so a
                        ' change to one branch has to be made in both.
                        If Double.IsInfinity(Ft_pin) Or Double.IsNaN(Ft_pin) Then
                            outputs.txtTanForce = 0
                        Else
                            outputs.txtTanForce = Ft_pin
                        End If

                        If Double.IsInfinity((Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Or Double.IsNaN((Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Then
                            outputs.txtRadForce = 0
                        Else
                            outputs.txtRadForce = (Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))
                        End If

                        If Double.IsInfinity((Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Or Double.IsNaN((Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Then
                            outputs.txtAxilForce = 0
                        Else
                            outputs.txtAxilForce = (Ft_pin * Math.Tan(Beta * 0.017453292519943295))
                        End If

                        If Double.IsInfinity(Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Or Double.IsNaN(Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Then
                            outputs.txtNormalForce = 0
                        Else
                            outputs.txtNormalForce = Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))
                        End If

                        If Double.IsInfinity(v) Or Double.IsNaN(v) Then
                            outputs.txtCircV = 0
                        Else
                            outputs.txtCircV = v
                        End If
                End Select

            ' Under SC 3 the factor outputs from here to the end of the stdChoosen block are
            ' written for every SC2 value, before the SC2-specific strength fields.
            Case 3

                ' The 1 and 2 face load fields hold two different factors, KH_beta and KF_beta,
                ' rather than one value per gear.
                If Double.IsInfinity(KH_beta) Or Double.IsNaN(KH_beta) Then
                    outputs.txtFaceLoadFact1 = 0
                Else
                    outputs.txtFaceLoadFact1 = regionalObj.FormatNumber(KH_beta, "0.0000")
                End If

                If Double.IsInfinity(KF_beta) Or Double.IsNaN(KF_beta) Then
                    outputs.txtFaceLoadFact2 = 0
                Else
                    outputs.txtFaceLoadFact2 = regionalObj.FormatNumber(KF_beta, "0.0000")
                End If

                If Double.IsInfinity(KV) Or Double.IsNaN(KV) Then
                    outputs.txtDynaFact1 = 0
                Else
                    outputs.txtDynaFact1 = regionalObj.FormatNumber(KV, "0.0000")
                End If

                ' The same KV value fills both dynamic factor fields.
                If Double.IsInfinity(KV) Or Double.IsNaN(KV) Then
                    outputs.txtDynaFact2 = 0
                Else
                    outputs.txtDynaFact2 = regionalObj.FormatNumber(KV, "0.0000")
                End If

                If Double.IsInfinity(ZE) Or Double.IsNaN(ZE) Then
                    outputs.txtFactEle = 0
                Else
                    outputs.txtFactEle = regionalObj.FormatNumber(ZE, "0.0000")
                End If

                ' There is one work-hardening field, and only ZW1 is written to it.
                If Double.IsInfinity(ZW1) Or Double.IsNaN(ZW1) Then
                    outputs.txtFactWorkHard = 0
                Else
                    outputs.txtFactWorkHard = regionalObj.FormatNumber(ZW1, "0.0000")
                End If

                If Double.IsInfinity(ZNT1) Or Double.IsNaN(ZNT1) Then
                    outputs.txtFactCLife1 = 0
                Else
                    ' The life factors ZNT are shown to three decimals, while most other factors
                    ' use four.
                    outputs.txtFactCLife1 = regionalObj.FormatNumber(ZNT1, "0.000")
                End If

                If Double.IsInfinity(ZNT2) Or Double.IsNaN(ZNT2) Then
                    outputs.txtFactCLife2 = 0
                Else
                    outputs.txtFactCLife2 = regionalObj.FormatNumber(ZNT2, "0.000")
                End If

                If Double.IsInfinity(YNT_1) Or Double.IsNaN(YNT_1) Then
                    outputs.txtFactBLife1 = 0
                Else
                    outputs.txtFactBLife1 = regionalObj.FormatNumber(YNT_1, "0.0000")
                End If

                If Double.IsInfinity(YNT_2) Or Double.IsNaN(YNT_2) Then
                    outputs.txtFactBLife2 = 0
                Else
                    outputs.txtFactBLife2 = regionalObj.FormatNumber(YNT_2, "0.0000")
                End If

                ' Standards 2, 3 and 4 fill the full factor set. Standard 1 fills only the zone
                ' and form factors, from Z_Geo and Y_J. Any other value leaves all of these fields
                ' untouched.
                If inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
                    ' ZH goes into txtFactZone here. Under standard 1, Z_Geo goes into the same
                    ' field, so what it holds depends on stdChoosen.
                    If Double.IsInfinity(ZH) Or Double.IsNaN(ZH) Then
                        outputs.txtFactZone = 0
                    Else
                        outputs.txtFactZone = regionalObj.FormatNumber(ZH, "0.0000")
                    End If

                    If Double.IsInfinity(Z_sigma) Or Double.IsNaN(Z_sigma) Then
                        outputs.txtFactCRF = 0
                    Else
                        outputs.txtFactCRF = regionalObj.FormatNumber(Z_sigma, "0.0000")
                    End If

                    If Double.IsInfinity(Zlub1) Or Double.IsNaN(Zlub1) Then
                        outputs.txtFactLubri = 0
                    Else
                        outputs.txtFactLubri = regionalObj.FormatNumber(Zlub1, "0.0000")
                    End If
                    If Double.IsInfinity(Zlub2) Or Double.IsNaN(Zlub2) Then
                        outputs.txtFactLubri2 = 0
                    Else
                        outputs.txtFactLubri2 = regionalObj.FormatNumber(Zlub2, "0.0000")
                    End If

                    ' There is one velocity factor field, and only zv1 reaches it.
                    If Double.IsInfinity(zv1) Or Double.IsNaN(zv1) Then
                        outputs.txtFactVelocity = 0
                    Else
                        outputs.txtFactVelocity = regionalObj.FormatNumber(zv1, "0.0000")
                    End If

                    If Double.IsInfinity(ZS1) Or Double.IsNaN(ZS1) Then
                        outputs.txtFactSize1 = 0
                    Else
                        outputs.txtFactSize1 = regionalObj.FormatNumber(ZS1, "0.0000")
                    End If
                    If Double.IsInfinity(ZS2) Or Double.IsNaN(ZS2) Then
                        outputs.txtFactSize2 = 0
                    Else
                        outputs.txtFactSize2 = regionalObj.FormatNumber(ZS2, "0.0000")
                    End If

                    If Double.IsInfinity(Ydelta_1) Or Double.IsNaN(Ydelta_1) Then
                        outputs.txtFactBNSF1 = 0
                    Else
                        outputs.txtFactBNSF1 = regionalObj.FormatNumber(Ydelta_1, "0.0000")
                    End If
                    If Double.IsInfinity(Ydelta_2) Or Double.IsNaN(Ydelta_2) Then
                        outputs.txtFactBNSF2 = 0
                    Else
                        outputs.txtFactBNSF2 = regionalObj.FormatNumber(Ydelta_2, "0.0000")
                    End If

                    If Double.IsInfinity(KH_alpha) Or Double.IsNaN(KH_alpha) Then
                        outputs.txtTransLoadFact1 = 0
                    Else
                        outputs.txtTransLoadFact1 = regionalObj.FormatNumber(KH_alpha, "0.0000")
                    End If
                    ' KF_alpha is formatted to three decimals, while KH_alpha above uses four.
                    If Double.IsInfinity(KF_alpha) Or Double.IsNaN(KF_alpha) Then
                        outputs.txtTransLoadFact2 = 0
                    Else
                        outputs.txtTransLoadFact2 = regionalObj.FormatNumber(KF_alpha, "0.000")
                    End If

                    ' Under standards 2 to 4 each gear gets its own form factor, YFa1 and YFa2.
                    ' Standard 1 fills both fields from the single Y_J below.
                    If Double.IsInfinity(YFa1) Or Double.IsNaN(YFa1) Then
                        outputs.txtFactBForm1 = 0
                    Else
                        outputs.txtFactBForm1 = regionalObj.FormatNumber(YFa1, "0.0000")
                    End If

                    If Double.IsInfinity(YFa2) Or Double.IsNaN(YFa2) Then
                        outputs.txtFactBForm2 = 0
                    Else
                        outputs.txtFactBForm2 = regionalObj.FormatNumber(YFa2, "0.0000")
                    End If

                    If Double.IsInfinity(YSa1) Or Double.IsNaN(YSa1) Then
                        outputs.txtFactBSCF1 = 0
                    Else
                        outputs.txtFactBSCF1 = regionalObj.FormatNumber(YSa1, "0.0000")
                    End If

                    If Double.IsInfinity(YSa2) Or Double.IsNaN(YSa2) Then
                        outputs.txtFactBSCF2 = 0
                    Else
                        outputs.txtFactBSCF2 = regionalObj.FormatNumber(YSa2, "0.0000")
                    End If

                    If Double.IsInfinity(Y_beta) Or Double.IsNaN(Y_beta) Then
                        outputs.txtFactBHelixAng = 0
                    Else
                        outputs.txtFactBHelixAng = regionalObj.FormatNumber(Y_beta, "0.0000")
                    End If

                    If Double.IsInfinity(Y_sigma) Or Double.IsNaN(Y_sigma) Then
                        outputs.txtFactBCR = 0
                    Else
                        outputs.txtFactBCR = regionalObj.FormatNumber(Y_sigma, "0.0000")
                    End If

                    ' Deviation values are divided by 1000 for display, so 12 is shown as 0.012.
                    ' They are stored unformatted.
                    If Double.IsInfinity(FH_beta / 1000) Or Double.IsNaN(FH_beta / 1000) Then
                        outputs.txtHelixSlopeDeviation = 0
                    Else
                        outputs.txtHelixSlopeDeviation = FH_beta / 1000
                    End If

                    If Double.IsInfinity(F_bx / 1000) Or Double.IsNaN(F_bx / 1000) Then
                        outputs.txtMisalignmentBefore = 0
                    Else
                        outputs.txtMisalignmentBefore = F_bx / 1000
                    End If

                    If Double.IsInfinity(F_by / 1000) Or Double.IsNaN(F_by / 1000) Then
                        outputs.txtMisalignmentAfter = 0
                    Else
                        outputs.txtMisalignmentAfter = F_by / 1000
                    End If
                    If Double.IsInfinity(fptP / 1000) Or Double.IsNaN(fptP / 1000) Then
                        outputs.txtAxialPitchDeviationP = 0
                    Else
                        outputs.txtAxialPitchDeviationP = fptP / 1000
                    End If

                    If Double.IsInfinity(fptG / 1000) Or Double.IsNaN(fptG / 1000) Then
                        outputs.txtAxialPitchDeviationG = 0
                    Else
                        outputs.txtAxialPitchDeviationG = fptG / 1000
                    End If

                    If Double.IsInfinity(fpbP / 1000) Or Double.IsNaN(fpbP / 1000) Then
                        outputs.txtBasePitchDeviationP = 0
                    Else
                        outputs.txtBasePitchDeviationP = fpbP / 1000
                    End If

                    If Double.IsInfinity(fpbG / 1000) Or Double.IsNaN(fpbG / 1000) Then
                        outputs.txtBasePitchDeviationG = 0
                    Else
                        outputs.txtBasePitchDeviationG = fpbG / 1000
                    End If

                    If Double.IsInfinity(Z_beta) Or Double.IsNaN(Z_beta) Then
                        outputs.txtFactHelixAng = 0
                    Else
                        outputs.txtFactHelixAng = regionalObj.FormatNumber(Z_beta, "0.0000")
                    End If

                    If Double.IsInfinity(YX1) Or Double.IsNaN(YX1) Then
                        outputs.txtFactBSize1 = 0
                    Else
                        outputs.txtFactBSize1 = regionalObj.FormatNumber(YX1, "0.0000")
                    End If
                    If Double.IsInfinity(YX2) Or Double.IsNaN(YX2) Then
                        outputs.txtFactBSize2 = 0
                    Else
                        outputs.txtFactBSize2 = regionalObj.FormatNumber(YX2, "0.0000")
                    End If

                    If Double.IsInfinity(ZS1) Or Double.IsNaN(ZS1) Then
                        outputs.txtFactSize1 = 0
                    Else
                        outputs.txtFactSize1 = regionalObj.FormatNumber(ZS1, "0.0000")
                    End If
                    If Double.IsInfinity(ZS2) Or Double.IsNaN(ZS2) Then
                        outputs.txtFactSize2 = 0
                    Else
                        outputs.txtFactSize2 = regionalObj.FormatNumber(ZS2, "0.0000")
                    End If

                    ' There is one roughness field, and only ZR1 is written to it.
                    If Double.IsInfinity(ZR1) Or Double.IsNaN(ZR1) Then
                        outputs.txtFactRoughness = 0
                    Else
                        outputs.txtFactRoughness = regionalObj.FormatNumber(ZR1, "0.0000")
                    End If
                ElseIf inputs.stdChoosen = 1 Then

                    ' Z_Geo fills the same zone field that ZH fills under standards 2 to 4.
                    If Double.IsInfinity(Z_Geo) Or Double.IsNaN(Z_Geo) Then
                        outputs.txtFactZone = 0
                    Else
                        outputs.txtFactZone = regionalObj.FormatNumber(Z_Geo, "0.0000")
                    End If

                    ' Under standard 1 the single Y_J value is written to the form factor of both
                    ' pinion and gear.
                    If Double.IsInfinity(Y_J) Or Double.IsNaN(Y_J) Then
                        outputs.txtFactBForm1 = 0
                    Else
                        outputs.txtFactBForm1 = regionalObj.FormatNumber(Y_J, "0.0000")
                    End If
                    If Double.IsInfinity(Y_J) Or Double.IsNaN(Y_J) Then
                        outputs.txtFactBForm2 = 0
                    Else
                        outputs.txtFactBForm2 = regionalObj.FormatNumber(Y_J, "0.0000")
                    End If
                End If

                ' The SC 3 allowable stresses and safety factors are shown to two decimals, not
                ' the four used under SC 1.
                If inputs.SC2 = 1 Then
                    ' Str_flag is read here but not set anywhere under SC 3 in this method, so it
                    ' carries the value left by earlier code. Unlike the SC 1 check, any nonzero
                    ' value counts as a pass.
                    If Str_flag = 0 Then
                        outputs.txtStrCheck = False
                    Else
                        outputs.txtStrCheck = True
                    End If

                    ' N_E1 is stored unformatted, and only the SC2 = 1 branch writes it.
                    If Double.IsInfinity(N_E1) Or Double.IsNaN(N_E1) Then
                        outputs.txtResSpd = 0
                    Else
                        outputs.txtResSpd = N_E1
                    End If

                    If Double.IsInfinity(Sigma_FP1) Or Double.IsNaN(Sigma_FP1) Then
                        outputs.txtAllLoad1 = 0
                    Else
                        ' Sigma_FP and sigma_HP are displayed as computed upstream. They are not
                        ' divided by the safety factor here, unlike the SC 1 case 2 branch.
                        outputs.txtAllLoad1 = regionalObj.FormatNumber(Sigma_FP1, "0.00")
                    End If
                    If Double.IsInfinity(Sigma_FP2) Or Double.IsNaN(Sigma_FP2) Then
                        outputs.txtAllLoad2 = 0
                    Else
                        outputs.txtAllLoad2 = regionalObj.FormatNumber(Sigma_FP2, "0.00")
                    End If

                    ' The contact allowables go into txtAllLoadP1 and txtAllLoadP2, next to the
                    ' bending allowables in txtAllLoad1 and txtAllLoad2.
                    If Double.IsInfinity(sigma_HP1) Or Double.IsNaN(sigma_HP1) Then
                        outputs.txtAllLoadP1 = 0
                    Else
                        outputs.txtAllLoadP1 = regionalObj.FormatNumber(sigma_HP1, "0.00")
                    End If

                    If Double.IsInfinity(sigma_HP2) Or Double.IsNaN(sigma_HP2) Then
                        outputs.txtAllLoadP2 = 0
                    Else
                        outputs.txtAllLoadP2 = regionalObj.FormatNumber(sigma_HP2, "0.00")
                    End If

                    If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then
                        outputs.txtStrFact1 = 0
                    Else
                        outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.00")
                    End If

                    If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then
                        outputs.txtStrFact2 = 0
                    Else
                        outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.00")
                    End If

                    ' The pitting safety factors are written only under SC 3. Like the bending
                    ' factors, they use two decimals.
                    If Double.IsInfinity(FS_PinPit) Or Double.IsNaN(FS_PinPit) Then
                        outputs.txtFactRpitting1 = 0
                    Else
                        outputs.txtFactRpitting1 = regionalObj.FormatNumber(FS_PinPit, "0.00")
                    End If

                    If Double.IsInfinity(FS_gearPit) Or Double.IsNaN(FS_gearPit) Then
                        outputs.txtFactRpitting2 = 0
                    Else
                        outputs.txtFactRpitting2 = regionalObj.FormatNumber(FS_gearPit, "0.00")
                    End If

                ElseIf inputs.SC2 = 2 Then
                    If Str_flag = 0 Then
                        outputs.txtStrCheck = False
                    Else
                        outputs.txtStrCheck = True
                    End If
                    outputs.txtStrCheck = True

                    If Double.IsInfinity(Sigma_FP1) Or Double.IsNaN(Sigma_FP1) Then
                        outputs.txtAllLoad1 = 0
                    Else
                        outputs.txtAllLoad1 = regionalObj.FormatNumber(Sigma_FP1, "0.00")
                    End If
                    If Double.IsInfinity(Sigma_FP2) Or Double.IsNaN(Sigma_FP2) Then
                        outputs.txtAllLoad2 = 0
                    Else
                        outputs.txtAllLoad2 = regionalObj.FormatNumber(Sigma_FP2, "0.00")
                    End If

                    If Double.IsInfinity(sigma_HP1) Or Double.IsNaN(sigma_HP1) Then
                        outputs.txtAllLoadP1 = 0
                    Else
                        outputs.txtAllLoadP1 = regionalObj.FormatNumber(sigma_HP1, "0.00")
                    End If

                    If Double.IsInfinity(sigma_HP2) Or Double.IsNaN(sigma_HP2) Then
                        outputs.txtAllLoadP2 = 0
                    Else
                        outputs.txtAllLoadP2 = regionalObj.FormatNumber(sigma_HP2, "0.00")
                    End If

                    ' The bending limits keep four decimals, while the allowables beside them use
                    ' two.
                    If Double.IsInfinity(Sigma_Flim1) Or Double.IsNaN(Sigma_Flim1) Then
                        outputs.txtMV1 = 0
                    Else
                        outputs.txtMV1 = regionalObj.FormatNumber(Sigma_Flim1, "0.0000")
                    End If

                    If Double.IsInfinity(Sigma_Flim2) Or Double.IsNaN(Sigma_Flim2) Then
                        outputs.txtMV2 = 0
                    Else
                        outputs.txtMV2 = regionalObj.FormatNumber(Sigma_Flim2, "0.0000")
                    End If

                    ' The contact limits Sigma_Hlim1 and Sigma_Hlim2 are written only in this
                    ' branch.
                    If Double.IsInfinity(Sigma_Hlim1) Or Double.IsNaN(Sigma_Hlim1) Then
                        outputs.txtMV1_Contact = 0
                    Else
                        outputs.txtMV1_Contact = regionalObj.FormatNumber(Sigma_Hlim1, "0.0000")
                    End If

                    If Double.IsInfinity(Sigma_Hlim2) Or Double.IsNaN(Sigma_Hlim2) Then
                        outputs.txtMV2_contact = 0
                    Else
                        outputs.txtMV2_contact = regionalObj.FormatNumber(Sigma_Hlim2, "0.0000")
                    End If

                    If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then
                        outputs.txtStrFact1 = 0
                    Else
                        outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.00")
                    End If

                    If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then
                        outputs.txtStrFact2 = 0
                    Else
                        outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.00")
                    End If

                    If Double.IsInfinity(FS_PinPit) Or Double.IsNaN(FS_PinPit) Then
                        outputs.txtFactRpitting1 = 0
                    Else
                        outputs.txtFactRpitting1 = regionalObj.FormatNumber(FS_PinPit, "0.00")
                    End If

                    If Double.IsInfinity(FS_gearPit) Or Double.IsNaN(FS_gearPit) Then
                        outputs.txtFactRpitting2 = 0
                    Else
                        outputs.txtFactRpitting2 = regionalObj.FormatNumber(FS_gearPit, "0.00")
                    End If

                End If
                ' The force and speed outputs are shared by both SC2 branches of SC 3. They use
                ' the same formulas as the SC 1 branches.
                If Double.IsInfinity(Ft_pin) Or Double.IsNaN(Ft_pin) Then
                    outputs.txtTanForce = 0
                Else
                    outputs.txtTanForce = Ft_pin
                End If

                If Double.IsInfinity((Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Or Double.IsNaN((Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Then
                    outputs.txtRadForce = 0
                Else
                    outputs.txtRadForce = (Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))
                End If

                If Double.IsInfinity((Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Or Double.IsNaN((Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Then
                    outputs.txtAxilForce = 0
                Else
                    outputs.txtAxilForce = (Ft_pin * Math.Tan(Beta * 0.017453292519943295))
                End If

                If Double.IsInfinity(Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Or Double.IsNaN(Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Then
                    outputs.txtNormalForce = 0
                Else
                    outputs.txtNormalForce = Ft_pin / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))
                End If

                If Double.IsInfinity(v) Or Double.IsNaN(v) Then
                    outputs.txtCircV = 0
                Else
                    outputs.txtCircV = v
                End If


        End Select

        ' The gear ratio is the gear teeth over the pinion teeth, so 40 / 20 gives 2.0000. A zero
        ' pinion count gives Infinity, or NaN when both counts are 0, and is shown as 0.
        u_Act = Z2 / Z1
        If Double.IsInfinity(u_Act) Or Double.IsNaN(u_Act) Then
            outputs.txtAGearRatio1 = 0
        Else
            outputs.txtAGearRatio1 = regionalObj.FormatNumber(u_Act, "0.0000")
        End If

        ' a_given goes into the centre-distance field as a raw number.
        If Double.IsInfinity(a_given) Or Double.IsNaN(a_given) Then
            outputs.cboCentDist = 0
        Else
            outputs.cboCentDist = a_given
        End If

        ' FV_Renamed 1 and 2 fill the face widths in the same way. Any other value leaves these
        ' fields unset.
        If inputs.FV_Renamed = 1 Then
            ' Face widths are copied raw. Only their ratios to the pitch diameters go through
            ' FormatNumber.
            If Double.IsInfinity(b1) Or Double.IsNaN(b1) Then
                outputs.txtFaceW1 = 0
            Else
                outputs.txtFaceW1 = b1
            End If

            If Double.IsInfinity(b2) Or Double.IsNaN(b2) Then
                outputs.txtFaceW2 = 0
            Else
                outputs.txtFaceW2 = b2
            End If

            ' Face width over pitch diameter. For b1 = 20 and d1 = 40 this is 0.5. A zero diameter
            ' is shown as 0.
            If Double.IsInfinity(b1 / d1) Or Double.IsNaN(b1 / d1) Then
                outputs.txtFaceWR1 = 0
            Else
                ' The format string here is empty. The number of decimals therefore comes from how
                ' regionalObj.FormatNumber treats an empty pattern, not from a fixed pattern.
                outputs.txtFaceWR1 = regionalObj.FormatNumber(b1 / d1, "")
            End If

            If Double.IsInfinity(b2 / d2) Or Double.IsNaN(b2 / d2) Then
                outputs.txtFaceWR2 = 0
            Else
                outputs.txtFaceWR2 = regionalObj.FormatNumber(b2 / d2, "")
            End If

        ElseIf inputs.FV_Renamed = 2 Then
            If Double.IsInfinity(b1) Or Double.IsNaN(b1) Then
                outputs.txtFaceW1 = 0
            Else
                outputs.txtFaceW1 = b1
            End If
            If Double.IsInfinity(b2) Or Double.IsNaN(b2) Then
                outputs.txtFaceW2 = 0
            Else
                outputs.txtFaceW2 = b2
            End If
            If Double.IsInfinity(b1 / d1) Or Double.IsNaN(b1 / d1) Then
                outputs.txtFaceWR1 = 0
            Else
                outputs.txtFaceWR1 = regionalObj.FormatNumber(b1 / d1, "")
            End If
            If Double.IsInfinity(b2 / d2) Or Double.IsNaN(b2 / d2) Then
                outputs.txtFaceWR2 = 0
            Else
                outputs.txtFaceWR2 = regionalObj.FormatNumber(b2 / d2, "")
            End If
        End If

        If Double.IsInfinity(((Z1 / (Math.Pow(Math.Cos(Beta_B * 0.017453292519943295), 2))) * Math.Cos(Beta * 0.017453292519943295))) Or Double.IsNaN(((Z1 / (Math.Pow(Math.Cos(Beta_B * 0.017453292519943295), 2))) * Math.Cos(Beta * 0.017453292519943295))) Then
            outputs.txtNumOfTeeth = 0
        Else
            ' For Z1 = 20 and Beta = Beta_B = 0, this gives 20 / (1 × 1) = 20.000. A helix angle
            ' raises the value above the actual count of 20.
            outputs.txtNumOfTeeth = regionalObj.FormatNumber(Z1 / (Math.Pow(Math.Cos(Beta_B * 0.017453292519943295), 2) * Math.Cos(Beta * 0.017453292519943295)), "0.000")
        End If

        ' The pinion's working pitch, root, base, pitch and tip diameters are rounded to three
        ' decimals here. The geometry check at the end reads these rounded fields back, not the
        ' unrounded module values.
        If Double.IsInfinity(Dw1) Or Double.IsNaN(Dw1) Then
            outputs.txtWorkPD1 = 0
        Else
            outputs.txtWorkPD1 = regionalObj.FormatNumber(Dw1, "0.000")
        End If

        If Double.IsInfinity(Dr1) Or Double.IsNaN(Dr1) Then
            outputs.lblRootDia1 = 0
        Else
            outputs.lblRootDia1 = regionalObj.FormatNumber(Dr1, "0.000")
        End If

        If Double.IsInfinity(Db1) Or Double.IsNaN(Db1) Then
            outputs.lblBaseDia1 = 0
        Else
            outputs.lblBaseDia1 = regionalObj.FormatNumber(Db1, "0.000")
        End If

        If Double.IsInfinity(d1) Or Double.IsNaN(d1) Then
            outputs.lblPitchDia1 = 0
        Else
            outputs.lblPitchDia1 = regionalObj.FormatNumber(d1, "0.000")
        End If

        If Double.IsInfinity(Da1) Or Double.IsNaN(Da1) Then
            outputs.lblOuterDia1 = 0
        Else
            outputs.lblOuterDia1 = regionalObj.FormatNumber(Da1, "0.000")
        End If

        ' There is one tooth thickness field and one ToothRootThk value, covering both gears.
        If Double.IsInfinity(ToothRootThk) Or Double.IsNaN(ToothRootThk) Then
            outputs.txtToothThickness = 0
        Else
            outputs.txtToothThickness = regionalObj.FormatNumber(ToothRootThk, "0.000")
        End If

        If Double.IsInfinity(ChordLen1) Or Double.IsNaN(ChordLen1) Then
            outputs.lblChordLen1 = 0
        Else
            outputs.lblChordLen1 = regionalObj.FormatNumber(ChordLen1, "0.000")
        End If

        If Double.IsInfinity(ChordH1) Or Double.IsNaN(ChordH1) Then
            outputs.lblChordH1 = 0
        Else
            outputs.lblChordH1 = regionalObj.FormatNumber(ChordH1, "0.000")
        End If

        If Double.IsInfinity(ChordalDimension1) Or Double.IsNaN(ChordalDimension1) Then
            outputs.lblChordalDimension1 = 0
        Else
            outputs.lblChordalDimension1 = regionalObj.FormatNumber(ChordalDimension1, "0.000")
        End If

        ' Rho_ao1 becomes rho in the pinion pass of the geometry check. A value of 0 fails that
        ' check, and this includes an infinite or NaN result replaced by 0 here.
        If Double.IsInfinity(Rho_ao1) Or Double.IsNaN(Rho_ao1) Then
            outputs.txtRootFillet1 = 0
        Else
            outputs.txtRootFillet1 = regionalObj.FormatNumber(Rho_ao1, "0.000")
        End If

        ' The gear diameters get the same three-decimal rounding as the pinion. These fields feed
        ' the j = 2 pass of the geometry check, and Rho_ao2 below is its rho.
        If Double.IsInfinity(Dw2) Or Double.IsNaN(Dw2) Then
            outputs.txtWorkPD2 = 0
        Else
            outputs.txtWorkPD2 = regionalObj.FormatNumber(Dw2, "0.000")
        End If

        If Double.IsInfinity(Dr2) Or Double.IsNaN(Dr2) Then
            outputs.lblRootDia2 = 0
        Else
            outputs.lblRootDia2 = regionalObj.FormatNumber(Dr2, "0.000")
        End If

        If Double.IsInfinity(Db2) Or Double.IsNaN(Db2) Then
            outputs.lblBaseDia2 = 0
        Else
            outputs.lblBaseDia2 = regionalObj.FormatNumber(Db2, "0.000")
        End If

        If Double.IsInfinity(d2) Or Double.IsNaN(d2) Then
            outputs.lblPitchDia2 = 0
        Else
            outputs.lblPitchDia2 = regionalObj.FormatNumber(d2, "0.000")
        End If

        If Double.IsInfinity(Da2) Or Double.IsNaN(Da2) Then
            outputs.lblOuterDia2 = 0
        Else
            outputs.lblOuterDia2 = regionalObj.FormatNumber(Da2, "0.000")
        End If

        If Double.IsInfinity(ToothRootThk) Or Double.IsNaN(ToothRootThk) Then
            outputs.txtToothThickness = 0
        Else
            outputs.txtToothThickness = regionalObj.FormatNumber(ToothRootThk, "0.000")
        End If

        If Double.IsInfinity(ChordLen2) Or Double.IsNaN(ChordLen2) Then
            outputs.lblChordLen2 = 0
        Else
            outputs.lblChordLen2 = regionalObj.FormatNumber(ChordLen2, "0.000")
        End If

        If Double.IsInfinity(ChordH2) Or Double.IsNaN(ChordH2) Then
            outputs.lblChordH2 = 0
        Else
            outputs.lblChordH2 = regionalObj.FormatNumber(ChordH2, "0.000")
        End If

        If Double.IsInfinity(ChordalDimension2) Or Double.IsNaN(ChordalDimension2) Then
            outputs.lblChordalDimension2 = 0
        Else
            outputs.lblChordalDimension2 = regionalObj.FormatNumber(ChordalDimension2, "0.000")
        End If

        If Double.IsInfinity(Rho_ao2) Or Double.IsNaN(Rho_ao2) Then
            outputs.txtRootFillet2 = 0
        Else
            outputs.txtRootFillet2 = regionalObj.FormatNumber(Rho_ao2, "0.000")
        End If

        ' TeethType is stored without formatting.
        If Double.IsInfinity(TeethType) Or Double.IsNaN(TeethType) Then
            outputs.txtTeethType = 0
        Else
            outputs.txtTeethType = TeethType
        End If

        ' Alpha_t is also the angle used below to derive the base circular pitch.
        If Double.IsInfinity(Alpha_t) Or Double.IsNaN(Alpha_t) Then
            outputs.txtTanPreAng = 0
        Else
            outputs.txtTanPreAng = regionalObj.FormatNumber(Alpha_t, "0.0000")
        End If

        ' Beta is shown here to three decimals, while the force formulas above use its unrounded
        ' value.
        If Double.IsInfinity(Beta) Or Double.IsNaN(Beta) Then
            outputs.cboHelixAng = 0
        Else
            outputs.cboHelixAng = regionalObj.FormatNumber(Beta, "0.000")
        End If

        If Double.IsInfinity(Beta_B) Or Double.IsNaN(Beta_B) Then
            outputs.txtBaseHelixPreAng = 0
        Else
            outputs.txtBaseHelixPreAng = regionalObj.FormatNumber(Beta_B, "0.000")
        End If

        If Double.IsInfinity(mn) Or Double.IsNaN(mn) Then
            outputs.cboModule = 0
        Else
            outputs.cboModule = regionalObj.FormatNumber(mn, "0.0000")
        End If

        ' mn and mt are shown to four decimals, while the circular pitches derived from them below
        ' use three.
        If Double.IsInfinity(mt) Or Double.IsNaN(mt) Then
            outputs.txtTanMod = 0
        Else
            outputs.txtTanMod = regionalObj.FormatNumber(mt, "0.0000")
        End If

        ' The circular pitch is the module times PI, so a module of 2 gives twice PI.
        If Double.IsInfinity(PI * mn) Or Double.IsNaN(PI * mn) Then
            outputs.txtCirPitch = 0
        Else
            outputs.txtCirPitch = regionalObj.FormatNumber(PI * mn, "0.000")
        End If

        ' For mt = 2 the transverse circular pitch is 2 × PI ≈ 6.283.
        If Double.IsInfinity(PI * mt) Or Double.IsNaN(PI * mt) Then
            outputs.txtTanCirPitch = 0
        Else
            outputs.txtTanCirPitch = regionalObj.FormatNumber(PI * mt, "0.000")
        End If

        ' This multiplies the transverse circular pitch already formatted above, so its
        ' three-decimal rounding carries over. For mt = 2 and Alpha_t = 20, 6.283 × 0.9397 ≈
        ' 5.904.
        If Double.IsInfinity(outputs.txtTanCirPitch * Math.Cos(Alpha_t * 0.017453292519943295)) Or Double.IsNaN(outputs.txtTanCirPitch * Math.Cos(Alpha_t * 0.017453292519943295)) Then
            outputs.txtBaseCirPitch = 0
        Else
            outputs.txtBaseCirPitch = regionalObj.FormatNumber(outputs.txtTanCirPitch * Math.Cos(Alpha_t * 0.017453292519943295), "0.000")
        End If

        ' The tooth counts are copied unformatted. Z1 and Z2 are also the counts used for the gear
        ' ratio, the centre distance and the geometry check.
        If Double.IsInfinity(Z1) Or Double.IsNaN(Z1) Then
            outputs.cboTeeth1 = 0
        Else
            outputs.cboTeeth1 = Z1
        End If

        If Double.IsInfinity(Z2) Or Double.IsNaN(Z2) Then
            outputs.cboTeeth2 = 0
        Else
            outputs.cboTeeth2 = Z2
        End If

        If Double.IsInfinity(Cont_ratio) Or Double.IsNaN(Cont_ratio) Then
            outputs.txtContactRatio = 0
        Else
            outputs.txtContactRatio = regionalObj.FormatNumber(Cont_ratio, "0.0000")
        End If

        ' T_cor is shown rounded here, but the range check further down uses the unrounded value.
        ' So 1.00004 shows as 1.0000 and still adds code 2.
        If Double.IsInfinity(T_cor) Or Double.IsNaN(T_cor) Then
            outputs.txtUnitCorrTot = 0
        Else
            outputs.txtUnitCorrTot = regionalObj.FormatNumber(T_cor, "0.0000")
        End If

        ' x1 and x2 are shown next to their total T_cor. This method does not check that they add
        ' up to it.
        If Double.IsInfinity(x1) Or Double.IsNaN(x1) Then
            outputs.txtUnitCorr1 = 0
        Else
            outputs.txtUnitCorr1 = regionalObj.FormatNumber(x1, "0.0000")
        End If

        If Double.IsInfinity(x2) Or Double.IsNaN(x2) Then
            outputs.txtUnitCorr2 = 0
        Else
            outputs.txtUnitCorr2 = regionalObj.FormatNumber(x2, "0.0000")
        End If

        ' These are the same angles the force formulas use: Alpha_wt for the radial force and
        ' Alpha_w for the normal force.
        If Double.IsInfinity(Alpha_w) Or Double.IsNaN(Alpha_w) Then
            outputs.txtOprPreAng = 0
        Else
            outputs.txtOprPreAng = regionalObj.FormatNumber(Alpha_w, "0.0000")
        End If

        If Double.IsInfinity(Alpha_wt) Or Double.IsNaN(Alpha_wt) Then
            outputs.txtTanOprPreAng = 0
        Else
            outputs.txtTanOprPreAng = regionalObj.FormatNumber(Alpha_wt, "0.0000")
        End If

        ' TG 1 adds the tooth counts and TG 2 subtracts the pinion count from the gear count. For
        ' Z1 = 20, Z2 = 40 and mt = 2, TG 1 gives (60 × 2) / 2 = 60.00 and TG 2 gives (20 × 2) / 2
        ' = 20.00. Under TG 2, a gear count below the pinion count gives a negative value. Any
        ' other TG leaves the field unset.
        If inputs.TG = 1 Then

            If Double.IsInfinity(((Z1 + Z2) * mt) / 2) Or Double.IsNaN(((Z1 + Z2) * mt) / 2) Then
                outputs.txtPrCentDist = 0
            Else
                outputs.txtPrCentDist = regionalObj.FormatNumber(((Z1 + Z2) * mt) / 2, "0.00")
            End If

        ElseIf inputs.TG = 2 Then

            If Double.IsInfinity(((Z2 - Z1) * mt) / 2) Or Double.IsNaN(((Z2 - Z1) * mt) / 2) Then
                outputs.txtPrCentDist = 0
            Else
                outputs.txtPrCentDist = regionalObj.FormatNumber(((Z2 - Z1) * mt) / 2, "0.00")
            End If

        End If

        'Pinion Outputs
        If Double.IsInfinity(PW) Or Double.IsNaN(PW) Then
            ' Power, speed and torque for pinion and gear are only copied and formatted to four
            ' decimals. This method does not check that they agree with each other or with the
            ' gear ratio.
            outputs.txtPowerP = 0
        Else
            outputs.txtPowerP = regionalObj.FormatNumber(PW, "0.0000")
        End If

        If Double.IsInfinity(N1) Or Double.IsNaN(N1) Then
            outputs.txtSpeedP = 0
        Else
            outputs.txtSpeedP = regionalObj.FormatNumber(N1, "0.0000")
        End If

        If Double.IsInfinity(TQ) Or Double.IsNaN(TQ) Then
            outputs.txtTorqueP = 0
        Else
            outputs.txtTorqueP = regionalObj.FormatNumber(TQ, "0.0000")
        End If

        'Gear Outputs

        If Double.IsInfinity(PW_G) Or Double.IsNaN(PW_G) Then
            outputs.txtPowerG = 0
        Else
            outputs.txtPowerG = regionalObj.FormatNumber(PW_G, "0.0000")
        End If

        If Double.IsInfinity(N2) Or Double.IsNaN(N2) Then
            outputs.txtSpeedG = 0
        Else
            outputs.txtSpeedG = regionalObj.FormatNumber(N2, "0.0000")
        End If

        If Double.IsInfinity(TQ_G) Or Double.IsNaN(TQ_G) Then
            outputs.txtTorqueG = 0
        Else
            outputs.txtTorqueG = regionalObj.FormatNumber(TQ_G, "0.0000")
        End If

        ' The total correction must lie in the range -1 to 1 inclusive. Below -1 adds code 1 and
        ' above 1 adds code 2. Codes are appended with a "##" separator, so two failures give
        ' "1##3##".
        If T_cor < -1 Then
            ' FailureNumber keeps only the last code set in this sequence. FailureString is the
            ' record of all of them.
            FailureNumber = 1
            ' FailureString is only appended to here, never reset, so codes already present before
            ' the call stay in the output.
            FailureString &= CStr(FailureNumber) & "##"
        End If

        ' A total correction of exactly -1 or 1 adds no code. For T_cor = 1.2 only code 2 is
        ' added, and the two range codes can never both appear from one call.
        If T_cor > 1 Then
            FailureNumber = 2
            FailureString &= CStr(FailureNumber) & "##"
        End If

        ' A base diameter larger than the tip diameter leaves no involute flank above the base
        ' circle. This adds code 3 for the pinion and code 4 for the gear. Equal diameters pass.
        If Db1 > Da1 Then
            FailureNumber = 3
            FailureString &= CStr(FailureNumber) & "##"
        End If

        If Db2 > Da2 Then
            FailureNumber = 4
            FailureString &= CStr(FailureNumber) & "##"
        End If

        ' BacklashFlag is copied as is, with no infinite or NaN test.
        outputs.BacklashCal = BacklashFlag

        If Double.IsInfinity(Zm11) Or Double.IsNaN(Zm11) Then
            outputs.txtPinionZm1 = 0
        Else
            ' Zm values are formatted with no decimals, while the Sm values below keep four.
            outputs.txtPinionZm1 = regionalObj.FormatNumber(Zm11, "0")
        End If

        If Double.IsInfinity(Zm12) Or Double.IsNaN(Zm12) Then
            outputs.txtPinionZm2 = 0
        Else
            outputs.txtPinionZm2 = regionalObj.FormatNumber(Zm12, "0")
        End If


        If Double.IsInfinity(Zm21) Or Double.IsNaN(Zm21) Then
            outputs.txtGearZm1 = 0
        Else
            outputs.txtGearZm1 = regionalObj.FormatNumber(Zm21, "0")
        End If

        If Double.IsInfinity(Zm22) Or Double.IsNaN(Zm22) Then
            outputs.txtGearZm2 = 0
        Else
            outputs.txtGearZm2 = regionalObj.FormatNumber(Zm22, "0")
        End If


        If Double.IsInfinity(Sm11) Or Double.IsNaN(Sm11) Then
            outputs.txtPinionSm1 = 0
        Else
            outputs.txtPinionSm1 = regionalObj.FormatNumber(Sm11, "0.0000")
        End If

        If Double.IsInfinity(Sm12) Or Double.IsNaN(Sm12) Then
            outputs.txtPinionSm2 = 0
        Else
            outputs.txtPinionSm2 = regionalObj.FormatNumber(Sm12, "0.0000")
        End If

        If Double.IsInfinity(Sm21) Or Double.IsNaN(Sm21) Then
            outputs.txtGearSm1 = 0
        Else
            outputs.txtGearSm1 = regionalObj.FormatNumber(Sm21, "0.0000")
        End If

        If Double.IsInfinity(Sm22) Or Double.IsNaN(Sm22) Then
            outputs.txtGearSm2 = 0
        Else
            outputs.txtGearSm2 = regionalObj.FormatNumber(Sm22, "0.0000")
        End If

        ' This Alpha_n is the same value the geometry check converts to radians for both gears.
        If Double.IsInfinity(Alpha_n) Or Double.IsNaN(Alpha_n) Then
            outputs.txtPressureAngle = 0
        Else
            outputs.txtPressureAngle = regionalObj.FormatNumber(Alpha_n, "0.000")
        End If

        ' The measurement outputs from here on follow the same infinite-or-NaN rule. Index 1 is
        ' the pinion and index 2 is the gear, each with four decimals.
        If Double.IsInfinity(Son1) Or Double.IsNaN(Son1) Then
            outputs.txtNCTH1 = 0
        Else
            outputs.txtNCTH1 = regionalObj.FormatNumber(Son1, "0.0000")
        End If

        If Double.IsInfinity(Son2) Or Double.IsNaN(Son2) Then
            outputs.txtNCTH2 = 0
        Else
            outputs.txtNCTH2 = regionalObj.FormatNumber(Son2, "0.0000")
        End If

        If Double.IsInfinity(Zvv1) Or Double.IsNaN(Zvv1) Then
            outputs.txtTNOESG1 = 0
        Else
            outputs.txtTNOESG1 = regionalObj.FormatNumber(Zvv1, "0.0000")
        End If

        If Double.IsInfinity(Zvv2) Or Double.IsNaN(Zvv2) Then
            outputs.txtTNOESG2 = 0
        Else
            outputs.txtTNOESG2 = regionalObj.FormatNumber(Zvv2, "0.0000")
        End If

        If Double.IsInfinity(Theta_V1) Or Double.IsNaN(Theta_V1) Then
            outputs.txtHOTAOPC1 = 0
        Else
            outputs.txtHOTAOPC1 = regionalObj.FormatNumber(Theta_V1, "0.0000")
        End If

        If Double.IsInfinity(Theta_V2) Or Double.IsNaN(Theta_V2) Then
            outputs.txtHOTAOPC2 = 0
        Else
            outputs.txtHOTAOPC2 = regionalObj.FormatNumber(Theta_V2, "0.0000")
        End If

        If Double.IsInfinity(Sj1) Or Double.IsNaN(Sj1) Then
            outputs.txtChordaT1 = 0
        Else
            outputs.txtChordaT1 = regionalObj.FormatNumber(Sj1, "0.0000")
        End If

        If Double.IsInfinity(Sj2) Or Double.IsNaN(Sj2) Then
            outputs.txtChordaT2 = 0
        Else
            outputs.txtChordaT2 = regionalObj.FormatNumber(Sj2, "0.0000")
        End If

        If Double.IsInfinity(hj1) Or Double.IsNaN(hj1) Then
            outputs.txtChordalAddendum1 = 0
        Else
            outputs.txtChordalAddendum1 = regionalObj.FormatNumber(hj1, "0.0000")
        End If

        If Double.IsInfinity(hj2) Or Double.IsNaN(hj2) Then
            outputs.txtChordalAddendum2 = 0
        Else
            outputs.txtChordalAddendum2 = regionalObj.FormatNumber(hj2, "0.0000")
        End If

        ' FailureString is copied only after every code above has been appended. The output
        ' therefore carries all of this call's codes together with any left by earlier code.
        outputs.FailureString = FailureString

        ' When any failure code exists, txtStrCheck becomes False whatever the SC branch set. With
        ' no codes, SC 1 and SC 3 keep the value their branches chose, and every other SC, which
        ' wrote no check above, gets True.
        If outputs.FailureString <> "" Then
            outputs.txtStrCheck = False
        ElseIf inputs.SC <> 1 And inputs.SC <> 3 Then
            outputs.txtStrCheck = True
        End If

        '''''''''''''''''' geometry check here '''''''''''''''''''
        Dim tempZ As Double
        Dim alpha As Double
        Dim dn As Double
        Dim Da As Double
        Dim Dr As Double
        Dim Db As Double
        Dim rho As Double

        ' i is a Double loop counter, so each array access converts it with CInt. Its values are
        ' whole numbers, so no rounding happens there.
        Dim i As Double

        If inputs.cmdGear1 Then
            tempZ = Z1
        ElseIf inputs.cmdGear2 Then
            tempZ = Z2
        End If



        Dim j As Int32
        Dim temp As Double
        ' Pass 1 checks the pinion and pass 2 the gear. j is passed to the involute routines as
        ' their last argument.
        For j = 1 To 2

            If j = 1 Then
                ' Alpha_n is converted from degrees to radians (0.017453292519943295 is PI/180)
                ' before being passed on. Both gears share the same normal pressure angle.
                alpha = Alpha_n * 0.017453292519943295
                tempZ = Z1
                ' The geometry is read back from the formatted output fields. An input that was
                ' infinite or NaN arrives here as 0 and trips the check below, and the others
                ' carry their three-decimal rounding.
                dn = outputs.lblPitchDia1
                Da = outputs.lblOuterDia1
                Dr = outputs.lblRootDia1
                Db = outputs.lblBaseDia1
                rho = outputs.txtRootFillet1
            ElseIf j = 2 Then
                alpha = Alpha_n * 0.017453292519943295
                tempZ = Z2
                dn = outputs.lblPitchDia2
                Da = outputs.lblOuterDia2
                Dr = outputs.lblRootDia2
                Db = outputs.lblBaseDia2
                rho = outputs.txtRootFillet2
            End If
            ' Any zero or negative input marks the geometry as failed. IsGeometryFail is only ever
            ' set to True in this method, never cleared. Once the first gear fails, the second
            ' pass skips curve generation as well.
            If tempZ <= 0 Or dn <= 0 Or Da <= 0 Or Dr <= 0 Or Db <= 0 Or rho <= 0 Then
                outputs.IsGeometryFail = True
            End If
            If Not outputs.IsGeometryFail Then

                ' TG 1 builds an external involute for both gears. TG 2 picks external or internal
                ' once, from cmdGear1 or cmdGear2, and uses that choice for both passes. Any other
                ' TG value computes no curve, and the array check below sees whatever the array
                ' already holds.
                If inputs.TG = 1 Then
                    prepGetInvoluteCurve_ExternalGear(alpha, tempZ, Da, Db, dn, Dr, j)

                ElseIf inputs.TG = 2 Then

                    If inputs.cmdGear1 Then

                        prepGetInvoluteCurve_ExternalGear(alpha, tempZ, Da, Db, dn, Dr, j)

                    ElseIf inputs.cmdGear2 Then
                        prepGetInvoluteCurve_InternalGear(alpha, tempZ, Da, Db, dn, Dr, j)

                    End If

                End If

                ' Even slots 0, 2, 4, 6, 8 and 10 of Arr_AlphaInvolute must be finite. The array
                ' is read straight after the prep call, so it must hold the current gear's values
                ' and have at least 12 entries. A shorter array raises an index error and jumps to
                ' ErrorHandler.
                For i = 0 To 11 Step 2

                    ' An infinite or NaN slot sets the failure flag, but the loop does not stop,
                    ' so every even slot is still read.
                    temp = Arr_AlphaInvolute(CInt(i))

                    If Double.IsInfinity(temp) Or Double.IsNaN(temp) Then
                        outputs.IsGeometryFail = True
                    End If
                Next i

                ' Odd slots 1 to 11 have a stricter rule: they must also be non-negative. Zero is
                ' accepted.
                For i = 1 To 11 Step 2

                    temp = Arr_AlphaInvolute(CInt(i))

                    ' A slot holding -0.001 fails here, while the same value in an even slot would
                    ' pass.
                    If Double.IsInfinity(temp) Or Double.IsNaN(temp) Or temp < 0 Then
                        outputs.IsGeometryFail = True
                    End If
                Next i
            End If

        Next j
        ' The result is assigned through the function name before execution falls into the handler
        ' below.
        GetOutputs_All_AdvanceCalculations = outputs
ErrorHandler:
        ' Clears the shared outputs after every call, whether it succeeded or failed. The result
        ' therefore has to be taken from the return value, not from outputs. A runtime error
        ' returns the outputs gathered so far, marked as a geometry failure.
        If Err.Number <> 0 Then
            outputs.IsGeometryFail = True
            GetOutputs_All_AdvanceCalculations = outputs
        End If
        outputs = New clsSpurGearC.Struct_SpurGearOutPuts()
    End Function
End Module
