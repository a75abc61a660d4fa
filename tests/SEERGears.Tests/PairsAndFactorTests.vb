Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The worm's table of standard pairs after a quotient is chosen, and the rack's application factor
' chosen in its dialog, as a user reaches them through the lists.
<Collection("The running host")>
Public Class PairsAndFactorTests
    Inherits RunningHost

    ' A worm diametral quotient of 8 chosen from its list: the table shows the pairs of q = 8, its
    ' second row a = 60 mm, z1 4, z2 40.
    <Fact>
    Public Sub WormQuotientChosenShowsItsStandardPairs()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        InputListTests.Choose(New WormGear.frmWormGear(), "SEListCtrl2", "Worm diametral quotient", Function(b) b.Items.IndexOf("8"),
            Sub(f)
                Dim Row As DataGridViewRow = CType(f.Controls.Find("DataGridView1", True)(0), DataGridView).Rows(1)
                Assert.Equal({60.0, 4.0, 40.0}, {CDbl(Row.Cells("CD").Value), CDbl(Row.Cells("z1").Value), CDbl(Row.Cells("z2").Value)})
            End Sub)
    End Sub

    ' The last pair clicked, then Down pressed where the selection cannot move on: the design keeps
    ' the pair of that row.
    <Fact>
    Public Sub WormDownOnTheLastPairKeepsThatPair()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        WithDialog(New WormGear.frmWormGear(),
            Sub(f)
                Dim Grid As DataGridView = CType(f.Controls.Find("DataGridView1", True)(0), DataGridView)
                Dim Last As DataGridViewRow = Grid.Rows(Grid.RowCount - 1)
                Grid.CurrentCell = Last.Cells(0)
                Grid.GetType().GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grid, {New DataGridViewCellEventArgs(0, Last.Index)})
                Grid.GetType().GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grid, {New KeyEventArgs(Keys.Down)})
                Dim g As Object = Field(f, "WormGear")
                Assert.Equal({CDbl(Last.Cells(0).Value), CDbl(Last.Cells(2).Value), CDbl(Last.Cells(3).Value)}, {CDbl(g.Col1Input), CDbl(g.Col3Input), CDbl(g.Col4Input)})
            End Sub)
    End Sub

    ' A click on the rack's application factor opens its service-factor dialog; the factor chosen
    ' there (heavy shocks on both sides: 2.25) is the rack's.
    <Fact>
    Public Sub RackApplicationFactorClickedIsChosenInItsDialog()
        RackGear.modIOVariables.StdChoosen = 2
        RackGear.modIOVariables.EditFlag = False
        Dim Clock As Timer = Answering(Function(Open)
                                           If Open.AcceptButton Is Nothing OrElse Open.Controls.OfType(Of ComboBox)().Count <> 2 Then Return False
                                           For Each Box As ComboBox In Open.Controls.OfType(Of ComboBox)()
                                               Box.SelectedIndex = 3
                                           Next
                                           Open.AcceptButton.PerformClick()
                                           Return True
                                       End Function)
        WithDialog(New RackGear.frmRackGear(),
            Sub(f)
                Dim Grid As DataGridView = CType(f.Controls.Find("SELGearingParameters", True)(0).Controls(0), DataGridView)
                Dim Row As DataGridViewRow = Grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Application factor")
                Clock.Start()
                Grid.GetType().GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grid, {New DataGridViewCellEventArgs(1, Row.Index)})
                Clock.Stop()
                Assert.Equal(2.25, CDbl(Field(f, "RackGear").ApplicationFactorInp), 9)
            End Sub)
        Clock.Dispose()
    End Sub

End Class
