' Builds the report rows that echo the rack-and-pinion inputs into two subsections: gearing
' parameters, then calculation parameters with separate rack and pinion blocks. The caller passes
' subsection and row arrays by reference. The routine fills the trailing subsection slot and
' appends a fresh one after each heading, and writes each row at the next index before growing the
' row array by one. Values are formatted with regional number formatting or with the active Solid
' Edge document's units of measure, so a running Solid Edge session with an active document is
' needed. Optional inputs produce a row only when their flag marks them as user input.
Option Strict Off
Option Explicit On

Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices
Imports SolidEdge.Framework.Interop
Imports SEERModel

Namespace RackGear
Partial Friend Class frmRackGear
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Precondition: lSubSection must end with an empty slot, and lRowsStartIndex must not exceed
	''' UBound(lRows). Every write is followed by growing lRows by one, so the next index is always
	''' in range. For example, with UBound 5 and start 5, the routine writes row 5, grows to 6,
	''' writes row 6, and so on.
	''' </summary>
	Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
		Dim lSEDocument As SolidEdgeDocument
		Dim lCurrentIndex As Integer
		Dim lCurrentSSIndex As Integer

		Try

			' GetObject with no path attaches to the running Solid Edge instance. If none is
			' running it throws, and the exception is passed on to the caller with no rows added
			' and lRowsLastIndex at its incoming value.
			lSEDocument = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdgeDocument)
			' Starts one below the first row because every row increments before writing, so the
			' first row lands exactly at lRowsStartIndex.
			lCurrentIndex = lRowsStartIndex - 1
			' The caller's trailing empty slot becomes the gearing subsection.
			lCurrentSSIndex = UBound(lSubSection)

			lSubSection(lCurrentSSIndex).SubSectionHeading = groupGearingParameters.Text
			lSubSection(lCurrentSSIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.eSS_Gearing

			' Appends a new empty trailing slot; lCurrentSSIndex still points at the filled
			' gearing entry, so the rows below copy eSS_Gearing.
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' A row appears only when the flag says the user entered the value; otherwise no index
			' is consumed and the later rows move up by one.
			If DesiredGearRatioFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				' Every row carries its subsection type, which is how rows are tied to their
				' subsection in the report.
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELGearingParameters_row1
				lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.DesiredGearRatioInp, "")
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			' Pressure angle, module, application factor, gear accuracy and efficiency are written
			' unconditionally.
			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELGearingParameters_row2
			' The first FormatUnit argument is a unit-type code; here code 2 is paired with the
			' angle precision, while code 1 below is paired with the length precision.
			lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(2, Me.RackGear.PressureAngleInp, Me.RackGear.UOM.AnglePrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELGearingParameters_row3
			lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.ModuleInp, Me.RackGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)

			If DesiredCenterDistFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELGearingParameters_row4
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.DesiredCenterDistanceInp, Me.RackGear.UOM.LengthPrecision)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELGearingParameters_row5
			lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.ApplicationFactorInp, "")
			ReDim Preserve lRows(UBound(lRows) + 1)

			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELGearingParameters_row6
			lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.GearAccuracyInp, "")
			ReDim Preserve lRows(UBound(lRows) + 1)

            lCurrentIndex = lCurrentIndex + 1
            lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
            lRows(lCurrentIndex).RowText = SELGearingParameters_row7
            lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.EfficiencyInp, "")
            ReDim Preserve lRows(UBound(lRows) + 1)


            ' UBound now points at the slot appended after the gearing heading, which becomes the
            ' calculation-parameters subsection.
            lCurrentSSIndex = UBound(lSubSection)

			lSubSection(lCurrentSSIndex).SubSectionHeading = groupCalculationParameters.Text
			lSubSection(lCurrentSSIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.eSS_CalculationParams

			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			' Sub-header row for the rack block: the vbCrLf prefix puts a line break before the
			' text, and no RowValue is assigned.
			lRows(lCurrentIndex).RowText = vbCrLf & SELCalculationParameters_header2
			ReDim Preserve lRows(UBound(lRows) + 1)

			If NumberOfTeethRackFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row1
				lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.NoOfTeethRackInp)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELCalculationParameters_row2
			lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.RootFilletRackInp, Me.RackGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)
			If MountingHoleDiaRackFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row3
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.MountingHoleDiaRackInp, Me.RackGear.UOM.LengthPrecision)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			If FaceWidthRackFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row4
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.FaceWidthRackInp, Me.RackGear.UOM.LengthPrecision)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			If UnitCorrectionRackFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row5
				lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.UnitCorrectionRackInp)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			If AngularTravelRackFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row6
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(2, Me.RackGear.AngularTravelRackInp, Me.RackGear.UOM.AnglePrecision)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			If LinearRackTravelFlag_InP = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row7
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.LinearRackTravelRackInp, Me.RackGear.UOM.LengthPrecision)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			If CycleTimeRackFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row8
				' Cycle time, linear speed and tangential force are formatted with no precision
				' argument, unlike the length and angle rows.
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(4, Me.RackGear.CycleTimeRackInp)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			If LinearSpeedRackFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row9
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(37, Me.RackGear.LinearSpeedRackInp)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELCalculationParameters_row10
			' Tangential force is the last rack row and is always written.
			lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(26, Me.RackGear.TangentialForceRackInp)
			ReDim Preserve lRows(UBound(lRows) + 1)

			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			' The pinion block reuses the row labels row1 to row5 from the rack block, so only
			' this sub-header tells the two sets apart in the report.
			lRows(lCurrentIndex).RowText = vbCrLf & SELCalculationParameters_header3
			ReDim Preserve lRows(UBound(lRows) + 1)
			If NumberOfTeethPinionFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row1
				lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.NoOfTeethPinionInp)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELCalculationParameters_row2
			lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.RootFilletPinionInp, Me.RackGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)
			' The pinion mounting hole diameter is always written, whereas the rack's appears only
			' when flagged as user input.
			lCurrentIndex = lCurrentIndex + 1
			lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
			lRows(lCurrentIndex).RowText = SELCalculationParameters_row3
			lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.MountingHoleDiaPinionInp, Me.RackGear.UOM.LengthPrecision)
			ReDim Preserve lRows(UBound(lRows) + 1)
			If FaceWidthPinionFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row4
				lRows(lCurrentIndex).RowValue = lSEDocument.UnitsOfMeasure.FormatUnit(1, Me.RackGear.FaceWidthPinionInp, Me.RackGear.UOM.LengthPrecision)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If
			If UnitCorrectionPinionFlag_Inp = SELFlag.SELFlag_UserInput Then
				lCurrentIndex = lCurrentIndex + 1
				lRows(lCurrentIndex).SubSectionType = lSubSection(lCurrentSSIndex).SubSectionType
				lRows(lCurrentIndex).RowText = SELCalculationParameters_row5
				lRows(lCurrentIndex).RowValue = regionalObj.FormatNumber(Me.RackGear.UnitCorrectionPinionInp)
				ReDim Preserve lRows(UBound(lRows) + 1)
			End If

			' This is the index of the last row written, one less than UBound(lRows). Eleven rows
			' are always written, and 24 are written with every optional flag set. Starting at 10,
			' that gives 20 or 33.
			lRowsLastIndex = lCurrentIndex

		Catch ex As Exception
			' Rethrows with the original stack. Rows and subsections written before the failure
			' stay in the caller's arrays, which have already been grown, and lRowsLastIndex keeps
			' its incoming value.
			Throw
		Finally
			' Drops the reference to the COM document on both the success and failure paths; the
			' application object from GetObject is only used inline and never stored.
			lSEDocument = Nothing
		End Try
	End Sub

End Class
End Namespace
