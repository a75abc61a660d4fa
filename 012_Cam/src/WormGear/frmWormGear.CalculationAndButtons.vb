' Runs the worm gear calculation behind this form and handles the buttons and list that act on its
' results. Calculate_Results rescales the WormGear inputs for clsWormGearC.A_CALCULATE and runs
' it. It then scales the returned structure back into WormGear properties and form fields, sets
' the strength-check display and button states, and rebuilds lists 4 to 8. btnCalculate_Click
' calls it and opens the results tab when it succeeds. btnAdvanced_Click shows the stored factors
' in a dialog picked by StdChoosen, and btnCreate_Click builds the part and closes the form. In
' this code Create is re-enabled only by Calculate_Results, so clicking list item code 5 means
' recalculating before Create can be used again.
Option Strict Off
Option Explicit On
Imports System.Math
Imports varType = Microsoft.VisualBasic.Constants
Imports PriteRa

Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    'This is the object referencng the Failure reasons

    'For Infinity Result

    ''' <summary>Calculates and shows the results; False when the calculation threw.</summary>
    Private Function Calculate_Results() As Boolean

        Dim ResultStructure As PriteRa.clsWormGearC.Struct_WormGearOutputs
        Dim UserOrStandardFlag As Boolean

        ' An exception in here is reported and Create is disabled. Fields already assigned keep
        ' their new values, and the strength text and lists are not updated.
        Try
            Dim objCalculation As PriteRa.clsWormGearC

            ' A new calculator is made on every call, so nothing from an earlier run is carried
            ' inside it.
            objCalculation = New PriteRa.clsWormGearC

            ' The flag simply follows chkUser.Checked and is passed as the last argument of
            ' A_CALCULATE.
            If Me.chkUser.Checked = False Then
                UserOrStandardFlag = False 'When True it should call standard
            ElseIf Me.chkUser.Checked = True Then
                UserOrStandardFlag = True 'When True it should call standard
            End If

            ' Cleared before each run so a value left by an earlier calculation does not carry
            ' over into this one.
            InfinityResultPresent = False

            ' Inputs are rescaled before the call. The pressure angle goes from radians to degrees
            ' (PI/9 becomes 20) and power is divided by 1000. Speed goes from rad/s to rev/min
            ' (2*PI becomes 60), and bearing span, support distance and mounting hole diameter are
            ' multiplied by 1000. Arguments are positional, so their order must match
            ' A_CALCULATE's parameter list exactly.
            ResultStructure = objCalculation.A_CALCULATE(StdChoosen, Me.WormGear.Guide.GeometricalParameters, Me.WormGear.Guide.DesignMethod, Me.WormGear.Guide.Load, Me.WormGear.Guide.Driver, Me.WormGear.Guide.WithFan, Me.WormGear.Guide.OilCooling, Me.WormGear.Guide.Lubrication, Me.WormGear.ToothFormOfWormInput, Me.WormGear.WormDiametralQuotientInput, Me.WormGear.TransmissionRatioInput, Me.WormGear.Col1Input, Me.WormGear.Col2Input, Me.WormGear.Col3Input, Me.WormGear.Col4Input, Me.WormGear.Col5Input, Me.WormGear.PressureAngleInput * (180 / PI), Me.WormGear.LeadAngleDirectionInput, Me.WormGear.PowerInput * 10 ^ -3, Me.WormGear.SpeedInput * (60 / (2 * PI)), Me.WormGear.TorqueInput, Me.WormGear.EfficiencyInput, Me.WormGear.RunningPeriodInput, Me.WormGear.AverageRunningTimeInput, Me.WormGear.TotalRunningTimeInput, Me.WormGear.ServiceFactorInput, Me.WormGear.BearingSpan * 1000, Me.WormGear.PitchPointDistanceFromSupport * 1000, Me.WormGear.UltimateTensileStrength, Me.WormGear.MountingHoleDiameterInput * 1000, Me.WormGear.SurfaceStressFactorSC1, Me.WormGear.SurfaceStressFactorSC2, Me.WormGear.BendingStressFactorSB1, Me.WormGear.BendingStressFactorSB2, materialCombinatioID, materialFactor_Y, materialFactor_K3, materialFactor_Yw, materialE_red, materialContactStress, materialBendingStress, UserOrStandardFlag)
            ' Lengths come back on the calculator's scale and are divided by 1000, the inverse of
            ' the multiplication on the way in; an axial module of 4 becomes 0.004.
            Me.WormGear.AxialModuleOutput = ResultStructure.Struct_AxialModule / 1000
            Me.WormGear.NormalModuleOutput = ResultStructure.Struct_NormalModule / 1000
            Me.WormGear.WormAddendum = ResultStructure.Struct_WormAddendum / 1000
            Me.WormGear.WormDedendum = ResultStructure.Struct_WormDedendum / 1000
            Me.WormGear.RunningClearance = ResultStructure.Struct_RunningClearance / 1000
            Me.WormGear.WormGearThroatDiameter = ResultStructure.Struct_WormGearThroatDiameter / 1000
            Me.WormGear.OutsideDiameter_WormGear = ResultStructure.Struct_WormGearOutsideDiameter / 1000
            ' The face radius is taken as half the worm root diameter, then scaled, so a root
            ' diameter of 40 gives 0.02.
            Me.WormGear.RadiusOfWormGearFace = (ResultStructure.Struct_WormRootDiameter / 2) / 1000
            Me.WormGear.CenterDistanceOutput = ResultStructure.Struct_CenterDistance / 1000
            ' Velocities, torque and forces are stored as returned, with no rescaling.
            Me.WormGear.SlidingVelocityOutput = ResultStructure.Struct_SlidingVelocity
            Me.WormGear.RubbingSpeedOutput = ResultStructure.Struct_RubbingSpeed
            ' Power is multiplied by 1000, undoing the division applied to PowerInput before the
            ' call.
            Me.WormGear.PowerOutput = ResultStructure.Struct_InputPower * 1000
            Me.WormGear.TorqueOutput = ResultStructure.Struct_WormTorque
            ' Converts rev/min back to rad/s; 30 rev/min gives PI.
            Me.WormGear.SpeedOutput = PI / 30 * ResultStructure.Struct_WormSpeed 'REVISION
            Me.WormGear.NormalForceOutput = ResultStructure.Struct_NormalForce
            Me.WormGear.TangetialForceOutput = ResultStructure.Struct_TangetialForce 'REVISION
            Me.WormGear.ThrustForceOutput = ResultStructure.Struct_ThrustForce 'REVISION
            Me.WormGear.SeparatingForceOutput = ResultStructure.Struct_SeparatingForce
            ' These two get the raw factors of safety here and are assigned again below with text
            ' from regionalObj.FormatNumber, which is the value that remains.
            Me.WormGear.FactorOfSafetyForBendingOutput = ResultStructure.Struct_FactorOfSafetyBending 'REVISION
            Me.WormGear.FactorOfSafetyForDeflectionOutput = ResultStructure.Struct_FactorOfSafetyDeflection 'REVISION


            Me.WormGear.PitchDiameter_Worm = ResultStructure.Struct_WormPitchDiameter / 1000
            Me.WormGear.PitchDiameter_WormGear = ResultStructure.Struct_WormGearPitchDiameter / 1000 'REVISION
            Me.WormGear.OutsideDiameter_Worm = ResultStructure.Struct_WormOutsideDiameter / 1000 'REVISION
            Me.WormGear.RootDiameter_Worm = ResultStructure.Struct_WormRootDiameter / 1000
            Me.WormGear.RootDiameter_WormGear = ResultStructure.Struct_WormGearRootDiameter / 1000 'REVISION
            ' The base circle diameter is set from the same throat diameter used for
            ' WormGearThroatDiameter above.
            Me.WormGear.BaseCircleDiameter_WormGear = ResultStructure.Struct_WormGearThroatDiameter / 1000
            ' Degrees back to radians; 90 becomes PI/2.
            Me.WormGear.HelixAngle_WormGear = ResultStructure.Struct_WormHelixAngle * (PI / 180)
            Me.WormGear.LeadAngle_Worm = ResultStructure.Struct_WormGearHelixAngle * (PI / 180) 'REVISION
            Me.WormGear.TipReliefRadius_Worm = ResultStructure.Struct_TipReliefRadius / 1000
            Me.WormGear.RootReliefRadius_Worm = ResultStructure.Struct_RootReliefRadius / 1000
            Me.WormGear.WormGearWidth_WormGear = ResultStructure.Struct_WormGearWidth / 1000 'REVISION
            Me.WormGear.WormAxialPitch_Worm = ResultStructure.Struct_WormAxialPitch / 1000
            Me.WormGear.LengthOfWorm_Worm = ResultStructure.Struct_Wormlength / 1000
            Me.WormGear.LeadOfWorm_Worm = ResultStructure.Struct_LeadOfWorm / 1000 'REVISION

            Me.WormGear.AxialToothThickness_Worm = ResultStructure.Struct_AxialTooththickness / 1000
            Me.WormGear.NormalToothThickness_Worm = ResultStructure.Struct_NormalToothThickness / 1000

            ' These form-level fields keep the calculator's own scale, without the division by
            ' 1000 used for the WormGear properties, so code reading them must expect that scale.
            WormAddendum = ResultStructure.Struct_WormAddendum
            WormGearAddendum = ResultStructure.Struct_WormGearAddendum 'REVISION
            WormToothDepth = ResultStructure.Struct_DepthOfWormThread
            RunningClearance = ResultStructure.Struct_RunningClearance
            LeadAngleOfWormGear = ResultStructure.Struct_LeadAngleOfWormGear 'REVISION

            ' The force outputs are assigned again from the same structure fields;
            ' RadialForceOutput is the only one first set here.
            Me.WormGear.NormalForceOutput = ResultStructure.Struct_NormalForce 'REVISION
            Me.WormGear.TangetialForceOutput = ResultStructure.Struct_TangetialForce
            Me.WormGear.RadialForceOutput = ResultStructure.Struct_RadialForce
            Me.WormGear.ThrustForceOutput = ResultStructure.Struct_ThrustForce
            Me.WormGear.SeparatingForceOutput = ResultStructure.Struct_SeparatingForce

            ' These properties receive text formatted by regionalObj rather than the raw number.
            Me.WormGear.FactorOfSafetyForPittingOutput = regionalObj.FormatNumber(ResultStructure.Struct_FactorOfSafetyPitting, "")
            Me.WormGear.FactorOfSafetyForBendingOutput = regionalObj.FormatNumber(ResultStructure.Struct_FactorOfSafetyBending, "")
            Me.WormGear.FactorOfSafetyForDeflectionOutput = regionalObj.FormatNumber(ResultStructure.Struct_FactorOfSafetyDeflection, "")


            ' Stresses are multiplied by 10^6, so 120 becomes 1.2E8; the deflections below are
            ' divided by 1000 like the other lengths.
            Me.WormGear.WormBendingStressOutput = ResultStructure.Struct_WormBendingStress * 10 ^ 6
            Me.WormGear.AllowableWormBendingStressOutput = ResultStructure.Struct_AllowableWormBendingStress * 10 ^ 6
            Me.WormGear.WormGearContactStressOutput = ResultStructure.Struct_WormGearContactStress * 10 ^ 6
            Me.WormGear.AllowableWormGearContactStressOutput = ResultStructure.Struct_AllowableWormGearContactStress * 10 ^ 6
            Me.WormGear.EquivalentLoadOutput = ResultStructure.Struct_EquivalentLoad
            Me.WormGear.WormDeflectionOutput = ResultStructure.Struct_WormDeflection / 1000  'REVISION
            Me.WormGear.AllowableWormDeflectionOutput = ResultStructure.Struct_AllowableWormDeflection / 1000  'REVISION

            Me.WormGear.MinPermissibleTorqueForWearOutput = regionalObj.FormatNumber(ResultStructure.Struct_MinPermissibleTorqueWear, "")
            Me.WormGear.MinPermissibleTorqueForStrengthOutput = regionalObj.FormatNumber(ResultStructure.Struct_MinPermissibleTorqueStrength, "")
            Me.WormGear.NormalPowerRatingOutput = regionalObj.FormatNumber(ResultStructure.Struct_PowerRatingWormGear, "")  'RATING WORMGEAR

            ' The friction coefficient is stored twice; CoeffOfFriction is the copy that
            ' btnAdvanced_Click shows.
            Me.WormGear.CoeffOfFriction = ResultStructure.Struct_CoefficientOfFriction  'REVISION

            Me.WormGear.CoefficientOfFrictionOutput = ResultStructure.Struct_CoefficientOfFriction  'REVISION
            Me.WormGear.EfficiencyWithWormDrivingOutput = regionalObj.FormatNumber(ResultStructure.Struct_EfficiencyWormDriving, "")
            Me.WormGear.EfficiencyWithWormGearDrivingOutput = regionalObj.FormatNumber(ResultStructure.Struct_EfficiencywormGearDriving, "")

            Me.WormGear.SpeedFactorForWear_WormOutput = ResultStructure.Struct_WormSpeedFactorWear  'REVISION
            Me.WormGear.SpeedFactorForWear_WormGearOutput = ResultStructure.Struct_WormGearSpeedFactorWear  'REVISION
            Me.WormGear.SpeedFactorForStrength_WormOutput = ResultStructure.Struct_WormSpeedFactorStrength  'REVISION
            Me.WormGear.SpeedFactorForStrength_WormGearOutput = ResultStructure.Struct_WormGearSpeedFactorStrength  'REVISION


            ' These factors are only stored here. btnAdvanced_Click reads them back into the
            ' factor dialogs, so a dialog shows whatever the last run assigned.
            Me.WormGear.ZoneFactorOutput = ResultStructure.Struct_ZoneFactor  'REVISION
            Me.WormGear.LocationFactorForEquivalentLoadOutput = ResultStructure.Struct_LocationFactorEquivalentLoad  'REVISION
            Me.WormGear.TemperatureSafetyFactor = ResultStructure.Struct_TemperatureSafetyFactor 'REVISION
            Me.WormGear.BendingStressFactor = ResultStructure.Struct_BendingStressFactor  'REVISION
            Me.WormGear.GeometryFactor = ResultStructure.Struct_GeometryFactor  'REVISION
            Me.WormGear.MaterialFactor = ResultStructure.Struct_MaterialFactor  'REVISION
            Me.WormGear.RoughnessFactor = ResultStructure.Struct_RoughnessFactor  'REVISION
            Me.WormGear.LubricantFactor = ResultStructure.Struct_LubricantFactor  'REVISION
            Me.WormGear.VelocityFactor = ResultStructure.Struct_VelocityFactor  'REVISION
            Me.WormGear.ContactStressFactor = ResultStructure.Struct_ContactStressFactor  'REVISION
            Me.WormGear.OilFactor = ResultStructure.Struct_OilFactor  'REVISION
            Me.WormGear.ContactRatioFactor = ResultStructure.Struct_ContactRatioFactor  'REVISION
            Me.WormGear.FormFactor = ResultStructure.Struct_FormFactor  'REVISION
            Me.WormGear.HelixAngleFactor = ResultStructure.Struct_HelixAngleFactor  'REVISION
            Me.WormGear.LifeFactor = ResultStructure.Struct_LifeFactor  'REVISION

            ' Any non-empty failure string counts as a failed strength check. The string is kept
            ' in FailureReasonNumbers for the failure-display button, which is enabled only in
            ' this branch.
            If ResultStructure.Struct_FailureString <> "" Then
                Me.WormGear.StrengthCheckOutput = SEERWormGear.WormGearStrengthChceck.Failed
                FailureReasonNumbers = ResultStructure.Struct_FailureString
                btnDisplayFailuerForm.Enabled = True
                btnCreate.Enabled = False
            Else
                Me.WormGear.StrengthCheckOutput = SEERWormGear.WormGearStrengthChceck.Success
                btnDisplayFailuerForm.Enabled = False
                btnCreate.Enabled = True
            End If

            'Write success/Failure.
            If Me.WormGear.StrengthCheckOutput = SEERWormGear.WormGearStrengthChceck.Success Then
                ' Index 0 of ArrayStrengthCheck holds the success text and index 1 the failure
                ' text, each paired with a green or red background.
                txtStrengthCheck.Text = ArrayStrengthCheck(0)
                txtStrengthCheck.BackColor = System.Drawing.Color.Green

            Else
                txtStrengthCheck.Text = ArrayStrengthCheck(1)
                txtStrengthCheck.BackColor = System.Drawing.Color.Red

            End If

            ' This runs after the strength branch, so the final state of Create depends only on
            ' Struct_IsGeometryFail. A failed strength check with sound geometry ends with Create
            ' enabled.
            If ResultStructure.Struct_IsGeometryFail = True Then
                btnCreate.Enabled = False
            Else
                btnCreate.Enabled = True
            End If


            ' The lists are rebuilt only after every output has been stored, and an exception
            ' anywhere above skips them.
            Call BuildSEList4()
            Call BuildSEList5()
            Call BuildSEList6()
            Call BuildSEList7()
            Call BuildSEList8()
            Return True

        Catch ex As Exception
            ' On any exception Create is disabled and False is returned, so btnCalculate_Click
            ' leaves the current tab selected.
            btnCreate.Enabled = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Runs the calculation and switches to the second tab only when Calculate_Results reports
    ''' success.
    ''' </summary>
    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click

        ' Standard 1 disables Advanced. Nothing in this code re-enables it, and btnAdvanced_Click
        ' has no branch for 1 anyway.
        If StdChoosen = 1 Then
            btnAdvanced.Enabled = False
        End If

        ' The results tab is selected only when the calculation completed.
        If Calculate_Results() Then
            TabControl1.SelectTab(1)
        End If


    End Sub
    Private Sub btnCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCreate.Click

        ' The form is hidden while the part is built and closed once CreatePart has returned or
        ' its failure has been shown.
        Me.Hide()
        Try
            Call CreatePart()
        Catch ex As Exception
            ' The user sees the generic errGeneric text with the form caption as title, not
            ' ex.Message, and Close runs whether or not CreatePart threw.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
        Me.Close()

    End Sub
    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvanced.Click

        Try
            ' Standards 2 and 4 share frmFactors, with speed, zone, temperature and friction
            ' factors, while 3 uses frmFactorsDIN. Any other value shows nothing, and the empty
            ' Catch means a failure while building a dialog gives no message.
            If StdChoosen = 2 Or StdChoosen = 4 Then

                Dim frmAdvancedFactor As New frmFactors

                frmAdvancedFactor.btnOk.Text = ButtonOK
                frmAdvancedFactor.btnHelp.Text = ButtonHelp

                frmAdvancedFactor.Text = FactorFormCaption  'REVISION


                frmAdvancedFactor.lblWorm.Text = FactorForm_Worm
                frmAdvancedFactor.lblWormGear.Text = FactorForm_WormGear
                frmAdvancedFactor.lblSpdFact.Text = FactorForm_lblSpdFact
                frmAdvancedFactor.lblSpdFactStrength.Text = FactorForm_lblSpdFactStrength
                frmAdvancedFactor.lblZoneFact.Text = FactorForm_lblZoneFact
                frmAdvancedFactor.lblTempSafetyFact.Text = FactorForm_lblTempSafetyFact
                frmAdvancedFactor.lblCoefOfFriction.Text = FactorForm_lblCoefOfFriction

                ' Values are formatted from the WormGear properties last set by Calculate_Results,
                ' so before any calculation they show whatever those properties already held.
                frmAdvancedFactor.txtSpdFactW.Text = regionalObj.FormatNumber(WormGear.SpeedFactorForWear_WormOutput, "")
                frmAdvancedFactor.txtSpdFactWG.Text = regionalObj.FormatNumber(WormGear.SpeedFactorForWear_WormGearOutput, "")
                frmAdvancedFactor.txtSpdFactStrengthW.Text = regionalObj.FormatNumber(WormGear.SpeedFactorForStrength_WormOutput, "")
                frmAdvancedFactor.txtSpdFactStrengthWG.Text = regionalObj.FormatNumber(WormGear.SpeedFactorForStrength_WormGearOutput, "")
                frmAdvancedFactor.txtZoneFact.Text = regionalObj.FormatNumber(WormGear.ZoneFactorOutput, "")
                frmAdvancedFactor.txtTempSafetyFact.Text = regionalObj.FormatNumber(WormGear.TemperatureSafetyFactor, "")
                frmAdvancedFactor.txtCoefOfFriction.Text = regionalObj.FormatNumber(WormGear.CoeffOfFriction, "")

                ' ShowDialog is modal, so the handler waits here until the dialog closes.
                frmAdvancedFactor.ShowDialog()

            End If

            If StdChoosen = 3 Then
                Dim frmAdvancedFactor As New frmFactorsDIN

                frmAdvancedFactor.btnOk.Text = ButtonOK
                frmAdvancedFactor.btnHelp.Text = ButtonHelp

                frmAdvancedFactor.Text = FactorFormCaption  'REVISION

                frmAdvancedFactor.lblTempSafetyFact.Text = FactorForm_lblTempSafetyFact
                frmAdvancedFactor.lblCoefOfFriction.Text = FactorForm_lblCoefOfFriction
                frmAdvancedFactor.lblBendStressFactor.Text = FactorForm_lblBendStressFactor
                frmAdvancedFactor.lblGeometryFactor.Text = FactorForm_lblGeometryFactor
                frmAdvancedFactor.lblMaterialFactor.Text = FactorForm_lblMaterialFactor
                frmAdvancedFactor.lblRoughnessFactor.Text = FactorForm_lblRoughnessFactor
                frmAdvancedFactor.lblLubricantFactor.Text = FactorForm_lblLubricantFactor
                frmAdvancedFactor.lblVelocityFactor.Text = FactorForm_lblVelocityFactor
                frmAdvancedFactor.lblContStressFactor.Text = FactorForm_lblContStressFactor
                frmAdvancedFactor.lblOilFactor.Text = FactorForm_lblOilFactor
                frmAdvancedFactor.lblContRatioFactor.Text = FactorForm_lblContRatioFactor
                frmAdvancedFactor.lblFormFactor.Text = FactorForm_lblFormFactor
                frmAdvancedFactor.lblHelixAngleFactor.Text = FactorForm_lblHelixAngleFactor
                frmAdvancedFactor.lblLifeFactor.Text = FactorForm_lblLifeFactor

                ' The DIN dialog shares only the temperature and friction factors with the other
                ' dialog; the rest are the DIN-specific factors stored by Calculate_Results.
                frmAdvancedFactor.txtTempSafetyFact.Text = regionalObj.FormatNumber(WormGear.TemperatureSafetyFactor, "")
                frmAdvancedFactor.txtCoefOfFriction.Text = regionalObj.FormatNumber(WormGear.CoeffOfFriction, "")
                frmAdvancedFactor.txtBendStressFactor.Text = regionalObj.FormatNumber(WormGear.BendingStressFactor, "")
                frmAdvancedFactor.txtGeometryFactor.Text = regionalObj.FormatNumber(WormGear.GeometryFactor, "")
                frmAdvancedFactor.txtMaterialFactor.Text = regionalObj.FormatNumber(WormGear.MaterialFactor, "")
                frmAdvancedFactor.txtRoughnessFactor.Text = regionalObj.FormatNumber(WormGear.RoughnessFactor, "")
                frmAdvancedFactor.txtLubricantFactor.Text = regionalObj.FormatNumber(WormGear.LubricantFactor, "")
                frmAdvancedFactor.txtVelocityFactor.Text = regionalObj.FormatNumber(WormGear.VelocityFactor, "")
                frmAdvancedFactor.txtContStressFactor.Text = regionalObj.FormatNumber(WormGear.ContactStressFactor, "")
                frmAdvancedFactor.txtOilFactor.Text = regionalObj.FormatNumber(WormGear.OilFactor, "")
                frmAdvancedFactor.txtContRatioFactor.Text = regionalObj.FormatNumber(WormGear.ContactRatioFactor, "")
                frmAdvancedFactor.txtFormFactor.Text = regionalObj.FormatNumber(WormGear.FormFactor, "")
                frmAdvancedFactor.txtHelixAngleFactor.Text = regionalObj.FormatNumber(WormGear.HelixAngleFactor, "")
                frmAdvancedFactor.txtLifeFactor.Text = regionalObj.FormatNumber(WormGear.LifeFactor, "")

                frmAdvancedFactor.ShowDialog()

            End If

        Catch ex As Exception

        End Try

    End Sub
    ' REVISION REVISION REVISION START
    Private Sub SEListCtrl1_OnItemClicked(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SEListCtrl1.OnItemClicked
        ' Any failing statement is skipped and the handler carries on. If no running Solid Edge is
        ' found, app stays Nothing and the statements after it still run.
        On Error Resume Next
        Dim hItem, hColumn, hItem2 As Object
        Dim lType As Object
        Dim lData As Object
        Dim modelCategory As Object

        hItem = e.hItem
        hColumn = e.hColumn

        ' Create is disabled on every click, whichever item was clicked.
        Me.btnCreate.Enabled = False


        ' GetObject with an empty path attaches to an already running Solid Edge instance rather
        ' than starting one.
        Dim app As SolidEdge.Framework.Interop.Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument = CType(app.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        ' Reads column 1 of the clicked item; lData receives the item's data code, which picks the
        ' action below.
        SEListCtrl1.GetItem(e.hItem, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, hItem2, Nothing, lType, Nothing, lData, Nothing, Nothing, Nothing, Nothing, Nothing, 0)

        ' Only code 5 is handled, so clicks on other items change nothing except disabling Create.
        Select Case System.Convert.ToInt32(System.Convert.ToString(lData))

            Case 5

                Dim frm5 As New SEERCommon.SEERDisplayForms("DTSEERV19")
                ' The dialog is seeded with the current service factor, and its return value
                ' replaces it.
                WormGear.ServiceFactorInput = frm5.DisplayServiceFactor(Font_Name, Font_Size, AppFactorFormCaption, AppFactorLabel, AppFactorLabelDrivingMachine, AppFactorLabelDrivenMachine, AppFactorOption1, AppFactorOption2, AppFactorOption3, AppFactorOption4, ButtonOK, ButtonHelp, "SEER_Help.chm", "WormGear_DesignTab.htm", WormGear.ServiceFactorInput)
                frm5 = Nothing
                ' Writes the new factor into column 1 and passes the same data code back, so the
                ' cell still carries code 5 for the next click.
                Me.SEListCtrl1.SetItem(hItem, 1, 5, 0, 0, WormGear.ServiceFactorInput, 0, 0, "", 0, 0, 0, 0, System.Convert.ToInt32(System.Convert.ToString(lData)))
                ' Create stays disabled after a service-factor change until Calculate_Results runs
                ' again.
                Me.btnCreate.Enabled = False
        End Select

        hItem = Nothing
        hColumn = Nothing
        lType = Nothing
        lData = Nothing
        modelCategory = Nothing

        app = Nothing

        ' Restores single-row selection and repaints the list after the edit.
        Me.SEListCtrl1.SingleRowSelection = True
        Me.SEListCtrl1.Refresh()
    End Sub
    ' REVISION REVISION REVISION END

End Class
End Namespace
