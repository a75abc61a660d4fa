Imports Microsoft.Win32
Imports SEERCommon
Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

#Region "Declaration"

    '/ <summary>
    '/ Initialization of the worm & worm Gear report header.
    '/ </summary>
    '/ -----------------------------------------------------------------------------
    '/ <method>
    '/ Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
    '/ </method>
    '/ -----------------------------------------------------------------------------

    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)

        Dim lApplication As SolidEdge.Framework.Interop.Application
        Dim lSummaryInfo As SolidEdge.Framework.Interop.SummaryInfo

        ' The fixed fields are assigned before the Solid Edge calls. If those calls fail, the
        ' header still carries the strength text, date, user, component and standard.
        Try
            'Assign header as fixed. 
            lReportHeader.StrengthValidation = txtStrengthCheck.Text
            ' This uses the local time at the moment the report is built.
            lReportHeader.DateCreated = Now
            lReportHeader.GeneratedBy = System.Environment.UserName
            lReportHeader.ComponentName = ComponentName
            lReportHeader.Standard = StdChoosen

            If EditFlag = True Then
                Dim lAssDoc As SolidEdge.Assembly.Interop.AssemblyDocument
                Dim lOccurr As SolidEdge.Assembly.Interop.Occurrence
                Dim lFileName As String
                Dim lPartDoc As SolidEdge.Part.Interop.PartDocument

                ' GetObject with no path binds to an already running Solid Edge and fails if none
                ' is running. ActiveDocument must be an assembly for this assignment to succeed.
                lApplication = GetObject(, "SolidEdge.Application")
                lAssDoc = lApplication.ActiveDocument
                ' SelectSet is indexed from 1, so this takes the first selected item. If nothing
                ' is selected, or the item is not an Occurrence, an exception skips the rest of
                ' this branch. FileName, Author and the other document fields are then left as the
                ' caller passed them.
                lOccurr = lAssDoc.SelectSet.Item(1)
                lFileName = lOccurr.OccurrenceFileName
                ' The part file is opened only so its SummaryInfo can be read. It is closed again
                ' below without saving.
                lPartDoc = lApplication.Documents.Open(lFileName)
                lSummaryInfo = lPartDoc.SummaryInfo
                lReportHeader.FileName = lFileName
                lReportHeader.Author = lSummaryInfo.Author
                lReportHeader.Title = lSummaryInfo.Title
                lReportHeader.DocumentNumber = lSummaryInfo.DocumentNumber
                lReportHeader.RevisionNumber = lSummaryInfo.RevisionNumber
                lReportHeader.ProjectName = lSummaryInfo.ProjectName
                ' The dialog takes focus back before the part is closed and the assembly
                ' re-activated.
                Me.Focus()
                ' Closing before re-activating keeps the assembly as the active document. Later
                ' ActiveDocument lookups, such as the one in InitializeReportFor_Inputs, rely on
                ' that.
                lPartDoc.Close(False)
                lAssDoc.Activate()
            Else
                ' When not editing there is no selected part to read, so the document fields are
                ' set blank rather than left holding earlier values.
                lReportHeader.Author = ""
                lReportHeader.FileName = ""
                lReportHeader.Title = ""
                lReportHeader.DocumentNumber = ""
                lReportHeader.RevisionNumber = ""
                lReportHeader.ProjectName = ""
            End If

        Catch ex As Exception
        Finally
            ' Only the references held here are dropped. No document opened above is closed in
            ' this block.
            lSummaryInfo = Nothing
            lApplication = Nothing
        End Try

    End Sub

#End Region

