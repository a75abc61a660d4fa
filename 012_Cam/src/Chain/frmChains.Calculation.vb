' Runs a chain-drive calculation for up to three sprockets and writes the results back into the
' shared Chains model and the form. Calculate_Results takes values from Chains, scales them into
' the units the calculator expects, passes them in one call to clsChainsC.A_CALCULATE, and scales
' every returned field back before storing it. Sprocket indexes 0, 1 and 2 of Chains match the S1,
' S2 and S3 fields of the output structure. The strength-check text box and the Create and failure
' buttons are then set from the outcome. The Finally block rebuilds result lists 4 to 10, which
' read the InfinityResultPresent flag this method sets.
Imports System.Data.SQLite
Imports SEERCommon
Imports SEERModel
Imports PriteRa

Namespace Chain
Partial Friend Class frmChains
    Inherits Form

#Region "Local Variables"

#End Region


#Region "Public Functions"

    ''' <summary>
    ''' Every scaling here is the inverse of another one. Inputs are multiplied or divided on the
    ''' way in, and outputs are reversed on the way out. Changing a unit on one side without
    ''' changing the other will skew the stored results by that factor.
    ''' </summary>
    Private Sub Calculate_Results()
        Dim clsChainC As New clsChainsC
        Dim OutputResults As clsChainsC.Struct_ChainsOutputs

        Try
            ' The flag is cleared at the start so that a failure from an earlier run does not stop
            ' the list builders in Finally from showing their notice for this run.
            InfinityResultPresent = False

            ' Both options start at zero, so if neither center-distance adjustment flag is set,
            ' the calculator gets 0 and 0.
            Dim varAlterationOption1 As Integer = 0
            Dim varAlterationOption2 As Integer = 0


            ' The 1_3 flag is checked first, so if both flags are true, only the 1_3 adjustment is
            ' sent (1, 0). The two options are never both 1.
            If Chains.AdjustCenterDistance_1_3 Then
                varAlterationOption1 = 1
                varAlterationOption2 = 0
            ElseIf Chains.AdjustCenterDistance_2_3 Then
                varAlterationOption1 = 0
                varAlterationOption2 = 1
            End If

            ' Arguments are matched by position, so the order must follow the A_CALCULATE
            ' signature. Power is multiplied by 10^-3 (1500 becomes 1.5). Speed is multiplied by
            ' 60/(2π), which turns radians per second into revolutions per minute (2π becomes 60).
            ' Center distances and mounting hole diameters are multiplied by 1000 (0.5 becomes
            ' 500).
            OutputResults = clsChainC.A_CALCULATE(StdChoosen,
                                                 CInt(Chains.Guide.DesignCriteria),
                                                 CInt(Chains.Guide.DesignMethod),
                                                 CInt(Chains.Guide.LoadCalculation),
                                                 CInt(Chains.Guide.NumOfChainLinks),
                                                 Chains.NumOfLinksInput,
                                                 Chains.PowerInput * 10 ^ -3,
                                                 Chains.TorqueInput,
                                                 Chains.SpeedInput * (60 / (Math.PI * 2)),
                                                 Chains.EfficiencyInput,
                                                 Chains.ServiceFactorInput,
                                                 Chains.ApplicationFactorInput,
                                                 Chains.ChainType,
                                                 Chains.ChainSelectionInput,
                                                 Chains.TransmissionRatioInput_1_2,
                                                 Chains.TransmissionRatioInput_1_3,
                                                 Chains(0).NumberOfTeethInput,
                                                 Chains(1).NumberOfTeethInput,
                                                 Chains(2).NumberOfTeethInput,
                                                 Chains.NumOfChainStrandInput,
                                                 Chains.CenterDistanceInput_1_2 * 1000,
                                                 Chains.CenterDistanceInput_1_3 * 1000,
                                                 Chains.CenterDistanceInput_2_3 * 1000,
                                                 Chains.NumOfSprocketsInput,
                                                 varAlterationOption1,
                                                 varAlterationOption2,
                                                 Chains(0).MountingHoleDiaInput * 1000,
                                                 Chains(1).MountingHoleDiaInput * 1000,
                                                 Chains(2).MountingHoleDiaInput * 1000)



            ' Multiplying by 2π/60 reverses the input speed conversion: a returned 60 is stored as
            ' about 6.283 for each sprocket.
            Chains(0).SpeedResult = OutputResults.Struct_Speed_S1 * (Math.PI * 2 / 60)
            Chains(1).SpeedResult = OutputResults.Struct_Speed_S2 * (Math.PI * 2 / 60)
            Chains(2).SpeedResult = OutputResults.Struct_Speed_S3 * (Math.PI * 2 / 60)


            ' Torque is copied through without scaling, matching the unscaled TorqueInput sent in.
            Chains(0).TorqueResult = OutputResults.Struct_Torque_S1
            Chains(1).TorqueResult = OutputResults.Struct_Torque_S2
            Chains(2).TorqueResult = OutputResults.Struct_Torque_S3

            ' Degrees become radians by multiplying by π/180, so a 180 arc of contact is stored as
            ' π.
            Chains(0).AngleOfCotactResult = OutputResults.Struct_ArcOfContact_S1 * (Math.PI / 180)
            Chains(1).AngleOfCotactResult = OutputResults.Struct_ArcOfContact_S2 * (Math.PI / 180)
            Chains(2).AngleOfCotactResult = OutputResults.Struct_ArcOfContact_S3 * (Math.PI / 180)


            ' Tooth counts are stored unscaled. They may differ from the teeth that were entered,
            ' because they come from the calculator's output.
            Chains(0).SprocketTeethResult = OutputResults.Struct_NoOfTeeeth_S1
            Chains(1).SprocketTeethResult = OutputResults.Struct_NoOfTeeeth_S2
            Chains(2).SprocketTeethResult = OutputResults.Struct_NoOfTeeeth_S3

            ' Lengths come back in the calculator's unit and are divided by 1000 before storing; a
            ' pitch diameter of 152.4 becomes 0.1524. The same factor applies to the other
            ' diameters and radii below.
            Chains(0).SprocketPCDResult = OutputResults.Struct_PitchDiameter_S1 / 1000
            Chains(1).SprocketPCDResult = OutputResults.Struct_PitchDiameter_S2 / 1000
            Chains(2).SprocketPCDResult = OutputResults.Struct_PitchDiameter_S3 / 1000

            Chains(0).TipDiameter_MaxResult = OutputResults.Struct_MaxTipDiameter_S1 / 1000
            Chains(1).TipDiameter_MaxResult = OutputResults.Struct_MaxTipDiameter_S2 / 1000
            Chains(2).TipDiameter_MaxResult = OutputResults.Struct_MaxTipDiameter_S3 / 1000

            ' Roller seating angles use the same degree-to-radian factor as the arc of contact.
            Chains(0).RollerSeatingAngle_MaxResult = OutputResults.Struct_MaxRollerSeatAngle_S1 * (Math.PI / 180)
            Chains(1).RollerSeatingAngle_MaxResult = OutputResults.Struct_MaxRollerSeatAngle_S2 * (Math.PI / 180)
            Chains(2).RollerSeatingAngle_MaxResult = OutputResults.Struct_MaxRollerSeatAngle_S3 * (Math.PI / 180)

            Chains(0).ToothFlankRadius_MaxResult = OutputResults.Struct_MaxToothFlankRadius_S1 / 1000
            Chains(1).ToothFlankRadius_MaxResult = OutputResults.Struct_MaxToothFlankRadius_S2 / 1000
            Chains(2).ToothFlankRadius_MaxResult = OutputResults.Struct_MaxToothFlankRadius_S3 / 1000

            Chains(0).RollerSeatingRadius_MaxResult = OutputResults.Struct_MaxRollerSeatingRadius_S1 / 1000
            Chains(1).RollerSeatingRadius_MaxResult = OutputResults.Struct_MaxRollerSeatingRadius_S2 / 1000
            Chains(2).RollerSeatingRadius_MaxResult = OutputResults.Struct_MaxRollerSeatingRadius_S3 / 1000


            ' The minimum geometry limits use the same factors as the maximum ones above: /1000
            ' for lengths and π/180 for angles.
            Chains(0).TipDiameter_MinResult = OutputResults.Struct_MinTipDiameter_S1 / 1000
            Chains(1).TipDiameter_MinResult = OutputResults.Struct_MinTipDiameter_S2 / 1000
            Chains(2).TipDiameter_MinResult = OutputResults.Struct_MinTipDiameter_S3 / 1000

            Chains(0).RollerSeatingAngle_MinResult = OutputResults.Struct_MinRollerSeatAngle_S1 * (Math.PI / 180)
            Chains(1).RollerSeatingAngle_MinResult = OutputResults.Struct_MinRollerSeatAngle_S2 * (Math.PI / 180)
            Chains(2).RollerSeatingAngle_MinResult = OutputResults.Struct_MinRollerSeatAngle_S3 * (Math.PI / 180)

            Chains(0).RollerSeatingRadius_MinResult = OutputResults.Struct_MinRollerSeatingRadius_S1 / 1000
            Chains(1).RollerSeatingRadius_MinResult = OutputResults.Struct_MinRollerSeatingRadius_S2 / 1000
            Chains(2).RollerSeatingRadius_MinResult = OutputResults.Struct_MinRollerSeatingRadius_S3 / 1000

            Chains(0).ToothFlankRadius_MinResult = OutputResults.Struct_MinToothFlankRadius_S1 / 1000
            Chains(1).ToothFlankRadius_MinResult = OutputResults.Struct_MinToothFlankRadius_S2 / 1000
            Chains(2).ToothFlankRadius_MinResult = OutputResults.Struct_MinToothFlankRadius_S3 / 1000

            Chains(0).RootDiameterResult = OutputResults.Struct_MinRootDiameter_S1 / 1000
            Chains(1).RootDiameterResult = OutputResults.Struct_MinRootDiameter_S2 / 1000
            Chains(2).RootDiameterResult = OutputResults.Struct_MinRootDiameter_S3 / 1000

            Chains(0).AbsMaxShroudDiaResult = OutputResults.Struct_ShroudDiameter_S1 / 1000
            Chains(1).AbsMaxShroudDiaResult = OutputResults.Struct_ShroudDiameter_S2 / 1000
            Chains(2).AbsMaxShroudDiaResult = OutputResults.Struct_ShroudDiameter_S3 / 1000

            ' These tooth-side values are single fields shared by all sprockets, not per-sprocket
            ' values.
            Chains.ToothWidthDimensionsResult = OutputResults.Struct_ToothWidth / 1000
            Chains.TransversePitch = OutputResults.Struct_TransversePitch / 1000
            Chains.ToothSideReliefResult = OutputResults.Struct_ToothSideRelief / 1000
            Chains.WidthOverTeeth = OutputResults.Struct_WidthOverTeeth / 1000
            Chains.ToothSideRadius = OutputResults.Struct_ToothSideRadius / 1000

            ' Chain dimensions are set once for the drive as a whole, each divided by 1000.
            Chains.ChainPitchResult = OutputResults.Struct_ChainPitch / 1000
            Chains.MinRollerDiameterResult = OutputResults.Struct_RollerDiameter / 1000
            Chains.MinWidthOverInnerPlateResult = OutputResults.Struct_WidthInnerPlate / 1000
            Chains.MaxBearingPinBodyDiaResult = OutputResults.Struct_BearingPinDiameter / 1000
            Chains.MinBushBoreResult = OutputResults.Struct_BushBore / 1000
            Chains.MinChainPitchDepthResult = OutputResults.Struct_ChainPathDepth / 1000
            Chains.MaxInnerPlateDepthResult = OutputResults.Struct_InnerPlateDepth / 1000
            Chains.MaxWidthOverInnerLinkResult = OutputResults.Struct_WidthInnerLink / 1000
            Chains.MinWidthBetweenOuterPlateResult = OutputResults.Struct_WidthOuterPlate / 1000

            ' Transmission ratios have no unit and are stored as returned.
            Chains.TransmissionRatioResult_1_2 = OutputResults.Struct_TrRatio_12
            Chains.TransmissionRatioResult_1_3 = OutputResults.Struct_TrRatio_13
            ' Corrected and plain center distances are both divided by 1000, which undoes the
            ' ×1000 applied to the center-distance inputs.
            Chains.CorrectedCenterDistanceResult_1_2 = OutputResults.Struct_CD12Corrected / 1000
            Chains.CorrectedCenterDistanceResult_1_3 = OutputResults.Struct_CD13Corrected / 1000
            Chains.CorrectedCenterDistanceResult_2_3 = OutputResults.Struct_CD23Corrected / 1000
            Chains.CenterDistanceResult_1_2 = OutputResults.Struct_CenterDistance_12 / 1000
            Chains.CenterDistanceResult_1_3 = OutputResults.Struct_CenterDistance_13 / 1000
            Chains.CenterDistanceResult_2_3 = OutputResults.Struct_CenterDistance_23 / 1000

            ' Multiplying by 1000 undoes the 10^-3 applied to PowerInput, so a returned 1.5 is
            ' stored as 1500.
            Chains.DiagramPowerResult = OutputResults.Struct_DesignPower * 1000
            Chains.PowerResult = OutputResults.Struct_InputPower * 1000
            Chains.CorrectedPower = OutputResults.Struct_CalCorrectedPower * 1000
            ' Link count, forces and velocity are copied without scaling.
            Chains.NumOfChainLinksResult = OutputResults.Struct_NoOfChainLinks
            Chains.PitchLengthResult = OutputResults.Struct_ChainLength / 1000
            Chains.TractiveForceResult = OutputResults.Struct_TractiveForce
            Chains.CentrifugalForceResult = OutputResults.Struct_CentrifugalForce
            Chains.TotalTractiveForceResult = OutputResults.Struct_TotalTensileForce
            Chains.CircumVelocityResult = OutputResults.Struct_circumferetialVelocity


            Chains.StaticSafetyCoefficientResult = OutputResults.Struct_StaticCoefficient
            Chains.DynamicSafetyCoefficientResult = OutputResults.Struct_DynamicCoefficient
            ' Joint pressures are multiplied by 10^6, so a returned 25 is stored as 25,000,000.
            ' Both the allowable and the calculated pressures use this factor, so they stay
            ' comparable.
            Chains.AllowableJointPressureResult = OutputResults.Struct_AllowJointPressure * 10 ^ 6
            Chains.CalJointPressureResult = OutputResults.Struct_CalJointPressure * 10 ^ 6

            Chains.MultipleStrandFactor = OutputResults.Struct_MultipleStrandFactor
            Chains.ToothCorrectionFactor = OutputResults.Struct_ToothCorrectionFactor

            ' Only a non-empty failure string marks the check as failed. StrengthCheckResult
            ' itself does not drive the UI branch below.
            Chains.StrengthCheckResult = OutputResults.Struct_StrengthCheck
            If OutputResults.Struct_FailureString <> "" Then
                txtStrengthCheck.Text = FailedCaption
                ' The failure string is kept in FailureReasonNumbers for the failure form, which
                ' the button enabled on the next line opens.
                FailureReasonNumbers = OutputResults.Struct_FailureString
                btnDisplayFailuerForm.Enabled = True
                btnCreate.Enabled = False
                txtStrengthCheck.BackColor = Color.Red
            Else
                txtStrengthCheck.Text = PassCaption
                btnDisplayFailuerForm.Enabled = False
                btnCreate.Enabled = True
                txtStrengthCheck.BackColor = Color.Green
            End If

            ' This block runs after the strength-check branch, so the final enabled state of the
            ' Create button comes only from IsGeometryFailed. It replaces whatever the previous
            ' branch set.
            If OutputResults.IsGeometryFailed Then
                btnCreate.Enabled = False
            Else
                btnCreate.Enabled = True
            End If

        Catch ex As Exception
            ' Any exception from the calculation or the result mapping disables Create. Results
            ' already written to Chains before the exception stay in place.
            btnCreate.Enabled = False
            ' The list builders below show the same notice only while InfinityResultPresent is False.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            ' The flag is set after the message box, so the list builders in Finally see it and
            ' skip their own notice.
            InfinityResultPresent = True
        Finally

            ' Finally runs whether the calculation succeeded or threw an exception, so the lists
            ' are rebuilt in both cases. They are rebuilt in order from 4 to 10.
            BuildSEList4()
            BuildSEList5()
            BuildSEList6()
            BuildSEList7()
            BuildSEList8()
            BuildSEList9()
            BuildSEList10()

            ' Both local references are released once the lists have been built from the values
            ' stored in Chains.
            clsChainC = Nothing
            OutputResults = Nothing

        End Try
    End Sub




#End Region


End Class
End Namespace
