' Turns edits in the two parameter grids and clicks on the form's buttons into changes on the
' shared mColumns model, and sets up the form's strings and drop-down lists. Each grid's
' DataChanged handler reads back the edited cell, picks a branch by the cell's column index and
' converts text to model values through the active Solid Edge document's unit parser. It then
' writes the formatted value back into the cell or rebuilds the whole grid. Every model edit, and
' every OK from the material or options dialogs, disables Create until other code enables it
' again. The coefficient and safety factor arrays filled by the two initialisers feed the
' drop-downs in SELLoads_DataChanged.
Option Strict Off
Option Explicit On

Imports SEERModel.Constants
Imports SEERModel.GlobalVariables
Imports SEERModel.RefLibGUI
Imports SEERModel.ColumnsModule
Imports PriteRa.ColumnCalc
Imports PriteRa.RefLibCalculations
Imports PriteRa
Imports SEERCommon.LocalisationXML
Imports SEERCommon.ReportGenerator
Imports SE.Localization

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Handles an edit in the column parameter grid; On Error Resume Next means a failing step,
    ''' such as no running Solid Edge instance, is skipped and the handler carries on with the next
    ''' statement.
    ''' </summary>
    Private Sub SELColumnParameters_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELColumnParameters.DataChanged

        Dim NewCellValue As Object = Nothing
        Dim ColumnIndex As Object = Nothing
        Dim CellValue As Object = Nothing
        Dim ColumnType As Object = Nothing
        Dim DisplayValue As Object
        Dim DataType As Integer

        On Error Resume Next

        ' Refreshes the grid before the edited cell is read back with GetItem.
        SELColumnParameters.Refresh()


        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SeDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' The active document's UnitsOfMeasure turns typed text into model values and back, so the
        ' handler needs a running Solid Edge session.
        SEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        SeDoc = CType(SEApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        btnCreate.Enabled = False

        ' Fills ColumnType with the cell item type, CellValue with the typed text, ColumnIndex
        ' with the row index that drives the Select Case below, and NewCellValue by reference.
        Call SELColumnParameters.GetItem(e.hItem, e.hColumn, SELVColFmtMask.SELVColFmtCellItemType, ColumnType, vbNullString, CellValue, vbNullString, ColumnIndex, vbNullString, vbNullString, vbNullString, vbNullString, vbNullString, NewCellValue)

        Select Case CInt(CStr(ColumnIndex))

            Case 1

                ' A new section type discards any hole and reloads defaults, and the grid is
                ' rebuilt because each section type shows a different set of rows.
                mColumns.Sections.SectionType = CType(NewCellValue, ColumnSections.eSectionTpe)
                mColumns.Sections.Hole = False
                Call GetDefaultSet()

                Call buildSELColumnParameters()

            Case 2

                ' Column length is parsed with unit type 1 and formatted back the same way, so the
                ' cell shows the normalised text rather than what was typed.
                mColumns.Sections.ColumnLength = SeDoc.UnitsOfMeasure.ParseUnit(1, CStr(CellValue))
                DisplayValue = SeDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.ColumnLength)
                DataType = 5
                Call SELColumnParameters.SetItem(e.hItem, e.hColumn, DataType, 0, 0, DisplayValue, 0, 0, "", 0, 0, 1, 0, ColumnIndex)

            ' These three rows carry the hole toggle; while editing an existing part (EditFlag
            ' set) the toggle leaves the model unchanged and the grid is only rebuilt.
            Case 12, 32, 43
                If EditFlag = False Then
                    ' A cell item type of 7 switches the hole on and seeds its size at half the
                    ' outer size, for example an outside diameter of 40 gives an inside diameter
                    ' of 20.
                    If CInt(ColumnType) = 7 Then
                        mColumns.Sections.Hole = True
                        Select Case mColumns.Sections.SectionType
                            Case ColumnSections.eSectionTpe.Circular
                                ' Sets to middle of OD '
                                mColumns.Sections.InsideDiameter = mColumns.Sections.OutsideDiameter / 2
                            Case ColumnSections.eSectionTpe.Square
                                mColumns.Sections.SlotWidth = mColumns.Sections.Width / 2
                            Case ColumnSections.eSectionTpe.Rectangular
                                mColumns.Sections.SlotWidth = mColumns.Sections.Width / 2
                                mColumns.Sections.SlotHeight = mColumns.Sections.Height / 2
                        End Select
                    Else
                        ' Switching the hole off clears the hole dimensions of the circular,
                        ' square and rectangular sections; the other section types keep no hole
                        ' values here.
                        mColumns.Sections.Hole = False
                        Select Case mColumns.Sections.SectionType
                            Case ColumnSections.eSectionTpe.Circular
                                mColumns.Sections.InsideDiameter = Nothing
                            Case ColumnSections.eSectionTpe.Square
                                mColumns.Sections.SlotWidth = Nothing
                            Case ColumnSections.eSectionTpe.Rectangular
                                mColumns.Sections.SlotWidth = Nothing
                                mColumns.Sections.SlotHeight = Nothing
                        End Select
                    End If
                End If
                Call buildSELColumnParameters()

            ' Every other row is handed to the setter for the current section type together with
            ' the row index and the typed text.
            Case Else
                Select Case mColumns.Sections.SectionType
                    Case ColumnSections.eSectionTpe.Circular
                        Call LetCircularParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.Hexagonal
                        Call LetHexagonalParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.Square
                        Call LetSquareParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.Rectangular
                        Call LetRectangularParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.Triangular
                        Call LetTriangularParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.Trapezoidal
                        Call LetTrapezoidalParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.I_Beam
                        Call LetIBeamParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.L_Beam
                        Call LetLBeamParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)
                    Case ColumnSections.eSectionTpe.C_Channel
                        Call LetCChannelParameters(e.hItem, e.hColumn, CInt(ColumnIndex), CellValue)

                End Select
        End Select

        SEApp = Nothing
        SeDoc = Nothing
        ColumnType = Nothing
        ColumnIndex = Nothing
        CellValue = Nothing
        DisplayValue = Nothing
        NewCellValue = Nothing
        ' Restores single row selection and repaints once the edit has been applied.
        SELColumnParameters.SingleRowSelection() = True
        SELColumnParameters.Refresh()
    End Sub
    ''' <summary>
    ''' Handles an edit in the loads grid with the same read, convert and write-back pattern, and
    ''' with errors skipped through On Error Resume Next.
    ''' </summary>
    Private Sub SELLoads_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELLoads.DataChanged

        Dim ColumnType As Object, ColumnIndex As Object, CellValue As Object, CValue As Object
        Dim DataType As Integer
        Dim NewCellValue As Object
        Dim Curr As Object, IndexFound As Object
        Dim ArrayUBound As Integer

        On Error Resume Next

        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SeDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        SEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        SeDoc = CType(SEApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        btnCreate.Enabled = False

        SELLoads.GetItem(e.hItem, e.hColumn, SELVColFmtMask.SELVColFmtCellItemType, ColumnType, vbNullString, CellValue, vbNullString, ColumnIndex, vbNullString, vbNullString, vbNullString, vbNullString, vbNullString, NewCellValue)

        ' Data type 5 is passed to every SetItem call in this handler.
        DataType = 5

        Select Case CInt(CStr(ColumnIndex))

            Case 1

                ' Axial force goes through unit type 26 and is written back formatted.
                mColumns.MaximumAxialForce = SeDoc.UnitsOfMeasure.ParseUnit(26, CStr(CellValue))
                CValue = SeDoc.UnitsOfMeasure.FormatUnit(26, mColumns.MaximumAxialForce)
                Call SELLoads.SetItem(e.hItem, e.hColumn, DataType, 0, 0, CValue, 0, 0, "", 0, 0, 1, 0, ColumnIndex)

            Case 2
                ' Takes the entry of CellValue picked by NewCellValue, then looks for it in the
                ' coefficient list so the drop-down can be rewritten with that entry selected.
                CValue = CellValue(NewCellValue)
                For Curr = 0 To UBound(CoefficientOfEndConditionArray)
                    If CValue = CoefficientOfEndConditionArray(Curr) Then
                        IndexFound = Curr
                        Exit For
                    End If
                Next Curr
                mColumns.CoefficientOfEndCondition = regionalObj.Get_ValidLocalValue(mColumns.CoefficientOfEndCondition, CellValue(NewCellValue), "")
                ' Passes the whole coefficient array and the found index instead of a single
                ' value, with 2 where the other rows pass 1.
                Call SELLoads.SetItem(e.hItem, e.hColumn, DataType, 0, 0, CoefficientOfEndConditionArray, 0, 0, "", 0, 0, 2, IndexFound, ColumnIndex)

            Case 3
                CValue = CellValue(NewCellValue)
                ' Only values strictly between 1 and 26 are looked up or added to the safety
                ' factor list; any other value still reaches Get_ValidLocalValue below.
                If CValue > 1 And CValue < 26 Then
                    'See if value exists
                    For Curr = 0 To UBound(SafetyFactorArray)
                        If CValue = SafetyFactorArray(Curr) Then
                            IndexFound = Curr
                            Exit For
                        End If
                    Next Curr

                    ' IndexFound stays Nothing when the search finds no match, which is the signal
                    ' to add the value.
                    If IsNothing(IndexFound) Then
                        ArrayUBound = UBound(SafetyFactorArray)
                        ' Adds the value at the end, then sorts numerically and searches again for
                        ' its new position; entering 7 grows the list to ten entries with 7 sorted
                        ' between 6 and 8 at index 7.
                        ReDim Preserve SafetyFactorArray(ArrayUBound + 1)
                        SafetyFactorArray(ArrayUBound + 1) = CellValue(NewCellValue)
                        ' The entries are compared by numeric value, whether they are held as
                        ' strings or as numbers.
                        Array.Sort(SafetyFactorArray, New NumericValueComparer())
                        'Find first instance of the value after it is added to the array
                        For Curr = 0 To UBound(SafetyFactorArray)
                            If CValue = SafetyFactorArray(Curr) Then
                                IndexFound = Curr
                                Exit For
                            End If
                        Next Curr
                    End If
                End If
                ' Get_ValidLocalValue receives the current safety factor together with the new
                ' text.
                mColumns.SafetyFactor = regionalObj.Get_ValidLocalValue(mColumns.SafetyFactor, CellValue(NewCellValue), "")
                CValue = regionalObj.FormatNumber(mColumns.SafetyFactor, "")
                ' The loads grid is rebuilt rather than one cell rewritten, so the grown safety
                ' factor list reaches the drop-down.
                Call buildSELLoads()
            Case 4
                ' Modulus is stored as the parsed value divided by 10^6 and shown as the stored
                ' value divided by 10^-6, that is times 10^6, so a parsed 200000000000 is stored
                ' as 200000 and formats back from 200000000000.
                mColumns.MaterialModulusOfElasticity = SeDoc.UnitsOfMeasure.ParseUnit(27, CStr(CellValue)) / 10 ^ 6
                CValue = SeDoc.UnitsOfMeasure.FormatUnit(27, mColumns.MaterialModulusOfElasticity / 10 ^ -6)
                Call SELLoads.SetItem(e.hItem, e.hColumn, DataType, 0, 0, CValue, 0, 0, "", 0, 0, 1, 0, ColumnIndex)

        End Select

        ' Releases the Solid Edge references and clears the late-bound locals before returning.
        SEApp = Nothing
        SeDoc = Nothing
        ColumnType = Nothing
        ColumnIndex = Nothing
        CellValue = Nothing
        CValue = Nothing
        NewCellValue = Nothing
        Curr = Nothing
        IndexFound = Nothing

        SELLoads.SingleRowSelection() = True

    End Sub

    '        ==============================================================================================
    '        Purpose:     The Material button allows the user to modify the Material Properties
    '        ==============================================================================================
    '        Called By:   This Routine is called by the Click event associated with the Material button
    '                     located in the frmColumns form
    '        ==============================================================================================
    '        Parameters Passed In:  None
    '        ================================================================================================

    Private Sub btnMaterial_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnMaterial.Click
        ' The material dialog is disposed by Using whether or not it returns OK; only OK
        ' invalidates the current Create state.
        Try
            Using MaterialForm As New frmMaterial

                If MaterialForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    btnCreate.Enabled = False
                End If
            End Using
        Catch er As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)

            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shows the failure reasons form and switches back to the design parameters tab.
    ''' </summary>
    Private Sub btnDisplayFailureReasons_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDisplayFailureReasons.Click
        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            OpenDisplayFailReasonsForm(True)

            TabControl1.SelectedTab = TabPage1

            Cursor = System.Windows.Forms.Cursors.Default
        Catch excep As Exception
            'Fix for 201.
            Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(excep.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens the design criteria dialog preset to the current criterion and applies the choice only
    ''' on OK.
    ''' </summary>
    Private Sub btnOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOptions.Click
        Dim ColumnsGuide As New frmColumnsGuide

        Try
            If mColumns.DesignCriteria = 1 Then
                ColumnsGuide.optDesignCriteria1.Select()
            ElseIf Columns.DesignCriteria = 2 Then
                ColumnsGuide.optDesignCriteria2.Select()
            End If

            ColumnsGuide.ShowDialog()

            If ColumnsGuide.DialogResult = System.Windows.Forms.DialogResult.OK Then
                btnCreate.Enabled = False
                ' Criterion 1 enables the material button and criterion 2 disables it, and the
                ' loads grid is rebuilt for the new criterion.
                If ColumnsGuide.optDesignCriteria1.Checked = True Then
                    mColumns.DesignCriteria = 1
                    btnMaterial.Enabled = True
                ElseIf ColumnsGuide.optDesignCriteria2.Checked = True Then
                    mColumns.DesignCriteria = 2
                    btnMaterial.Enabled = False
                End If
                Me.Refresh()
                buildSELLoads()
                Me.Refresh()
                btnCreate.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
        End Try
        ' The dialog is disposed after the Try so it is released whether it returned OK, Cancel or
        ' failed.
        ColumnsGuide.Dispose()

    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Hides the form, creates the part and, in an assembly, places it; the form is closed at the
    ''' end in every case.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click

        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim Doc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim SYncDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Me.Hide()

        Dim SEDoc As Object

        Try
            SEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

            If SEApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                SEDoc = Doc
            ElseIf SEApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                SEDoc = SYncDoc
            End If

            ' Both ordinary and synchronous assemblies take the assembly path; any other active
            ' document only has the part created.
            If SEApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or _
               SEApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                SEDoc = SEApp.ActiveDocument
                Dim PartOccurance As String

                ' CreatePart returns the path of the new part, and an empty string means nothing
                ' is placed.
                PartOccurance = CreatePart()
                If PartOccurance <> "" Then

                    ' Lets pending window messages run before the occurrence is added to the
                    ' assembly.
                    System.Windows.Forms.Application.DoEvents()
                    ' Bypass on edit (Fix for 576)
                    If EditFlag = False Then

                        ' Adds the part once at the origin with no rotation; when editing an
                        ' existing part no new occurrence is added.
                        SEDoc.Occurrences.AddWithTransform(PartOccurance, 0, 0, 0, 0, 0, 0)

                    End If
                End If
            Else
                CreatePart()
            End If

        Catch excep As Exception
            ' The error message is shown only when Solid Edge itself has alerts enabled.
            If SEApp IsNot Nothing AndAlso SEApp.DisplayAlerts = True Then MsgBox(strErrorGeneral, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, ComponentTitle)
        Finally
            SEApp = Nothing
            SEDoc = Nothing
        End Try

        ' Any error raised while closing the form is ignored.
        Try
            Close()
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the form font and the localised captions on tabs, buttons and groups.
    ''' </summary>
    Private Sub SetControlStrings()

        '        ==============================================================================================
        '        Purpose:     This function is used to localise the objects contained in frmColumns with
        '                     appropriate strings
        '        Impacts:     Form Screen interface
        '        ==============================================================================================
        '        Called By:   frmColumns.Load
        '        ==============================================================================================
        '        Parameters Passed In:   None
        '        ================================================================================================

        'this function changes the font of the form
        'not done within the form because font differs when used with different languages etc.

        'setting the form font

        Dim FormFont As New System.Drawing.Font("Arial", 8.25!)
        ' The font is set in code rather than in the designer because the font differs between
        ' languages.
        Font = FormFont

        'setting the form caption
        Text = ComponentTitle

        TabPage1.Text = strDesignParameters
        TabPage2.Text = strCalculatedResults
        btnCalculate.Text = strCalculate
        btnCancel.Text = strCancel
        btnCreate.Text = strCreate
        btnHelp.Text = strHelp
        btnMaterial.Text = strMaterial
        btnHelp.Text = strHelp
        btnOptions.Text = strOptions
        btnSaveAs.Text = strReport

        groupColumnParameters.Text = strColumnParameters
        groupLoads.Text = strLoads
        groupSectionalProperties.Text = strSectionalParameters
        ' The strength validation group has no caption of its own; the label inside it carries the
        ' text.
        groupStrengthValidation.Text = ""
        lblStrengthValidation.Text = strStrengthValidation

    End Sub

    ''' <summary>
    ''' Both initialisers hold the same values. This one stores them as strings, the other as
    ''' numbers, and the element type decides how the lookups compare.
    ''' </summary>
    Private Sub InitilialiseArrays()

        'Fix for 606
        ReDim CoefficientOfEndConditionArray(3)
        CoefficientOfEndConditionArray(0) = "0.5"
        CoefficientOfEndConditionArray(1) = "0.7"
        CoefficientOfEndConditionArray(2) = "1"
        CoefficientOfEndConditionArray(3) = "2"

        ReDim SafetyFactorArray(8)
        SafetyFactorArray(0) = "1.5"
        SafetyFactorArray(1) = "2"
        SafetyFactorArray(2) = "2.5"
        SafetyFactorArray(3) = "3"
        SafetyFactorArray(4) = "4"
        SafetyFactorArray(5) = "5"
        SafetyFactorArray(6) = "6"
        SafetyFactorArray(7) = "8"
        SafetyFactorArray(8) = "10"

    End Sub
    ''' <summary>
    ''' Fills the same four coefficients (upper bound 3) and nine safety factors (upper bound 8) as
    ''' the string version, in ascending order, but as numbers.
    ''' </summary>
    Private Sub InitilialiseArraysCommaDelimiter()

        'Fix for 606
        ReDim CoefficientOfEndConditionArray(3)
        CoefficientOfEndConditionArray(0) = 0.5
        CoefficientOfEndConditionArray(1) = 0.7
        CoefficientOfEndConditionArray(2) = 1
        CoefficientOfEndConditionArray(3) = 2

        ReDim SafetyFactorArray(8)
        SafetyFactorArray(0) = 1.5
        SafetyFactorArray(1) = 2
        SafetyFactorArray(2) = 2.5
        SafetyFactorArray(3) = 3
        SafetyFactorArray(4) = 4
        SafetyFactorArray(5) = 5
        SafetyFactorArray(6) = 6
        SafetyFactorArray(7) = 8
        SafetyFactorArray(8) = 10

    End Sub

    ''' <summary>
    ''' Orders array entries by their numeric value, so "10" sorts after "2" although it would come
    ''' first as text.
    ''' </summary>
    Private Class NumericValueComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' CDbl converts strings using the current culture, and an entry that can't be
            ' converted makes the comparison throw.
            Return CDbl(x).CompareTo(CDbl(y))
        End Function
    End Class
End Class
End Namespace
