' Rebuilds the three Solid Edge list controls of the chain dialog from the current Chains input
' values and the form's row and column decision fields. Each Build routine binds to the running
' Solid Edge instance to reach the active document, whose UnitsOfMeasure formats lengths, power,
' speed and torque. It then clears and re-inserts the columns, clears the rows and adds rows whose
' caption sits in column 0 and whose values go into the later columns through SetItem. Lists 2 and
' 3 get extra sprocket columns only when NumOfSprocketsInput is 3 or more. Each routine ends in a
' Finally block that fits the columns, sets single-row selection and releases its references,
' whether or not building succeeded.
Imports SolidEdge.Framework.Interop

Imports SharedCode.GlobalConstants
Imports SharedCode.Utility
Imports SharedCode.RegionalSettings
Imports SharedCode.Chains
Imports SharedCode.UcList
Imports SharedCode.Sprockets

Namespace Chain
Partial Friend Class frmChains
	Inherits System.Windows.Forms.Form

#Region "... SEListCtrlX Properties ..."

	'SEListControl1


	'SEListControl2

	'SEListControl3

#End Region
#Region "...Chain Declerations..."

#End Region
#Region "...Tree View..."

#End Region
#Region "...SEListControl1..."

#End Region
#Region "...SEListControl2..."

#End Region
#Region "...SEListControl3..."

