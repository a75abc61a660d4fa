' Checks proposed column cross-section dimensions against the section's other current dimensions,
' and builds the report for the column form. Each Check function reads the current values from
' mColumns.Sections. It returns the new value when that value keeps the section consistent, and
' the original value otherwise. The Save As button runs StartReportWriting, which has
' InitializeReportClass fill a header and arrays of subsections and rows, passes them to
' SEERReportClass.CreateReport, and then resets FailReasonStringsForReport. In edit mode the
' header step opens the part selected in the active Solid Edge assembly to read its summary
' information.
#Region " Imports"
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Assembly.Interop
Imports SolidEdge.Part.Interop
Imports SELISTCTRLXLib
Imports SEERCommon.SEERHelp
Imports SEERCommon.SEERReportClass
#End Region

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

#End Region

#Region "Module Level Variables and Objects"
#End Region

#Region "Report Helper functions"
    ''' <summary>
    ''' Copies SourceArray into sortedArray without repeats, keeping the order of first appearance
    ''' rather than sorting. SourceArray needs at least one element, because index 0 is read
    ''' unconditionally. Example: {"A","B","A","C"} gives a four-slot array. B lands at 1, the
    ''' second A matches slot 0 and is skipped, C lands at 2, and the final resize leaves
    ''' {"A","B","C"}.
    ''' </summary>
    Private Sub SortFailureStringsnumber(ByVal SourceArray() As String, ByRef sortedArray() As String)
        Dim i, j As Integer
        Dim iIndex As Int16

        ' Sized to match the source so every value fits if none repeat; the unused slots are
        ' trimmed at the end.
        ReDim sortedArray(UBound(SourceArray))
        'store the first value of the Sourse Arry into the desired array
        sortedArray(0) = SourceArray(0)

        ' iIndex is the next free slot, and at the end it is the count of distinct values.
        iIndex = 1
        For i = 1 To UBound(SourceArray)

            ' The search covers the whole array, including slots not yet filled.
            For j = 0 To UBound(sortedArray)
                'if similar value is present in the array exit the loop
                If SourceArray(i) = sortedArray(j) Then Exit For
            Next


            ' j only reaches UBound + 1 when the inner loop ran to the end without Exit For,
            ' meaning no match was found.
            If j = UBound(sortedArray) + 1 Then
                'If similar value is not present in the newly created array then store
                'that value into the newly created array
                sortedArray(iIndex) = SourceArray(i)
                iIndex += 1
            End If

        Next

        'Resizing the newly created and populated array
        ReDim Preserve sortedArray(iIndex - 1)
    End Sub

#End Region

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    ''' <summary>
    ''' Opens the help topic for the selected tab. Any other tab opens nothing, and any error shows
    ''' the generic message.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Select Case TabControl1.SelectedTab.Name

                Case TabPage1.Name
                    ShowHtmlHelp("SEER_Help.chm", "Columns_DesignTab.htm")

                Case TabPage2.Name
                    ShowHtmlHelp("SEER_Help.chm", "Columns_CalcResults.htm")

            End Select
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub

