' Shows computed extension spring results in the SELStrengths grid and writes edits from the
' SELInputDimensions grid back into the ExtensionSpring values. Both methods attach to a running
' Solid Edge instance through GetObject and use its active document's UnitsOfMeasure to format
' values for display or parse typed text. buildSELStrengths rebuilds its grid from nothing on
' every call. CollectSELInputDimensions handles one edited cell and uses the item ID stored on
' that cell to pick which spring value to update.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports CancelEventArgs = System.ComponentModel.CancelEventArgs
Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Every row stores its row number (1 to 11) as the last SetItem argument, which becomes the
	''' item ID on that row. The Wahl factor and spring constant are formatted as plain regional
	''' numbers, with the localised negative sign converted to a minus. The other rows go through
	''' the document's FormatUnit with fixed unit codes, and the length rows are rounded to
	''' UOM.LengthPrecision.
	''' </summary>
	Private Sub buildSELStrengths()
		Dim i As Integer
		Dim TmpVariant As Object
		Dim hTextItem As Object
		Dim SolidEdgeFrameworkSupport As SolidEdge.Framework.Interop.Application
		Dim r_active_document As SolidEdge.Framework.Interop.SolidEdgeDocument
		
		Try
			SolidEdgeFrameworkSupport = GetObject(, "SolidEdge.Application")
			r_active_document = SolidEdgeFrameworkSupport.ActiveDocument
			
			' Columns and items are cleared before anything is inserted, so calling this again
			' replaces the rows instead of appending a second set.
			SELStrengths.DeleteAllColumns()
			'   Insert Column
			
			i = 8
			SELStrengths.InsertColumn(0, SELStrengths_header1, 8198, SELStrengthsHeader1width, 0, 0, 0, i, TmpVariant)
			
			i = 8
			SELStrengths.InsertColumn(1, SELStrengths_header2, 8198, SELStrengthsHeader2width, 0, 0, 0, i, TmpVariant)
			
			SELStrengths.DeleteAllItems()
			SELStrengths.SingleRowSelection = True
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(ExtensionSpring.WahlCorrectionFactor)), 0, 0, "", 0, 0, 0, 0, 1)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(ExtensionSpring.SpringConstant)), 0, 0, "", 0, 0, 0, 0, 2)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthOfCoiledPart, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.PreloadedDeflection, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.TotalDeflection, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.AllowableTorsionalStress), 0, 0, "", 0, 0, 0, 0, 6)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.PreloadStress), 0, 0, "", 0, 0, 0, 0, 7)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.FullLoadStress), 0, 0, "", 0, 0, 0, 0, 8)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.InitialTension), 0, 0, "", 0, 0, 0, 0, 9)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.FreeStateStress), 0, 0, "", 0, 0, 0, 0, 10)
			
			hTextItem = SELStrengths.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_LAST, 1, SELStrengths_row11, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			SELStrengths.SetItem(hTextItem, 1, 5, 0, 0, r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.TheoreticThreadPitch, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 11)
			
			Exit Sub
			
		Catch ex As Exception
			
			' If GetObject failed, SolidEdgeFrameworkSupport is still Nothing, and OrElse stops
			' DisplayAlerts from being read on it. In that case the message is always allowed.
			If (SolidEdgeFrameworkSupport Is Nothing OrElse SolidEdgeFrameworkSupport.DisplayAlerts) Then
				' The flag is set after the first message, so later failures while it stays True
				' show no further box.
				If Not InfinityResultPresent Then
					MsgBox(modIOVariables.errGeneric, MsgBoxStyle.Information, Me.Text)
					InfinityResultPresent = True
				End If
			End If
			
		Finally
			' Finally also runs after the Exit Sub on the success path, so column fitting,
			' single-row selection and the dirty-cell font apply whether or not the rows were
			' filled. The COM references are dropped in every case as well.
			SELStrengths.BestFitAllColumns()
			SELStrengths.SingleRowSelection = True
			SELStrengths.SetDirtyCellFontType(1)
			SolidEdgeFrameworkSupport = Nothing
			r_active_document = Nothing
			hTextItem = Nothing
			TmpVariant = Nothing
		End Try
		
	End Sub
	
	''' <summary>
	''' Reads the edited cell's text, parses it into the matching ExtensionSpring value, and writes
	''' the reformatted text back so the cell shows the normalised form.
	''' </summary>
	Private Sub CollectSELInputDimensions(ByVal hItem As Object, ByVal hColumn As Object)
		' Any failure here moves on to the next statement, including a missing Solid Edge instance
		' or text that cannot be parsed. When a ParseUnit call fails, its assignment is skipped
		' and the value keeps its previous content, so the cell is rewritten with that earlier
		' value.
		On Error Resume Next
		Dim i As Short
		Dim judge As Short
		'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0CA2DA63-979A-4150-A02A-063A02D88DE8"'
		Dim TextVariant() As Object
		Dim hTextItem As Object
		Dim num As Integer
		Dim psrw As Object
		Dim psrb As Object
		Dim lsv As Object
		Dim tmp As Object
		Dim TextIDSave As Object
		Dim ColIDSave As Object
		Dim psrwx As Object
		Dim col_loc As Object
		Dim SolidEdgeFrameworkSupport As SolidEdge.Framework.Interop.Application
		Dim r_active_document As SolidEdge.Framework.Interop.SolidEdgeDocument
		
		SolidEdgeFrameworkSupport = GetObject(, "SolidEdge.Application")
		r_active_document = SolidEdgeFrameworkSupport.ActiveDocument
		SELGeneralParameters.SingleRowSelection = True
		
		' GetItem fills TextIDSave with the cell text and ColIDSave with the item ID that
		' buildSELStrengths-style SetItem calls store. It also fills col_loc with the selected
		' index, which Case 1 uses to index TextIDSave as a list.
		SELInputDimensions.GetItem(hItem, 1, SELVColFmtMask.SELVColFmtCellItemType, tmp, psrw, TextIDSave, psrb, ColIDSave, psrwx, lsv, Nothing, Nothing, Nothing, col_loc)
		
		' ColIDSave comes back as an Object, so it is turned into a string and then an integer
		' before the Select.
		Select Case Convert.ToInt32(Convert.ToString(ColIDSave))
			Case 1
				' The wire diameter cell is a drop-down list, so the chosen entry is read from
				' TextIDSave at col_loc.
				ExtensionSpring.WireDia = r_active_document.UnitsOfMeasure.ParseUnit(1, CStr(TextIDSave(col_loc)))
				' When WireDiaComboFlag is 1, the list is rebuilt from ArrayWireDia and searched
				' for an exact Double match with the parsed diameter. If a match is found, num
				' holds that entry's index.
				If WireDiaComboFlag = 1 Then
					ReDim TextVariant(ArrayWireDiaSize)
					For i = 0 To ArrayWireDiaSize
						TextVariant(i) = r_active_document.UnitsOfMeasure.FormatUnit(1, ArrayWireDia(i), ExtensionSpring.UOM.LengthPrecision)
						If ExtensionSpring.WireDia = ArrayWireDia(i) Then
							num = i
							judge = 1
						End If
					Next 
					' With no match, the list is cut to col_loc + 1 entries and
					' ArrayWireDia(col_loc) is overwritten with the new diameter. For example,
					' with ArrayWireDiaSize = 5 and col_loc = 2, the list shows entries 0 and 1
					' plus the new value. Entries 3 to 5 stay in ArrayWireDia but are no longer
					' listed.
					If judge = 0 Then
						ReDim TextVariant(col_loc)
						ArrayWireDia(col_loc) = ExtensionSpring.WireDia
						For i = 0 To col_loc
							TextVariant(i) = r_active_document.UnitsOfMeasure.FormatUnit(1, ArrayWireDia(i), ExtensionSpring.UOM.LengthPrecision)
						Next 
						num = col_loc
					End If
				Else
					' Without the flag, the full stored list is shown and the selection stays at
					' col_loc.
					ReDim TextVariant(ArrayWireDiaSize)
					For i = 0 To ArrayWireDiaSize
						TextVariant(i) = r_active_document.UnitsOfMeasure.FormatUnit(1, ArrayWireDia(i), ExtensionSpring.UOM.LengthPrecision)
					Next 
					num = col_loc
				End If
				' The only difference between the two SetItem calls is the 2 or 3 passed before
				' the selected index, chosen by WireDiaComboFlag.
				If WireDiaComboFlag = 0 Then
					SELInputDimensions.SetItem(hItem, 1, 6149, 0, 0, TextVariant, 0, 0, "", 0, 0, 2, num, ColIDSave)
				Else
					SELInputDimensions.SetItem(hItem, 1, 6149, 0, 0, TextVariant, 0, 0, "", 0, 0, 3, num, ColIDSave)
				End If
			Case 2
				' Parsing and then formatting again at LengthPrecision makes the cell show the
				' document's unit style and rounding, whatever form was typed.
				ExtensionSpring.Freelength = r_active_document.UnitsOfMeasure.ParseUnit(1, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.Freelength, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 3
				' Get_ValidLocalValue receives the current SpringIndex along with the typed text.
				' The result is shown again through regional FormatNumber rather than a unit
				' format.
				ExtensionSpring.SpringIndex = modIOVariables.regionalObj.Get_ValidLocalValue(ExtensionSpring.SpringIndex, Convert.ToString(TextIDSave))
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, modIOVariables.regionalObj.FormatNumber(ExtensionSpring.SpringIndex), 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 4
				ExtensionSpring.OutsideDiameter = r_active_document.UnitsOfMeasure.ParseUnit(1, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.OutsideDiameter, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 5
				ExtensionSpring.MeanDiameter = r_active_document.UnitsOfMeasure.ParseUnit(1, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MeanDiameter, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 6
				ExtensionSpring.InsideDiameter = r_active_document.UnitsOfMeasure.ParseUnit(1, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.InsideDiameter, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 7
				ExtensionSpring.LengthAtAppliedLoad = r_active_document.UnitsOfMeasure.ParseUnit(1, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtAppliedLoad, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 8
				ExtensionSpring.LengthAtPreload = r_active_document.UnitsOfMeasure.ParseUnit(1, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtPreload, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 9
				ExtensionSpring.WorkingDeflection = r_active_document.UnitsOfMeasure.ParseUnit(1, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WorkingDeflection, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 10
				' Forces are parsed and formatted with unit code 26, but rounding still uses
				' UOM.LengthPrecision.
				ExtensionSpring.MinimumForce = r_active_document.UnitsOfMeasure.ParseUnit(26, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MinimumForce, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 11
				ExtensionSpring.MaximumForce = r_active_document.UnitsOfMeasure.ParseUnit(26, Convert.ToString(TextIDSave))
				hTextItem = r_active_document.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MaximumForce, ExtensionSpring.UOM.LengthPrecision)
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, hTextItem, 0, 0, "", 0, 0, 0, 0, ColIDSave)
			Case 12
				' TotalCoils follows the same regional path as SpringIndex in Case 3.
				ExtensionSpring.TotalCoils = modIOVariables.regionalObj.Get_ValidLocalValue(ExtensionSpring.TotalCoils, Convert.ToString(TextIDSave))
				SELInputDimensions.SetItem(hItem, 1, 5, 0, 0, modIOVariables.regionalObj.FormatNumber(ExtensionSpring.TotalCoils), 0, 0, "", 0, 0, 0, 0, ColIDSave)
		End Select
		
		' The COM references and result arrays are released on every path, since On Error Resume
		' Next always lets execution reach these lines.
		SolidEdgeFrameworkSupport = Nothing
		r_active_document = Nothing
		hTextItem = Nothing
		TextVariant = Nothing
		TextIDSave = Nothing
		col_loc = Nothing
		tmp = Nothing
		ColIDSave = Nothing
		
	End Sub
End Class
End Namespace
