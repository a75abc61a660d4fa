' Runs the cam form's events: loading, display toggles, segment selection, help and edits in the
' list controls. Load builds the SEERCam model, the regional and database objects and the strings,
' then restores either the edited part's properties or the last command's data. It then opens the
' database, fills the four list controls, draws the graphs into off-screen bitmaps and checks
' Solid Edge's active document. loadStatus is reset to 0 at the start; a value of 2 after
' MapStrings or Get_SEProperties ends the load, and 1 marks a completed load. Edits go through the
' Collect methods, which parse the cell text into Cam and write it back formatted.
Option Strict Off
Option Explicit On
Namespace Cam
Partial Friend Class frmCams32
	Inherits System.Windows.Forms.Form

	'Graphs Variable Declaration

	'Cam Profile Variable Declaration

	'Cam Labels Variable Declaration

	Private Sub frmCams32_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		' Tab 0 opens the design topic and tab 1 the calculate topic; any other index shows no
		' help.
		Try
			Select Case TabControl1.SelectedIndex
				Case 0
					ShowHtmlHelp("SEER_Help.chm", "cams_design.htm")
				Case 1
					ShowHtmlHelp("SEER_Help.chm", "cams_calculate.htm")
			End Select
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub frmCams32_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
		Dim handleSETest As SolidEdge.Framework.Interop.Application
		Dim MyStartDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
		Try
			' Lets pending window messages run before the long setup below.
			Application.DoEvents()

			Me.AcceptButton = btnCalculate
			Me.CancelButton = btnCancel
			TabControl1.SelectTab(0)
			btnCalculate.Select()

			' Cam is created before anything else in this handler, since later steps such as
			' Cam.UOM.GetActiveDocumentUOM read it.
			Cam = New SEERCam

			'now Creating RegionaObj and Database object according to Configuration
			regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
			dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")

			loadStatus = 0
			'First of all map SET String
			Call MapStrings()

			' MapStrings sets loadStatus to 2 to ask for the load to stop, so the form is disposed
			' without further setup.
			If loadStatus = 2 Then
				Call Me.Dispose(True)
				Exit Sub
			End If

			' When editing, the stored properties are read and the create button becomes an update
			' button; otherwise the last command's data is restored.
			If EditFlag Then
				Call Get_SEProperties()
				btnCreate.Text = CaptionUpdate
				If loadStatus = 2 Then
					Call Me.Dispose(True)
					Exit Sub
				End If
			Else
				Dim errFlag As Boolean
				Dim Propindex As Integer

				' errFlag goes in as True and tempData is split only if it is still True after the
				' call; the extra parentheses pass tempData by value.
				errFlag = True
				Propindex = 1
				Call (New SEERCommon.SEERIOProperties).Get_LastCommand(tempData, Propindex, errFlag)

				If errFlag Then
					Call seperate_Data((tempData))
				End If

			End If

			rado = dbObj.OpenConnection(StdChoosen)

			' A connection of Nothing ends the load with a critical message.
			If IsNothing(rado) Then
				MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
				Call Me.Dispose(True)
				Exit Sub
			End If

			'initialising frmUnitSystem
			Call Cam.UOM.GetActiveDocumentUOM()

			'Fill the Parameters in the Cam Parameter List Control
			Call buildCamParameters()

			'fill the Loads in the Cam Loads List Controls
			Call buildCamLoads()

			'fill the Settings in the Settings List Control on Profile Frame
			Call buildSegSettings(1)
			'fill the Result in the Resuls List Control on Graphs Frames
			Call buildMaxValResults(1)

			' The segment list holds 1 to 3, and selecting index 0 raises
			' cboSegment_SelectedIndexChanged, which rebuilds the settings and results for segment
			' 1; the repeated selection below does not raise it again because the index does not
			' change.
			Me.cboSegment.Items.Clear()
			Me.cboSegment.Items.Add(CStr(1))
			Me.cboSegment.Items.Add(CStr(2))
			Me.cboSegment.Items.Add(CStr(3))
			Me.cboSegment.SelectedIndex = 0
			'When Initializing Form
			Me.chkDisplacement.CheckState = System.Windows.Forms.CheckState.Checked
			Me.cboSegment.SelectedIndex = 0
			'Graphs
			Using objGraphicsRef As Graphics = picGraphDisplay.CreateGraphics
				objBitmapGraphDisplay = New Bitmap(Me.Width, Me.Height, objGraphicsRef)
			End Using
			objGraphicsGraphDisplay = Graphics.FromImage(objBitmapGraphDisplay)

			Using objGraphicsRef As Graphics = picCamProfileDisplay.CreateGraphics
				objBitmapCamProfile = New Bitmap(Me.Width, Me.Height, objGraphicsRef)
			End Using
			objGraphicsCamProfile = Graphics.FromImage(objBitmapCamProfile)

			Using objGraphicsRef As Graphics = testPBox.CreateGraphics
				objBitmapTestLabels = New Bitmap(Me.Width, Me.Height, objGraphicsRef)
			End Using
			objGraphicsTestLabels = Graphics.FromImage(objBitmapTestLabels)

			'Adjust graphs scale after setting the scale in CalculateSegmentPoints()
			Call AdjustGraphScale()
			' Each scale is adjusted before its drawing; the Refresh calls then make both boxes
			' repaint.
			Call DrawProfileGraph()

			Call AdjustScale()
			Call DrawCamProfile()

			picGraphDisplay.Refresh()
			picCamProfileDisplay.Refresh()

			' GetObject with no path attaches to a running Solid Edge; if none is running it
			' throws and the Catch block leaves with handleSETest still Nothing.
			handleSETest = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
			MyStartDoc = CType(handleSETest.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
			' The document type and document count at start are kept in fields.
			MyStartDocType = CShort(handleSETest.ActiveDocumentType)
			MyStartDocCount = CShort(handleSETest.Documents.Count)
			' An assembly of either kind whose Path is empty has not been saved, and the load is
			' refused.
			If (handleSETest.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or handleSETest.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) AndAlso MyStartDoc.Path = "" Then
				MsgBox(ErrString1, MsgBoxStyle.Critical, Me.Text)
				Call Me.Dispose(True)
				MyStartDoc = Nothing
				handleSETest = Nothing
				Exit Sub
			End If
			' Reached only when every step above succeeded.
			loadStatus = 1
			Me.AcceptButton = btnCalculate
			Me.CancelButton = btnCancel
			TabControl1.SelectTab(0)
			btnCalculate.Select()
			' The width fills the frame less an equal margin on each side; with s for
			' SEDPIHelperScalePixelsX, the height is frame height times
			' (s(193)*s(100)/s(225))/s(100), which is 193/225, about 0.86 of the frame, if s
			' returned its argument unchanged.
			SELCamParameters.Width = frmCamParameter.Width - (2 * SELCamParameters.Left)
			SELCamParameters.Height = frmCamParameter.Height * (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(193) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(225)) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)
			SELCamLoads.Width = frmCamLoads.Width - (2 * SELCamLoads.Left)
			SELCamLoads.Height = frmCamLoads.Height * (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(193) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(225)) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)
			SELSegmentSettings.Width = frmSegmentSettings.Width - (2 * SELSegmentSettings.Left)
			' Same scheme with 230/252, about 0.91 of the frame height when s leaves values
			' unchanged.
			SELSegmentSettings.Height = frmSegmentSettings.Height * (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(230) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(252)) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)
			SELMaxValResults.Width = frmMaxValResults.Width - (2 * SELMaxValResults.Left)
			SELMaxValResults.Height = frmMaxValResults.Height * (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(230) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(252)) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)
			' All four lists sit at the same DPI-scaled top offset.
			SELCamParameters.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(15)
			SELCamLoads.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(15)
			SELSegmentSettings.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(15)
			SELMaxValResults.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(15)

			Globals.SetFlatStyleForAllButtons(Me)
			Globals.SetBackColorForAllTextBoxes(Me)
		Catch ex As Exception
			' A failure before Solid Edge was reached exits with no message; otherwise the message
			' appears only while Solid Edge displays alerts, and the form is left open.
			If IsNothing(handleSETest) Then
				Exit Sub
			End If
			If (handleSETest.DisplayAlerts) Then
				MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
			End If
			Exit Sub
		Finally
			' Releases the COM references on every exit path.
			handleSETest = Nothing
			MyStartDoc = Nothing
		End Try
	End Sub

	''' <summary>
	''' Each display checkbox reruns the full calculation through the calculate button's handler,
	''' then repaints the graph and label boxes.
	''' </summary>
	Private Sub chkAcceleration_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAcceleration.CheckStateChanged
		Try
			'Update Diagram and Cam Profile
			Call btnCalculate_Click(btnCalculate, New System.EventArgs())
			picGraphDisplay.Refresh()
			testPBox.Refresh()
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub chkJerk_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJerk.CheckStateChanged
		Try
			'Update Diagram and Cam Profile
			Call btnCalculate_Click(btnCalculate, New System.EventArgs())
			picGraphDisplay.Refresh()
			testPBox.Refresh()
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub chkVelocity_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVelocity.CheckStateChanged
		Try
			'Update Diagram and Cam Profile
			Call btnCalculate_Click(btnCalculate, New System.EventArgs())
			picGraphDisplay.Refresh()
			testPBox.Refresh()
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub chkDisplacement_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisplacement.CheckStateChanged
		Try
			'Update Diagram and Cam Profile
			Call btnCalculate_Click(btnCalculate, New System.EventArgs())
			picGraphDisplay.Refresh()
			testPBox.Refresh()
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub cboSegment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSegment.SelectedIndexChanged
		Try
			' Val turns the combo text into the segment number, 1 to 3, used by both lists.
			Call buildSegSettings(Val(cboSegment.Text))
			Call buildMaxValResults(Val(cboSegment.Text))
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub SELCamParameters_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELCamParameters.DataChanged
		Try
			' Any parameter edit disables btnCreate.
			Call CollectCamParameters(e.hItem, e.hColumn)
			'Disable Create Button due to change parameters
			btnCreate.Enabled = False
			' Hiding and showing the list again makes it repaint with the rewritten cell.
			Me.SELCamParameters.Visible = False
			Me.SELCamParameters.Visible = True
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub SELCamLoads_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELCamLoads.DataChanged
		Try
			Call CollectCamLoads(e.hItem, e.hColumn)
			'Disable Create Button do to change parameters
			btnCreate.Enabled = False
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub SELSegmentSettings_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELSegmentSettings.DataChanged
		Try
			' The edit is stored for the segment now shown in the combo.
			Call CollectSegmentSettings(e.hItem, e.hColumn, Val(cboSegment.Text))
			SELSegmentSettings.SingleRowSelection = True
			'Disable Create Button due to change Parameters
			btnCreate.Enabled = False
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	Private Sub testPBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles testPBox.Paint
		' Copies the label bitmap to the box at its origin; the box gets a transparent back color.
		testPBox.BackColor = Color.Transparent
		e.Graphics.DrawImage(objBitmapTestLabels, 0, 0)
	End Sub
	Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
		Try
			Select Case TabControl1.SelectedIndex
				Case 0
					ShowHtmlHelp("SEER_Help.chm", "cams_design.htm")
				Case 1
					ShowHtmlHelp("SEER_Help.chm", "cams_calculate.htm")
			End Select
		Catch ex As Exception
			MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
		End Try
	End Sub
	''' <summary>
	''' Passes the form so the help window opens with this form as its owner.
	''' </summary>
	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
	End Sub
	Private Sub CollectCamLoads(ByVal hItem As Object, ByVal hColumn As Object)

		' With Resume Next a failing statement is skipped: if ParseUnit throws on bad text, the
		' Cam value keeps its old value and SetItem writes that old value back, reverting the
		' cell.
		On Error Resume Next
		Dim handleSETest As SolidEdge.Framework.Interop.Application
		Dim MyStartDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
		Dim varData As Object
		Dim varHItem As Object
		Dim varRowDat As Object
		Dim varColDat As Object

		' The active document's units of measure parse and format the entered text.
		handleSETest = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
		MyStartDoc = CType(handleSETest.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
		SELCamLoads.SingleRowSelection = True
		' row data object
		Call SELCamLoads.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, varHItem, Nothing, varData, Nothing, varRowDat, Nothing, Nothing, Nothing, Nothing, Nothing, varColDat)
		' Row data holds the row number; CInt of an empty row data gives 0, which matches no case
		' and changes nothing.
		Select Case CStr(CInt(varRowDat))
			Case CStr(1)
				' The row number is passed as the last SetItem argument so the rewritten cell
				' keeps its row data.
				Cam.ForceOnRoller = MyStartDoc.UnitsOfMeasure.ParseUnit(26, Convert.ToString(varData))
				Call SELCamLoads.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(26, Cam.ForceOnRoller, System.Reflection.Missing.Value), 0, 0, "", 0, 0, 0, 0, 1)
			Case CStr(2)
				Cam.WeightOfAccElement = MyStartDoc.UnitsOfMeasure.ParseUnit(3, Convert.ToString(varData))
				Call SELCamLoads.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(3, Cam.WeightOfAccElement, System.Reflection.Missing.Value), 0, 0, "", 0, 0, 0, 0, 2)
			Case CStr(3)
				' Spring rating is not a document unit: it goes through the regional settings with
				' the current value passed as a string, and is shown in regional number format
				' followed by its unit label.
				Cam.SpringRating = regionalObj.Get_ValidLocalValue(Cam.SpringRating & "", Convert.ToString(varData), SELCamLoads_row3_unit)
				Call SELCamLoads.SetItem(hItem, 1, 5, 0, 0, regionalObj.FormatNumber(Cam.SpringRating, "") & " " & SELCamLoads_row3_unit, 0, 0, "", 0, 0, 0, 0, 3)
		End Select

		varData = Nothing
		varColDat = Nothing
		varHItem = Nothing
		varRowDat = Nothing
		handleSETest = Nothing
		MyStartDoc = Nothing

	End Sub
	Private Sub CollectCamParameters(ByVal hItem As Object, ByVal hColumn As Object)

		' Same error handling as CollectCamLoads: a bad entry leaves the Cam value unchanged and
		' the cell shows it again.
		On Error Resume Next
		Dim handleSETest As SolidEdge.Framework.Interop.Application
		Dim MyStartDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
		Dim varData As Object
		Dim varHItem As Object
		Dim varRowDat As Object
		Dim varColDat As Object

		handleSETest = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
		MyStartDoc = CType(handleSETest.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
		SELCamParameters.SingleRowSelection = True
		' row data object
		Call SELCamParameters.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, varHItem, Nothing, varData, Nothing, varRowDat, Nothing, Nothing, Nothing, Nothing, Nothing, varColDat)
		' Rows 1 to 5, 8 and 9 are lengths formatted with the document's length precision; row 6
		' is the cycle time; row 7 and any other row have no case, so an edit there is neither
		' stored nor rewritten.
		Select Case CStr(CInt(varRowDat))
			Case CStr(1)
				Cam.PitchRadius = MyStartDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(1, Cam.PitchRadius, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, varRowDat)
			Case CStr(2)
				Cam.CamWidth = MyStartDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(1, Cam.CamWidth, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, varRowDat)
			Case CStr(3)
				Cam.FollowerRadius = MyStartDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(1, Cam.FollowerRadius, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, varRowDat)
			Case CStr(4)
				Cam.RollerWidth = MyStartDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(1, Cam.RollerWidth, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, varRowDat)
			Case CStr(5)
				Cam.Eccentricity = MyStartDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(1, Cam.Eccentricity, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, varRowDat)
			Case CStr(6)
				Cam.cycleTime = MyStartDoc.UnitsOfMeasure.ParseUnit(4, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(4, Cam.cycleTime, System.Reflection.Missing.Value), 0, 0, "", 0, 0, 0, 0, varRowDat)
				' After a cycle time change the whole parameter list is rebuilt rather than only
				' this cell.
				Call buildCamParameters()
			Case CStr(8)
				Cam.ShaftDiameter = MyStartDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(1, Cam.ShaftDiameter, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, varRowDat)
			Case CStr(9)
				Cam.ShaftWidth = MyStartDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(varData))
				Call SELCamParameters.SetItem(hItem, 1, 5, 0, 0, MyStartDoc.UnitsOfMeasure.FormatUnit(1, Cam.ShaftWidth, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, varRowDat)
		End Select
		varData = Nothing
		varColDat = Nothing
		varHItem = Nothing
		varRowDat = Nothing
		handleSETest = Nothing
		MyStartDoc = Nothing
	End Sub
End Class
End Namespace
