' Copies the results of a bevel gear calculation into a Struct_BevelGearOutPuts record for
' display. The results come from state shared with the calculation routines, not from the inputs,
' so those routines must run before this. Each value that is infinite or NaN is replaced by 0, and
' most values are formatted through regionalObj.FormatNumber. GetOutputs_All uses inputs.SC,
' inputs.SC2 and inputs.Stdchoosen to choose which strength fields to fill, then fills the load
' data and the pinion and gear geometry. Last, it runs a geometric limit check: a gear pitch angle
' above 89 degrees fails it, and so does any positive or non-finite entry in the twelve
' Arr_AlphaInvolute values read after each prepGetInvoluteCurve_BevelGear call.
Option Strict Off
Option Explicit On

Imports System.Math
Imports PriteRa.clsBevelGearC
Imports PriteRa.clsBevelGearC.Struct_BevelGearInputs
Imports PriteRa.clsBevelGearC.Struct_BevelGearOutPuts
Imports Module1 = PriteRa.BevelGearAdv_Cal

Partial Module BevelGearAdv_Cal

    ''' <summary>
    ''' Builds the outputs record from the shared results. With sCalFlag = 1 it returns early with
    ''' only the crash flag, the failure text, the strength check and the geometry flag. Otherwise
    ''' it fills strength, load and geometry fields and then runs the geometric limit check. Fields
    ''' that a branch does not touch stay as New Struct_BevelGearOutPuts created them.
    ''' </summary>
    Private Function GetOutputs_All(ByVal inputs As Struct_BevelGearInputs,
                                             ByVal sCalFlag As Short) As Struct_BevelGearOutPuts

        ' Any runtime error below jumps to ErrLabel at the very end of the function.
        On Error GoTo ErrLabel
        Dim outputs As New Struct_BevelGearOutPuts


        ' This test runs before the early return so that the sCalFlag = 1 path still reports a
        ' gear pitch angle above 89 degrees. The same test is repeated near the end, where it also
        ' fails the strength check.
        If Delta_2 > 89 Then
            outputs.IsGeometryFail = True
        End If

        ' sCalFlag = 1 marks a calculation that crashed, so no result values are copied and only
        ' the flags and failure text go back.
        If sCalFlag = 1 Then

            outputs.CrashFlag = 1 : outputs.FailureString = FailureString

            ' An empty FailureString means no failure was recorded, so the strength check passes.
            ' Any text in it fails the check.
            If outputs.FailureString <> "" Then
                outputs.txtStrCheck = False
            Else
                outputs.txtStrCheck = True
            End If


            Return outputs

        End If


        ' SC = 1 fills only the bending results, the forces and the speed. SC = 2 below adds the
        ' factor breakdown and the pitting results. Any other SC fills no strength fields.
        If inputs.SC = 1 Then
            If inputs.SC2 = 1 Or inputs.SC2 = 3 Then
                ' Both bending safety factors must reach 1. For example, FS_Pinbend = 1.2 and
                ' FS_Gearbend = 0.95 give Str_flag = 0 and a failed check. When both pass but
                ' FailureString holds text, txtStrCheck is not assigned here and keeps its initial
                ' value.
                If FS_Pinbend >= 1 And FS_Gearbend >= 1 Then
                    Str_flag = 1
                    If FailureString = "" Then outputs.txtStrCheck = True
                Else
                    Str_flag = 0 : outputs.txtStrCheck = False
                End If
                ' The allowable load is the limit stress divided by the safety factor, so
                ' Sigma_Flim1 = 300 and FS_Pinbend = 1.5 give 200.00. A zero factor makes the
                ' quotient infinite, or NaN when the limit is also 0, and the guard reports that
                ' as 0.
                If (Double.IsInfinity(Sigma_Flim1 / FS_Pinbend) Or Double.IsNaN(Sigma_Flim1 / FS_Pinbend)) Then outputs.txtAllLoad1 = 0 Else outputs.txtAllLoad1 = Module1.regionalObj.FormatNumber(Sigma_Flim1 / FS_Pinbend, "0.00")
                If (Double.IsInfinity(Sigma_Flim2 / FS_Gearbend) Or Double.IsNaN(Sigma_Flim2 / FS_Gearbend)) Then outputs.txtAllLoad2 = 0 Else outputs.txtAllLoad2 = Module1.regionalObj.FormatNumber(Sigma_Flim2 / FS_Gearbend, "0.00")
                If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then outputs.txtStrFact1 = 0 Else outputs.txtStrFact1 = Module1.regionalObj.FormatNumber(FS_Pinbend, "0.00")
                If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then outputs.txtStrFact2 = 0 Else outputs.txtStrFact2 = Module1.regionalObj.FormatNumber(FS_Gearbend, "0.00")
                ' The tangential force Fmt_1 is stored unformatted, unlike the safety factors and
                ' allowable loads above it.
                If Double.IsInfinity(Fmt_1) Or Double.IsNaN(Fmt_1) Then outputs.txtTanForce = 0 Else outputs.txtTanForce = Fmt_1
                ' The radial force is Fmt_1 · tan(Alpha_t) · sin(Delta_2), with angles in degrees
                ' converted to radians. Fmt_1 = 1000, Alpha_t = 20 and Delta_2 = 60 give 1000 ·
                ' 0.3640 · 0.8660 ≈ 315.2.
                If (Double.IsInfinity(Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180)) Or Double.IsNaN(Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180))) Then outputs.txtRadForce = 0 Else outputs.txtRadForce = Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180)
                ' The axial force uses the normal pressure angle and the cosine of the gear pitch
                ' angle. With Alpha_n = 20 and Delta_2 = 60, the example above gives 1000 · 0.3640
                ' · 0.5 ≈ 182.0.
                If (Double.IsInfinity(Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180)) Or Double.IsNaN(Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180))) Then outputs.txtAxilForce = 0 Else outputs.txtAxilForce = Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180)
                ' The normal force is Fmt_1 / cos(Alpha_n), so 1000 / cos 20° ≈ 1064.2. It grows
                ' without bound only as Alpha_n approaches 90 degrees.
                If (Double.IsInfinity(Fmt_1 / Cos(Alpha_n * PI / 180)) Or Double.IsNaN(Fmt_1 / Cos(Alpha_n * PI / 180))) Then outputs.txtNormalForce = 0 Else outputs.txtNormalForce = Fmt_1 / Cos(Alpha_n * PI / 180)
                If Double.IsInfinity(vmt_1) Or Double.IsNaN(vmt_1) Then outputs.txtCircV = 0 Else outputs.txtCircV = vmt_1


            ElseIf inputs.SC2 = 2 Then
                ' Str_flag is not touched on this path, so the check depends only on
                ' FailureString. A non-empty string leaves txtStrCheck unassigned.
                If FailureString = "" Then outputs.txtStrCheck = True
                If (Double.IsInfinity(Sigma_Flim1 / FS_Pinbend) Or Double.IsNaN(Sigma_Flim1 / FS_Pinbend)) Then outputs.txtAllLoad1 = 0 Else outputs.txtAllLoad1 = Module1.regionalObj.FormatNumber(Sigma_Flim1 / FS_Pinbend, "0.00")
                If (Double.IsInfinity(Sigma_Flim2 / FS_Gearbend) Or Double.IsNaN(Sigma_Flim2 / FS_Gearbend)) Then outputs.txtAllLoad2 = 0 Else outputs.txtAllLoad2 = Module1.regionalObj.FormatNumber(Sigma_Flim2 / FS_Gearbend, "0.00")
                ' The bending limit stresses are formatted with the "0" pattern, while the
                ' allowable loads beside them use two decimals.
                If (Double.IsInfinity(Sigma_Flim1) Or Double.IsNaN(Sigma_Flim1)) Then outputs.txtMV1 = 0 Else outputs.txtMV1 = Module1.regionalObj.FormatNumber(Sigma_Flim1, "0")
                If (Double.IsInfinity(Sigma_Flim2) Or Double.IsNaN(Sigma_Flim2)) Then outputs.txtMV2 = 0 Else outputs.txtMV2 = Module1.regionalObj.FormatNumber(Sigma_Flim2, "0")
                If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then outputs.txtStrFact1 = 0 Else outputs.txtStrFact1 = Module1.regionalObj.FormatNumber(FS_Pinbend, "0.00")
                If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then outputs.txtStrFact2 = 0 Else outputs.txtStrFact2 = Module1.regionalObj.FormatNumber(FS_Gearbend, "0.00")
                If Double.IsInfinity(Fmt_1) Or Double.IsNaN(Fmt_1) Then outputs.txtTanForce = 0 Else outputs.txtTanForce = Fmt_1
                If (Double.IsInfinity(Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180)) Or Double.IsNaN(Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180))) Then outputs.txtRadForce = 0 Else outputs.txtRadForce = Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180)
                If (Double.IsInfinity(Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180)) Or Double.IsNaN(Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180))) Then outputs.txtAxilForce = 0 Else outputs.txtAxilForce = Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180)
                If (Double.IsInfinity(Fmt_1 / Cos(Alpha_n * PI / 180)) Or Double.IsNaN(Fmt_1 / Cos(Alpha_n * PI / 180))) Then outputs.txtNormalForce = 0 Else outputs.txtNormalForce = Fmt_1 / Cos(Alpha_n * PI / 180)
                If Double.IsInfinity(vmt_1) Or Double.IsNaN(vmt_1) Then outputs.txtCircV = 0 Else outputs.txtCircV = vmt_1

            End If

        ElseIf inputs.SC = 2 Then

            ' Str_flag comes from getStrength_ISO_SC1_CG1 (for SC2 = 3, of the last module
            ' tried): 0 when a pitting or bending check failed.
            If Str_flag = 0 Then
                ' A failed pitting or bending check overrides an empty FailureString. When
                ' Str_flag is non-zero, the check passes only if no failure text was recorded.
                outputs.txtStrCheck = False
            Else
                If FailureString = "" Then outputs.txtStrCheck = True
            End If

            ' KA is passed through unformatted, while the other factors here use four decimals.
            If Double.IsInfinity(KA) Or Double.IsNaN(KA) Then outputs.txtFactApplication = 0 Else outputs.txtFactApplication = KA
            If Double.IsInfinity(KV) Or Double.IsNaN(KV) Then outputs.txtDynaFact = 0 Else outputs.txtDynaFact = Module1.regionalObj.FormatNumber(KV, "0.0000")
            ' The same KH_beta feeds both face load factor fields. Further down, both transverse
            ' load factor fields likewise take KF_beta.
            If Double.IsInfinity(KH_beta) Or Double.IsNaN(KH_beta) Then outputs.txtFaceLoadFact1 = 0 Else outputs.txtFaceLoadFact1 = Module1.regionalObj.FormatNumber(KH_beta, "0.0000")
            If Double.IsInfinity(KH_beta) Or Double.IsNaN(KH_beta) Then outputs.txtFaceLoadFact2 = 0 Else outputs.txtFaceLoadFact2 = Module1.regionalObj.FormatNumber(KH_beta, "0.0000")
            If Double.IsInfinity(ZE) Or Double.IsNaN(ZE) Then outputs.txtFactEle = 0 Else outputs.txtFactEle = Module1.regionalObj.FormatNumber(ZE, "0.0000")
            If Double.IsInfinity(ZW1) Or Double.IsNaN(ZW1) Then outputs.txtFactWorkHard = 0 Else outputs.txtFactWorkHard = Module1.regionalObj.FormatNumber(ZW1, "0.0000")

            ' Stdchoosen = 1 fills the bending factor set from Y_x, Y1/Y2, YNT, Yf and Sigma_NI.
            ' Values 2 to 4 fill a different set below, and any other value leaves these fields
            ' unset. Both sets write some of the same fields, such as txtFactBForm1 and
            ' txtFactLoadShare, but only one set runs per call.
            If inputs.Stdchoosen = 1 Then
                ' A single size factor Y_x serves both pinion and gear in this set.
                If Double.IsInfinity(Y_x) Or Double.IsNaN(Y_x) Then outputs.txtFactBSize1 = 0 Else outputs.txtFactBSize1 = Module1.regionalObj.FormatNumber(Y_x, "0.0000")
                If Double.IsInfinity(Y_x) Or Double.IsNaN(Y_x) Then outputs.txtFactBSize2 = 0 Else outputs.txtFactBSize2 = Module1.regionalObj.FormatNumber(Y_x, "0.0000")
                If Double.IsInfinity(Y1) Or Double.IsNaN(Y1) Then outputs.txtFactBForm1 = 0 Else outputs.txtFactBForm1 = Module1.regionalObj.FormatNumber(Y1, "0.0000")
                If Double.IsInfinity(Y2) Or Double.IsNaN(Y2) Then outputs.txtFactBForm2 = 0 Else outputs.txtFactBForm2 = Module1.regionalObj.FormatNumber(Y2, "0.0000")
                If Double.IsInfinity(YNT_1) Or Double.IsNaN(YNT_1) Then outputs.txtFactBLife1 = 0 Else outputs.txtFactBLife1 = Module1.regionalObj.FormatNumber(YNT_1, "0.0000")
                If Double.IsInfinity(YNT_2) Or Double.IsNaN(YNT_2) Then outputs.txtFactBLife2 = 0 Else outputs.txtFactBLife2 = Module1.regionalObj.FormatNumber(YNT_2, "0.0000")
                If Double.IsInfinity(Yf_1) Or Double.IsNaN(Yf_1) Then outputs.txtFactBSCF1 = 0 Else outputs.txtFactBSCF1 = Module1.regionalObj.FormatNumber(Yf_1, "0.0000")
                If Double.IsInfinity(Yf_2) Or Double.IsNaN(Yf_2) Then outputs.txtFactBSCF2 = 0 Else outputs.txtFactBSCF2 = Module1.regionalObj.FormatNumber(Yf_2, "0.0000")
                If Double.IsInfinity(Sigma_NI) Or Double.IsNaN(Sigma_NI) Then outputs.txtFactLoadShare = 0 Else outputs.txtFactLoadShare = Module1.regionalObj.FormatNumber(Sigma_NI, "0.0000")
            End If


            ' For these standards the Z factors are filled, along with a bending set kept separate
            ' for each member. For example, the size factors come from Yx1 and Yx2 instead of one
            ' shared Y_x.
            If inputs.Stdchoosen = 2 Or inputs.Stdchoosen = 3 Or inputs.Stdchoosen = 4 Then
                If Double.IsInfinity(ZH) Or Double.IsNaN(ZH) Then outputs.txtFactZone = 0 Else outputs.txtFactZone = Module1.regionalObj.FormatNumber(ZH, "0.0000")
                If Double.IsInfinity(Z_K) Or Double.IsNaN(Z_K) Then outputs.txtFactBevelGear = 0 Else outputs.txtFactBevelGear = Module1.regionalObj.FormatNumber(Z_K, "0.0000")

                If Double.IsInfinity(Zlub1) Or Double.IsNaN(Zlub1) Then outputs.txtFactLubri = 0 Else outputs.txtFactLubri = Module1.regionalObj.FormatNumber(Zlub1, "0.0000")
                ' ZR1 is stored as is, without the four-decimal formatting used for its
                ' neighbours.
                If Double.IsInfinity(ZR1) Or Double.IsNaN(ZR1) Then outputs.txtFactRoughness = 0 Else outputs.txtFactRoughness = ZR1
                If Double.IsInfinity(zv1) Or Double.IsNaN(zv1) Then outputs.txtFactVelocity = 0 Else outputs.txtFactVelocity = Module1.regionalObj.FormatNumber(zv1, "0.0000")
                If Double.IsInfinity(Z_beta) Or Double.IsNaN(Z_beta) Then outputs.txtFactHelixAng = 0 Else outputs.txtFactHelixAng = Format(Z_beta, "0.0000")
                If Double.IsInfinity(KF_beta) Or Double.IsNaN(KF_beta) Then outputs.txtTransLoadFact1 = 0 Else outputs.txtTransLoadFact1 = Module1.regionalObj.FormatNumber(KF_beta, "0.0000")
                If Double.IsInfinity(Z_MB) Or Double.IsNaN(Z_MB) Then outputs.txtFactMidZone = 0 Else outputs.txtFactMidZone = Module1.regionalObj.FormatNumber(Z_MB, "0.0000")
                ' For Stdchoosen 2 to 4 this is the only write to txtFactLoadShare, since the
                ' Sigma_NI write above runs only for Stdchoosen = 1.
                If Double.IsInfinity(Z_LS) Or Double.IsNaN(Z_LS) Then outputs.txtFactLoadShare = 0 Else outputs.txtFactLoadShare = Module1.regionalObj.FormatNumber(Z_LS, "0.0000")
                If Double.IsInfinity(YFa1) Or Double.IsNaN(YFa1) Then outputs.txtFactBForm1 = 0 Else outputs.txtFactBForm1 = Module1.regionalObj.FormatNumber(YFa1, "0.0000")
                If Double.IsInfinity(YFa2) Or Double.IsNaN(YFa2) Then outputs.txtFactBForm2 = 0 Else outputs.txtFactBForm2 = Module1.regionalObj.FormatNumber(YFa2, "0.0000")
                If Double.IsInfinity(YSa1) Or Double.IsNaN(YSa1) Then outputs.txtFactBSCF1 = 0 Else outputs.txtFactBSCF1 = Module1.regionalObj.FormatNumber(YSa1, "0.0000")
                If Double.IsInfinity(YSa2) Or Double.IsNaN(YSa2) Then outputs.txtFactBSCF2 = 0 Else outputs.txtFactBSCF2 = Module1.regionalObj.FormatNumber(YSa2, "0.0000")
                If Double.IsInfinity(Y_sigma) Or Double.IsNaN(Y_sigma) Then outputs.txtFactBCR = 0 Else outputs.txtFactBCR = Module1.regionalObj.FormatNumber(Y_sigma, "0.0000")
                If Double.IsInfinity(YNT_1) Or Double.IsNaN(YNT_1) Then outputs.txtFactBLife1 = 0 Else outputs.txtFactBLife1 = Module1.regionalObj.FormatNumber(YNT_1, "0.0000")
                If Double.IsInfinity(YNT_2) Or Double.IsNaN(YNT_2) Then outputs.txtFactBLife2 = 0 Else outputs.txtFactBLife2 = Module1.regionalObj.FormatNumber(YNT_2, "0.0000")
                If Double.IsInfinity(Ydelta_1) Or Double.IsNaN(Ydelta_1) Then outputs.txtFactBNSF1 = 0 Else outputs.txtFactBNSF1 = Module1.regionalObj.FormatNumber(Ydelta_1, "0.0000")
                If Double.IsInfinity(Ydelta_2) Or Double.IsNaN(Ydelta_2) Then outputs.txtFactBNSF2 = 0 Else outputs.txtFactBNSF2 = Module1.regionalObj.FormatNumber(Ydelta_2, "0.0000")
                If Double.IsInfinity(KF_beta) Or Double.IsNaN(KF_beta) Then outputs.txtTransLoadFact2 = 0 Else outputs.txtTransLoadFact2 = Module1.regionalObj.FormatNumber(KF_beta, "0.0000")
                If Double.IsInfinity(Yx1) Or Double.IsNaN(Yx1) Then outputs.txtFactBSize1 = 0 Else outputs.txtFactBSize1 = Module1.regionalObj.FormatNumber(Yx1, "0.0000")
                If Double.IsInfinity(Yx2) Or Double.IsNaN(Yx2) Then outputs.txtFactBSize2 = 0 Else outputs.txtFactBSize2 = Module1.regionalObj.FormatNumber(Yx2, "0.0000")
            End If


            ' SC2 = 1 or 3 reports the allowable bending and contact stresses and four safety
            ' factors: bending and pitting, for pinion and gear. SC2 = 2 also adds the limit
            ' stresses as MV fields.
            If inputs.SC2 = 1 Or inputs.SC2 = 3 Then
                If Double.IsInfinity(Sigma_FP1) Or Double.IsNaN(Sigma_FP1) Then outputs.txtAllLoad1 = 0 Else outputs.txtAllLoad1 = Module1.regionalObj.FormatNumber(Sigma_FP1, "0.00")
                If Double.IsInfinity(Sigma_FP2) Or Double.IsNaN(Sigma_FP2) Then outputs.txtAllLoad2 = 0 Else outputs.txtAllLoad2 = Module1.regionalObj.FormatNumber(Sigma_FP2, "0.00")
                If Double.IsInfinity(sigma_HP1) Or Double.IsNaN(sigma_HP1) Then outputs.txtAllLoadP1 = 0 Else outputs.txtAllLoadP1 = Module1.regionalObj.FormatNumber(sigma_HP1, "0.00")
                If Double.IsInfinity(sigma_HP2) Or Double.IsNaN(sigma_HP2) Then outputs.txtAllLoadP2 = 0 Else outputs.txtAllLoadP2 = Module1.regionalObj.FormatNumber(sigma_HP2, "0.00")

                If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then outputs.txtStrFact1 = 0 Else outputs.txtStrFact1 = Module1.regionalObj.FormatNumber(FS_Pinbend, "0.00")
                If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then outputs.txtStrFact2 = 0 Else outputs.txtStrFact2 = Module1.regionalObj.FormatNumber(FS_Gearbend, "0.00")
                If Double.IsInfinity(FS_PinPit) Or Double.IsNaN(FS_PinPit) Then outputs.txtFactRpitting1 = 0 Else outputs.txtFactRpitting1 = Module1.regionalObj.FormatNumber(FS_PinPit, "0.00")
                If Double.IsInfinity(FS_gearPit) Or Double.IsNaN(FS_gearPit) Then outputs.txtFactRpitting2 = 0 Else outputs.txtFactRpitting2 = Module1.regionalObj.FormatNumber(FS_gearPit, "0.00")

            ElseIf inputs.SC2 = 2 Then
                ' SC2 = 2 checks nothing: the strength routine fixes the safety factors and
                ' leaves Str_flag at 1, so only a failure code can fail the check here.
                If FailureString = "" Then outputs.txtStrCheck = True
                If Double.IsInfinity(Sigma_FP1) Or Double.IsNaN(Sigma_FP1) Then outputs.txtAllLoad1 = 0 Else outputs.txtAllLoad1 = Module1.regionalObj.FormatNumber(Sigma_FP1, "0.00")
                If Double.IsInfinity(Sigma_FP2) Or Double.IsNaN(Sigma_FP2) Then outputs.txtAllLoad2 = 0 Else outputs.txtAllLoad2 = Module1.regionalObj.FormatNumber(Sigma_FP2, "0.00")
                If Double.IsInfinity(sigma_HP1) Or Double.IsNaN(sigma_HP1) Then outputs.txtAllLoadP1 = 0 Else outputs.txtAllLoadP1 = Module1.regionalObj.FormatNumber(sigma_HP1, "0.00")
                If Double.IsInfinity(sigma_HP2) Or Double.IsNaN(sigma_HP2) Then outputs.txtAllLoadP2 = 0 Else outputs.txtAllLoadP2 = Module1.regionalObj.FormatNumber(sigma_HP2, "0.00")

                If Double.IsInfinity(Sigma_Flim1) Or Double.IsNaN(Sigma_Flim1) Then outputs.txtMV1 = 0 Else outputs.txtMV1 = Module1.regionalObj.FormatNumber(Sigma_Flim1, "0")
                If Double.IsInfinity(Sigma_Flim2) Or Double.IsNaN(Sigma_Flim2) Then outputs.txtMV2 = 0 Else outputs.txtMV2 = Module1.regionalObj.FormatNumber(Sigma_Flim2, "0")
                ' The contact limit stresses use the same "0" pattern as the bending limits above.
                If Double.IsInfinity(Sigma_Hlim1) Or Double.IsNaN(Sigma_Hlim1) Then outputs.txtMV1_Contact = 0 Else outputs.txtMV1_Contact = Module1.regionalObj.FormatNumber(Sigma_Hlim1, "0")
                If Double.IsInfinity(Sigma_Hlim2) Or Double.IsNaN(Sigma_Hlim2) Then outputs.txtMV2_Contact = 0 Else outputs.txtMV2_Contact = Module1.regionalObj.FormatNumber(Sigma_Hlim2, "0")

                If Double.IsInfinity(FS_Pinbend) Or Double.IsNaN(FS_Pinbend) Then outputs.txtStrFact1 = 0 Else outputs.txtStrFact1 = Module1.regionalObj.FormatNumber(FS_Pinbend, "0.00")
                If Double.IsInfinity(FS_Gearbend) Or Double.IsNaN(FS_Gearbend) Then outputs.txtStrFact2 = 0 Else outputs.txtStrFact2 = Module1.regionalObj.FormatNumber(FS_Gearbend, "0.00")
                If Double.IsInfinity(FS_PinPit) Or Double.IsNaN(FS_PinPit) Then outputs.txtFactRpitting1 = 0 Else outputs.txtFactRpitting1 = Module1.regionalObj.FormatNumber(FS_PinPit, "0.00")
                If Double.IsInfinity(FS_gearPit) Or Double.IsNaN(FS_gearPit) Then outputs.txtFactRpitting2 = 0 Else outputs.txtFactRpitting2 = Module1.regionalObj.FormatNumber(FS_gearPit, "0.00")
            End If


            ' Under SC = 2, these fields are written whatever SC2 is. Under SC = 1 they are
            ' written only inside the SC2 branches, so an SC2 outside 1 to 3 leaves them unset
            ' there.
            If Double.IsInfinity(N_E1) Or Double.IsNaN(N_E1) Then outputs.txtResSpd = 0 Else outputs.txtResSpd = N_E1
            If Double.IsInfinity(Fmt_1) Or Double.IsNaN(Fmt_1) Then outputs.txtTanForce = 0 Else outputs.txtTanForce = Fmt_1
            ' These are the same force formulas as in both SC = 1 branches. All three copies
            ' produce the same forces for every SC/SC2 path that reaches them.
            If (Double.IsInfinity(Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180)) Or Double.IsNaN(Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180))) Then outputs.txtRadForce = 0 Else outputs.txtRadForce = Fmt_1 * Tan(Alpha_t * PI / 180) * Sin(Delta_2 * PI / 180)
            If (Double.IsInfinity(Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180)) Or Double.IsNaN(Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180))) Then outputs.txtAxilForce = 0 Else outputs.txtAxilForce = Fmt_1 * Tan(Alpha_n * PI / 180) * Cos(Delta_2 * PI / 180)
            If (Double.IsInfinity(Fmt_1 / Cos(Alpha_n * PI / 180)) Or Double.IsNaN(Fmt_1 / Cos(Alpha_n * PI / 180))) Then outputs.txtNormalForce = 0 Else outputs.txtNormalForce = Fmt_1 / Cos(Alpha_n * PI / 180)
            If Double.IsInfinity(vmt_1) Or Double.IsNaN(vmt_1) Then outputs.txtCircV = 0 Else outputs.txtCircV = vmt_1

        End If

        ' Load data is shown only for LC 1 to 3. The output power is the input power times
        ' inputs.Efficiency, so PW = 10 and Efficiency = 0.98 give 9.800.
        If inputs.LC = 1 Or inputs.LC = 2 Or inputs.LC = 3 Then
            If Double.IsInfinity(PW) Or Double.IsNaN(PW) Then outputs.txtPower1 = 0 Else outputs.txtPower1 = Module1.regionalObj.FormatNumber(PW, "0.000")
            If Double.IsInfinity(PW * inputs.Efficiency) Or Double.IsNaN(PW * inputs.Efficiency) Then outputs.txtPower2 = 0 Else outputs.txtPower2 = Module1.regionalObj.FormatNumber(PW * inputs.Efficiency, "0.000")
            If Double.IsInfinity(N1) Or Double.IsNaN(N1) Then outputs.txtSpeed1 = 0 Else outputs.txtSpeed1 = Module1.regionalObj.FormatNumber(N1, "0.000")
            If Double.IsInfinity(N2) Or Double.IsNaN(N2) Then outputs.txtSpeed2 = 0 Else outputs.txtSpeed2 = Module1.regionalObj.FormatNumber(N2, "0.000")
            If Double.IsInfinity(TQ_1) Or Double.IsNaN(TQ_1) Then outputs.txtTorque1 = 0 Else outputs.txtTorque1 = Module1.regionalObj.FormatNumber(TQ_1, "0.000")
            If Double.IsInfinity(TQ_2) Or Double.IsNaN(TQ_2) Then outputs.txtTorque2 = 0 Else outputs.txtTorque2 = Module1.regionalObj.FormatNumber(TQ_2, "0.000")
        End If

        ' txtCentDist is written again from a_v further down. The returned value is therefore a_v,
        ' or 0 when a_v is not finite.
        If Double.IsInfinity(a) Or Double.IsNaN(a) Then outputs.txtCentDist = 0 Else outputs.txtCentDist = a
        If Double.IsInfinity(ZV_1) Or Double.IsNaN(ZV_1) Then outputs.txtNumOfTeethP = 0 Else outputs.txtNumOfTeethP = Module1.regionalObj.FormatNumber(ZV_1, "0.000")
        If Double.IsInfinity(ZV_n1) Or Double.IsNaN(ZV_n1) Then outputs.txtEqNumberOfTeethP = 0 Else outputs.txtEqNumberOfTeethP = Module1.regionalObj.FormatNumber(ZV_n1, "0.0000")


        ' The pinion diameters below are read back from these output fields by the geometric limit
        ' check. They must be filled before that check runs, and the check sees their rounded
        ' three-decimal values.
        If Double.IsInfinity(d_m1) Or Double.IsNaN(d_m1) Then outputs.txtMiddlePitchDiaP = 0 Else outputs.txtMiddlePitchDiaP = Module1.regionalObj.FormatNumber(d_m1, "0.000")
        If Double.IsInfinity(d_f1) Or Double.IsNaN(d_f1) Then outputs.lblRootDiaP = 0 Else outputs.lblRootDiaP = Module1.regionalObj.FormatNumber(d_f1, "0.000")
        If Double.IsInfinity(d_b1) Or Double.IsNaN(d_b1) Then outputs.lblBaseDiaP = 0 Else outputs.lblBaseDiaP = Module1.regionalObj.FormatNumber(d_b1, "0.000")
        If Double.IsInfinity(d_e1) Or Double.IsNaN(d_e1) Then outputs.lblPitchDiaP = 0 Else outputs.lblPitchDiaP = Module1.regionalObj.FormatNumber(d_e1, "0.000")
        If Double.IsInfinity(d_a1) Or Double.IsNaN(d_a1) Then outputs.lblOuterDiaP = 0 Else outputs.lblOuterDiaP = Module1.regionalObj.FormatNumber(d_a1, "0.000")

        If Double.IsInfinity(ToothThk1) Or Double.IsNaN(ToothThk1) Then outputs.lblToothThicknessP = 0 Else outputs.lblToothThicknessP = Module1.regionalObj.FormatNumber(ToothThk1, "0.000")
        If Double.IsInfinity(ChordLen1) Or Double.IsNaN(ChordLen1) Then outputs.lblChordLenP = 0 Else outputs.lblChordLenP = Module1.regionalObj.FormatNumber(ChordLen1, "0.000")
        If Double.IsInfinity(ChordH1) Or Double.IsNaN(ChordH1) Then outputs.lblChordHP = 0 Else outputs.lblChordHP = Module1.regionalObj.FormatNumber(ChordH1, "0.000")
        If Double.IsInfinity(ChordalDimension1) Or Double.IsNaN(ChordalDimension1) Then outputs.lblchordalDimensionP = 0 Else outputs.lblchordalDimensionP = Module1.regionalObj.FormatNumber(ChordalDimension1, "0.000")

        ' The gear values mirror the pinion block. The gear diameter fields here are the ones the
        ' second involute pass reads.
        If Double.IsInfinity(ZV_2) Or Double.IsNaN(ZV_2) Then outputs.txtNumOfTeethG = 0 Else outputs.txtNumOfTeethG = Module1.regionalObj.FormatNumber(ZV_2, "0.000")
        If Double.IsInfinity(ZV_n2) Or Double.IsNaN(ZV_n2) Then outputs.txtEqNumberOfTeethG = 0 Else outputs.txtEqNumberOfTeethG = Module1.regionalObj.FormatNumber(ZV_n2, "0.0000")
        If Double.IsInfinity(d_m2) Or Double.IsNaN(d_m2) Then outputs.txtMiddlePitchDiaG = 0 Else outputs.txtMiddlePitchDiaG = Module1.regionalObj.FormatNumber(d_m2, "0.000")
        If Double.IsInfinity(d_f2) Or Double.IsNaN(d_f2) Then outputs.lblRootDiaG = 0 Else outputs.lblRootDiaG = Module1.regionalObj.FormatNumber(d_f2, "0.000")
        If Double.IsInfinity(d_b2) Or Double.IsNaN(d_b2) Then outputs.lblBaseDiaG = 0 Else outputs.lblBaseDiaG = Module1.regionalObj.FormatNumber(d_b2, "0.000")
        If Double.IsInfinity(d_e2) Or Double.IsNaN(d_e2) Then outputs.lblPitchDiaG = 0 Else outputs.lblPitchDiaG = Module1.regionalObj.FormatNumber(d_e2, "0.000")
        If Double.IsInfinity(d_a2) Or Double.IsNaN(d_a2) Then outputs.lblOuterDiaG = 0 Else outputs.lblOuterDiaG = Module1.regionalObj.FormatNumber(d_a2, "0.000")

        If Double.IsInfinity(ToothThk2) Or Double.IsNaN(ToothThk2) Then outputs.lblToothThicknessG = 0 Else outputs.lblToothThicknessG = Module1.regionalObj.FormatNumber(ToothThk2, "0.000")
        If Double.IsInfinity(ChordLen2) Or Double.IsNaN(ChordLen2) Then outputs.lblChordLenG = 0 Else outputs.lblChordLenG = Module1.regionalObj.FormatNumber(ChordLen2, "0.000")
        If Double.IsInfinity(ChordH2) Or Double.IsNaN(ChordH2) Then outputs.lblChordHG = 0 Else outputs.lblChordHG = Module1.regionalObj.FormatNumber(ChordH2, "0.000")
        If Double.IsInfinity(ChordalDimension2) Or Double.IsNaN(ChordalDimension2) Then outputs.lblchordalDimensionG = 0 Else outputs.lblchordalDimensionG = Module1.regionalObj.FormatNumber(ChordalDimension2, "0.000")

        ' Alpha_n and Alpha_t are in degrees, as the force formulas above show by converting them
        ' with PI / 180.
        If Double.IsInfinity(Alpha_n) Or Double.IsNaN(Alpha_n) Then outputs.txtNormalPreAng = 0 Else outputs.txtNormalPreAng = Module1.regionalObj.FormatNumber(Alpha_n, "0.0000")
        If Double.IsInfinity(Alpha_t) Or Double.IsNaN(Alpha_t) Then outputs.txtTangentialPreAng = 0 Else outputs.txtTangentialPreAng = Module1.regionalObj.FormatNumber(Alpha_t, "0.0000")
        If Double.IsInfinity(Beta_mb) Or Double.IsNaN(Beta_mb) Then outputs.txtBaseHelixPreAng = 0 Else outputs.txtBaseHelixPreAng = Module1.regionalObj.FormatNumber(Beta_mb, "0.000")

        ' This overwrites the value taken from a, so this is the centre distance that is returned.
        If Double.IsInfinity(a_v) Or Double.IsNaN(a_v) Then outputs.txtCentDist = 0 Else outputs.txtCentDist = a_v
        If Double.IsInfinity(M_mn) Or Double.IsNaN(M_mn) Then outputs.txtNormalMiddleModule = 0 Else outputs.txtNormalMiddleModule = Module1.regionalObj.FormatNumber(M_mn, "0.0000")
        If Double.IsInfinity(M_et) Or Double.IsNaN(M_et) Then outputs.txtTanMod = 0 Else outputs.txtTanMod = Module1.regionalObj.FormatNumber(M_et, "0.0000")
        ' The normal circular pitch is PI times the normal middle module, so M_mn = 2.5 gives
        ' 7.854.
        If Double.IsInfinity(PI * M_mn) Or Double.IsNaN(PI * M_mn) Then outputs.txtCirPitch = 0 Else outputs.txtCirPitch = Module1.regionalObj.FormatNumber(PI * M_mn, "0.000")
        If Double.IsInfinity(PI * M_et) Or Double.IsNaN(PI * M_et) Then outputs.txtTanCirPitch = 0 Else outputs.txtTanCirPitch = Module1.regionalObj.FormatNumber(PI * M_et, "0.000")
        ' The base pitch is computed from the already formatted txtTanCirPitch, not from PI *
        ' M_et, so it carries that rounding. M_et = 3 gives 9.425, and 9.425 · cos 20° ≈ 8.857,
        ' where the unrounded pitch would give 8.856. The tangential pitch must therefore be
        ' written first.
        If Double.IsInfinity(outputs.txtTanCirPitch * Cos(Alpha_t * PI / 180)) Or Double.IsNaN(outputs.txtTanCirPitch * Cos(Alpha_t * PI / 180)) Then outputs.txtBaseCirPitch = 0 Else outputs.txtBaseCirPitch = Module1.regionalObj.FormatNumber(outputs.txtTanCirPitch * Cos(Alpha_t * PI / 180), "0.000")
        If Double.IsInfinity(x_hm1) Or Double.IsNaN(x_hm1) Then outputs.txtUnitCorr1 = 0 Else outputs.txtUnitCorr1 = Module1.regionalObj.FormatNumber(x_hm1, "0.0000")
        ' The gear correction is reported as the negative of the pinion's. For example, x_hm1 =
        ' 0.25 gives 0.2500 for the pinion and -0.2500 for the gear.
        If Double.IsInfinity(-x_hm1) Or Double.IsNaN(-x_hm1) Then outputs.txtUnitCorr2 = 0 Else outputs.txtUnitCorr2 = Module1.regionalObj.FormatNumber(-x_hm1, "0.0000")
        If Double.IsInfinity(u_v) Or Double.IsNaN(u_v) Then outputs.txtVirtualRatio = 0 Else outputs.txtVirtualRatio = Module1.regionalObj.FormatNumber(u_v, "0.000")
        If Double.IsInfinity(S_VAlpha) Or Double.IsNaN(S_VAlpha) Then outputs.txtTransConRatio = 0 Else outputs.txtTransConRatio = Module1.regionalObj.FormatNumber(S_VAlpha, "0.0000")
        If Double.IsInfinity(S_VBeta) Or Double.IsNaN(S_VBeta) Then outputs.txtOverlapRatio = 0 Else outputs.txtOverlapRatio = Module1.regionalObj.FormatNumber(S_VBeta, "0.0000")
        If Double.IsInfinity(S_VGama) Or Double.IsNaN(S_VGama) Then outputs.txtModifiedRatio = 0 Else outputs.txtModifiedRatio = Module1.regionalObj.FormatNumber(S_VGama, "0.0000")

        ' Pitch deviations are divided by 1000 and stored without rounding, so fptP = 12 becomes
        ' 0.012.
        If Double.IsInfinity(fptP / 1000) Or Double.IsNaN(fptP / 1000) Then outputs.txtAxialPitchDeviationP = 0 Else outputs.txtAxialPitchDeviationP = fptP / 1000
        If Double.IsInfinity(fptG / 1000) Or Double.IsNaN(fptG / 1000) Then outputs.txtAxialPitchDeviationG = 0 Else outputs.txtAxialPitchDeviationG = fptG / 1000
        If Double.IsInfinity(fpbP / 1000) Or Double.IsNaN(fpbP / 1000) Then outputs.txtBasePitchDeviationP = 0 Else outputs.txtBasePitchDeviationP = fpbP / 1000
        If Double.IsInfinity(fpbG / 1000) Or Double.IsNaN(fpbG / 1000) Then outputs.txtBasePitchDeviationG = 0 Else outputs.txtBasePitchDeviationG = fpbG / 1000


        ' The cone angles and virtual diameters below are stored unformatted.
        If Double.IsInfinity(Delta_1) Or Double.IsNaN(Delta_1) Then outputs.txtPitchAngleP = 0 Else outputs.txtPitchAngleP = Delta_1
        If Double.IsInfinity(Theta_a1) Or Double.IsNaN(Theta_a1) Then outputs.txtAddendumAngleP = 0 Else outputs.txtAddendumAngleP = Theta_a1
        If Double.IsInfinity(Theta_f1) Or Double.IsNaN(Theta_f1) Then outputs.txtDedendumAngleP = 0 Else outputs.txtDedendumAngleP = Theta_f1

        If Double.IsInfinity(d_va1) Or Double.IsNaN(d_va1) Then outputs.VirtualOutsideDiaP = 0 Else outputs.VirtualOutsideDiaP = d_va1
        If Double.IsInfinity(d_vb1) Or Double.IsNaN(d_vb1) Then outputs.VirtualBaseDiaP = d_vb1 Else outputs.VirtualBaseDiaP = d_vb1
        If Double.IsInfinity(d_v1) Or Double.IsNaN(d_v1) Then outputs.VirtualPitchDiaP = 0 Else outputs.VirtualPitchDiaP = d_v1
        If Double.IsInfinity(d_vf1) Or Double.IsNaN(d_vf1) Then outputs.VirtualRootDiaP = 0 Else outputs.VirtualRootDiaP = d_vf1


        If Double.IsInfinity(ToothHeightP) Or Double.IsNaN(ToothHeightP) Then outputs.ToothHeightP = 0 Else outputs.ToothHeightP = ToothHeightP
        If Double.IsInfinity(R_e1) Or Double.IsNaN(R_e1) Then outputs.PitchConeRadiusP = 0 Else outputs.PitchConeRadiusP = R_e1

        If Double.IsInfinity(Delta_2) Or Double.IsNaN(Delta_2) Then outputs.txtPitchAngleG = 0 Else outputs.txtPitchAngleG = Delta_2
        If Double.IsInfinity(Theta_a2) Or Double.IsNaN(Theta_a2) Then outputs.txtaddendumAngleG = 0 Else outputs.txtaddendumAngleG = Theta_a2
        If Double.IsInfinity(Theta_f2) Or Double.IsNaN(Theta_f2) Then outputs.txtDedendumAngleG = 0 Else outputs.txtDedendumAngleG = Theta_f2

        If Double.IsInfinity(d_va2) Or Double.IsNaN(d_va2) Then outputs.VirtualOutsideDiaG = 0 Else outputs.VirtualOutsideDiaG = d_va2
        If Double.IsInfinity(d_vb2) Or Double.IsNaN(d_vb2) Then outputs.VirtualBaseDiaG = 0 Else outputs.VirtualBaseDiaG = d_vb2
        If Double.IsInfinity(d_v2) Or Double.IsNaN(d_v2) Then outputs.VirtualPitchDiaG = d_v2 Else outputs.VirtualPitchDiaG = d_v2
        If Double.IsInfinity(d_vf2) Or Double.IsNaN(d_vf2) Then outputs.VirtualRootDiaG = 0 Else outputs.VirtualRootDiaG = d_vf2

        If Double.IsInfinity(ToothHeightG) Or Double.IsNaN(ToothHeightG) Then outputs.ToothHeightG = 0 Else outputs.ToothHeightG = ToothHeightG
        If Double.IsInfinity(R_e2) Or Double.IsNaN(R_e2) Then outputs.PitchConeRadiusG = 0 Else outputs.PitchConeRadiusG = R_e2

        If Double.IsInfinity(b1) Or Double.IsNaN(b1) Then outputs.txtFaceW1 = 0 Else outputs.txtFaceW1 = b1
        If Double.IsInfinity(b2) Or Double.IsNaN(b2) Then outputs.txtFaceW2 = 0 Else outputs.txtFaceW2 = b2

        ' This is the face width divided by the outer cone distance, so b1 = 30 and R_e1 = 100
        ' give 0.3. A zero R_e1 makes the ratio infinite or NaN, and it is reported as 0.
        If Double.IsInfinity(b1 / R_e1) Or Double.IsNaN(b1 / R_e1) Then outputs.txtFaceWR1 = 0 Else outputs.txtFaceWR1 = b1 / R_e1
        If Double.IsInfinity(b2 / R_e2) Or Double.IsNaN(b2 / R_e2) Then outputs.txtFaceWR2 = 0 Else outputs.txtFaceWR2 = b2 / R_e2

        ' FailureString is copied on every path past the early return, so the caller sees the
        ' failure text alongside the results.
        outputs.FailureString = FailureString

        ' A gear pitch angle above 89 degrees fails both the strength check and the geometry,
        ' overriding what the branches above set. Delta_2 = 89 itself still passes.
        If Delta_2 > 89 Then
            outputs.txtStrCheck = False
            outputs.IsGeometryFail = True
        End If


        ' The involute check runs only when the geometry has not already failed. It assigns only
        ' IsGeometryFail and Arr_AlphaInvolute and never changes txtStrCheck.
        If Not outputs.IsGeometryFail Then

            Dim Gtheta, Alpha, referenceModule, Z_v As Double
            Dim VBaseCircle, ThetA, TransConRatio, BaseHelixAngle As Double
            'GEOMETRIC LIMIT CHECK
            Alpha = Alpha_n * PI / 180
            ' The module and the diameters below are read back from the output fields, so the
            ' check works on the same rounded values the display shows.
            referenceModule = outputs.txtTanMod

            'Pinion calculation
            Z_v = Z1
            ' Here TransConRatio and RefPitchDia both hold the pinion pitch diameter, VBaseCircle
            ' holds the outer diameter, and ThetA holds the pitch angle in degrees.
            TransConRatio = outputs.lblPitchDiaP
            Dim RefPitchDia = outputs.lblPitchDiaP
            VBaseCircle = outputs.lblOuterDiaP
            Dim VRootCircle = outputs.lblRootDiaP
            Dim baseCircle = outputs.lblBaseDiaP
            ThetA = outputs.txtPitchAngleP

            ' Any non-positive tooth count or diameter fails the geometry and skips the curve, so
            ' prepGetInvoluteCurve_BevelGear is not called with it. This includes a 0 that the
            ' guards above wrote in place of an infinite or NaN value.
            If Z_v <= 0 Or TransConRatio <= 0 Or VBaseCircle <= 0 Or VRootCircle <= 0 Or baseCircle <= 0 Then
                outputs.IsGeometryFail = True
            End If

            If Not outputs.IsGeometryFail Then

                ' The argument 0 is passed for the pinion and 1 for the gear. The loops below read
                ' Arr_AlphaInvolute entries 0 to 11 after this call.
                prepGetInvoluteCurve_BevelGear(Alpha, Z_v, VBaseCircle, baseCircle, TransConRatio, VRootCircle, 0, ThetA, referenceModule, RefPitchDia)
                'calculate involute curve
                For i As Double = 0 To 11 Step 2
                    ' The even indices 0, 2, …, 10 are checked first and the odd ones next. Both
                    ' loops apply the same test, so every one of the twelve entries must end up
                    ' zero or negative.
                    Gtheta = Arr_AlphaInvolute(i)
                    ' Values within 0.00002 of zero are set to 0 in the array itself, so later
                    ' readers of Arr_AlphaInvolute see the 0. For example, 0.00001 passes as 0,
                    ' 0.00003 fails, and -0.5 passes.
                    If Abs(Gtheta) < 0.00002 Then
                        Arr_AlphaInvolute(i) = 0
                        Gtheta = 0
                    End If
                    ' A failure does not end the loop, so the remaining entries are still snapped
                    ' to 0.
                    If Double.IsInfinity(Gtheta) Or Double.IsNaN(Gtheta) Or Gtheta > 0 Then
                        outputs.IsGeometryFail = True
                    End If
                Next


                ' The odd indices 1 to 11 get the same snap-and-sign test as the even ones.
                For i As Double = 1 To 11 Step 2
                    Gtheta = Arr_AlphaInvolute(i)
                    If Abs(Gtheta) < 0.00002 Then
                        Arr_AlphaInvolute(i) = 0
                        Gtheta = 0
                    End If
                    If Double.IsInfinity(Gtheta) Or Double.IsNaN(Gtheta) Or Gtheta > 0 Then
                        outputs.IsGeometryFail = True
                    End If
                Next

            End If

            'Gear Calculation
            If Not outputs.IsGeometryFail Then

                ' This gear pass is reached only when the pinion passed. Z_v now holds Z2 and the
                ' diameters come from the gear fields, but RefPitchDia is not reassigned and still
                ' holds the pinion pitch diameter when it is passed on.
                Z_v = Z2
                TransConRatio = outputs.lblPitchDiaG
                VBaseCircle = outputs.lblOuterDiaG
                VRootCircle = outputs.lblRootDiaG
                baseCircle = outputs.lblBaseDiaG
                ' theta3 is the gear pitch angle in degrees. It is at most 89 here, or 0 if
                ' Delta_2 was NaN.
                Dim theta3 = outputs.txtPitchAngleG
                If Z_v <= 0 Or TransConRatio <= 0 Or VBaseCircle <= 0 Or VRootCircle <= 0 Or baseCircle <= 0 Then
                    outputs.IsGeometryFail = True
                End If
                If Not outputs.IsGeometryFail Then

                    ' The loops below check Arr_AlphaInvolute again after this gear call, using
                    ' the same twelve indices.
                    prepGetInvoluteCurve_BevelGear(Alpha, Z_v, VBaseCircle, baseCircle, TransConRatio, VRootCircle, 1, theta3, referenceModule, RefPitchDia)
                    'calculate involute curve
                    For i As Double = 0 To 11 Step 2
                        ' This is the same snap-and-sign test as for the pinion, with the same
                        ' 0.00002 threshold.
                        Gtheta = Arr_AlphaInvolute(i)
                        If Abs(Gtheta) < 0.00002 Then
                            Arr_AlphaInvolute(i) = 0
                            Gtheta = 0
                        End If
                        If Double.IsInfinity(Gtheta) Or Double.IsNaN(Gtheta) Or Gtheta > 0 Then
                            outputs.IsGeometryFail = True
                        End If
                    Next

                    For i As Double = 1 To 11 Step 2
                        Gtheta = Arr_AlphaInvolute(i)
                        If Abs(Gtheta) < 0.00002 Then
                            Arr_AlphaInvolute(i) = 0
                            Gtheta = 0
                        End If
                        If Double.IsInfinity(Gtheta) Or Double.IsNaN(Gtheta) Or Gtheta > 0 Then
                            outputs.IsGeometryFail = True
                        End If
                    Next
                End If
            End If
        End If

        ' On this normal exit, whether the geometry failed is reported only through
        ' IsGeometryFail, and the strength result through txtStrCheck.
        Return outputs
' This is the target of On Error. Nothing is returned here, so after an error the caller gets the
' default value of Struct_BevelGearOutPuts instead of the partly filled record.
ErrLabel:
    End Function


End Module
