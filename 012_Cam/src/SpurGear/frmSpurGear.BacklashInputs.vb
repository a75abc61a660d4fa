' Handles edits to the backlash tolerance grid of the spur gear form. Each edited cell is checked
' as a number, converted through the active Solid Edge document's distance units, and stored in
' the matching SpurGear tolerance field. The cell is then shown back in formatted form, and the
' backlash results are recomputed into the output list. Invalid entries are replaced by the
' formatted stored value. Stored values are 1000 times the ParseUnit result and are divided by
' 1000 before every FormatUnit call, so entry and display must keep that scaling together.
Imports SEERCommon
Imports SELISTCTRLXLib
Imports SolidEdge.Framework.Interop
Namespace SpurGear
Partial Class frmSpurGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows 0, 1 and 2 map to center distance, pinion and gear tolerances, and columns 1 and 2 map
    ''' to upper and lower limits. A valid edit in any other cell is reformatted and triggers
    ''' recalculation but updates no field.
    ''' </summary>
    Private Sub DGVBacklashInputs_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DGVBacklashInputs.CellEndEdit
        Dim lSolidEdge As SolidEdge.Framework.Interop.Application
        Dim lSEDoc As SolidEdgeDocument
        Dim lVal As Object

        ' Attaches to a Solid Edge instance that is already running, whose active document
        ' supplies the unit settings.
        lSolidEdge = GetObject(, "SolidEdge.Application")
        lSEDoc = lSolidEdge.ActiveDocument

        ' For example, typing 0.05 passes validation, so ParseUnit receives 50 and its result is
        ' stored. The cell then shows FormatUnit of that result divided by 1000, to 4 places.
        If BacklashInputDGV_Validation(DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value) Then
            'first we must get the text entered and parse it based on current unit settings
            lVal = lSEDoc.UnitsOfMeasure.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value * 1000)
            'Then we can use the get the value to insert it into the appropriate numeric value and format as necessary
            If (e.RowIndex = 0) And (e.ColumnIndex = 1) Then
                SpurGear.CDUpperTol = lSEDoc.UnitsOfMeasure.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value * 1000)
            ElseIf (e.RowIndex = 0) And (e.ColumnIndex = 2) Then
                SpurGear.CDLowerTol = lSEDoc.UnitsOfMeasure.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value * 1000)
            ElseIf (e.RowIndex = 1) And (e.ColumnIndex = 1) Then
                SpurGear.PinionUpperTol = lSEDoc.UnitsOfMeasure.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value * 1000)
            ElseIf (e.RowIndex = 1) And (e.ColumnIndex = 2) Then
                SpurGear.PinionLowerTol = lSEDoc.UnitsOfMeasure.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value * 1000)
            ElseIf (e.RowIndex = 2) And (e.ColumnIndex = 1) Then
                SpurGear.GearUpperTol = lSEDoc.UnitsOfMeasure.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value * 1000)
            ElseIf (e.RowIndex = 2) And (e.ColumnIndex = 2) Then
                SpurGear.GearLowerTol = lSEDoc.UnitsOfMeasure.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value * 1000)
            End If
            'then we must dgv cell to desired contents based on current established unit settings
            DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, lVal / 1000, 4)
            ' Runs only after the field update, so the results use the new tolerance.
            BacklashCalculations()
            Exit Sub
        Else
            ' Rejected text is discarded by rewriting the cell from the stored field, so the grid
            ' shows the values the calculations use.
            If (e.RowIndex = 0) And (e.ColumnIndex = 1) Then
                DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.CDUpperTol / 1000, 4)
            ElseIf (e.RowIndex = 0) And (e.ColumnIndex = 2) Then
                DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.CDLowerTol / 1000, 4)
            ElseIf (e.RowIndex = 1) And (e.ColumnIndex = 1) Then
                DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.PinionUpperTol / 1000, 4)
            ElseIf (e.RowIndex = 1) And (e.ColumnIndex = 2) Then
                DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.PinionLowerTol / 1000, 4)
            ElseIf (e.RowIndex = 2) And (e.ColumnIndex = 1) Then
                DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.GearUpperTol / 1000, 4)
            ElseIf (e.RowIndex = 2) And (e.ColumnIndex = 2) Then
                DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.GearLowerTol / 1000, 4)
            End If
            Exit Sub
        End If
        'give a formatted value in dgv if something isn't entered
        DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, DGVBacklashInputs(e.ColumnIndex, e.RowIndex).Value / 1000, 4)

    End Sub

    ''' <summary>
    ''' Returns True only when the text parses as a Double under the current culture. Empty or
    ''' non-numeric text gives False, and an exception falls through to the default False.
    ''' </summary>
    Private Function BacklashInputDGV_Validation(ByVal lValue As String) As Boolean
        Try
            Dim Number As Double

            If Not Double.TryParse(lValue, Number) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Circular backlash is twice the center distance tolerance times tan of the pressure angle,
    ''' less the summed pinion and gear tolerances. The minimum pairs the lower center distance
    ''' tolerance with the upper tooth tolerances, and the maximum pairs the reverse. PressureAngle
    ''' is used as radians, while HelixAngle is converted from degrees.
    ''' </summary>
    Private Sub BacklashCalculations()
        Try
            Dim lSolidEdge As SolidEdge.Framework.Interop.Application
            Dim lSEDoc As SolidEdgeDocument

            lSolidEdge = GetObject(, "SolidEdge.Application")
            lSEDoc = lSolidEdge.ActiveDocument

            SpurGear.MinimumBcklsCircular = (2.0 * SpurGear.CDLowerTol) * Math.Tan(SpurGear.PressureAngle) - (SpurGear.PinionUpperTol + SpurGear.GearUpperTol)
            SpurGear.MaximumBcklsCircular = (2.0 * SpurGear.CDUpperTol) * Math.Tan(SpurGear.PressureAngle) - (SpurGear.PinionLowerTol + SpurGear.GearLowerTol)
            ' Normal backlash scales circular backlash by cos(helix) times cos(pressure). For
            ' example, CDLowerTol 0.1, pressure 0.349 rad (tan 0.364) and upper tolerances 0.02
            ' and 0.03 give 0.0728 − 0.05 = 0.0228 circular. With helix 0, that becomes 0.0228 ×
            ' 0.940 ≈ 0.0214 normal.
            SpurGear.MinimumBcklsNormal = SpurGear.MinimumBcklsCircular * Math.Cos((SpurGear.HelixAngle * Math.PI) / 180) * Math.Cos(SpurGear.PressureAngle)
            SpurGear.MaximumBcklsNormal = SpurGear.MaximumBcklsCircular * Math.Cos((SpurGear.HelixAngle * Math.PI) / 180) * Math.Cos(SpurGear.PressureAngle)

            ' Output row 0 holds circular and row 1 normal backlash, with subitem 1 for the
            ' minimum and subitem 2 for the maximum. An exception leaves any output text not yet
            ' written unchanged.
            LVBacklashOutput.Items(0).SubItems.Item(1).Text = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.MinimumBcklsCircular / 1000, 4)
            LVBacklashOutput.Items(0).SubItems.Item(2).Text = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.MaximumBcklsCircular / 1000, 4)
            LVBacklashOutput.Items(1).SubItems.Item(1).Text = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.MinimumBcklsNormal / 1000, 4)
            LVBacklashOutput.Items(1).SubItems.Item(2).Text = lSEDoc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, SpurGear.MaximumBcklsNormal / 1000, 4)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows a help topic with this form as owner.
    ''' </summary>
    Private Sub ShowHtmlHelp(ChmHelpFileName As String, HtmlTopicFileName As String)
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

End Class
End Namespace
