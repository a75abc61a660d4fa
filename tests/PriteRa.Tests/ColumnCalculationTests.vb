Imports PriteRa
Imports Xunit

Public Class ColumnCalculationTests

    ' A pinned steel column of solid round section: D 40 mm, L 1000 mm, K 1, Sy 250 MPa,
    ' E 210000 MPa, required safety factor 2 (design criterion 1: check the given material).
    ' By hand: A = pi D^2/4 = 1256.64 mm^2, I = pi D^4/64, r = sqrt(I/A) = D/4 = 10 mm,
    ' slenderness L/r = 100, Euler stress pi^2 E/100^2 = 207.26 MPa,
    ' Rankine stress Sy/(1 + Sy 100^2/(pi^2 E)) = 113.31 MPa.
    Private Function Column(ByVal Force As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Return New clsColumnsCal().Start_ColumnCalculations(1, Force, 1, 2, "Steel", 250, 210000, 0.3, 7.85, 0, 1000, OutsideDiameter:=40, InsideDiameter:=0)
    End Function

    <Fact>
    Public Sub ColumnCheckGivesTheHandCalculation()
        Dim lOut As clsColumnsCal.Struct_ColumnsOutputs = Column(10000)
        Dim lArea As Double = Math.PI * 40 ^ 2 / 4
        Dim lRankine As Double = 250 / (1 + 250 * 100 ^ 2 / (Math.PI ^ 2 * 210000))
        Assert.Equal(lArea, lOut.SectionArea, 6)
        Assert.Equal(10, lOut.LeastRadiusOfGyration, 9)
        Assert.Equal(100, lOut.SlendernessRatio, 9)
        Assert.Equal(Math.PI ^ 2 * 21, lOut.EulerCriticalStress, 6)
        Assert.Equal(10000 / lArea, lOut.PressureStress, 9)
        Assert.Equal(lRankine / (10000 / lArea), lOut.CalculatedSafetyFactor, 6)
        Assert.True(lOut.StrengthCheck)

        ' 400 kN overloads it: stress x 2 exceeds the yield strength and the factor falls below 2.
        Dim lOver As clsColumnsCal.Struct_ColumnsOutputs = Column(400000)
        Assert.False(lOver.StrengthCheck)
        Assert.Equal("1##4##5##6", lOver.FailureString)
    End Sub

End Class
