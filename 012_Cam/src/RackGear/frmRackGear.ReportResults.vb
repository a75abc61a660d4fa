' Fills a report's subsection and row arrays with the RackGear results, in a fixed order of
' headings and rows, using the SEERReportClass structures. One method does all the work. It
' attaches to the running Solid Edge instance only to borrow the active document's unit settings.
' It then adds subsections one after another and writes rows under each, tagging every row with
' the type of the subsection it sits under. Flag values such as the ...Flag_Res members decide
' whether a row gets a formatted value, a " - " placeholder or nothing, and StdChoosen switches
' many rows and two whole subsections on or off. The caller supplies arrays that already end in a
' free slot and gets back the index of the last row written.
Imports PriteRa
Imports SEERModel

Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Both arrays are passed ByRef because every ReDim Preserve below allocates a new, longer
    ''' array; with ByVal the caller would keep its old, shorter array and lose the headings and
    ''' rows added here. lRowsStartIndex is where the first row is written. lRowsLastIndex is an
    ''' output only: its incoming value is never read and is replaced at the end. Example: starting
    ''' at 5 with 60 rows written, rows land in 5 to 64 and lRowsLastIndex comes back as 64.
    ''' </summary>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, _
                                              ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' li_TempSubSectionIndex always names the most recently opened subsection, and every row
        ' copies its SubSectionType from there, so a row must be written after its heading has
        ' been set.
        Dim li_TempRowIndex, li_TempSubSectionIndex As Integer 'Temporary indexes are use to sort the data as per the sequence.
        ' Only the UnitsOfMeasure of this document is used, to turn values that carry a physical
        ' unit into text; nothing in the document itself is read or changed.
        Dim ActiveSolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' The Catch passes any exception on to the caller, including no running Solid Edge
        ' instance or an index past the end of lRows. The arrays then keep the rows written so
        ' far, and lRowsLastIndex keeps the value it came in with.
        Try
            ' GetObject with an empty path and a ProgID attaches to an already running Solid Edge
            ' process rather than starting one. The result is cast to the interop Application type
            ' to reach ActiveDocument, so all unit formatting below follows whatever document is
            ' active at the moment the report is built.
            ActiveSolidEdgeDocument = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

            ' The row counter starts one below lRowsStartIndex because every row block increments
            ' it before writing, which puts the first row exactly on lRowsStartIndex. Example: a
            ' start of 5 sets the counter to 4, and the first increment makes it 5.
            li_TempRowIndex = lRowsStartIndex - 1
            ''''*******************************LOAD PARAMETERS******************************

            li_TempSubSectionIndex = UBound(lSubSection)
            ' Each subsection is written into the last element of lSubSection, which the caller
            ' must leave empty on entry. The heading text is read from the matching form control
            ' at call time. Example: with UBound 3 on entry, General results fills element 3.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = groupGeneralResults.Text
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.General_results
            ' Growing the array right after filling the slot keeps the rule that its last element
            ' is free, so the next subsection can again write at UBound. When the method returns,
            ' one empty element still trails the filled ones.
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Only the Add value emits the actual-ratio row; AddButDisable and DoNotAdd both drop
            ' it entirely, unlike the rows further down that use a three-way Select Case. With
            ' this row and the product center distance row both present, General results holds 8
            ' rows; with neither, 6.
            If ActualGearRatioFlag_res = RowDecesion.Add Then 'Actual Ratio
                li_TempRowIndex = li_TempRowIndex + 1
                ' Copying the subsection's type onto the row ties the row to its heading.
                ' li_TempSubSectionIndex still points at the General results element, not at the
                ' empty slot added by the ReDim just above.
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELGeneralResults_row1

                ' Unitless values are turned into text by regionalObj.FormatNumber with an empty
                ' format string, and the result is passed through
                ' Convert_LocalisedNegativeSignToMinus before being stored. Every unitless row in
                ' this method goes through this same pair of calls.
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ActualGearRatioResult, ""))
                ' Each written row is followed by growing lRows by one, so the write index and the
                ' array length advance together. Writes stay in range only if lRowsStartIndex is
                ' no greater than UBound(lRows) on entry. Example: with UBound 5 and a start of 5,
                ' the row goes to 5 and the array grows to 6, ready for the next write.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELGeneralResults_row2

            ' Values with a physical unit go through the active document's
            ' UnitsOfMeasure.FormatUnit. The first argument is a unit-type code, the second the
            ' value and the third a precision taken from RackGear.UOM. The resulting text follows
            ' the document's unit settings, not the regional number format used for unitless rows.
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                   1, RackGear.ModuleResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELGeneralResults_row3
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ContactRatioResult, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Like the actual ratio row, this row appears only for Add. Any other flag value
            ' leaves it out and moves every later row down one index.
            If ProductCenterDistanceFlag_Res = RowDecesion.Add Then 'Product Cenetr Distace
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELGeneralResults_row4

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                      1, RackGear.ProductCenterDistanceResult, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELGeneralResults_row5

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                1, RackGear.BaseCircularPitchResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELGeneralResults_row6

            ' This call passes no precision argument, unlike the length rows above that supply
            ' RackGear.UOM.LengthPrecision.
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                 48, RackGear.DesignPowerResult)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELGeneralResults_row7
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus( _
            regionalObj.FormatNumber(RackGear.TotalUnitCorrectionResult, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELGeneralResults_row8

            ' The angle row uses AnglePrecision instead of LengthPrecision. It is the last General
            ' results row; the next subsection starts right after it.
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                2, RackGear.OperatingPressureAngleResult, RackGear.UOM.AnglePrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)



            '''*****************************Calculated Load Parameters*************************************
            li_TempSubSectionIndex = UBound(lSubSection)
            ' A new subsection starts the same way as the first: fill the free last slot, then
            ' grow the array. Both the rack block and the pinion block below are tagged with this
            ' single Calculated_Load_Parameters_Rack type and are told apart only by their header
            ' rows.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = groupCalculatedLoadParameters.Text
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Calculated_Load_Parameters_Rack
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Rack Parameters

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            ' A row whose RowText starts with vbNewLine and that gets no RowValue acts as a
            ' sub-heading inside the subsection; the line break puts it on its own line. Every
            ' rack and pinion header below follows this pattern.
            lRows(li_TempRowIndex).RowText = vbNewLine & SELCalculatedLoadParameters_header2
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            ' From here on, each of these rows is written with its label in all cases; the flag
            ' only decides what goes into RowValue.
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row1

            ' This three-way choice is used for most flag-driven rows. Add stores the formatted
            ' value, AddButDisable stores the " - " placeholder, and DoNotAdd leaves RowValue
            ' unassigned while keeping the labelled row. So, unlike the If blocks in General
            ' results, DoNotAdd here neither removes the row nor shifts later indexes.
            Select Case UnitCorrectionRackFlag_Res
                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus( _
                    regionalObj.FormatNumber(RackGear.UnitCorrectionRackResult, ""))

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                ' Nothing is written for DoNotAdd, so RowValue keeps whatever the new array
                ' element held when ReDim Preserve created it.
                Case RowDecesion.DoNotAdd
            End Select
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row2

            Select Case SpeedRackFlag_Res
                Case RowDecesion.Add

                    ' Rack speed is formatted with unit code 12 and no precision argument. The
                    ' pinion speed row below uses the same call but is not checked against any
                    ' flag.
                    lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                         12, RackGear.SpeedRackResult)

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row3

            Select Case TorqueRackFlag_Res
                Case RowDecesion.Add

                    ' Rack torque is the only value in this method formatted with
                    ' RackGear.UOM.TorquePrecision.
                    lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                          59, RackGear.TorqueRackResult, RackGear.UOM.TorquePrecision)

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row4

            Select Case NumberOfTeethRackFlag_Res
                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus( _
                    regionalObj.FormatNumber(RackGear.NoOfTeethRackResult, ""))

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The face-width row is skipped only when both the rack and the pinion flags are
            ' DoNotAdd. The pinion block repeats the same test, so the two face-width rows are
            ' either both present or both absent. Example: rack Add with pinion DoNotAdd still
            ' emits both rows, and the pinion row gets no value.
            If Not (FaceWidthRackFlag_res = RowDecesion.DoNotAdd And FaceWidthPinionFlag_res = RowDecesion.DoNotAdd) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row5

                ' Inside the guard, the rack's own flag still chooses between the value and the
                ' placeholder.
                Select Case FaceWidthRackFlag_res
                    Case RowDecesion.Add
                        lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                               1, RackGear.FaceWidthRackResult, RackGear.UOM.LengthPrecision)

                    Case RowDecesion.AddButDisable
                        lRows(li_TempRowIndex).RowValue = " - "

                    Case RowDecesion.DoNotAdd
                End Select
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row6

            ' The sixth rack row always shows the placeholder. Its pinion counterpart further down
            ' carries a value, the pinion revolutions, so both blocks end up with the same set of
            ' labels.
            lRows(li_TempRowIndex).RowValue = " - "


            'Pinion Parameters
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' The ReDim just above grows the array for the sixth rack row, so this header goes
            ' into the slot it created. Calculated load ends up with 12 rows when the face-width
            ' rows are left out and 14 when they are present.
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & SELCalculatedLoadParameters_header3
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row1

            Select Case UnitCorrectionPinionFlag_Res
                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus( _
                    regionalObj.FormatNumber(RackGear.UnitCorrectionPinionResult, ""))

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row2

            ' Unlike the rack speed row, the pinion speed is written without consulting any flag,
            ' so it always carries a formatted value.
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                    12, RackGear.SpeedPinionResult)


            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row3


            ' No precision argument is passed here, whereas the rack torque row passes
            ' TorquePrecision.
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                     59, RackGear.TorquePinionResult)
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row4
            Select Case NumberOfTeethPinionFlag_Res
                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus( _
                    regionalObj.FormatNumber(RackGear.NoOfTeethPinionResult, ""))

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' This is the same condition as the rack face-width guard, so this row appears exactly
            ' when the rack one did. The pinion flag then chooses its own value or placeholder.
            If Not (FaceWidthRackFlag_res = RowDecesion.DoNotAdd And FaceWidthPinionFlag_res = RowDecesion.DoNotAdd) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row5

                Select Case FaceWidthPinionFlag_res
                    Case RowDecesion.Add

                        lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                       1, RackGear.FaceWidthPinionResult, RackGear.UOM.LengthPrecision)


                    Case RowDecesion.AddButDisable
                        lRows(li_TempRowIndex).RowValue = " - "

                    Case RowDecesion.DoNotAdd
                End Select
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELCalculatedLoadParameters_row6
            ' Pinion revolutions are unitless, so they go through the regional formatter rather
            ' than FormatUnit. This is the only row under this label that carries a value.
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.RevolutionsPinionResult, ""))

            ReDim Preserve lRows(UBound(lRows) + 1)

            'Strength Validation

            li_TempSubSectionIndex = UBound(lSubSection)
            ' Strength validation has no optional rows: two headers and eight values, ten rows in
            ' every case. The rack block comes first and the pinion block second, with the same
            ' four labels in both.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = lblStrengthValidation.Text
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Strength_Validation
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)


            'Rack Parameters
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & SELStrengthValidation_header2
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row1

            ' The allowable stresses use unit code 27 and no precision argument. The safety
            ' factors between them are unitless and go through the regional formatter.
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
               27, RackGear.AllowableBendingStressRackResult)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row2
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.SaftyFactorInBendingRackResult, ""))

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row3

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                27, RackGear.AllowablePittingStressRackResult)


            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row4
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus( _
                      regionalObj.FormatNumber(RackGear.SaftyFactorInPittingRackRasult, ""))

            ReDim Preserve lRows(UBound(lRows) + 1)

            ''''****************************************''''

            'Pinion Parameters
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            ' This is the second header of the subsection. The four labels below repeat the rack
            ' ones, so only this header tells a reader which part the values belong to.
            lRows(li_TempRowIndex).RowText = vbNewLine & SELStrengthValidation_header3
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row1

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                27, RackGear.AllowableBendingStressPinionResult)


            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row2
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.SaftyFactorInBendingPinionResult, ""))

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row3


            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
               27, RackGear.AllowablePittingStressPinionResult)


            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELStrengthValidation_row4
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus( _
                      regionalObj.FormatNumber(RackGear.SaftyFactorInPittingPinionRasult, ""))


            ReDim Preserve lRows(UBound(lRows) + 1)


            'Forces

            li_TempSubSectionIndex = UBound(lSubSection)
            ' Forces holds four fixed rows plus a resonance speed row that depends on StdChoosen,
            ' so it is four or five rows long.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = GroupForces.Text
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Forces
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)


            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELForces_row1
            ' The three force rows share unit code 26 and no precision. The velocity row below
            ' uses code 37, and the resonance row uses code 12, the same code as the speed rows.
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                    26, RackGear.TangentialForceResult)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELForces_row2
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                   26, RackGear.RadialForceResult)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELForces_row3

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                   26, RackGear.NormalForceResult)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELForces_row4
            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                        37, RackGear.CircumferentialVelocityResult)

            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The resonance speed row is written for every StdChoosen value other than 1. The same
            ' test recurs throughout the advanced subsections and also gates the two gear
            ' parameter subsections at the end.
            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELForces_row5
                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                 12, RackGear.ResonanceSpeedResult)

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If


            'Basic Dimensions
            li_TempSubSectionIndex = UBound(lSubSection)
            ' Basic dimensions has a rack block and a pinion block. Five rows in each block
            ' (sector angle, rectangular length, addendum, dedendum, tooth height) depend on rack
            ' flags, and the pinion block tests those same rack flags. Both blocks therefore have
            ' the same length, from 9 to 14 rows each.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = GroupBasicDimensions.Text
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Basic_Dimensions
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Rack Parameters


            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & SELBasicDimensions_header2
            ReDim Preserve lRows(UBound(lRows) + 1)
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row1

            ' The rack diameters use the three-way choice, so each row is always present; the flag
            ' only picks the value, the placeholder or nothing.
            Select Case BaseDiaRackFlag_Res

                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                        1, RackGear.BaseDiameterRackResult, RackGear.UOM.LengthPrecision)

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd

            End Select

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row2

            Select Case TipDiaRackFlag_Res

                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                 1, RackGear.TipDiameterRackResult, RackGear.UOM.LengthPrecision)

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row3

            Select Case PitchDiaRackFlag_Res

                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                               1, RackGear.PitchDiameterRackResult, RackGear.UOM.LengthPrecision)
                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row4

            Select Case RootDiaRackFlag_Res

                Case RowDecesion.Add
                    lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                              1, RackGear.RootDiameterRackResult, RackGear.UOM.LengthPrecision)

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd


            End Select

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row5

            Select Case WorkingPitchDiaRackFlag_Res

                Case RowDecesion.Add

                    lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                     1, RackGear.WorkingPitchDiameterRackResult, RackGear.UOM.LengthPrecision)

                Case RowDecesion.AddButDisable
                    lRows(li_TempRowIndex).RowValue = " - "

                Case RowDecesion.DoNotAdd
            End Select

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row6

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                 1, RackGear.ToothThicknessRackResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row7
            ' The seventh rack row is always a placeholder. In the pinion block the same label
            ' carries the circular pitch.
            lRows(li_TempRowIndex).RowValue = " - "
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Sector angle is formatted with AnglePrecision, and the row exists only for Add. The
            ' pinion block uses this same flag to add a matching placeholder row.
            If SectorAngleRackFlag_Res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row8

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                        2, RackGear.SectorAngleRackResult, RackGear.UOM.AnglePrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' The rectangular rack length row follows the same rule as sector angle: it is present
            ' only for Add and has a matching pinion placeholder row.
            If RectangularRackLengthFlag_Res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row9


                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                       1, RackGear.RectangularRackLengthResult, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row10

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                            1, RackGear.RootFilletRackResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Addendum, dedendum and tooth height are each added only for Add. Any other flag
            ' value leaves out both this row and its pinion placeholder.
            If AddendumRackFlag_res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row11

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                            1, RackGear.AddendumRackResult, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If DedendumRackFlag_res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row12
                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                        1, RackGear.DedendumRackResult, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If ToothHeightRackFlag_res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row13
                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                  1, RackGear.ToothHeightRackResult, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ''''***************************BASIC DIMENTIONS PINION******************************************

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            ' This is the pinion header. Rows 1 to 7 and row 10 below are written without flag
            ' checks and always carry formatted values, whereas the rack's first five rows went
            ' through their flags.
            lRows(li_TempRowIndex).RowText = vbNewLine & SELBasicDimensions_header3
            ReDim Preserve lRows(UBound(lRows) + 1)
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row1

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                        1, RackGear.BaseDiameterPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row2

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                        1, RackGear.TipDiameterPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row3

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                        1, RackGear.PitchDiameterPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row4

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                        1, RackGear.RootDiameterPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row5

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                         1, RackGear.WorkingPitchDiameterPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row6

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                   1, RackGear.ToothThicknessPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row7

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                   1, RackGear.CircularPitchPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The pinion block tests the rack flag and writes only a placeholder, so it gets a
            ' placeholder row wherever the rack block got a value row for this label.
            If SectorAngleRackFlag_Res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row8
                lRows(li_TempRowIndex).RowValue = " - "

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If RectangularRackLengthFlag_Res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row9
                lRows(li_TempRowIndex).RowValue = " - "

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = SELBasicDimensions_row10

            lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                                  1, RackGear.RootFilletPinionResult, RackGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Addendum, dedendum and tooth height are mirrored the same way: each pinion row is a
            ' placeholder that appears only when the corresponding rack flag is Add.
            If AddendumRackFlag_res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row11

                lRows(li_TempRowIndex).RowValue = " - "

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If DedendumRackFlag_res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row12
                lRows(li_TempRowIndex).RowValue = " - "

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If ToothHeightRackFlag_res = RowDecesion.Add Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = SELBasicDimensions_row13
                lRows(li_TempRowIndex).RowValue = " - "

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempSubSectionIndex = UBound(lSubSection)
            ' The advanced subsections take their headings from caption strings such as
            ' AdvancedFrame1Caption rather than from a control's Text. Unlike the earlier
            ' subsections, they list the pinion before the rack.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = AdvancedFrame1Caption
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Advanced_Rack_Part_1
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'AdvancedDynaFactor
            'AdvancedFaceLoadFact
            'AdvancedTransverseLoadFact

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            ' This pinion header opens the first advanced subsection; its factors follow, then the
            ' rack header and the rack's factors. Each side has two or three rows after its header
            ' depending on StdChoosen, so this subsection is 6 or 8 rows long.
            lRows(li_TempRowIndex).RowText = vbNewLine & AdvancedPinion
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedDynaFactor

            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.DynaFactorPinion, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedFaceLoadFact
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FaceLoadFactorPinion, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The transverse load factor row exists only when StdChoosen is not 1, and the rack
            ' side repeats the same test.
            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedTransverseLoadFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.TransverseLoadFactorPinion, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & AdvancedRack
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedDynaFactor
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.DynaFactorRack, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedFaceLoadFact
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FaceLoadFactorRack, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedTransverseLoadFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.TransverseLoadFactorRack, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempSubSectionIndex = UBound(lSubSection)
            ' In the second advanced subsection, factors that apply to the pair come first with no
            ' header. Pinion and rack headers follow, each with one life factor row. With
            ' StdChoosen equal to 1 that gives 7 rows; otherwise the four gated rows raise it to
            ' 11.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = AdvancedFrame2Caption
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Advanced_Rack_Part_2
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedElasticityFact
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ElasticityFactor, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedZoneFact
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ZoneFactor, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Four consecutive blocks test the same StdChoosen condition, one row each. Their
            ' order here is the order the rows appear in the report, so combining them into one
            ' block must keep that order.
            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedContactRatioFactC
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ContactRatioFactorContact, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedLubricantFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LubricantFactor, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedVelocityFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.VelocityFactor, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedHelixAngleFactC
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.HelixAngleFactorContact, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' The work hardening factor is unconditional and always closes the shared part of this
            ' subsection, just before the pinion header.
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedWorkHardenFact
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.WorkHardenFactor, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & AdvancedPinion

            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedLifeFactC
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorContactPinion, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & AdvancedRack
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedLifeFactC
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorContactRack, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempSubSectionIndex = UBound(lSubSection)
            ' The third advanced subsection has two gated bending factors for the pair, then
            ' pinion and rack blocks. Each block always has a form factor and a life factor, and
            ' adds stress correction and notch factors only when StdChoosen is not 1. That is 6
            ' rows when StdChoosen is 1 and 12 otherwise.
            lSubSection(li_TempSubSectionIndex).SubSectionHeading = AdvancedFrame3Caption
            lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Advanced_Rack_Part_3
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedHelixAngleFactB
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.HelixAngleFactorBending, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedContactRatioFactB
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.ContactRatioFactorBending, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' When StdChoosen is 1, this pinion header is the first row of the subsection, because
            ' both rows above are skipped.
            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & AdvancedPinion
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedFormFact
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FormFactorPinion, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedStressCorrectFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.StressCorrectFactorPinion, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedLifeFactB
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorBendingPinion, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedNotchFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.NotchFactorPinion, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = vbNewLine & AdvancedRack
            ReDim Preserve lRows(UBound(lRows) + 1)

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedFormFact
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.FormFactorRack, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedStressCorrectFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.StressCorrectFactorRack, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            li_TempRowIndex = li_TempRowIndex + 1
            lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
            lRows(li_TempRowIndex).RowText = AdvancedLifeFactB
            lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.LifeFactorBendingRack, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            If (StdChoosen <> 1) Then
                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = AdvancedNotchFact
                lRows(li_TempRowIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(RackGear.NotchFactorRack, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' The two gear parameter subsections are created only inside this block. For
            ' StdChoosen equal to 1, lSubSection gains eight headings in total; otherwise it gains
            ' ten. The block adds nine rows: three in the first subsection and six in the second.
            If (StdChoosen <> 1) Then

                li_TempSubSectionIndex = UBound(lSubSection)
                lSubSection(li_TempSubSectionIndex).SubSectionHeading = GearParamFrame1Caption
                lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Gear_Param_Part_1
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = GearParamFrame1Label1

                ' All seven value rows in this block use unit code 1 with LengthPrecision.
                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                      1, RackGear.LmtDeviationHelixAngle, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)

                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = GearParamFrame1Label2

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                      1, RackGear.LmtDeviationHelixAngleFx, RackGear.UOM.LengthPrecision)


                ReDim Preserve lRows(UBound(lRows) + 1)

                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = GearParamFrame1Label3

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                     1, RackGear.LmtDeviationHelixAngleFy, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)

                ' The second gear parameter subsection is opened inside the same block, so it
                ' never exists without the first.
                li_TempSubSectionIndex = UBound(lSubSection)
                lSubSection(li_TempSubSectionIndex).SubSectionHeading = GearParamFrame2Caption
                lSubSection(li_TempSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Gear_Param_Part_2
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                ' The pinion comes first here and the rack second, each with the same two labels,
                ' matching the order used in the advanced subsections.
                lRows(li_TempRowIndex).RowText = vbNewLine & GearParamPinion
                ReDim Preserve lRows(UBound(lRows) + 1)

                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = GearParamFrame2Label2

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                       1, RackGear.LmtDeviationAxialPitchPinion, RackGear.UOM.LengthPrecision)


                ReDim Preserve lRows(UBound(lRows) + 1)

                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = GearParamFrame2Label3

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                      1, RackGear.LmtDeviationBasicPitchPinion, RackGear.UOM.LengthPrecision)


                ReDim Preserve lRows(UBound(lRows) + 1)


                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = vbNewLine & GearParamRack
                ReDim Preserve lRows(UBound(lRows) + 1)


                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = GearParamFrame2Label2

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                     1, RackGear.LmtDeviationAxialPitchRack, RackGear.UOM.LengthPrecision)


                ReDim Preserve lRows(UBound(lRows) + 1)

                li_TempRowIndex = li_TempRowIndex + 1
                lRows(li_TempRowIndex).SubSectionType = lSubSection(li_TempSubSectionIndex).SubSectionType
                lRows(li_TempRowIndex).RowText = GearParamFrame2Label3

                lRows(li_TempRowIndex).RowValue = ActiveSolidEdgeDocument.UnitsOfMeasure.FormatUnit( _
                                        1, RackGear.LmtDeviationBasicPitchRack, RackGear.UOM.LengthPrecision)

                ReDim Preserve lRows(UBound(lRows) + 1)


            End If

            ' This line runs only when every step above succeeded. It records the index of the
            ' last row written, not the next free one. Because each row grew the array by one,
            ' UBound(lRows) ends one higher. Example: with start 5 and UBound 5 on entry, 60 rows
            ' give lRowsLastIndex 64 and UBound(lRows) 65, so a following batch can start at
            ' lRowsLastIndex + 1.
            lRowsLastIndex = li_TempRowIndex

        Catch excep As Exception
            ' A bare Throw passes on the caught exception object with its original stack trace,
            ' which Throw excep would reset.
            Throw
        Finally
            ' This local reference is cleared on every exit path, including when an exception is
            ' passed on.
            ActiveSolidEdgeDocument = Nothing
        End Try
    End Sub
End Class
End Namespace
