' Builds the input part of a belt-drive report by adding subsection headings and label/value rows
' to two arrays that the caller owns. It attaches to a running Solid Edge session and uses the
' active document's units of measure to turn stored values into display strings. It then fills
' three subsections in order: calculation parameters, per-pulley dimensions, and values that
' relate pairs of pulleys. Most rows appear only when the matching form flag is Unlocked, while a
' few rows are always written. Both arrays keep an empty slot as their last element and are grown
' by one after each write. The index of the last row written is passed back so the caller can
' continue the report after it.
Option Strict Off
Option Explicit On

Imports SEERCommon.SEERReportClass
Imports SolidEdge.Framework.Interop

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

#End Region

#Region "Report"

    ''' <summary>
    ''' Fills lSubSection and lRows from lRowsStartIndex onward and returns the last row index used
    ''' in lRowsLastIndex. Before the call, the last element of lSubSection must be the empty slot
    ''' to fill, and lRows must already reach lRowsStartIndex. Example: start 5, all optional flags
    ''' locked and two pulleys gives four parameter rows (5–8), four pulley rows (9–12) and none in
    ''' the third subsection, so lRowsLastIndex = 12.
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim lLocalRowIndex As Integer
        Dim lSubSectionIndex As Integer
        Dim lSolidEdgeDocument As SolidEdgeDocument

        Try
            ' GetObject with an empty first argument attaches to an already running Solid Edge
            ' instance and does not start one. If no instance is running, or the active document
            ' cannot be cast, the exception goes to the Catch. In that case no further rows are
            ' written and lRowsLastIndex keeps the value the caller passed in.
            lSolidEdgeDocument = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdgeDocument)

            ' Writes the heading into the current trailing slot, then grows the array so a fresh
            ' empty slot is left for the next subsection.
            lSubSectionIndex = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = groupCalculationParameters.Text
            lSubSection(lSubSectionIndex).SubSectionType = SubSection.Inputs
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Starts one below the start index because each row block increments before it writes,
            ' so the first row lands exactly on lRowsStartIndex.
            lLocalRowIndex = lRowsStartIndex - 1

            'SELCalculationParameters_row1
            lLocalRowIndex = lLocalRowIndex + 1
            ' Every row carries its subsection's type so the report can group the rows under the
            ' heading written above them.
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lLocalRowIndex).RowText = SELCalculationParameters_row1
            ' The section is shown by looking up ArraySection with SyncBelt.Section as the index,
            ' not as the raw stored number.
            lRows(lLocalRowIndex).RowValue = ArraySection(SyncBelt.Section)
            ' Growing the array after every write keeps one spare element past lLocalRowIndex, so
            ' the next row can always be assigned without going out of range.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'SELCalculationParameters_row2
            lLocalRowIndex = lLocalRowIndex + 1
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lLocalRowIndex).RowText = SELCalculationParameters_row2
            lRows(lLocalRowIndex).RowValue = SyncBelt.NumberOfPullys
            ReDim Preserve lRows(UBound(lRows) + 1)

            'SELCalculationParameters_row3
            If AdjustCenterDistanceFlag = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELCalculationParameters_row3
                lRows(lLocalRowIndex).RowValue = ArrayAdjustCenterDistance(SyncBelt.AdjustCenterDistance)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELCalculationParameters_row4
            If PowerFlag = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELCalculationParameters_row4
                ' FormatUnit turns the stored value into a string in the active document's units.
                ' The first argument selects the kind of quantity and is passed here as a fixed
                ' number.
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(48, SyncBelt.Power))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELCalculationParameters_row5
            If SpeedFlag = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELCalculationParameters_row5
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(12, SyncBelt.Speed))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELCalculationParameters_row6
            If TorqueFlag = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELCalculationParameters_row6
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(59, SyncBelt.Torque))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELCalculationParameters_row7
            lLocalRowIndex = lLocalRowIndex + 1
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lLocalRowIndex).RowText = SELCalculationParameters_row7
            ' Efficiency, like the service factor below, is always listed and is converted with
            ' Convert.ToString rather than through document units.
            lRows(lLocalRowIndex).RowValue = Convert.ToString(SyncBelt.Efficiency)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'SELCalculationParameters_row10
            If BeltDesignationFlag = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELCalculationParameters_row10
                lRows(lLocalRowIndex).RowValue = SyncBelt.BeltDesignation
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELCalculationParameters_row8
            If BeltPitchLengthFlag = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELCalculationParameters_row8
                ' Every length row passes SyncBelt.UOM.LengthPrecision as the third argument, so
                ' all lengths show the same number of digits.
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, SyncBelt.BeltPitchLength, SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELCalculationParameters_row9
            lLocalRowIndex = lLocalRowIndex + 1
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lLocalRowIndex).RowText = SELCalculationParameters_row9
            lRows(lLocalRowIndex).RowValue = Convert.ToString(SyncBelt.ServiceFactor)
            ReDim Preserve lRows(UBound(lRows) + 1)

            '----------------------------------------------------------------------------------------------------------------------------

            lSubSectionIndex = UBound(lSubSection)
            ' The second subsection uses the same trailing-slot pattern. Its rows continue from
            ' where the first subsection stopped, because lLocalRowIndex is not reset.
            lSubSection(lSubSectionIndex).SubSectionHeading = groupPulleyDimensions1.Text
            lSubSection(lSubSectionIndex).SubSectionType = SubSection.Inputs_Dim1
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'SELPulleyDimensions1_header2
            lLocalRowIndex = lLocalRowIndex + 1
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            ' Header rows set only RowText and never assign RowValue. The leading vbNewLine and
            ' the pulley number added at the end (here 1) separate one pulley's block from the
            ' next.
            lRows(lLocalRowIndex).RowText = vbNewLine & SELPulleyDimensions1_header2 & " " & 1
            ReDim Preserve lRows(UBound(lRows) + 1)

            'SELPulleyDimensions1_row1
            If NoOfTeethOnPulleyFlag_1 = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions1_row1
                lRows(lLocalRowIndex).RowValue = Convert.ToString(SyncBelt.Pulley(0).NumberOfTeeth)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELPulleyDimensions1_row2
            lLocalRowIndex = lLocalRowIndex + 1
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lLocalRowIndex).RowText = SELPulleyDimensions1_row2
            ' The mounting hole diameter is listed for every pulley that is reported, while the
            ' teeth count depends on that pulley's flag.
            lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, SyncBelt.Pulley(0).MountingHoleDia, SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'SELPulleyDimensions1_header2
            lLocalRowIndex = lLocalRowIndex + 1
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lLocalRowIndex).RowText = vbNewLine & SELPulleyDimensions1_header2 & " " & 2
            ReDim Preserve lRows(UBound(lRows) + 1)

            'SELPulleyDimensions1_row1
            If NoOfTeethOnPulleyFlag_2 = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions1_row1
                lRows(lLocalRowIndex).RowValue = Convert.ToString(SyncBelt.Pulley(1).NumberOfTeeth)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELPulleyDimensions1_row2
            lLocalRowIndex = lLocalRowIndex + 1
            lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lLocalRowIndex).RowText = SELPulleyDimensions1_row2
            lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, SyncBelt.Pulley(1).MountingHoleDia, SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The third pulley's block is added only when exactly three pulleys are set, so
            ' Pulley(2) is not read in any other case.
            If SyncBelt.NumberOfPullys = 3 Then

                'SELPulleyDimensions1_header2
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = vbNewLine & SELPulleyDimensions1_header2 & " " & 3
                ReDim Preserve lRows(UBound(lRows) + 1)

                'SELPulleyDimensions1_row1
                If NoOfTeethOnPulleyFlag_3 = VariableStatus.Unlocked Then
                    lLocalRowIndex = lLocalRowIndex + 1
                    lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lLocalRowIndex).RowText = SELPulleyDimensions1_row1
                    lRows(lLocalRowIndex).RowValue = Convert.ToString(SyncBelt.Pulley(2).NumberOfTeeth)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                'SELPulleyDimensions1_row2
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions1_row2
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, SyncBelt.Pulley(2).MountingHoleDia, SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            '----------------------------------------------------------------------------------------------------------------------------

            lSubSectionIndex = UBound(lSubSection)
            ' The third subsection holds values between pairs of pulleys and may end up with no
            ' rows at all if every flag below is locked.
            lSubSection(lSubSectionIndex).SubSectionHeading = groupPulleyDimensions2.Text
            lSubSection(lSubSectionIndex).SubSectionType = SubSection.Inputs_Dim2
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'SELPulleyDimensions2_row1
            If TransmissionRatioFlag_1_2 = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                ' The label joins the row text, the first pulley number, the connecting header
                ' text and the second pulley number, giving "… 1 … 2" for pulleys 1 and 2.
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions2_row1 & " " & 1 & " " & SELPulleyDimensions2_header2 & " " & 2
                lRows(lLocalRowIndex).RowValue = SyncBelt.TransmissionRatio_1_2
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELPulleyDimensions2_row1
            If TransmissionRatioFlag_1_3 = VariableStatus.Unlocked Then
                ' This row and the 2-to-3 centre distance row depend only on their flags and are
                ' not gated by NumberOfPullys.
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions2_row1 & " " & 1 & " " & SELPulleyDimensions2_header2 & " " & 3
                lRows(lLocalRowIndex).RowValue = SyncBelt.TransmissionRatio_1_3
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELPulleyDimensions2_row2
            If CenterDistanceFlag_1_2 = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions2_row2 & " " & 1 & " " & SELPulleyDimensions2_header2 & " " & 2
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, SyncBelt.CenterDistance_1_2, SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELPulleyDimensions2_row2
            If CenterDistanceFlag_1_3 = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions2_row2 & " " & 1 & " " & SELPulleyDimensions2_header2 & " " & 3
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, SyncBelt.CenterDistance_1_3, SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'SELPulleyDimensions2_row2
            If CenterDistanceFlag_2_3 = VariableStatus.Unlocked Then
                lLocalRowIndex = lLocalRowIndex + 1
                lRows(lLocalRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lLocalRowIndex).RowText = SELPulleyDimensions2_row2 & " " & 2 & " " & SELPulleyDimensions2_header2 & " " & 3
                lRows(lLocalRowIndex).RowValue = Convert.ToString(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, SyncBelt.CenterDistance_2_3, SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Reached only when every step succeeds. It reports the last index actually written,
            ' which is one below the spare slot left at the end of lRows.
            lRowsLastIndex = lLocalRowIndex
        Catch ex As Exception

        Finally
            ' Clearing the reference in Finally happens on both the success path and the exception
            ' path, so the form keeps no hold on the Solid Edge document after reporting.
            lSolidEdgeDocument = Nothing
        End Try
    End Sub

    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SubSectionStructure,
                                            ByRef lRows() As RowStructure,
                                            ByVal lRowsStartIndex As Integer,
                                            ByRef lRowsLastIndex As Integer)
    End Sub


#End Region

End Class
End Namespace
