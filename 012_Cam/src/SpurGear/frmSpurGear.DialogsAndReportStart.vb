' Handles three buttons on the spur gear form: material choice, advanced rating factors and saving
' a report. The material and advanced dialogs are filled from the shared SpurGear values,
' regionalObj and the material list. Only the material dialog copies edits back, and only when it
' closes with OK. Saving runs btnSaveAs_Click, then StartReportWriting, then
' InitializeReportClass. That method fills a header and then six sections in a fixed order into
' temporary arrays, trims them and passes them to the report object. Errors from the build come
' back up to StartReportWriting, which shows them in a message box.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

	Private Sub btnMaterial_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnMaterial.Click
		Dim frm As New frmSpurGearMaterial
		Dim i As Short
		frm.txtBendingStress1.Text = regionalObj.FormatNumber(SpurGear.BendingStress1, "")
		frm.txtContactStress1.Text = regionalObj.FormatNumber(SpurGear.ContactStress1, "")
		frm.txtBendingStress2.Text = regionalObj.FormatNumber(SpurGear.BendingStress2, "")
		frm.txtContactStress2.Text = regionalObj.FormatNumber(SpurGear.ContactStress2, "")

		frm.comboSelectMaterial.Items.Clear()
		frm.comboSelectMaterial2.Items.Clear()
		' UBound makes the loop include the last element. Both combos get the same list in the
		' same order, so mat1ID and mat2ID index into ArrayMaterial directly.
		For i = 0 To UBound(ArrayMaterial)
			frm.comboSelectMaterial.Items.Add(ArrayMaterial(i))
			frm.comboSelectMaterial2.Items.Add(ArrayMaterial(i))
		Next i
		' Both values are reset to the same constant each time the dialog opens, whether or not it
		' is confirmed. The value is formatted by regionalObj and then parsed by CDbl.
		modOfElasticityP = CDbl(CStr(regionalObj.FormatNumber(206000.0#, "")))
		modOfElasticityG = CDbl(CStr(regionalObj.FormatNumber(206000.0#, "")))
		' mat1ID and mat2ID must be -1 or a valid index into the list just added, or setting
		' SelectedIndex throws.
		frm.comboSelectMaterial.SelectedIndex = mat1ID
		frm.comboSelectMaterial2.SelectedIndex = mat2ID

		If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

			' Any accepted change disables btnCreate, and nothing in this file enables it again.
			btnCreate.Enabled = False

			mat1ID = frm.comboSelectMaterial.SelectedIndex
			mat2ID = frm.comboSelectMaterial2.SelectedIndex

			SpurGear.BendingStress1 = Convert.ToDouble(frm.txtBendingStress1.Text)
			SpurGear.BendingStress2 = Convert.ToDouble(frm.txtBendingStress2.Text)
			SpurGear.ContactStress1 = Convert.ToDouble(frm.txtContactStress1.Text)
			SpurGear.ContactStress2 = Convert.ToDouble(frm.txtContactStress2.Text)
		End If
		' Dispose runs on both the OK and the cancel path, after every value needed has been read
		' from the dialog.
		frm.Dispose()
		frm = Nothing
	End Sub

	Private Sub btnAdvanced_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAdvanced.Click
		Dim frm As New frmSpurGearAdvanced

		' When stdChoosen is 1, the factors below are set to zero before the text boxes are filled
		' further down. The dialog therefore shows 0 for them, and the zeros stay in SpurGear
		' after it closes.
		If stdChoosen = 1 Then
			With frm
				' FromOle converts the packed OLE colour value into a Color. The same value is
				' used for every label dimmed in this branch.
				.lblTransverseLoadFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
				SpurGear.TransverseLoadFactorP = 0.0#
				SpurGear.TransverseLoadFactorG = 0.0#

				.lblContactRatioFactC.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
				SpurGear.ContactRatioFactorBending = 0.0#
				SpurGear.ContactRatioFactorContact = 0.0#

				.lblLubricantFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
				SpurGear.LubricantFactor = 0.0#

				.lblVelocityFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
				SpurGear.VelocityFactor = 0.0#
				SpurGear.HelixAngleFactorContact = 0.0#

				.lblStressCorrectFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
				SpurGear.StressCorrectFactorP = 0.0#
				SpurGear.StressCorrectFactorG = 0.0#
				SpurGear.HelixAngleFactorBending = 0.0#

				.lblContactRatioFactB.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
				SpurGear.ContactRatioFactorBending = 0.0#

				.lblNotchFact.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
				SpurGear.NotchFactorP = 0.0#
				SpurGear.NotchFactorG = 0.0#

				.lblZoneFact.Text = AdvancedZoneFact2
				.lblFormFact.Text = AdvancedZoneFact2
			End With
		Else
			With frm
				' In the other branch each label takes the colour of lblDynaFactor, which undoes
				' the dimming from an earlier call in the first branch.
				.lblTransverseLoadFact.ForeColor = .lblDynaFactor.ForeColor
				.lblContactRatioFactC.ForeColor = .lblDynaFactor.ForeColor
				.lblLubricantFact.ForeColor = .lblDynaFactor.ForeColor
				.lblVelocityFact.ForeColor = .lblDynaFactor.ForeColor
				.lblStressCorrectFact.ForeColor = .lblDynaFactor.ForeColor
				.lblContactRatioFactB.ForeColor = .lblDynaFactor.ForeColor
				.lblNotchFact.ForeColor = .lblDynaFactor.ForeColor
				.lblZoneFact.Text = AdvancedZoneFact
				.lblFormFact.Text = AdvancedFormFact
			End With
		End If

		' Each factor is formatted by regionalObj and its localised negative sign is then changed
		' to a minus, so negative values appear with a plain minus.
		frm.txtDynaFactorP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.DynaFactorP, ""))
		frm.txtDynaFactorG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.DynaFactorG, ""))
		frm.txtFaceLoadFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FaceLoadFactorP, ""))
		frm.txtFaceLoadFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FaceLoadFactorG, ""))
		frm.txtTransverseLoadFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.TransverseLoadFactorP, ""))
		frm.txtTransverseLoadFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.TransverseLoadFactorG, ""))
		frm.txtElasticityFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ElasticityFactor, ""))
		frm.txtZoneFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ZoneFactor, ""))
		frm.txtContactRatioFactC.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ContactRatioFactorContact, ""))
		frm.txtLubricantFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LubricantFactor, ""))
		frm.txtVelocityFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.VelocityFactor, ""))
		frm.txtHelixAngleFactC.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.HelixAngleFactorContact, ""))
		frm.txtWorkHardenFact.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.WorkHardenFactor, ""))
		frm.txtlLifeFactCP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorContactP, ""))
		frm.txtlLifeFactCG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorContactG, ""))
		frm.txtlFormFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FormFactorP, ""))
		frm.txtlFormFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FormFactorG, ""))
		frm.txtStressCorrectFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.StressCorrectFactorP, ""))
		frm.txtStressCorrectFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.StressCorrectFactorG, ""))
		frm.txtHelixAngleFactB.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.HelixAngleFactorBending, ""))
		frm.txtContactRatioFactB.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ContactRatioFactorBending, ""))
		frm.txtLifeFactBP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorBendingP, ""))
		frm.txtLifeFactBG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorBendingG, ""))
		frm.txtNotchFactP.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.NotchFactorP, ""))
		frm.txtNotchFactG.Text = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.NotchFactorG, ""))
		' The deviation limits and LengthPrecision go to the dialog as properties rather than as
		' text, so they are not formatted by regionalObj.
		frm.LmtDeviationHelixAngle = SpurGear.LmtDeviationHelixAngle
		frm.LmtDeviationHelixAngleFx = SpurGear.LmtDeviationHelixAngleFx
		frm.LmtDeviationHelixAngleFy = SpurGear.LmtDeviationHelixAngleFy
		frm.CircumRunOutP = SpurGear.CircumRunOutP
		frm.CircumRunOutG = SpurGear.CircumRunOutG
		frm.LmtDeviationAxialPitchP = SpurGear.LmtDeviationAxialPitchP
		frm.LmtDeviationAxialPitchG = SpurGear.LmtDeviationAxialPitchG
		frm.LmtDeviationBasicPitchP = SpurGear.LmtDeviationBasicPitchP
		frm.LmtDeviationBasicPitchG = SpurGear.LmtDeviationBasicPitchG
		frm.LengthPrecision = SpurGear.UOM.LengthPrecision
		' The dialog result is ignored, and this method reads nothing back from frm before
		' disposing it.
		frm.ShowDialog()
		frm.Dispose()
		frm = Nothing
	End Sub
	Private Sub btnSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSaveAs.Click
		StartReportWriting()
	End Sub

	Private Sub StartReportWriting()
		Dim lReports As New SEERCommon.SEERReportClass("DTSEERV19")
		' These one-element arrays and the header are replaced through ByRef by
		' InitializeReportClass before CreateReport uses them.
		Dim lSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
		Dim lRows(0) As SEERCommon.SEERReportClass.RowStructure
		Dim lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

		Try
			InitializeReportClass(lReportHeader, lSubSection, lRows)
			lReports.CreateReport(lReportHeader, lSubSection, lRows)
			' The fail reasons are cleared only after CreateReport returns. On an exception they
			' keep their old contents, no report is produced and the error message is shown.
			ReDim FailReasonStringsForReport(0)
		Catch ex As Exception
			' Exceptions from building or creating the report, including those rethrown by
			' InitializeReportClass, appear in an information box titled with the form caption.
			MsgBox(ex.Message, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub

	Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)

		' LastRow starts at -1, so the first section is given 0 as its first argument. Each
		' LastRow + 1 is evaluated when its call is made, so a section sees whatever value LastRow
		' holds after the sections before it.
		Dim LastRow As Integer = -1
		Dim lSubSection_Temp(0) As SEERCommon.SEERReportClass.SubSectionStructure
		Dim lRows_Temp(0) As SEERCommon.SEERReportClass.RowStructure
		Dim lReportHeader_Temp As SEERCommon.SEERReportClass.ReportHeaderStructure


		Try

			InitializeReportFor_Header(lReportHeader_Temp)                                                    'Fill the Header

			InitializeReportFor_Inputs(lSubSection_Temp, lRows_Temp, LastRow + 1, LastRow)                    'Fill the 1st section(INPUTS)
			InitializeReportFor_MaterialDT(lSubSection_Temp, lRows_Temp, LastRow + 1, LastRow)
			InitializeReportFor_MaterialSE(lSubSection_Temp, lRows_Temp, LastRow + 1, LastRow)
			InitializeReportFor_Guide(lSubSection_Temp, lRows_Temp, LastRow + 1, LastRow)
			InitializeReportFor_Results(lSubSection_Temp, lRows_Temp, LastRow + 1, LastRow)
			InitializeReportFor_FailureReasons(lSubSection_Temp, lRows_Temp, LastRow + 1, LastRow)

			' The temporary arrays keep one slot past the data that is copied. For example, if
			' lRows_Temp has UBound 5, lRows is resized to UBound 4, and copying UBound 5 = 5
			' elements fills indices 0 to 4 and leaves out the last slot. If a temporary array
			' still has UBound 0, the result is empty.
			ReDim lSubSection(UBound(lSubSection_Temp) - 1)
			ReDim lRows(UBound(lRows_Temp) - 1)

			Array.Copy(lSubSection_Temp, lSubSection, UBound(lSubSection_Temp))
			Array.Copy(lRows_Temp, lRows, UBound(lRows_Temp))
			' The header is assigned last, so if an earlier step throws, the caller's header is
			' left unchanged.
			lReportHeader = lReportHeader_Temp

		Catch ex As Exception
			' Throw rethrows the exception with its original stack trace so that
			' StartReportWriting can report it.
			Throw
		End Try
	End Sub

	Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
		Dim SEApp As SolidEdge.Framework.Interop.Application
		Dim SESummaryInfo As SolidEdge.Framework.Interop.SummaryInfo

		Try
			' These fields are filled before any document access. The empty Catch below swallows
			' any later failure, so these fields stay set while the document fields keep whatever
			' values were assigned before the failure.
			lReportHeader.StrengthValidation = txtStrengthCheck.Text
			lReportHeader.DateCreated = VB.Now
			lReportHeader.GeneratedBy = Environment.UserName
			lReportHeader.ComponentName = ComponentName
			lReportHeader.Standard = stdChoosen

			If EditFlag = True Then
				' GetObject attaches to a running SolidEdge.Application instance and throws if
				' none is running. The active document is cast to an assembly, and item 1 of its
				' 1-based selection set is cast to an Occurrence, so an occurrence must be
				' selected first.
				SEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
				Dim SEDoc As SolidEdge.Assembly.Interop.AssemblyDocument = SEApp.ActiveDocument
				Dim wkgOccurrenceFileName As String = CType(SEDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
				' The occurrence's part file is opened only to read its SummaryInfo properties
				' into the header.
				Dim SEDocPart As SolidEdge.Part.Interop.PartDocument = CType(SEApp.Documents.Open(wkgOccurrenceFileName), SolidEdge.Part.Interop.PartDocument)
				SESummaryInfo = SEDocPart.SummaryInfo

				lReportHeader.FileName = wkgOccurrenceFileName
				lReportHeader.Author = SESummaryInfo.Author
				lReportHeader.Title = SESummaryInfo.Title
				lReportHeader.DocumentNumber = SESummaryInfo.DocumentNumber
				lReportHeader.RevisionNumber = SESummaryInfo.RevisionNumber
				lReportHeader.ProjectName = SESummaryInfo.ProjectName

				' The part is closed without saving only after its properties have been read, and
				' then the assembly is activated again.
				Me.Focus()
				SEDocPart.Close(False)
				SEDoc.Activate()

			Else
				' Outside edit mode the document fields are set to empty strings.
				lReportHeader.Author = ""
				lReportHeader.FileName = ""
				lReportHeader.Title = ""
				lReportHeader.DocumentNumber = ""
				lReportHeader.RevisionNumber = ""
				lReportHeader.ProjectName = ""
			End If

		Catch ex As Exception
		Finally
			' These lines only clear the .NET references to the COM objects.
			SESummaryInfo = Nothing
			SEApp = Nothing
		End Try

	End Sub

End Class
End Namespace
