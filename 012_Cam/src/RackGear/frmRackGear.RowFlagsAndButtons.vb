' Decides which input and result rows the rack gear form shows, and handles the form's buttons.
' LetAddRowValues first marks every row flag as Add, then removes or disables rows according to
' the RackGear.Guide choices, so a later rule overrides an earlier one. The Create button attaches
' to a running Solid Edge session, builds the part and, if chosen, the assembly relations, then
' always closes the form. Failure reasons arrive in FailureReasonNumbers as "##"-separated
' numbers. They are deduplicated, turned into text through ArrayFailReasons, optionally shown, and
' copied to FailReasonStringsForReport. The Advanced button fills frmRackGearAdvanced from
' RackGear values and shows it as a dialog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports SolidEdge.Framework.Interop
Imports System.Runtime.InteropServices


Namespace RackGear
Partial Friend Class frmRackGear
	Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Builds the visibility flag for every row in two passes: first everything is set to Add, then
    ''' each Guide setting in turn narrows the set. The order of the If blocks matters. For example,
    ''' the internal circular rack block runs after the spur rack block, and the teeth-count check
    ''' must come after both rules that can disable teeth inputs.
    ''' </summary>
    Private Sub LetAddRowValues()


        ' Input-row flags are reset here, so flags left from an earlier call never survive into
        ' the new layout.
        DesiredGearRatioFlag_Inp = RowDecesion.Add
        MountingHoleDiaRackFlag_Inp = RowDecesion.Add
        AngularTravelRackFlag_Inp = RowDecesion.Add
        CycleTimeRackFlag_Inp = RowDecesion.Add
        LinearSpeedRackFlag_Inp = RowDecesion.Add
        TotalUnitCorrectionFlag_Inp = RowDecesion.Add
        UnitCorrectionRackFlag_Inp = RowDecesion.Add
        UnitCorrectionPinionFlag_Inp = RowDecesion.Add
        LinearRackTravelFlag_InP = RowDecesion.Add
        NumberOfTeethPinionFlag_Inp = RowDecesion.Add
        NumberOfTeethRackFlag_Inp = RowDecesion.Add
        FaceWidthRackFlag_Inp = RowDecesion.Add
        FaceWidthPinionFlag_Inp = RowDecesion.Add
        DesiredCenterDistFlag_Inp = RowDecesion.Add

        ' Result-row flags get the same reset as the input rows.
        ProductCenterDistanceFlag_Res = RowDecesion.Add
        SpeedRackFlag_Res = RowDecesion.Add
        TorqueRackFlag_Res = RowDecesion.Add
        AngularRackTravelFlag_Res = RowDecesion.Add
        BaseDiaRackFlag_Res = RowDecesion.Add
        TipDiaRackFlag_Res = RowDecesion.Add
        PitchDiaRackFlag_Res = RowDecesion.Add
        RootDiaRackFlag_Res = RowDecesion.Add
        SectorAngleRackFlag_Res = RowDecesion.Add
        RectangularRackLengthFlag_Res = RowDecesion.Add
        LinearRackTravelFlag_Res = RowDecesion.Add
        NumberOfTeethRackFlag_Res = RowDecesion.Add
        NumberOfTeethPinionFlag_Res = RowDecesion.Add
        WorkingPitchDiaRackFlag_Res = RowDecesion.Add
        UnitCorrectionRackFlag_Res = RowDecesion.Add
        UnitCorrectionPinionFlag_Res = RowDecesion.Add
        FaceWidthRackFlag_res = RowDecesion.Add
        FaceWidthPinionFlag_res = RowDecesion.Add
        AddendumRackFlag_res = RowDecesion.Add
        DedendumRackFlag_res = RowDecesion.Add
        ToothHeightRackFlag_res = RowDecesion.Add
        ActualGearRatioFlag_res = RowDecesion.Add

        ' according to User Selection set Output Design 
        If RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.SpurRack Then
            ' A spur rack has no gear ratio, cycle time, angular travel, center distance or sector
            ' angle rows. Its diameter, speed and torque results stay visible but greyed out.
            DesiredGearRatioFlag_Inp = RowDecesion.DoNotAdd
            MountingHoleDiaRackFlag_Inp = RowDecesion.AddButDisable
            CycleTimeRackFlag_Inp = RowDecesion.DoNotAdd
            AngularTravelRackFlag_Inp = RowDecesion.DoNotAdd
            ActualGearRatioFlag_res = RowDecesion.DoNotAdd

            ProductCenterDistanceFlag_Res = RowDecesion.DoNotAdd
            SpeedRackFlag_Res = RowDecesion.AddButDisable
            TorqueRackFlag_Res = RowDecesion.AddButDisable
            BaseDiaRackFlag_Res = RowDecesion.AddButDisable
            TipDiaRackFlag_Res = RowDecesion.AddButDisable
            PitchDiaRackFlag_Res = RowDecesion.AddButDisable
            RootDiaRackFlag_Res = RowDecesion.AddButDisable
            SectorAngleRackFlag_Res = RowDecesion.DoNotAdd
            WorkingPitchDiaRackFlag_Res = RowDecesion.AddButDisable

        End If

        ' An external circular rack drops the linear speed and travel inputs and the rectangular
        ' length and tooth-height result rows.
        If RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackExternal Then
            LinearSpeedRackFlag_Inp = RowDecesion.DoNotAdd
            LinearRackTravelFlag_InP = RowDecesion.DoNotAdd
            RectangularRackLengthFlag_Res = RowDecesion.DoNotAdd
            AddendumRackFlag_res = RowDecesion.DoNotAdd
            DedendumRackFlag_res = RowDecesion.DoNotAdd
            ToothHeightRackFlag_res = RowDecesion.DoNotAdd
        End If

        ' An internal circular rack drops the same rows as the external one and also shows the
        ' mounting hole input disabled.
        If RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackInternal Then
            LinearSpeedRackFlag_Inp = RowDecesion.DoNotAdd
            MountingHoleDiaRackFlag_Inp = RowDecesion.AddButDisable
            LinearRackTravelFlag_InP = RowDecesion.DoNotAdd
            RectangularRackLengthFlag_Res = RowDecesion.DoNotAdd
            AddendumRackFlag_res = RowDecesion.DoNotAdd
            DedendumRackFlag_res = RowDecesion.DoNotAdd
            ToothHeightRackFlag_res = RowDecesion.DoNotAdd
        End If

        ' With Defined geometry, no desired center distance is asked for.
        If RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.Defined Then
            DesiredCenterDistFlag_Inp = RowDecesion.DoNotAdd
        End If

        If RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.FindNoOfTeeth Then ' Find Number Of Teeth
            ' When the number of teeth is to be found, the pinion teeth input is shown but cannot
            ' be edited.
            NumberOfTeethPinionFlag_Inp = RowDecesion.AddButDisable   ', Iput values of Pinion number of teeth is calculated but disabled
        End If

        ' Without span calculations, the rack teeth input is disabled and neither travel result is
        ' listed.
        If RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.NoSpanCalculations Then
            NumberOfTeethRackFlag_Inp = RowDecesion.AddButDisable
            AngularRackTravelFlag_Res = RowDecesion.DoNotAdd
            LinearRackTravelFlag_Res = RowDecesion.DoNotAdd
        End If

        ' Angular travel becomes a result here, so its input row is removed.
        If RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindAngularRackTravel Then
            AngularTravelRackFlag_Inp = RowDecesion.DoNotAdd
        End If

        ' Linear travel becomes a result here, so its input row is removed.
        If RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindLinearRackTravel Then
            LinearRackTravelFlag_InP = RowDecesion.DoNotAdd
        End If

        If NumberOfTeethRackFlag_Inp = RowDecesion.AddButDisable And NumberOfTeethPinionFlag_Inp = RowDecesion.AddButDisable Then
            NumberOfTeethRackFlag_Inp = RowDecesion.DoNotAdd
            NumberOfTeethPinionFlag_Inp = RowDecesion.DoNotAdd
        End If

        ' Zero correction hides the correction inputs, and User correction hides the correction
        ' results. Any other setting keeps both.
        If RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.Zero Then
            UnitCorrectionRackFlag_Inp = RowDecesion.DoNotAdd
            UnitCorrectionPinionFlag_Inp = RowDecesion.DoNotAdd
        End If

        If RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.User Then
            UnitCorrectionRackFlag_Res = RowDecesion.DoNotAdd
            UnitCorrectionPinionFlag_Res = RowDecesion.DoNotAdd
        End If

        ' Face width follows the same pattern: Zero hides the inputs and User hides the results.
        If RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.Zero Then
            FaceWidthPinionFlag_Inp = RowDecesion.DoNotAdd
            FaceWidthRackFlag_Inp = RowDecesion.DoNotAdd
        End If

        If RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.User Then
            FaceWidthPinionFlag_res = RowDecesion.DoNotAdd
            FaceWidthRackFlag_res = RowDecesion.DoNotAdd
        End If

        ' Unlike the lines above, this changes the model value itself. For an internal rack, a
        ' desired ratio of 1 or 0.5 becomes 2, while 1.5 is kept.
        If RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackInternal Then
            If RackGear.DesiredGearRatioInp <= 1 Then
                RackGear.DesiredGearRatioInp = 2
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the form without creating anything. Any error while closing only produces the generic
    ''' message.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click

        Try
            Me.Close()
        Catch
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

    ''' <summary>
    ''' The form is hidden before the work starts, so it stays out of sight while Solid Edge builds
    ''' the geometry.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCreate.Click


        Me.Hide()
        Dim app As SolidEdge.Framework.Interop.Application

        Try
            ' GetObject with no path attaches to an already running Solid Edge instance. If none
            ' is running it throws, app stays Nothing, and the catch block shows the message.
            app = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)


            'atempt to create Pinion Part For All Condition
            CreatePart()

            ' Mates are added only when the guide asks for them, and always after the part exists.
            If RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.AssemblyWithMates Then
                CreateAssemblyRelations()
            End If


        Catch ex As Exception
            ' The error message is skipped only when Solid Edge is reachable and has its alerts
            ' turned off.
            If app Is Nothing OrElse app.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            ' Pending window messages are processed before closing, and the form closes whether or
            ' not creation succeeded.
            System.Windows.Forms.Application.DoEvents()
            Me.Close()
            ' Release reference to SE Application.
            app = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Report generation is passed on without any error handling of its own here.
    ''' </summary>
    Private Sub btnReports_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnReports.Click

        StartReportWriting()


    End Sub

    ''' <summary>
    ''' Opens the help topic that matches the current tab.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click

        Try
            ' Only tabs 0 to 2 have topics, so any other index opens nothing.
            Select Case TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "RackGear_DesignParameters.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedResults.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedDimensions.htm")
            End Select


        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

    ''' <summary>
    ''' Turns the failure number string into deduplicated reason texts. When ShowForm is False it
    ''' only prepares FailReasonStringsForReport. Example: "##3##5##3" loses its leading "##",
    ''' splits into {"3","5","3"}, dedupes to {"3","5"} and becomes ArrayFailReasons(3) and
    ''' ArrayFailReasons(5).
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)

        Dim FailureReasons() As String
        Dim Separator As String
        Dim sortedFailResasons() As String
        Dim FailReasonStrings() As String
        Dim I As Integer
        Dim FailuerReasonForm As SEERCommon.SEERDisplayForms
        Dim Length As Integer

        FailuerReasonForm = New SEERCommon.SEERDisplayForms("DTSEERV19")

        Try

            Separator = "##"

            ' Only strings longer than two characters have a leading separator stripped. A short
            ' value that is not numeric, such as an empty string, becomes "0", which selects
            ' ArrayFailReasons(0).
            Length = FailureReasonNumbers.Length
            If Length > 2 Then
                If String.Compare(FailureReasonNumbers.Substring(0, 2), Separator) = 0 Then
                    FailureReasonNumbers = FailureReasonNumbers.Substring(2)
                End If

            Else
                If Not IsNumeric(FailureReasonNumbers) Then
                    FailureReasonNumbers = CStr(0)
                End If
            End If

            FailureReasons = Split(FailureReasonNumbers, Separator)
            SortFailureStringsNumber(FailureReasons, sortedFailResasons)

            ReDim FailReasonStrings(UBound(sortedFailResasons))
            For I = 0 To UBound(sortedFailResasons)
                ' Each remaining piece must parse as an integer within the bounds of
                ' ArrayFailReasons. Otherwise the catch block shows the generic message and
                ' FailureReasonNumbers is not cleared.
                FailReasonStrings(I) = ArrayFailReasons(CInt(sortedFailResasons(I)))
            Next

            If ShowForm Then
                FailuerReasonForm.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, FailReasonStrings, ButtonClose)
            End If

            FailuerReasonForm = Nothing
            ' The number string is cleared after a successful run, so the next calculation starts
            ' collecting reasons from empty.
            FailureReasonNumbers = ""

            ' The report array is re-sized to match and then filled by copying every displayed
            ' reason.
            ReDim FailReasonStringsForReport(UBound(FailReasonStrings))
            Array.Copy(FailReasonStrings, FailReasonStringsForReport, FailReasonStrings.Length)

        Catch
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try


    End Sub

    ''' <summary>
    ''' After the reasons dialog, the form switches to TabPage1.
    ''' </summary>
    Private Sub btnDisplayFailuerForm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDisplayFailuerForm.Click
        Try
            OpenDisplayFailReasonsForm(True)
            TabControl1.SelectedTab = TabPage1
        Catch
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the advanced factor dialog from the RackGear model. Under standard 1 the listed
    ''' factors are written as 0 into the model itself, not just the dialog, and their labels are
    ''' greyed with a fixed OLE system color.
    ''' </summary>
    Private Sub btnAdvanced_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAdvanced.Click
        Dim AdvanceForm As frmRackGearAdvanced

        AdvanceForm = New frmRackGearAdvanced
        If StdChoosen = 1 Then

            AdvanceForm.lblTransverseLoadFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.TransverseLoadFactorPinion = 0
            RackGear.TransverseLoadFactorRack = 0

            AdvanceForm.lblContactRatioFactC.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.ContactRatioFactorBending = 0
            RackGear.ContactRatioFactorContact = 0
            AdvanceForm.lblLubricantFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.LubricantFactor = 0
            AdvanceForm.lblVelocityFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.VelocityFactor = 0
            AdvanceForm.lblHelixAngleFactC.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.HelixAngleFactorContact = 0
            AdvanceForm.lblStressCorrectFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.StressCorrectFactorPinion = 0
            RackGear.StressCorrectFactorRack = 0
            AdvanceForm.lblHelixAngleFactB.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.HelixAngleFactorBending = 0
            AdvanceForm.lblContactRatioFactB.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.ContactRatioFactorBending = 0
            AdvanceForm.lblNotchFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            RackGear.NotchFactorPinion = 0
            RackGear.NotchFactorRack = 0

            ' Under standard 1, both the zone and form labels show AdvancedZoneFact2, and the gear
            ' parameter button is disabled.
            AdvanceForm.lblZoneFact.Text = AdvancedZoneFact2 'Z [i]= Zone Factor (r) as given in annexure
            AdvanceForm.lblFormFact.Text = AdvancedZoneFact2
            AdvanceForm.btnGearPara.Enabled = False
        Else
            ' Under other standards, the labels take the color of lblDynaFactor and the standard
            ' texts, and the gear parameter button is enabled again.
            AdvanceForm.lblTransverseLoadFact.ForeColor = AdvanceForm.lblDynaFactor.ForeColor
            AdvanceForm.lblContactRatioFactC.ForeColor = AdvanceForm.lblDynaFactor.ForeColor
            AdvanceForm.lblLubricantFact.ForeColor = AdvanceForm.lblDynaFactor.ForeColor
            AdvanceForm.lblVelocityFact.ForeColor = AdvanceForm.lblDynaFactor.ForeColor
            AdvanceForm.lblStressCorrectFact.ForeColor = AdvanceForm.lblDynaFactor.ForeColor
            AdvanceForm.lblContactRatioFactB.ForeColor = AdvanceForm.lblDynaFactor.ForeColor
            AdvanceForm.lblNotchFact.ForeColor = AdvanceForm.lblDynaFactor.ForeColor

            AdvanceForm.lblZoneFact.Text = AdvancedZoneFact
            AdvanceForm.lblFormFact.Text = AdvancedFormFact
            AdvanceForm.btnGearPara.Enabled = True
        End If

        ' Each box shows the model value formatted for the locale, with the localised negative
        ' sign replaced by a plain minus. Because this runs after the zeroing above, standard 1
        ' shows 0 in those boxes.
        AdvanceForm.txtDynaFactorP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.DynaFactorPinion, ""))
        AdvanceForm.txtDynaFactorR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.DynaFactorRack, ""))

        AdvanceForm.txtFaceLoadFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FaceLoadFactorPinion, ""))
        AdvanceForm.txtFaceLoadFactR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FaceLoadFactorRack, ""))

        AdvanceForm.txtTransverseLoadFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.TransverseLoadFactorPinion, ""))
        AdvanceForm.txtTransverseLoadFactR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.TransverseLoadFactorRack, ""))

        AdvanceForm.txtElasticityFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ElasticityFactor, ""))
        AdvanceForm.txtZoneFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ZoneFactor, ""))

        AdvanceForm.txtContactRatioFactC.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ContactRatioFactorContact, ""))
        AdvanceForm.txtLubricantFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LubricantFactor, ""))

        AdvanceForm.txtVelocityFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.VelocityFactor, ""))
        AdvanceForm.txtHelixAngleFactC.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.HelixAngleFactorContact, ""))

        AdvanceForm.txtWorkHardenFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.WorkHardenFactor, ""))

        AdvanceForm.txtlLifeFactCP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorContactPinion, ""))
        AdvanceForm.txtlLifeFactCR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorContactRack, ""))

        AdvanceForm.txtlFormFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FormFactorPinion, ""))
        AdvanceForm.txtlFormFactR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FormFactorRack, ""))

        AdvanceForm.txtStressCorrectFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.StressCorrectFactorPinion, ""))
        AdvanceForm.txtStressCorrectFactR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.StressCorrectFactorRack, ""))

        AdvanceForm.txtHelixAngleFactB.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.HelixAngleFactorBending, ""))
        AdvanceForm.txtContactRatioFactB.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ContactRatioFactorBending, ""))

        AdvanceForm.txtLifeFactBP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorBendingPinion, ""))
        AdvanceForm.txtLifeFactBR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorBendingRack, ""))

        AdvanceForm.txtNotchFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.NotchFactorPinion, ""))
        AdvanceForm.txtNotchFactR.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.NotchFactorRack, ""))

        ' The deviation and run-out limits go to dialog properties rather than text boxes,
        ' together with the length precision used to show them.
        AdvanceForm.LmtDeviationHelixAngle = RackGear.LmtDeviationHelixAngle
        AdvanceForm.LmtDeviationHelixAngleFx = RackGear.LmtDeviationHelixAngleFx
        AdvanceForm.LmtDeviationHelixAngleFy = RackGear.LmtDeviationHelixAngleFy

        AdvanceForm.CircumRunOutP = RackGear.CircumRunOutPinion
        AdvanceForm.CircumRunOutG = RackGear.CircumRunOutRack

        AdvanceForm.LmtDeviationAxialPitchP = RackGear.LmtDeviationAxialPitchPinion
        AdvanceForm.LmtDeviationAxialPitchG = RackGear.LmtDeviationAxialPitchRack

        AdvanceForm.LmtDeviationBasicPitchP = RackGear.LmtDeviationBasicPitchPinion
        AdvanceForm.LmtDeviationBasicPitchG = RackGear.LmtDeviationBasicPitchRack
        AdvanceForm.LengthPrecision = RackGear.UOM.LengthPrecision

        ' The dialog is modal, so this method waits until it closes before releasing the
        ' reference.
        AdvanceForm.ShowDialog()
        AdvanceForm = Nothing
    End Sub


    ''' <summary>
    ''' Despite the name, this keeps the first copy of each distinct string in its original order
    ''' rather than sorting. Example: {"5","3","5","7"} becomes {"5","3","7"}. SourceArray must hold
    ''' at least one element, which the result of Split always does.
    ''' </summary>
    Private Sub SortFailureStringsNumber(ByVal SourceArray As String(), ByRef sortedArray As String())
        Dim I As Integer, J As Integer
        Dim K As Short

        ReDim sortedArray(UBound(SourceArray))
        sortedArray(0) = SourceArray(0)

        K = 1

        For I = 1 To UBound(SourceArray)

            For J = 0 To UBound(sortedArray)
                ' An early exit leaves J below UBound+1. A full pass without a match ends with J
                ' equal to UBound+1, which marks a new value.
                If SourceArray(I) = sortedArray(J) Then Exit For

            Next J

            If J = UBound(sortedArray) + 1 Then
                sortedArray(K) = SourceArray(I)
                K = K + 1
            End If
        Next I

        ' The array is trimmed to the K values actually stored.
        ReDim Preserve sortedArray(K - 1)

    End Sub
    ''' <summary>
    ''' Passes the form as the owner control to the shared help viewer.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(CType(Me, System.Windows.Forms.Control), ChmHelpFileName, HtmlTopicFileName)

    End Sub
    ''' <summary>
    ''' Attaches to the running Solid Edge instance and adds a property named SEER_Parameters,
    ''' holding the Concat_Data result, to property set 4 of the active document. A document must
    ''' already be open.
    ''' </summary>
    Private Sub Let_SEProperties()

        Dim app As SolidEdge.Framework.Interop.Application
        app = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        System.Windows.Forms.Application.DoEvents()

        app.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", Concat_Data())
    End Sub

End Class
End Namespace