#Region "Display"
    '/ <summary>
    '/ Initialization of the worm & worm Gear report object / structure with input value.
    '/ </summary>
    '/ -----------------------------------------------------------------------------
    '/ <method>
    '/ Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
    '/ </method>
    '/ -----------------------------------------------------------------------------

    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        'Declaration of report objects.
        Dim lSEERDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' Any exception ends the method early and is passed on to the caller. A missing Solid
        ' Edge instance or a grid with fewer than five columns both end up here. The first argument of each
        ' FormatUnit call picks the unit type, and the result follows the active document's unit
        ' settings. Bearing span, pitch point distance and mounting hole diameter share code 1, so
        ' they are always shown in the same unit.
        Try
            Dim lIndexSubSection As Integer
            Dim lIndexRow As Integer

            'Get the active document
            lSEERDoc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

            'Initialisation of the index of rows to insert in the report structure. Set the index to -1 since the row insertion is incremental.
            lIndexRow = lRowsStartIndex
            ' Rows are appended by pre-incrementing this index. It starts one below
            ' lRowsStartIndex, and lRows is grown by one after every write. On entry lRows must
            ' already hold an element at lRowsStartIndex. It always ends with one unused trailing
            ' slot. For example, with lRowsStartIndex = 10 and every optional row included, the
            ' first sub-section fills 10..19, the second 20..25 and the third 26..30, so
            ' lRowsLastIndex becomes 30. With StdChoosen = 1 and every optional flag non-zero,
            ' only 13 rows are written, so lRowsLastIndex becomes 22.
            lIndexRow -= 1

            'Initializing the sub-section number and indexing the number.
            lIndexSubSection = UBound(lSubSection)

            'Assign the sub-section name and type.
            lSubSection(lIndexSubSection).SubSectionHeading = groupDesignParameters1.Text
            ' Each sub-section is written into the current last element, and the array is then
            ' grown by one. The last element is therefore always a spare slot for the next caller.
            ' Rows are tied to their sub-section only through the copied SubSectionType, not
            ' through an index.
            lSubSection(lIndexSubSection).SubSectionType = SEERReportClass.SubSection.HorizontalDockedSubSection

            'Increase the sub-section array upper bound.
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'If Input Power is not blank add this parameter to the report.
            If PowerInputRow = 0 Then
                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl1_row1

                'Assign the parameter value. Format the value in SE unit.
                lRows(lIndexRow).RowValue = Convert.ToString(lSEERDoc.UnitsOfMeasure.FormatUnit(48, WormGear.PowerInput))

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'If Input Speed is not blank add this parameter to the report.
            If SpeedInputRow = 0 Then
                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl1_row2

                'Assign the parameter value. Format the value in SE unit.
                lRows(lIndexRow).RowValue = Convert.ToString(lSEERDoc.UnitsOfMeasure.FormatUnit(12, WormGear.SpeedInput))

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Power, speed and torque rows are added only when their row flag is exactly 0. Any
            ' other flag value leaves that row out, and the rows after it shift up by one index.
            If TorqueInputRow = 0 Then
                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl1_row3

                'Assign the parameter value. Format the value in SE unit.
                lRows(lIndexRow).RowValue = Convert.ToString(lSEERDoc.UnitsOfMeasure.FormatUnit(59, WormGear.TorqueInput))

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl1_row4

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.EfficiencyInput))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl1_row5

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.ServiceFactorInput))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' With StdChoosen = 1 the three running-time rows are skipped. The header records the
            ' same StdChoosen value as Standard. The running period is looked up in
            ' ArrayRunningPeriodInput with the stored value as given. Only the average and total
            ' rows carry a RowUnit.
            If StdChoosen <> 1 Then
                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl1_row6

                'Assign the parameter value.
                lRows(lIndexRow).RowValue = ArrayRunningPeriodInput(WormGear.RunningPeriodInput)

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl1_row7

                'Assign the parameter value.
                lRows(lIndexRow).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.AverageRunningTimeInput))

                'Assign the unit
                lRows(lIndexRow).RowUnit = SEListControl1_row7_unit

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl1_row8

                'Assign the parameter value.
                lRows(lIndexRow).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(WormGear.TotalRunningTimeInput))

                'Assign the unit
                lRows(lIndexRow).RowUnit = SEListControl1_row8_unit

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl1_row9

            'Assign the parameter value. Format the value in SE unit.
            lRows(lIndexRow).RowValue = Convert.ToString(lSEERDoc.UnitsOfMeasure.FormatUnit(1, WormGear.BearingSpan))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl1_row10

            'Assign the parameter value. Format the value in SE unit.
            lRows(lIndexRow).RowValue = Convert.ToString(lSEERDoc.UnitsOfMeasure.FormatUnit(1, WormGear.PitchPointDistanceFromSupport))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)
            'Initializing the sub-section number and indexing the number.
            lIndexSubSection = UBound(lSubSection)

            'Assign the sub-section name and type.
            lSubSection(lIndexSubSection).SubSectionHeading = groupDesignParameters2.Text
            ' The second sub-section is grid style and holds the tooth form, quotient, ratio,
            ' pressure angle, lead direction and mounting hole rows. The quotient and ratio rows
            ' appear only when their flags are 0.
            lSubSection(lIndexSubSection).SubSectionType = SEERReportClass.SubSection.GridStyleSubSection

            'Increase the sub-section array upper bound.
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl2_row1

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = CStr(ArrayToothFormOfWorm(WormGear.ToothFormOfWormInput))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            If WormDiametralQuotientRow = 0 Then
                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl2_row2

                'Assign the parameter value.
                lRows(lIndexRow).RowValue = CStr(WormGear.WormDiametralQuotientInput)

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If TransmissionRatioRow = 0 Then
                'Increate the row index to add this parameter
                lIndexRow += 1

                'Add the sub-section type reference to the rows
                lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

                'Assign the parameter name.
                lRows(lIndexRow).RowText = SEListControl2_row3

                'Assign the parameter value.
                lRows(lIndexRow).RowValue = CStr(WormGear.TransmissionRatioInput)

                'Increase the row array upper bound.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl2_row4

            'Assign the parameter value. Format the value in SE unit.
            lRows(lIndexRow).RowValue = Convert.ToString(lSEERDoc.UnitsOfMeasure.FormatUnit(2, WormGear.PressureAngleInput))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl2_row5

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = CStr(ArrayLeadAngleDirection(WormGear.LeadAngleDirectionInput))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            lRows(lIndexRow).RowText = SEListControl2_row6

            'Assign the parameter value. Format the value in SE unit.
            lRows(lIndexRow).RowValue = Convert.ToString(lSEERDoc.UnitsOfMeasure.FormatUnit(1, WormGear.MountingHoleDiameterInput))

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Initializing the sub-section number and indexing the number.
            lIndexSubSection = UBound(lSubSection)

            'Assign the sub-section name and type.
            lSubSection(lIndexSubSection).SubSectionHeading = groupDesignParameters3.Text
            ' The third sub-section is vertically docked and always holds exactly five rows, taken
            ' from Col1Input to Col5Input.
            lSubSection(lIndexSubSection).SubSectionType = SEERReportClass.SubSection.VerticalDockedSubSection

            'Increase the sub-section array upper bound.
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            If chkUser.Checked Then
                ' Row captions come from the grid's first five column headers, and chkUser.Text is
                ' appended when the box is checked. The grid must have at least five columns.
                lRows(lIndexRow).RowText = DataGridView1.Columns(0).HeaderText + " - " + chkUser.Text
            Else
                lRows(lIndexRow).RowText = DataGridView1.Columns(0).HeaderText
            End If


            'Assign the parameter value.
            lRows(lIndexRow).RowValue = CStr(WormGear.Col1Input)

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            If chkUser.Checked Then
                lRows(lIndexRow).RowText = DataGridView1.Columns(1).HeaderText + " - " + chkUser.Text
            Else
                lRows(lIndexRow).RowText = DataGridView1.Columns(1).HeaderText
            End If

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = CStr(WormGear.Col2Input)

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            If chkUser.Checked Then
                lRows(lIndexRow).RowText = DataGridView1.Columns(2).HeaderText + " - " + chkUser.Text
            Else
                lRows(lIndexRow).RowText = DataGridView1.Columns(2).HeaderText
            End If

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = CStr(WormGear.Col3Input)

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            If chkUser.Checked Then
                lRows(lIndexRow).RowText = DataGridView1.Columns(3).HeaderText + " - " + chkUser.Text
            Else
                lRows(lIndexRow).RowText = DataGridView1.Columns(3).HeaderText
            End If

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = CStr(WormGear.Col4Input)

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Increate the row index to add this parameter
            lIndexRow += 1

            'Add the sub-section type reference to the rows
            lRows(lIndexRow).SubSectionType = lSubSection(lIndexSubSection).SubSectionType

            'Assign the parameter name.
            If chkUser.Checked Then
                lRows(lIndexRow).RowText = DataGridView1.Columns(4).HeaderText + " - " + chkUser.Text
            Else
                lRows(lIndexRow).RowText = DataGridView1.Columns(4).HeaderText
            End If

            'Assign the parameter value.
            lRows(lIndexRow).RowValue = CStr(WormGear.Col5Input)

            'Increase the row array upper bound.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Set the last index
            lRowsLastIndex = lIndexRow


        Catch ex As Exception
            Throw
        Finally
            lSEERDoc = Nothing

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Routine to initialize the report for Material DT.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    ''' <method>
    '''     <name>Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)</name>
    ''' </method>
    ''' -----------------------------------------------------------------------------
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        ' This method has no exception handler, so failures reach the caller. Unlike the other
        ' sections, the heading is blank and the type is MaterialDT.
        Dim lSub As Integer = UBound(lSubSection)
        lSubSection(lSub).SubSectionHeading = ""
        lSubSection(lSub).SubSectionType = SEERReportClass.SubSection.MaterialDT
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        Dim lRow As Integer = lRowsStartIndex
        lRow -= 1

        ' Seven rows are always written here, so lRowsLastIndex ends at lRowsStartIndex + 6. The
        ' same one-spare-slot rule as the input rows applies.
        lRow += 1
        lRows(lRow).SubSectionType = lSubSection(lSub).SubSectionType
        lRows(lRow).RowText = materialMaterialW
        ' Material selections are 1-based, so the value 1 maps to ArrayMaterial(0). A value of 0
        ' would index -1 and throw.
        lRows(lRow).RowValue = ArrayMaterial(WormGear.WormMaterial - 1)
        ReDim Preserve lRows(UBound(lRows) + 1)

        lRow += 1
        lRows(lRow).SubSectionType = lSubSection(lSub).SubSectionType
        lRows(lRow).RowText = materialMaterialW & " " & materialContactStressW
        lRows(lRow).RowValue = WormGear.SurfaceStressFactorSC1
        ReDim Preserve lRows(UBound(lRows) + 1)

        lRow += 1
        lRows(lRow).SubSectionType = lSubSection(lSub).SubSectionType
        lRows(lRow).RowText = materialMaterialW & " " & materialBendingStressW
        lRows(lRow).RowValue = WormGear.BendingStressFactorSB1
        ReDim Preserve lRows(UBound(lRows) + 1)

        lRow += 1
        lRows(lRow).SubSectionType = lSubSection(lSub).SubSectionType
        lRows(lRow).RowText = materialMaterialWG
        ' The worm gear material uses the same 1-based mapping as the worm material above.
        lRows(lRow).RowValue = ArrayMaterial(WormGear.WormGearMaterial - 1)
        ReDim Preserve lRows(UBound(lRows) + 1)

        lRow += 1
        lRows(lRow).SubSectionType = lSubSection(lSub).SubSectionType
        lRows(lRow).RowText = materialMaterialWG & " " & materialContactStressWG
        lRows(lRow).RowValue = WormGear.SurfaceStressFactorSC2
        ReDim Preserve lRows(UBound(lRows) + 1)

        lRow += 1
        lRows(lRow).SubSectionType = lSubSection(lSub).SubSectionType
        lRows(lRow).RowText = materialMaterialWG & " " & materialBendingStressWG
        lRows(lRow).RowValue = WormGear.BendingStressFactorSB2
        ReDim Preserve lRows(UBound(lRows) + 1)


        lRow += 1
        lRows(lRow).SubSectionType = lSubSection(lSub).SubSectionType
        lRows(lRow).RowText = materialMaterialWG & " " & materialTensileStrengthWG
        lRows(lRow).RowValue = WormGear.UltimateTensileStrength
        ReDim Preserve lRows(UBound(lRows) + 1)

        ' This is the index of the last written row, not the array's upper bound, which is one
        ' higher.
        lRowsLastIndex = lRow

    End Sub

End Class
End Namespace
