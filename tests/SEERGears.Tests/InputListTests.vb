Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' Choices made in the gear calculators' input lists, as a user makes them: the cell is entered and
' an entry of its drop-down list chosen; the calculator reads the choice.
<Collection("The running host")>
Public Class InputListTests
    Implements IDisposable

    Private ReadOnly mHost As New SolidEdgeHost.Application()
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "SEERGearsTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(mFolder, "LastCommands.txt")
        CType(mHost.Documents.Add("SolidEdge.AssemblyDocument"), Object).SaveAs(Path.Combine(mFolder, "Gears.asm"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Quit()
        Directory.Delete(mFolder, True)
    End Sub

    Private Shared Function Field(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Owner)
    End Function

    ''' <summary>Shows the dialog (its Load builds the lists), enters the value cell of the row with Caption in list ListName, chooses the entry Entry gives from its drop-down list and hands the dialog to the check.</summary>
    Private Shared Sub Choose(ByVal Dialog As Form, ByVal ListName As String, ByVal Caption As String, ByVal Entry As Func(Of ComboBox, Integer), ByVal Check As Action(Of Form))
        Try
            Dialog.Show()
            Application.DoEvents()
            Dim lList As DataGridView = CType(Dialog.Controls.Find(ListName, True)(0).Controls(0), DataGridView)
            lList.CurrentCell = lList.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = Caption).Cells(1)
            Dim lBox As ComboBox = CType(lList.EditingControl, ComboBox)
            lBox.SelectedIndex = Entry(lBox)
            Application.DoEvents()
            Application.DoEvents()
            Check(Dialog)
        Finally
            Dialog.Dispose()
        End Try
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
