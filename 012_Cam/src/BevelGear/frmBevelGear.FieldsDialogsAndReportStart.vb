' Backs the bevel gear form's options dialog, advanced factors dialog and the start of report
' export, all working on the one SEERBevelGear held in BevelGear. The options handler copies the
' guide settings onto radio buttons, shows the dialog, writes the choices back on OK and rebuilds
' both result lists. The advanced handler can zero some factors on the model before showing every
' factor as localised text. Saving runs StartReportWriting, which has InitializeReportClass fill
' growing section and row arrays tab by tab, trims them and passes them to CreateReport.
Option Strict Off
Option Explicit On

Imports SolidEdge.Assembly.Interop
Imports SEERCommon
Imports System.Math

Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared model for every handler here; guide choices and factor values stay on it between
    ''' dialog openings, so later dialogs and reports see earlier edits.
    ''' </summary>
    Private BevelGear As New SEERBevelGear

    ''' <summary>
    ''' Column widths are scaled once by FileUtils.SEDPIHelperScalePixelsX as field initialisers,
    ''' when the form is constructed, and stored as Short; a DPI change after construction is not
    ''' picked up.
    ''' </summary>
    Dim SEList1Header1width As Short = FileUtils.SEDPIHelperScalePixelsX(220)
    Dim SEList1Header2width As Short = FileUtils.SEDPIHelperScalePixelsX(75)
    Dim SEList2Header1width As Short = FileUtils.SEDPIHelperScalePixelsX(155)
    Dim SEList2Header2width As Short = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SEList2Header3width As Short = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELGeneralResultsHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(140)
    Dim SELGeneralResultsHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELGeneralResultsHeader3width As Short = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELStrengthCheckHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(150)
    Dim SELStrengthCheckHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(75)
    Dim SELStrengthCheckHeader3width As Short = FileUtils.SEDPIHelperScalePixelsX(75)
    Dim SELBasicDimensionsHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(340)
    Dim SELBasicDimensionsHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(140)
    Dim SELBasicDimensionsHeader3width As Short = FileUtils.SEDPIHelperScalePixelsX(140)
    Dim SELForcesHeader1width As Short = FileUtils.SEDPIHelperScalePixelsX(160)
    Dim SELForcesHeader2width As Short = FileUtils.SEDPIHelperScalePixelsX(140)

    ''' <summary>
    ''' Two Object slots, indices 0 and 1.
    ''' </summary>
    Dim ArrayDirection() As Object = New Object(1) {}

    ''' <summary>
    ''' Declared with upper bound 2, so it holds three strings, indices 0 to 2.
    ''' </summary>
    Dim ArrayStrengthCheck(2) As String

    'Fail Reasons array
    Dim FailReasonStringsForReport(0) As String

    ''' <summary>
    ''' Starts False for each new form instance.
    ''' </summary>
    Dim InfinityResultPresent As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before any handler touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click
        Dim Formopt As frmBevelGearGuide
        Formopt = New frmBevelGearGuide
        Try

            ' Shows the current guide settings in the dialog; a setting that matches none of the
            ' listed enum values leaves that group with nothing checked.
            If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Simple Then
                Formopt.optionStrengthCal_0.Checked = True
            Else
                Formopt.optionStrengthCal_1.Checked = True
            End If
            If BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.StrengthCheck Then
                Formopt.optionStrengthCal2_0.Checked = True
            ElseIf BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.MaterialValues Then
                Formopt.optionStrengthCal2_1.Checked = True
            ElseIf BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.GeometryDesign Then
                Formopt.optionStrengthCal2_2.Checked = True
            End If
            If BevelGear.Guide.DistributionCorrection = SEERBevelGuide.BevelDistributionCorrection.User Then
                Formopt.optionDistributionCorrection_0.Checked = True
            Else
                Formopt.optionDistributionCorrection_1.Checked = True
            End If

            ' The property is spelled LaodCalculation on the guide object and must be used with
            ' that spelling.
            If BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindTorque Then
                Formopt.optionLoadCal_0.Checked = True
            ElseIf BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindPower Then
                Formopt.optionLoadCal_1.Checked = True
            ElseIf BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindSpeed Then
                Formopt.optionLoadCal_2.Checked = True
            End If

            ' The guide is updated only on OK; Cancel leaves every setting as it was.
            If Formopt.ShowDialog = DialogResult.OK Then
                ' Create stays disabled after any accepted change of settings, so a design cannot
                ' be created from results that predate the new guide choices.
                btnCreate.Enabled = False
                If Formopt.optionStrengthCal_0.Checked = True Then
                    BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Simple
                Else
                    BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced
                End If

                ' If none of the three strength options is checked, StrengthCalculation2 keeps its
                ' previous value; the same holds for the load calculation group below.
                If Formopt.optionStrengthCal2_0.Checked = True Then
                    BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.StrengthCheck
                ElseIf Formopt.optionStrengthCal2_1.Checked = True Then
                    BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.MaterialValues
                ElseIf Formopt.optionStrengthCal2_2.Checked = True Then
                    BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.GeometryDesign
                End If

                If Formopt.optionDistributionCorrection_0.Checked Then
                    BevelGear.Guide.DistributionCorrection = SEERBevelGuide.BevelDistributionCorrection.User
                Else
                    BevelGear.Guide.DistributionCorrection = SEERBevelGuide.BevelDistributionCorrection.Design
                End If

                If Formopt.optionLoadCal_0.Checked = True Then
                    BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindTorque
                ElseIf Formopt.optionLoadCal_1.Checked = True Then
                    BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindPower
                ElseIf Formopt.optionLoadCal_2.Checked = True Then
                    BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindSpeed
                End If

                ' The advanced factors only apply to the Advanced strength calculation, so the
                ' button follows that setting.
                If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Simple Then
                    Me.btnAdvanced.Enabled = False
                Else
                    Me.btnAdvanced.Enabled = True
                End If

                ' Row values are refreshed before both lists are rebuilt, so the lists reflect the
                ' guide that was just written.
                LetAddRowValues()
                buildSElist1()
                buildSElist2()
            End If
        Catch ex As Exception
            ' Any exception gives the same generic input message, and guide fields set before the
            ' failure stay changed.
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        End Try
        ' Runs after both success and a caught exception, so the dialog is always disposed.
        Formopt.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the advanced factor values read from the model; nothing typed into the dialog is read
    ''' back here after it closes.
    ''' </summary>
    Private Sub btnAdvanced_Click(sender As Object, e As EventArgs) Handles btnAdvanced.Click
        Dim Advanced As frmBevelGearAdvanced
        Advanced = New frmBevelGearAdvanced
        ' For standard 1, eight factor labels get a different colour from FromOle, and their
        ' factors are set to 0 on the model itself, so those zeros remain after the dialog closes
        ' and are shown in the boxes below.
        If modIOVariables.stdChoosen = 1 Then
            Advanced.lblMidZoneFactorP.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.MidZoneFactorP = 0
            BevelGear.MidZoneFactorG = 0

            Advanced.lblLoadSharingFactor.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.LoadSharingFactor = 0
            Advanced.lblRoughnessFactor.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.RoughnessFactor = 0
            Advanced.lblLubricantFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.LubricantFactor = 0
            Advanced.lblVelocityFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.VelocityFactor = 0
            Advanced.lblStressCorrectFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.StressCorrectFactorP = 0
            BevelGear.StressCorrectFactorG = 0
            Advanced.lblContactRatioFactB.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.ContactRatioFactorBending = 0
            Advanced.lblNotchFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
            BevelGear.NotchFactorP = 0
            BevelGear.NotchFactorG = 0
            ' Under standard 1 the zone and form factor labels share one text, and the bevel gear
            ' factor label gets its own.
            Advanced.lblZoneFact.Text = modIOVariables.AdvancedGeometryFactor
            Advanced.lblFormFact.Text = modIOVariables.AdvancedGeometryFactor
            Advanced.lblBevelGearFactC.Text = modIOVariables.AdvancedSizeFactorB


        Else
            ' Other standards give the eight labels the colour of the dynamic factor label,
            ' undoing any colour change.
            Advanced.lblMidZoneFactorP.ForeColor = Advanced.lblDynaFactor.ForeColor
            Advanced.lblLoadSharingFactor.ForeColor = Advanced.lblDynaFactor.ForeColor
            Advanced.lblRoughnessFactor.ForeColor = Advanced.lblDynaFactor.ForeColor
            Advanced.lblLubricantFact.ForeColor = Advanced.lblDynaFactor.ForeColor
            Advanced.lblVelocityFact.ForeColor = Advanced.lblDynaFactor.ForeColor
            Advanced.lblStressCorrectFact.ForeColor = Advanced.lblDynaFactor.ForeColor
            Advanced.lblContactRatioFactB.ForeColor = Advanced.lblDynaFactor.ForeColor
            Advanced.lblNotchFact.ForeColor = Advanced.lblDynaFactor.ForeColor

            Advanced.lblZoneFact.Text = modIOVariables.AdvancedZoneFactorC
            Advanced.lblFormFact.Text = modIOVariables.AdvancedFormFactorB
        End If
        ' Each value is formatted with an empty format string, and any localised negative sign is
        ' then converted to a plain minus.
        Advanced.txtDynaFactorP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.DynaFactorP, ""))
        Advanced.txtDynaFactorG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.DynaFactorG, ""))
        Advanced.txtFaceLoadFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FaceLoadFactorP, ""))
        Advanced.txtFaceLoadFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FaceLoadFactorG, ""))
        Advanced.txtTransverseLoadFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.TransverseLoadFactorP, ""))
        Advanced.txtTransverseLoadFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.TransverseLoadFactorG, ""))
        Advanced.txtMidZoneFactorP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.MidZoneFactorP, ""))
        Advanced.txtMidZoneFactorG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.MidZoneFactorG, ""))
        Advanced.txtLoadSharingFactor.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LoadSharingFactor, ""))
        Advanced.txtElasticityFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ElasticityFactor, ""))
        Advanced.txtZoneFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ZoneFactor, ""))
        Advanced.txtBevelGearFactC.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.BevelGearFactor, ""))
        Advanced.txtRoughnessFactor.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.RoughnessFactor, ""))
        Advanced.txtLubricantFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LubricantFactor, ""))
        Advanced.txtVelocityFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.VelocityFactor, ""))
        Advanced.txtSpiralAngleFactC.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SpiralAngleFactorContact, ""))
        Advanced.txtWorkHardenFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.WorkHardenFactor, ""))
        Advanced.txtlLifeFactCP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LifeFactorContactP, ""))
        Advanced.txtlLifeFactCG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LifeFactorContactG, ""))
        Advanced.txtlFormFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FormFactorP, ""))
        Advanced.txtlFormFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FormFactorG, ""))
        Advanced.txtStressCorrectFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.StressCorrectFactorP, ""))
        Advanced.txtStressCorrectFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.StressCorrectFactorG, ""))
        Advanced.txtSpiralAngleFactB.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SpiralAngleFactorBending, ""))
        Advanced.txtContactRatioFactB.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ContactRatioFactorBending, ""))
        Advanced.txtLifeFactBP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LifeFactorBendingP, ""))
        Advanced.txtLifeFactBG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LifeFactorBendingG, ""))
        Advanced.txtNotchFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.NotchFactorP, ""))
        Advanced.txtNotchFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.NotchFactorG, ""))
        Advanced.txtSizeFactorP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SizeFactorP, ""))
        Advanced.txtSizeFactorG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SizeFactorG, ""))

        ' The model's length precision is narrowed to Short for the dialog.
        Advanced.LengthPrecision = CShort(BevelGear.UOM.LengthPrecision)
        ' Modal; the dialog is disposed as soon as it closes.
        Advanced.ShowDialog()
        Advanced.Dispose()
    End Sub
    Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveAs.Click
        StartReportWriting()
    End Sub
    ''' <summary>
    ''' Builds the report header and section arrays, then lets SEERReportClass produce the report;
    ''' any failure, including one rethrown from InitializeReportClass, ends in a message box
    ''' showing the exception text.
    ''' </summary>
    Private Sub StartReportWriting()

        Dim lReportClass As SEERReportClass
        ' One-element placeholders; InitializeReportClass replaces them with trimmed arrays
        ' through ByRef.
        Dim lSubSection(0) As SEERReportClass.SubSectionStructure
        Dim lRows(0) As SEERReportClass.RowStructure
        Dim lReportHeader As New SEERReportClass.ReportHeaderStructure


        ' The report class is built with a fixed string argument.
        lReportClass = New SEERReportClass("DTSEERV19")

        Try


            Call InitializeReportClass(lReportHeader, lSubSection, lRows)

            Call lReportClass.CreateReport(lReportHeader, lSubSection, lRows)
            ' Resets the fail reasons to one empty slot so the next report starts fresh; after an
            ' exception this line is skipped and the old reasons stay.
            ReDim FailReasonStringsForReport(0)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

    ''' <summary>
    ''' Calls the section writers in a fixed order, header, inputs, material, guide, results and
    ''' fail reasons, which is the order their entries take in the shared arrays. Each writer gets
    ''' lStartIndex + 1, evaluated before the call, together with lStartIndex itself.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure)

        ' Starts at -1 so that the first section writer receives 0.
        Dim lStartIndex As Integer = -1

        Dim lTotalSubsections(0) As SEERReportClass.SubSectionStructure
        Dim lTotalRows(0) As SEERReportClass.RowStructure
        Dim lTotalReportHeader As New SEERReportClass.ReportHeaderStructure

        Try
            'write report header
            Call InitializeReportFor_Header(lTotalReportHeader)

            'write "Inputs" Tab
            Call InitializeReportFor_Inputs(lTotalSubsections, lTotalRows, lStartIndex + 1, lStartIndex)

            'write "Material" tab
            Call InitializeReportFor_MaterialDT(lTotalSubsections, lTotalRows, lStartIndex + 1, lStartIndex)
            ' Both material writers fill the same material tab, one after the other.
            Call InitializeReportFor_MaterialSE(lTotalSubsections, lTotalRows, lStartIndex + 1, lStartIndex)

            'write "guide" tab
            Call InitializeReportFor_Guide(lTotalSubsections, lTotalRows, lStartIndex + 1, lStartIndex)

            ' Write Results Tab
            Call InitializeReportFor_Results(lTotalSubsections, lTotalRows, lStartIndex + 1, lStartIndex)


            'write "Fail Reasons" tab
            Call InitializeReportFor_FailureReasons(lTotalSubsections, lTotalRows, lStartIndex + 1, lStartIndex)


            ' Sizes the output one element shorter than the working array and copies UBound
            ' elements, dropping the last slot. For example, a UBound of 5 (six elements) gives
            ' indices 0 to 4, and five elements are copied. A UBound of 0 gives an empty array,
            ' and nothing is copied.
            ReDim lSubSection(UBound(lTotalSubsections) - 1)

            ReDim lRows(UBound(lTotalRows) - 1)
            Array.Copy(lTotalSubsections, lSubSection, UBound(lTotalSubsections))

            Array.Copy(lTotalRows, lRows, UBound(lTotalRows))

            ' The caller's header is replaced only after both arrays have been copied.
            lReportHeader = lTotalReportHeader

        Catch ex As Exception
            ' Rethrows with the original stack so StartReportWriting reports the error.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Fills the report header from the form and, when editing, from the summary properties of the
    ''' part behind the first selected occurrence. Any exception is swallowed, so the header can be
    ''' left partly filled while the report carries on.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERReportClass.ReportHeaderStructure)
        Dim app As SolidEdge.Framework.Interop.Application
        Dim info As SolidEdge.Framework.Interop.SummaryInfo
        Try
            ' Strength validation is taken from the text shown in txtStrengthCheck.
            lReportHeader.StrengthValidation = txtStrengthCheck.Text
            lReportHeader.DateCreated = Now
            lReportHeader.GeneratedBy = System.Environment.UserName
            lReportHeader.ComponentName = ComponentName
            lReportHeader.Standard = modIOVariables.stdChoosen

            ' In edit mode the assembly is active in a running Solid Edge session, and item 1 of
            ' its selection set must be an occurrence; otherwise the cast throws and the file
            ' fields stay unset.
            If modIOVariables.EditFlag = True Then
                app = GetObject(, "SolidEdge.Application")
                Dim myAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument = CType(app.ActiveDocument, SolidEdge.Assembly.Interop.AssemblyDocument)
                Dim scratchOccurrence As SolidEdge.Assembly.Interop.Occurrence = CType(myAssemblyDocument.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence)
                Dim scratchFileName As String = scratchOccurrence.OccurrenceFileName
                ' Opens the occurrence's part file only to read its SummaryInfo.
                Dim scratchPartdoc As SolidEdge.Part.Interop.PartDocument = CType(app.Documents.Open(scratchFileName), SolidEdge.Part.Interop.PartDocument)
                info = scratchPartdoc.SummaryInfo
                lReportHeader.FileName = scratchFileName
                lReportHeader.Author = info.Author
                lReportHeader.Title = info.Title
                lReportHeader.DocumentNumber = info.DocumentNumber
                lReportHeader.RevisionNumber = info.RevisionNumber
                lReportHeader.ProjectName = info.ProjectName
                ' Returns focus to this form, closes the part without saving and reactivates the
                ' assembly, so the open part does not stay the active document.
                Me.Focus()
                scratchPartdoc.Close(False)
                myAssemblyDocument.Activate()
            Else
                ' Outside edit mode there is no source document, so the file fields are set to
                ' empty strings.
                lReportHeader.Author = ""
                lReportHeader.FileName = ""
                lReportHeader.Title = ""
                lReportHeader.DocumentNumber = ""
                lReportHeader.RevisionNumber = ""
                lReportHeader.ProjectName = ""
            End If


        Catch ex As Exception
        Finally
            ' Drops the COM references in both the success and the failure case.
            info = Nothing
            app = Nothing
        End Try

    End Sub

End Class
End Namespace
