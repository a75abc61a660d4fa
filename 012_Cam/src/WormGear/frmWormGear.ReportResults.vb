' Turns the worm gear results held in WormGear into report rows, using the report structures
' imported here. InitializeReportFor_Results appends subsection entries and rows to two arrays
' owned by the caller. Each append writes into the trailing empty slot and then grows the array by
' one, so both arrays always end with a blank element for the next writer. Values with units are
' formatted by the active Solid Edge document's units of measure, and unitless values by
' regionalObj. Rows are skipped according to StdChoosen and the form's row flags, and the caller
' reads lRowsLastIndex to learn where the appended rows end.
Imports SEERCommon.SEERReportClass

Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends five or six subsections and their rows after whatever the caller already holds.
    ''' ReDim Preserve grows both arrays in place, so they must be passed ByRef and must already
    ''' hold at least one element. Writes go to lRows(rowIndex), but growth follows UBound(lRows).
    ''' If lRowsStartIndex equals UBound(lRows), the two stay in step: each write fills the blank
    ''' slot and leaves a new one behind. A smaller start would overwrite rows the caller already
    ''' placed there.
    ''' </summary>
    Private Sub InitializeReportFor_Results( _
ByRef lSubSection() As SubSectionStructure, _
ByRef lRows() As RowStructure, _
ByVal lRowsStartIndex As Integer, _
ByRef lRowsLastIndex As Integer)

        ' Index of the row written most recently. It moves on its own, apart from UBound(lRows),
        ' which only grows.
        Dim rowIndex As Integer
        ' Index of the subsection entry being filled. Every row copies its SubSectionType from
        ' this entry, which is how rows are grouped under headings.
        Dim sectionCount As Integer
        ' Active Solid Edge document, used only for its UnitsOfMeasure formatter.
        Dim seDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' Any failure is passed back to the caller: attaching to Solid Edge, formatting a value or
        ' indexing past an array end. Rows and subsections appended before the failure stay in the
        ' caller's arrays, because they are ByRef, but lRowsLastIndex is left unchanged.
        Try
            ' GetObject with no path attaches to an already running Solid Edge instance. If none
            ' is running it raises, and the Catch passes the error on to the caller. Units are
            ' taken from whatever document is active at this moment, so values follow that
            ' document's unit settings.
            seDoc = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            ' Example: with lRowsStartIndex = 10, rowIndex becomes 9 here, and the first appended
            ' row lands at index 10.
            rowIndex = lRowsStartIndex
            rowIndex -= 1 'to reuse same logic for adding next row

            ' The subsection array ends with a blank slot left by the previous append, so UBound
            ' points at it. The slot is filled here and then a new blank is added. sectionCount
            ' still points at the filled entry after the growth, because ReDim Preserve only adds
            ' at the end.
            sectionCount = UBound(lSubSection)
            ' The heading is the group box caption on the form, so the report uses the same
            ' wording the user sees.
            lSubSection(sectionCount).SubSectionHeading = groupCalculatedResults1.Text
            lSubSection(sectionCount).SubSectionType = SEERCommon.SEERReportClass.SubSection.CalculatedResults1
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' A value of 0 includes the row, and any other value leaves it out. When a row is
            ' skipped, the next included row takes its index, so the rows stay contiguous.
            If CenterDistanceRow = 0 Then
                ' Every row uses the same three steps: advance rowIndex, fill the slot, then grow
                ' lRows by one so a blank slot always follows. Without the ReDim, the next write
                ' would fall one past the end of the array and raise.
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl4_row1
                ' FormatUnit is given a numeric unit type code and the value, and returns the
                ' value as text in the active document's units. Convert.ToString makes sure
                ' RowValue receives a string. Rows for the same kind of quantity pass the same
                ' code; for example, this row and every diameter in the dimensions subsection use
                ' the same code.
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.CenterDistanceOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Same rule as CenterDistanceRow: the row is written only when the flag is 0.
            If AxialModuleRow = 0 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl4_row2
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.AxialModuleOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Normal module, sliding velocity and rubbing speed are written unconditionally, so
            ' this first subsection never has fewer than three rows, and at most has eight.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl4_row3
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.NormalModuleOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)


            ' Power, torque and speed are each written only when their input-row flag equals
            ' rowDecision.DoNotAdd. The three checks are independent, so any mix of them can
            ' appear between normal module and sliding velocity.
            If PowerInputRow = rowDecision.DoNotAdd Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl4_row4
                ' Formatted with the same unit code as NormalPowerRatingOutput in the strength
                ' check, so both power values read in the same units.
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(48, WormGear.PowerOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If TorqueInputRow = rowDecision.DoNotAdd Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl4_row5
                ' Same unit code as both minimum permissible torque rows in the strength check.
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(59, WormGear.TorqueOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If SpeedInputRow = rowDecision.DoNotAdd Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl4_row6
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(12, WormGear.SpeedOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl4_row7
            ' Sliding velocity and rubbing speed share a unit code, so they always appear in
            ' matching units.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(37, WormGear.SlidingVelocityOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl4_row8
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(37, WormGear.RubbingSpeedOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' A new subsection takes the blank slot again. Rows written from here on carry
            ' CalculatedResults2 until the next heading is added.
            sectionCount = UBound(lSubSection)
            lSubSection(sectionCount).SubSectionHeading = groupCalculatedResults2.Text
            lSubSection(sectionCount).SubSectionType = SEERCommon.SEERReportClass.SubSection.CalculatedResults2
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl5_row1
            ' All six force rows in this subsection use the same unit code.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(26, WormGear.NormalForceOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl5_row2
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(26, WormGear.TangetialForceOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' StdChoosen = 1 swaps radial force for separating force. Radial force is written for
            ' every other value and separating force only for 1, so exactly one of them appears,
            ' with thrust force between them.
            If StdChoosen <> 1 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl5_row3
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(26, WormGear.RadialForceOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl5_row4
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(26, WormGear.ThrustForceOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            If StdChoosen = 1 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl5_row5
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(26, WormGear.SeparatingForceOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Equivalent load is written for every standard. Example: with StdChoosen = 1, this
            ' subsection holds normal, tangential, thrust, separating and equivalent load, five
            ' rows.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl5_row6
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(26, WormGear.EquivalentLoadOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The row count here depends on StdChoosen. Example: 1 gives seven rows (power rating,
            ' four bending and deflection rows, location factor, coefficient of friction), 3 gives
            ' seven (power rating, two contact stress rows, four bending and deflection rows), and
            ' 2 or 4 gives nine.
            sectionCount = UBound(lSubSection)
            lSubSection(sectionCount).SubSectionHeading = lblStrengthCheck.Text
            lSubSection(sectionCount).SubSectionType = SEERCommon.SEERReportClass.SubSection.StrengthCheck
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl7_row1
            ' Normal power rating is written for every standard.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(48, WormGear.NormalPowerRatingOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Both minimum permissible torque rows are skipped for StdChoosen 1 and 3. Example:
            ' with StdChoosen = 2 both appear, and with 3 neither does.
            If StdChoosen <> 1 And StdChoosen <> 3 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl7_row2
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(59, WormGear.MinPermissibleTorqueForWearOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Contact stress and allowable contact stress appear for every StdChoosen except 1.
            ' They are checked separately but always appear together.
            If StdChoosen <> 1 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl7_row3
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(27, WormGear.WormGearContactStressOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If StdChoosen <> 1 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl7_row4
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(27, WormGear.AllowableWormGearContactStressOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If StdChoosen <> 1 And StdChoosen <> 3 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl7_row5
                lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(59, WormGear.MinPermissibleTorqueForStrengthOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Worm bending stress, its allowable value, worm deflection and its allowable value
            ' are written for every standard.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl7_row6
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(27, WormGear.WormBendingStressOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl7_row7
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(27, WormGear.AllowableWormBendingStressOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl7_row8
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.WormDeflectionOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl7_row9
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.AllowableWormDeflectionOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' For StdChoosen = 1 only, location factor and coefficient of friction are added. They
            ' have no unit, so they go through regionalObj.FormatNumber with an empty format, and
            ' the text is then passed through Convert_LocalisedNegativeSignToMinus instead of
            ' using FormatUnit.
            If StdChoosen = 1 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl7_row10
                lRows(rowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber((WormGear.LocationFactorForEquivalentLoadOutput), "")))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If StdChoosen = 1 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl7_row11
                lRows(rowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber((WormGear.CoefficientOfFrictionOutput), "")))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Safety factor and efficiency subsection. Its rows carry CalculatedResults4.
            sectionCount = UBound(lSubSection)
            lSubSection(sectionCount).SubSectionHeading = groupCalculatedResults4.Text
            lSubSection(sectionCount).SubSectionType = SEERCommon.SEERReportClass.SubSection.CalculatedResults4
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The pitting safety factor is left out for StdChoosen = 1, as are the contact stress
            ' rows it relates to in the strength check.
            If StdChoosen <> 1 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl6_row1
                ' Safety factors are turned into text with CStr, which follows the current
                ' culture's number format, instead of regionalObj.FormatNumber. The result then
                ' goes through the same negative-sign conversion as the unitless rows above.
                lRows(rowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.FactorOfSafetyForPittingOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Bending and deflection safety factors are written for every standard, so this
            ' subsection has at least two rows.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl6_row2
            lRows(rowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.FactorOfSafetyForBendingOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl6_row3
            lRows(rowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.FactorOfSafetyForDeflectionOutput))
            ReDim Preserve lRows(UBound(lRows) + 1)


            ' The efficiency rows use the same 0-means-include rule as CenterDistanceRow, each
            ' with its own flag. They are formatted with CStr like the safety factors.
            If EfficiencyWithWormDrivingRow = 0 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl6_row4
                lRows(rowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.EfficiencyWithWormDrivingOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If EfficiencyWithWormGearDrivingRow = 0 Then
                rowIndex += 1
                lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                lRows(rowIndex).RowText = SEListControl6_row5
                lRows(rowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.EfficiencyWithWormGearDrivingOutput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Dimensions subsection: a worm half and a worm gear half, each opened by a header
            ' row.
            sectionCount = UBound(lSubSection)
            lSubSection(sectionCount).SubSectionHeading = groupCalculatedDimensions.Text
            lSubSection(sectionCount).SubSectionType = SEERCommon.SEERReportClass.SubSection.CalculatedDimensions
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Header rows carry text only. The leading vbCrLf puts a line break before the label,
            ' and RowValue is never assigned, so the newly grown slot keeps its default value.
            rowIndex += 1 'for the worm header
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = vbCrLf & SEListControl8_header2
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The worm half writes labels SEListControl8_row1 to row20 in order. The worm gear
            ' half reuses the same 20 labels in the same order, so the halves line up label for
            ' label, and changing a label affects both.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row1
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.PitchDiameter_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row2
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.OutsideDiameter_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row3
            ' A hyphen fills labels with no worm value, keeping the row's place in the 20-row
            ' sequence. The worm half uses it for labels 3, 5, 9, 18, 19 and 20; these are among
            ' the labels that get values in the worm gear half.
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row4
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.RootDiameter_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row5
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row6
            ' Lead angle, and the worm gear helix angle below, use a unit code that differs from
            ' the one used for the length rows around them.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(2, WormGear.LeadAngle_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row7
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.TipReliefRadius_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row8
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.RootReliefRadius_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row9
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row10
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.WormAxialPitch_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row11
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.LengthOfWorm_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row12
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.LeadOfWorm_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row13
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.AxialToothThickness_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row14
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.NormalToothThickness_Worm))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Addendum, dedendum and running clearance are read from WormGear fields without the
            ' _Worm suffix, but they are listed under the worm header.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row15
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.WormAddendum))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row16
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.WormDedendum))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row17
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.RunningClearance))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row18
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row19
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row20
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Second header. Every row after it, up to the end of this subsection, describes the
            ' worm gear and still carries CalculatedDimensions.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType 'for the worm gear header
            lRows(rowIndex).RowText = vbCrLf & SEListControl8_header3
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row1
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.PitchDiameter_WormGear))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Label 2 gets a hyphen in this half. The worm gear's outside diameter,
            ' OutsideDiameter_WormGear, is written against label 20 further down.
            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row2
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row3
            ' Base circle diameter is written against label 3, which holds a hyphen in the worm
            ' half.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.BaseCircleDiameter_WormGear))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row4
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.RootDiameter_WormGear))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row5
            ' Helix angle is written against label 5, which holds a hyphen in the worm half. It
            ' uses the same unit code as the worm lead angle.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(2, WormGear.HelixAngle_WormGear))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row6
            ' Labels 6 to 8 and 10 to 17 get hyphens in this half. Together with label 2, that
            ' makes twelve worm gear rows with no value.
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row7
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row8
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row9
            ' Worm gear width is written against label 9, which holds a hyphen in the worm half.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.WormGearWidth_WormGear))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row10
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row11
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row12
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row13
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row14
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row15
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row16
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row17
            lRows(rowIndex).RowValue = "-"
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row18
            ' Labels 18 to 20 get values only in the worm gear half. They come from
            ' RadiusOfWormGearFace, WormGearThroatDiameter and OutsideDiameter_WormGear.
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.RadiusOfWormGearFace))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row19
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.WormGearThroatDiameter))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowIndex += 1
            lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
            lRows(rowIndex).RowText = SEListControl8_row20
            lRows(rowIndex).RowValue = Convert.ToString(seDoc.UnitsOfMeasure.FormatUnit(1, WormGear.OutsideDiameter_WormGear))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The form-factor subsection heading is added for every StdChoosen other than 1, but
            ' rows follow only for 2, 3 and 4. Any other value leaves a heading entry with no rows
            ' under it. The heading text comes from FactorFormCaption, not from a group box
            ' caption.
            If StdChoosen <> 1 Then
                sectionCount = UBound(lSubSection)
                lSubSection(sectionCount).SubSectionHeading = FactorFormCaption
                lSubSection(sectionCount).SubSectionType = SEERCommon.SEERReportClass.SubSection.FormFactors
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)
                ' Standards 2 and 4 share one layout of nine rows. It holds a worm header with two
                ' speed factors, a worm gear header with the same two labels, then zone factor,
                ' temperature safety factor and coefficient of friction.
                If StdChoosen = 2 Or StdChoosen = 4 Then

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    ' Part header for the speed factors. As in the dimensions subsection, only
                    ' RowText is set.
                    lRows(rowIndex).RowText = vbCrLf & FactorForm_Worm
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblSpdFact
                    ' Factor values are formatted by regionalObj.FormatNumber with an empty
                    ' format, then CStr. Unlike the result rows, they are not passed through
                    ' Convert_LocalisedNegativeSignToMinus.
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.SpeedFactorForWear_WormOutput, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblSpdFactStrength
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.SpeedFactorForStrength_WormOutput, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = vbCrLf & FactorForm_WormGear
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblSpdFact
                    ' The worm gear speed factors reuse the worm's two labels; only the source
                    ' fields differ, ending in _WormGearOutput.
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.SpeedFactorForWear_WormGearOutput, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblSpdFactStrength
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.SpeedFactorForStrength_WormGearOutput, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    ' This row has both a leading line break and a value, which sets the shared
                    ' factors apart from the per-part speed factors above.
                    lRows(rowIndex).RowText = vbCrLf & FactorForm_lblZoneFact
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.ZoneFactorOutput, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblTempSafetyFact
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.TemperatureSafetyFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblCoefOfFriction
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.CoeffOfFriction, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                ElseIf StdChoosen = 3 Then

                    ' Standard 3 lists fourteen factors with no part headers. It starts with the
                    ' same temperature safety factor and coefficient of friction fields and labels
                    ' used by standards 2 and 4.
                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblTempSafetyFact
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.TemperatureSafetyFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblCoefOfFriction
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.CoeffOfFriction, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblBendStressFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.BendingStressFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblGeometryFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.GeometryFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblMaterialFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.MaterialFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblRoughnessFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.RoughnessFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblLubricantFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.LubricantFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblVelocityFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.VelocityFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblContStressFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.ContactStressFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblOilFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.OilFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblContRatioFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.ContactRatioFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblFormFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.FormFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblHelixAngleFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.HelixAngleFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)

                    rowIndex += 1
                    lRows(rowIndex).SubSectionType = lSubSection(sectionCount).SubSectionType
                    lRows(rowIndex).RowText = FactorForm_lblLifeFactor
                    lRows(rowIndex).RowValue = CStr(regionalObj.FormatNumber(WormGear.LifeFactor, ""))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
            End If

            ' The index of the last written row is returned, not UBound(lRows), which is one
            ' higher because of the trailing blank slot. Example: with lRowsStartIndex = 10 and 50
            ' rows appended, lRowsLastIndex is 59 and UBound(lRows) is 60. The unconditional rows
            ' guarantee at least one append, so the result is never below lRowsStartIndex.
            lRowsLastIndex = rowIndex
        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its original stack trace.
            Throw
        Finally
            ' Runs on both the normal and the error path, dropping this method's reference to the
            ' Solid Edge document.
            seDoc = Nothing
        End Try
    End Sub
End Class
End Namespace
