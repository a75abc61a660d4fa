Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region "Common variable declarations"

    'SEL Results page strings

    'Buckle check strings for verbosity

    'Fail reasons array used for report generation
#End Region

#Region "Macro generatetd methods"
    ''' <summary>
    ''' Initialise Report Variables for Results
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' Appends two subsections, result dimensions and then strength check, with their rows.
        ' lRowsStartIndex must be a valid index into lRows, normally its last, unused element.
        ' Each row is written into the current slot and lRows is then grown by one, so the array
        ' always ends with one unused element. On success lRowsLastIndex receives the index of the
        ' last row written. On any exception it receives the index of the last row already
        ' written, and the rows and subsections already added stay in the arrays.
        Dim lRowsIndex As Integer
        Dim lSubSectionIndex As Integer
        Dim localApp As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' GetObject with an empty path attaches to a Solid Edge instance that is already running.
        ' If none is running it raises an error, the Catch swallows it, and nothing is added to
        ' the report.
        Try
            'Get the user active document 
            localApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
            ' The last element of lSubSection is the unused slot. It is filled here and a new
            ' unused slot is appended, so the next subsection can again be found through UBound.
            lSubSectionIndex = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = frameResultDimensions.Text
            lSubSection(lSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.SS_SELResultDimensions
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Starts one before the first slot because every row below increments before writing.
            ' Example: with lRowsStartIndex 10, the first row lands in lRows(10).
            lRowsIndex = lRowsStartIndex - 1

            'Result_Dimentions. - Wire Diameter
            If WireDiaFlag = AddRowAsPerGuide.DoNotAddRow Then
                ' Each optional row is written only when its flag equals
                ' AddRowAsPerGuide.DoNotAddRow. Any other value skips the row without using a
                ' slot. Rows are tied to their heading through SubSectionType, not by position.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row1
                ' Every length row passes code 1 together with the user's LengthPrecision, so all
                ' lengths share one unit and one precision.
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.WireDiaResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row2
                ' Dimensionless values are formatted through regionalObj instead of
                ' UnitsOfMeasure, so they carry no unit. The text then goes through
                ' Convert_LocalisedNegativeSignToMinus before it is stored.
                lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(CompressionSpring.SpringIndexResult, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row3
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.OutsideDiameterResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row4
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MeanDiameterResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row5
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.InsideDiameterResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If UnloadedLengthFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row8
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.UnloadedLengthResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' When AssemblyDimensionsInputsFlag is 0, the three assembly lengths follow their own
            ' flags. For any other value all three rows are always written, whatever those flags
            ' hold.
            If AssemblyDimensionsInputsFlag = 0 Then
                If LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELResultDimensions_row9
                    lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtAppliedLoadResult, CompressionSpring.UOM.LengthPrecision)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                If LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELResultDimensions_row10
                    lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtPreloadResult, CompressionSpring.UOM.LengthPrecision)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If

                If RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow Then
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowsIndex).RowText = SELResultDimensions_row11
                    lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.RequiredCompressionResult, CompressionSpring.UOM.LengthPrecision)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
            Else
                'Setting up the row to put Length at Applied Load
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row9 'Length at applied load
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtAppliedLoadResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Setting up the row to put Length at Preload
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row10 'Length at Preload
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtPreloadResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Setting up the row to put Required Compression
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row11 'Required Compression 
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.RequiredCompressionResult, CompressionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If PreloadFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row14
                ' Loads use code 26 and pass no precision argument, unlike the length rows.
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(26, CompressionSpring.PreloadResult)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If AppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELResultDimensions_row15
                lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(26, CompressionSpring.AppliedLoadResult)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Rows from here carry the strength-check SubSectionType. UBound is read again because
            ' the earlier ReDim moved the unused slot one place further.
            lSubSectionIndex = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = lblStrengthCheck.Text
            lSubSection(lSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.SEL_StrengthCheck
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row1 'Pitch of unloaded spring
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.PitchOfUnloadedSspring, CompressionSpring.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row2 'Deflection at preload
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.DeflectionAtPreload, CompressionSpring.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row3 'Total deflection
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.TotalDeflection, CompressionSpring.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Spring Constant
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row4 'Spring Constant
            lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(CompressionSpring.SpringConstant, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Wahl's Stress Factor
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row5
            lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(CompressionSpring.WahlsStressFactor, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Shear Stress At Preload
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row6
            ' Stresses and the available tensile strength use code 27 with no precision argument.
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(27, CompressionSpring.ShearStressAtPreload)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Shear Stress At Applied Load
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row7
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(27, CompressionSpring.ShearStressAtAppliedLoad)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Tensile Strength Available
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row8
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(27, CompressionSpring.TensileStrength)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Permissible Shear Stress
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row9
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(27, CompressionSpring.PermissibleShearStress)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Solid Length
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row10
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.SolidLength, CompressionSpring.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Active Coils' result value
            If ActiveCoilFlag = AddRowAsPerGuide.DoNotAddRow Then
                ' Active coils is the only conditional row in the strength-check section. Every
                ' other row there is written each time.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELStrengths_row11 'Number Of Active Coils
                lRows(lRowsIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(CompressionSpring.ActiveCoilsResult, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Setting up the row to put Space Between Active Coils
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row12 'Space between active coils
            lRows(lRowsIndex).RowValue = localApp.UnitsOfMeasure.FormatUnit(1, CompressionSpring.SpaceBetweenActiveCoils, CompressionSpring.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Setting up the row to put Buckle Check
            lRowsIndex = lRowsIndex + 1
            lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowsIndex).RowText = SELStrengths_row13
            ' BuckleCheckGuide is used directly as an index into ArrayBuckleCheckGuide. A value
            ' outside that array raises an error after all earlier rows are in place, and the
            ' Catch keeps those rows.
            lRows(lRowsIndex).RowValue = ArrayBuckleCheckGuide(CompressionSpring.BuckleCheckGuide)
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsLastIndex = lRowsIndex
            ' Leaving here still runs the Finally block, which drops the reference to the active
            ' document.
            Exit Sub

        Catch ex As Exception
            lRowsLastIndex = UBound(lRows) - 1
        Finally
            localApp = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Initialise Report Variables for Fail Reasons
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' Adds a numbered Failure_Reasons subsection only while btnDisplayFailuerForm is enabled.
        ' Otherwise nothing is added and lRowsLastIndex keeps its incoming value. The same slot
        ' rules apply as in InitializeReportFor_Results: lRowsStartIndex must be a valid index
        ' into lRows, and each row grows lRows by one.
        Dim lSubSectionIndex, lRowsIndex, lLoopCounter As Integer

        Try
            If Me.btnDisplayFailuerForm.Enabled = True Then
                lSubSectionIndex = UBound(lSubSection)
                ' The heading is added before any reason is read. If building or reading
                ' FailReasonStringsForReport fails, the subsection stays in the report with no
                ' rows under it.
                lSubSection(lSubSectionIndex).SubSectionHeading = DisplayFailureFormCaption
                lSubSection(lSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Failure_Reasons
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' The loop below needs FailReasonStringsForReport to be a dimensioned array. If it
                ' is Nothing, UBound raises an error, and the Catch keeps the rows written so far.
                lRowsIndex = lRowsStartIndex - 1

                'Getting the array containing reason for faliure
                OpenDisplayFailReasonsForm(False)
                'Get the Failure::string into report 
                For lLoopCounter = 0 To UBound(FailReasonStringsForReport)
                    'Setting up the row to put Fail Reasons
                    lRowsIndex = lRowsIndex + 1
                    lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    ' The integer is converted to text implicitly, so reasons are numbered from 1
                    ' rather than by the array's zero-based index. Example: three reasons give row
                    ' texts 1, 2 and 3, with values FailReasonStringsForReport(0) to (2).
                    lRows(lRowsIndex).RowText = lLoopCounter + 1 'Fail Reason
                    lRows(lRowsIndex).RowValue = FailReasonStringsForReport(lLoopCounter)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Next lLoopCounter

                lRowsLastIndex = lRowsIndex
            End If

        Catch ex As Exception
            lRowsLastIndex = UBound(lRows) - 1
        End Try
    End Sub
#End Region

#Region "SelList Item clicked event - Not required in Spring macro"
    Private Sub SELInputs_OnItemClicked(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SELInputs.OnItemClicked

    End Sub
    Private Sub SELGeneralParameters_OnItemClicked(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SELGeneralParameters.OnItemClicked

    End Sub
#End Region

End Class
End Namespace