#End Region
	''' <summary>
	''' Fills list 1 with the drive-level inputs: chain type, selection input, power, efficiency,
	''' sprocket count, center-distance adjustment, strand count, speed, torque, link count and
	''' service factor. Power, adjustment, speed, torque and link rows appear only when their
	''' rowDecision field is Add, and the chain type row only for standard 2 or 4.
	''' </summary>
	Private Sub BuildSEList1()
		' Die Prozedur BildeSEList beschickt die linke Liste des Dialogfensters

		' Listenkopf ablegen
		' SE-Standardsymbolliste bauen
		Dim lListIterator
		Dim NullObjektVariant
		Dim g As Integer
		Dim SEApp As SolidEdge.Framework.Interop.Application
		Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument
		Dim GroupIndex As Integer
		Dim varChoiceList() As Object = {"2", "3"}
		Dim socketCountList() As Object = {"1", "2", "3"}
		Try
			' GetObject with no path attaches to an already running Solid Edge; if none is running
			' it throws, and the Catch shows the message because SEApp is still Nothing.
			SEApp = GetObject(, "SolidEdge.Application")
			With SEApp
				doc = SEApp.ActiveDocument
				If Not IsNothing(doc) Then
					doc = .ActiveDocument
				End If

				' #######################################################################################
				' ********************************    SEListCtrlX1    ********************************
				SEListControl1.DeleteAllColumns()

				' The first column is inserted with g = 8 and the value column with g = 0; both
				' use the same mask 8198.
				g = 8
				Dim mask As Integer = 8198
				SEListControl1.InsertColumn(0, SEListControl1_header1, mask, SEListControl1_Header1_width, 0, 0, 0, g, NullObjektVariant)

				g = 0
				mask = 8198
				SEListControl1.InsertColumn(1, SEListControl1_header2, mask, SEListControl1_Header2_width, 0, 0, 0, g, NullObjektVariant)

				' Rows are cleared after the columns are rebuilt, so calling this routine again
				' replaces the list rather than appending duplicate rows.
				SEListControl1.DeleteAllItems()


				'--------------------------------- Übergeordnete Spaltenauswahl --------------------------------------------

				If StdChoosen = 2 Or StdChoosen = 4 Then
					GroupIndex = Chains.ChainType
					' Rows that offer a choice list pass the array, mask 6149, and the selected
					' index (GroupIndex) to SetItem; the final argument, 11 here, differs on every
					' row of list 1.
					lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row13, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
					mask = 6149
					SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, ArrayChianType, 0, 0, "", 0, 0, 2, GroupIndex, 11)
				End If

				GroupIndex = Chains.ChainSelectionInput
 
				' Keeps the stored selection inside the choice array: with a 3-entry array (UBound
				' 2) and a stored value of 5, both the shown index and Chains.ChainSelectionInput
				' are reset to 0.
				If UBound(ArrayChainSelectionInput) < GroupIndex Then
					GroupIndex = 0
					Chains.ChainSelectionInput = 0
				End If
				lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				mask = 6149
				SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, ArrayChainSelectionInput, 0, 0, "", 0, 0, 2, GroupIndex, 1)

				'--------------------------------- Übergeordnete Zeilenauswahl --------------------------------------------

				If PowerInputRow = rowDecision.Add Then
					lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
					mask = 5
					' FormatUnit uses the active document's units, so with no active document this
					' call throws and the rows after it are not built.
					SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(48, Chains.PowerInput)), 0, 0, "", 0, 0, 0, 0, 2)
				End If
				lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row12, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				mask = 5
				' Efficiency and link count are plain numbers formatted through regionalObj with
				' an empty format string, not through document units.
				SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, CStr(regionalObj.FormatNumber(Chains.EfficiencyInput, "")), 0, 0, "", 0, 0, 0, 0, 10)
				' The sprocket choice list holds "2" and "3", so the index is the count minus 2: 2
				' sprockets selects index 0, 3 selects index 1.
				GroupIndex = Chains.NumOfSprocketsInput - 2
				lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				' While EditFlag is set, the sprocket-count cell gets mask 6157 instead of 6149;
				' the item is also passed 8 in the fourth SetItem argument.
				If EditFlag Then
					mask = 6157
				Else
					mask = 6149
				End If
				SEListControl1.SetItem(lListIterator, 1, mask, 8, 0, varChoiceList, 0, 0, "", 0, 0, 2, GroupIndex, 3)
				If AdjustCenterDistanceRow = rowDecision.Add Then
					' The two choices are refreshed from the row captions on every build, so the
					' combo text always matches the current captions.
					ArrayAdjustCenterDistance(0) = SEListControl1_row10
					ArrayAdjustCenterDistance(1) = SEListControl1_row11
					' AdjustCenterDistance_1_3 True selects the first choice (index 0), False the
					' second (index 1).
					If Chains.AdjustCenterDistance_1_3 Then
						GroupIndex = 0
					Else
						GroupIndex = 1
					End If
					lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
					mask = 6149
					SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, ArrayAdjustCenterDistance, 0, 0, "", 0, 0, 2, GroupIndex, 9)
				End If
				' Strand count 1 to 3 maps to index 0 to 2 in socketCountList, which this row uses
				' for strands; 2 strands selects "2".
				GroupIndex = Chains.NumOfChainStrandInput - 1
				lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				mask = 6149
				SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, socketCountList, 0, 0, "", 0, 0, 2, GroupIndex, 4)
				If SpeedInputRow = rowDecision.Add Then
					lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
					mask = 5
					SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(12, Chains.SpeedInput)), 0, 0, "", 0, 0, 0, 0, 5)
				End If
				If TorqueInputRow = rowDecision.Add Then
					lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
					mask = 5
					SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, doc.UnitsOfMeasure.FormatUnit(59, Chains.TorqueInput, Chains.UOM.TorquePrecision), 0, 0, "", 0, 0, 0, 0, 6)
				End If
				If NumOfLinksInputRow = rowDecision.Add Then
					lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
					mask = 5
					SEListControl1.SetItem(lListIterator, 1, mask, 0, 0, CStr(regionalObj.FormatNumber(Chains.NumOfLinksInput, "")), 0, 0, "", 0, 0, 0, 0, 7)
				End If
				lListIterator = SEListControl1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl1_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				mask = 13
				' The service factor is passed unformatted with mask 13 and 8 in the fourth
				' argument, the same pair used for disabled cells in lists 2 and 3.
				SEListControl1.SetItem(lListIterator, 1, mask, 8, 0, Chains.ServiceFactorInput, 0, 0, "", 0, 0, 0, 0, 8)



			End With

		Catch ex As Exception
			' OrElse stops before DisplayAlerts is read when SEApp is Nothing, so an unbound
			' application still gets the message.
			If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
				MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
			End If
		Finally
			' Runs after both success and failure, so a partly built list is still fitted and left
			' in single-row selection.
			SEListControl1.BestFitAllColumns()
			SEListControl1.SingleRowSelection = True
			SEListControl1.SetDirtyCellFontType(1)
			' Dropping the references lets the Solid Edge COM objects be released when this
			' routine ends.
			SEApp = Nothing
			doc = Nothing
			lListIterator = Nothing
			NullObjektVariant = Nothing
		End Try
	End Sub

	''' <summary>
	''' Fills list 2 with one column per sprocket: the teeth-count row and the mounting hole
	''' diameter row, read from Chains(0), Chains(1) and, for three sprockets, Chains(2).
	''' </summary>
	Private Sub BuildSEList2()
		' Die Prozedur BildeSEList beschickt die linke Liste des Dialogfensters
		' Listenkopf ablegen
		' SE-Standardsymbolliste bauen
		Dim lListIterator
		Dim NullObjektVariant

		Dim g As Integer
		Dim SEApp As SolidEdge.Framework.Interop.Application
		Dim doc As SolidEdgeDocument
		Try
			SEApp = GetObject(, "SolidEdge.Application")
			With SEApp
				doc = SEApp.ActiveDocument
				If Not IsNothing(doc) Then
					doc = .ActiveDocument
				End If
				SEListControl2.DeleteAllColumns()


				g = 8
				Dim mask As Integer = 8198

				SEListControl2.InsertColumn(0, SEListControl2_header1, mask, SEListControl2_Header1_width, 0, 0, 0, g, NullObjektVariant)

				g = 0
				mask = 8198
				SEListControl2.InsertColumn(1, SEListControl2_header2, mask, SEListControl2_Header2_width, 0, 0, 0, g, NullObjektVariant)
				g = 0
				mask = 8198
				SEListControl2.InsertColumn(2, SEListControl2_header3, mask, SEListControl2_Header3_width, 0, 0, 0, g, NullObjektVariant)

				' Column 3 exists only for three or more sprockets; SetItem writes to it are
				' guarded the same way on the diameter row.
				If Chains.NumOfSprocketsInput >= 3 Then
					g = 0
					mask = 8198
					SEListControl2.InsertColumn(3, SEListControl2_header4, mask, SEListControl2_Header4_width, 0, 0, 0, g, NullObjektVariant)
				End If


				SEListControl2.DeleteAllItems()

				lListIterator = SEListControl2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl2_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				mask = 5
				' For sprocket 1 only Add writes a value; every other decision leaves column 1 of
				' the teeth row empty.
				Select Case NumberOfTeethInputCol_1
					Case rowDecision.Add
						SEListControl2.SetItem(lListIterator, 1, mask, 0, 0, CStr(Chains(0).NumberOfTeethInput), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.DoNotAdd
					Case rowDecision.AddButDisabled
					Case rowDecision.AddButNoResult
				End Select
				' Mask is reset to 5 before each column because a previous case may have set it to
				' 13.
				mask = 5
				' For sprockets 2 and 3, Add writes an editable cell with mask 5, AddButDisabled
				' writes the value with mask 13 and 8, AddButNoResult writes an empty cell with
				' the same mask 13 and 8, and DoNotAdd leaves the cell unset.
				Select Case NumberOfTeethInputCol_2
					Case rowDecision.Add
						SEListControl2.SetItem(lListIterator, 2, mask, 0, 0, CStr(Chains(1).NumberOfTeethInput), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.AddButDisabled
						mask = 13
						SEListControl2.SetItem(lListIterator, 2, mask, 8, 0, CStr(Chains(1).NumberOfTeethInput), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.AddButNoResult
						mask = 13
						SEListControl2.SetItem(lListIterator, 2, mask, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 1)
				End Select
				mask = 5
				Select Case NumberOfTeethInputCol_3
					Case rowDecision.Add
						SEListControl2.SetItem(lListIterator, 3, mask, 0, 0, CStr(Chains(2).NumberOfTeethInput), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.AddButDisabled
						mask = 13
						SEListControl2.SetItem(lListIterator, 3, mask, 8, 0, CStr(Chains(2).NumberOfTeethInput), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.AddButNoResult
						mask = 13
						SEListControl2.SetItem(lListIterator, 3, mask, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 1)
				End Select
				mask = 5
				lListIterator = SEListControl2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl2_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				mask = 5
				' Diameters use FormatUnit type 1 with Chains.UOM.LengthPrecision, the same type
				' and precision used for center distances in list 3.
				SEListControl2.SetItem(lListIterator, 1, mask, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(1, Chains(0).MountingHoleDiaInput, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
				SEListControl2.SetItem(lListIterator, 2, mask, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(1, Chains(1).MountingHoleDiaInput, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
				If Chains.NumOfSprocketsInput >= 3 Then SEListControl2.SetItem(lListIterator, 3, mask, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(1, Chains(2).MountingHoleDiaInput, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)

			End With

		Catch ex As Exception
			If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
				MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
			End If
		Finally
			SEListControl2.BestFitAllColumns()
			SEListControl2.SingleRowSelection = True
			SEListControl2.SetDirtyCellFontType(1)
			SEApp = Nothing
			doc = Nothing
			lListIterator = Nothing
			NullObjektVariant = Nothing
		End Try
	End Sub

	''' <summary>
	''' Fills list 3 with the transmission ratio row and the center distance row, with columns for
	''' the pairs 1-2, 1-3 and 2-3 when three sprockets are used.
	''' </summary>
	Private Sub BuildSEList3()
		' Die Prozedur BildeSEList beschickt die linke Liste des Dialogfensters
		' Listenkopf ablegen
		' SE-Standardsymbolliste bauen
		Dim lListIterator
		Dim NullObjektVariant

		Dim g As Integer
		Dim SEApp As SolidEdge.Framework.Interop.Application
		Dim doc As SolidEdgeDocument
		Try
			SEApp = GetObject(, "SolidEdge.Application")
			With SEApp
				doc = SEApp.ActiveDocument
				If Not IsNothing(doc) Then
					doc = .ActiveDocument
				End If

				SEListControl3.DeleteAllColumns()
				g = 8
				Dim mask As Integer = 8198

				SEListControl3.InsertColumn(0, SEListControl3_header1, mask, SEListControl3_Header1_width, 0, 0, 0, g, NullObjektVariant)
				g = 0
				mask = 8198
				SEListControl3.InsertColumn(1, SEListControl3_header2, mask, SEListControl3_Header2_width, 0, 0, 0, g, NullObjektVariant)

				If Chains.NumOfSprocketsInput >= 3 Then
					g = 0
					mask = 8198
					SEListControl3.InsertColumn(2, SEListControl3_header3, mask, SEListControl3_Header3_width, 0, 0, 0, g, NullObjektVariant)
					g = 0
					mask = 8198
					SEListControl3.InsertColumn(3, SEListControl3_header4, mask, SEListControl3_Header4_width, 0, 0, 0, g, NullObjektVariant)
				End If

				SEListControl3.DeleteAllItems()
				mask = 5
				' The ratio row is inserted only when column 1 is Add; the cells for columns 2 and
				' 3 are written to the handle from the last InsertItem, so column 1 must be Add
				' for them to land on this row.
				Select Case TransmissionRatioInputCol_1
					Case rowDecision.Add
						lListIterator = SEListControl3.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl3_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
						SEListControl3.SetItem(lListIterator, 1, mask, 0, 0, CStr(Chains.TransmissionRatioInput_1_2), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.DoNotAdd
					Case rowDecision.AddButDisabled
					Case rowDecision.AddButNoResult
				End Select
				mask = 5
				Select Case TransmissionRatioInputCol_2
					Case rowDecision.Add
						SEListControl3.SetItem(lListIterator, 2, mask, 0, 0, CStr(Chains.TransmissionRatioInput_1_3), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.AddButDisabled
						mask = 13
						SEListControl3.SetItem(lListIterator, 2, mask, 8, 0, CStr(Chains.TransmissionRatioInput_1_3), 0, 0, "", 0, 0, 0, 0, 1)
					Case rowDecision.AddButNoResult
						mask = 13
						SEListControl3.SetItem(lListIterator, 2, mask, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 1)
				End Select
				' Column 3 of the ratio row is set to an empty cell with mask 8 whenever either
				' ratio column is not DoNotAdd; Or evaluates both comparisons.
				If TransmissionRatioInputCol_1 <> rowDecision.DoNotAdd Or TransmissionRatioInputCol_2 <> rowDecision.DoNotAdd Then
					mask = 8
					SEListControl3.SetItem(lListIterator, 3, mask, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 1)
				End If
				mask = 5
				' The center distance row follows the same rule: it is inserted only when the 1-2
				' column is Add, and the 1-3 and 2-3 cells go to that row handle.
				Select Case CenterDistanceInputCol_1_2
					Case rowDecision.Add
						lListIterator = SEListControl3.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl3_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
						SEListControl3.SetItem(lListIterator, 1, mask, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceInput_1_2, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
					Case rowDecision.DoNotAdd
					Case rowDecision.AddButDisabled
					Case rowDecision.AddButNoResult
				End Select
				mask = 5
				Select Case CenterDistanceInputCol_1_3
					Case rowDecision.Add
						SEListControl3.SetItem(lListIterator, 2, mask, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceInput_1_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
					Case rowDecision.AddButDisabled
						mask = 13
						SEListControl3.SetItem(lListIterator, 2, mask, 8, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceInput_1_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
					' Unlike the 2-3 column, AddButNoResult for the 1-3 distance writes nothing,
					' leaving the cell unset.
					Case rowDecision.AddButNoResult
				End Select
				mask = 5
				Select Case CenterDistanceInputCol_2_3
					Case rowDecision.Add
						SEListControl3.SetItem(lListIterator, 3, mask, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceInput_2_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
					Case rowDecision.AddButDisabled
						mask = 13
						SEListControl3.SetItem(lListIterator, 3, mask, 8, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceInput_2_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
					Case rowDecision.AddButNoResult
						mask = 13
						SEListControl3.SetItem(lListIterator, 3, mask, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 2)
				End Select
				mask = 5
			End With
		Catch ex As Exception
			If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
				MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
			End If
		Finally
			' As in the other lists, this always runs, so list 3 is fitted and set to single-row
			' selection even after an error.
			SEListControl3.BestFitAllColumns()
			SEListControl3.SingleRowSelection = True
			SEListControl3.SetDirtyCellFontType(1)
			SEApp = Nothing
			doc = Nothing
			lListIterator = Nothing
			NullObjektVariant = Nothing
		End Try
	End Sub

End Class
End Namespace
