' Runs the rack-and-pinion calculation for the form and turns its output into screen state, report
' rows and an assembly. Calculate_Results converts the form's inputs to the calculator's scale and
' copies the results back with the inverse scaling. It then uses the two involute routines to
' trace tooth flanks into the shared Arr_AlphaInvolute array and point count AR, adding failure
' code 11 or 12 when the last traced point has no tooth thickness left. Its outcome enables or
' disables the failure-reasons button and the create button. InitializeReportFor_FailureReasons
' later keys off that same button, and CreateAssemblyRelations places or edits relations depending
' on EditFlag.
Imports SEERCommon.Common
Imports SEERCommon.Units
Imports SEERCommon.Unit
Imports SEERCommon.GuiUtilities
Imports SEERCommon.SEERReportClass
Imports AxSELISTCTRLXLib
Imports FileUtils
Imports Report

Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a failure-reason subsection and one numbered row per reason only while the failure
    ''' button is enabled, which Calculate_Results does when strength validation fails. When the
    ''' button is disabled, neither array nor lRowsLastIndex changes. The last subsection slot is
    ''' filled and a new empty one is appended for the next section. Rows are written from
    ''' lRowsStartIndex on, so lRows must already hold an element at that index.
    ''' </summary>
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try
            If btnDisplayFailuerForm.Enabled = True Then
                Dim lSubSectionIndex As Integer = UBound(lSubSection)
                lSubSection(lSubSectionIndex).SubSectionHeading = DisplayFailureFormCaption
                lSubSection(lSubSectionIndex).SubSectionType = SubSection.enSubSec_FailureReason
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' Starting one below lRowsStartIndex makes the first increment land on the start
                ' index; e.g. start 5 with three reasons writes rows 5, 6 and 7 and reports 7 as
                ' the last index.
                Dim indx1 As Integer = lRowsStartIndex - 1
                ' Runs before FailReasonStringsForReport is read in the loop below.
                OpenDisplayFailReasonsForm(False)
                For ln As Integer = 0 To UBound(FailReasonStringsForReport)
                    indx1 = indx1 + 1

                    lRows(indx1).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    ' The row label is the 1-based reason number, converted implicitly from
                    ' Integer.
                    lRows(indx1).RowText = ln + 1
                    lRows(indx1).RowValue = FailReasonStringsForReport(ln)

                    ' Grows lRows by one per row, so an element always exists for the next write,
                    ' here or in whatever section is built after this one.
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Next
                ' An exception is passed on to the caller.
                lRowsLastIndex = indx1

            End If
        Catch ex As Exception
            ' Throw without an argument keeps the original stack trace.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Performs one full calculation pass and refreshes every dependent part of the form. Order
    ''' matters: the involute checks read results already copied out of OutStructObj, and the report
    ''' builders run after the validation colour and button states are set.
    ''' </summary>
    Private Sub Calculate_Results()
        Dim clsRackGearObj As New PriteRa.clsRackGearCal
        Dim OutStructObj As PriteRa.clsRackGearCal.OutStruct

        InfinityResultPresent = False

        ' Angles go in as degrees (radians × 180/π) and lengths as the form's values × 1000; e.g.
        ' a module of 0.002 is passed as 2.
        OutStructObj = clsRackGearObj.StartRackCalculations _
        (StdChoosen, _
        RackGear.Guide.OutputGeometricalParameters, _
        RackGear.Guide.TypeOfRack, _
        RackGear.Guide.RackSpanCalculation, _
        RackGear.Guide.UnitCorrection, _
        RackGear.Guide.FaceWidth, _
        RackGear.DesiredGearRatioInp, _
        RackGear.PressureAngleInp * (180 / Math.PI), _
        CDbl(RackGear.ModuleInp * 1000), _
        RackGear.DesiredCenterDistanceInp * 1000, _
        RackGear.ApplicationFactorInp, _
        RackGear.GearAccuracyInp, _
        RackGear.EfficiencyInp, _
        RackGear.NoOfTeethRackInp, _
        RackGear.NoOfTeethPinionInp, _
        RackGear.RootFilletRackInp * 1000, _
        RackGear.RootFilletPinionInp * 1000, _
        RackGear.MountingHoleDiaRackInp * 1000, _
        RackGear.MountingHoleDiaPinionInp * 1000, _
        RackGear.FaceWidthRackInp * 1000, _
        RackGear.FaceWidthPinionInp * 1000, _
        RackGear.UnitCorrectionRackInp, _
        RackGear.UnitCorrectionPinionInp, _
        RackGear.AngularTravelRackInp * (180 / Math.PI), _
        RackGear.AngularTravelPinionInp * (180 / Math.PI), _
        RackGear.LinearRackTravelRackInp * 1000, _
        RackGear.CycleTimeRackInp, _
        RackGear.LinearSpeedRackInp, _
        RackGear.TangentialForceRackInp, _
        RackGear.BendingStress1, _
        RackGear.BendingStress2, _
        RackGear.ContactStress1, _
        RackGear.ContactStress2, _
        mat1ID, _
        mat2ID)


        ' ++++++++++++++++++Accesing Variables++++++++++++++++
        RackGear.ActualGearRatioResult = OutStructObj.ActualGearRatioOut
        ' Results come back in the calculator's scale and are converted back: lengths ÷ 1000,
        ' angles × π/180, speeds × 2π/60, design power × 1000 and allowable stresses × 1,000,000.
        RackGear.ModuleResult = OutStructObj.ModuleOut / 1000
        RackGear.ContactRatioResult = OutStructObj.ContactRatioOut
        RackGear.ProductCenterDistanceResult = OutStructObj.ProductCenterDistanceOut / 1000
        RackGear.BaseCircularPitchResult = OutStructObj.BaseCircularPitchOut / 1000
        RackGear.DesignPowerResult = OutStructObj.DesignPowerOut * 1000
        RackGear.TotalUnitCorrectionResult = OutStructObj.TotalUnitCorrectionOut
        RackGear.OperatingPressureAngleResult = (OutStructObj.OperatingPressureAngleOut * Math.PI) / 180
        RackGear.UnitCorrectionRackResult = OutStructObj.UnitCorrectionRackOut
        RackGear.UnitCorrectionPinionResult = OutStructObj.UnitCorrectionPinionOut
        ' 2π/60 turns revolutions per minute into radians per second; e.g. 60 becomes about 6.283.
        RackGear.SpeedRackResult = OutStructObj.SpeedRackOut * (2 * Math.PI / 60)
        RackGear.SpeedPinionResult = OutStructObj.SpeedPinionOut * (2 * Math.PI / 60)
        RackGear.TorqueRackResult = OutStructObj.TorqueRackOut
        RackGear.TorquePinionResult = OutStructObj.TorquePinionOut
        RackGear.NoOfTeethRackResult = OutStructObj.NoOfTeethRackOut
        RackGear.NoOfTeethPinionResult = OutStructObj.NoOfTeethPinionOut
        RackGear.FaceWidthPinionResult = OutStructObj.FaceWidthPinionOut / 1000
        RackGear.FaceWidthRackResult = OutStructObj.FaceWidthRackOut / 1000
        RackGear.RevolutionsPinionResult = OutStructObj.RevolutionsPinionOut
        RackGear.AllowableBendingStressRackResult = OutStructObj.AllowableBendingStressRackOut * 1000000
        RackGear.SaftyFactorInBendingRackResult = OutStructObj.SaftyFactorInBendingRackOut
        RackGear.AllowablePittingStressRackResult = OutStructObj.AllowablePittingStressRackOut * 1000000
        RackGear.SaftyFactorInPittingRackRasult = OutStructObj.SaftyFactorInPittingRackOut
        RackGear.AllowableBendingStressPinionResult = OutStructObj.AllowableBendingStressPinionOut * 1000000
        RackGear.SaftyFactorInBendingPinionResult = OutStructObj.SaftyFactorInBendingPinionOut
        RackGear.AllowablePittingStressPinionResult = OutStructObj.AllowablePittingStressPinionOut * 1000000
        RackGear.SaftyFactorInPittingPinionRasult = OutStructObj.SaftyFactorInPittingPinionOut
        RackGear.TangentialForceResult = OutStructObj.TangentialForceOut
        RackGear.RadialForceResult = OutStructObj.RadialForceOut
        RackGear.NormalForceResult = OutStructObj.NormalForceOut
        RackGear.CircumferentialVelocityResult = OutStructObj.CircumferentialVelocityOut
        RackGear.ResonanceSpeedResult = OutStructObj.ResonanceSpeedOut
        RackGear.BaseDiameterPinionResult = OutStructObj.BaseDiameterPinionOut / 1000
        RackGear.BaseDiameterRackResult = OutStructObj.BaseDiameterRackOut / 1000
        RackGear.TipDiameterRackResult = OutStructObj.TipDiameterRackOut / 1000
        RackGear.TipDiameterPinionResult = OutStructObj.TipDiameterPinionOut / 1000
        RackGear.PitchDiameterRackResult = OutStructObj.PitchDiameterRackOut / 1000
        RackGear.PitchDiameterPinionResult = OutStructObj.PitchDiameterPinionOut / 1000
        RackGear.RootDiameterRackResult = OutStructObj.RootDiameterRackOut / 1000
        RackGear.RootDiameterPinionResult = OutStructObj.RootDiameterPinionOut / 1000
        RackGear.WorkingPitchDiameterRackResult = OutStructObj.WorkingPitchDiameterRackOut / 1000
        RackGear.WorkingPitchDiameterPinionResult = OutStructObj.WorkingPitchDiameterPinionOut / 1000
        RackGear.RootFilletPinionResult = OutStructObj.RootFilletPinionOut / 1000
        RackGear.RootFilletRackResult = OutStructObj.RootFilletRackOut / 1000
        RackGear.ToothThicknessRackResult = OutStructObj.ToothThicknessRackOut / 1000
        RackGear.ToothThicknessPinionResult = OutStructObj.ToothThicknessPinionOut / 1000
        RackGear.CircularPitchPinionResult = OutStructObj.CircularPitchPinionOut / 1000
        RackGear.SectorAngleRackResult = OutStructObj.RackSectorAngleRackOut * (Math.PI / 180)
        RackGear.RectangularRackLengthResult = OutStructObj.RectangularRackLengthRackOut / 1000
        RackGear.AddendumRackResult = OutStructObj.AddendumOut / 1000
        RackGear.DedendumRackResult = OutStructObj.DedendumOut / 1000
        RackGear.ToothHeightRackResult = OutStructObj.ToothHeightOut / 1000
        ' Kept apart from the RackGear results because it is the tooth count used for the circular
        ' rack's involute trace below.
        EffectiveNoOfTeethRack_Model = OutStructObj.EffectiveNoOfTeethRackOut

        'To get results in factors in model file
        RackGear.DynaFactorPinion = OutStructObj.txtDynaFact1
        RackGear.DynaFactorRack = OutStructObj.txtDynaFact2
        RackGear.FaceLoadFactorPinion = OutStructObj.txtFaceLoadFact1
        RackGear.FaceLoadFactorRack = OutStructObj.txtFaceLoadFact2
        RackGear.TransverseLoadFactorPinion = OutStructObj.txtTransLoadFact1
        RackGear.TransverseLoadFactorRack = OutStructObj.txtTransLoadFact2
        RackGear.ElasticityFactor = OutStructObj.txtFactEle
        RackGear.ZoneFactor = OutStructObj.txtFactZone
        RackGear.ContactRatioFactorContact = OutStructObj.txtFactCRF
        RackGear.LubricantFactor = OutStructObj.txtFactLubri
        RackGear.VelocityFactor = OutStructObj.txtFactVelocity
        RackGear.HelixAngleFactorContact = OutStructObj.txtFactHelixAng
        RackGear.WorkHardenFactor = OutStructObj.txtFactWorkHard
        RackGear.LifeFactorContactPinion = OutStructObj.txtFactCLife1
        RackGear.LifeFactorContactRack = OutStructObj.txtFactCLife2
        RackGear.FormFactorPinion = OutStructObj.txtFactBForm1
        RackGear.FormFactorRack = OutStructObj.txtFactBForm2
        RackGear.StressCorrectFactorPinion = OutStructObj.txtFactBSCF1
        RackGear.StressCorrectFactorRack = OutStructObj.txtFactBSCF2
        RackGear.HelixAngleFactorBending = OutStructObj.txtFactBHelixAng
        RackGear.ContactRatioFactorBending = OutStructObj.txtFactBCR
        RackGear.LifeFactorBendingPinion = OutStructObj.txtFactBLife1
        RackGear.LifeFactorBendingRack = OutStructObj.txtFactBLife2
        RackGear.NotchFactorPinion = OutStructObj.txtFactBNSF1
        RackGear.NotchFactorRack = OutStructObj.txtFactBNSF2

        'Tolerances
        RackGear.LmtDeviationHelixAngle = OutStructObj.txtHelixSlopeDeviation / 1000
        ' Deviation limits are divided by 1000 like the other lengths.
        RackGear.LmtDeviationHelixAngleFx = OutStructObj.txtMisalignmentBefore / 1000
        RackGear.LmtDeviationHelixAngleFy = OutStructObj.txtMisalignmentAfter / 1000
        RackGear.LmtDeviationAxialPitchPinion = OutStructObj.txtAxialPitchDeviationP / 1000
        RackGear.LmtDeviationAxialPitchRack = OutStructObj.txtAxialPitchDeviationG / 1000
        RackGear.LmtDeviationBasicPitchPinion = OutStructObj.txtBasePitchDeviationP / 1000
        RackGear.LmtDeviationBasicPitchRack = OutStructObj.txtBasePitchDeviationG / 1000

        ' +++++++++++++++++++++++ Accessing the Involute curve points of gear for limiting the tip radius and root ++++++++++++++++++++++++++
        If OutStructObj.StrengthValidationOut = True Then
            ' The pinion is traced and checked first because the rack trace below overwrites the
            ' shared Arr_AlphaInvolute. The pressure angle goes back to degrees, and lengths are
            ' multiplied back by 1000.
            PrepGetInvoluteCurve_ExternalGear(RackGear.PressureAngleInp / Math.PI * 180, RackGear.NoOfTeethPinionResult, RackGear.TipDiameterPinionResult * 1000, _
                                              RackGear.BaseDiameterPinionResult * 1000, RackGear.PitchDiameterPinionResult * 1000, RackGear.RootDiameterPinionResult * 1000, _
                                              RackGear.FaceWidthPinionResult * 1000, RackGear.RootFilletPinionResult * 1000)

            ' Index 2·AR − 2 is the x slot of the last traced point, stored as
            ' −(thickness/2)/1000, so zero or above means no thickness remains there. With Rep = 5
            ' the routine stores six points, AR = 6, and index 10 of 0..11 is read.
            If Arr_AlphaInvolute(2 * AR - 1 - 1) >= 0 Then
                ' Failure codes accumulate as text separated by ##; code 11 marks the pinion.
                ' Clearing the geometry flag also disables model creation further down.
                OutStructObj.FailureReasonNumbersOut = OutStructObj.FailureReasonNumbersOut + CStr(11) + "##"
                OutStructObj.IsGeometryCorrect = False
                OutStructObj.StrengthValidationOut = False
            End If
            ' +++++++++++++++++++++++ Accessing the Involute curve points of rack for limiting the tip radius and root ++++++++++++++++++++++++++
            Select Case RackGear.Guide.TypeOfRack
                ' Only circular racks get a flank trace; for any other rack type the array still
                ' holds the pinion's points.
                Case SEERRackGuide.RackType.CircularRackExternal
                    PrepGetInvoluteCurve_ExternalGear(RackGear.PressureAngleInp / Math.PI * 180, EffectiveNoOfTeethRack_Model, RackGear.TipDiameterRackResult * 1000, _
                                                      RackGear.BaseDiameterRackResult * 1000, RackGear.PitchDiameterRackResult * 1000, RackGear.RootDiameterRackResult * 1000, _
                                                      RackGear.FaceWidthRackResult * 1000, RackGear.RootFilletRackResult * 1000)

                Case SEERRackGuide.RackType.CircularRackInternal
                    ' Internal racks use the internal routine, whose last point lies at the root
                    ' radius rather than beyond the tip.
                    PrepGetInvoluteCurve_InternalGear(RackGear.PressureAngleInp / Math.PI * 180, EffectiveNoOfTeethRack_Model, RackGear.TipDiameterRackResult * 1000, _
                                                      RackGear.BaseDiameterRackResult * 1000, RackGear.PitchDiameterRackResult * 1000, RackGear.RootDiameterRackResult * 1000, _
                                                      RackGear.FaceWidthRackResult * 1000, RackGear.RootFilletRackResult * 1000)
            End Select


            ' The rack type is tested again so that, for other rack types, the pinion's array
            ' already judged above does not also raise code 12.
            If (RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackExternal OrElse _
                RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackInternal) AndAlso _
                Arr_AlphaInvolute(2 * AR - 1 - 1) >= 0 Then
                ' Code 12 marks the same no-thickness condition on the rack.
                OutStructObj.FailureReasonNumbersOut = OutStructObj.FailureReasonNumbersOut + CStr(12) + "##"
                OutStructObj.IsGeometryCorrect = False
                OutStructObj.StrengthValidationOut = False
            End If

        End If

        ' On failure, FailureReasonNumbers keeps its previous value when no codes came back, the
        ' field turns red, and the button that InitializeReportFor_FailureReasons checks is
        ' enabled.
        If OutStructObj.StrengthValidationOut = False Then
            If Not (OutStructObj.FailureReasonNumbersOut = "") Then
                FailureReasonNumbers = OutStructObj.FailureReasonNumbersOut
            End If
            txtStrengthValidation.BackColor = Color.Red
            btnDisplayFailuerForm.Enabled = True
            txtStrengthValidation.Text = ArrayStrengthValidation(0)
        Else
            txtStrengthValidation.BackColor = Color.Green
            btnDisplayFailuerForm.Enabled = False
            txtStrengthValidation.Text = ArrayStrengthValidation(1)
        End If

        ' Only a geometry failure disables Create; a failure that leaves IsGeometryCorrect True
        ' still allows model creation.
        If OutStructObj.IsGeometryCorrect = False Then
            btnCreate.Enabled = False
        Else
            btnCreate.Enabled = True
        End If

        ' '''' ******************* Build a Report tab *******************************

        buildSELGeneralResults()

        buildSELCalculatedLoadParameters()
        buildSELStrengthValidation()
        buildSELForces()
        buildSELBasicdimensions()


        ' Runs after the report builders, so this text replaces whichever validation text was set
        ' above, and a generic message follows.
        If OutStructObj.CalculationsPerformedOut = False Then
            txtStrengthValidation.Text = ArrayStrengthValidation(0)
            MsgBox(errGeneric, MsgBoxStyle.Information, (Text))
        End If

        OutStructObj = Nothing

    End Sub

    ''' <summary>
    ''' Places assembly relations for a new model, or edits them when EditFlag is set; only
    ''' placement receives the pinion tooth count. A False result from either call leads only to an
    ''' information message.
    ''' </summary>
    Private Sub CreateAssemblyRelations()

        Dim RackAssemblyModelObj As New SEERModel.clsRackGearModel

        Dim bOk As Boolean = False

        ' Lets pending window messages be handled before the model call.
        Application.DoEvents()

        If EditFlag = False Then
            bOk = RackAssemblyModelObj.RSE_PlaceAssemblyRelations(PartFileNames, _
                                                                RackGear.ActualGearRatioResult, _
                                                                RackGear.Guide.TypeOfRack, _
                                                                RackGear.PitchDiameterPinionResult, _
                                                                RackGear.NoOfTeethPinionResult)
        Else
            bOk = RackAssemblyModelObj.RSE_EditAssemblyRelations(PartFileNames, _
                                                        RackGear.ActualGearRatioResult, _
                                                         RackGear.Guide.TypeOfRack, _
                                                        RackGear.PitchDiameterPinionResult)
        End If
        If bOk = False Then
            Dim error_code As String
            error_code = MsgBox(errModelCreation, MsgBoxStyle.Information, (Me.Text))
        End If

        RackAssemblyModelObj = Nothing

    End Sub

    ''' <summary>
    ''' Traces one flank of an external gear tooth from the base circle to a radius 2% beyond the
    ''' tip radius. It stores Rep + 1 points as x, y pairs in Arr_AlphaInvolute, with x = −half the
    ''' tooth thickness at that radius and y its height, both divided by 1000. AR receives the point
    ''' count, Root_Flag may be set, and the function returns no value. Inputs are in degrees and
    ''' the calculator's length scale.
    ''' </summary>
    Private Function PrepGetInvoluteCurve_ExternalGear(ByVal cPressureAngle As Double, _
    ByVal cNumberofTeeth As Double, _
    ByVal cOutsideDiameter As Double, _
    ByVal cBaseDiameter As Double, _
    ByVal cPitchDiameter As Double, _
    ByVal cRootDiameter As Double, _
    ByVal cGearWidth As Double, _
    ByVal cToothRootRadius As Double)

        ' to find input involutemetry value (Z direction)

        Dim radius_per As Double
        Dim a As Double, c As Double, d As Double, p As Double, e As Double, f As Double
        Dim pangle() As Double
        Dim an1 As Short, an11 As Short, an111 As Short
        Dim theta As Double, phi As Double, i As Double, alpha As Double, k As Double, h As Double, Phi_Alpha As Double
        Dim Rscale As Double, Rmax As Double, Rstep As Double, Rep As Double, Astep As Double, AScale As Double, Temp As Double

        radius_per = 0.01 * cOutsideDiameter

        ' This is the last radius traced: outside radius plus 1% of the diameter; e.g. outside
        ' diameter 40 gives 20 + 0.4 = 20.4.
        Rscale = (cOutsideDiameter / 2) + radius_per
        '*****************Initialisation********************
        If RackGear.ModuleResult * 1000 <= 1.5 Then
            ' A module of 1.5 or less in the calculator's scale gets 3 steps, otherwise 5, giving
            ' 4 or 6 traced points.
            Rep = 3.0
        Else
            Rep = 5.0
        End If

        Rstep = cBaseDiameter / 2
        Rmax = cPitchDiameter / 2
        '*************************************************************

        ReDim Arr_AlphaInvolute((Rep + 1) * 2 - 1)
        ' pangle follows the array's size. Arr_AlphaInvolute holds two slots per point, e.g. Rep =
        ' 3 gives indices 0..7.
        ReDim pangle(UBound(Arr_AlphaInvolute))
        an1 = 0
        an11 = 0
        For an1 = 0 To UBound(Arr_AlphaInvolute)
            Arr_AlphaInvolute(an11) = 0
            pangle(an11) = 0
            an11 = an11 + 1
        Next an1

        ' Circular pitch at the pitch circle, π·d/z.
        p = (Math.PI * (2.0 * Rmax)) / (cNumberofTeeth)

        '   Calculation of inv of pressure angle
        phi = (Math.Tan(cPressureAngle / 180 * Math.PI) - (cPressureAngle / 180 * Math.PI))
        ' Base-circle tooth thickness sb = db·(s/d + inv α) with s = p/2; phi above is inv α = tan
        ' α − α.
        e = 2.0 * Rstep * ((p / 2.0 / (2.0 * Rmax)) + phi)

        d = e / 2 / Rstep
        theta = 90 - Math.Acos(d) * (180 / Math.PI)
        ' θ = sb/(2·rb), converted to degrees.
        theta = e / (2.0 * Rstep) * (180 / Math.PI)

        d = Rstep / Rscale
        ' Pressure angle at the final radius, acos(rb/r); e.g. rb = 18.8 and r = 20.4 give about
        ' 22.8°.
        alpha = Math.Acos(d) * (180 / Math.PI)
        ' AScale steps the pressure angle from 0 up to that angle in Rep equal steps, and Astep
        ' below is the matching step of its involute, in degrees.
        AScale = alpha / Rep
        i = Math.Tan(alpha * (Math.PI / 180)) - alpha * (Math.PI / 180)
        i = i * (180 / Math.PI)
        Astep = i / Rep

        '**************** Calculation for involute points ***************
        i = 0
        ' Restarts at the base circle, where the pressure angle and its involute are both zero.
        alpha = 0

        an1 = 0
        an11 = 0
        an111 = 0

        ' Temp = rb·(1 − cos θ), so Rstep − Temp below equals rb·cos θ.
        Temp = Rstep - Rstep * Math.Cos(theta * (Math.PI / 180))
        d = e / 2 / Rstep
        ' f = acos(sb/(2·rb)) + 90°, since 2·Atan(1) is π/2; it is subtracted from c below.
        f = (Math.Acos(d) + 2 * Math.Atan(1)) * (180 / Math.PI)

        ' Runs Rep + 1 times, for an1 = 0..Rep, with one point per pass.
        Do While an1 <= Rep

            ' i is reset to inv(alpha) when the previous pass's radius lies outside the base
            ' circle; otherwise it keeps the value stepped by Astep.
            If Rscale > Rstep Then
                i = Math.Tan(alpha * (Math.PI / 180)) - alpha * (Math.PI / 180)
                i = i * (180 / Math.PI)
            End If

            ' When i = inv(alpha), alpha + i is tan(alpha) in degrees, so a = rb·tan(alpha) and
            ' the next line gives Rscale = rb/cos(alpha), the radius reached.
            a = Rstep * ((alpha + i) * (Math.PI / 180))

            Rscale = ((Rstep ^ 2) + (a ^ 2)) ^ 0.5
            Phi_Alpha = Math.Tan(alpha * (Math.PI / 180)) - alpha * (Math.PI / 180)
            If Rscale > Rstep Then
                ' Chord from the base point to the flank point, by the law of cosines with angle i
                ' between the two radii.
                h = ((Rstep ^ 2) + (Rscale ^ 2) - 2 * Rstep * Rscale * Math.Cos(i * (Math.PI / 180))) ^ 0.5
            Else
                ' On the first pass alpha and i are 0 and Rscale equals rb, so h and k stay 0 and
                ' the point is the base point itself.
                h = 0
            End If
            If h <> 0 Then
                ' Law of cosines again, for the triangle's angle at the base point, then offset by
                ' 90° and reduced by f.
                d = (Rstep ^ 2 + h ^ 2 - Rscale ^ 2) / (2 * Rstep * h)
                c = (Math.Acos(d) + 2 * Math.Atan(1)) * (180 / Math.PI)

                c = c - f
            End If

            ' Tooth thickness at radius r, s_r = 2r·(s/d + inv α − inv α_r). It reaches zero where
            ' the tooth comes to a point, which makes the stored x non-negative.
            e = 2.0 * Rscale * ((p / 2.0 / (2.0 * Rmax)) + phi - Phi_Alpha)
            ' k = h·sin c, since sin(180° − c) = sin c.
            k = (h) * (Math.Sin((180 - c) * (Math.PI / 180)))

            ' Stored negated and divided by 1000, so a tooth with real thickness gives x < 0.
            Arr_AlphaInvolute(an11) = -((e / 2) / 1000)

            ' The 0.1 is subtracted in this routine only; the internal routine stores the height
            ' without it.
            Arr_AlphaInvolute(an11 + 1) = ((Rstep - Temp) + k - 0.1) / 1000

            pangle(an111) = Arr_AlphaInvolute(an11)
            pangle(an111 + 1) = Arr_AlphaInvolute(an11 + 1)

            i = i + Astep
            alpha = alpha + AScale
            an1 = an1 + 1
            an11 = an11 + 2
            an111 = an111 + 2
        Loop

        ' After the loop an11 = 2·(Rep + 1), e.g. 8 for Rep = 3, so AR = 4, the number of points.
        AR = ((an11 - 1) - 1) / 2 + 1

        p = RackGear.CircularPitchPinionResult * 1000   'Circular_pitch
        phi = (Math.Tan(cPressureAngle / 180 * Math.PI) - (cPressureAngle / 180 * Math.PI))

        Dim BaseThicknessWithFillets As Double
        ' Base thickness computed from the calculator's circular pitch, then widened by one root
        ' fillet on each side.
        BaseThicknessWithFillets = (cBaseDiameter * ((p / 2.0 / cPitchDiameter) + phi)) + (2 * cToothRootRadius)

        ' Root_Flag becomes 1 when that width exceeds the base circular pitch; this routine never
        ' sets it back to 0.
        If BaseThicknessWithFillets > RackGear.BaseCircularPitchResult * 1000 Then
            Root_Flag = 1
        End If

        ' With the flag at 0 and the root circle outside the base circle, cRootDiameter is set to
        ' the base diameter less two fillet radii.
        If Root_Flag = 0 And cRootDiameter > cBaseDiameter Then
            cRootDiameter = cBaseDiameter - (2 * cToothRootRadius)
        End If
        '**************************************************************
        Exit Function

    End Function

    ''' <summary>
    ''' Same flank trace for an internal gear, but out to the root radius, with Rep fixed at 5 (six
    ''' points, AR = 6), no 0.1 offset and no Root_Flag step. Atan(−d/√(1−d²)) + 2·Atan(1) equals
    ''' acos(d).
    ''' </summary>
    Private Function PrepGetInvoluteCurve_InternalGear(ByVal cPressureAngle As Double, _
                           ByVal cNumberofTeeth As Double, _
                           ByVal cOutsideDiameter As Double, _
                           ByVal cBaseDiameter As Double, _
                           ByVal cPitchDiameter As Double, _
                           ByVal cRootDiameter As Double, _
                           ByVal cGearWidth As Double, _
                           ByVal cToothRootRadius As Double)
        ' to find input involutemetry value (Z direction)

        Dim a, c, d, p, e, f As Double
        Dim pangle(50) As Double
        Dim an1 As Short, an11 As Short, an111 As Short
        Dim theta, phi, i, alpha, k, h, Phi_Alpha As Double
        Dim Rscale, Rmax, Rep, Rip, Astep, AScale, Temp As Double

        ' Traced out to the root radius, which lies outside the teeth for an internal gear.
        Rscale = cRootDiameter / 2
        Rip = cBaseDiameter / 2
        Rmax = cPitchDiameter / 2
        Rep = 5


        '*************************************************************

        ReDim Arr_AlphaInvolute((Rep + 1) * 2 - 1)
        ReDim pangle(UBound(Arr_AlphaInvolute))
        an1 = 0
        an11 = 0
        For an1 = 0 To UBound(Arr_AlphaInvolute)
            Arr_AlphaInvolute(an11) = 0
            pangle(an11) = 0
            an11 = an11 + 1
        Next an1

        p = (Math.PI * (2.0 * Rmax)) / (cNumberofTeeth)

        phi = (Math.Tan(cPressureAngle / 180 * Math.PI) - (cPressureAngle / 180 * Math.PI))

        e = 2.0 * Rip * ((p / 2.0 / (2.0 * Rmax)) + phi)

        d = e / 2 / Rip

        ' 90° − acos(d) is asin(d) in degrees, with d = sb/(2·rb); the external routine uses d
        ' itself as the angle.
        theta = 90 - (Math.Atan(-d / Math.Sqrt(-d * d + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)

        d = Rip / Rscale
        ' acos(rb / root radius), the pressure angle at the last traced radius.
        alpha = (Math.Atan(-d / Math.Sqrt(-d * d + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)

        AScale = alpha / Rep
        i = Math.Tan(alpha * (Math.PI / 180)) - alpha * (Math.PI / 180)
        i = i * (180 / Math.PI)
        Astep = i / Rep
        '*************************************************************

        i = 0
        alpha = 0

        an1 = 0
        an11 = 0
        an111 = 0

        Temp = Rip - Rip * Math.Cos(theta * (Math.PI / 180))
        d = e / 2 / Rip
        ' Here f is acos(d) without the extra 90°, and c below omits it too, so c − f matches the
        ' external routine.
        f = (Math.Atan(-d / Math.Sqrt(-d * d + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)

        ' Six passes, since Rep is 5.
        Do While an1 <= Rep

            If Rscale > Rip Then
                i = Math.Tan(alpha * (Math.PI / 180)) - alpha * (Math.PI / 180)
                i = i * (180 / Math.PI)
            End If

            a = Rip * ((alpha + i) * (Math.PI / 180))

            Rscale = ((Rip ^ 2) + (a ^ 2)) ^ 0.5
            Phi_Alpha = Math.Tan(alpha * (Math.PI / 180)) - alpha * (Math.PI / 180)
            If Rscale > Rip Then
                h = ((Rip ^ 2) + (Rscale ^ 2) - 2 * Rip * Rscale * Math.Cos(i * (Math.PI / 180))) ^ 0.5
            Else
                h = 0
            End If
            If h <> 0 Then
                d = (Rip ^ 2 + h ^ 2 - Rscale ^ 2) / (2 * Rip * h)
                c = (Math.Atan(-d / Math.Sqrt(-d * d + 1)) + 2 * Math.Atan(1)) * (180 / Math.PI)

                c = c - f
            End If

            ' Tooth thickness at the current radius, using the same formula as the external
            ' routine.
            e = 2.0 * Rscale * ((p / 2.0 / (2.0 * Rmax)) + phi - Phi_Alpha)
            k = (h) * (Math.Sin((180 - c) * (Math.PI / 180)))

            Arr_AlphaInvolute(an11) = -((e / 2) / 1000)           'mm to m
            Arr_AlphaInvolute(an11 + 1) = ((Rip - Temp) + k) / 1000  'mm to m
            pangle(an111) = Arr_AlphaInvolute(an11)
            pangle(an111 + 1) = Arr_AlphaInvolute(an11 + 1)

            i = i + Astep
            alpha = alpha + AScale
            an1 = an1 + 1
            an11 = an11 + 2
            an111 = an111 + 2
        Loop

        ' With six passes an11 ends at 12, so AR = 6 and Calculate_Results reads index 10.
        AR = ((an11 - 1) - 1) / 2 + 1

        Exit Function
    End Function
End Class
End Namespace
