' Handles edits in three Solid Edge list-control grids of the V-belt form and copies each edited
' cell into the shared VBelt model. Each handler reads the edited cell with GetItem and branches
' on the cell's item type. Some branches parse text through the active document's UnitsOfMeasure
' and write the formatted value back into the same cell; others rebuild dependent lookup arrays
' and grids. Every handler runs under On Error Resume Next, so a statement that fails is skipped
' and the handler carries on.
Option Strict Off
Option Explicit On
Imports AxSELISTCTRLXLib
Imports SELISTCTRLXLib
Imports SEERCommon
Imports SEERModel

Namespace VBelt
Partial Friend Class frmVBelt
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Handles an edit in the calculation-parameter grid; hItem and hColumn identify the edited
	''' cell, and the item type says which VBelt field it feeds.
	''' </summary>
	Private Sub CollectSELCalculationParameter(ByVal hItem As Object, ByVal hColumn As Object)
		' With Resume Next, a failed conversion skips only its assignment, so the VBelt field
		' keeps its previous value.
		On Error Resume Next

		Dim seApp As SolidEdge.Framework.Interop.Application
		Dim seDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
		Dim temp_Val As Object
		Dim temp_Index As Object
		Dim temp_ItemType As Object
		Dim temp_Item As Object

		' GetObject with an empty path attaches to an already running Solid Edge instance; the
		' active document supplies the unit parsing and formatting used below.
		seApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
		seDoc = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

		' For list cells, temp_Val receives the list entries and temp_Index the selected position,
		' so temp_Val(temp_Index) is the chosen entry.
		SELCalculationParameters.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, temp_Item, , temp_Val, , temp_ItemType, , , , , , temp_Index)
		Select Case CInt(CStr(temp_ItemType))

			Case 1
				VBelt.GrooveProfile = CShort(temp_Index)
				' Changing the profile resets the section to the first entry, and the length and
				' diameter lookup arrays are refilled for the new pair before the grids are
				' rebuilt.
				VBelt.Section = 0

				Call FillArrayBeltPitchLength(VBelt.GrooveProfile, VBelt.Section)
				Call FillArrayPitchdiameter(VBelt.GrooveProfile, VBelt.Section)
				Call buildSELCalculationParameters()
				Call BuildPulleyDimensions1()


			Case 2
				VBelt.Section = CShort(temp_Index)

				Call FillArrayBeltPitchLength(VBelt.GrooveProfile, VBelt.Section)
				Call FillArrayPitchdiameter(VBelt.GrooveProfile, VBelt.Section)
				Call buildSELCalculationParameters()
				Call BuildPulleyDimensions1()

			Case 3
				' Example: with entries "2" and "3" and temp_Index 1, NumberOfPullys becomes 3.
				VBelt.NumberOfPullys = CShort(temp_Val(temp_Index))
				' The pulley count changes how many columns both pulley grids need, so both
				' dimension grids and both pulley-parameter grids are rebuilt here, not only this
				' grid.
				Call LetAddRowValues()
				Call buildSELCalculationParameters()
				Call BuildPulleyDimensions1()
				Call BuildPulleyDimensions2()

				Call BuildSELPulleyParameters1()
				Call BuildSELPulleyParameters2()
			Case 4
				VBelt.NumberOfBelts = CShort(temp_Val(temp_Index))

			Case 5
				' The first argument of ParseUnit and FormatUnit is a unit-type code; the same
				' code is used for parsing and formatting within each case.
				VBelt.BeltPitchLength = CDbl(seDoc.UnitsOfMeasure.ParseUnit(1, CStr(temp_Val(temp_Index))))

			Case 6
				' This cell is read as plain text rather than as a list entry; the parsed value is
				' formatted back and written into the same cell so the user sees it in normalized
				' form.
				VBelt.Power = CDbl(seDoc.UnitsOfMeasure.ParseUnit(48, CStr(temp_Val)))

				Dim objPowerstr As Object
				objPowerstr = seDoc.UnitsOfMeasure.FormatUnit(48, VBelt.Power)

				SELCalculationParameters.SetItem(hItem, hColumn, 5, _
													   0, 0, CStr(objPowerstr), _
													   0, 0, "", 0, 0, 0, 0, 6)

			Case 7
				VBelt.Torque = CDbl(seDoc.UnitsOfMeasure.ParseUnit(59, CStr(temp_Val)))
				Dim objTorquestr As Object
				objTorquestr = seDoc.UnitsOfMeasure.FormatUnit(59, VBelt.Torque)

				SELCalculationParameters.SetItem(hItem, hColumn, 5, _
													   0, 0, objTorquestr, _
													   0, 0, "", 0, 0, 0, 0, 7)

			Case 8
				VBelt.Speed = CDbl(seDoc.UnitsOfMeasure.ParseUnit(12, CStr(temp_Val)))
				Dim objStr As Object
				objStr = seDoc.UnitsOfMeasure.FormatUnit(12, VBelt.Speed)
				SELCalculationParameters.SetItem(hItem, hColumn, 5, _
													   0, 0, objStr, _
													   0, 0, "", 0, 0, 0, 0, 8)

			Case 9
				' The current Efficiency is passed alongside the typed text, and the result goes
				' through FormatNumber before being stored and shown.
				VBelt.Efficiency = regionalObj.FormatNumber(CDbl(regionalObj.Get_ValidLocalValue(CStr(VBelt.Efficiency), CStr(temp_Val), "")), "")

				Dim obj As Object
				obj = VBelt.Efficiency

				SELCalculationParameters.SetItem(hItem, hColumn, 5, _
												 0, 0, CStr(obj), _
												 0, 0, "", 0, 0, 0, 0, 9)

			Case 10
				VBelt.BeltSlip = regionalObj.FormatNumber(CDbl(regionalObj.Get_ValidLocalValue(CStr(VBelt.BeltSlip), CStr(temp_Val), "")), "")

				Dim Obj_S As Object
				Obj_S = VBelt.BeltSlip

				SELCalculationParameters.SetItem(hItem, hColumn, 5, _
												   0, 0, CStr(Obj_S), _
												   0, 0, "", 0, 0, 0, 0, 10)

			Case 11
				' Unlike the two cases above, the service factor is stored without passing through
				' FormatNumber.
				VBelt.ServiceFactor = CDbl(regionalObj.Get_ValidLocalValue(CStr(VBelt.ServiceFactor), CStr(temp_Val), ""))

				Dim Obj_SF As Object
				Obj_SF = VBelt.ServiceFactor

				SELCalculationParameters.SetItem(hItem, hColumn, 5, _
												   0, 0, CStr(Obj_SF), _
												   0, 0, "", 0, 0, 0, 0, 11)

			Case 12
				' Only the pulley-parameter grid that depends on the center-distance choice is
				' rebuilt.
				VBelt.AdjustCenterDistance = CShort(temp_Index)

				Call LetAddRowValues()
				Call BuildSELPulleyParameters2()

		End Select

		' Drops the local references, including those to the Solid Edge application and document.
		temp_Val = Nothing
		temp_Index = Nothing
		temp_ItemType = Nothing
		temp_Item = Nothing
		seApp = Nothing
		seDoc = Nothing
		SELCalculationParameters.SingleRowSelection = True

	End Sub
	''' <summary>
	''' Handles an edit in the first pulley-dimension grid; each column is one pulley, so column p
	''' maps to Pulley(p - 1), e.g. column 2 edits Pulley(1).
	''' </summary>
	Private Sub CollectSELPulleyDimension1(ByVal hItem As Object, ByVal hColumn As Object)
		On Error Resume Next

		Dim temp_Val As Object
		Dim temp_UOM As Object
		Dim temp_ItemType As Object
		Dim temp_Text As Object
		Dim temp_Item As Object
		Dim k As Integer
		Dim j As Integer
		Dim p As Short
		Dim PuCount As Integer
		Dim tempArrayPitchDia(UBound(tempPitchDiaArray)) As Object
		Dim InsertIndex As Integer
		Dim m As Integer

		Dim seApp As SolidEdge.Framework.Interop.Application
		Dim seDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

		seApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
		seDoc = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

		' Here temp_UOM is the selected list position returned by GetItem, not a unit.
		SELPulleyDimensions1.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, temp_Item, , temp_Val, , temp_ItemType, , , , , , temp_UOM)

		Select Case CInt(CStr(temp_ItemType))
			Case 1
				p = CType(CStr(hColumn), Short)
				' Parses the selected entry of the pitch-diameter list as a length.
				VBelt.Pulley(p - 1).PitchDiameter = CDbl(seDoc.UnitsOfMeasure.ParseUnit(1, CStr(temp_Val(temp_UOM))))
				k = 6149

				For j = 0 To VBelt.NumberOfPullys - 1
					PuCount = 0
					For m = 0 To UBound(tempPitchDiaArray)

						' Each standard diameter is formatted at the current length precision and
						' then parsed again, so the match below is made at display precision
						' rather than on raw doubles.
						tempPitchDiaArray(m) = seDoc.UnitsOfMeasure.FormatUnit(1, CDbl(ArrayPitchDiameter(m)), VBelt.UOM.LengthPrecision)

						If VBelt.Pulley(p - 1).PitchDiameter = seDoc.UnitsOfMeasure.ParseUnit(1, CStr(tempPitchDiaArray(m))) Then
							InsertIndex = m
							PuCount = 1
						End If
					Next
					System.Array.Copy(tempPitchDiaArray, tempArrayPitchDia, tempPitchDiaArray.Length)
					If PuCount = 0 Then
						' When no entry matches, both arrays are resized to end at the selected
						' position and the entered diameter is stored there; e.g. with temp_UOM 5,
						' both arrays end at index 5, with the new value at index 5.
						ReDim Preserve tempPitchDiaArray(temp_UOM)
						ReDim Preserve ArrayPitchDiameter(temp_UOM)
						ReDim tempArrayPitchDia(temp_UOM)
						ArrayPitchDiameter(temp_UOM) = VBelt.Pulley(p - 1).PitchDiameter
						tempPitchDiaArray(temp_UOM) = seDoc.UnitsOfMeasure.FormatUnit(1, VBelt.Pulley(p - 1).PitchDiameter, VBelt.UOM.LengthPrecision)
						InsertIndex = CInt(temp_UOM)

						System.Array.Copy(tempPitchDiaArray, tempArrayPitchDia, tempPitchDiaArray.Length)
					End If

					' Writes the whole list back into the cell with InsertIndex as the selected
					' entry.
					SELPulleyDimensions1.SetItem(hItem, hColumn, k, 0, 0, tempPitchDiaArray, 0, 0, "", 0, 0, 3, InsertIndex, 1)
				Next

			Case 2

				p = CType(CStr(hColumn), Short)
				' The mounting hole diameter is read as plain cell text, parsed as a length, and
				' written back formatted at the current length precision.
				VBelt.Pulley(p - 1).MountingHoleDia = CDbl(seDoc.UnitsOfMeasure.ParseUnit(1, CStr(temp_Val)))

				temp_Text = seDoc.UnitsOfMeasure.FormatUnit(1, VBelt.Pulley(p - 1).MountingHoleDia, VBelt.UOM.LengthPrecision)
				SELPulleyDimensions1.SetItem(hItem, hColumn, 5, 0, 0, CStr(temp_Text), 0, 0, "", 0, 0, 0, 0, 2)
		End Select

		temp_Val = Nothing
		temp_UOM = Nothing
		temp_Item = Nothing
		temp_ItemType = Nothing
		temp_Text = Nothing
		p = 0

		seApp = Nothing
		seDoc = Nothing

		SELPulleyDimensions1.SingleRowSelection = True

	End Sub
	''' <summary>
	''' Handles an edit in the second pulley-dimension grid: transmission ratios in list cells and
	''' center distances in text cells.
	''' </summary>
	Private Sub CollectSELPulleyDimension2(ByVal hItem As Object, ByVal hColumn As Object)
		On Error Resume Next

		Dim temp_ItemType As Object
		Dim temp_UOM As Object
		Dim temp_Text As Object
		Dim temp_Index As Object
		Dim temp_Item As Object
		Dim k As Integer
		Dim ArCount As Integer
		Dim InsertIndex As Integer
		Dim j As Integer

		Dim seApp As SolidEdge.Framework.Interop.Application
		Dim seDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

		seApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
		seDoc = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

		SELPulleyDimensions2.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, temp_Item, , temp_Text, , temp_ItemType, , , , , , temp_Index)

		Select Case CInt(CStr(temp_ItemType))
			Case 1

				If CInt(hColumn) = 1 Then
					' Column 1 holds the ratio between pulleys 1 and 2; the loop below selects the
					' first exactly equal entry of ArrayTransmissionRatio.
					VBelt.TransmissionRatio_1_2 = CDbl(regionalObj.Get_ValidLocalValue(CStr(VBelt.TransmissionRatio_1_2), CStr(temp_Text(temp_Index)), ""))

					For j = 0 To UBound(ArrayTransmissionRatio)

						If ArrayTransmissionRatio(j) = VBelt.TransmissionRatio_1_2 Then
							InsertIndex = j
							ArCount = 1
							Exit For
						End If
					Next

				ElseIf CInt(hColumn) = 2 Then
					VBelt.TransmissionRatio_1_3 = CDbl(regionalObj.Get_ValidLocalValue(CStr(VBelt.TransmissionRatio_1_3), CStr(temp_Text(temp_Index)), ""))

					For j = 0 To UBound(ArrayTransmissionRatio)

						If ArrayTransmissionRatio(j) = VBelt.TransmissionRatio_1_3 Then
							InsertIndex = j
							ArCount = 1
							Exit For
						End If
					Next

				End If

				k = 6149
				' When no entry matches and the selected position lies past the end of the array,
				' the array grows to that position and the entry's text is stored there as a
				' number.
				If ArCount = 0 Then
					If CInt(temp_Index) > UBound(ArrayTransmissionRatio) Then
						ReDim Preserve ArrayTransmissionRatio(temp_Index)
						ArrayTransmissionRatio(temp_Index) = CDbl(temp_Text(temp_Index))
					End If
					InsertIndex = CInt(temp_Index)
				End If

				If hColumn = 1 Then
					SELPulleyDimensions2.SetItem(hItem, 1, k, _
												0, 0, ArrayTransmissionRatio, _
												0, 0, "", 0, 0, _
												3, InsertIndex, 1)
				End If

				' Columns 2 and 3 receive the list back only when the drive has three pulleys.
				If VBelt.NumberOfPullys = 3 Then
					If hColumn = 2 Then
						SELPulleyDimensions2.SetItem(hItem, 2, k, _
													0, 0, ArrayTransmissionRatio, _
													0, 0, "", 0, 0, _
													3, InsertIndex, 1)
					End If

					If hColumn = 3 Then

						SELPulleyDimensions2.SetItem(hItem, 3, k, _
													0, 0, ArrayTransmissionRatio, _
													0, 0, "", 0, 0, _
													3, InsertIndex, 1)
					End If

				End If

			Case 2

				' Each column maps to one center distance: column 1 to pulleys 1–2, column 2 to
				' 1–3 and column 3 to 2–3; each is parsed as a length and redisplayed at the
				' current precision.
				If hColumn = 1 Then
					VBelt.CenterDistance_1_2 = CDbl(seDoc.UnitsOfMeasure.ParseUnit(1, CStr(temp_Text)))
					temp_UOM = seDoc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistance_1_2, VBelt.UOM.LengthPrecision)
					SELPulleyDimensions2.SetItem(hItem, hColumn, 5, _
													0, 0, CStr(temp_UOM), _
													0, 0, "", 0, 0, 0, 0, 2)
				End If

				If hColumn = 2 Then
					VBelt.CenterDistance_1_3 = CDbl(seDoc.UnitsOfMeasure.ParseUnit(1, CStr(temp_Text)))
					temp_UOM = seDoc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistance_1_3, VBelt.UOM.LengthPrecision)
					SELPulleyDimensions2.SetItem(hItem, hColumn, 5, _
													0, 0, CStr(temp_UOM), _
													0, 0, "", 0, 0, 0, 0, 2)
				End If

				If hColumn = 3 Then
					VBelt.CenterDistance_2_3 = CDbl(seDoc.UnitsOfMeasure.ParseUnit(1, CStr(temp_Text)))
					temp_UOM = seDoc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistance_2_3, VBelt.UOM.LengthPrecision)
					SELPulleyDimensions2.SetItem(hItem, hColumn, 5, _
													0, 0, CStr(temp_UOM), _
													0, 0, "", 0, 0, 0, 0, 2)
				End If


		End Select

		temp_Text = Nothing
		temp_Index = Nothing
		temp_Item = Nothing
		temp_ItemType = Nothing
		temp_UOM = Nothing

		seApp = Nothing
		seDoc = Nothing

	End Sub
End Class
End Namespace