#Region "Verify Input Values"
    ''' <summary>
    ''' Accepts the new flange width only if it exceeds the current web thickness; otherwise the
    ''' original is kept. As in the other Check functions, an exception is swallowed and the
    ''' function then returns 0, the Double default.
    ''' </summary>
    Private Function CheckFlangeWidth(ByVal OriginalFlangeWidth As Double, ByVal NewFlangeWidth As Double) As Double
        Try
            Dim WebThickness As Double = mColumns.Sections.WebThickness
            If NewFlangeWidth > WebThickness Then
                CheckFlangeWidth = NewFlangeWidth
            Else
                CheckFlangeWidth = OriginalFlangeWidth
            End If
        Catch ex As Exception
        End Try
    End Function

    Private Function CheckWebThickness(ByVal OriginalWebThickness As Double, ByVal NewWebThickness As Double) As Double
        Try
            Dim Width As Double = mColumns.Sections.Width
            Dim TopWidth As Double = mColumns.Sections.TopWidth
            If mColumns.Sections.SectionType = ColumnSections.eSectionTpe.I_Beam Then
                If NewWebThickness < Width And NewWebThickness < TopWidth Then
                    CheckWebThickness = NewWebThickness
                Else
                    CheckWebThickness = OriginalWebThickness
                End If
            ElseIf mColumns.Sections.SectionType = ColumnSections.eSectionTpe.L_Beam Or _
                    mColumns.Sections.SectionType = ColumnSections.eSectionTpe.C_Channel Then
                If NewWebThickness < Width Then
                    CheckWebThickness = NewWebThickness
                Else
                    CheckWebThickness = OriginalWebThickness
                End If
            End If

        Catch ex As Exception
        End Try
    End Function

    Private Function CheckHeight(ByVal OriginalHeight As Double, ByVal NewHeight As Double) As Double
        Try
            Dim FlangeThickness As Double = mColumns.Sections.FlangeThickness
            Select Case mColumns.Sections.SectionType
                Case ColumnSections.eSectionTpe.I_Beam, _
                    ColumnSections.eSectionTpe.Pipe, _
                    ColumnSections.eSectionTpe.C_Channel, _
                    ColumnSections.eSectionTpe.BoxTube
                    If NewHeight > (2 * FlangeThickness) Then
                        CheckHeight = NewHeight
                    Else
                        CheckHeight = OriginalHeight
                    End If
                Case ColumnSections.eSectionTpe.L_Beam
                    If NewHeight > FlangeThickness Then
                        CheckHeight = NewHeight
                    Else
                        CheckHeight = OriginalHeight
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Function

    Private Function CheckFlangeThickness(ByVal OriginalFlangeThickness As Double, ByVal NewFlangeThickness As Double) As Double
        Try
            Dim Height As Double = mColumns.Sections.Height
            If mColumns.Sections.SectionType = ColumnSections.eSectionTpe.I_Beam Or _
                mColumns.Sections.SectionType = ColumnSections.eSectionTpe.C_Channel Then
                If NewFlangeThickness < 0.5 * Height Then
                    CheckFlangeThickness = NewFlangeThickness
                Else
                    CheckFlangeThickness = OriginalFlangeThickness
                End If
            ElseIf mColumns.Sections.SectionType = ColumnSections.eSectionTpe.L_Beam Then
                If NewFlangeThickness < Height Then
                    CheckFlangeThickness = NewFlangeThickness
                Else
                    CheckFlangeThickness = OriginalFlangeThickness
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' With Hole set, the outside diameter must exceed the current inside diameter. Without a hole,
    ''' any new value is accepted.
    ''' </summary>
    Private Function CheckOutsideDiameter(ByVal OriginalOutsideDiameter As Double, ByVal NewOutsideDiameter As Double) As Double
        Try
            Dim InsideDiameter As Double = mColumns.Sections.InsideDiameter
            If mColumns.Sections.Hole Then
                If NewOutsideDiameter > InsideDiameter Then
                    CheckOutsideDiameter = NewOutsideDiameter
                Else
                    CheckOutsideDiameter = OriginalOutsideDiameter
                End If
            Else
                CheckOutsideDiameter = NewOutsideDiameter
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' The inside diameter must stay below the current outside diameter. Unlike
    ''' CheckOutsideDiameter, this does not look at the Hole flag.
    ''' </summary>
    Private Function CheckInsideDiameter(ByVal OriginalInsideDiameter As Double, ByVal NewInsideDiameter As Double) As Double
        Try
            Dim OutsideDiameter As Double = mColumns.Sections.OutsideDiameter
            If NewInsideDiameter < OutsideDiameter Then
                CheckInsideDiameter = NewInsideDiameter
            Else
                CheckInsideDiameter = OriginalInsideDiameter
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' With Hole set, the width must exceed SlotWidth; without it, any new width is accepted.
    ''' </summary>
    Private Function CheckWidth_RS(ByVal OriginalWidth As Double, ByVal NewWidth As Double) As Double
        Try
            Dim Slotwidth As Double = mColumns.Sections.SlotWidth
            If mColumns.Sections.Hole Then
                If NewWidth > Slotwidth Then
                    CheckWidth_RS = NewWidth
                Else
                    CheckWidth_RS = OriginalWidth
                End If
            Else
                CheckWidth_RS = NewWidth
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' The cutout width must stay below the section Width, whether or not Hole is set.
    ''' </summary>
    Private Function CheckCutoutWidth_RS(ByVal OriginalCutoutWidth As Double, ByVal NewCutoutWidth As Double) As Double
        Try
            Dim Width As Double = mColumns.Sections.Width
            If NewCutoutWidth < Width Then
                CheckCutoutWidth_RS = NewCutoutWidth
            Else
                CheckCutoutWidth_RS = OriginalCutoutWidth
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' With Hole set, the height must exceed SlotHeight; without it, any new height is accepted.
    ''' </summary>
    Private Function CheckHeight_RS(ByVal OriginalHeight As Double, ByVal NewHeight As Double) As Double
        Try
            Dim SlotHeight As Double = mColumns.Sections.SlotHeight
            If mColumns.Sections.Hole Then
                If NewHeight > SlotHeight Then
                    CheckHeight_RS = NewHeight
                Else
                    CheckHeight_RS = OriginalHeight
                End If
            Else
                CheckHeight_RS = NewHeight
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' The cutout height must stay below the section Height, whether or not Hole is set.
    ''' </summary>
    Private Function CheckCutoutHeight_RS(ByVal OriginalCutoutHeight As Double, ByVal NewCutoutHeight As Double) As Double
        Try
            Dim Height As Double = mColumns.Sections.Height
            If NewCutoutHeight < Height Then
                CheckCutoutHeight_RS = NewCutoutHeight
            Else
                CheckCutoutHeight_RS = OriginalCutoutHeight
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

    Private Sub SELStrengthValidation_OnItemClicked(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SELStrengthValidation.OnItemClicked

    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        StartReportWriting()
    End Sub

    ''' <summary>
    ''' Builds the report data, creates the report, and resets FailReasonStringsForReport so this
    ''' run's failure reasons do not carry into the next. The reset is repeated in the Catch so it
    ''' also happens when building or creating fails.
    ''' </summary>
    Private Sub StartReportWriting()

        Dim ReportGenerator As SEERCommon.SEERReportClass = New SEERCommon.SEERReportClass("DTSEERV19")
        ' These one-element arrays are placeholders that InitializeReportClass replaces through
        ' its ByRef parameters.
        Dim lSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim lRows(0) As SEERCommon.SEERReportClass.RowStructure
        Dim lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

        Try

            InitializeReportClass(lReportHeader, lSubSection, lRows)

            'Create the Report Document
            ReportGenerator.CreateReport(lReportHeader, lSubSection, lRows)

            'Clear String for next report
            ReDim FailReasonStringsForReport(0)

        Catch ex As Exception
            ReDim FailReasonStringsForReport(0)
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the header, subsections and rows in temporary arrays, then copies them out to the
    ''' ByRef parameters.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, _
                                            ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, _
                                            ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)
        ' Starting at -1 makes the first start index, TotalRows + 1, equal to 0. Each builder
        ' receives the next start index and then TotalRows itself, so it can advance the running
        ' count for the builder after it.
        Dim TotalRows As Integer = -1 'We use the row index to track the actual row index
        Dim TempSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim TempRows(0) As SEERCommon.SEERReportClass.RowStructure
        Dim ReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

        Try
            'The Header page/section always gets filled out
            'Column Name, File info, Standards
            InitializeReportFor_Header(ReportHeader)

            'Subsection 1. Inputs 
            InitializeReportFor_Inputs(TempSubSection, TempRows, TotalRows + 1, TotalRows)

            'Subsection 2. Material Table 1 
            InitializeReportFor_MaterialDT(TempSubSection, TempRows, TotalRows + 1, TotalRows)

            'Subsection 3. Material Table 2 
            InitializeReportFor_MaterialSE(TempSubSection, TempRows, TotalRows + 1, TotalRows)

            'Subsection 5. Generic Guide Table
            InitializeReportFor_Guide(TempSubSection, TempRows, TotalRows + 1, TotalRows)

            'Subsection 6. Results table
            InitializeReportFor_Results(TempSubSection, TempRows, TotalRows + 1, TotalRows)

            'Subsection 7. Default Failure Reasons
            InitializeReportFor_FailureReasons(TempSubSection, TempRows, TotalRows + 1, TotalRows)

            ' Each temporary array's final slot is left out. With a temporary UBound of 5 (six
            ' slots), the output is ReDim'd to 0..4 and Array.Copy moves the first five elements.
            ReDim lSubSection(UBound(TempSubSection) - 1)
            ReDim lRows(UBound(TempRows) - 1)

            Array.Copy(TempSubSection, lSubSection, UBound(TempSubSection))
            Array.Copy(TempRows, lRows, UBound(TempRows))

            ' The header is assigned last, so if an earlier step throws, the caller's header is
            ' left as it was and the exception is swallowed.
            lReportHeader = ReportHeader


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the report header from the form text, the current time, the user name, the component
    ''' name and the chosen standard. In edit mode it also reads summary properties of the part
    ''' behind the first selected occurrence; otherwise those fields are cleared.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
        Dim App As SolidEdge.Framework.Interop.Application
        Dim fileInfo As SolidEdge.Framework.Interop.SummaryInfo
        Try
            With lReportHeader
                .StrengthValidation = txtStrengthValidation.Text
                .DateCreated = Now
                .GeneratedBy = System.Environment.UserName
                .ComponentName = modMapStrings.ComponentName
                .Standard = modStartUpStub.StdChoosen
                If EditFlag = True Then
                    ' Attaches to the running Solid Edge instance. The active document is taken as
                    ' an assembly and its first selected item as an occurrence, so an assembly
                    ' with an occurrence selected is required here.
                    App = GetObject(Nothing, "SolidEdge.Application")
                    Dim Assembly As SolidEdge.Assembly.Interop.AssemblyDocument = App.ActiveDocument
                    ' The occurrence's file name is opened as a part document so its SummaryInfo
                    ' can be read.
                    Dim PartFileName As String = CType(Assembly.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                    Dim Part As SolidEdge.Part.Interop.PartDocument = App.Documents.Open(PartFileName)
                    fileInfo = Part.SummaryInfo
                    .FileName = PartFileName
                    .Author = fileInfo.Author
                    .Title = fileInfo.Title
                    .DocumentNumber = fileInfo.DocumentNumber
                    .RevisionNumber = fileInfo.RevisionNumber
                    .ProjectName = fileInfo.ProjectName
                    Me.Focus() 'It is critical to first make the form the active window before the next line
                    ' False closes the part without saving, and the assembly is then activated so
                    ' it becomes the active document again.
                    Part.Close(False)
                    Assembly.Activate()
                Else
                    .Author = ""
                    .FileName = ""
                    .Title = ""
                    .DocumentNumber = ""
                    .RevisionNumber = ""
                    .ProjectName = ""
                End If
            End With
        Catch ex As Exception
        Finally
            ' Releasing the references in Finally covers both the success and failure paths. An
            ' exception is swallowed, leaving whichever header fields were set before it.
            fileInfo = Nothing
            App = Nothing
        End Try
    End Sub

End Class
End Namespace
