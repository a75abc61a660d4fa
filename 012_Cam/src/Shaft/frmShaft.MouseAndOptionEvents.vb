Option Strict Off
Option Explicit On

Namespace Shaft
	Partial Friend Class frmShaft
		Inherits System.Windows.Forms.Form

		Private Sub pictCalRes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictCalRes.MouseMove

			Dim totalLength As Double
			Dim objApp As SolidEdge.Framework.Interop.Application
			Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

			Try

				'This procedure will show the slider based on the XCoordinate chosen graphically
				'or manually by the user. If chosen graphically, it will also display the new
				'value in the corresponding KEY-IN box to allow for any future adjustments.

				If DragSlider Then

					pictCalRes.Cursor = System.Windows.Forms.Cursors.SizeWE

					' GetObject with an empty path attaches to the running Solid Edge instance and
					' throws if none is running. The handler then jumps to the Catch block.
					objApp = GetObject(, "SolidEdge.Application")
					objDoc = objApp.ActiveDocument

					'Stores the total length of the shaft as defined by the user in ODRAFT mode
					totalLength = calculateShaftLength() * 1000

					'Calculates the actual XCoordinate based on the scale factor between the
					'screen dimensions and totalLength and displays the same in the textbox txtXCoordinate
					'such that the user does not have to graphically select a point at all times
					XCoordinate = System.Math.Round(GetActualXCoordinate(e.X))

					'if XCoordinate> 0 and < totalLength then prepare to draw slider
					If XCoordinate >= 0 And XCoordinate <= totalLength Then

						'display XCoordinate in text box
						txtXCoordinate.Text = objDoc.UnitsOfMeasure.FormatUnit(1, (XCoordinate / 1000))

						'draw slider at location XCoordinate
						DrawSlider((e.X))
						'redisplay drawing
						Using g As System.Drawing.Graphics = pictCalRes.CreateGraphics()
							g.DrawImage(objBitmap_GraphDrawing, 0, 0)
						End Using
					End If

				End If

			Catch exc As Exception
				' The generic message is shown only when Solid Edge alerts are enabled, so a
				' failed drag stays silent otherwise.
				If objApp IsNot Nothing AndAlso objApp.DisplayAlerts = True Then MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
			Finally
				objApp = Nothing
				objDoc = Nothing
			End Try

		End Sub

		Private Sub pictCalRes_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictCalRes.MouseUp

			Try
				' This undoes the SizeWE cursor set while dragging.
				pictCalRes.Cursor = System.Windows.Forms.Cursors.Default
				DragSlider = False
			Catch exc As Exception
				MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
				Exit Sub

			End Try

		End Sub

		Private Sub cboSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged

			Try

				' While this is True, any feature-side CheckedChanged raised by the rebuild just
				' stores the side and rebuilds. It skips the locknut count check and its messages.
				ScrollSectionFlag = True
				'Display shaft parameters based on shaft section number selected
				buildShaftParameters(Val(cboSection.Text))

				'Display the shaft feature selected
				displayFeatureImage(CShort(Val(cboSection.Text)))

				'show the current coordinate of the slider for the section selected
				StartGraphics()
				ScrollSectionFlag = False

				' This is restored by PerformInitialization when the form is opened again.
				Section_SelectedIndex = cboSection.SelectedIndex

			Catch exc As Exception
				MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
				Exit Sub

			End Try
		End Sub

		Private Sub FeatureSideChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFeatureRight.CheckedChanged, optFeatureLeft.CheckedChanged

			Try
				' CheckedChanged fires for the button being cleared as well as the one being set.
				' Only the newly checked button is acted on.
				If sender.checked Then
					'Process the selected radio button
					Select Case CInt(sender.Tag)
						Case FeatureSide.LEFT

							'Is here to BLOCK the dropdown of images until  a side is selected
							If Not ScrollSectionFlag Then
								' A locknut groove may take a side only if CountLocknutFeatures
								' accepts it. Otherwise the section is turned back into a simple
								' section.
								If mShaft.Item(Val(Me.cboSection.Text)).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove Then
									'for Locknut section
									If CountLocknutFeatures(3, False) Then
										' FeatureSide False means left and True means right.
										mShaft.Item(Val(Me.cboSection.Text)).FeatureSide = False ' Store Left
									Else
										Select Case mShaft.Item(Val(Me.cboSection.Text)).SectionType
											Case ShaftsSections.SectionTypes.shaftRingGroove
												MsgBox(Me.errRingGroove, MsgBoxStyle.Critical, ComponentTitle)
											Case ShaftsSections.SectionTypes.shaftKeyway
												MsgBox(Me.errKeyway, MsgBoxStyle.Critical, ComponentTitle)
											Case ShaftsSections.SectionTypes.shaftLocknutGroove
												' The message matches whichever side button is
												' checked at this moment.
												If optFeatureLeft.Checked Then
													MsgBox(Me.errLocknutLeft, MsgBoxStyle.Critical, ComponentTitle)
												Else
													MsgBox(Me.errLocknutRight, MsgBoxStyle.Critical, ComponentTitle)
												End If
											Case ShaftsSections.SectionTypes.shaftSimple
											Case ShaftsSections.SectionTypes.shaftcone
										End Select

										' When a side is rejected, the feature is dropped and the
										' parameters are redisplayed, so the screen matches the
										' stored section.
										mShaft.Item(Val(Me.cboSection.Text)).SectionType = ShaftsSections.SectionTypes.shaftSimple
										buildShaftParameters(Val(Me.cboSection.Text))
									End If
								Else 'for Ring/Key section
									mShaft.Item(Val(Me.cboSection.Text)).FeatureSide = False
								End If
							Else
								mShaft.Item(Val(Me.cboSection.Text)).FeatureSide = False
								buildShaftParameters(Val(Me.cboSection.Text))
							End If
						Case FeatureSide.RIGHT
							'Is here to BLOCK the dropdown of images until  a side is selected
							If Not ScrollSectionFlag Then

								'for Locknut section
								If mShaft.Item(Val(Me.cboSection.Text)).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove Then
									If CountLocknutFeatures(3, True) Then
										mShaft.Item(Val(Me.cboSection.Text)).FeatureSide = True ' Store Right
									Else
										Select Case mShaft.Item(Val(Me.cboSection.Text)).SectionType
											Case ShaftsSections.SectionTypes.shaftRingGroove
												MsgBox(Me.errRingGroove, MsgBoxStyle.Critical, ComponentTitle)
											Case ShaftsSections.SectionTypes.shaftKeyway
												MsgBox(Me.errKeyway, MsgBoxStyle.Critical, ComponentTitle)
											Case ShaftsSections.SectionTypes.shaftLocknutGroove
												If optFeatureLeft.Checked Then
													MsgBox(Me.errLocknutLeft, MsgBoxStyle.Critical, ComponentTitle)
												Else
													MsgBox(Me.errLocknutRight, MsgBoxStyle.Critical, ComponentTitle)
												End If
											Case ShaftsSections.SectionTypes.shaftSimple
											Case ShaftsSections.SectionTypes.shaftcone
										End Select

										mShaft.Item(Val(Me.cboSection.Text)).SectionType = ShaftsSections.SectionTypes.shaftSimple
										buildShaftParameters(Val(Me.cboSection.Text))

									End If

								Else 'For the ring/Key 
									mShaft.Item(Val(Me.cboSection.Text)).FeatureSide = True
								End If
							Else
								mShaft.Item(Val(Me.cboSection.Text)).FeatureSide = True
								buildShaftParameters(Val(Me.cboSection.Text))
							End If
					End Select
				End If

			Catch exc As Exception
				'DISPLAY A CUSTOMIZED ERROR MESSAGE
				MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
				Exit Sub

			End Try

		End Sub

		Private Sub GraphSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTension.CheckedChanged, optTorsion.CheckedChanged, optShear.CheckedChanged, optBend.CheckedChanged, optDeflection.CheckedChanged, optRotation.CheckedChanged, optMoment.CheckedChanged, optForce.CheckedChanged

			'Identifies the type of graph selected:

			On Error Resume Next
			' Tags are zero based, so GraphType runs from 1. With On Error Resume Next, any
			' failure in this handler is skipped without a message.
			GraphType = CShort(sender.tag + 1)

			Dim sliderValue As Double
			Dim objApp As SolidEdge.Framework.Interop.Application
			Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

			If CBool(sender.checked) Then
				optXYPlane.Enabled = True
				optXZPlane.Enabled = True
				optSum.Enabled = True

				Select Case GraphType
					' Graph types 7 and 8 have no plane choice, so the plane buttons are disabled
					' for them.
					Case 7, 8
						optXYPlane.Enabled = False
						optXZPlane.Enabled = False
						optSum.Enabled = False
				End Select

				objApp = GetObject(, "SolidEdge.Application")
				objDoc = objApp.ActiveDocument


				XCoordinate = XCoordinate / 1000 'Getting the right dollar value once format has been reset
				' The key-in box is parsed again, so a manually typed position is honoured when
				' the graph changes.
				XCoordinate = objDoc.UnitsOfMeasure.ParseUnit(1, txtXCoordinate.Text)

				' The parsed value is scaled by 1000 into the same units used by the mouse drag
				' and totalLength.
				XCoordinate = XCoordinate * 1000


				' GetSliderValue yields the position DrawSlider takes, the same kind of value
				' passed from e.X during a drag.
				sliderValue = GetSliderValue(XCoordinate)

				DrawSlider(sliderValue)

				' Drawing through CreateGraphics is not kept by the control and is lost when the
				' picture box repaints.
				Using g As System.Drawing.Graphics = pictCalRes.CreateGraphics()
					g.DrawImage(objBitmap_GraphDrawing, 0, 0)
				End Using

			End If

			objApp = Nothing
			objDoc = Nothing

		End Sub

		Private Sub PlaneChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSum.CheckedChanged, optXZPlane.CheckedChanged, optXYPlane.CheckedChanged

			'Identifies the type of plane selected

			On Error Resume Next

			' Tags are zero based, so PlaneSelected is 1, 2 or 3.
			PlaneSelected = CShort(sender.tag + 1)

			Dim sliderValue As Double
			Dim objApp As SolidEdge.Framework.Interop.Application
			Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

			'Unlikely Select case statement is coded to execute twice because the checkchanged of the
			'2nd option executes even if user pressed the 1st option. This is because the checked status
			'of the first option changes from checked to unchecked
			If CBool(sender.checked) Then

				Select Case PlaneSelected
					Case 1
						' Plane 1 shows XYZArray(0) and (1), plane 2 shows them swapped, and plane
						' 3 shows only XYZArray(2). XYZArray must hold at least three entries.
						lblYY.Text = (XYZArray(0))
						lblZZ.Text = (XYZArray(1))
					Case 2
						lblYY.Text = XYZArray(1)
						lblZZ.Text = (XYZArray(0))
					Case 3
						lblYY.Text = (XYZArray(2))
						lblZZ.Text = vbNullString
				End Select


				objApp = GetObject(, "SolidEdge.Application")
				objDoc = objApp.ActiveDocument

				XCoordinate = XCoordinate / 1000 'Getting the right dollar value once format has been reset
				XCoordinate = objDoc.UnitsOfMeasure.ParseUnit(1, txtXCoordinate.Text)

				XCoordinate = XCoordinate * 1000

				sliderValue = GetSliderValue(XCoordinate)

				DrawSlider(sliderValue)

				Using g As System.Drawing.Graphics = pictCalRes.CreateGraphics()
					g.DrawImage(objBitmap_GraphDrawing, 0, 0)
				End Using

			End If

			objApp = Nothing
			objDoc = Nothing

		End Sub

		Private Sub PerformInitialization()

			Try
				Dim cnt As Short

				' Initialize variables
				initialiseArrays()
				' Clear the section combo
				cboSection.Items.Clear()
				'load all sections - both left and right side
				For cnt = 1 To mShaft.Count
					' Items are "1" to mShaft.Count, so Val(cboSection.Text) is the section number
					' and SelectedIndex is one less.
					cboSection.Items.Add(CStr(cnt))
				Next cnt

				' Setting SelectedIndex raises cboSection_SelectedIndexChanged when the index
				' changes.
				cboSection.SelectedIndex = Section_SelectedIndex
				activeSupport = 2

				activeLoad = 1

				buildShaftParameters(Val(cboSection.Text)) 'Section number selected in the combo
				buildSupports(activeSupport)
				buildLoads(activeLoad) 'Put loads into LOADS class

				' The startup calculation runs only when FormActivatedForFirstTime is False.
				If Not FormActivatedForFirstTime Then
					Calculations(True)
				End If

				'Select the very first tab i.e., Configuration
				TabControl1.SelectedTab = TabPage1
				btnCalculate.Select()

			Catch exc As Exception
				MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
			End Try
		End Sub

		Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

			'This procedure is executed EVERY time the user selects a new tab or when the
			'Tabcontrol property is changed THROUGH SOMETHING OTHER THAN VISUAL BASIC CODE
			'The TabControl selected is stored in the property SelectedIndex. Since indexes
			'of collections in VB start from 0 this will be the index of the first tab (ie. 
			'Configuration)

			'PRE-CONDITIONAL ACTIONS IN TAB CONTROL OTHER THAN CALCULATIONS ALREADY 
			'TAKE PLACE THROUGH THE CONTROLS ON THAT TABCONTROL EG. ADD/DELETE LOADS ETC...
			'AND ALL OF THOSE ARE UPDATED IMMEDIATELY. THEREFORE, THE CLASSES AND 
			'THEIR COLLECTIONS OF PROPERTIES ARE ALREADY UPDATED IN REALTIME.

			'PURPOSE OF THE BUTTON CALCULATE is that in the Supports tabl o the user can add
			'multiple supports(bearings) as "ERRORS" and "USER CASES". So that those "ERROR" 
			'and "USER CASES" may be analysed together with the actual "RULES" it is necessary
			'that a SINGLE OVERALL calculation engine process process those cases SIMULTANEOUSLY.
			'This means that all “RULES, ERROR and USER CASES” as well as "LOADS" that are part of
			'the active shaft are read simultaneously in one go and the results obtained are displayed
			'in the "RESULTS" tabl of the TABCONTROL. Therefore it is necessary only to perform
			'this calculation when we are switching to the "RESULTS" tab from any other tab (in this 
			'case only "SUPPORTS").  Therefore, the ONLY place where the calculations are invoked 
			'directed through this click event which gets fired each time the tab control is selected 
			'with another tab.

			Try
				'Change cursor to hourglass
				Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
				'Inavariably each time the form is invoked when invoking the form the "Configuration" Tab
				'must be selected (i.e. the first tab is selected and its index value is always ZERO).
				'In VB.NET when the first tab is selected the control automatically fires the click event
				'of the tabcontrol with "Selectedindex" attaining the VALUE ONE (INCREMENTED TO 1).  This
				'is really not necessary in our case since we always have to run the calculation at startup
				'anyway.  Therefore we need to ensure that the action of the very FIRST click on the 
				'tabcontrol is ALWAYS by-passed - our initial load sub routine does the first calculation
				'just before displaying the form.
				If loadStatus = 0 Then
					' Nothing
				Else

					' Tabs are matched by name, so their order in the control does not matter.
					Select Case TabControl1.SelectedTab.Name
						Case TabPage1.Name
							'no need to perform any calculations
						Case TabPage2.Name
							'we have now entered the results area. So we need to perform
							'calculations, maybe for the first time (as in this case) or if the
							'user makes some changes and then comes to this screen agian.
							Calculations(True)
					End Select

				End If

				'Change cursor back to default
				Me.Cursor = System.Windows.Forms.Cursors.Default
			Catch exc As Exception
				Me.Cursor = System.Windows.Forms.Cursors.Default
				MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)

			End Try


		End Sub

	End Class
End Namespace
