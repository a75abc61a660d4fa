Imports System.Reflection
Imports Xunit

Public Class SupportCheckTests

    ' A click in the Fixed check box of the beam's supports list fixes the support shown (support 1).
    <Fact>
    Public Sub ClickInFixedCheckBoxFixesTheSupport()
        Dim before, after As Boolean
        BeamTests.WithBeamDialog(Sub(frm)
                                     Dim grid As DataGridView = CType(frm.SELSupports.Controls(0), DataGridView)
                                     Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Fixed")
                                     before = Beam.frmBeams.BeamsModel().Item(1).Fixed
                                     grid.CurrentCell = row.Cells(1)
                                     grid.GetType().GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {New DataGridViewCellEventArgs(1, row.Index)})
                                     ' The edit ends, and DataChanged follows, once the grid has handled the click.
                                     Dim waited As Integer = 0
                                     Do Until Beam.frmBeams.BeamsModel().Item(1).Fixed OrElse waited = 100
                                         Application.DoEvents() : Threading.Thread.Sleep(10) : waited += 1
                                     Loop
                                     after = Beam.frmBeams.BeamsModel().Item(1).Fixed
                                 End Sub, Nothing)
        Assert.False(before)
        Assert.True(after)
    End Sub

End Class
