Imports System.Reflection
Imports Xunit

Public Class InputListTests

    Private Shared Function List(ByVal Dialog As Form, ByVal Name As String) As DataGridView
        Return CType(Dialog.Controls.Find(Name, True)(0).Controls(0), DataGridView)
    End Function

    Private Shared Function ValueCell(ByVal Grid As DataGridView, ByVal Caption As String) As DataGridViewCell
        Return Grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = Caption).Cells(1)
    End Function

    ' A radial force typed into the load list and entered with Enter is the load's force, and the
    ' user's next click in the list (the load distance) leaves the dialog running.
    <Fact>
    Public Sub ShaftRadialForceTypedAndEnteredIsTheLoadsForce()
        Dim force As Double
        ShaftTests.WithShaftDialog(Sub(frm)
                                       Dim loads As DataGridView = List(frm, "SELLoads")
                                       loads.CurrentCell = ValueCell(loads, "Radial force XY")
                                       loads.EditingControl.Text = "500"
                                       loads.GetType().GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(loads, {Keys.Enter})
                                       ' The list raises DataChanged by a posted call once the grid is done: the
                                       ' messages are pumped until the load has a force or a second has passed.
                                       Dim model As Object = ShaftTests.ShaftModel()
                                       Dim watch As Stopwatch = Stopwatch.StartNew()
                                       Do
                                           Application.DoEvents()
                                       Loop Until model.Loads(1).RadialForce_XYPlane <> 0 OrElse watch.ElapsedMilliseconds > 1000
                                       loads.CurrentCell = ValueCell(loads, "Load distance")
                                       Application.DoEvents()
                                       force = model.Loads(1).RadialForce_XYPlane
                                   End Sub, Nothing)
        Assert.Equal(500.0, force, 6)
    End Sub

End Class
