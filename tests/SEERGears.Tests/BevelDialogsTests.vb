Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The bevel gear's application factor and material dialogs, reached through its lists and its
' Material button as a user reaches them.
<Collection("The running host")>
Public Class BevelDialogsTests
    Inherits RunningHost

    ' The advanced strength calculation chosen under Options shows the application factor row; a
    ' click on it opens the service-factor dialog, whose second list is the driven machine's:
    ' moderate shocks driving, light shocks driven give 1.5.
    <Fact>
    Public Sub BevelApplicationFactorDialogAsksForTheDrivenMachine()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        Dim Labels As New List(Of String)
        Dim Clock As Timer = Answering(Function(Open)
                                           Dim Guide As BevelGear.frmBevelGearGuide = TryCast(Open, BevelGear.frmBevelGearGuide)
                                           If Guide IsNot Nothing Then
                                               Guide.optionStrengthCal_1.Checked = True
                                               Guide.btnOk.PerformClick()
                                               Return True
                                           End If
                                           If Open.AcceptButton Is Nothing OrElse Open.Controls.OfType(Of ComboBox)().Count <> 2 Then Return False
                                           Labels.AddRange(Open.Controls.OfType(Of Label)().Select(Function(l) l.Text))
                                           Open.Controls.OfType(Of ComboBox)()(0).SelectedIndex = 2
                                           Open.Controls.OfType(Of ComboBox)()(1).SelectedIndex = 1
                                           Open.AcceptButton.PerformClick()
                                           Return True
                                       End Function)
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                Clock.Start()
                CType(f.Controls.Find("btnOptions", True)(0), Button).PerformClick()
                Dim Grid As DataGridView = CType(f.Controls.Find("SEList1", True)(0).Controls(0), DataGridView)
                Dim Row As DataGridViewRow = Grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Application factor")
                Grid.GetType().GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grid, {New DataGridViewCellEventArgs(1, Row.Index)})
                Clock.Stop()
                Assert.Contains("Driving machine", Labels)
                Assert.Contains("Driven machine", Labels)
                Assert.Equal(1.5, CDbl(Field(f, "BevelGear").ApplicationFactor), 9)
            End Sub)
        Clock.Dispose()
    End Sub

    ' S45C quenched and tempered (third entry) chosen for the pinion: contact (pitting) endurance
    ' limit 700 MPa, bending 300 MPa, the values of its row in BevelGear.sql.
    <Fact>
    Public Sub BevelMaterialChosenGivesItsContactAndBendingLimits()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        Dim Clock As Timer = Answering(Function(Open)
                                           Dim Material As BevelGear.frmBevelGearMaterial = TryCast(Open, BevelGear.frmBevelGearMaterial)
                                           If Material Is Nothing Then Return False
                                           Material.comboSelectMaterial.SelectedIndex = 2
                                           Material.btnOk.PerformClick()
                                           Return True
                                       End Function)
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                Clock.Start()
                CType(f.Controls.Find("btnMaterial", True)(0), Button).PerformClick()
                Clock.Stop()
                Assert.Equal(700.0, CDbl(Field(f, "BevelGear").ContactStress1), 9)
                Assert.Equal(300.0, CDbl(Field(f, "BevelGear").BendingStress1), 9)
            End Sub)
        Clock.Dispose()
    End Sub

    ' The advanced strength check of the default pair (30 and 30 teeth) with a gear whose contact
    ' limit is twice the pinion's: both flanks carry the same contact stress, so the gear's pitting
    ' safety factor is about twice the pinion's.
    <Fact>
    Public Sub BevelGearPittingSafetyFactorIsTheGearsOwn()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                Dim g As Object = Field(f, "BevelGear")
                g.Guide.StrengthCalculation = BevelGear.SEERBevelGuide.BevelStrengthCalulation.Advanced
                g.ContactStress2 = 2 * CDbl(g.ContactStress1)
                CType(f.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
                Assert.InRange(CDbl(g.SafetyFactorPittingG) / CDbl(g.SafetyFactorPittingP), 1.9, 2.2)
            End Sub)
    End Sub

    ' A 50 mm pinion bore in the default pair (module 3, shaft angle 90 degrees, face width 22 mm,
    ' root diameter 84.70 mm, root angle 45 - 2.77 degrees): the blank leaves room up to
    ' 84.70 - 2 * 22 * sin 42.23 - 2 * 3 * cos 45 = 50.88 mm, so the bore is accepted.
    <Fact>
    Public Sub BevelGearBoreWithinTheRootConeIsAccepted()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                Dim g As Object = Field(f, "BevelGear")
                g.MountingHoleDiameterP = 0.05
                CType(f.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
                Assert.DoesNotContain("##7", BevelGear.modIOVariables.FailureReasonNumbers)
                Assert.True(CBool(g.StrengthCheck))
            End Sub)
    End Sub

End Class
