Option Strict Off
Option Explicit On

Imports SEERCommon.SEERReportClass
Imports SolidEdge.Framework.Interop
Imports SEERCommon

Namespace BevelGear
Partial Friend Class frmBevelGear
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Appends the result rows of the bevel gear pair to the report arrays, starting at index
	''' lRowsStartIndex, and opens one new sub-section for each result group. Both arrays grow by
	''' one element after every entry, so each keeps a single empty element at its end. The caller
	''' must pass lRows with an upper bound of at least lRowsStartIndex. The caller must also pass
	''' lSubSection with a free last element, because the first heading overwrites that element.
	''' Four sub-sections are always added, and four more when the advanced button is enabled. The
	''' row count ranges from 55, with no optional rows, to 109, with every condition met. For
	''' example, starting at index 1 with no optional rows sets lRowsLastIndex to 55.
	''' </summary>
	Private Sub InitializeReportFor_Results(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
		' After each row block, iCount is the index of the row written last. iLastSubSectionIndex
		' is the heading whose SubSectionType the following rows copy. Both arrays are passed
		' ByRef because ReDim Preserve puts a new array object in the variable. With ByVal
		' parameters only local copies would grow, and the caller would never see the added
		' headings or rows.
		Dim iCount As Integer, iLastSubSectionIndex As Integer
		' Used only to reach the active document. Nothing below reads it once swDoc has been set.
		Dim swApp As SolidEdge.Framework.Interop.Application
		' If ActiveDocument gives Nothing, the cast keeps Nothing, and the first access to
		' swDoc.UnitsOfMeasure throws a NullReferenceException. By then the summary heading is
		' already filled and lSubSection has grown. The first row also has its type and text set,
		' but no value.
		Dim swDoc As SolidEdgeDocument
		' The caught exception is rethrown unchanged, so this block only ensures that Finally
		' clears swDoc. Anything written before a failure stays in the arrays. A caller that
		' passes plain variables sees the headings and rows added so far, while lRowsLastIndex
		' keeps the value it had on entry.
		Try
			' GetObject with an empty path argument attaches to an already running Solid Edge
			' instance and raises an error when none is running, which goes to the caller.
			swApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
			' Every FormatUnit call below formats in the units of the document that is active at
			' this point.
			swDoc = CType(swApp.ActiveDocument, SolidEdgeDocument)

			' Starts one below the first free index because every row block increments before it
			' writes. With lRowsStartIndex = 10 the first row lands at 10. With no optional rows
			' the summary ends at 31 (22 rows), or at 34 when all three optional summary rows are
			' added.
			iCount = lRowsStartIndex
			iCount = iCount - 1
			'========================================================================================
			'1. Specifies the SubSection information collection array index of the Current SubSection
			'========================================================================================
			iLastSubSectionIndex = UBound(lSubSection)
			'========================================================================================

			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			'sub-section : SUMMARY  
			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			lSubSection(iLastSubSectionIndex).SubSectionHeading = frmGeneralResults.Text
			' ResultGen tags this heading and, through the copy in each row, every row up to the
			' next sub-section. Each of the eight sub-sections built here uses a different
			' SubSection value, so the type alone tells which group a row belongs to.
			lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultGen
			' Growing right after the heading is filled keeps a blank element at the end, and the
			' next sub-section reads UBound again to fill that blank. Growing before filling would
			' leave an empty sub-section between groups.
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)


			' If lRowsStartIndex is larger than UBound(lRows) on entry, the first row write throws
			' IndexOutOfRangeException. At that point lSubSection has already grown by one
			' element.
			iCount = iCount + 1
			' Rows are tied to their sub-section only through this copied type, not through an
			' index. Each row must therefore be written after the current heading's SubSectionType
			' is set, and must read it through the current iLastSubSectionIndex.
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			' The order of these blocks alone decides the order of the rows. Nothing in this
			' method reorders them afterwards.
			lRows(iCount).RowText = SELGeneralResults_row1
			' Rows formatted with unit code 1 pass UOM.LengthPrecision, and those with code 2 pass
			' UOM.AnglePrecision. The other codes omit the precision argument. Each pinion value
			' uses the same code as its matching gear value.
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(2, BevelGear.NormalPressureAngle, BevelGear.UOM.AnglePrecision)
			' The write above needs lRows(iCount) to exist already, and this growth makes index
			' iCount + 1 available for the next block. Every block must keep the order increment,
			' write, ReDim, or the next write runs past the array bound.
			ReDim Preserve lRows(UBound(lRows) + 1)

			' Growth is measured from UBound(lRows), not from iCount. Suppose the caller's array
			' already reaches k elements past lRowsStartIndex. The rows overwrite those k elements
			' first, and the array still ends with k + 1 elements after lRowsLastIndex. With k =
			' 0, exactly one spare remains.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row2
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.NormalModuleMiddlePlane, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row3
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(2, BevelGear.TanOperatingPressureAngleP, BevelGear.UOM.AnglePrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row4
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(2, BevelGear.BaseSpiralAngleP, BevelGear.UOM.AnglePrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row5
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.VirtualCenterDistance, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			' The tangential module row appears only in GeometryDesign mode. Together with the two
			' unit correction checks, this gives the summary 22 to 25 rows.
			If BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.GeometryDesign Then
				' When this row is added, every later summary row moves down by one index. With
				' lRowsStartIndex = 10 it takes index 15, and row7 moves from 15 to 16.
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SELGeneralResults_row6
				lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.TanModuleP, BevelGear.UOM.LengthPrecision)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			' Rows row7 to row9 are written whether or not row6 was added. StrengthCalculation2
			' has no effect on them.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row7
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.CircularPitchP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row8
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.TanCircularPitchP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row9
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.BaseCircularPitchP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row10
			' Dimensionless values skip unit formatting. They are formatted with the regional
			' settings, and then the localized negative sign is replaced by a plain minus.
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.VirtualGearRatio, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			' Labels are not used in numeric order: row12 to row14 follow row10 here, while row11
			' is the first row of each per-member group below.
			lRows(iCount).RowText = SELGeneralResults_row12
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.TransverseContactRatioP, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row13
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.OverlapRatio, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row14
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ModifiedContactRatio, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			' With lRowsStartIndex = 10 and no GeometryDesign row, this heading lands at index 22.
			' It follows the twelve shared summary rows at 10 to 21.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			' A group heading row: the leading line break separates it from the rows above, and it
			' sets no RowValue.
			lRows(iCount).RowText = vbCrLf & SELGeneralResults_header2
			ReDim Preserve lRows(UBound(lRows) + 1)

			' This group has four fixed rows: face width ratio, power, speed and torque. The gear
			' group below lists the same four in the same order, each read from the matching G
			' member.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row11
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FaceWidthRatioResultP, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row15
			' Power, speed and torque omit the precision argument, so neither UOM.LengthPrecision
			' nor UOM.AnglePrecision affects them.
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(48, BevelGear.PowerResultP)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row16
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(12, BevelGear.SpeedResultP)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row17
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(59, BevelGear.TorqueResultP)
			ReDim Preserve lRows(UBound(lRows) + 1)

			' The unit correction row is written exactly when the flag equals DoNotAddRow. The
			' gear block below tests the same value, so pinion and gear always both show the row
			' or both omit it.
			If TotalUnitCorrectionFlag = AddRowAsPerGuide.DoNotAddRow Then
				' With lRowsStartIndex = 10 and no GeometryDesign row, this row takes index 27.
				' The gear heading then moves from 27 to 28.
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SEList2_row2
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.UnitCorrectionResultP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			' The labels below repeat those of the group above, so only this heading tells the two
			' groups apart in the report.
			lRows(iCount).RowText = vbCrLf & SELGeneralResults_header3
			ReDim Preserve lRows(UBound(lRows) + 1)

			' Only the source member differs from the pinion block; label and formatting path are
			' the same for each row.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row11
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FaceWidthRatioResultG, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row15
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(48, BevelGear.PowerResultG)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row16
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(12, BevelGear.SpeedResultG)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELGeneralResults_row17
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(59, BevelGear.TorqueResultG)
			ReDim Preserve lRows(UBound(lRows) + 1)

			' This repeats the pinion block's test. TotalUnitCorrectionFlag is read again rather
			' than stored, and nothing in this method changes it between the two reads.
			If TotalUnitCorrectionFlag = AddRowAsPerGuide.DoNotAddRow Then
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SEList2_row2
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.UnitCorrectionResultG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If


			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			'sub-section : RATING 
			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			iLastSubSectionIndex = UBound(lSubSection)
			' The heading is read from the form's label text, so it matches what the form
			' currently shows.
			lSubSection(iLastSubSectionIndex).SubSectionHeading = lblStrengthCheck.Text
			' From here on, rows copy ResultStrength, because iLastSubSectionIndex now points at
			' this new heading. A row written before the reassignment above would still carry
			' ResultGen.
			lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultStrength
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' Unlike the summary, the rating sub-section opens with a heading row. With
			' lRowsStartIndex = 10 and no optional rows, it lands at index 32, just after the
			' summary's last row at 31.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = vbCrLf & SELStrengthCheck_header2
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELStrengthCheck_row1
			' Allowable loads and stresses in this sub-section all use unit code 27 and take no
			' precision argument.
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowableBendingLoadP)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELStrengthCheck_row2
			' Safety factors take the regionalObj path, as the summary ratios do, so no unit is
			' attached to them.
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorBendingP, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			' Pitting load and pitting safety factor are listed only in Advanced mode, while the
			' two bending rows above are always listed.
			If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced Then
				' When Advanced is set, the two pitting rows follow the bending rows directly,
				' before any stress row.
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SELStrengthCheck_row3
				lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowablePittingLoadP)
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SELStrengthCheck_row4
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorPittingP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			' Stress rows need MaterialValues mode, and the contact stress row also needs Advanced
			' mode, so MaterialValues alone adds only the bending stress. Including its heading,
			' each member's rating group has 3 to 7 rows, 6 to 14 in all.
			If BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.MaterialValues Then
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SELStrengthCheck_row6
				lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.BendingStress1Result)
				ReDim Preserve lRows(UBound(lRows) + 1)

				' Take Advanced set and MaterialValues not set. The pinion group then has its
				' heading, two bending rows and two pitting rows, 5 rows in all. With both set it
				' has 7.
				If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced Then
					iCount = iCount + 1
					lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
					lRows(iCount).RowText = SELStrengthCheck_row5
					lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.ContactStress1Result)
					ReDim Preserve lRows(UBound(lRows) + 1)
				End If
			End If


			' The gear group repeats the pinion's checks in the same order with the same
			' conditions. Both rating groups therefore always have the same length, and the gear
			' heading sits exactly that many rows after the pinion heading.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = vbCrLf & SELStrengthCheck_header3
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELStrengthCheck_row1
			' Gear values come from the G members. The labels are the same ones the pinion group
			' uses.
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowableBendingLoadG)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELStrengthCheck_row2
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorBendingG, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced Then
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SELStrengthCheck_row3
				lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowablePittingLoadG)
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SELStrengthCheck_row4
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorPittingG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			If BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.MaterialValues Then
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = SELStrengthCheck_row6
				' BendingStress2Result and ContactStress2Result feed this gear group, just as the
				' 1Result members feed the pinion group.
				lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.BendingStress2Result)
				ReDim Preserve lRows(UBound(lRows) + 1)

				If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced Then
					iCount = iCount + 1
					lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
					lRows(iCount).RowText = SELStrengthCheck_row5
					lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(27, BevelGear.ContactStress2Result)
					ReDim Preserve lRows(UBound(lRows) + 1)
				End If
			End If

			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			'sub-section : FORCES
			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			iLastSubSectionIndex = UBound(lSubSection)
			lSubSection(iLastSubSectionIndex).SubSectionHeading = GroupBoxForces.Text
			' This sub-section writes no heading row of its own. Its value rows follow its heading
			' directly, as in the summary.
			lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultForce
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' With lRowsStartIndex = 10 and no optional rows, the first force row lands at index
			' 38, after the rating rows at 32 to 37.
			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELForces_row1
			' The four force rows share unit code 26 and take no precision argument.
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(26, BevelGear.TangentialForce)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELForces_row2
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(26, BevelGear.RadialForce)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELForces_row3
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(26, BevelGear.AxialForce)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELForces_row4
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(26, BevelGear.NormalForce)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELForces_row5
			' This row and the resonance speed row pass the FormatUnit result through
			' Convert.ToString. All the other FormatUnit rows assign it directly.
			lRows(iCount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(37, BevelGear.CircumferentialVelocity))
			ReDim Preserve lRows(UBound(lRows) + 1)

			' The resonance speed row needs both Advanced mode and a stdChoosen other than 1; in
			' every other case the forces group has five rows.
			If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced Then
				If stdChoosen <> 1 Then
					' The checks are nested, so stdChoosen is read only when Advanced is set. When
					' this row is added, every basic dimension row moves one index later.
					iCount = iCount + 1
					lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
					lRows(iCount).RowText = SELForces_row6
					lRows(iCount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(12, BevelGear.ResonanceSpeed))
					ReDim Preserve lRows(UBound(lRows) + 1)
				End If
			End If

			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			'sub-section : Basic Dimensions
			'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
			iLastSubSectionIndex = UBound(lSubSection)
			lSubSection(iLastSubSectionIndex).SubSectionHeading = GroupBoxBasicDimensions.Text
			' Suppose lSubSection has UBound 3 on entry. The summary then fills index 3, rating 4,
			' forces 5 and this heading 6, leaving UBound 7. The advanced block fills 7 to 10 and
			' leaves UBound 11.
			lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultBasic
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' Basic dimensions always add 22 rows: one heading and ten values for each member.
			iCount = iCount + 1
			' With lRowsStartIndex = 10 and no optional rows, this heading lands at 43 and the
			' pinion values at 44 to 53.
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = vbCrLf & SELBasicDimensions_header2
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row1
			' For each member, the first eight values go through FormatUnit with unit code 1 and
			' LengthPrecision. The last two use the regionalObj path.
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.BaseDiameterP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row2
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.OutsideDiameterP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row3
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.PitchDiameterP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row4
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.WorkPitchDiameterP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row5
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.RootDiameterP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row6
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordalThicknessP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row7
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordLengthP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row8
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ToothThicknessP, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row9
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ComparativeNumOfTeethP, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row10
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.EquivalentNumOfTeethP, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			' The pinion group has no optional rows, so the gear heading always sits eleven rows
			' after the pinion heading. In the worked case that is 54.
			lRows(iCount).RowText = vbCrLf & SELBasicDimensions_header3
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row1
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.BaseDiameterG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row2
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.OutsideDiameterG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row3
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.PitchDiameterG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row4
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.WorkPitchDiameterG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row5
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.RootDiameterG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row6
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordalThicknessG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row7
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordLengthG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row8
			lRows(iCount).RowValue = swDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ToothThicknessG, BevelGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row9
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ComparativeNumOfTeethG, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			iCount = iCount + 1
			' In the worked case with Advanced disabled, this is index 64, which becomes
			' lRowsLastIndex.
			lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
			lRows(iCount).RowText = SELBasicDimensions_row10
			lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.EquivalentNumOfTeethG, ""))
			ReDim Preserve lRows(UBound(lRows) + 1)

			'=========================
			'Advanced Sub-Section: ADVANCED
			'=========================
			If btnAdvanced.Enabled Then
				' This block depends only on whether the button is enabled at the time of the
				' call, not on whether it was ever clicked. It adds four sub-sections and 42 rows
				' in one piece, and none of its rows is conditional.
				iLastSubSectionIndex = UBound(lSubSection)
				' The four advanced headings come from caption members. The first four headings
				' come from control Text properties instead.
				lSubSection(iLastSubSectionIndex).SubSectionHeading = AdvancedFrame1Caption
				lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultAdvancedBasic
				ReDim Preserve lSubSection(UBound(lSubSection) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				' Basic dimensions end at 64 in the worked case, so this heading lands at 65 and
				' the advanced block fills 65 to 106.
				lRows(iCount).RowText = vbCrLf & AdvancedPinion
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedDynaFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.DynaFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedFaceLoadFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FaceLoadFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedTransverseLoadFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.TransverseLoadFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedMidZoneFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.MidZoneFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedLoadSharingFactor
				' The load sharing factor is listed once, in the pinion group only; the gear group
				' below has the other four factors.
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LoadSharingFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				' The load sharing factor appears only in the pinion group, so the gear group has
				' one row fewer: 5 rows including its heading, against 6 for the pinion.
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = vbCrLf & AdvancedGear
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedDynaFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.DynaFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedFaceLoadFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FaceLoadFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedTransverseLoadFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.TransverseLoadFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedMidZoneFactor
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.MidZoneFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				' This sub-section starts without a heading row of its own. Its first eight rows
				' are listed before any pinion or gear heading.
				iLastSubSectionIndex = UBound(lSubSection)
				lSubSection(iLastSubSectionIndex).SubSectionHeading = AdvancedFrame2Caption
				lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultAdvancedLoadStrength
				ReDim Preserve lSubSection(UBound(lSubSection) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedElasticityFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ElasticityFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedZoneFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ZoneFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedBevelGearFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.BevelGearFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedRoughnessFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.RoughnessFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedLubricantFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LubricantFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedVelocityFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.VelocityFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedSpiralAngleFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SpiralAngleFactorContact, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedLifeFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LifeFactorContactP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				' Each member group here holds a single row after its heading. This sub-section
				' therefore has 12 rows: 8 shared, then 2 for each member.
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = vbCrLf & AdvancedPinion
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedWorkHardenFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.WorkHardenFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = vbCrLf & AdvancedGear
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedWorkHardenFactorC
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.WorkHardenFactor, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iLastSubSectionIndex = UBound(lSubSection)
				lSubSection(iLastSubSectionIndex).SubSectionHeading = AdvancedFrame3Caption
				lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultAdvancedStrength
				ReDim Preserve lSubSection(UBound(lSubSection) + 1)

				' Like the previous sub-section, this one opens with a shared row before the
				' pinion heading.
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedContactRatioFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ContactRatioFactorBending, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = vbCrLf & AdvancedPinion
				ReDim Preserve lRows(UBound(lRows) + 1)

				' Each member group lists five bending factors in the same order. The sub-section
				' therefore has 13 rows: 1 shared, then a heading and 5 values for each member.
				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedFormFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FormFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedStressCorrectFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.StressCorrectFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedLifeFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LifeFactorBendingP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedNotchFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.NotchFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedSizeFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SizeFactorP, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = vbCrLf & AdvancedGear
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedFormFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.FormFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedStressCorrectFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.StressCorrectFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedLifeFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.LifeFactorBendingG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedNotchFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.NotchFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = AdvancedSizeFactorB
				lRows(iCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SizeFactorG, ""))
				ReDim Preserve lRows(UBound(lRows) + 1)

				iLastSubSectionIndex = UBound(lSubSection)
				lSubSection(iLastSubSectionIndex).SubSectionHeading = GearParamFrame2Caption
				' This is the last advanced sub-section. It has 6 rows: a heading and two
				' tolerance values for each member.
				lSubSection(iLastSubSectionIndex).SubSectionType = SubSection.ResultGearParam
				ReDim Preserve lSubSection(UBound(lSubSection) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = vbCrLf & GearParamPinion
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = GearParamFrame2Label2
				' These tolerance values go through CStr, so they follow the current culture's
				' conversion instead of the regionalObj formatting used for the other
				' dimensionless rows.
				lRows(iCount).RowValue = CStr(BevelGear.LmtDeviationAxialPitchP)
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = GearParamFrame2Label3
				lRows(iCount).RowValue = CStr(BevelGear.LmtDeviationBasicPitchP)
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = vbCrLf & GearParamGear
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = GearParamFrame2Label2
				lRows(iCount).RowValue = CStr(BevelGear.LmtDeviationAxialPitchG)
				ReDim Preserve lRows(UBound(lRows) + 1)

				iCount = iCount + 1
				lRows(iCount).SubSectionType = lSubSection(iLastSubSectionIndex).SubSectionType
				lRows(iCount).RowText = GearParamFrame2Label3
				' In the worked case this is index 106, which becomes lRowsLastIndex. lRows then
				' has UBound 107.
				lRows(iCount).RowValue = CStr(BevelGear.LmtDeviationBasicPitchG)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			' Stores the index of the last row filled, not UBound(lRows); the element after it is
			' the spare one left by the final ReDim. An error of any step above goes to the
			' caller, which writes no report.
			lRowsLastIndex = iCount
		Catch ex As Exception
			' A bare Throw passes the same exception object on with its original stack trace. The
			' Finally block still runs before the exception leaves this method.
			Throw
		Finally
			' Runs both on success and after an error is caught, and releases only the document
			' reference.
			swDoc = Nothing
		End Try
	End Sub
End Class
End Namespace
