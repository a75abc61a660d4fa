Imports System.Windows.Forms
Imports Xunit

' The gear calculators' dialogs opened for a new design in the host stand-in (a saved assembly
' active), as their Start commands open them: the load maps the captions, builds the lists and
' calculates the default design, whose results are checked against the formulas by hand.
<Collection("The running host")>
Public Class CalculatorTests
    Inherits RunningHost

    ' Default bevel pair: module 3 mm, 30 teeth on both, shaft angle 90 degrees, 1 kW at
    ' 104.72 rad/s. By hand: d = m z = 90 mm, pitch angle delta = atan(sin 90 / (30/30 + cos 90))
    ' = 45 degrees, mean pitch diameter dm = d - b sin delta, tangential force Ft = 2 (P / w) / dm.
    <Fact>
    Public Sub BevelGearDefaultDesignGivesTheHandCalculation()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                Dim g As Object = Field(f, "BevelGear")
                Assert.Equal(30L, CLng(g.NumberOfTeethP))
                Assert.Equal(0.003, CDbl(g.TanModuleP), 9)
                Assert.Equal(0.09, CDbl(g.PitchDiameterP), 6)
                Assert.Equal(0.09, CDbl(g.PitchDiameterG), 6)
                Dim dm As Double = 0.09 - CDbl(g.FaceWidthP) * Math.Sin(Math.PI / 4)
                Dim Ft As Double = 2 * (CDbl(g.PowerP) / CDbl(g.SpeedP)) / dm
                Assert.InRange(CDbl(g.TangentialForce), Ft * 0.9999, Ft * 1.0001)
                Assert.True(CBool(g.StrengthCheck))
                Assert.True(Button(f, "btnCreate").Enabled)
            End Sub)
    End Sub

    ' A pinion bore wider than its root cone allows: the calculation reports reason 7, the
    ' strength check fails and the part cannot be created.
    <Fact>
    Public Sub BevelGearWithTooLargeABoreReportsItsReason()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                Dim g As Object = Field(f, "BevelGear")
                g.MountingHoleDiameterP = 0.08
                Button(f, "btnCalculate").PerformClick()
                Assert.Contains("##7", BevelGear.modIOVariables.FailureReasonNumbers)
                Assert.False(CBool(g.StrengthCheck))
                Assert.False(Button(f, "btnCreate").Enabled)
                Assert.True(Button(f, "btnDisplayFailuerForm").Enabled)
            End Sub)
    End Sub

    ' The largest bore of the default pinion stands on its root cone: outer cone distance Re = 90 /
    ' (2 sin 45) mm, root angle (pitch angle less the dedendum angle) with sine df / (2 Re), and the
    ' bore df - 2 b sin(root angle) - 2 m cos(90 / 2). A bore 0.1 mm under it is accepted.
    <Fact>
    Public Sub BevelGearBoreJustInsideTheRootConeIsAccepted()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                Dim g As Object = Field(f, "BevelGear")
                Dim Re As Double = 90 / (2 * Math.Sin(Math.PI / 4))
                Dim df As Double = CDbl(g.RootDiameterP) * 1000
                Dim Bore As Double = df - 2 * CDbl(g.FaceWidthP) * 1000 * df / (2 * Re) - 2 * 3 * Math.Cos(Math.PI / 4)
                Assert.Equal(Bore, CDbl(Field(f, "CriticalHoleDiaP")), 2)
                g.MountingHoleDiameterP = (Bore - 0.1) / 1000
                Button(f, "btnCalculate").PerformClick()
                Assert.DoesNotContain("##7", BevelGear.modIOVariables.FailureReasonNumbers)
                Assert.True(Button(f, "btnCreate").Enabled)
            End Sub)
    End Sub

    ' Spur pair of the default design (straight teeth): d1 = m z1, d2 = m z2 and the centre
    ' distance m (z1 + z2) / 2.
    <Fact>
    Public Sub SpurGearDefaultDesignGivesTheHandCalculation()
        SpurGear.modIOVariables.stdChoosen = 2
        SpurGear.modIOVariables.EditFlag = False
        WithDialog(New SpurGear.frmSpurGear(),
            Sub(f)
                Dim g As Object = Field(f, "SpurGear")
                Dim m As Double = CDbl(g.ModuleResultP)
                Assert.True(m > 0)
                Assert.Equal(m * CDbl(g.NumberOfTeethResultP), CDbl(g.PitchDiameterP), 9)
                Assert.Equal(m * CDbl(g.NumberOfTeethResultG), CDbl(g.PitchDiameterG), 9)
                Assert.Equal(m * (CDbl(g.NumberOfTeethResultP) + CDbl(g.NumberOfTeethResultG)) / 2, CDbl(g.ProductCenterDistanceP), 9)
            End Sub)
    End Sub

    ' With the advanced calculation chosen, the engine (019) asks for the final values in its own
    ' dialog during the calculation; the dialog shows the calculator's caption and its Apply takes
    ' the values it offers.
    <Fact>
    Public Sub SpurGearAdvancedCalculationAsksForTheFinalValues()
        SpurGear.modIOVariables.stdChoosen = 2
        SpurGear.modIOVariables.EditFlag = False
        Dim Seen As New List(Of String)
        Dim Clock As New Timer() With {.Interval = 200}
        AddHandler Clock.Tick,
            Sub()
                For Each Open As Form In Application.OpenForms
                    If Open.GetType().Name = "frmFinalizeResult" OrElse Open.GetType().Name = "frmCorrectionMethods" Then
                        If Not Seen.Contains(Open.Text) Then Seen.Add(Open.Text)
                        Dim Apply() As Control = Open.Controls.Find("btn_Apply", True)
                        If Apply.Length > 0 Then CType(Apply(0), Button).PerformClick() Else Open.Close()
                        Exit For
                    End If
                Next
            End Sub
        WithDialog(New SpurGear.frmSpurGear(),
            Sub(f)
                Dim g As Object = Field(f, "SpurGear")
                g.Guide.AdvancedCalculations = SpurGear.SEERSpurGuide.SpurAdvancedCalculations.Yes
                g.LastCommandLoad = False
                Clock.Start()
                Button(f, "btnCalculate").PerformClick()
                Clock.Stop()
                Assert.Contains("Finalize output results", Seen)
                Assert.True(CDbl(g.PitchDiameterP) > 0)
            End Sub)
    End Sub

    ' Rack and pinion of the default design: pinion d = m z and circular pitch pi m.
    <Fact>
    Public Sub RackGearDefaultDesignGivesTheHandCalculation()
        RackGear.modIOVariables.StdChoosen = 2
        RackGear.modIOVariables.EditFlag = False
        WithDialog(New RackGear.frmRackGear(),
            Sub(f)
                Dim g As Object = Field(f, "RackGear")
                Dim m As Double = CDbl(g.ModuleResult)
                Assert.True(m > 0)
                Assert.Equal(m * CDbl(g.NoOfTeethPinionResult), CDbl(g.PitchDiameterPinionResult), 9)
                Assert.Equal(Math.PI * m, CDbl(g.CircularPitchPinionResult), 9)
            End Sub)
    End Sub

    ' Worm pair of the first standard row for q = 10, i = 20 (centre distance 50 mm, z1 2, z2 40):
    ' axial module m = 2 a / (q + z2) = 2 mm, worm pitch diameter m q = 20 mm, wheel 2 a - d1 =
    ' m z2 = 80 mm, sliding velocity pi d1 n = 1.047 m/s at 1000 rpm.
    <Fact>
    Public Sub WormGearDefaultDesignGivesTheHandCalculation()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        WithDialog(New WormGear.frmWormGear(),
            Sub(f)
                Dim g As Object = Field(f, "WormGear")
                Assert.Equal(0.05, CDbl(g.CenterDistanceOutput), 9)
                Assert.Equal(0.002, CDbl(g.AxialModuleOutput), 9)
                Assert.Equal(0.02, CDbl(g.PitchDiameter_Worm), 9)
                Assert.Equal(0.08, CDbl(g.PitchDiameter_WormGear), 9)
                Assert.Equal(Math.PI * 0.02 * 1000 / 60, CDbl(g.SlidingVelocityOutput), 6)
            End Sub)
    End Sub

    ' A tangential force of 200 kN on the default rack: the strength validation fails with its
    ' reasons and the failure list can be shown.
    <Fact>
    Public Sub RackGearOverloadReportsItsReasons()
        RackGear.modIOVariables.StdChoosen = 2
        RackGear.modIOVariables.EditFlag = False
        WithDialog(New RackGear.frmRackGear(),
            Sub(f)
                Dim g As Object = Field(f, "RackGear")
                g.TangentialForceRackInp = 200000
                Button(f, "btnCalculate").PerformClick()
                Assert.Matches("[1-9]", CStr(Field(f, "FailureReasonNumbers")))
                Assert.True(Button(f, "btnDisplayFailuerForm").Enabled)
                Assert.Equal("Failed", f.Controls.Find("txtStrengthValidation", True)(0).Text)
            End Sub)
    End Sub

    ' A torque of 5 kN m on the default worm: the worm gear fails in bending (reason 1).
    <Fact>
    Public Sub WormGearOverloadReportsItsReasons()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        WithDialog(New WormGear.frmWormGear(),
            Sub(f)
                Dim g As Object = Field(f, "WormGear")
                g.TorqueInput = 5000
                g.PowerInput = 5000 * CDbl(g.SpeedInput)
                Button(f, "btnCalculate").PerformClick()
                Assert.Contains("1##", CStr(Field(f, "FailureReasonNumbers")))
                Assert.True(Button(f, "btnDisplayFailuerForm").Enabled)
                Assert.Equal("Failed", f.Controls.Find("txtStrengthCheck", True)(0).Text)
            End Sub)
    End Sub

    ' A module typed into the rack's gearing list (as a user edits the cell) reaches the design:
    ' the list hands the row's parameter id to the calculator, which parses the length, writes it
    ' back in document units and disables Create until the next calculation.
    <Fact>
    Public Sub RackGearTypedModuleReachesTheCalculation()
        RackGear.modIOVariables.StdChoosen = 2
        RackGear.modIOVariables.EditFlag = False
        WithDialog(New RackGear.frmRackGear(),
            Sub(f)
                Dim Grid As DataGridView = CType(f.Controls.Find("SELGearingParameters", True)(0).Controls(0), DataGridView)
                Dim Row As DataGridViewRow = Grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value).StartsWith("2.00 mm"))
                Row.Cells(1).Value = "3"
                Assert.Equal("3.00 mm", CStr(Row.Cells(1).Value))
                Assert.False(Button(f, "btnCreate").Enabled)
                Button(f, "btnCalculate").PerformClick()
                Dim g As Object = Field(f, "RackGear")
                Assert.Equal(0.003, CDbl(g.ModuleResult), 9)
                Assert.Equal(0.003 * CDbl(g.NoOfTeethPinionResult), CDbl(g.PitchDiameterPinionResult), 9)
            End Sub)
    End Sub

    Private Shared Function Button(ByVal Dialog As Form, ByVal Name As String) As Button
        Return CType(Dialog.Controls.Find(Name, True)(0), Button)
    End Function

End Class
