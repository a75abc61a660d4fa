Imports Xunit

''' <summary>
''' The test drives the timing-belt dialog's lists in order and checks a result computed from both
''' choices.
''' </summary>
Public Class PulleyTeethTests

    ' Timing belt: 14 teeth chosen for pulley 1, then the transmission ratio 2.0 chosen from the
    ' pair's list, as a user chooses them: pulley 2 gets 2 x 14 = 28 teeth.
    <Fact>
    Public Sub TeethThenRatioChosenGiveTheSecondPulleysTeeth()
        ' Set before the form is created so that its load reads these values.
        SyncBelt.modIOVariables.StdChoosen = 2
        SyncBelt.modIOVariables.EditFlag = False
        Dim teeth As Double
        DriveTests.WithDialog(New SyncBelt.frmSyncBelt(), Sub(frm)
                                                              ' Each choice is a list control name, a row label
                                                              ' and an entry text. The teeth are chosen before the
                                                              ' ratio so that the ratio applies to pulley 1's 14
                                                              ' teeth, giving 2.0 × 14 = 28.
                                                              For Each choice As String() In {({"SELPulleyDimensions1", "Number of teeth", "14"}), ({"SELPulleyDimensions2", "Transmission ratio", "2.0"})}
                                                                  Dim list As DataGridView = CType(frm.Controls.Find(choice(0), True)(0).Controls(0), DataGridView)
                                                                  list.CurrentCell = list.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = choice(1)).Cells(1)
                                                                  Dim box As ComboBox = CType(list.EditingControl, ComboBox)
                                                                  box.SelectedIndex = box.Items.IndexOf(choice(2))
                                                                  ' Lets messages posted by each choice be handled
                                                                  ' before the next choice is made.
                                                                  Application.DoEvents()
                                                                  Application.DoEvents()
                                                              Next
                                                              ' Calculate is pressed inside the callback so that
                                                              ' the result is read while the dialog is still open.
                                                              CType(frm.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
                                                              ' Item(1) of the collection is the pulley whose
                                                              ' teeth are expected to be 28.
                                                              teeth = DriveTests.Field(frm, "SyncBelt").Item(1).NumberOfTeethResult
                                                          End Sub, pressCalculate:=False)
        ' Exact equality holds because 28 is a whole number that a double represents exactly.
        Assert.Equal(28.0, teeth)
    End Sub

End Class
