Imports System.Globalization
Imports Xunit

Public Class ResultValueTests

    ' The default column (λ = 700 / √(70000/600), yield 222 MPa, E 206000 MPa): Johnson's critical
    ' stress is the parabola Sy·(1 − Sy·λ²/(4π²E)), below the yield strength.
    <Fact>
    Public Sub ColumnJohnsonStressIsTheParabola()
        Dim johnson As Double
        ColumnTests.WithColumnDialog(Sub(frm) johnson = Column.frmColumns.ColumnsModel().JohnsonCriticalStress, Nothing)
        Dim lambda As Double = 700 / Math.Sqrt(70000 / 600)
        Dim expected As Double = 222 * (1 - 222 * lambda ^ 2 / (4 * Math.PI ^ 2 * 206000)) * 10 ^ 6
        Assert.Equal(expected, johnson, 0)
        Assert.True(johnson < 222 * 10 ^ 6)
    End Sub

    ' After Calculate the force graph's value is the shear force at the X position shown (the
    ' shaft's midpoint, 60 mm): reaction 1 less the 1000 N load at 58 mm and the weight of the
    ' first 60 mm of the default shaft.
    <Fact>
    Public Sub ShaftForceValueIsTheForceAtTheShownPosition()
        Dim position, value As String
        ShaftTests.WithShaftDialog(Sub(frm)
                                       ShaftTests.ShaftModel().Loads(1).RadialForce_XYPlane = 1000
                                       frm.btnCalculate.PerformClick()
                                       position = frm.txtXCoordinate.Text
                                       value = frm.txtValue.Text
                                   End Sub, Nothing)
        Dim d() As Double = {22, 28, 34, 40, 30, 25}
        Dim l() As Double = {34, 20, 8, 6, 40, 12}
        Dim weight, moment, left, x As Double
        For i As Integer = 0 To 5
            Dim q As Double = Math.PI / 4 * d(i) ^ 2 * 0.000000001 * 7850 * 9.81
            weight += q * l(i)
            moment += q * l(i) * (x + l(i) / 2)
            left += q * Math.Max(0, Math.Min(l(i), 60 - x))
            x += l(i)
        Next
        Dim r1 As Double = 1000 * (x - 58) / x + weight - moment / x
        Assert.Equal("60.00 mm", position)
        Assert.Equal(r1 - 1000 - left, Double.Parse(value, CultureInfo.InvariantCulture), 2)
    End Sub

End Class
