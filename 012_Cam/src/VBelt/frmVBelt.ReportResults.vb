Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports SEERModel
Imports SEERModel.VBelt
Imports SEERCommon.Constants
Imports SEERCommon
Imports SolidEdge
Imports SEERCommon.Utils

Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form

#Region "Functions/Methods"
    ''' <summary>
    ''' Appends the results part of the report: six subsections (two pulley parameter tables,
    ''' general results, strength validation, forces and dimensions), each followed by its rows.
    ''' Rows are written from lRowsStartIndex upward, and on success lRowsLastIndex receives the
    ''' index of the last row written. Both arrays grow one element at a time. On entry, lSubSection
    ''' must end with an unused slot, and lRows must already have an element at lRowsStartIndex.
    ''' </summary>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' lRowsIndex holds the index of the last row written, because every row block increments
        ' it before writing. lSubSectionLastIndex is read again from UBound(lSubSection) at the
        ' start of each of the six sections, so it names the slot that holds that section's
        ' heading. With UBound(lSubSection) at 3 on entry, the headings go to slots 3 to 8 and the
        ' array ends with UBound 9.
        Dim lRowsIndex, lSubSectionLastIndex As Integer
        ' Set separately for each table and cleared before the next table starts. When True, at
        ' least one pulley or pair in the current table shows its value, and the placeholder
        ' branches test it to decide whether an entry without a value gets a "-" row or no row at
        ' all.
        Dim lIsParameterNotSelected As Boolean = False
        ' Read once and reused by every FormatUnit call below, so all rows of one run are
        ' formatted with the unit settings of the same document.
        Dim ActiveDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' Everything from attaching to Solid Edge to the last dimension row runs inside this Try.
        ' A failure at any step, whether GetObject, an index outside an array, or a FormatUnit or
        ' FormatNumber call, ends in the Catch.
        Try
            ' Attaches to the Solid Edge instance that is already running. If none is running,
            ' GetObject throws before any subsection or row is written. The document is used only
            ' for its UnitsOfMeasure, so lengths, angles, forces and the other unit values print
            ' in the units set in the open CAD document.
            ActiveDocument = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

            ' Every row write increments this index first, so starting one below lRowsStartIndex
            ' puts the first row exactly at lRowsStartIndex. With a start of 10 and 40 rows
            ' written, rows occupy 10 to 49 and lRowsLastIndex becomes 49.
            lRowsIndex = lRowsStartIndex - 1

            ' Pulley Parameters
            lSubSectionLastIndex = UBound(lSubSection)
            ' The heading goes into the array's last slot, and then the array grows by one, so an
            ' unused slot is always left at the end for the next subsection. lSubSectionLastIndex
            ' still points to the filled slot after the ReDim. Every row below copies its
            ' SubSectionType from that slot, so it must be set before the section's rows are
            ' added.
            lSubSection(lSubSectionLastIndex).SubSectionHeading = groupPullyParameters1.Text
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.SubSection_PullyParameters1
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Pulley 1 parameters
            lIsParameterNotSelected = False
            ' Becomes True when at least one pulley's pitch diameter row will be shown. Pulleys
            ' whose own flag does not produce the value then get a "-" row in its place, so every
            ' pulley block lists the same rows. A pulley count other than 2 or 3 leaves it False,
            ' and no placeholder appears.
            If Me.VBelt.NumberOfPullys = 2 Then
                ' Trace for two pulleys: PitchDiameterFlag1 is DoNotAdd and PitchDiameterFlag2 is
                ' not. The flag becomes True, so pulley 1 gets its pitch diameter value and pulley
                ' 2 gets a "-" row under the same label. If neither flag is DoNotAdd, the flag
                ' stays False and both pulley blocks leave the pitch diameter row out.
                If PitchDiameterFlag1 = AddAsPerGuide.DoNotAdd _
                    Or PitchDiameterFlag2 = AddAsPerGuide.DoNotAdd Then
                    lIsParameterNotSelected = True
                End If
            ElseIf Me.VBelt.NumberOfPullys = 3 Then
                ' With three pulleys PitchDiameterFlag3 also counts, so a value shown for any one
                ' pulley is enough to give every other pulley a "-" pitch diameter row.
                If PitchDiameterFlag1 = AddAsPerGuide.DoNotAdd _
                    Or PitchDiameterFlag2 = AddAsPerGuide.DoNotAdd _
                    Or PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd Then
                    lIsParameterNotSelected = True
                End If
            Else
                lIsParameterNotSelected = False
            End If
            ' The pulley header row sets only SubSectionType and RowText, and its RowValue is not
            ' assigned here. With lRowsStartIndex 10 and UBound(lRows) also 10, the header lands
            ' at 10 and the array grows to UBound 11. After n rows UBound is 10 + n, which leaves
            ' one empty element past the last row.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            ' ControlChars.CrLf puts a blank line before each pulley block. The pulley number is
            ' appended after a space, so pulley 1 gets the header2 text followed by " 1".
            lRows(lRowsIndex).RowText = ControlChars.CrLf & SELPullyParameters1_header2 & " " & 1
            ' Each row is followed by growing lRows by one, so the next pre-incremented index
            ' always has an element to write into. Growth is counted from UBound, not from
            ' lRowsIndex. Any spare elements the caller supplied therefore stay ahead of the rows.
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' A row is written when its flag equals AddAsPerGuide.DoNotAdd. SpeedFlag and
            ' TorqueFlag are the same for every pulley block, so speed and torque appear either
            ' for all pulleys or for none.
            If SpeedFlag = AddAsPerGuide.DoNotAdd Then
                ' Speed is printed through FormatUnit with code 12. With speed, torque and pitch
                ' diameter all shown, a pulley block has 8 rows. With none of the three, it has 5:
                ' header, arc of contact, correction factor, outside diameter and groove angle.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row1
                ' Pulley data is indexed from zero: pulley 1 reads VBelt(0), pulley 2 reads
                ' VBelt(1) and pulley 3 reads VBelt(2). No precision argument is passed for speed
                ' and torque, unlike the length and angle rows.
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(12, VBelt(0).Speed))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            If TorqueFlag = AddAsPerGuide.DoNotAdd Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row2
                ' Pulley 1's torque is VBelt(0).Torque, the same index as its speed row. The
                ' blocks for pulleys 2 and 3 change only this index and the header number.
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(59, VBelt(0).Torque))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Arc of contact, its correction factor, outside diameter and groove angle are written
            ' for every pulley with no flag test.
            lRowsIndex = lRowsIndex + 1
            ' Arc of contact uses code 2 with VBelt.UOM.AnglePrecision, the same code and
            ' precision as the groove angle row that ends the block.
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row3
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(2, VBelt(0).ArcOfContact, VBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row4
            ' The correction factor has no unit, so it goes through regionalObj.FormatNumber
            ' instead of FormatUnit. The localised negative sign is then turned into a plain
            ' minus. Every unitless ratio and factor below is formatted the same way.
            lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt(0).ArcOfContactCorrectionFactor, "")))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Pitch diameter has three outcomes: its value when PitchDiameterFlag1 is DoNotAdd, a
            ' "-" row when another pulley shows its value, and no row when no pulley does. The
            ' value is formatted with code 1 and LengthPrecision, like the outside diameter.
            If PitchDiameterFlag1 = AddAsPerGuide.DoNotAdd Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row5
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt(0).PitchDiameterResult, VBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            ElseIf lIsParameterNotSelected Then
                ' The placeholder uses the same RowText as the value row, so the label still
                ' appears for this pulley, with "-" as its value.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row5
                lRows(lRowsIndex).RowValue = "-"
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Outside diameter is read from VBelt(0) and formatted with code 1 and
            ' VBelt.UOM.LengthPrecision. Every row in this method that passes LengthPrecision uses
            ' code 1.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row6
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt(0).OutsideDiameter, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row7
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(2, VBelt(0).GrooveAngle, VBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)


            'Pulley 2 parameters
            lRowsIndex = lRowsIndex + 1
            ' The three pulley blocks are copies that differ only in the VBelt index and the
            ' number in the header. A row added to one block must be added to the others, or the
            ' pulley tables stop lining up. Pulley 2's block has no pulley-count test, so it is
            ' written for any count.
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = ControlChars.CrLf & SELPullyParameters1_header2 & " " & 2
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Pulley 2's speed comes from VBelt(1) under the same SpeedFlag test as pulley 1, so
            ' both blocks either have this row or both lack it.
            If SpeedFlag = AddAsPerGuide.DoNotAdd Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row1
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(12, VBelt(1).Speed))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Pulley 2's torque reads VBelt(1).Torque with code 59, matching pulley 1's torque
            ' row.
            If TorqueFlag = AddAsPerGuide.DoNotAdd Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row2
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(59, VBelt(1).Torque))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Arc of contact for pulley 2 is formatted with code 2 and AnglePrecision, as in
            ' pulley 1's block.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row3
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(2, VBelt(1).ArcOfContact, VBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Pulley 2's correction factor takes the same regionalObj path as pulley 1's, so the
            ' minus sign is normalised here too.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row4
            lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt(1).ArcOfContactCorrectionFactor, "")))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' PitchDiameterFlag2 decides pulley 2's row. Because the shared flag was computed from
            ' all pulleys before pulley 1 was written, pulley 2 gets "-" when only pulley 1 shows
            ' its diameter.
            If PitchDiameterFlag2 = AddAsPerGuide.DoNotAdd Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row5
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt(1).PitchDiameterResult, VBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            ElseIf lIsParameterNotSelected Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row5
                lRows(lRowsIndex).RowValue = "-"
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Outside diameter for pulley 2 reads VBelt(1).OutsideDiameter with code 1 and
            ' LengthPrecision.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row6
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt(1).OutsideDiameter, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Groove angle is the last row of pulley 2's block. For two pulleys, the next row
            ' written belongs to the Pulley Parameters 2 section.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELPullyParameters1_row7
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(2, VBelt(1).GrooveAngle, VBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Pulley 3 parameters
            If Me.VBelt.NumberOfPullys = 3 Then
                ' Pulley 3's block runs the same sequence as the first two but reads VBelt(2). For
                ' two pulleys nothing is written here, so the pulley table ends after pulley 2.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = ControlChars.CrLf & SELPullyParameters1_header2 & " " & 3
                ReDim Preserve lRows(UBound(lRows) + 1)

                ' Speed for pulley 3 follows the shared SpeedFlag. If pulleys 1 and 2 list speed,
                ' pulley 3 lists it as well.
                If SpeedFlag = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters1_row1
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(12, VBelt(2).Speed))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
                If TorqueFlag = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters1_row2
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(59, VBelt(2).Torque))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                ' Arc of contact for pulley 3 is read from VBelt(2).ArcOfContact with code 2 and
                ' AnglePrecision.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row3
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(2, VBelt(2).ArcOfContact, VBelt.UOM.AnglePrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row4
                lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt(2).ArcOfContactCorrectionFactor, "")))
                ReDim Preserve lRows(UBound(lRows) + 1)

                ' Trace with three pulleys: PitchDiameterFlag3 is DoNotAdd and the other two flags
                ' are not. Pulley 3 shows its value, while pulleys 1 and 2 each received a "-" row
                ' earlier.
                If PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters1_row5
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt(2).PitchDiameterResult, VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf lIsParameterNotSelected Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters1_row5
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                ' Outside diameter for pulley 3 is read from VBelt(2).OutsideDiameter with code 1
                ' and LengthPrecision.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row6
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt(2).OutsideDiameter, VBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELPullyParameters1_row7
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(2, VBelt(2).GrooveAngle, VBelt.UOM.AnglePrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Pulley Parameters 2
            lSubSectionLastIndex = UBound(lSubSection)
            ' From here on, rows are grouped by pulley pair rather than by pulley. The section
            ' holds three tables in turn, transmission ratio, centre distance and corrected centre
            ' distance, and all of them share one SubSectionType.
            lSubSection(lSubSectionLastIndex).SubSectionHeading = groupPullyParameters2.Text
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.SubSection_PullyParameters2
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Pulley Parameters 2, Table 1
            lIsParameterNotSelected = False
            ' Two pulleys form one pair, 1 to 2, so this table can hold at most one row.
            If Me.VBelt.NumberOfPullys = 2 Then
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    lIsParameterNotSelected = True
                End If
                ' With two pulleys, the ratio row appears with its value only when
                ' TransmissionRatioFlag_1_2 is DoNotAdd. Otherwise this table adds no row.
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    ' The label names the pulley pair, as row1 text, " 1 ", header2 text, " 2";
                    ' the pair 1 to 3 ends in " 3" instead.
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row1 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.VBelt.TransmissionRatioResult_1_2, "")))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And lIsParameterNotSelected Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row1 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lIsParameterNotSelected = False
                End If
            End If

            ' Trace for three pulleys with TransmissionRatioFlag_1_2 DoNotAdd and
            ' TransmissionRatioFlag_1_3 Add: the flag becomes True, so the table gets "1 2" with
            ' its value, "1 3" with "-" and "2 3" with "-". With neither flag DoNotAdd, the table
            ' is empty.
            If Me.VBelt.NumberOfPullys = 3 Then
                ' For three pulleys, if either the 1-to-2 or the 1-to-3 ratio is shown, the other
                ' one is listed with "-".
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd _
                 Or TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    lIsParameterNotSelected = True
                End If

                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row1 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.VBelt.TransmissionRatioResult_1_2, "")))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And lIsParameterNotSelected Then
                    ' Placeholder for pair 1 to 2, written when only the 1-to-3 ratio is shown.
                    ' Its label text matches the value row exactly.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row1 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
                ' The 1-to-3 ratio comes from TransmissionRatioResult_1_3, and its label ends in "
                ' 3".
                If TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row1 & " 1 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.VBelt.TransmissionRatioResult_1_3, "")))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf TransmissionRatioFlag_1_3 = AddAsPerGuide.Add And lIsParameterNotSelected = True Then
                    ' Placeholder for pair 1 to 3, written when only the 1-to-2 ratio is shown.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row1 & " 1 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
                ' No 2-to-3 ratio is read here. Whenever any ratio row is present, this pair is
                ' listed with "-" so that the table names all three pairs.
                If lIsParameterNotSelected = True Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row1 & " 2 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
                ' Cleared so that nothing carries into the centre distance table.
                lIsParameterNotSelected = False
            End If

            'Pulley Parameters 2, Table 2
            lIsParameterNotSelected = False
            ' VBelt here is the same member as Me.VBelt above.
            If VBelt.NumberOfPullys = 2 Then
                ' Same pattern as the ratio table. With two pulleys only the 1-to-2 centre
                ' distance can appear, with its value, when CenterDistanceFlag_1_2 is DoNotAdd.
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    lIsParameterNotSelected = True
                End If

                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_1_2, VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add And lIsParameterNotSelected Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
            End If

            ' Trace: CenterDistanceFlag_2_3 is DoNotAdd and the other two flags are Add. The flag
            ' becomes True, so the rows come out as "1 2" with "-", "1 3" with "-" and "2 3" with
            ' CenterDistanceResult_2_3. Unlike in the ratio table, pair 2 to 3 has a value of its
            ' own here.
            If VBelt.NumberOfPullys = 3 Then
                ' Showing any of the three centre distances sets the flag. Pairs 1 to 2 and 1 to 3
                ' whose own flag is not DoNotAdd then get a "-" row.
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd _
                    Or CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd _
                    Or CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    lIsParameterNotSelected = True
                End If

                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_1_2, VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add And lIsParameterNotSelected Then
                    ' Placeholder for pair 1 to 2, written when its flag is Add and another pair
                    ' shows a centre distance.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                If CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 1 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_1_3, VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CenterDistanceFlag_1_3 = AddAsPerGuide.Add And lIsParameterNotSelected Then
                    ' Placeholder for pair 1 to 3, under the same rule as the pair above.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 1 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                ' Pair 2 to 3 reads CenterDistanceResult_2_3, formatted with code 1 and
                ' LengthPrecision like the other two pairs.
                If CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 2 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_2_3, VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CenterDistanceFlag_2_3 = AddAsPerGuide.Add And lIsParameterNotSelected Then
                    ' Pair 2 to 3 can also receive "-" when its flag is Add and pair 1 to 2 or 1
                    ' to 3 shows its value.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row2 & " 2 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
                ' Cleared so that nothing carries into the corrected centre distance table.
                lIsParameterNotSelected = False
            End If

            'Pulley paremters 2, Table 3
            lIsParameterNotSelected = False
            ' This table reverses the test used by the first two tables. A pair shows its value
            ' when its flag is Add, and gets "-" when its flag is DoNotAdd and another pair shows
            ' a value.
            If Me.VBelt.NumberOfPullys = 2 Then
                ' The corrected centre distance row is written with its value when this flag
                ' equals 0.
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    lIsParameterNotSelected = True
                End If
                ' With two pulleys, one row is possible, and it is present only when
                ' CorrectedCenterDistanceResultFlag_1_2 is Add.
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, Me.VBelt.CorrectedCenterDistanceResult_1_2, Me.VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And lIsParameterNotSelected = True Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lIsParameterNotSelected = False
                End If
                ' Cleared on the two-pulley path so that the three-pulley block starts from False.
                lIsParameterNotSelected = False
            End If

            ' Trace for three pulleys with only CorrectedCenterDistanceResultFlag_1_3 Add and the
            ' other two DoNotAdd: "1 2" gets "-", "1 3" gets CorrectedCenterDistanceResult_1_3 and
            ' "2 3" gets "-". With all three flags DoNotAdd, the table is empty.
            If Me.VBelt.NumberOfPullys = 3 Then
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add _
                    Or CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add _
                    Or CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                    lIsParameterNotSelected = True
                End If

                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, Me.VBelt.CorrectedCenterDistanceResult_1_2, Me.VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And lIsParameterNotSelected = True Then
                    ' Placeholder for pair 1 to 2, written when its own flag is DoNotAdd and
                    ' another pair's flag is Add.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 1 " & SELPullyParameters2_header2 & " 2"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                If CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 1 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, Me.VBelt.CorrectedCenterDistanceResult_1_3, Me.VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd And lIsParameterNotSelected = True Then
                    ' Placeholder for pair 1 to 3, under the same reversed rule.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 1 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                If CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 2 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, Me.VBelt.CorrectedCenterDistanceResult_2_3, Me.VBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd And lIsParameterNotSelected = True Then
                    ' Placeholder for pair 2 to 3, written when pair 1 to 2 or 1 to 3 shows a
                    ' corrected value.
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELPullyParameters2_row3 & " 2 " & SELPullyParameters2_header2 & " 3"
                    lRows(lRowsIndex).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
                ' Reset after the last pair table. No code after this point reads the flag.
                lIsParameterNotSelected = False
            End If
            ' Pulley Parameters 2 ends

            ' General Results
            'Power
            lSubSectionLastIndex = UBound(lSubSection)
            ' Transmitted power appears only under PowerFlag. The power result and the total power
            ' rating are always listed, all with the same unit code.
            lSubSection(lSubSectionLastIndex).SubSectionHeading = groupGeneralResults.Text
            ' Rows written from here on carry SubSection_GeneralResults. That copied type is the
            ' only thing that separates them from the pair rows just before them in lRows.
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.SubSection_GeneralResults
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Transmitted power uses code 48 with no precision argument, the same code as the two
            ' power rows that follow, so all three print in one unit.
            If PowerFlag = AddAsPerGuide.DoNotAdd Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELGeneralResults_row1
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(48, VBelt.PowerToBeTransmitedResult))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' The power result and the total power rating have no flag test. General Results
            ' therefore holds three to five rows: optional transmitted power, power result, total
            ' power rating, calculated belt pitch length and optional standard pitch length.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELGeneralResults_row2
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(48, VBelt.PowerResult))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELGeneralResults_row3
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(48, VBelt.TotalPowerRatingResult))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Belt parameters
            lRowsIndex = lRowsIndex + 1
            ' The calculated belt pitch length is always listed. The standard pitch length follows
            ' only under BeltPitchLengthFlag.
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELGeneralResults_row4
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.BeltPitchLengthResult, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The standard belt pitch length uses code 1 and LengthPrecision, like the calculated
            ' length above it, so the two print with the same unit and precision.
            If BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELGeneralResults_row5
                lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.StandardBeltPitchLengthResult, VBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Strength Validation
            lSubSectionLastIndex = UBound(lSubSection)
            ' This heading comes from a label rather than a group box, but it is stored the same
            ' way as the other headings.
            lSubSection(lSubSectionLastIndex).SubSectionHeading = lblStrengthValidation.Text
            ' Strength Validation has five rows with no flag tests: theoretical load, two unitless
            ' factors, allowable load and calculated load.
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.SubSection_StrengthValidation
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_row1
            ' Theoretical, allowable and calculated loads use the same unit code as the forces
            ' section. They therefore print in one unit and can be compared with each other
            ' directly.
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.TheoreticalLoad))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_row2
            ' The belt length and belt number correction factors have no unit and are formatted as
            ' plain localised numbers.
            lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt.BeltLengthCorrectionFactor, "")))
            ReDim Preserve lRows(UBound(lRows) + 1)


            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_row3

            lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt.BeltNumberFactor, "")))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_row4
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.AllowableLoad))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_row5
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.CalculatedLoad))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Forces
            lSubSectionLastIndex = UBound(lSubSection)
            ' Forces has seven rows with no flag tests. Six are printed with code 26 and the last
            ' with code 37.
            lSubSection(lSubSectionLastIndex).SubSectionHeading = groupForces.Text
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.SubSection_Forces
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Tangential force is the first of the code 26 values. None of these force rows passes
            ' a precision argument, unlike the length rows.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELForces_row1
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.TangentialForce))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELForces_row2
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.CentrifugalForce))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELForces_row3
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.ForceInTightSideOfBelt))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The value is read from the member named ForceInStackSideOfBelt, formatted with code
            ' 26 like the tight-side force above it.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELForces_row4
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.ForceInStackSideOfBelt))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELForces_row5
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.MinOperationalTension))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The bearing load is the last force printed with code 26, before the velocity row.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELForces_row6
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(26, VBelt.LoadOnBearing))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELForces_row7
            ' Circumferential velocity uses its own unit code, not the force code of the rows
            ' above it.
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(37, VBelt.CircumferentialVelocity))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Dimensions
            lSubSectionLastIndex = UBound(lSubSection)
            ' Dimensions has ten rows with no flag tests. Nine use code 1 with LengthPrecision,
            ' and one uses code 2 with AnglePrecision.
            lSubSection(lSubSectionLastIndex).SubSectionHeading = groupDimensions.Text
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.SubSection_Dimensions
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Dimensions are read from VBelt as a whole, not per pulley. One set of groove and
            ' belt dimensions is listed, whatever the pulley count.
            lRowsIndex = lRowsIndex + 1
            ' SELDimensions_row1 to row10 are paired by position with the VBelt values. A
            ' reordered row must move its label and its value together, or labels and numbers stop
            ' matching.
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row1
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.SheaveWidth, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row2
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.EdgeOfPulley, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row3
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.CenterToCDGrooves, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row4
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.PitchWidthOfGroove, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row5
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.MinDepthOfGroove, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row6
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.MinHeightOfGroove, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row7
            ' The included angle is the only angle in this section and uses AnglePrecision. Every
            ' other dimension uses LengthPrecision.
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(2, VBelt.NominalIncludedAngle, VBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The last three rows describe the belt itself: nominal width, pitch width and nominal
            ' height. All are read from VBelt and not from a pulley entry.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row8
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.NominalWidthOfBelt, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row9
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.PitchWidthOfBelt, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Final row written. lRowsIndex now equals the value handed back through
            ' lRowsLastIndex.
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELDimensions_row10
            lRows(lRowsIndex).RowValue = Convert.ToString(ActiveDocument.UnitsOfMeasure.FormatUnit(1, VBelt.NominalHeightOfBelt, VBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Assigned only here, after every row has been written.
            lRowsLastIndex = lRowsIndex
            ' Exit Sub inside the Try still runs the Finally block before the method returns.
            Exit Sub
        Catch ex As Exception
            ' The exception is discarded, so the caller gets no error. lRowsLastIndex keeps its
            ' value from entry, while the subsections and rows written before the failure stay in
            ' the arrays and both arrays keep their added elements.
            Exit Sub
        Finally
            ' Drops this method's reference to the document on every exit path, including the one
            ' through the Catch.
            ActiveDocument = Nothing
        End Try
    End Sub
#End Region

End Class
End Namespace
