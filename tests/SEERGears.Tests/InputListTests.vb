Imports System.Windows.Forms
Imports Xunit

' Choices made in the gear calculators' input lists, as a user makes them: the cell is entered and
' an entry of its drop-down list chosen; the calculator reads the choice.
<Collection("The running host")>
Public Class InputListTests
    Inherits RunningHost

    ''' <summary>Shows the dialog (its Load builds the lists), enters the value cell of the row with Caption in list ListName, chooses the entry Entry gives from its drop-down list and hands the dialog to the check.</summary>
    Friend Shared Sub Choose(ByVal Dialog As Form, ByVal ListName As String, ByVal Caption As String, ByVal Entry As Func(Of ComboBox, Integer), ByVal Check As Action(Of Form))
        WithDialog(Dialog, Sub(f)
                               Dim lList As DataGridView = CType(f.Controls.Find(ListName, True)(0).Controls(0), DataGridView)
                               lList.CurrentCell = lList.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = Caption).Cells(1)
                               Dim lBox As ComboBox = CType(lList.EditingControl, ComboBox)
                               lBox.SelectedIndex = Entry(lBox)
                               Application.DoEvents()
                               Application.DoEvents()
                               Check(f)
                           End Sub)
    End Sub

    ' The spur pair's second hand, chosen from the design list, is its direction (entry 1).
    <Fact>
    Public Sub SpurHandChosenFromItsListIsTheDirection()
        SpurGear.modIOVariables.stdChoosen = 2
        SpurGear.modIOVariables.EditFlag = False
        Choose(New SpurGear.frmSpurGear(), "SEList1", "Direction", Function(b) 1,
            Sub(f) Assert.Equal(1, CInt(Field(f, "SpurGear").Direction)))
    End Sub

    ' A worm diametral quotient of 16 chosen from its list is the worm's quotient: the worm's pitch
    ' diameter becomes q m = 16 x 2 mm.
    <Fact>
    Public Sub WormQuotientChosenFromItsListIsTheWormsQuotient()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        Choose(New WormGear.frmWormGear(), "SEListCtrl2", "Worm diametral quotient", Function(b) b.Items.IndexOf("16"),
            Sub(f)
                Assert.Equal(16.0, CDbl(Field(f, "WormGear").WormDiametralQuotientInput))
                CType(f.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
                Assert.Equal(0.032, CDbl(Field(f, "WormGear").PitchDiameter_Worm), 9)
            End Sub)
    End Sub

End Class
