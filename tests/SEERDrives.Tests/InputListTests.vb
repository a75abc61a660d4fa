Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class InputListTests

    ' A chain number chosen from its list (ANSI numbers 40-120, standard 1), as a user chooses it,
    ' is the chain the calculator reads: the chosen entry's place in the list.
    <Fact>
    Public Sub ChainNumberChosenFromItsListIsTheChain()
        Chain.modIOVariables.StdChoosen = 1
        Chain.modIOVariables.EditFlag = False
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SEERDrives_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
        Dim host As New SolidEdgeHost.Application()
        Dim chosen As Object = Nothing
        Try
            host.Documents.Add("SolidEdge.AssemblyDocument").SaveAs(Path.Combine(folder, "Assembly1.asm"))
            Dim frm As New Chain.frmChains()
            AddHandler frm.Shown, Sub()
                                      Try
                                          Dim list As DataGridView = CType(frm.Controls.Find("SEListControl1", True)(0).Controls(0), DataGridView)
                                          list.CurrentCell = list.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Chain number").Cells(1)
                                          Dim box As ComboBox = CType(list.EditingControl, ComboBox)
                                          box.SelectedIndex = box.Items.IndexOf("120")
                                          Application.DoEvents()
                                          Application.DoEvents()
                                          Dim chains As Object = frm.GetType().GetField("Chains", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm)
                                          chosen = Chain.modIOVariables.ArrayChainSelectionInput(CInt(chains.ChainSelectionInput))
                                      Finally
                                          If Not frm.IsDisposed Then CType(frm.Controls.Find("btnCancel", True)(0), Button).PerformClick()
                                      End Try
                                  End Sub
            Try
                frm.ShowDialog()
            Catch ex As ObjectDisposedException
                ' The dialog disposes itself (or its database connection) while it closes.
            End Try
            Application.DoEvents()
        Finally
            host.Quit()
            Directory.Delete(folder, True)
        End Try
        Assert.Equal("120", CStr(chosen))
    End Sub

End Class
