' Builds the results part of a synchronous belt report by appending subsection headings and
' label/value rows to two arrays owned by the caller. One method walks fixed groups in a set
' order: per-pulley parameters, pairwise pulley parameters, general results, strength validation,
' factors, belt dimensions and groove dimensions. Values come from the form's SyncBelt object, and
' a set of form flag fields decides which optional rows appear and when a "-" placeholder stands
' in for a value. Values that have a unit type are formatted through the active Solid Edge
' document's units of measure, while counts, ratios and factors go through regionalObj. Both
' arrays grow one element at a time, so the code relies on each array's last element being the
' free slot for the next entry.
Imports EES.clsEES
Imports System.Math
Imports SEERCommon
Imports SEERCommon.DatabaseManager
Imports SEERCommon.Units
Imports SEERModel.PressAngle
Imports SEERModel.PowerPoints
Imports SEERModel.BeltSection
Imports SEERModel.ToothingForSyncBelts
Imports SEERModel.DescriptionDiameterAbbreviations
Imports SEERModel.KDFactor
Imports SEERModel.SyncBeltModel
Imports SEERModel.PulleyOutsideDiameter
Imports SEERModel.BeltThicknesses
Imports SEERModel.BeltLengths
Imports SEERModel.AssemblyType

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

#Region "Initialize Report"
    ''' <summary>
    ''' Fills the results sections in place. lSubSection receives one heading per group, and lRows
    ''' receives every row, each tagged with its group's SubSectionType so that rows can be matched
    ''' to headings. Rows are written from lRowsStartIndex upward, and lRowsLastIndex is set to the
    ''' last row written. The caller must pass lRows with an upper bound of at least
    ''' lRowsStartIndex, and lSubSection with its last slot free. Any exception ends the method at
    ''' once because the Catch is empty: entries written so far stay in the arrays, and
    ''' lRowsLastIndex keeps the value the caller passed in.
    ''' </summary>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERReportClass.SubSectionStructure, _
                                           ByRef lRows() As SEERReportClass.RowStructure, _
                                           ByVal lRowsStartIndex As Integer, _
                                           ByRef lRowsLastIndex As Integer)

        ' Points at the lSubSection slot of the group currently being filled; every row in that
        ' group copies its SubSectionType from this slot.
        Dim index As Integer = 0
        ' Holds the index of the last row written and is increased before each write. It starts
        ' one below lRowsStartIndex, so the first write lands exactly on the start index; for
        ' example, a start index of 10 puts the pulley 1 heading in lRows(10).
        Dim calcResRowCount As Integer = 0
        ' Reused by each optional group. It becomes True when at least one member of the group
        ' will print a computed value, so that the other members get a "-" row and the group keeps
        ' matching lines. It is reset before each group.
        Dim flag As Boolean = False
        Dim objSEApp As SolidEdge.Framework.Interop.Application
        Dim objSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' GetObject with no path attaches to an already running Solid Edge instance. If none
            ' is running, the call raises, the exception is swallowed, and no heading or row is
            ' added.
            objSEApp = GetObject(, "SolidEdge.Application")
            ' Only this document's UnitsOfMeasure is used. Every FormatUnit call passes a unit
            ' type code, and lengths and angles also pass a precision from SyncBelt.UOM.
            objSEDoc = objSEApp.ActiveDocument

            ' Writes the heading into the current last slot, then ReDim Preserve adds a fresh
            ' empty last slot. Every group below opens with the same three steps, so the headings
            ' appear in the report in the order of these blocks.
            index = UBound(lSubSection, 1)
            ' The heading text is read from the Text of the matching form control, so it follows
            ' whatever the form currently shows.
            lSubSection(index).SubSectionHeading = groupPullyParameters.Text
            lSubSection(index).SubSectionType = SEERReportClass.SubSection.SelPullyParameters1
            ReDim Preserve lSubSection(UBound(lSubSection, 1) + 1)

            calcResRowCount = lRowsStartIndex - 1
            flag = False

            ' For two or three pulleys, flag becomes True when at least one pulley's teeth flag is
            ' DoNotAdd, which is the case that prints a computed tooth count. Any other pulley
            ' count leaves flag False, so no teeth placeholders are written.
            If Me.SyncBelt.NumberOfPullys = 2 Then
                If NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.DoNotAdd Or NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.DoNotAdd Then
                    flag = True
                End If
            ElseIf Me.SyncBelt.NumberOfPullys = 3 Then
                ' The three-pulley test also checks pulley 3, whose block is only written further
                ' down when NumberOfPullys is 3.
                If NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.DoNotAdd Or NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.DoNotAdd Or NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd Then
                    flag = True
                End If
            End If

            'Pulley 1
            calcResRowCount = calcResRowCount + 1
            ' The pulley 1 block is always written, whatever NumberOfPullys holds. SyncBelt(0)
            ' supplies its results, so pulley n is read from index n - 1.
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            ' The vbCrLf prefix puts a line break ahead of the heading to separate pulley blocks.
            ' Heading rows set no RowValue.
            lRows(calcResRowCount).RowText = vbCrLf & Me.SELPullyParameters1_header2 & " " & 1
            ' Adds one element after each write so the next pre-incremented index has a slot.
            ' Every row below repeats this increment, fill and grow sequence; without the ReDim,
            ' the next write would go past the end unless the caller's array was already longer.
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            ' Torque and speed each depend on one flag that is shared by all pulleys. These rows
            ' are therefore present for every pulley or for none, and they never get a "-"
            ' placeholder.
            If TorqueFlag = AddAsPerGuide.DoNotAdd Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row1
                ' Torque and speed rows pass no precision argument to FormatUnit, unlike the
                ' length and angle rows.
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(59, Me.SyncBelt(0).TorqueResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            If SpeedFlag = AddAsPerGuide.DoNotAdd Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row2
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(12, Me.SyncBelt(0).SpeedResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            ' The tooth count is printed when this pulley's flag is DoNotAdd. If its flag is Add
            ' but another pulley prints a count, this pulley gets "-" instead. Example with two
            ' pulleys, flag_1 = Add and flag_2 = DoNotAdd: pulley 1 shows "-" and pulley 2 shows
            ' its count. If both flags are Add, neither pulley gets a teeth row.
            If NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.DoNotAdd Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row3
                ' Tooth counts carry no unit type, so they use regionalObj.FormatNumber with an
                ' empty second argument. The text then passes through
                ' Convert_LocalisedNegativeSignToMinus before it is stored.
                lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt(0).NumberOfTeethResult, "")))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            ElseIf NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add And flag Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row3
                ' With this placeholder, once any pulley shows a count, every pulley block keeps a
                ' teeth line in the same position.
                lRows(calcResRowCount).RowValue = "-"
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            ' Pitch diameter, outside diameter and angle of contact are written unconditionally. A
            ' pulley block therefore has between four rows (heading included) and seven.
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row4
            ' Every length in this method uses unit type code 1 together with
            ' SyncBelt.UOM.LengthPrecision.
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt(0).PitchDiameterResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row5
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt(0).OutsideDiameterResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row6
            ' Angles use unit type code 2 with SyncBelt.UOM.AnglePrecision; the tooth and groove
            ' angles later use the same pair.
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(2, Me.SyncBelt(0).AngleOfContactResult, Me.SyncBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            'Pulley 2
            calcResRowCount = calcResRowCount + 1
            ' The pulley 2 block matches pulley 1, reading SyncBelt(1) and
            ' NoOfTeethOnPulleyFlag_2. It is also written whatever NumberOfPullys holds.
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = vbCrLf & Me.SELPullyParameters1_header2 & " " & 2
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            ' TorqueFlag is the same flag tested for pulley 1, so this row matches pulley 1's
            ' choice.
            If TorqueFlag = AddAsPerGuide.DoNotAdd Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row1
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(59, Me.SyncBelt(1).TorqueResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            If SpeedFlag = AddAsPerGuide.DoNotAdd Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row2
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(12, Me.SyncBelt(1).SpeedResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            ' Relies on the flag computed before pulley 1. If only pulley 1 prints a count, pulley
            ' 2 still gets a "-" row when its own flag is Add.
            If NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.DoNotAdd Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row3
                lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt(1).NumberOfTeethResult, "")))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            ElseIf NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.Add And flag Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row3
                lRows(calcResRowCount).RowValue = "-"
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row4
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt(1).PitchDiameterResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row5
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt(1).OutsideDiameterResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row6
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(2, Me.SyncBelt(1).AngleOfContactResult, Me.SyncBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            ' Only this third block depends on the pulley count in this group. With two pulleys it
            ' is skipped, and NoOfTeethOnPulleyFlag_3 was also left out of the flag test.
            If Me.SyncBelt.NumberOfPullys = 3 Then

                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                ' Follows the same layout as the first two blocks, reading SyncBelt(2), so a third
                ' pulley adds four to seven more rows.
                lRows(calcResRowCount).RowText = vbCrLf & Me.SELPullyParameters1_header2 & " " & 3
                ReDim Preserve lRows(UBound(lRows, 1) + 1)

                If TorqueFlag = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row1
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(59, Me.SyncBelt(2).TorqueResult))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                If SpeedFlag = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row2
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(12, Me.SyncBelt(2).SpeedResult))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                ' With three pulleys, a count printed for pulley 1 or 2 alone still gives pulley 3
                ' a "-" when its flag is Add.
                If NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row3
                    lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt(2).NumberOfTeethResult, "")))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row3
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row4
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt(2).PitchDiameterResult, Me.SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)

                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row5
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt(2).OutsideDiameterResult, Me.SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)

                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELPullyParameters1_row6
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(2, Me.SyncBelt(2).AngleOfContactResult, Me.SyncBelt.UOM.AnglePrecision))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            'Pully Parameter 2 Group
            index = UBound(lSubSection, 1)
            ' The second group holds pairwise values: transmission ratio, centre distance and
            ' corrected centre distance. Each label joins a row label, the first pulley number,
            ' SELPullyParameters2_header2 and the second pulley number, such as row1 & " 1 " &
            ' header2 & " 2".
            lSubSection(index).SubSectionHeading = groupPullyParameters2.Text
            lSubSection(index).SubSectionType = SEERReportClass.SubSection.selPullyParameters2
            ReDim Preserve lSubSection(UBound(lSubSection, 1) + 1)

            ' Cleared so that a True left over from the teeth group cannot trigger ratio
            ' placeholders.
            flag = False
            'Transmission Ratio between Pulleys
            If Me.SyncBelt.NumberOfPullys = 2 Then
                ' With two pulleys, only the 1-2 ratio exists, and it is printed when its flag is
                ' DoNotAdd.
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    flag = True
                End If
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row1 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    ' The ratio is unitless, so it is formatted like tooth counts through
                    ' regionalObj instead of FormatUnit.
                    lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.TransmissionRatioResult_1_2, "")))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row1 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                    flag = False
                End If
            End If

            If Me.SyncBelt.NumberOfPullys = 3 Then
                ' With three pulleys, flag is set when the 1-2 or the 1-3 ratio will be printed; a
                ' pair whose flag is Add then shows "-". Example: 1-2 DoNotAdd and 1-3 Add give a
                ' 1-2 value, a 1-3 "-" and a 2-3 "-".
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Or TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    flag = True
                End If

                ' This repeats the two-pulley 1-2 row, but here the "-" branch depends on flag,
                ' which the 1-3 ratio can also set.
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row1 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.TransmissionRatioResult_1_2, "")))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row1 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                ' Reads TransmissionRatioResult_1_3 for the 1-3 pair when its flag is DoNotAdd.
                If TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row1 & " 1 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.TransmissionRatioResult_1_3, "")))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf TransmissionRatioFlag_1_3 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row1 & " 1 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                ' No 2-3 ratio value is read in this method. The 2-3 line is therefore always "-",
                ' and it appears whenever either of the other ratios is printed.
                If flag = True Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row1 & " 2 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                ' Leaves flag False when the three-pulley branch ends; the centre distance group
                ' clears it again before use.
                flag = False

            End If

            'Center Distance Between Pulleys
            flag = False
            ' Centre distance follows the teeth pattern: a pair prints its distance when its flag
            ' is DoNotAdd. With two pulleys, only the 1-2 pair is considered.
            If Me.SyncBelt.NumberOfPullys = 2 Then
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    flag = True
                End If
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    ' Centre distances are lengths, formatted with unit code 1 and the length
                    ' precision, the same as the pulley diameters.
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CenterDistanceResult_1_2, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If
            End If

            If Me.SyncBelt.NumberOfPullys = 3 Then
                ' With three pulleys, flag is True if any of the three pairs will print a
                ' distance, and pairs whose flag is Add then show "-". Example: if only 2-3 is
                ' DoNotAdd, the rows are "-" for 1-2, "-" for 1-3 and the 2-3 distance.
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Or CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd Or CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    flag = True
                End If
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CenterDistanceResult_1_2, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                ' The 1-3 pair reads CenterDistanceResult_1_3 and is labelled with pulley numbers
                ' 1 and 3.
                If CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 1 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CenterDistanceResult_1_3, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CenterDistanceFlag_1_3 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 1 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                ' Unlike the ratio group, the 2-3 pair has its own value and flag here, so it can
                ' show a real distance.
                If CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 2 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CenterDistanceResult_2_3, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CenterDistanceFlag_2_3 = AddAsPerGuide.Add And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row2 & " 2 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                flag = False

            End If

            ' Reset before the corrected centre distances, whose flags work the opposite way.
            flag = False
            'Corrected Center Distance Between Pulleys
            If Me.SyncBelt.NumberOfPullys = 2 Then
                ' The polarity is reversed here. A corrected centre distance is printed when its
                ' flag is Add, and a pair whose flag is DoNotAdd gets "-" only when another pair
                ' prints a value.
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    flag = True
                End If
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CorrectedCenterDistanceResult_1_2, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                    flag = False
                End If
                flag = False
            End If

            If Me.SyncBelt.NumberOfPullys = 3 Then


                ' Example with three pulleys: 1-2 Add with 1-3 and 2-3 DoNotAdd gives a 1-2 value
                ' and "-" for both other pairs. If all three flags are DoNotAdd, no corrected
                ' centre distance rows are written at all.
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Or CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add Or CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                    flag = True
                End If

                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    ' Formatted as a length with unit code 1 and the length precision, like the
                    ' uncorrected distance.
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CorrectedCenterDistanceResult_1_2, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 1 " & Me.SELPullyParameters2_header2 & " 2"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                If CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 1 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CorrectedCenterDistanceResult_1_3, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 1 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                If CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 2 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CorrectedCenterDistanceResult_2_3, Me.SyncBelt.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                ElseIf CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd And flag Then
                    calcResRowCount = calcResRowCount + 1
                    lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                    lRows(calcResRowCount).RowText = Me.SELPullyParameters2_row3 & " 2 " & Me.SELPullyParameters2_header2 & " 3"
                    lRows(calcResRowCount).RowValue = "-"
                    ReDim Preserve lRows(UBound(lRows, 1) + 1)
                End If

                flag = False

            End If

            'General Results Group
            index = UBound(lSubSection, 1)
            ' From this heading onward, no row depends on NumberOfPullys, and each value is read
            ' directly from SyncBelt rather than from a per-pulley entry.
            lSubSection(index).SubSectionHeading = groupGeneralResults.Text
            lSubSection(index).SubSectionType = SEERReportClass.SubSection.selGeneralResults
            ReDim Preserve lSubSection(UBound(lSubSection, 1) + 1)
            ' Power to be Transmitted

            If PowerFlag = AddAsPerGuide.DoNotAdd Then
                ' Power to be transmitted is printed only when PowerFlag is DoNotAdd. Power rows
                ' use unit code 48 with no precision argument.
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELGeneralResults_row1
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(48, Me.SyncBelt.PowerToBeTransmitedResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            'Result
            calcResRowCount = calcResRowCount + 1
            ' Design power is always printed, whatever the flags hold.
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELGeneralResults_row2
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(48, Me.SyncBelt.DesignPowerResult))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            ' The calculated and the standard belt pitch lengths each have their own flag. Unlike
            ' most flags above, they print when the flag is Add, and neither has a "-"
            ' placeholder.
            If CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = SELGeneralResults_row3
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.CalculatedBeltPitchLengthResult, Me.SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            If StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELGeneralResults_row4
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.StandardBeltPitchLengthResult, Me.SyncBelt.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            'Result
            calcResRowCount = calcResRowCount + 1
            ' Circumferential velocity is always printed with unit code 37, and it sits between
            ' the pitch length rows and the belt teeth row.
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = Me.SELGeneralResults_row5
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(37, Me.SyncBelt.CicumferentialValocityResult))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            ' The belt teeth row is governed by CalculatedBeltPitchLengthResultFlag rather than a
            ' flag of its own, so it appears exactly when the calculated pitch length row does.
            If CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELGeneralResults_row6
                lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.NoOfTeethOnBeltResult, "")))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            ' The standard length designation is formatted as a plain number through regionalObj
            ' and printed when its own flag is Add.
            If StandardBeltLengthDesignationResultFlag = AddAsPerGuide.Add Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = Me.SELGeneralResults_row7
                lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.StandardBeltLengthDesignationResult, "")))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            index = UBound(lSubSection, 1)
            ' The strength heading takes its text from lblStrengthValidation instead of a group
            ' control, but the lSubSection handling is the same as for the other groups.
            lSubSection(index).SubSectionHeading = lblStrengthValidation.Text
            lSubSection(index).SubSectionType = SEERReportClass.SubSection.selStrengthValidation
            ReDim Preserve lSubSection(UBound(lSubSection, 1) + 1)
            'Tangential Force
            calcResRowCount = calcResRowCount + 1
            ' Tangential, centrifugal and total tensile force are always printed, all with unit
            ' code 26 and no precision argument.
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELStrengthValidation_row1

            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.TangentialForceResult))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELStrengthValidation_row2
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.CentrifugalForceResult))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELStrengthValidation_row3
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.TotalTensileForceResult))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            'Result
            If StdChoosen = 1 Or StdChoosen = 2 Or StdChoosen = 3 Then

                ' When StdChoosen is 1, 2 or 3, the table, calculated and allowable load rows are
                ' added. When it is 4, the belt power rating row is added instead. Any other value
                ' adds neither, leaving only the three force rows.
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = SELStrengthValidation_row4
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.TableLoadResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)

                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = SELStrengthValidation_row5
                ' The calculated load follows the table load and comes before the allowable load,
                ' so these three values sit together in the report.
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.CalculatedLoadResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)

                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = SELStrengthValidation_row6
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.AllowableLoadResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)

            End If

            If StdChoosen = 4 Then
                calcResRowCount = calcResRowCount + 1
                lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
                lRows(calcResRowCount).RowText = SELStrengthValidation_row7
                ' The power rating uses the same power unit code 48 as the general results rows.
                lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(48, Me.SyncBelt.PowerRatingOfBeltResult))
                ReDim Preserve lRows(UBound(lRows, 1) + 1)
            End If

            'Factor Group
            index = UBound(lSubSection, 1)
            ' The factors group holds teeth in mesh, the teeth in mesh factor and the width
            ' factor. All three are unitless and always printed. Their labels are used in the
            ' order row5, row3, row4, so the report order differs from the label numbering.
            lSubSection(index).SubSectionHeading = groupFactors.Text
            lSubSection(index).SubSectionType = SEERReportClass.SubSection.selFactors
            ReDim Preserve lSubSection(UBound(lSubSection, 1) + 1)
            'Teeth in Mesh
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELFactors_row5
            ' The teeth in mesh value goes through regionalObj like the tooth counts, so it is
            ' printed as a plain number.
            lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.TeethInMeshResult, "")))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELFactors_row3
            lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.TeethInMeshFactorResult, "")))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELFactors_row4
            lRows(calcResRowCount).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(Me.SyncBelt.WidthFactorResult, "")))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            'Belt Dimensions Group
            index = UBound(lSubSection, 1)
            ' The belt dimensions group has seven unconditional rows: six lengths and the tooth
            ' angle.
            lSubSection(index).SubSectionHeading = groupBeltDimensions.Text
            lSubSection(index).SubSectionType = SEERReportClass.SubSection.selBeltDimensions
            ReDim Preserve lSubSection(UBound(lSubSection, 1) + 1)


            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELBeltDimensions_row1
            ' Belt pitch is formatted as a length, like the tooth height, widths and radii that
            ' follow.
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.BeltPitchResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELBeltDimensions_row2
            ' The tooth angle uses the angle code and precision, the same as the angle of contact
            ' rows.
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(2, Me.SyncBelt.ToothAngleResult, Me.SyncBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELBeltDimensions_row3
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.ToothHeightResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELBeltDimensions_row4
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.ToothTopWidthResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELBeltDimensions_row5
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.ToothTopFilletRadiusResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELBeltDimensions_row6
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.ToothRootFilletRadiusResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELBeltDimensions_row7
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.TotalBeltHeightResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)

            'Groove Dimensions group
            index = UBound(lSubSection, 1)
            ' The groove dimensions group has eight unconditional rows: seven lengths and the
            ' groove angle. It is the last group this method writes.
            lSubSection(index).SubSectionHeading = groupGrooveDimensions.Text
            lSubSection(index).SubSectionType = SEERReportClass.SubSection.selGrooveDimensions
            ReDim Preserve lSubSection(UBound(lSubSection, 1) + 1)

            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row1
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.GrooveBottomWidthResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row2
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.GrooveDepthResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row3
            ' The groove angle is the only angle in this group; every other row here is a length.
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(2, Me.SyncBelt.GrooveAngleResult, Me.SyncBelt.UOM.AnglePrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row4
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.MaxInsideRootFilletRadiusResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row5
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.MaxOutsideRootFilletRadiusResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row6
            ' The nominal, flanged and unflanged pulley widths are written one after another, as
            ' the final three rows.
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.NominalPulleyWidthResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row7
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.FlangedPulleyWidthResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)
            'Result
            calcResRowCount = calcResRowCount + 1
            lRows(calcResRowCount).SubSectionType = lSubSection(index).SubSectionType
            lRows(calcResRowCount).RowText = SELGrooveDimensions_row8
            lRows(calcResRowCount).RowValue = Convert.ToString(objSEDoc.UnitsOfMeasure.FormatUnit(1, Me.SyncBelt.UnflangedPulleyWidthResult, Me.SyncBelt.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows, 1) + 1)


            ' The counter now holds the index of the last row written. Worked example: two
            ' pulleys, a start index of 10, every optional flag hiding its row and StdChoosen = 4.
            ' That gives 8 pulley rows, 0 pairwise rows, 2 general rows, 4 strength rows, 3 factor
            ' rows, 7 belt rows and 8 groove rows, 32 rows in all. They fill indexes 10 to 41, so
            ' lRowsLastIndex becomes 41.
            lRowsLastIndex = calcResRowCount

        Catch ex As Exception
        Finally
            ' Finally runs on success and after a swallowed exception alike, so the document
            ' reference is released in both cases.
            objSEDoc = Nothing
        End Try

    End Sub
#End Region

End Class
End Namespace
