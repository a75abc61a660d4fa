' Fills the gear-pair output record from results that earlier calculation steps left in
' module-level variables. The CG, SC, SC2, stdChoosen, FV_Renamed and TG selections in the inputs
' decide which geometry and strength values are published. Each numeric field passes the same
' guard: an infinite or NaN value is written as 0, and a finite one is written raw or rounded
' through regionalObj.FormatNumber. After the values are written, limit checks append numbered
' codes to FailureString, and the geometry fields just written are read back to drive the involute
' curve routines and a sign check on Arr_AlphaInvolute. The module-level outputs record is both
' the working area and the source of the result, so fields must be written before the later steps
' read them back.
Imports System.Math
Imports System.Data.SQLite

Partial Module SpurGearAdv_Cal

    ''' <summary>
    ''' Returns the filled record. sCalFlag = 1 also forces CrashFlag to 1 and IsGeometryFail to
    ''' True at the end. Any runtime error jumps to ErrCheck and skips the assignment of the
    ''' function result, so the caller then gets the default value of the return type.
    ''' </summary>
    Private Function GetOutputs_All(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs, ByVal sCalFlag As Short) As clsSpurGearC.Struct_SpurGearOutPuts

        ' Work variables for the per-gear geometry check at the end. They are filled from output
        ' fields, not from the module variables. NN starts at 0 and stays 0 unless a gear
        ' selection flag in the inputs is true.
        Dim alphaT, Da, ra, Rp, Db, PitchDia, NN As Double
        Dim AlphaInvolute, jj As Double


    ' Any runtime error, for example an index outside the bounds of SS_1, abandons all remaining
    ' fields and the failure checks.
    On Error GoTo ErrCheck

        'ouputs in static spurgear in other sr calc

        If inputs.CG = 1 Or inputs.CG = 2 Then

            ' For CG 1 or 2 the geometry is taken from the candidate at position
            ' retFromSelectBestSet in SS_1. It overwrites the module-level values with suffix 1
            ' and 2, so that index must already be valid when this runs.
            d1 = SS_1(retFromSelectBestSet).SS_PitchDia1
            d2 = SS_1(retFromSelectBestSet).SS_PitchDia2
            Da1 = SS_1(retFromSelectBestSet).SS_OuterDia1
            Da2 = SS_1(retFromSelectBestSet).SS_OuterDia2
            Dw1 = SS_1(retFromSelectBestSet).SS_Wpcd1
            Dw2 = SS_1(retFromSelectBestSet).SS_Wpcd2
            Db1 = SS_1(retFromSelectBestSet).SS_BaseDia1
            Db2 = SS_1(retFromSelectBestSet).SS_BaseDia2
            Dr1 = SS_1(retFromSelectBestSet).SS_RootDia1
            Dr2 = SS_1(retFromSelectBestSet).SS_RootDia2
            ToothThk1 = SS_1(retFromSelectBestSet).SS_ToothThk1
            ToothThk2 = SS_1(retFromSelectBestSet).SS_ToothThk2
            ChordLen1 = SS_1(retFromSelectBestSet).SS_ChordLen1
            ChordLen2 = SS_1(retFromSelectBestSet).SS_ChordLen2
            ChordH1 = SS_1(retFromSelectBestSet).SS_ChordH1
            ChordH2 = SS_1(retFromSelectBestSet).SS_ChordH2
            ChordalDimension1 = SS_1(retFromSelectBestSet).SS_ChordDim1
            ChordalDimension2 = SS_1(retFromSelectBestSet).SS_ChordDim2
        ElseIf inputs.CG = 3 Then
            ' For CG 3 each value is assigned to itself, so the diameters and chord values
            ' computed earlier are kept unchanged. d1, d2, Dw1, Dw2, Dr1 and Dr2 are not touched
            ' in this branch.
            Db1 = Db1
            Db2 = Db2
            Da1 = Da1
            Da2 = Da2
            ToothThk1 = ToothThk1
            ToothThk2 = ToothThk2
            ChordLen1 = ChordLen1
            ChordLen2 = ChordLen2
            ChordH1 = ChordH1
            ChordH2 = ChordH2
            ChordalDimension1 = ChordalDimension1
            ChordalDimension2 = ChordalDimension2
        End If


        'Strength Check 
        If inputs.SC = 1 Then  ' SimpleCAlc
            'Strength Check by user(edit input)
            If inputs.SC2 = 1 Then

                ' Both bending safety factors must reach at least 1. For example, FS_Pinbend = 1.2
                ' with FS_Gearbend = 0.9 fails the test.
                Const FS_Pin_BendMin = 1
                Const FS_GearBendMin = 1

                ' This only raises Str_flag to 1. A failing test leaves Str_flag at whatever value
                ' it already held, so the reported result depends on that prior value.
                If (FS_Pinbend >= FS_Pin_BendMin And FS_Gearbend >= FS_GearBendMin) Then
                    Str_flag = 1
                End If
                ' A Str_flag holding anything other than 0 or 1 leaves txtStrCheck as it was.
                If (Str_flag = 0) Then
                    outputs.txtStrCheck = False
                ElseIf (Str_flag = 1) Then
                    outputs.txtStrCheck = True
                End If

                ' Each guard tests the same expression it then writes. An infinite quotient or a
                ' NaN from an earlier step therefore shows as 0 instead of Infinity or NaN.
                If (Double.IsInfinity(F_PinAllow) Or Double.IsNaN(F_PinAllow)) Then
                    outputs.txtAllLoad1 = 0
                Else
                    ' Allowable loads and factors are rounded to four decimals in this simple
                    ' branch.
                    outputs.txtAllLoad1 = regionalObj.FormatNumber(F_PinAllow, "0.0000")
                End If

                If (Double.IsInfinity(F_GearAllow) Or Double.IsNaN(F_GearAllow)) Then
                    outputs.txtAllLoad2 = 0
                Else
                    outputs.txtAllLoad2 = regionalObj.FormatNumber(F_GearAllow, "0.0000")
                End If
                If (Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend)) Then
                    outputs.txtStrFact1 = 0
                Else
                    outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.0000")
                End If
                If (Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend)) Then
                    outputs.txtStrFact2 = 0
                Else
                    outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.0000")
                End If
                ' The tangential force and the speed v are written without rounding, unlike the
                ' load and factor fields.
                If (Double.IsInfinity(Ft_pin) Or Double.IsNaN(Ft_pin)) Then
                    outputs.txtTanForce = 0
                Else
                    outputs.txtTanForce = Ft_pin
                End If
                ' Radial force is Ft_pin·tan(Alpha_wt), with the angle converted from degrees by
                ' π/180. Ft_pin = 1000 and Alpha_wt = 20 give about 364.0.
                If (Double.IsInfinity(Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295)) Or Double.IsNaN(Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Then
                    outputs.txtRadForce = 0
                Else
                    outputs.txtRadForce = Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295)
                End If
                ' Axial force Ft_pin·tan(Beta) is 0 for Beta = 0. It is about 267.9 for Ft_pin =
                ' 1000 and Beta = 15.
                If (Double.IsInfinity(Ft_pin * Math.Tan(Beta * 0.017453292519943295)) Or Double.IsNaN(Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Then
                    outputs.txtAxilForce = 0
                Else
                    outputs.txtAxilForce = Ft_pin * Math.Tan(Beta * 0.017453292519943295)
                End If
                ' Normal force divides Ft_pin by cos(Alpha_w)·cos(Beta), so it uses Alpha_w while
                ' the radial force uses Alpha_wt. Ft_pin = 1000, Alpha_w = 20 and Beta = 0 give
                ' about 1064.2.
                If (Double.IsInfinity((Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Or Double.IsNaN((Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295)))) Then
                    outputs.txtNormalForce = 0
                Else
                    outputs.txtNormalForce = (Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))
                End If
                If (Double.IsInfinity(v) Or Double.IsNaN(v)) Then
                    outputs.txtCircV = 0
                Else
                    outputs.txtCircV = v
                End If

            ElseIf inputs.SC2 = 2 Then
                ' In this branch the strength check is reported as passed before any failure code
                ' is considered, whatever the safety factors are.
                outputs.txtStrCheck = True
                ' Allowable load is the limit stress divided by the safety factor. Sigma_Flim1 =
                ' 300 with FS_Pinbend = 1.5 gives 200. A zero factor makes the quotient Infinity
                ' (or NaN for 0/0), and 0 is written.
                If (Double.IsInfinity(Sigma_Flim1 / FS_Pinbend) Or Double.IsNaN(Sigma_Flim1 / FS_Pinbend)) Then
                    outputs.txtAllLoad1 = 0
                Else
                    outputs.txtAllLoad1 = regionalObj.FormatNumber(Sigma_Flim1 / FS_Pinbend, "0.0000")
                End If
                If (Double.IsInfinity(Sigma_Flim2 / FS_Gearbend) Or Double.IsNaN(Sigma_Flim2 / FS_Gearbend)) Then
                    outputs.txtAllLoad2 = 0
                Else
                    outputs.txtAllLoad2 = regionalObj.FormatNumber(Sigma_Flim2 / FS_Gearbend, "0.0000")
                End If
                ' The limit stresses themselves go to txtMV1 and txtMV2, which the user-input
                ' branch above leaves unwritten.
                If (Double.IsInfinity(Sigma_Flim1) Or Double.IsNaN(Sigma_Flim1)) Then
                    outputs.txtMV1 = 0
                Else
                    outputs.txtMV1 = regionalObj.FormatNumber(Sigma_Flim1, "0.0000")
                End If
                If (Double.IsInfinity(Sigma_Flim2) Or Double.IsNaN(Sigma_Flim2)) Then
                    outputs.txtMV2 = 0
                Else
                    outputs.txtMV2 = regionalObj.FormatNumber(Sigma_Flim2, "0.0000")
                End If
                If (Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend)) Then
                    outputs.txtStrFact1 = 0
                Else
                    outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.0000")
                End If
                If (Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend)) Then
                    outputs.txtStrFact2 = 0
                Else
                    outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.0000")
                End If
                If (Double.IsInfinity(Ft_pin) Or Double.IsNaN(Ft_pin)) Then
                    outputs.txtTanForce = 0
                Else
                    outputs.txtTanForce = Ft_pin
                End If
                ' These force formulas match the user-input branch and the advanced branch. A
                ' change to one of the three copies has to be made in all of them to keep the
                ' outputs consistent.
                If (Double.IsInfinity(Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295)) Or Double.IsNaN(Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Then
                    outputs.txtRadForce = 0
                Else
                    outputs.txtRadForce = Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295)
                End If
                If (Double.IsInfinity(Ft_pin * Math.Tan(Beta * 0.017453292519943295)) Or Double.IsNaN(Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Then
                    outputs.txtAxilForce = 0
                Else
                    outputs.txtAxilForce = Ft_pin * Math.Tan(Beta * 0.017453292519943295)
                End If
                If (Double.IsInfinity((Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Or Double.IsNaN((Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295)))) Then
                    outputs.txtNormalForce = 0
                Else
                    outputs.txtNormalForce = (Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))
                End If
                If (Double.IsInfinity(v) Or Double.IsNaN(v)) Then
                    outputs.txtCircV = 0
                Else
                    outputs.txtCircV = v
                End If

            End If




        ElseIf inputs.SC = 3 Then

            'Advance calc
            'Face load factor-Bending
            If (Double.IsInfinity(KH_beta) Or Double.IsNaN(KH_beta)) Then
                ' Advanced calculation. Factors common to every standard are written first, then a
                ' block chosen by stdChoosen, then the strength results chosen by SC2, and finally
                ' the forces.
                outputs.txtFaceLoadFact1 = 0
            Else
                outputs.txtFaceLoadFact1 = regionalObj.FormatNumber(KH_beta, "0.0000")
            End If
            'Face load factor-pitting
            If (Double.IsInfinity(KF_beta) Or Double.IsNaN(KF_beta)) Then
                outputs.txtFaceLoadFact2 = 0
            Else
                outputs.txtFaceLoadFact2 = regionalObj.FormatNumber(KF_beta, "0.0000")
            End If
            'Dynamic factor-Bending
            If (Double.IsInfinity(KV) Or Double.IsNaN(KV)) Then
                ' The single dynamic factor KV is written to both the bending and the pitting
                ' fields, so they always show the same number.
                outputs.txtDynaFact1 = 0
            Else
                outputs.txtDynaFact1 = regionalObj.FormatNumber(KV, "0.0000")
            End If
            'Dynamic factor-pitting
            If (Double.IsInfinity(KV) Or Double.IsNaN(KV)) Then
                outputs.txtDynaFact2 = 0
            Else
                outputs.txtDynaFact2 = regionalObj.FormatNumber(KV, "0.0000")
            End If
            'Elasticity factor
            If (Double.IsInfinity(ZE) Or Double.IsNaN(ZE)) Then
                outputs.txtFactEle = 0
            Else
                outputs.txtFactEle = regionalObj.FormatNumber(ZE, "0.0000")
            End If
            'work hardening factor
            If (Double.IsInfinity(ZW1) Or Double.IsNaN(ZW1)) Then
                ' Only the first work hardening value ZW1 is published; the pair has one field.
                outputs.txtFactWorkHard = 0
            Else
                outputs.txtFactWorkHard = regionalObj.FormatNumber(ZW1, "0.0000")
            End If
            'Life factor-pitting
            If (Double.IsInfinity(ZNT1) Or Double.IsNaN(ZNT1)) Then
                ' Pitting life factors are rounded to three decimals, while most other factors
                ' here use four.
                outputs.txtFactCLife1 = 0
            Else
                outputs.txtFactCLife1 = regionalObj.FormatNumber(ZNT1, "0.000")
            End If
            If (Double.IsInfinity(ZNT2) Or Double.IsNaN(ZNT2)) Then
                outputs.txtFactCLife2 = 0
            Else
                outputs.txtFactCLife2 = regionalObj.FormatNumber(ZNT2, "0.000")
            End If
            'Life factor-Bending
            If (Double.IsInfinity(YNT_1) Or Double.IsNaN(YNT_1)) Then
                ' Bending life factors are published per gear with four decimals.
                outputs.txtFactBLife1 = 0
            Else
                outputs.txtFactBLife1 = regionalObj.FormatNumber(YNT_1, "0.0000")
            End If
            If (Double.IsInfinity(YNT_2) Or Double.IsNaN(YNT_2)) Then
                outputs.txtFactBLife2 = 0
            Else
                outputs.txtFactBLife2 = regionalObj.FormatNumber(YNT_2, "0.0000")
            End If


            ' Standards 2, 3 and 4 share one set of factor fields. Standard 1 writes only the zone
            ' and form factor fields, so the other fields in this set are not written for it. Any
            ' other stdChoosen value writes neither set.
            If inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
                'Gear geometric factor
                If (Double.IsInfinity(ZH) Or Double.IsNaN(ZH)) Then
                    outputs.txtFactZone = 0
                Else
                    outputs.txtFactZone = regionalObj.FormatNumber(ZH, "0.0000")
                End If


                'contact ratio factor-Pitting
                'Factor Cr
                If (Double.IsInfinity(Z_sigma) Or Double.IsNaN(Z_sigma)) Then
                    ' Z_sigma fills the pitting contact ratio field; Y_sigma fills the bending one
                    ' further down.
                    outputs.txtFactCRF = 0
                Else
                    outputs.txtFactCRF = regionalObj.FormatNumber(Z_sigma, "0.0000")
                End If
                'Lubricant factor
                If (Double.IsInfinity(Zlub1) Or Double.IsNaN(Zlub1)) Then
                    ' The lubricant factor is published for both gears, but the velocity and
                    ' roughness fields take only the first values, zv1 and ZR1.
                    outputs.txtFactLubri = 0
                Else
                    outputs.txtFactLubri = regionalObj.FormatNumber(Zlub1, "0.0000")
                End If
                If (Double.IsInfinity(Zlub2) Or Double.IsNaN(Zlub2)) Then
                    outputs.txtFactLubri2 = 0
                Else
                    outputs.txtFactLubri2 = regionalObj.FormatNumber(Zlub2, "0.0000")
                End If
                'Velocity factor for High Pitch Lime Speed Only
                If (Double.IsInfinity(zv1) Or Double.IsNaN(zv1)) Then
                    ' The velocity factor field receives zv1 for the whole pair.
                    outputs.txtFactVelocity = 0
                Else
                    outputs.txtFactVelocity = regionalObj.FormatNumber(zv1, "0.0000")
                End If
                'size factor
                If (Double.IsInfinity(ZS1) Or Double.IsNaN(ZS1)) Then
                    outputs.txtFactSize1 = 0
                Else
                    outputs.txtFactSize1 = regionalObj.FormatNumber(ZS1, "0.0000")
                End If
                If (Double.IsInfinity(ZS2) Or Double.IsNaN(ZS2)) Then
                    outputs.txtFactSize2 = 0
                Else
                    outputs.txtFactSize2 = regionalObj.FormatNumber(ZS2, "0.0000")
                End If
                'Bending stress calculation factor
                'Notch sensitivity Factor
                If (Double.IsInfinity(Ydelta_1) Or Double.IsNaN(Ydelta_1)) Then
                    outputs.txtFactBNSF1 = 0
                Else
                    outputs.txtFactBNSF1 = regionalObj.FormatNumber(Ydelta_1, "0.0000")
                End If
                If (Double.IsInfinity(Ydelta_2) Or Double.IsNaN(Ydelta_2)) Then
                    outputs.txtFactBNSF2 = 0
                Else
                    outputs.txtFactBNSF2 = regionalObj.FormatNumber(Ydelta_2, "0.0000")
                End If
                'Transverse load factor
                If (Double.IsInfinity(KH_alpha) Or Double.IsNaN(KH_alpha)) Then
                    ' KH_alpha is rounded to four decimals and KF_alpha to three.
                    outputs.txtTransLoadFact1 = 0
                Else
                    outputs.txtTransLoadFact1 = regionalObj.FormatNumber(KH_alpha, "0.0000")
                End If
                If (Double.IsInfinity(KF_alpha) Or Double.IsNaN(KF_alpha)) Then
                    outputs.txtTransLoadFact2 = 0
                Else
                    outputs.txtTransLoadFact2 = regionalObj.FormatNumber(KF_alpha, "0.000")
                End If
                'BForm
                If (Double.IsInfinity(YFa1) Or Double.IsNaN(YFa1)) Then
                    ' Form factor and stress correction factor are written per gear from YFa1/YFa2
                    ' and YSa1/YSa2.
                    outputs.txtFactBForm1 = 0
                Else
                    outputs.txtFactBForm1 = regionalObj.FormatNumber(YFa1, "0.0000")
                End If
                If (Double.IsInfinity(YFa2) Or Double.IsNaN(YFa2)) Then
                    outputs.txtFactBForm2 = 0
                Else
                    outputs.txtFactBForm2 = regionalObj.FormatNumber(YFa2, "0.0000")
                End If
                'BScf
                If (Double.IsInfinity(YSa1) Or Double.IsNaN(YSa1)) Then
                    outputs.txtFactBSCF1 = 0
                Else
                    outputs.txtFactBSCF1 = regionalObj.FormatNumber(YSa1, "0.0000")
                End If
                If (Double.IsInfinity(YSa2) Or Double.IsNaN(YSa2)) Then
                    outputs.txtFactBSCF2 = 0
                Else
                    outputs.txtFactBSCF2 = regionalObj.FormatNumber(YSa2, "0.0000")
                End If
                'FactB Helix Angle
                'Helix angle factor 
                If (Double.IsInfinity(Y_beta) Or Double.IsNaN(Y_beta)) Then
                    ' Helix angle and contact ratio factors for bending each have one field for
                    ' the pair.
                    outputs.txtFactBHelixAng = 0
                Else
                    outputs.txtFactBHelixAng = regionalObj.FormatNumber(Y_beta, "0.0000")
                End If
                'contact ratio
                If (Double.IsInfinity(Y_sigma) Or Double.IsNaN(Y_sigma)) Then
                    outputs.txtFactBCR = 0
                Else
                    outputs.txtFactBCR = regionalObj.FormatNumber(Y_sigma, "0.0000")
                End If
                'Basic Quality Parameters
                'Helix slope deviation
                If (Double.IsInfinity(FH_beta / 1000) Or Double.IsNaN(FH_beta / 1000)) Then
                    ' The quality deviations are divided by 1000 and written unrounded, so FH_beta
                    ' = 12 becomes 0.012. The guard tests the divided value.
                    outputs.txtHelixSlopeDeviation = 0
                Else
                    outputs.txtHelixSlopeDeviation = FH_beta / 1000
                End If
                'MisAlignment Before
                If (Double.IsInfinity(F_bx / 1000) Or Double.IsNaN(F_bx / 1000)) Then
                    outputs.txtMisalignmentBefore = 0
                Else
                    outputs.txtMisalignmentBefore = F_bx / 1000
                End If
                'MisAlignment After
                If (Double.IsInfinity(F_by / 1000) Or Double.IsNaN(F_by / 1000)) Then
                    outputs.txtMisalignmentAfter = 0
                Else
                    outputs.txtMisalignmentAfter = F_by / 1000
                End If
                'fptP- Axial pitch devia
                If (Double.IsInfinity(fptP / 1000) Or Double.IsNaN(fptP / 1000)) Then
                    ' Axial and base pitch deviations follow the same pattern, with suffix P for
                    ' the pinion and G for the gear.
                    outputs.txtAxialPitchDeviationP = 0
                Else
                    outputs.txtAxialPitchDeviationP = fptP / 1000
                End If
                'fptG- Axial pitch devia
                If (Double.IsInfinity(fptG / 1000) Or Double.IsNaN(fptG / 1000)) Then
                    outputs.txtAxialPitchDeviationG = 0
                Else
                    outputs.txtAxialPitchDeviationG = fptG / 1000
                End If
                'fpbP-base
                If (Double.IsInfinity(fpbP / 1000) Or Double.IsNaN(fpbP / 1000)) Then
                    outputs.txtBasePitchDeviationP = 0
                Else
                    outputs.txtBasePitchDeviationP = fpbP / 1000
                End If
                'fpbG-base
                If (Double.IsInfinity(fpbG / 1000) Or Double.IsNaN(fpbG / 1000)) Then
                    outputs.txtBasePitchDeviationG = 0
                Else
                    outputs.txtBasePitchDeviationG = fpbG / 1000
                End If

                ' Z_beta is published only for standards 2 to 4.
                If (Double.IsInfinity(Z_beta) Or Double.IsNaN(Z_beta)) Then
                    outputs.txtFactHelixAng = 0
                Else
                    outputs.txtFactHelixAng = regionalObj.FormatNumber(Z_beta, "0.0000")
                End If
                'size factor for bending strength
                If (Double.IsInfinity(YX1) Or Double.IsNaN(YX1)) Then
                    ' Bending size factors YX1 and YX2 are separate from the pitting size factors
                    ' ZS1 and ZS2.
                    outputs.txtFactBSize1 = 0
                Else
                    outputs.txtFactBSize1 = regionalObj.FormatNumber(YX1, "0.0000")
                End If
                If (Double.IsInfinity(YX2) Or Double.IsNaN(YX2)) Then
                    outputs.txtFactBSize2 = 0
                Else
                    outputs.txtFactBSize2 = regionalObj.FormatNumber(YX2, "0.0000")
                End If
                'Pitting
                'size factor for pitting
                If (Double.IsInfinity(ZS1) Or Double.IsNaN(ZS1)) Then
                    outputs.txtFactSize1 = 0
                Else
                    outputs.txtFactSize1 = regionalObj.FormatNumber(ZS1, "0.0000")
                End If
                If (Double.IsInfinity(ZS2) Or Double.IsNaN(ZS2)) Then
                    outputs.txtFactSize2 = 0
                Else
                    outputs.txtFactSize2 = regionalObj.FormatNumber(ZS2, "0.0000")
                End If
                'roughness factor
                If (Double.IsInfinity(ZR1) Or Double.IsNaN(ZR1)) Then
                    ' Only ZR1 is published as the roughness factor.
                    outputs.txtFactRoughness = 0
                Else
                    outputs.txtFactRoughness = regionalObj.FormatNumber(ZR1, "0.0000")
                End If
            ElseIf inputs.stdChoosen = 1 Then
                'Gear geometric factor
                If (Double.IsInfinity(Z_Geo) Or Double.IsNaN(Z_Geo)) Then
                    ' For standard 1 the zone field takes Z_Geo, and the single factor Y_J fills
                    ' both form factor fields, so pinion and gear show the same value.
                    outputs.txtFactZone = 0
                Else
                    outputs.txtFactZone = regionalObj.FormatNumber(Z_Geo, "0.0000")
                End If
                'fact B
                If (Double.IsInfinity(Y_J) Or Double.IsNaN(Y_J)) Then
                    outputs.txtFactBForm1 = 0
                Else
                    outputs.txtFactBForm1 = regionalObj.FormatNumber(Y_J, "0.0000")
                End If
                If (Double.IsInfinity(Y_J) Or Double.IsNaN(Y_J)) Then
                    outputs.txtFactBForm2 = 0
                Else
                    outputs.txtFactBForm2 = regionalObj.FormatNumber(Y_J, "0.0000")
                End If

            End If


            'Strength check by Advanced calc

            'AdvancedmenuCAlc
            If inputs.SC2 = 1 Then
                'Strengthflag
                If (Str_flag = 0) Then
                    ' Unlike the simple branch, Str_flag is only read here, so its value comes
                    ' from earlier calculation steps.
                    outputs.txtStrCheck = False
                Else
                    outputs.txtStrCheck = True
                End If
                'Resonance speed
                If (Double.IsInfinity(N_E1) Or Double.IsNaN(N_E1)) Then
                    ' N_E1 is published unrounded, and only when SC2 = 1.
                    outputs.txtResSpd = 0
                Else
                    outputs.txtResSpd = N_E1
                End If
                'Allowable bending Stress
                'allowable Bending stress pinion inch
                If (Double.IsInfinity(Sigma_FP1) Or Double.IsNaN(Sigma_FP1)) Then
                    outputs.txtAllLoad1 = 0
                Else
                    ' In the advanced branch, allowable stresses and safety factors are rounded to
                    ' two decimals, against four in the simple branch.
                    outputs.txtAllLoad1 = regionalObj.FormatNumber(Sigma_FP1, "0.00")
                End If
                'allowable Bending stress Gear inch
                If (Double.IsInfinity(Sigma_FP2) Or Double.IsNaN(Sigma_FP2)) Then
                    outputs.txtAllLoad2 = 0
                Else
                    outputs.txtAllLoad2 = regionalObj.FormatNumber(Sigma_FP2, "0.00")
                End If
                'allowable contact stress pinion inch
                If (Double.IsInfinity(sigma_HP1) Or Double.IsNaN(sigma_HP1)) Then
                    ' The contact stress fields txtAllLoadP1 and txtAllLoadP2 are written only by
                    ' the advanced branch.
                    outputs.txtAllLoadP1 = 0
                Else
                    outputs.txtAllLoadP1 = regionalObj.FormatNumber(sigma_HP1, "0.00")
                End If
                If (Double.IsInfinity(sigma_HP2) Or Double.IsNaN(sigma_HP2)) Then
                    outputs.txtAllLoadP2 = 0
                Else
                    outputs.txtAllLoadP2 = regionalObj.FormatNumber(sigma_HP2, "0.00")
                End If
                'strength factor
                If (Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend)) Then
                    outputs.txtStrFact1 = 0
                Else
                    outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.00")
                End If
                If (Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend)) Then
                    outputs.txtStrFact2 = 0
                Else
                    outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.00")
                End If
                'Miner Verhoff safety factor
                'safetyfactor for contact stress at pitchpoint-for pinion gear
                If (Double.IsInfinity(FS_PinPit) Or Double.IsNaN(FS_PinPit)) Then
                    ' Pitting safety factors FS_PinPit and FS_gearPit are published only by the
                    ' advanced branch, for either SC2 value.
                    outputs.txtFactRpitting1 = 0
                Else
                    outputs.txtFactRpitting1 = regionalObj.FormatNumber(FS_PinPit, "0.00")
                End If
                If (Double.IsInfinity(FS_gearPit) Or Double.IsNaN(FS_gearPit)) Then
                    outputs.txtFactRpitting2 = 0
                Else
                    outputs.txtFactRpitting2 = regionalObj.FormatNumber(FS_gearPit, "0.00")
                End If


            ElseIf inputs.SC2 = 2 Then
                'Strengthflag
                If (Str_flag = 0) Then
                    ' The If sets txtStrCheck from Str_flag, but the unconditional assignment
                    ' after it decides the value. This branch therefore reports True until failure
                    ' codes are applied.
                    outputs.txtStrCheck = False
                Else
                    outputs.txtStrCheck = True
                End If
                outputs.txtStrCheck = True
                'Allowable bending Stress
                'allowable Bending stress pinion inch
                If (Double.IsInfinity(Sigma_FP1) Or Double.IsNaN(Sigma_FP1)) Then
                    outputs.txtAllLoad1 = 0
                Else
                    outputs.txtAllLoad1 = regionalObj.FormatNumber(Sigma_FP1, "0.00")
                End If
                'allowable Bending stress Gear inch
                If (Double.IsInfinity(Sigma_FP2) Or Double.IsNaN(Sigma_FP2)) Then
                    outputs.txtAllLoad2 = 0
                Else
                    outputs.txtAllLoad2 = regionalObj.FormatNumber(Sigma_FP2, "0.00")
                End If
                'allowable contact stress pinion inch
                If (Double.IsInfinity(sigma_HP1) Or Double.IsNaN(sigma_HP1)) Then
                    outputs.txtAllLoadP1 = 0
                Else
                    outputs.txtAllLoadP1 = regionalObj.FormatNumber(sigma_HP1, "0.00")
                End If
                If (Double.IsInfinity(sigma_HP2) Or Double.IsNaN(sigma_HP2)) Then
                    outputs.txtAllLoadP2 = 0
                Else
                    outputs.txtAllLoadP2 = regionalObj.FormatNumber(sigma_HP2, "0.00")
                End If
                'limit stresses
                If (Double.IsInfinity(Sigma_Flim1) Or Double.IsNaN(Sigma_Flim1)) Then
                    ' With SC2 = 2, both the bending and the contact limit stresses are published,
                    ' to four decimals.
                    outputs.txtMV1 = 0
                Else
                    outputs.txtMV1 = regionalObj.FormatNumber(Sigma_Flim1, "0.0000")
                End If
                If (Double.IsInfinity(Sigma_Flim2) Or Double.IsNaN(Sigma_Flim2)) Then
                    outputs.txtMV2 = 0
                Else
                    outputs.txtMV2 = regionalObj.FormatNumber(Sigma_Flim2, "0.0000")
                End If
                If (Double.IsInfinity(Sigma_Hlim1) Or Double.IsNaN(Sigma_Hlim1)) Then
                    outputs.txtMV1_Contact = 0
                Else
                    outputs.txtMV1_Contact = regionalObj.FormatNumber(Sigma_Hlim1, "0.0000")
                End If
                If (Double.IsInfinity(Sigma_Hlim2) Or Double.IsNaN(Sigma_Hlim2)) Then
                    outputs.txtMV2_contact = 0
                Else
                    outputs.txtMV2_contact = regionalObj.FormatNumber(Sigma_Hlim2, "0.0000")
                End If
                'strength factor
                If (Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend)) Then
                    outputs.txtStrFact1 = 0
                Else
                    outputs.txtStrFact1 = regionalObj.FormatNumber(FS_Pinbend, "0.00")
                End If
                If (Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend)) Then
                    outputs.txtStrFact2 = 0
                Else
                    outputs.txtStrFact2 = regionalObj.FormatNumber(FS_Gearbend, "0.00")
                End If
                'Miner Verhoff safety factor
                'safetyfactor for contact stress at pitchpoint-for pinion gear
                If (Double.IsInfinity(FS_PinPit) Or Double.IsNaN(FS_PinPit)) Then
                    outputs.txtFactRpitting1 = 0
                Else
                    outputs.txtFactRpitting1 = regionalObj.FormatNumber(FS_PinPit, "0.00")
                End If
                If (Double.IsInfinity(FS_gearPit) Or Double.IsNaN(FS_gearPit)) Then
                    outputs.txtFactRpitting2 = 0
                Else
                    outputs.txtFactRpitting2 = regionalObj.FormatNumber(FS_gearPit, "0.00")
                End If
            End If


            ' The forces are written after the SC2 block, so they appear even when SC2 is neither
            ' 1 nor 2.
            If (Double.IsInfinity(Ft_pin) Or Double.IsNaN(Ft_pin)) Then
                outputs.txtTanForce = 0
            Else
                outputs.txtTanForce = Ft_pin
            End If
            If (Double.IsInfinity(Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295)) Or Double.IsNaN(Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295))) Then
                outputs.txtRadForce = 0
            Else
                outputs.txtRadForce = Ft_pin * Math.Tan(Alpha_wt * 0.017453292519943295)
            End If
            If (Double.IsInfinity(Ft_pin * Math.Tan(Beta * 0.017453292519943295)) Or Double.IsNaN(Ft_pin * Math.Tan(Beta * 0.017453292519943295))) Then
                outputs.txtAxilForce = 0
            Else
                outputs.txtAxilForce = Ft_pin * Math.Tan(Beta * 0.017453292519943295)
            End If
            If (Double.IsInfinity((Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))) Or Double.IsNaN((Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295)))) Then
                outputs.txtNormalForce = 0
            Else
                outputs.txtNormalForce = (Ft_pin) / (Math.Cos(Alpha_w * 0.017453292519943295) * Math.Cos(Beta * 0.017453292519943295))
            End If
            If (Double.IsInfinity(v) Or Double.IsNaN(v)) Then
                outputs.txtCircV = 0
            Else
                outputs.txtCircV = v
            End If
        End If

        ' u_Act is updated here as Z2/Z1, so 20 and 50 teeth give 2.5. If Z1 = 0, u_Act itself
        ' becomes Infinity or NaN, while the field receives 0.
        u_Act = Z2 / Z1
        If (Double.IsInfinity(u_Act) Or Double.IsNaN(u_Act)) Then
            outputs.txtAGearRatio1 = 0
        Else
            outputs.txtAGearRatio1 = regionalObj.FormatNumber(u_Act, "0.0000")
        End If
        'Centerdistance

        If (Double.IsInfinity(a_given) Or Double.IsNaN(a_given)) Then
            outputs.cboCentDist = 0
        Else
            ' a_given is copied unrounded.
            outputs.cboCentDist = a_given
        End If

        'Face width

        If (inputs.FV_Renamed = 1) Then
            'as per centre distance
            If (Double.IsInfinity(b1) Or Double.IsNaN(b1)) Then
                outputs.txtFaceW1 = 0
            Else
                outputs.txtFaceW1 = b1
            End If
            If (Double.IsInfinity(b2) Or Double.IsNaN(b2)) Then
                outputs.txtFaceW2 = 0
            Else
                outputs.txtFaceW2 = b2
            End If
            ' Width-to-diameter ratio: b1 = 20 and d1 = 40 give 0.5. An empty format string is
            ' passed, so the rounding is whatever FormatNumber does with it.
            If (Double.IsInfinity(b1 / d1) Or Double.IsNaN(b1 / d1)) Then
                outputs.txtFaceWR1 = 0
            Else
                outputs.txtFaceWR1 = regionalObj.FormatNumber(b1 / d1, "")
            End If
            If (Double.IsInfinity(b2 / d2) Or Double.IsNaN(b2 / d2)) Then
                outputs.txtFaceWR2 = 0
            Else
                outputs.txtFaceWR2 = regionalObj.FormatNumber(b2 / d2, "")
            End If
        ElseIf (inputs.FV_Renamed = 2) Then
            'as called input
            If (Double.IsInfinity(b1) Or Double.IsNaN(b1)) Then
                outputs.txtFaceW1 = 0
            Else
                outputs.txtFaceW1 = b1
            End If
            If (Double.IsInfinity(b2) Or Double.IsNaN(b2)) Then
                outputs.txtFaceW2 = 0
            Else
                outputs.txtFaceW2 = b2
            End If
            If (Double.IsInfinity(b1 / d1) Or Double.IsNaN(b1 / d1)) Then
                outputs.txtFaceWR1 = 0
            Else
                outputs.txtFaceWR1 = regionalObj.FormatNumber(b1 / d1, "")
            End If
            If (Double.IsInfinity(b2 / d2) Or Double.IsNaN(b2 / d2)) Then
                outputs.txtFaceWR2 = 0
            Else
                outputs.txtFaceWR2 = regionalObj.FormatNumber(b2 / d2, "")
            End If
        End If

        'Number of teeth spur gear
        If (Double.IsInfinity(Z1 / (Cos(Beta_B * 0.017453292519943295) ^ 2) * Cos(Beta * 0.017453292519943295)) Or Double.IsNaN(Z1 / (Cos(Beta_B * 0.017453292519943295) ^ 2) * Cos(Beta * 0.017453292519943295))) Then
            outputs.txtNumOfTeeth = 0
        Else
            ' The written value is Z1/(cos²(Beta_B)·cos(Beta)). With Beta and Beta_B both 0 it
            ' equals Z1, so 20 teeth give 20.000.
            outputs.txtNumOfTeeth = regionalObj.FormatNumber(Z1 / ((Cos(Beta_B * 0.017453292519943295) ^ 2) * Cos(Beta * 0.017453292519943295)), "0.000")
        End If


        ' Pinion geometry is rounded to three decimals. The geometry check at the end reads these
        ' rounded fields back, not the module variables.
        If (Double.IsInfinity(Dw1) Or Double.IsNaN(Dw1)) Then
            outputs.txtWorkPD1 = 0
        Else
            outputs.txtWorkPD1 = regionalObj.FormatNumber(Dw1, "0.000") 'To put operating pitch diameter
        End If
        If (Double.IsInfinity(Dr1) Or Double.IsNaN(Dr1)) Then
            outputs.lblRootDia1 = 0
        Else
            outputs.lblRootDia1 = regionalObj.FormatNumber(Dr1, "0.000")
        End If
        If (Double.IsInfinity(Db1) Or Double.IsNaN(Db1)) Then
            outputs.lblBaseDia1 = 0
        Else
            outputs.lblBaseDia1 = regionalObj.FormatNumber(Db1, "0.000")
        End If
        If (Double.IsInfinity(d1) Or Double.IsNaN(d1)) Then
            outputs.lblPitchDia1 = 0
        Else
            outputs.lblPitchDia1 = regionalObj.FormatNumber(d1, "0.000")
        End If
        If (Double.IsInfinity(Da1) Or Double.IsNaN(Da1)) Then
            outputs.lblOuterDia1 = 0
        Else
            outputs.lblOuterDia1 = regionalObj.FormatNumber(Da1, "0.000")
        End If
        ' One tooth thickness field serves the pair. It is taken from ToothRootThk, not from
        ' ToothThk1 or ToothThk2.
        If (Double.IsInfinity(ToothRootThk) Or Double.IsNaN(ToothRootThk)) Then
            outputs.txtToothThickness = 0
        Else
            outputs.txtToothThickness = regionalObj.FormatNumber(ToothRootThk, "0.000")
        End If

        'Tooth thickness
        If (Double.IsInfinity(ChordLen1) Or Double.IsNaN(ChordLen1)) Then
            outputs.lblChordLen1 = 0
        Else
            outputs.lblChordLen1 = regionalObj.FormatNumber(ChordLen1, "0.000")
        End If
        If (Double.IsInfinity(ChordH1) Or Double.IsNaN(ChordH1)) Then
            outputs.lblChordH1 = 0
        Else
            outputs.lblChordH1 = regionalObj.FormatNumber(ChordH1, "0.000")
        End If
        If (Double.IsInfinity(ChordalDimension1) Or Double.IsNaN(ChordalDimension1)) Then
            outputs.lblChordalDimension1 = 0
        Else
            outputs.lblChordalDimension1 = regionalObj.FormatNumber(ChordalDimension1, "0.000")
        End If

        ' Rho_ao1 is read back later as Rp. A value of 0 or less there fails the pinion's
        ' geometry.
        If (Double.IsInfinity(Rho_ao1) Or Double.IsNaN(Rho_ao1)) Then
            outputs.txtRootFillet1 = 0
        Else
            outputs.txtRootFillet1 = regionalObj.FormatNumber(Rho_ao1, "0.000")
        End If


        ' The gear's values mirror the pinion block, using suffix 2 and the same rounding.
        If (Double.IsInfinity(Dw2) Or Double.IsNaN(Dw2)) Then
            outputs.txtWorkPD2 = 0
        Else
            outputs.txtWorkPD2 = regionalObj.FormatNumber(Dw2, "0.000")
        End If
        If (Double.IsInfinity(Dr2) Or Double.IsNaN(Dr2)) Then
            outputs.lblRootDia2 = 0
        Else
            outputs.lblRootDia2 = regionalObj.FormatNumber(Dr2, "0.000")
        End If

        If (Double.IsInfinity(Db2) Or Double.IsNaN(Db2)) Then
            outputs.lblBaseDia2 = 0
        Else
            outputs.lblBaseDia2 = regionalObj.FormatNumber(Db2, "0.000")
        End If
        If (Double.IsInfinity(d2) Or Double.IsNaN(d2)) Then
            outputs.lblPitchDia2 = 0
        Else
            outputs.lblPitchDia2 = regionalObj.FormatNumber(d2, "0.000")
        End If
        If (Double.IsInfinity(Da2) Or Double.IsNaN(Da2)) Then
            outputs.lblOuterDia2 = 0
        Else
            outputs.lblOuterDia2 = regionalObj.FormatNumber(Da2, "0.000")
        End If
        If (Double.IsInfinity(ToothRootThk) Or Double.IsNaN(ToothRootThk)) Then
            outputs.txtToothThickness = 0
        Else
            outputs.txtToothThickness = regionalObj.FormatNumber(ToothRootThk, "0.000")
        End If

        If (Double.IsInfinity(ChordLen2) Or Double.IsNaN(ChordLen2)) Then
            outputs.lblChordLen2 = 0
        Else
            outputs.lblChordLen2 = regionalObj.FormatNumber(ChordLen2, "0.000")
        End If
        If (Double.IsInfinity(ChordH2) Or Double.IsNaN(ChordH2)) Then
            outputs.lblChordH2 = 0
        Else
            outputs.lblChordH2 = regionalObj.FormatNumber(ChordH2, "0.000")
        End If
        If (Double.IsInfinity(ChordalDimension2) Or Double.IsNaN(ChordalDimension2)) Then
            outputs.lblChordalDimension2 = 0
        Else
            outputs.lblChordalDimension2 = regionalObj.FormatNumber(ChordalDimension2, "0.000")
        End If

        If (Double.IsInfinity(Rho_ao2) Or Double.IsNaN(Rho_ao2)) Then
            outputs.txtRootFillet2 = 0
        Else
            outputs.txtRootFillet2 = regionalObj.FormatNumber(Rho_ao2, "0.000")
        End If

        'transverse pressure angle
        If (Double.IsInfinity(Alpha_t) Or Double.IsNaN(Alpha_t)) Then
            ' Angles are published as held; the force formulas above convert these same variables
            ' from degrees with π/180.
            outputs.txtTanPreAng = 0
        Else
            outputs.txtTanPreAng = regionalObj.FormatNumber(Alpha_t, "0.0000")
        End If
        If (Double.IsInfinity(Beta) Or Double.IsNaN(Beta)) Then
            outputs.cboHelixAng = 0
        Else
            outputs.cboHelixAng = regionalObj.FormatNumber(Beta, "0.000")
        End If
        'Base Helix angle
        If (Double.IsInfinity(Beta_B) Or Double.IsNaN(Beta_B)) Then
            outputs.txtBaseHelixPreAng = 0
        Else
            outputs.txtBaseHelixPreAng = regionalObj.FormatNumber(Beta_B, "0.000")
        End If
        'Normal module
        If (Double.IsInfinity(mn) Or Double.IsNaN(mn)) Then
            ' Normal and transverse modules are rounded to four decimals.
            outputs.cboModule = 0
        Else
            outputs.cboModule = regionalObj.FormatNumber(mn, "0.0000")
        End If
        'Transverse Module
        If (Double.IsInfinity(mt) Or Double.IsNaN(mt)) Then
            outputs.txtTanMod = 0
        Else
            outputs.txtTanMod = regionalObj.FormatNumber(mt, "0.0000")
        End If
        'Circular Pitch 
        If (Double.IsInfinity(PI * mn) Or Double.IsNaN(PI * mn)) Then
            ' Circular pitch is π·mn, so mn = 2 gives 6.283.
            outputs.txtCirPitch = 0
        Else
            outputs.txtCirPitch = regionalObj.FormatNumber(PI * mn, "0.000")
        End If
        'trans circular pitch
        If (Double.IsInfinity(PI * mt) Or Double.IsNaN(PI * mt)) Then
            ' The transverse circular pitch π·mt must be written before the base pitch, which
            ' multiplies this stored field.
            outputs.txtTanCirPitch = 0
        Else
            outputs.txtTanCirPitch = regionalObj.FormatNumber(PI * mt, "0.000")
        End If
        'Base pitch
        If (Double.IsInfinity(outputs.txtTanCirPitch * Math.Cos(Alpha_t * 0.017453292519943295)) Or Double.IsNaN(outputs.txtTanCirPitch * Math.Cos(Alpha_t * 0.017453292519943295))) Then
            ' Base pitch uses the already rounded transverse pitch times cos(Alpha_t). With mt = 2
            ' and Alpha_t = 20 this gives 6.283·0.9397 ≈ 5.904.
            outputs.txtBaseCirPitch = 0
        Else
            outputs.txtBaseCirPitch = regionalObj.FormatNumber(outputs.txtTanCirPitch * Math.Cos(Alpha_t * 0.017453292519943295), "0.000")
        End If
        ' Tooth counts are copied unrounded and are later read by the geometry check through Z1
        ' and Z2 directly.
        If (Double.IsInfinity(Z1) Or Double.IsNaN(Z1)) Then
            outputs.cboTeeth1 = 0
        Else
            outputs.cboTeeth1 = Z1
        End If
        If (Double.IsInfinity(Z2) Or Double.IsNaN(Z2)) Then
            outputs.cboTeeth2 = 0
        Else
            outputs.cboTeeth2 = Z2
        End If
        'Contact ratio
        If (Double.IsInfinity(Cont_ratio) Or Double.IsNaN(Cont_ratio)) Then
            outputs.txtContactRatio = 0
        Else
            ' Cont_ratio is also tested against the code 5 limits below.
            outputs.txtContactRatio = regionalObj.FormatNumber(Cont_ratio, "0.0000")
        End If
        'modificationcoefficiens
        'toatal gear correction
        If (Double.IsInfinity(T_cor) Or Double.IsNaN(T_cor)) Then
            ' T_cor is also tested by failure codes 1 and 2 below.
            outputs.txtUnitCorrTot = 0
        Else
            outputs.txtUnitCorrTot = regionalObj.FormatNumber(T_cor, "0.0000")
        End If
        If (Double.IsInfinity(x1) Or Double.IsNaN(x1)) Then
            outputs.txtUnitCorr1 = 0
        Else
            outputs.txtUnitCorr1 = regionalObj.FormatNumber(x1, "0.0000")
        End If
        If (Double.IsInfinity(x2) Or Double.IsNaN(x2)) Then
            outputs.txtUnitCorr2 = 0
        Else
            outputs.txtUnitCorr2 = regionalObj.FormatNumber(x2, "0.0000")
        End If
        ' Alpha_w feeds the normal force and Alpha_wt the radial force above.
        If (Double.IsInfinity(Alpha_w) Or Double.IsNaN(Alpha_w)) Then
            outputs.txtOprPreAng = 0
        Else
            outputs.txtOprPreAng = regionalObj.FormatNumber(Alpha_w, "0.0000")
        End If

        If (Double.IsInfinity(Alpha_wt) Or Double.IsNaN(Alpha_wt)) Then
            outputs.txtTanOprPreAng = 0
        Else
            outputs.txtTanOprPreAng = regionalObj.FormatNumber(Alpha_wt, "0.0000")
        End If

        ' Only TG 1 and 2 write the reference centre distance field; any other TG leaves it
        ' unwritten.
        If inputs.TG = 1 Then
            ' The test uses the reference centre distance (Z1 + Z2)·mt/2, for example 20 and 50
            ' teeth with mt = 2 give 70. The same value is written.
            If (Double.IsInfinity((Z1 + Z2) * mt / 2) Or Double.IsNaN((Z1 + Z2) * mt / 2)) Then
                outputs.txtPrCentDist = 0
            Else
                outputs.txtPrCentDist = regionalObj.FormatNumber((Z1 + Z2) * mt / 2, "0.00")
            End If
        ElseIf inputs.TG = 2 Then
            ' For internal gears the test uses (Z2 − Z1)·mt/2, which gives 30 for the same
            ' example. The same value is written.
            If (Double.IsInfinity((Z2 - Z1) * mt / 2) Or Double.IsNaN((Z2 - Z1) * mt / 2)) Then
                outputs.txtPrCentDist = 0
            Else
                outputs.txtPrCentDist = regionalObj.FormatNumber((Z2 - Z1) * mt / 2, "0.00")
            End If
        End If

        'power
        If (Double.IsInfinity(PW) Or Double.IsNaN(PW)) Then
            ' Pinion power, speed and torque come first, then the gear's, each rounded to four
            ' decimals.
            outputs.txtPowerP = 0
        Else
            outputs.txtPowerP = regionalObj.FormatNumber(PW, "0.0000")
        End If
        'Speed
        If (Double.IsInfinity(N1) Or Double.IsNaN(N1)) Then
            outputs.txtSpeedP = 0
        Else
            outputs.txtSpeedP = regionalObj.FormatNumber(N1, "0.0000")
        End If
        'torque
        If (Double.IsInfinity(TQ) Or Double.IsNaN(TQ)) Then
            outputs.txtTorqueP = 0
        Else
            outputs.txtTorqueP = regionalObj.FormatNumber(TQ, "0.0000")
        End If

        'gear
        'power-gear
        If (Double.IsInfinity(PW_G) Or Double.IsNaN(PW_G)) Then
            outputs.txtPowerG = 0
        Else
            outputs.txtPowerG = regionalObj.FormatNumber(PW_G, "0.0000")
        End If
        'Speed-Gear
        If (Double.IsInfinity(N2) Or Double.IsNaN(N2)) Then
            outputs.txtSpeedG = 0
        Else
            outputs.txtSpeedG = regionalObj.FormatNumber(N2, "0.0000")
        End If
        'torque-Gear
        If (Double.IsInfinity(TQ_G) Or Double.IsNaN(TQ_G)) Then
            outputs.txtTorqueG = 0
        Else
            outputs.txtTorqueG = regionalObj.FormatNumber(TQ_G, "0.0000")
        End If

        ' Failure codes are appended to the module-level FailureString as the number followed by
        ' "##". Nothing here clears the string first, so any text already in it is kept. For
        ' example, T_cor = 1.2 with a contact ratio of 1.3 appends "2##5##".
        If (T_cor < -1) Then
            FailureNumber = 1
            FailureString &= CStr(FailureNumber) & "##"
        End If

        If (T_cor > 1) Then
            FailureNumber = 2
            FailureString &= CStr(FailureNumber) & "##"
        End If
        ' Codes 3 and 4 flag a base diameter larger than the outer diameter for gear 1 and gear 2.
        ' With CG 3 these are the values held from earlier steps.
        If (Db1 > Da1) Then
            FailureNumber = 3
            FailureString &= CStr(FailureNumber) & "##"
        End If
        If (Db2 > Da2) Then
            FailureNumber = 4
            FailureString &= CStr(FailureNumber) & "##"
        End If
        ' For external pairs with Beta = 0, the contact ratio must lie in 1.4 to 2.5. For external
        ' pairs with any other Beta, and for internal pairs, it must lie in 1.4 to 3. So 2.8 fails
        ' with Beta = 0 but passes with Beta = 15, and 1.3 fails in every case. Any other TG adds
        ' no code 5.
        If inputs.TG = 1 Then
            If (Beta = 0) Then
                If (Cont_ratio < 1.4 Or Cont_ratio > 2.5) Then
                    FailureNumber = 5
                    FailureString &= CStr(FailureNumber) & "##"
                End If
            ElseIf (Beta <> 0) Then
                If (Cont_ratio < 1.4 Or Cont_ratio > 3) Then
                    FailureNumber = 5
                    FailureString &= CStr(FailureNumber) & "##"
                End If
            End If
        ElseIf inputs.TG = 2 Then
            If (Cont_ratio < 1.4 Or Cont_ratio > 3) Then
                FailureNumber = 5
                FailureString &= CStr(FailureNumber) & "##"
            End If
        End If


        ' Any appended failure code marks the check as failed; otherwise the txtStrCheck set
        ' above is kept.
        outputs.FailureString = FailureString
        If (outputs.FailureString <> "") Then
            outputs.txtStrCheck = False
        End If


        'Check the  Gear point profile generation
        If inputs.cmdGear1 = True Then
            ' NN is set here only when a gear selection flag is true. Inside the loop it is
            ' replaced by Z1 or Z2 under the same condition. With neither flag set, NN stays 0 and
            ' the geometry test fails.
            NN = Z1
        ElseIf inputs.cmdGear2 = True Then
            NN = Z2
        End If

        'Check the Scenario
        'If Gear geometric data is zero 
        'Failure Case
        For i = 1 To 2
            ' Each gear is checked with its own tooth count in NN and the same alphaT, which is
            ' the normal pressure angle Alpha_n in radians.
            If i = 1 Then
                alphaT = Alpha_n * 0.017453292519943295
                If inputs.cmdGear1 = True Or inputs.cmdGear2 = True Then NN = Z1
                ' The geometry is read back from the output fields written above, so it carries
                ' their three-decimal rounding. ra holds the root diameter and Rp the root fillet
                ' value.
                PitchDia = outputs.lblPitchDia1
                Da = outputs.lblOuterDia1
                ra = outputs.lblRootDia1
                Db = outputs.lblBaseDia1
                Rp = outputs.txtRootFillet1
            ElseIf i = 2 Then
                alphaT = Alpha_n * 0.017453292519943295
                If inputs.cmdGear1 = True Or inputs.cmdGear2 = True Then NN = Z2
                PitchDia = outputs.lblPitchDia2
                Da = outputs.lblOuterDia2
                ra = outputs.lblRootDia2
                Db = outputs.lblBaseDia2
                Rp = outputs.txtRootFillet2
            End If

            ' IsGeometryFail is never reset inside this loop. A failure on the first gear
            ' therefore also skips the curve work for the second. Whether it starts as False
            ' depends on what outputs holds on entry.
            If NN <= 0 Or PitchDia <= 0 Or Da <= 0 Or ra <= 0 Or Db <= 0 Or Rp <= 0 Then 'Failure
                outputs.IsGeometryFail = True
            End If
            'Passcase
            If outputs.IsGeometryFail = False Then
                'To calculate the involum curve generation coordinate
                'Based on gear type

                If inputs.TG = 1 Then 'Spur and Heliacal Gear


                    ' Both passes of an external pair use the external routine, each receiving
                    ' that gear's data and the loop index i.
                    prepGetInvoluteCurve_ExternalGear(alphaT, NN, Da, Db, PitchDia, ra, i)

                ElseIf inputs.TG = 2 Then 'Internal Gear


                    ' For internal pairs, the routine is chosen by which gear is selected, not by
                    ' i, so both passes use the same routine. With neither flag set, no routine
                    ' runs, but NN = 0 has already failed that case.
                    If inputs.cmdGear1 = True Then

                        prepGetInvoluteCurve_ExternalGear(alphaT, NN, Da, Db, PitchDia, ra, i)

                    ElseIf inputs.cmdGear2 = True Then

                        prepGetInvoluteCurve_InternalGear(alphaT, NN, Da, Db, PitchDia, ra, i)

                    End If
                End If '-----> Based on Gear Types  If inputs.TG = 1 Then

                'To Check the validity of involum curve caluculated
                For jj = 0 To 11 Step 2
                    ' Arr_AlphaInvolute must hold at least twelve entries. Even positions 0 to 10
                    ' must be 0 or negative, and odd positions 1 to 11 must be 0 or positive. So
                    ' 0.05 at position 2, or −0.05 at position 3, marks the geometry failed, as
                    ' does any NaN or infinite entry.
                    AlphaInvolute = Arr_AlphaInvolute(jj)
                    If Double.IsInfinity(AlphaInvolute) Or Double.IsNaN(AlphaInvolute) Or AlphaInvolute > 0 Then
                        outputs.IsGeometryFail = True
                    End If
                Next
                For jj = 1 To 11 Step 2
                    AlphaInvolute = Arr_AlphaInvolute(jj)
                    If Double.IsInfinity(AlphaInvolute) Or Double.IsNaN(AlphaInvolute) Or AlphaInvolute < 0 Then
                        outputs.IsGeometryFail = True
                    End If
                Next
            End If
        Next
        ' sCalFlag = 1 forces a failed result whatever the checks found. CrashFlag becomes 1 and
        ' IsGeometryFail True, and txtStrCheck is cleared again when failure codes exist.
        If sCalFlag = 1 Then
            'This is to change the crash parameters to fail case and return the output. otherwise give fail case usual
            outputs.CrashFlag = 1
            outputs.IsGeometryFail = True
            outputs.FailureString = FailureString
            If (outputs.FailureString <> "") Then
                outputs.txtStrCheck = False
            End If
        End If

        ' The normal path also falls through into ErrCheck, so outputs is reset only after the
        ' result has been taken. An error jump skips this assignment.
        GetOutputs_All = outputs
ErrCheck:
        ' On every exit path, this leaves the module-level outputs record at its default value.
        outputs = Nothing
    End Function
End Module
