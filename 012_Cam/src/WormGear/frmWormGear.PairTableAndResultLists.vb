Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports SEERCommon

Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

    ' The table of standard worm pairs (list 3, DataGridView1) and the result lists 4 to 8, built
    ' like BuildSEList1: the columns, then one row per value, with the rows and values the report
    ' writes (InitializeReportFor_Inputs and _Results), formatted through the active document's
    ' units.

    ''' <summary>
    ''' Fills the table with the rows of the query ChangeQueryForSEList3 makes for the present guide
    ''' and inputs (QueryListControl3). In user mode the table is one editable row holding the typed
    ''' values. With SelectFirstRow (after a new guide choice) the first row is selected and taken as
    ''' the inputs, as a click on it does; otherwise the row holding the current inputs stays selected.
    ''' </summary>
    Private Sub BuildSEList3(ByVal SelectFirstRow As Boolean)
        ' Any exception from the query, the grid or the click handler ends the build in the Catch
        ' below, and the grid keeps whatever columns and rows were added before the failure.
        Try
            Dim Table As New DataTable()
            ' This runs before the adapter is created because the adapter reads QueryListControl3
            ' as ChangeQueryForSEList3 leaves it.
            ChangeQueryForSEList3()
            ' The Using block disposes only the adapter; DbConnection itself is left as it was.
            Using Adapter As New SQLiteDataAdapter(QueryListControl3, DbConnection)
                Adapter.Fill(Table)
            End Using

            ' The grid is unbound first because a data-bound DataGridView does not accept the
            ' manual Rows.Add calls below.
            DataGridView1.DataSource = Nothing
            DataGridView1.Columns.Clear()
            DataGridView1.Rows.Clear()
            ' Each column takes the query's column name as both name and header. NotSortable keeps
            ' rows in query order, so the row index saved in DataGridRowIndex matches the query
            ' row.
            For c As Integer = 0 To Table.Columns.Count - 1
                DataGridView1.Columns.Add(Table.Columns(c).ColumnName, Table.Columns(c).ColumnName)
                DataGridView1.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            ' This is guarded because a query with no columns leaves the grid with none.
            If DataGridView1.Columns.Count > 0 Then DataGridView1.Columns(0).ToolTipText = SEListControl3_ToolTip

            ' The five current model values are compared with each query row below, and in user
            ' mode they are the one editable row.
            Dim Inputs() As Double = {WormGear.Col1Input, WormGear.Col2Input, WormGear.Col3Input, WormGear.Col4Input, WormGear.Col5Input}
            If chkUser.Checked Then
                DataGridView1.ReadOnly = False
                DataGridView1.AllowUserToAddRows = False
                ' Take trims the values to the column count, so three columns show only Col1Input
                ' to Col3Input. Cast(Of Object) is needed because a Double() would otherwise be
                ' passed as a single cell value.
                DataGridView1.Rows.Add(Inputs.Take(DataGridView1.Columns.Count).Cast(Of Object)().ToArray())
                ' This leaves early, before the selection code, so in user mode DataGridRowIndex
                ' keeps its earlier value.
                Exit Sub
            End If

            DataGridView1.ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            ' A value of -1 means no row has matched the current inputs yet.
            Dim Current As Integer = -1
            For Each Row As DataRow In Table.Rows
                Dim Index As Integer = DataGridView1.Rows.Add(Row.ItemArray)
                Dim Same As Boolean = True
                ' Only the first min(columns, 5) cells are compared, with a tolerance of 1e-7, so
                ' 2.5 against a stored 2.50000001 still counts as the same. A null cell makes CDbl
                ' throw, which ends the build in the Catch.
                For c As Integer = 0 To Math.Min(Table.Columns.Count, Inputs.Length) - 1
                    If Math.Abs(CDbl(Row(c)) - Inputs(c)) > 0.0000001 Then Same = False
                Next
                ' When several rows match, the first one is kept.
                If Same AndAlso Current = -1 Then Current = Index
            Next
            ' An empty result leaves nothing selected and leaves DataGridRowIndex unchanged.
            If DataGridView1.Rows.Count = 0 Then Exit Sub

            ' When no row matches, or a new guide asks for it, row 0 is used. The click handler is
            ' called directly, as a click on its first cell would, so that row becomes the inputs.
            If SelectFirstRow OrElse Current = -1 Then
                Current = 0
                DataGridView1_CellClick(DataGridView1, New DataGridViewCellEventArgs(0, 0))
            End If
            ' The selection is cleared first, so only row Current ends up selected.
            DataGridView1.ClearSelection()
            DataGridView1.Rows(Current).Selected = True
            DataGridRowIndex = Current
        Catch ex As Exception
            ' This message always shows, whatever the host's DisplayAlerts setting is.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    ''' <summary>Clears a result list and gives it its column headers.</summary>
    Private Sub StartWormList(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Headers() As String, ByVal Widths() As Short)
        Dim ItemIndex As Object = Nothing
        ' Columns and rows are both removed, so each builder starts from an empty list on every
        ' call.
        List.DeleteAllColumns()
        For c As Integer = 0 To Headers.Length - 1
            ' Column 0 gets column type 8, like the caption column of BuildSEList1, and every
            ' other column gets 0. Widths must have at least as many entries as Headers, or the
            ' indexing throws.
            List.InsertColumn(c, Headers(c), 8198, Widths(c), 0, 0, 0, If(c = 0, 8, 0), ItemIndex)
        Next
        List.DeleteAllItems()
    End Sub

    ''' <summary>Adds a read-only row: its caption and one value per further column.</summary>
    Private Sub AddWormRow(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Caption As String, ByVal ParamArray Values() As String)
        ' Rows are added with SELVInsertLast, so they appear in the order the builders call
        ' AddWormRow.
        Dim Row As Object = List.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, Caption, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        For c As Integer = 0 To Values.Length - 1
            ' Values start at column 1 because column 0 holds the caption. The last SetItem
            ' argument is 0, so these rows carry no parameter number, unlike the input lists.
            List.SetItem(Row, c + 1, 5, 0, 0, Values(c), 0, 0, "", 0, 0, 0, 0, 0)
        Next
    End Sub

    ''' <summary>
    ''' Each builder calls this from its Finally block, so a list that failed part way still gets
    ''' fitted columns, the dirty cell font and single row selection.
    ''' </summary>
    Private Sub FinishWormList(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX)
        List.BestFitAllColumns()
        List.SetDirtyCellFontType(1)
        List.SingleRowSelection = True
    End Sub

    ''' <summary>The active document's units; Nothing (and the lists stay empty) when no host runs.</summary>
    Private Function WormUnits() As SolidEdge.Framework.Interop.UnitsOfMeasure
        ' If Solid Edge is not running, GetObject throws. If it has no active document, the
        ' UnitsOfMeasure access throws. Every caller calls this before StartWormList, so on
        ' failure its list is not cleared and keeps its previous rows.
        Dim objApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Return CType(objApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).UnitsOfMeasure
    End Function

    ''' <summary>Calculated results 1: centre distance, modules, load, velocities.</summary>
    Private Sub BuildSEList4()
        Try
            Dim U = WormUnits()
            StartWormList(SEListCtrl4, {SEListControl4_header1, SEListControl4_header2}, {SEListControl4_Header1_width, SEListControl4_Header2_width})
            ' A result row appears when its Row flag is 0, the same rule the input lists use.
            If CenterDistanceRow = 0 Then AddWormRow(SEListCtrl4, SEListControl4_row1, U.FormatUnit(1, WormGear.CenterDistanceOutput))
            If AxialModuleRow = 0 Then AddWormRow(SEListCtrl4, SEListControl4_row2, U.FormatUnit(1, WormGear.AxialModuleOutput))
            AddWormRow(SEListCtrl4, SEListControl4_row3, U.FormatUnit(1, WormGear.NormalModuleOutput))
            ' Power, torque and speed appear as results only when their input row flag equals
            ' rowDecision.DoNotAdd. List 1 shows the input row for each of them when its flag is
            ' 0.
            If PowerInputRow = rowDecision.DoNotAdd Then AddWormRow(SEListCtrl4, SEListControl4_row4, U.FormatUnit(48, WormGear.PowerOutput))
            If TorqueInputRow = rowDecision.DoNotAdd Then AddWormRow(SEListCtrl4, SEListControl4_row5, U.FormatUnit(59, WormGear.TorqueOutput))
            If SpeedInputRow = rowDecision.DoNotAdd Then AddWormRow(SEListCtrl4, SEListControl4_row6, U.FormatUnit(12, WormGear.SpeedOutput))
            ' The unit codes passed to FormatUnit match the ones used for the same kind of
            ' quantity in BuildSEList1.
            AddWormRow(SEListCtrl4, SEListControl4_row7, U.FormatUnit(37, WormGear.SlidingVelocityOutput))
            AddWormRow(SEListCtrl4, SEListControl4_row8, U.FormatUnit(37, WormGear.RubbingSpeedOutput))
        Catch ex As Exception
        Finally
            FinishWormList(SEListCtrl4)
        End Try
    End Sub

    ''' <summary>Calculated results 2: the forces (radial force for every standard but ANSI, separating force for ANSI).</summary>
    Private Sub BuildSEList5()
        Try
            Dim U = WormUnits()
            StartWormList(SEListCtrl5, {SEListControl5_header1, SEListControl5_header2}, {SEListControl5_Header1_width, SEListControl5_Header2_width})
            AddWormRow(SEListCtrl5, SEListControl5_row1, U.FormatUnit(26, WormGear.NormalForceOutput))
            AddWormRow(SEListCtrl5, SEListControl5_row2, U.FormatUnit(26, WormGear.TangetialForceOutput))
            ' Rows 3 and 5 exclude each other, so the list always has five rows: radial force when
            ' StdChoosen is not 1, separating force when it is.
            If StdChoosen <> 1 Then AddWormRow(SEListCtrl5, SEListControl5_row3, U.FormatUnit(26, WormGear.RadialForceOutput))
            AddWormRow(SEListCtrl5, SEListControl5_row4, U.FormatUnit(26, WormGear.ThrustForceOutput))
            If StdChoosen = 1 Then AddWormRow(SEListCtrl5, SEListControl5_row5, U.FormatUnit(26, WormGear.SeparatingForceOutput))
            AddWormRow(SEListCtrl5, SEListControl5_row6, U.FormatUnit(26, WormGear.EquivalentLoadOutput))
        Catch ex As Exception
        Finally
            FinishWormList(SEListCtrl5)
        End Try
    End Sub

    ''' <summary>Factors of safety and efficiencies.</summary>
    Private Sub BuildSEList6()
        Try
            ' This list never calls WormUnits, so it fills even when no document is active.
            StartWormList(SEListCtrl6, {SEListControl6_header1, SEListControl6_header2}, {SEListControl6_Header1_width, SEListControl6_Header2_width})
            ' FormatNumber with an empty unit string is used because these factors and
            ' efficiencies have no unit.
            If StdChoosen <> 1 Then AddWormRow(SEListCtrl6, SEListControl6_row1, regionalObj.FormatNumber(WormGear.FactorOfSafetyForPittingOutput, ""))
            AddWormRow(SEListCtrl6, SEListControl6_row2, regionalObj.FormatNumber(WormGear.FactorOfSafetyForBendingOutput, ""))
            AddWormRow(SEListCtrl6, SEListControl6_row3, regionalObj.FormatNumber(WormGear.FactorOfSafetyForDeflectionOutput, ""))
            If EfficiencyWithWormDrivingRow = 0 Then AddWormRow(SEListCtrl6, SEListControl6_row4, regionalObj.FormatNumber(WormGear.EfficiencyWithWormDrivingOutput, ""))
            If EfficiencyWithWormGearDrivingRow = 0 Then AddWormRow(SEListCtrl6, SEListControl6_row5, regionalObj.FormatNumber(WormGear.EfficiencyWithWormGearDrivingOutput, ""))
        Catch ex As Exception
        Finally
            FinishWormList(SEListCtrl6)
        End Try
    End Sub

    ''' <summary>Strength check: ratings, stresses, deflection, with the rows of the chosen standard.</summary>
    Private Sub BuildSEList7()
        Try
            Dim U = WormUnits()
            StartWormList(SEListCtrl7, {SEListControl7_header1, SEListControl7_header2}, {SEListControl7_Header1_width, SEListControl7_Header2_width})
            AddWormRow(SEListCtrl7, SEListControl7_row1, U.FormatUnit(48, WormGear.NormalPowerRatingOutput))
            ' Rows 2 and 5 need StdChoosen to be neither 1 nor 3, rows 3 and 4 need it not to be
            ' 1, and rows 10 and 11 need it to be 1. For example, StdChoosen = 3 gives rows 1, 3,
            ' 4, 6, 7, 8 and 9.
            If StdChoosen <> 1 And StdChoosen <> 3 Then AddWormRow(SEListCtrl7, SEListControl7_row2, U.FormatUnit(59, WormGear.MinPermissibleTorqueForWearOutput))
            If StdChoosen <> 1 Then AddWormRow(SEListCtrl7, SEListControl7_row3, U.FormatUnit(27, WormGear.WormGearContactStressOutput))
            If StdChoosen <> 1 Then AddWormRow(SEListCtrl7, SEListControl7_row4, U.FormatUnit(27, WormGear.AllowableWormGearContactStressOutput))
            If StdChoosen <> 1 And StdChoosen <> 3 Then AddWormRow(SEListCtrl7, SEListControl7_row5, U.FormatUnit(59, WormGear.MinPermissibleTorqueForStrengthOutput))
            AddWormRow(SEListCtrl7, SEListControl7_row6, U.FormatUnit(27, WormGear.WormBendingStressOutput))
            AddWormRow(SEListCtrl7, SEListControl7_row7, U.FormatUnit(27, WormGear.AllowableWormBendingStressOutput))
            AddWormRow(SEListCtrl7, SEListControl7_row8, U.FormatUnit(1, WormGear.WormDeflectionOutput))
            AddWormRow(SEListCtrl7, SEListControl7_row9, U.FormatUnit(1, WormGear.AllowableWormDeflectionOutput))
            If StdChoosen = 1 Then AddWormRow(SEListCtrl7, SEListControl7_row10, regionalObj.FormatNumber(WormGear.LocationFactorForEquivalentLoadOutput, ""))
            If StdChoosen = 1 Then AddWormRow(SEListCtrl7, SEListControl7_row11, regionalObj.FormatNumber(WormGear.CoefficientOfFrictionOutput, ""))
        Catch ex As Exception
        Finally
            FinishWormList(SEListCtrl7)
        End Try
    End Sub

    ''' <summary>Calculated dimensions: worm in column 1, worm gear in column 2, a dash where a value belongs to the other part.</summary>
    Private Sub BuildSEList8()
        Try
            Dim U = WormUnits()
            ' L formats a value with unit code 1. The two angle rows call FormatUnit with code 2
            ' directly instead.
            Dim L = Function(v As Double) CStr(U.FormatUnit(1, v))
            ' There are three columns: the caption, the worm value and the worm gear value.
            StartWormList(SEListCtrl8, {SEListControl8_header1, SEListControl8_header2, SEListControl8_header3},
                          {SEListControl8_Header1_width, SEListControl8_Header2_width, SEListControl8_Header3_width})
            AddWormRow(SEListCtrl8, SEListControl8_row1, L(WormGear.PitchDiameter_Worm), L(WormGear.PitchDiameter_WormGear))
            ' Every row passes two values, with "-" in the column of the part the value does not
            ' apply to, so both value cells are always set.
            AddWormRow(SEListCtrl8, SEListControl8_row2, L(WormGear.OutsideDiameter_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row3, "-", L(WormGear.BaseCircleDiameter_WormGear))
            AddWormRow(SEListCtrl8, SEListControl8_row4, L(WormGear.RootDiameter_Worm), L(WormGear.RootDiameter_WormGear))
            AddWormRow(SEListCtrl8, SEListControl8_row5, "-", U.FormatUnit(2, WormGear.HelixAngle_WormGear))
            AddWormRow(SEListCtrl8, SEListControl8_row6, U.FormatUnit(2, WormGear.LeadAngle_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row7, L(WormGear.TipReliefRadius_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row8, L(WormGear.RootReliefRadius_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row9, "-", L(WormGear.WormGearWidth_WormGear))
            AddWormRow(SEListCtrl8, SEListControl8_row10, L(WormGear.WormAxialPitch_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row11, L(WormGear.LengthOfWorm_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row12, L(WormGear.LeadOfWorm_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row13, L(WormGear.AxialToothThickness_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row14, L(WormGear.NormalToothThickness_Worm), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row15, L(WormGear.WormAddendum), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row16, L(WormGear.WormDedendum), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row17, L(WormGear.RunningClearance), "-")
            AddWormRow(SEListCtrl8, SEListControl8_row18, "-", L(WormGear.RadiusOfWormGearFace))
            AddWormRow(SEListCtrl8, SEListControl8_row19, "-", L(WormGear.WormGearThroatDiameter))
            AddWormRow(SEListCtrl8, SEListControl8_row20, "-", L(WormGear.OutsideDiameter_WormGear))
        Catch ex As Exception
        Finally
            FinishWormList(SEListCtrl8)
        End Try
    End Sub

End Class
End Namespace
