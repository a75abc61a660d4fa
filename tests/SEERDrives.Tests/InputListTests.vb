Imports Xunit

''' <summary>
''' Each test builds the chain dialog, changes one input the way a user would, and reads the value
''' the calculator or dialog keeps.
''' </summary>
Public Class InputListTests

    ' A chain number chosen from its list (ANSI numbers 40-120, standard 1), as a user chooses it,
    ' is the chain the calculator reads: the chosen entry's place in the list.
    <Fact>
    Public Sub ChainNumberChosenFromItsListIsTheChain()
        ' These are shared module variables, so their values carry over from test to test. Each
        ' test sets them again before the form is created so that the form's load reads known
        ' values.
        Chain.modIOVariables.StdChoosen = 1
        Chain.modIOVariables.EditFlag = False
        ' Declared outside the callback so that the value read inside it can still be asserted
        ' after WithDialog returns.
        Dim chosen As Object = Nothing
        DriveTests.WithDialog(New Chain.frmChains(), Sub(frm)
                                                         ' Find with True also searches nested controls. The
                                                         ' list's first child control is taken as its grid.
                                                         ' Indexing (0) throws if no control has that name.
                                                         Dim list As DataGridView = CType(frm.Controls.Find("SEListControl1", True)(0).Controls(0), DataGridView)
                                                         ' First throws if no row is labelled "Chain number".
                                                         ' The next line casts EditingControl, which is
                                                         ' Nothing unless the grid has begun editing this
                                                         ' cell.
                                                         list.CurrentCell = list.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Chain number").Cells(1)
                                                         Dim box As ComboBox = CType(list.EditingControl, ComboBox)
                                                         ' IndexOf returns -1 if "120" is not an item, and -1
                                                         ' only clears the selection. A missing entry is
                                                         ' therefore caught by the assertion rather than
                                                         ' here.
                                                         box.SelectedIndex = box.Items.IndexOf("120")
                                                         ' Lets messages posted by the selection change be
                                                         ' handled before the calculator's state is read. The
                                                         ' second pass handles any messages posted during the
                                                         ' first.
                                                         Application.DoEvents()
                                                         Application.DoEvents()
                                                         Dim chains As Object = DriveTests.Field(frm, "Chains")
                                                         ' ChainSelectionInput is the chosen entry's place in
                                                         ' the list. Indexing ArrayChainSelectionInput with
                                                         ' it turns that place back into the chain number
                                                         ' shown to the user.
                                                         chosen = Chain.modIOVariables.ArrayChainSelectionInput(CInt(chains.ChainSelectionInput))
                                                     End Sub, pressCalculate:=False)
        Assert.Equal("120", CStr(chosen))
    End Sub

    ' The service factor dialog shows 1.5 as "1,5" where the comma is the decimal separator;
    ' leaving its box keeps the factor.
    <Fact>
    Public Sub ChainServiceFactorShownWithADecimalCommaIsKeptWhenItsBoxIsLeft()
        Chain.modIOVariables.StdChoosen = 1
        Chain.modIOVariables.EditFlag = False
        Dim kept As Double
        ' The thread's culture is saved so that the Finally block can restore it. Without that,
        ' the German culture would stay on this thread for later tests.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        DriveTests.WithDialog(New Chain.frmChains(), Sub(frm)
                                                         ' de-DE uses a comma as its decimal separator, so a
                                                         ' factor of 1.5 is shown as "1,5".
                                                         Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                                                         Try
                                                             Using dialog As New Chain.frmChainsServiceFactor()
                                                                 dialog.ServiceFactor = 1.5
                                                                 dialog.Show()
                                                                 Dim box As TextBox = CType(dialog.Controls.Find("txtServiceFactor", True)(0), TextBox)
                                                                 ' OnLostFocus is protected, so it is invoked through
                                                                 ' reflection. This raises LostFocus on the box
                                                                 ' without moving the focus.
                                                                 GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, {EventArgs.Empty})
                                                                 ' Read inside the Using block, before the dialog is
                                                                 ' disposed.
                                                                 kept = dialog.ServiceFactor
                                                             End Using
                                                         Finally
                                                             Threading.Thread.CurrentThread.CurrentCulture = culture
                                                         End Try
                                                     End Sub, pressCalculate:=False)
        ' The value is compared to 9 decimal places. A box that parsed "1,5" as 15 or as 1 would
        ' fail here.
        Assert.Equal(1.5, kept, 9)
    End Sub

End Class
