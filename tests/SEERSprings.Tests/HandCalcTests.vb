Imports System.Windows.Forms
Imports Xunit

' (One host runs at a time: the test classes that start one share a collection.)
' Results of the cam and spring calculators (ANSI) against the hand calculation of the stated design.
<Collection("The running host")>
Public Class HandCalcTests
    Inherits RunningHost

    Private Shared Function Shown(Of T As Form)(ByVal Dialog As T) As T
        Dialog.Show()
        Application.DoEvents()
        Return Dialog
    End Function

    ' Default cam, segment 2: simple harmonic rise h 15 mm (10 to 25 mm) over b = 120 degrees at
    ' w 157.08 rad/s: a = pi^2 h w^2 / (2 b^2), jerk pi^3 h w^3 / (2 b^3) (negative at mid-rise),
    ' and the pressure angle at mid-rise atan((pi h / (2 b)) / (Rp + 17.5 mm)), Rp 75 mm: 6.93 deg.
    <Fact>
    Public Sub SimpleHarmonicCamSegmentHasTheAccelerationJerkAndPressureAngleOfItsLift()
        Cam.modIOVariables.StdChoosen = 1
        Cam.modIOVariables.EditFlag = False
        Dim lDialog As Cam.frmCams32 = Shown(New Cam.frmCams32())
        Press(lDialog, "btnCalculate")

        Dim h As Double = 0.015, b As Double = 2 * Math.PI / 3, w As Double = 157.08
        Dim lSegment As Object = lDialog.Cam(2)
        Assert.InRange(CDbl(lSegment.MaxAcceleration) / (Math.PI ^ 2 * h * w ^ 2 / (2 * b ^ 2)), 0.999, 1.001)
        Assert.InRange(CDbl(lSegment.MaxPulseN) / -(Math.PI ^ 3 * h * w ^ 3 / (2 * b ^ 3)), 0.999, 1.001)
        Dim lAngle As Double = Math.Atan(Math.PI * 15 / (2 * b) / (75 + (10 + 25) / 2)) * 180 / Math.PI
        Assert.Equal(6.93, lAngle, 2)
        Assert.Equal(lAngle, lSegment.MaxPressureAngle * 180 / Math.PI, 3)
    End Sub

    ' Default cam with 360 steps in segment 2 (120 in the others): the segment's maxima come from
    ' its own points. At w 157.08 rad/s it rises 15 mm over b = 120 degrees, with the largest
    ' velocity v = pi h w / (2 b) at its middle.
    <Fact>
    Public Sub CamSegmentMaximaComeFromTheSegmentsOwnPoints()
        Cam.modIOVariables.StdChoosen = 1
        Cam.modIOVariables.EditFlag = False
        Dim lDialog As Cam.frmCams32 = Shown(New Cam.frmCams32())
        lDialog.Cam.Section(2).Step_Renamed = 360
        Press(lDialog, "btnCalculate")

        Dim b As Double = 2 * Math.PI / 3, w As Double = 157.08
        Assert.InRange(CDbl(lDialog.Cam(2).MaxVelocity) / (Math.PI * 0.015 * w / (2 * b)), 0.999, 1.001)
    End Sub

    ' Default cam, segment 3: a fall of h = 25 mm over b = 120 degrees by simple harmonic motion,
    ' then by the cycloidal law. The roller's centre runs at r = 75 - 10 + 25 - s (pitch radius
    ' less roller radius, plus the lift not yet fallen); the smallest radius of curvature
    ' (r^2 + r'^2)^1.5 / (r^2 + 2 r'^2 - r r'') over the 120 steps (r', r'' per radian: 68.57 and
    ' 61.99 mm), less the roller radius, meets the roller's 10 mm in the contact pressure
    ' sqrt(F / (w rc) / (pi ((1 - nu1^2) / E1 + (1 - nu2^2) / E2))), with w 12 mm, rc the reduced
    ' radius of cam and roller and F the normal force.
    <Fact>
    Public Sub CamFallHasTheContactPressureOfItsSmallestRadiusOfCurvature()
        Cam.modIOVariables.StdChoosen = 1
        Cam.modIOVariables.EditFlag = False
        Dim lDialog As Cam.frmCams32 = Shown(New Cam.frmCams32())
        Dim h As Double = 25, b As Double = 2 * Math.PI / 3
        Dim lLaws As New List(Of Tuple(Of Short, Double, Func(Of Double, Double()))) From {
            Tuple.Create(0S, 68.57, New Func(Of Double, Double())(Function(u) {h * (1 - Math.Cos(Math.PI * u)) / 2, Math.PI * h / (2 * b) * Math.Sin(Math.PI * u), Math.PI ^ 2 * h / (2 * b ^ 2) * Math.Cos(Math.PI * u)})),
            Tuple.Create(2S, 61.99, New Func(Of Double, Double())(Function(u) {h * (u - Math.Sin(2 * Math.PI * u) / (2 * Math.PI)), h / b * (1 - Math.Cos(2 * Math.PI * u)), 2 * Math.PI * h / b ^ 2 * Math.Sin(2 * Math.PI * u)}))}
        For Each lLaw In lLaws
            lDialog.Cam.Section(3).Profiles = lLaw.Item1
            Press(lDialog, "btnCalculate")

            Dim lRho As Double = Double.MaxValue
            For j As Integer = 1 To 120
                Dim s As Double() = lLaw.Item3(j / 120.0)
                Dim r As Double = 90 - s(0)
                lRho = Math.Min(lRho, (r ^ 2 + s(1) ^ 2) ^ 1.5 / (r ^ 2 + 2 * s(1) ^ 2 + r * s(2)))
            Next
            Assert.Equal(lLaw.Item2, lRho, 2)
            Dim rc As Double = (lRho - 10) * 10 / (lRho - 10 + 10)
            Dim lPressure As Double = Math.Sqrt(lDialog.Cam(3).MaxNormalForce / (12 * rc) / (Math.PI * 2 * (1 - 0.3 ^ 2) / 205000)) * 1000000.0
            Assert.InRange(lDialog.Cam(3).MaxSpecificPressure / lPressure, 0.998, 1.002)
        Next
    End Sub

    ' Default compression spring: music wire (ASTM A228) of 6 mm, whose row of the wire table gives
    ' a tensile strength of 1705 MPa (the first row, 0.7 mm, gives 2328), and a permissible shear
    ' stress 0.5 x 1705 / safety factor 1.
    <Fact>
    Public Sub CompressionSpringTakesTheTensileStrengthOfItsWire()
        CompressionSpring.modIOVariables.stdChoosen = 1
        CompressionSpring.modIOVariables.EditFlag = False
        Dim lDialog As CompressionSpring.frmCompressionSpring32 = Shown(New CompressionSpring.frmCompressionSpring32())
        Press(lDialog, "btnCalculate")
        Dim lSpring As Object = Field(lDialog, "CompressionSpring")

        Assert.Equal(6.0, lSpring.WireDiaResult * 1000, 6)
        Assert.Equal(1705.0, lSpring.TensileStrength / 1000000.0, 6)
        Assert.Equal(0.5 * 1705.0, lSpring.PermissibleShearStress / 1000000.0, 6)
    End Sub

    ' Extension spring, ANSI, OD 25 mm, length at applied load 120 mm, stroke 10 mm, forces
    ' 200/500 N (G 81370 MPa).
    Private Shared Function ExtensionSpringOf(ByVal HookType As Short) As ExtensionSpring.frmExtensionSpring
        ExtensionSpring.modIOVariables.stdChoosen = 1
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lDialog As ExtensionSpring.frmExtensionSpring = Shown(New ExtensionSpring.frmExtensionSpring())
        Dim lSpring As Object = lDialog.ExtensionSpring
        lSpring.OutsideDiameter = 0.025
        lSpring.LengthAtAppliedLoad = 0.12
        lSpring.WorkingDeflection = 0.01
        lSpring.MinimumForce = 200.0
        lSpring.MaximumForce = 500.0
        lSpring.HookType = HookType
        Return lDialog
    End Function

    ' With form F eyes (1.2 ID each) the chosen spring keeps the typed stroke: preload length
    ' 120 - 10 = 110 mm, wire 3.5 mm, ID 25 - 2 x 3.5 = 18 mm, eye height 21.6 mm.
    <Fact>
    Public Sub ExtensionSpringWithEyesKeepsTheTypedStroke()
        Dim lDialog As ExtensionSpring.frmExtensionSpring = ExtensionSpringOf(4)
        Press(lDialog, "btnCalculate")
        Dim lSpring As Object = lDialog.ExtensionSpring

        Assert.Equal(10.0, lSpring.WorkingDeflectionResult * 1000, 6)
        Assert.Equal(120.0, lSpring.LengthAtAppliedLoadResult * 1000, 6)
        Assert.Equal(110.0, lSpring.LengthAtPreloadResult * 1000, 6)
        Assert.Equal(18.0, lSpring.InsideDiameterResult * 1000, 6)
        Assert.Equal(1.2 * 18.0, lSpring.HookHeightResult * 1000, 6)
    End Sub

    ' The same spring by method 3 (the hook is a result): the length the coils and the preload
    ' deflection leave for both hooks exceeds 2.2 ID, so the engine chooses eyes, form F. As a
    ' force analysis of wire 3.5 mm, free length 100 mm and hook height 15 mm: n = (100 - 30) /
    ' (1.03 x 3.5) - 1 active coils, deflection at preload 110 - 100 mm, so the maximum force is
    ' G d^4 (10 + 10) / (8 n D^3) = 166.8 N with D = 21.5 mm.
    <Fact>
    Public Sub ExtensionSpringResultsShowTheChosenHookAndTheMaximumForce()
        Dim lDialog As ExtensionSpring.frmExtensionSpring = ExtensionSpringOf(0)
        Dim lSpring As Object = lDialog.ExtensionSpring
        lSpring.Guide.ExtensionDesignMethod = ExtensionSpring.SEERExtensionGuide.DesignMethod.Method3
        Press(lDialog, "btnCalculate")
        Dim lHook As Short = lSpring.HookTypeResult
        Dim lHooks As Double = 2 * lSpring.HookHeightResult
        Dim lInside As Double = lSpring.InsideDiameterResult

        lSpring.Guide.ExtensionDesignCriteria = ExtensionSpring.SEERExtensionGuide.DesignCriteria.ForceAnalysis
        lSpring.Guide.ExtensionSpringDimensions = ExtensionSpring.SEERExtensionGuide.SpringDimensions.FindSpringIndex
        lSpring.Guide.ExtensionOutParameters = ExtensionSpring.SEERExtensionGuide.OutParameters.TotalNoCoils
        lSpring.WireDia = 0.0035
        lSpring.Freelength = 0.1
        lSpring.HookHeight = 0.015
        Press(lDialog, "btnCalculate")

        Assert.True(lHooks > 2.2 * lInside)
        Assert.Equal(4S, lHook)
        Dim n As Double = (100 - 30) / (1.03 * 3.5) - 1
        Dim lForce As Double = 81370 * 3.5 ^ 4 * 20 / (8 * n * 21.5 ^ 3)
        Assert.Equal(166.78, lForce, 2)
        Assert.Equal(lForce, CDbl(lSpring.MaximumForceResult), 6)
    End Sub
End Class
