' Handles cell edits in the second list control, the fail-reason display, help by tab and the
' options dialog for the spur gear form. An edit in SEList2 is dispatched on the item type stored
' in the edited cell. Plain numbers are parsed through regionalObj and values with units through
' the active Solid Edge document's UnitsOfMeasure. Each parsed value is stored on SpurGear, and
' its normalized text is written back into the cell. Fail-reason numbers arrive as a
' "##"-delimited string, are reduced to unique entries and mapped to text for the dialog and the
' report. The options handler copies SpurGear.Guide into a dialog, copies it back on OK and then
' rebuilds every list.
Option Strict Off
Option Explicit On

Imports SEERCommon
Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' hItem is the edited row and hColumn the edited column. Column 1 holds the values ending in P
	''' and column 2 those ending in G. On Error Resume Next lets any failed parse or COM call skip
	''' to the next statement, so the cell rewrite still runs.
	''' </summary>
	Private Sub CollectSEList2(ByVal hItem As Object, ByVal hColumn As Object)
		On Error Resume Next

		Dim hitem1 As Object
		Dim Flags1 As Object
		Dim item_Text As Object
		Dim item_type As Object
		' Attaches to the already running Solid Edge instance; its active document supplies the
		' unit parsing and formatting used by the length, power and speed rows.
		Dim app As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        doc = app.ActiveDocument


		SEList2.SingleRowSelection = True

        ' Column 0 is never editable here; only columns 1 and 2 carry values.
        If CInt(hColumn) = 0 Then
			Exit Sub
		End If

		' The cell-item-type mask asks for the cell's text and its item type; the other outputs
		' are not used.
		SEList2.GetItem(hItem, hColumn, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, hitem1, Nothing, item_Text, Nothing, item_type, Nothing, (Nothing), (Nothing), (Nothing), (Nothing), Flags1)

		' The item type identifies which quantity the row holds, so the case is chosen per row,
		' not by its position in the list.
		Select Case Convert.ToInt32(Convert.ToString(item_type))

			' The edited column is not checked, so the teeth count is always read into P and both
			' cells are rewritten.
			Case 1
                SpurGear.NumberOfTeethP = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.NumberOfTeethP), CStr(item_Text)))
				SEList2.SetItem(hItem, 1, 5, 0, 0, CStr(SpurGear.NumberOfTeethP), 0, 0, "", 0, 0, 0, 0, item_type)
                ' G follows from P: for example, with P = 20 and a desired ratio of 2.5, G becomes
                ' 50 and is shown in column 2.
                SpurGear.NumberOfTeethG = regionalObj.FormatNumber((SpurGear.NumberOfTeethP * SpurGear.DesiredGearRatio))
				SEList2.SetItem(hItem, 2, 5, 0, 0, CStr(regionalObj.FormatNumber(CDbl(SpurGear.NumberOfTeethG))), 0, 0, "", 0, 0, 0, 0, item_type)

			' Face width is parsed and formatted with unit type 1 at the length precision, so the
			' cell shows the value in document units.
			Case 2
                If CInt(hColumn) = 1 Then
                    SpurGear.FaceWidthP = doc.UnitsOfMeasure.ParseUnit(1, (item_Text))
                    SEList2.SetItem(hItem, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(1, SpurGear.FaceWidthP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, item_type)
                End If
                If CInt(hColumn) = 2 Then
                    SpurGear.FaceWidthG = doc.UnitsOfMeasure.ParseUnit(1, (item_Text))
                    SEList2.SetItem(hItem, 2, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(1, SpurGear.FaceWidthG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, item_type)
                End If

            ' A pinion edit rewrites both cells so they share the same formatting; only G's edit
            ' goes on to rebuild the first list.
            Case 3
                If CInt(hColumn) = 1 Then
                    ' When the minus input is rejected, the stored value stays unchanged and the
                    ' SetItem below writes it back, which reverts the typed text.
                    If (regionalObj.Reject_LocalisedMinusInput((item_Text)) = False) Then
                        SpurGear.UnitCorrectionP = regionalObj.FormatNumber(regionalObj.Convert_MinusToLocalisedNegativeNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.UnitCorrectionP), CStr(item_Text))))
                    End If

                    ' The localized negative sign is turned back into a plain minus for display,
                    ' the reverse of the conversion used when the value is stored.
                    SEList2.SetItem(hItem, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus((regionalObj.FormatNumber(SpurGear.UnitCorrectionP))), 0, 0, "", 0, 0, 0, 0, item_type)
                    SEList2.SetItem(hItem, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus((regionalObj.FormatNumber(SpurGear.UnitCorrectionG))), 0, 0, "", 0, 0, 0, 0, item_type)

                End If

                If CInt(hColumn) = 2 Then
                    If (regionalObj.Reject_LocalisedMinusInput((item_Text)) = False) Then

                        SpurGear.UnitCorrectionG = regionalObj.FormatNumber(regionalObj.Convert_MinusToLocalisedNegativeNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.UnitCorrectionG), CStr(item_Text))))
                    End If

                    SEList2.SetItem(hItem, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus((regionalObj.FormatNumber(SpurGear.UnitCorrectionG))), 0, 0, "", 0, 0, 0, 0, item_type)

                    ' The first list is rebuilt here, after G's unit correction changes.
                    Call buildSElist1()

                End If


            ' Power uses unit type 48 and, unlike the length rows, is formatted without a
            ' precision argument.
            Case 4
                SpurGear.PowerP = doc.UnitsOfMeasure.ParseUnit(48, (item_Text))
                Dim Value = doc.UnitsOfMeasure.FormatUnit(48, (SpurGear.PowerP))
                SEList2.SetItem(hItem, 1, 5, 0, 0, Value, 0, 0, "", 0, 0, 0, 0, item_type)

            Case 5
                SpurGear.SpeedP = Convert.ToDouble(doc.UnitsOfMeasure.ParseUnit(12, Convert.ToString(item_Text)))
                SEList2.SetItem(hItem, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(12, SpurGear.SpeedP), 0, 0, "", 0, 0, 0, 0, item_type)

            ' Torque is validated together with SEList2_row6_unit, and that unit text is appended
            ' after the number in the cell.
            Case 6
                SpurGear.TorqueP = CDbl(CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.TorqueP), CStr(item_Text), (SEList2_row6_unit)))))
                SEList2.SetItem(hItem, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(CDbl(SpurGear.TorqueP))) & " " & SEList2_row6_unit, 0, 0, "", 0, 0, 0, 0, item_type)

            Case 7
                SpurGear.EffeciencyP = CDbl(CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.EffeciencyP), CStr(item_Text)))))
                SEList2.SetItem(hItem, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(CDbl(SpurGear.EffeciencyP))), 0, 0, "", 0, 0, 0, 0, item_type)

            ' Rows 8 and 9 read only the edited column's value and rewrite only that cell, passing
            ' the previous value to Get_ValidLocalValue with the new text.
            Case 8
                If CInt(hColumn) = 1 Then
                    SpurGear.AdvancedSizeFactorContactP = CDbl(CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.AdvancedSizeFactorContactP), CStr(item_Text)))))
                    SEList2.SetItem(hItem, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorContactP)), 0, 0, "", 0, 0, 0, 0, item_type)
                End If
                If CInt(hColumn) = 2 Then
                    SpurGear.AdvancedSizeFactorContactG = CDbl(CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.AdvancedSizeFactorContactG), CStr(item_Text)))))
                    SEList2.SetItem(hItem, 2, 5, 0, 0, CStr(regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorContactG)), 0, 0, "", 0, 0, 0, 0, item_type)
                End If

            Case 9
                If CInt(hColumn) = 1 Then
                    SpurGear.AdvancedSizeFactorBendingP = CDbl(CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.AdvancedSizeFactorBendingP), CStr(item_Text)))))
                    SEList2.SetItem(hItem, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorBendingP)), 0, 0, "", 0, 0, 0, 0, item_type)
                End If
                If CInt(hColumn) = 2 Then
                    SpurGear.AdvancedSizeFactorBendingG = CDbl(CStr(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(SpurGear.AdvancedSizeFactorBendingG), CStr(item_Text)))))
                    SEList2.SetItem(hItem, 2, 5, 0, 0, CStr(regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorBendingG)), 0, 0, "", 0, 0, 0, 0, item_type)
                End If
            Case 10
                ' Mounting hole diameters are length values, parsed and shown like face width.
                If CInt(hColumn) = 1 Then
                    SpurGear.MountingHoleDiameterP = CDbl(doc.UnitsOfMeasure.ParseUnit(1, CStr(item_Text)))
                    SEList2.SetItem(hItem, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(1, SpurGear.MountingHoleDiameterP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, item_type)
                End If

                If CInt(hColumn) = 2 Then
                    SpurGear.MountingHoleDiameterG = CDbl(doc.UnitsOfMeasure.ParseUnit(1, CStr(item_Text)))
                    ' The G value is stored in either case, but it is shown only for an external
                    ' gear.
                    If SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.ExternalGear Then
                        SEList2.SetItem(hItem, 2, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(1, SpurGear.MountingHoleDiameterG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, item_type)
                    Else
                        ' For any other gear type the cell is written with different format
                        ' arguments and empty text, so no diameter appears.
                        SEList2.SetItem(hItem, 2, 13, 8, 0, "", 0, 0, "", 0, 0, 0, 0, item_type)
                    End If

                End If

		End Select

        ' Repaints the form after the cell update; the locals are then released so the COM
        ' references are not held.
        Refresh()

		app = Nothing
		doc = Nothing
        item_Text = Nothing
        Flags1 = Nothing
        hitem1 = Nothing
        item_type = Nothing

    End Sub

    ''' <summary>
    ''' Errors are suppressed throughout. With ShowForm False the dialog is skipped, but
    ''' FailReasonStringsForReport is still filled.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)
        On Error Resume Next

        Dim FailureReasonNumbersArray() As String
        Dim SortedNumbersOfFailureArray() As String
        Dim FailureReasonStrings() As String
        Dim delimStr As String
        Dim failureList As SEERDisplayForms
        Dim i As Integer


        failureList = New SEERDisplayForms("DTSEERV19")

        delimStr = "##"

        ' A leading "##" would make Split return an empty first element, so it is stripped:
        ' "##3##5##3" becomes "3##5##3".
        If FailureReasonNumbers.Length > 2 Then
            If String.Compare(FailureReasonNumbers.Substring(0, 2), delimStr) = 0 Then
                FailureReasonNumbers = FailureReasonNumbers.Substring(2)
            End If
        Else
            ' A string of two characters or fewer that is not numeric, including an empty string,
            ' is replaced with "0", so index 0 of ArrayFailReasons is used.
            If IsNumeric(FailureReasonNumbers) = False Then
                FailureReasonNumbers = CStr(0)
            End If
        End If

        ' Split always yields at least one element here, which SortFailureStringsnumber needs
        ' because it reads SourceArray(0) unconditionally.
        FailureReasonNumbersArray = Split(FailureReasonNumbers, delimStr)
        SortFailureStringsnumber(FailureReasonNumbersArray, SortedNumbersOfFailureArray)

        ' Each unique number string indexes ArrayFailReasons through implicit conversion under
        ' Option Strict Off; "3##5##3" gives the texts at 3 and 5.
        ReDim FailureReasonStrings(UBound(SortedNumbersOfFailureArray))
        For i = 0 To UBound(SortedNumbersOfFailureArray)
            FailureReasonStrings(i) = ArrayFailReasons(SortedNumbersOfFailureArray(i))
        Next

        If ShowForm = True Then
            failureList.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, FailureReasonStrings, ButtonClose)
        End If

        failureList = Nothing

        ' The report array is resized to match and copied in full.
        ReDim FailReasonStringsForReport(UBound(FailureReasonStrings))
        Array.Copy(FailureReasonStrings, FailReasonStringsForReport, FailureReasonStrings.Length)

        Me.TabControl1.SelectTab(0)

    End Sub

	'Copies each value of the source array once, leaving out repeated values.
	Private Sub SortFailureStringsnumber(ByVal SourceArray() As String, ByRef sortedArray() As String)


		Dim item As Integer
		Dim arrSrc As Integer
		Dim arrDest As Short

		' Requires at least one element. Values are kept in the order they are first seen, without
		' sorting: "3","5","3","7" yields "3","5","7".
		ReDim sortedArray(UBound(SourceArray))

		sortedArray(0) = SourceArray(0)

		arrDest = 1

		For arrSrc = 1 To UBound(SourceArray)

			' Each candidate is compared with every slot, including slots not yet filled.
			For item = 0 To UBound(sortedArray)
				If SourceArray(arrSrc) = sortedArray(item) Then
					Exit For
				End If
			Next 

			' A VB For loop that ends without Exit For leaves its counter one past the upper
			' bound, which marks a value not yet present.
			If item = UBound(sortedArray) + 1 Then
				sortedArray(arrDest) = SourceArray(arrSrc)
				arrDest = arrDest + 1
			End If

		Next 

		' Trims the unused slots; arrDest always counts at least the first element.
		ReDim Preserve sortedArray(arrDest - 1)

	End Sub

    ''' <summary>
    ''' Shows the fail reasons, then returns to the first tab and puts focus on the calculate
    ''' button.
    ''' </summary>
    Private Sub btnDisplayFailuerForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayFailuerForm.Click
        OpenDisplayFailReasonsForm(True)
        Me.TabControl1.SelectTab(0)
        Me.btnCalculate.Focus()

    End Sub

    Private Sub frmSpurGear_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try

            ' The help page follows the selected tab; a tab index other than 0 to 2 shows no help.
            Select Case Me.TabControl1.SelectedIndex
                Case 0
                    Call ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")
                Case 1
                    Call ShowHtmlHelp("SEER_Help.chm", "sgear_calculate.htm")
                Case 2
                    Call ShowHtmlHelp("SEER_Help.chm", "sgear_calculate1.htm")
            End Select
        Catch ex As Exception
            ' Any failure opening help shows the errCheckInput message instead of propagating.
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the current guide settings into a new options dialog and copies them back only when
    ''' the user confirms with OK.
    ''' </summary>
    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        Dim tmpOptionsFrm As New frmSpurGearGuide
        Try

            If Me.SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.ExternalGear Then
                tmpOptionsFrm.optionTypeGear_0.Checked = True
            Else
                tmpOptionsFrm.optionTypeGear_1.Checked = True
            End If
            ' In edit mode the gear type cannot be changed.
            If EditFlag = True Then
                tmpOptionsFrm.frameTypeGear.Enabled = False
            Else
                tmpOptionsFrm.frameTypeGear.Enabled = True
            End If
            If Me.SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.TeethAndModule Then
                tmpOptionsFrm.optionGeometryParam_0.Checked = True
            ElseIf Me.SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.Teeth Then
                tmpOptionsFrm.optionGeometryParam_1.Checked = True
            ElseIf Me.SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.CenterDistance Then
                tmpOptionsFrm.optionGeometryParam_2.Checked = True
            End If

            If Me.SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Simple Then
                tmpOptionsFrm.optionStrengthCal_0.Checked = True
            Else
                tmpOptionsFrm.optionStrengthCal_1.Checked = True
            End If
            If Me.SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindTorque Then
                tmpOptionsFrm.optionLoadCal_0.Checked = True
            ElseIf Me.SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindPower Then
                tmpOptionsFrm.optionLoadCal_1.Checked = True
            Else
                tmpOptionsFrm.optionLoadCal_2.Checked = True
            End If


            If Me.SpurGear.Guide.StrengthCalculation2 = SEERSpurGuide.SpurStrengthCalculation2.StrengthCheck Then
                tmpOptionsFrm.optionStrengthCal2_0.Checked = True
            Else
                tmpOptionsFrm.optionStrengthCal2_1.Checked = True
            End If

            If Me.SpurGear.Guide.FaceWidthValues = SEERSpurGuide.SpurFaceWidthValues.UserValues Then
                tmpOptionsFrm.optionFacewidthValues_0.Checked = True
            Else
                tmpOptionsFrm.optionFacewidthValues_1.Checked = True
            End If

            If Me.SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.Yes Then
                tmpOptionsFrm.chkAssemblyRelation.Checked = True
            ElseIf Me.SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.No Then
                tmpOptionsFrm.chkAssemblyRelation.Checked = False
            End If

            If Me.SpurGear.Guide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.Yes Then
                tmpOptionsFrm.chkAdvancedCalculations.Checked = True
            ElseIf Me.SpurGear.Guide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.No Then
                tmpOptionsFrm.chkAdvancedCalculations.Checked = False
            End If

            ' The assembly checkbox is disabled in edit mode, or when the relation is Locked; in
            ' that case it is also unchecked.
            If EditFlag = True Then
                tmpOptionsFrm.chkAssemblyRelation.Enabled = False
            Else
                If Me.SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.Locked Then
                    tmpOptionsFrm.chkAssemblyRelation.Checked = False
                    tmpOptionsFrm.chkAssemblyRelation.Enabled = False
                End If
            End If

            ' Confirming disables btnCreate and, when Advanced strength calculation is chosen,
            ' enables btnAdvanced.
            If tmpOptionsFrm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.btnCreate.Enabled = False
                If tmpOptionsFrm.optionTypeGear_0.Checked = True Then
                    Me.SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.ExternalGear
                Else
                    Me.SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.InternalGear
                End If
                If tmpOptionsFrm.optionGeometryParam_0.Checked = True Then
                    Me.SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.TeethAndModule
                ElseIf tmpOptionsFrm.optionGeometryParam_1.Checked = True Then
                    Me.SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.Teeth
                ElseIf tmpOptionsFrm.optionGeometryParam_2.Checked = True Then
                    Me.SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.CenterDistance
                End If

                If tmpOptionsFrm.optionStrengthCal_0.Checked = True Then
                    Me.SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Simple
                    Me.btnAdvanced.Enabled = False
                Else
                    Me.SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Advanced
                    Me.btnAdvanced.Enabled = True
                End If
                If tmpOptionsFrm.optionLoadCal_0.Checked = True Then
                    Me.SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindTorque
                ElseIf tmpOptionsFrm.optionLoadCal_1.Checked = True Then
                    Me.SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindPower
                Else
                    Me.SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindSpeed
                End If
                If tmpOptionsFrm.optionStrengthCal2_0.Checked = True Then
                    Me.SpurGear.Guide.StrengthCalculation2 = SEERSpurGuide.SpurStrengthCalculation2.StrengthCheck
                Else
                    Me.SpurGear.Guide.StrengthCalculation2 = SEERSpurGuide.SpurStrengthCalculation2.MaterialValues
                End If

                If tmpOptionsFrm.optionFacewidthValues_0.Checked = True Then
                    Me.SpurGear.Guide.FaceWidthValues = SEERSpurGuide.SpurFaceWidthValues.UserValues
                Else
                    Me.SpurGear.Guide.FaceWidthValues = SEERSpurGuide.SpurFaceWidthValues.Designed
                End If

                ' Only an enabled checkbox updates the relation, so in edit mode the stored value
                ' is kept unchanged.
                If tmpOptionsFrm.chkAssemblyRelation.Checked = True And tmpOptionsFrm.chkAssemblyRelation.Enabled = True Then
                    Me.SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.Yes
                ElseIf tmpOptionsFrm.chkAssemblyRelation.Checked = False And tmpOptionsFrm.chkAssemblyRelation.Enabled = True Then
                    Me.SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.No
                End If

                If tmpOptionsFrm.chkAdvancedCalculations.Checked = True Then
                    Me.SpurGear.Guide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.Yes
                ElseIf tmpOptionsFrm.chkAdvancedCalculations.Checked = False Then
                    Me.SpurGear.Guide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.No
                End If


                ' This must follow the checkbox copy above, which skips a disabled box. A disabled
                ' box outside edit mode was Locked on entry, so Locked is put back.
                If tmpOptionsFrm.chkAssemblyRelation.Enabled = False And EditFlag = False Then
                    Me.SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.Locked
                End If

                ' LetAddRowValues runs first, and then every list and result section is rebuilt
                ' from the updated guide.
                Call LetAddRowValues()
                Call buildSElist1()
                Call buildSElist2()
                Call buildSEBasicDimensions()
                Call buildSEForces()
                Call buildSELGeneralResults()
                Call buildSEStrengthCheck()

                tmpOptionsFrm.Dispose()
                tmpOptionsFrm = Nothing
            End If
        Catch ex As Exception

        Finally
            ' On Cancel or an exception, the dialog is still disposed here; after OK it was
            ' already disposed and set to Nothing, so this is skipped.
            If tmpOptionsFrm IsNot Nothing Then tmpOptionsFrm.Dispose()
        End Try
    End Sub

End Class
End Namespace
