Imports System.Windows.Forms
Imports Xunit

' (One host runs at a time: the test classes that start one share a collection.)
' The cam's torque with a follower spring, against the hand calculation of the default cam (ANSI).
<Collection("The running host")>
Public Class CamTorqueTests
    Inherits RunningHost

    ' Segment 2 rises by simple harmonic motion from 10 to 25 mm over 120 degrees; roller force
    ' 10 N, spring rating typed as 1 (N/mm, the unit the row shows): follower force 10 + 1 x 15 =
    ' 25 N, preload ratio p = (10 + 1 x 10) / (10 + 1 x 25). With the displacement share
    ' s = (1 - cos pi x) / 2 the torque coefficient is the largest pi/2 sin(pi x) (p + (1 - p) s)
    ' over x, and the torque 0.88 x coefficient x 25 N x 15 mm / (2 pi / 3) = 0.2011 N m.
    <Fact>
    Public Sub SimpleHarmonicTorqueWithASpringTakesTheDisplacementShareOfTheLift()
        Cam.modIOVariables.StdChoosen = 1
        Cam.modIOVariables.EditFlag = False
        Dim lDialog As New Cam.frmCams32()
        lDialog.Show()
        Application.DoEvents()
        Assert.Equal("1 N/mm", CalculatorTests.Typed(lDialog, "SELCamLoads", "Spring rating", "1"))
        Press(lDialog, "btnCalculate")

        Dim p As Double = 20.0 / 35.0, lCoefficient As Double = 0
        For i As Integer = 0 To 120
            Dim x As Double = i / 120
            lCoefficient = Math.Max(lCoefficient, Math.PI / 2 * Math.Sin(Math.PI * x) * (p + (1 - p) * (1 - Math.Cos(Math.PI * x)) / 2))
        Next
        Dim lTorque As Double = 0.88 * lCoefficient * 25 * 0.015 / (2 * Math.PI / 3)
        Assert.Equal(0.2011, lTorque, 4)
        Assert.Equal(25.0, CDbl(lDialog.Cam(2).MaxFollowerForce), 6)
        Assert.Equal(lTorque, CDbl(lDialog.Cam(2).MaxTorque), 3)
    End Sub
End Class
