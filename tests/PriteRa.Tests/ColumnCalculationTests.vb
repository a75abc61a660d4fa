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

    ' Inertia about the vertical axis of symmetry. Trapezoid base 40, top 20, height 100:
    ' h (a + b)(a^2 + b^2)/48 = 250000, below its I_XX, so it is the least. I section with a
    ' bottom flange 100 x 10, a top flange 120 x 10, height 200 and web 6: each piece is centred
    ' on the axis, so I_YY = 10 (100^3 + 120^3)/12 + 180 x 6^3/12 = 2276573.33.
    <Fact>
    Public Sub SectionInertiaAboutTheVerticalAxis()
        Dim lColumn As New clsColumnsCal()
        Dim lTrapezoid As clsColumnsCal.Struct_ColumnsOutputs = lColumn.Start_ColumnCalculations(1, 10000, 1, 2, "Steel", 250, 210000, 0.3, 7.85, 5, 1000, Width:=40, TopWidth:=20, Height:=100)
        Assert.Equal(250000, lTrapezoid.MomentOfInertia_YY, 6)
        Assert.Equal(250000, lTrapezoid.LeastMomentOfInertia, 6)
        Dim lI As clsColumnsCal.Struct_ColumnsOutputs = lColumn.Start_ColumnCalculations(1, 10000, 1, 2, "Steel", 250, 210000, 0.3, 7.85, 6, 1000, Width:=100, TopWidth:=120, Height:=200, FlangeThickness:=10, WebThickness:=6)
        Assert.Equal(10 * (100 ^ 3 + 120 ^ 3) / 12 + 180 * 6 ^ 3 / 12, lI.MomentOfInertia_YY, 6)
    End Sub

End Class
