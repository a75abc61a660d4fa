' Moves spur-gear design data between the form's SpurGear model and the running Solid Edge
' session, and runs the gear calculation on it. Let_SEProperties writes the string from
' concat_Data into a property of the active document. Get_SEProperties reads that string back from
' the single selected occurrence into seperate_Data, and in an assembly it also checks that the
' occurrence's paired file is present. Calculate converts model values into clsSpurGearC inputs,
' runs Advanced_Calculate, converts the outputs back and adds mounting-hole checks. It then sets
' the strength indicator and the Create button. Each method catches its own exceptions, so callers
' never see a failure.
Imports System.Math
Imports SEERModel
Imports PriteRa

Namespace SpurGear
Partial Friend Class frmSpurGear
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the current design as the text "SEER_Parameters" on the active document; if Solid
    ''' Edge is not running or the call fails, nothing is written and no error is reported.
    ''' </summary>
    Private Sub Let_SEProperties()
        Try
            Dim oApp As SolidEdge.Framework.Interop.Application
            ' GetObject with an empty path attaches to an already running instance and throws if
            ' none exists, which lands in the empty Catch.
            oApp = GetObject(, "SolidEdge.Application")
            ' The value comes from concat_Data, so Get_SEProperties can later read it back through
            ' seperate_Data.
            oApp.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", concat_Data())
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads saved parameters from the selected occurrence and, in assemblies, checks that both
    ''' files of the pair are present. Any failure, including a missing property or a missing pair,
    ''' ends with loadStatus = 2. A selection count other than one leaves loadStatus unchanged.
    ''' </summary>
    Private Sub Get_SEProperties()

        Dim oApp As SolidEdge.Framework.Interop.Application
        Dim aa As Object
        Dim AsmDocFlag As Boolean = False
        Dim ActiveDoc As Object = Nothing

        Try
            oApp = GetObject(, "SolidEdge.Application")


            Dim selected As SolidEdge.Framework.Interop.SelectSet
            selected = CType(oApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).SelectSet

            ' With zero or several selected items, nothing is loaded and the method returns before
            ' the Catch, so loadStatus is not set to 2.
            If selected.Count <> 1 Then
                Exit Sub
            End If

            ' Reads the property from the occurrence's own document, not the assembly; a missing
            ' "SEER_Parameters" throws and is handled as a load failure.
            aa = selected.Item(1).OccurrenceDocument.Properties()("Custom")("SEER_Parameters").Value
            ' The parameters are parsed here, before the pair check below, so they are already
            ' applied even when that check later raises the error.
            seperate_Data(CStr(aa))

            ' Or evaluates both comparisons; either assembly type (ordinary or synchronous) turns
            ' on the pair check.
            If oApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or oApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                AsmDocFlag = True
            Else
                AsmDocFlag = False
            End If
            If AsmDocFlag Then
                Dim ActiveDocOccurrenceCount As Integer = 0
                Dim Ctr As Integer = 0
                Dim blnErrStatus As Boolean = False
                Dim blnHubFlag As Boolean = False
                Dim blnShaftFlag As Boolean = False

                ActiveDoc = oApp.ActiveDocument
                ActiveDocOccurrenceCount = ActiveDoc.Occurrences.Count

                ' A pair needs at least two occurrences; with fewer, the error is raised without
                ' scanning.
                If ActiveDocOccurrenceCount >= 2 Then
                    Dim strSelectedOCC As String = String.Empty
                    Dim ActiveFileName As String = String.Empty
                    Dim ActiveOCCName As String = String.Empty
                    strSelectedOCC = selected.Item(1).OccurrenceFileName()
                    ' The partner file name is derived from the selected occurrence's file name
                    ' and AnotherEditFileName; the loop below looks for both names.
                    ActiveFileName = SEERCommon.FileUtils.GetEditFileName(strSelectedOCC, AnotherEditFileName)

                    ' Occurrence indexes are 1-based, so the loop runs from 1 to Count inclusive.
                    For Ctr = 1 To ActiveDocOccurrenceCount

                        ActiveOCCName = ActiveDoc.Occurrences.Item(Ctr).OccurrenceFileName()

                        ' A file counts only if its path matches exactly and it exists on disk.
                        ' Because of the Else, an occurrence matching the selected name is never
                        ' also tested against the partner name.
                        If ActiveOCCName = strSelectedOCC And System.IO.File.Exists(ActiveOCCName) = True Then
                            blnHubFlag = True
                        Else : If ActiveOCCName = ActiveFileName And System.IO.File.Exists(ActiveOCCName) = True Then
                                blnShaftFlag = True
                            End If
                        End If

                        ' Stops scanning as soon as both files have been found.
                        If blnHubFlag And blnShaftFlag Then
                            Exit For
                        End If
                    Next
                    ' The error is raised if either file is missing, e.g. selected file found but
                    ' partner absent.
                    If Not blnHubFlag Or Not blnShaftFlag Then
                        blnErrStatus = True
                    End If
                Else
                    blnErrStatus = True
                End If

                ' The message is shown first; the bare exception then routes control into the
                ' Catch so loadStatus is set.
                If blnErrStatus Then
                    MsgBox(strErrRelatedPairMissing, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                    Throw New Exception
                End If

            End If

        Catch ex As Exception
            ' A value of 2 marks a failed load for the caller; the Finally releases the COM
            ' references either way.
            loadStatus = 2
        Finally
            oApp = Nothing
            aa = Nothing
            ActiveDoc = Nothing
        End Try
    End Sub

#Region "Calculate"
    ''' <summary>
    ''' Builds the calculator input from the model, runs Advanced_Calculate and writes results back
    ''' into the model with reversed unit scaling. It then adds pinion and gear mounting-hole checks
    ''' and updates the strength display and the Create button. Any exception is swallowed, which
    ''' can leave the model partly updated.
    ''' </summary>
    Private Sub Calculate()
        Try
            ' Reset at the start of every run.
            InfinityResultPresent = False
            Dim Inputs As New clsSpurGearC.Struct_SpurGearInputs
            Dim OutPuts As New clsSpurGearC.Struct_SpurGearOutPuts
            Dim ba As New clsSpurGearC

            Inputs.stdChoosen = stdChoosen

            ' The Guide values are shifted up by one for the calculator, e.g. 0 becomes 1; the
            ' later Inputs.TG = 1 and Inputs.AC = 1 tests therefore match Guide values of 0.
            Inputs.TG = SpurGear.Guide.GearType + 1
            Inputs.CG = SpurGear.Guide.OutGeometricParameter + 1
            Inputs.LC = SpurGear.Guide.LoadCalculation + 1
            ' Advanced maps to 3 and every other setting maps to 1, so 2 is never passed here.
            If SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Advanced Then
                Inputs.SC = 3
            Else
                Inputs.SC = 1
            End If

            Inputs.SC2 = SpurGear.Guide.StrengthCalculation2 + 1
            Inputs.FV_Renamed = SpurGear.Guide.FaceWidthValues + 1
            ' Divides by 1000 for the calculator, e.g. 5000 becomes 5; PowerResultP multiplies by
            ' 1000 on the way back.
            Inputs.txtPower1 = SpurGear.PowerP / 1000
            ' Converts rad/s to rev/min: 104.72 rad/s × 60 / (2π) ≈ 1000. SpeedResultP applies the
            ' inverse.
            Inputs.txtSpeed1 = 60 / (2 * PI) * SpurGear.SpeedP
            Inputs.txtEffFaceWidth = SpurGear.EffeciencyP
            'load_linking
            Inputs.txtPower = Inputs.txtPower1
            Inputs.txtTorque = SpurGear.TorqueP
            Inputs.txtTorque1 = SpurGear.TorqueP
            'ends
            Inputs.cboSpecification = SpurGear.GearAccuracy
            Inputs.cboDGearRatio = SpurGear.DesiredGearRatio
            Inputs.cboTeeth1 = SpurGear.NumberOfTeethP
            Inputs.cboTeeth2 = SpurGear.NumberOfTeethG
            ' Radians to degrees, e.g. 0.349 rad becomes about 20.
            Inputs.cboTanAng = SpurGear.PressureAngle * (180 / PI)
            Inputs.cboHelixAng = SpurGear.HelixAngle * (180 / PI)
            ' Lengths are scaled by 1000 for the calculator, e.g. 0.002 becomes 2; results come
            ' back divided by 1000.
            Inputs.cboModule = SpurGear.Module_Renamed * 1000
            Inputs.cboCentDist = SpurGear.CentreDistance * 1000

            Inputs.txtFaceW1 = SpurGear.FaceWidthP * 1000
            Inputs.txtFaceW2 = SpurGear.FaceWidthG * 1000

            Inputs.txtContFatLimt1 = SpurGear.ContactStress1
            Inputs.txtContFatLimt2 = SpurGear.ContactStress2
            Inputs.txtBendFatLimt1 = SpurGear.BendingStress1
            Inputs.txtBendFatLimt2 = SpurGear.BendingStress2
            Inputs.Mat1 = mat1ID
            Inputs.Mat2 = mat2ID

            Inputs.txtModElasticityP = modOfElasticityP
            Inputs.txtModElasticityG = modOfElasticityG


            Inputs.txtDurability = SpurGear.Durability

            Inputs.txtUnitCorr1 = SpurGear.UnitCorrectionP
            Inputs.txtUnitCorr2 = SpurGear.UnitCorrectionG
            Inputs.txtUnitCorrTot = SpurGear.TotalUnitCorrection

            'Moved to Geometry Data as part of Transfer ENH on 12-05-05
            Inputs.Brg_span = SpurGear.PitchOfBearingP * 1000
            Inputs.Tooth_thk = SpurGear.MoveFromShaftCenterP * 1000
            Inputs.RootRad = SpurGear.RootFillet * 1000

            Inputs.K_dash = SpurGear.MountingConstant
            Inputs.YR1 = SpurGear.AdvancedRoughnessFactor
            Inputs.YX1 = SpurGear.AdvancedSizeFactorBendingP
            Inputs.YX2 = SpurGear.AdvancedSizeFactorBendingG

            Inputs.ZS1 = SpurGear.AdvancedSizeFactorContactP
            Inputs.ZS2 = SpurGear.AdvancedSizeFactorContactG

            Inputs.App_Factor = SpurGear.ApplicationFactor
            Inputs.txtApplFact = SpurGear.ApplicationFactor
            Inputs.txtEfficiency = SpurGear.EffeciencyP
            Inputs.LastCommandLoad = SpurGear.LastCommandLoad
            Inputs.BacklashCal = SpurGear.BacklashCal
            Inputs.TeethType = SpurGear.TeethType
            ' Starts with gear 1 flagged and gear 2 not.
            Inputs.cmdGear1 = True
            Inputs.cmdGear2 = False

            Inputs.AC = SpurGear.Guide.AdvancedCalculations + 1

            ' The label values are passed through with the inputs.
            Inputs.lblAC_FinalizeOutputResults = lblAC_FinalizeOutputResults
            Inputs.lblAC_AppendOutputParameters = lblAC_AppendOutputParameters
            Inputs.lblAC_NoOfTeethOnPinion = lblAC_NoOfTeethOnPinion
            Inputs.lblAC_NoOfTeethOnGear = lblAC_NoOfTeethOnGear
            Inputs.lblAC_Module = lblAC_Module
            Inputs.lblAC_CenterDistance = lblAC_CenterDistance
            Inputs.lblAC_HelixAngle = lblAC_HelixAngle
            Inputs.lblAC_PressureAngle = lblAC_PressureAngle
            Inputs.lblAC_TeethTypes = lblAC_TeethTypes
            Inputs.lblAC_NA = lblAC_NA
            Inputs.lblAC_StubbedGear = lblAC_StubbedGear
            Inputs.lblAC_LongGear = lblAC_LongGear
            Inputs.lblAC_CorrectionMethods = lblAC_CorrectionMethods
            Inputs.lblAC_X1asinput = lblAC_X1asinput
            Inputs.lblAC_ProportionatewithSizes = lblAC_ProportionatewithSizes
            Inputs.lblAC_Percentage = lblAC_Percentage
            Inputs.lblAC_TotalCorrection = lblAC_TotalCorrection
            Inputs.lblAC_X1 = lblAC_X1
            Inputs.lblAC_X2 = lblAC_X2
            Inputs.lblAC_BacklashCalculations = lblAC_BacklashCalculations
            Inputs.lblAC_X1Eqlto0 = lblAC_X1Eqlto0
            Inputs.lblAC_SetX1 = lblAC_SetX1
            Inputs.lblAC_Apply = lblAC_Apply

            ' Single call that produces every output read below.
            OutPuts = ba.Advanced_Calculate(Inputs)


            If Inputs.AC = 1 Then
                Inputs.cboGearRatio = SpurGear.DesiredGearRatio
                Inputs.cboTeeth1 = SpurGear.NumberOfTeethP
                Inputs.cboTeeth2 = SpurGear.NumberOfTeethG
                Inputs.cboCentDist = SpurGear.CentreDistance
                Inputs.cboHelixAng = SpurGear.HelixAngle
                Inputs.cboTanAng = SpurGear.PressureAngle
                Inputs.cboModule = SpurGear.Module_Renamed
            End If

            ' From here, outputs are scaled back into model units: lengths ÷ 1000, angles × π/180,
            ' loads and stresses × 1,000,000, speeds × 2π/60.
            SpurGear.FaceWidthRatioP = OutPuts.txtFaceWR1
            SpurGear.FaceWidthRatioG = OutPuts.txtFaceWR2
            SpurGear.NumberOfTeethResultP = OutPuts.txtNumOfTeeth
            ' Degrees to radians, e.g. 20 becomes about 0.349.
            SpurGear.OperatingPressureAngleP = OutPuts.txtOprPreAng * (PI / 180)
            SpurGear.ProductCenterDistanceP = (OutPuts.txtPrCentDist) / 1000
            SpurGear.SafetyFactorBendingP = OutPuts.txtStrFact1
            SpurGear.SafetyFactorBendingG = OutPuts.txtStrFact2
            SpurGear.TanCircularPitchP = OutPuts.txtTanCirPitch / 1000
            SpurGear.TanModuleP = OutPuts.txtTanMod / 1000
            SpurGear.TanOperatingPressureAngleP = OutPuts.txtTanOprPreAng * (PI / 180)
            SpurGear.TanPressureAngleP = OutPuts.txtTanPreAng * (PI / 180)
            SpurGear.ActualGearRatioP = OutPuts.txtAGearRatio1
            SpurGear.ActualGearRatioG = OutPuts.txtAGearRatio2
            ' Multiplied by 1,000,000, e.g. 0.5 becomes 500000.
            SpurGear.AllowableBendingLoadP = OutPuts.txtAllLoad1 * 1000000
            SpurGear.AllowableBendingLoadG = OutPuts.txtAllLoad2 * 1000000
            SpurGear.BaseCircularPitchP = OutPuts.txtBaseCirPitch / 1000
            SpurGear.BaseHelixAngleP = OutPuts.txtBaseHelixPreAng * (PI / 180)
            SpurGear.CircularPitchP = OutPuts.txtCirPitch / 1000
            SpurGear.ContactRatioP = OutPuts.txtContactRatio
            SpurGear.FaceWidthResultP = OutPuts.txtFaceW1 / 1000
            SpurGear.FaceWidthResultG = OutPuts.txtFaceW2 / 1000
            SpurGear.AllowablePittingLoadP = OutPuts.txtAllLoadP1 * 1000000
            SpurGear.AllowablePittingLoadG = OutPuts.txtAllLoadP2 * 1000000
            SpurGear.SafetyFactorPittingP = OutPuts.txtFactRpitting1
            SpurGear.SafetyFactorPittingG = OutPuts.txtFactRpitting2
            SpurGear.PowerResultP = OutPuts.txtPowerP * 1000
            SpurGear.PowerResultG = OutPuts.txtPowerG * 1000
            SpurGear.SpeedResultP = (2 * PI / 60 * OutPuts.txtSpeedP)
            SpurGear.SpeedResultG = (2 * PI / 60 * OutPuts.txtSpeedG)
            SpurGear.TorqueResultP = OutPuts.txtTorqueP
            SpurGear.TorqueResultG = OutPuts.txtTorqueG
            SpurGear.ContactRatioFactorBending = OutPuts.txtFactBCR
            SpurGear.LifeFactorContactP = OutPuts.txtFactCLife1
            SpurGear.LifeFactorContactG = OutPuts.txtFactCLife2
            SpurGear.FormFactorP = OutPuts.txtFactBForm1
            SpurGear.FormFactorG = OutPuts.txtFactBForm2
            SpurGear.HelixAngleFactorBending = OutPuts.txtFactBHelixAng
            SpurGear.LifeFactorBendingP = OutPuts.txtFactBLife1
            SpurGear.LifeFactorBendingG = OutPuts.txtFactBLife2
            SpurGear.NotchFactorP = OutPuts.txtFactBNSF1
            SpurGear.NotchFactorG = OutPuts.txtFactBNSF2
            SpurGear.StressCorrectFactorP = OutPuts.txtFactBSCF1
            SpurGear.StressCorrectFactorG = OutPuts.txtFactBSCF2
            SpurGear.ContactRatioFactorContact = OutPuts.txtFactCRF
            SpurGear.ElasticityFactor = OutPuts.txtFactEle
            SpurGear.HelixAngleFactorContact = OutPuts.txtFactHelixAng
            SpurGear.LubricantFactor = OutPuts.txtFactLubri
            SpurGear.VelocityFactor = OutPuts.txtFactVelocity
            SpurGear.WorkHardenFactor = OutPuts.txtFactWorkHard
            SpurGear.ZoneFactor = OutPuts.txtFactZone
            SpurGear.DynaFactorP = OutPuts.txtDynaFact1
            SpurGear.DynaFactorG = OutPuts.txtDynaFact2
            SpurGear.FaceLoadFactorP = OutPuts.txtFaceLoadFact1
            SpurGear.FaceLoadFactorG = OutPuts.txtFaceLoadFact2
            SpurGear.TransverseLoadFactorP = OutPuts.txtTransLoadFact1
            SpurGear.TransverseLoadFactorG = OutPuts.txtTransLoadFact2

            SpurGear.UnitCorrectionResultP = OutPuts.txtUnitCorr1
            SpurGear.UnitCorrectionResultG = OutPuts.txtUnitCorr2
            SpurGear.TotalUnitCorrectionResultP = OutPuts.txtUnitCorrTot

            SpurGear.CentreDistance = OutPuts.cboCentDist / 1000
            SpurGear.ModuleResultP = OutPuts.cboModule / 1000
            ' Assignment order decides the final value: this replaces the txtNumOfTeeth value
            ' written into NumberOfTeethResultP above.
            SpurGear.NumberOfTeethResultP = OutPuts.cboTeeth1
            SpurGear.NumberOfTeethResultG = OutPuts.cboTeeth2
            SpurGear.HelixAngleFactorContact = OutPuts.txtFactHelixAng

            SpurGear.ChordalThicknessHeightP = OutPuts.lblChordH1 / 1000
            SpurGear.ChordalThicknessP = OutPuts.lblChordLen1 / 1000
            SpurGear.ChordalDimensionP = OutPuts.lblChordalDimension1 / 1000
            SpurGear.OutsideDiameterP = OutPuts.lblOuterDia1 / 1000
            SpurGear.PitchDiameterP = OutPuts.lblPitchDia1 / 1000
            SpurGear.RootDiameterP = OutPuts.lblRootDia1 / 1000
            SpurGear.WorkPitchDiameterP = OutPuts.txtWorkPD1 / 1000
            SpurGear.ToothThicknessP = OutPuts.txtToothThickness / 1000
            SpurGear.BaseDiameterP = OutPuts.lblBaseDia1 / 1000
            SpurGear.TangentialForce = OutPuts.txtTanForce
            SpurGear.RadialForce = OutPuts.txtRadForce
            SpurGear.AxialForce = OutPuts.txtAxilForce
            SpurGear.NormalForce = OutPuts.txtNormalForce
            SpurGear.CircumferentialVelocity = OutPuts.txtCircV
            ' rev/min to rad/s, e.g. 1000 becomes about 104.72.
            SpurGear.ResonanceSpeed = OutPuts.txtResSpd * (2 * PI / 60)
            Inputs.cmdGear2 = True
            Inputs.cmdGear1 = False
            SpurGear.ChordalThicknessHeightG = OutPuts.lblChordH2 / 1000
            SpurGear.ChordalThicknessG = OutPuts.lblChordLen2 / 1000
            SpurGear.ChordalDimensionG = OutPuts.lblChordalDimension2 / 1000
            SpurGear.OutsideDiameterG = OutPuts.lblOuterDia2 / 1000
            SpurGear.PitchDiameterG = OutPuts.lblPitchDia2 / 1000
            SpurGear.RootDiameterG = OutPuts.lblRootDia2 / 1000
            SpurGear.WorkPitchDiameterG = OutPuts.txtWorkPD2 / 1000
            SpurGear.ToothThicknessG = OutPuts.txtToothThickness / 1000
            SpurGear.BaseDiameterG = OutPuts.lblBaseDia2 / 1000

            SpurGear.LmtDeviationHelixAngle = OutPuts.txtHelixSlopeDeviation / 1000
            SpurGear.LmtDeviationHelixAngleFx = OutPuts.txtMisalignmentBefore / 1000
            SpurGear.LmtDeviationHelixAngleFy = OutPuts.txtMisalignmentAfter / 1000
            SpurGear.LmtDeviationAxialPitchP = OutPuts.txtAxialPitchDeviationP / 1000
            SpurGear.LmtDeviationAxialPitchG = OutPuts.txtAxialPitchDeviationG / 1000
            SpurGear.LmtDeviationBasicPitchP = OutPuts.txtBasePitchDeviationP / 1000
            SpurGear.LmtDeviationBasicPitchG = OutPuts.txtBasePitchDeviationG / 1000

            SpurGear.BendingStress1Result = OutPuts.txtMV1 * 1000000
            SpurGear.BendingStress2Result = OutPuts.txtMV2 * 1000000
            SpurGear.ContactStress1Result = OutPuts.txtMV1_Contact * 1000000
            SpurGear.ContactStress2Result = OutPuts.txtMV2_contact * 1000000

            SpurGear.RootFilletResultP = OutPuts.txtRootFillet1 / 1000

            ' In this mode, the adjusted design replaces the model's own inputs. A later Calculate
            ' call reads NumberOfTeethP, Module_Renamed and the related values from this result.
            If Inputs.AC = 1 Then
                SpurGear.BacklashCal = OutPuts.BacklashCal
                SpurGear.TeethType = OutPuts.txtTeethType
                SpurGear.PinionZm1 = OutPuts.txtPinionZm1
                SpurGear.PinionZm2 = OutPuts.txtPinionZm2
                SpurGear.GearZm1 = OutPuts.txtGearZm1
                SpurGear.GearZm2 = OutPuts.txtGearZm2
                SpurGear.PinionSm1 = OutPuts.txtPinionSm1
                SpurGear.PinionSm2 = OutPuts.txtPinionSm2
                SpurGear.GearSm1 = OutPuts.txtGearSm1
                SpurGear.GearSm2 = OutPuts.txtGearSm2
                SpurGear.NCTH1 = OutPuts.txtNCTH1
                SpurGear.TNOESG1 = OutPuts.txtTNOESG1
                SpurGear.HOTAOPC1 = OutPuts.txtHOTAOPC1
                SpurGear.ChordaT1 = OutPuts.txtChordaT1
                ' Replaces the value set from lblChordLen1 above, and is copied without the ÷ 1000
                ' scaling; ChordalThicknessG below does the same.
                SpurGear.ChordalThicknessP = OutPuts.txtChordaT1
                SpurGear.ChordalAddendum1 = OutPuts.txtChordalAddendum1
                SpurGear.NCTH2 = OutPuts.txtNCTH2
                SpurGear.TNOESG2 = OutPuts.txtTNOESG2
                SpurGear.HOTAOPC2 = OutPuts.txtHOTAOPC2
                SpurGear.ChordaT2 = OutPuts.txtChordaT2
                SpurGear.ChordalThicknessG = OutPuts.txtChordaT2
                SpurGear.ChordalAddendum2 = OutPuts.txtChordalAddendum2

                ' The desired ratio is overwritten with the achieved ratio, so the next run starts
                ' from it.
                SpurGear.DesiredGearRatio = OutPuts.txtAGearRatio1
                SpurGear.NumberOfTeethP = OutPuts.cboTeeth1
                SpurGear.NumberOfTeethG = OutPuts.cboTeeth2
                SpurGear.CentreDistance = OutPuts.cboCentDist / 1000
                SpurGear.HelixAngle = OutPuts.cboHelixAng * PI / 180
                SpurGear.PressureAngle = OutPuts.txtPressureAngle * PI / 180
                SpurGear.Module_Renamed = OutPuts.cboModule / 1000
                SpurGear.ModuleResultP = OutPuts.cboModule / 1000
                SpurGear.BaseHelixAngleP = OutPuts.txtBaseHelixPreAng * PI / 180
                SpurGear.TanModuleP = OutPuts.txtTanMod / 1000
                ' Called only after the model has taken the adjusted values, and only in this
                ' mode.
                buildSElist1()
                buildSELGeneralResults()
            End If
            ' Set in every mode, from the same output used for HelixAngle when Inputs.AC = 1.
            SpurGear.HelixAngleResult = OutPuts.cboHelixAng * (PI / 180)

            ' The mounting-hole checks run only when the calculator reports no crash; otherwise
            ' the colour flags keep their previous values.
            If OutPuts.CrashFlag = 0 Then
                colorFlagP = 0
                colorFlagG = 0

                ' With the root inside the base circle, the pinion fails when the hole reaches the
                ' root: root 40, base 42, hole 40 fails and adds "##10".
                If SpurGear.RootDiameterP <= SpurGear.BaseDiameterP Then
                    If SpurGear.MountingHoleDiameterP >= SpurGear.RootDiameterP Then
                        OutPuts.IsGeometryFail = True
                        OutPuts.FailureString = OutPuts.FailureString & "##" & 10
                        OutPuts.txtStrCheck = False
                        colorFlagP = 1
                    End If
                Else
                    Dim yf As Double = SpurGear.RootDiameterP
                    Dim ye As Double = SpurGear.BaseDiameterP
                End If

                ' This check runs only when the root lies outside the base circle, so the pinion
                ' adds code 10 at most once.
                If SpurGear.RootDiameterP > SpurGear.BaseDiameterP And SpurGear.MountingHoleDiameterP >= SpurGear.BaseDiameterP Then
                    OutPuts.IsGeometryFail = True
                    OutPuts.FailureString = OutPuts.FailureString & "##" & 10
                    OutPuts.txtStrCheck = False
                    colorFlagP = 1
                End If
                ' The gear check runs only for TG = 1. It uses strict >, so a gear hole exactly
                ' equal to the root (or base) diameter passes, unlike the pinion's >=.
                If Inputs.TG = 1 Then
                    If SpurGear.RootDiameterG <= SpurGear.BaseDiameterG Then
                        ' Example: root 60, base 62, hole 61 fails; FailureString grows e.g. from
                        ' "##10" to "##10##11".
                        If SpurGear.MountingHoleDiameterG > SpurGear.RootDiameterG Then
                            OutPuts.IsGeometryFail = True
                            OutPuts.FailureString = OutPuts.FailureString & "##" & 11
                            OutPuts.txtStrCheck = False
                            colorFlagG = 1
                        End If
                    Else
                        If SpurGear.RootDiameterG >= SpurGear.BaseDiameterG Then
                            If SpurGear.MountingHoleDiameterG > SpurGear.BaseDiameterG Then
                                OutPuts.IsGeometryFail = True
                                OutPuts.FailureString = OutPuts.FailureString & "##" & 11
                                OutPuts.txtStrCheck = False
                                colorFlagG = 1
                            End If
                        End If
                    End If
                End If
            End If
            ' The geometry checks above also clear txtStrCheck, so any hole failure shows as a
            ' failed strength check.
            SpurGear.StrengthCheck = OutPuts.txtStrCheck
            If SpurGear.StrengthCheck = False Then
                btnDisplayFailuerForm.Enabled = True
                txtStrengthCheck.BackColor = Color.Red
                FailureReasonNumbers = OutPuts.FailureString
                ' Index 1 holds the failure text and index 0 the pass text; FailureReasonNumbers
                ' keeps the "##"-separated codes for the failure form.
                txtStrengthCheck.Text = ArrayStrengthCheck(1)
            Else
                btnDisplayFailuerForm.Enabled = False
                txtStrengthCheck.BackColor = Color.Green
                FailureReasonNumbers = ""
                txtStrengthCheck.Text = ArrayStrengthCheck(0)
            End If
            ' Create is enabled only when geometry passed and the strength check passed; either
            ' failure disables it.
            If OutPuts.IsGeometryFail = False And SpurGear.StrengthCheck = True Then
                btnCreate.Enabled = True
            Else
                btnCreate.Enabled = False
            End If
            ' The message appears for every warnMsg value other than 1.
            If OutPuts.warnMsg <> 1 Then
                MsgBox(GearErr1, MsgBoxStyle.Information, Me.Text)
            End If


            ' Clears the calculation module's variables after each run.
            ba.CLEAR_ALL_VAR_InCalModule()
            Inputs = Nothing
            OutPuts = Nothing

        Catch ex As System.Exception
        End Try
    End Sub
#End Region

End Class
End Namespace
