' Fills the report's sub-section and row arrays with the column form's results and, when
' available, its failure reasons. Each builder writes its heading into the last slot of the
' sub-section array and then grows that array by one. It writes rows from the given start index,
' grows the row array by one for each row, and hands back the last row index it used, so a later
' builder can continue after it. Stress, length and area values are formatted through the running
' Solid Edge document's units of measure. Plain ratios go through regionalObj.FormatNumber.
#Region "Imports statements"
Imports SEERCommon.SEERReportClass
#End Region

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

#Region "Report related methods"
    'The below procedure is used to initialize the sub section structure for Results sub heading
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure,
                                            ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' Declared outside the Try so the Finally block can drop the reference whether or not the
        ' rows were built.
        Dim lSolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            Dim lRowsIndex As Integer
            Dim lSubSectionIndex As Integer
            ' Attaches to an already running Solid Edge instance. If none is running, GetObject
            ' throws, the empty Catch below absorbs it, no rows are added, and lRowsLastIndex
            ' keeps the caller's value.
            lSolidEdgeDocument = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

            'initialize Row index
            lRowsIndex = lRowsStartIndex
            ' Starts one below the start index because every row block increments before it
            ' writes, so the first row lands exactly on lRowsStartIndex. The caller's lRows must
            ' already have that index in range.
            lRowsIndex = lRowsIndex - 1

            '//--------------------Strength Validation---------------------------->>
            lSubSectionIndex = UBound(lSubSection)

            ' The heading takes the current last slot, and the ReDim that follows opens a fresh
            ' empty slot, so the array ends with one unused entry for the next heading.
            lSubSection(lSubSectionIndex).SubSectionHeading = lblStrengthValidation.Text
            lSubSection(lSubSectionIndex).SubSectionType = SubSection.lStrengthValidationHeading

            'Redim Preserve the SubSection structure array
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Row1: Minimum Yield Strength
            If mColumns.DesignCriteria = 2 Then
                ' The minimum yield strength row is added only when DesignCriteria is 2, so the
                ' strength block has six rows in that case and five otherwise.
                lRowsIndex = lRowsIndex + 1

                ' Tagging each row with its sub-section type is what ties the row to the heading
                ' above it in the report.
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELStrengthValidation_Row6
                ' Code 27 is passed for every stress value in this block, so all the stresses
                ' share one unit format.
                lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                               mColumns.CalculatedMinimumMaterialYieldStrength))
                'REDIM PRESERVE the RowsList
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Row2: Pressure Stress
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_Row1
            lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                           mColumns.PressureStress))
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row3: Rankine Critical Stress
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_Row2
            lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                           mColumns.RankinCriticalStress))
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row4: Euler Critical Stress
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_Row3
            lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                           mColumns.EulerCriticalStress))
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row5: Johnson Critical Stress
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_Row4
            lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                           mColumns.JohnsonCriticalStress))
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row6: Safety Factor
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengthValidation_Row5
            ' The safety factor is a plain number, so it goes through the regional formatter with
            ' an empty unit instead of FormatUnit.
            lRows(lRowsIndex).RowValue = regionalObj.FormatNumber(mColumns.CalculatedSafetyFacor, "")
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            '//===================Strength Validation============================<<

            '//--------------------Sectional Properties--------------------------->>
            lSubSectionIndex = UBound(lSubSection)

            ' Taken from the group box caption so the report heading matches what the form shows.
            lSubSection(lSubSectionIndex).SubSectionHeading = groupSectionalProperties.Text
            lSubSection(lSubSectionIndex).SubSectionType = SubSection.lSectionalPropertiesHeading

            'Redim Preserve the SubSection structure array
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Row1: Reduced Length
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELSectionalProperties_Row1
            ' The same code 1 is used for the radius of gyration below, so both lengths share one
            ' format, while the section area uses 13.
            lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                           mColumns.ReducedLength))
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row2: Section Area
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELSectionalProperties_Row2
            lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(13,
                                                                                           mColumns.Sections.SectionArea))
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row3: Smallest Area Moment of Inertia
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELSectionalProperties_Row3
            ' Moment of inertia is the only row given a separate RowUnit, because its value is
            ' formatted as a bare number.
            lRows(lRowsIndex).RowValue = regionalObj.FormatNumber(mColumns.LeastMomentOfInertia, "")
            lRows(lRowsIndex).RowUnit = strUnitMomentOfInertia
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row4: Smallest Radius of Gyration
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELSectionalProperties_Row4
            lRows(lRowsIndex).RowValue = CStr(lSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                           mColumns.LeastRadiusOfGyration))
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Row5: Slenderness Ratio
            lRowsIndex = lRowsIndex + 1

            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELSectionalProperties_Row5
            ' Like the safety factor, the slenderness ratio carries no unit.
            lRows(lRowsIndex).RowValue = regionalObj.FormatNumber(mColumns.SlendernessRatio, "")
            'REDIM PRESERVE the RowsList
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Worked example: with lRowsStartIndex 10 and DesignCriteria 2, strength rows fill 10
            ' to 15 and sectional rows fill 16 to 20, so 20 is returned. With any other criteria
            ' the result is 19. If lRows started with its upper bound at the start index, its
            ' upper bound ends one past the last row.
            lRowsLastIndex = lRowsIndex
            '//===================Sectional Properties===========================<<
        Catch mExcep As Exception

        Finally
            ' Releases the COM document reference on both the success path and the exception path.
            lSolidEdgeDocument = Nothing
        End Try
    End Sub

    'The below procedure is used to initialize the sub section structure for Failure Reason sub heading
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure,
                                            ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try
            Dim lRowsIndex As Integer
            Dim lSubSectionIndex As Integer

            ' When the failure reasons button is disabled, neither a heading nor rows are added,
            ' and lRowsLastIndex is left as passed in.
            If btnDisplayFailureReasons.Enabled = True Then
                lSubSectionIndex = UBound(lSubSection)
                lSubSection(lSubSectionIndex).SubSectionHeading = DisplayFailureFormCaption
                lSubSection(lSubSectionIndex).SubSectionType = SubSection.lDisplayFailureReasons

                'Redim Preserve the SubSection structure array
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                'initialize Row index
                lRowsIndex = lRowsStartIndex - 1

                Dim FailureRowCounter As Integer
                ' Runs before the loop reads FailReasonStringsForReport, so whatever this call
                ' leaves in that array is what gets reported.
                OpenDisplayFailReasonsForm(False)

                For FailureRowCounter = 0 To UBound(FailReasonStringsForReport)
                    lRowsIndex = lRowsIndex + 1

                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    ' Row text is the 1-based reason number and the value is the reason string.
                    ' For three reasons starting at row 8, rows 8, 9 and 10 are labelled 1, 2 and
                    ' 3, and 10 is returned.
                    lRows(lRowsIndex).RowText = CStr(FailureRowCounter + 1)
                    lRows(lRowsIndex).RowValue = FailReasonStringsForReport(FailureRowCounter)

                    'REDIM PRESERVE the RowsList
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Next FailureRowCounter

                lRowsLastIndex = lRowsIndex
            End If
        Catch mExcep As Exception

        End Try
    End Sub
#End Region


End Class
End Namespace
