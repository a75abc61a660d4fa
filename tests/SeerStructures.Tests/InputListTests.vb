Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class InputListTests

    ' Opens the shaft dialog as command 1 does (a new design, ISO) in a host with a saved assembly,
    ' activates it (the dialog builds its lists on the first activation), runs the steps, closes it.
    Private Shared Sub WithShaftDialog(ByVal steps As Action(Of Shaft.frmShaft))
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SeerStructures_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
        Dim host As New SolidEdgeHost.Application()
        Try
            host.Documents.Add("SolidEdge.AssemblyDocument").SaveAs(Path.Combine(folder, "Assembly1.asm"))
            Shaft.StartUpStub.stdChoosen = 2
            Shaft.modGlobalVariables.EditFlag = False
            Dim frm As New Shaft.frmShaft
            AddHandler frm.Shown, Sub()
                                      Try
                                          GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, New Object() {EventArgs.Empty})
                                          steps(frm)
                                      Finally
                                          If Not frm.IsDisposed Then frm.Close()
                                      End Try
                                  End Sub
            Try
                frm.ShowDialog()
            Catch ex As ObjectDisposedException
                ' The dialog disposes itself when it closes, before ShowDialog returns.
            End Try
        Finally
            host.Quit()
        End Try
    End Sub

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
        WithShaftDialog(Sub(frm)
                            Dim loads As DataGridView = List(frm, "SELLoads")
                            loads.CurrentCell = ValueCell(loads, "Radial force XY")
                            loads.EditingControl.Text = "500"
                            loads.GetType().GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(loads, {Keys.Enter})
                            Application.DoEvents()
                            loads.CurrentCell = ValueCell(loads, "Load distance")
                            Application.DoEvents()
                            Dim model As Object = GetType(Shaft.frmShaft).GetField("mShaft", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
                            force = model.Loads(1).RadialForce_XYPlane
                        End Sub)
        Assert.Equal(500.0, force, 6)
    End Sub

End Class
