Imports PriteRa
Imports Xunit

Public Class DriveCalculationTests

    ' A two-pulley ISO V-belt of section A (classical profile): d1 103 mm, d2 206 mm, centre
    ' distance 500 mm, one belt, 1 kW. The power tables start at 100 rev/min; below it the rating
    ' runs linearly from 0, so 50 rev/min rates half of 100 rev/min.
    Private Function VBelt(ByVal Speed As Double) As clsVBeltsC.Struct_VBeltsOutputs
        Return New clsVBeltsC().A_CALCULATE(0, 0, 1, 1, 0, Speed, 1, 1, 2, 0, 0, 103, 206, 0, 1, 500, 0, 0, 0, 2, 2, 1, 0, 0, 0, 0, 0)
    End Function

    <Fact>
    Public Sub VBeltRatingBelowTheFirstTableSpeedRunsFromZero()
        Dim lAt100 As Double = VBelt(100).Struct_PowerRating
        Assert.True(lAt100 > 0)
        Assert.Equal(lAt100 / 2, VBelt(50).Struct_PowerRating, 9)
    End Sub

    ' A two-pulley timing belt of 20 and 40 teeth at 200 mm, 2.2 kW at 1000 rev/min, service
    ' factor 1.4: the design power is 3.08 kW also where the decimal sign is a comma.
    <Fact>
    Public Sub TimingBeltDesignPowerKeepsItsFractionUnderADecimalComma()
        Dim lCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim lOut As clsSyncBeltsC.Struct_SyncBeltsOutputs = New clsSyncBeltsC().A_CALCULATE(0, 0, 1, 2.2, 0, 1000, 1, 1.4, 1, 0, 0, 20, 40, 0, 200, 0, 0, 2, 2, 0, 0, 0, 0, 0, 0)
            Assert.Equal(3.08, lOut.Struct_DesignPower, 9)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = lCulture
        End Try
    End Sub

    ' A DIN worm pair of axial module 4, q 10, z1 2 and z2 40 (tan lead = 2 x 4 / 40 = 0.2) on a
    ' 200 mm bearing span with the pitch point 90 mm from a support. Deflection =
    ' 3.2e-5 x 90^2 x 110^2 x Ft x sqrt(tan^2(lead + atan(mu)) + tan^2 20 / cos^2 lead) / (40^4 x 200).
    <Fact>
    Public Sub WormDeflectionAddsTheFrictionAngleToTheLeadAngle()
        Dim lOut As clsWormGearC.Struct_WormGearOutputs = New clsWormGearC().A_CALCULATE(3, 1, 0, 0, 0, 0, 0, 0, 0, 10, 20, 4, 20, 2, 40, 0, 20, 1, 1, 1000, 9.54, 0.92, 0, 20, 12000, 1, 200, 90, 270, 30, 15.2, 9.2, 173, 70, "1B", 1, 1, 1, 150622, 520, 100, False)
        Dim lLead As Double = Math.Atan(0.2)
        Dim lRoot As Double = Math.Sqrt(Math.Tan(lLead + Math.Atan(lOut.Struct_CoefficientOfFriction)) ^ 2 + Math.Tan(20 * Math.PI / 180) ^ 2 / Math.Cos(lLead) ^ 2)
        Assert.Equal(0.000032 * 90 ^ 2 * 110 ^ 2 * lOut.Struct_TangetialForce * lRoot / (40 ^ 4 * 200), lOut.Struct_WormDeflection, 9)
    End Sub

    ' A roller chain asked for in a standard that has no database (0) gives the empty result: the
    ' connection that was never opened is not closed.
    <Fact>
    Public Sub AChainInAStandardWithoutDatabaseGivesTheEmptyResult()
        Dim lOut As clsChainsC.Struct_ChainsOutputs = New clsChainsC().A_CALCULATE(0, 0, 0, 1, 0, 0, 1, 0, 1000, 1, 1, 1, 1, 0, 0, 0, 19, 38, 0, 1, 500, 0, 0, 2, 0, 0, 0, 0, 0)
        Assert.Equal(0.0, lOut.Struct_Speed_S1)
    End Sub

    ' An ISO 08A roller chain, one strand, 1 kW at 1000 rev/min, centre distance 500 mm.
    Private Function Chain(ByVal Teeth1 As Double, ByVal Teeth2 As Double) As clsChainsC.Struct_ChainsOutputs
        Return New clsChainsC().A_CALCULATE(2, 0, 0, 0, 0, 0, 1, 0, 1000, 1, 1, 1, 0, 0, 0, 0, Teeth1, Teeth2, 0, 1, 500, 0, 0, 2, 0, 0, 10, 10, 10)
    End Function

    ' 38 teeth driving 19: the larger sprocket 1 takes the arc over 180 degrees (189), sprocket 2 the rest.
    <Fact>
    Public Sub ASpeedIncreasingChainGivesTheLargerSprocketTheLargerArc()
        Dim lOut As clsChainsC.Struct_ChainsOutputs = Chain(38, 19)
        Assert.Equal({189.0, 171.0}, {lOut.Struct_ArcOfContact_S1, lOut.Struct_ArcOfContact_S2})
    End Sub

    ' The tooth factor (z1/19)^1.08 raises the rating of a small sprocket of more than 19 teeth.
    <Fact>
    Public Sub AnIsoChainRatingRisesWithTheTeethOfTheSmallSprocket()
        Dim lAt19 As Double = Chain(19, 38).Struct_CalCorrectedPower
        Dim lOut As clsChainsC.Struct_ChainsOutputs = Chain(25, 50)
        Assert.Equal((25 / 19) ^ 1.08, lOut.Struct_ToothCorrectionFactor, 9)
        Assert.Equal(lAt19 * (25 / 19) ^ 1.08, lOut.Struct_CalCorrectedPower, 6)
    End Sub

    ' Three sprockets of 19 teeth on 300 mm sides after a two-sprocket run: the 1-2 corrected
    ' distance, which only the two-sprocket routine gives, is 0 and not the earlier run's.
    <Fact>
    Public Sub AThreeSprocketChainCarriesNoResultOfAnEarlierRun()
        Assert.True(Chain(19, 38).Struct_CD12Corrected > 0)
        Dim lOut As clsChainsC.Struct_ChainsOutputs = New clsChainsC().A_CALCULATE(2, 0, 0, 0, 0, 0, 1, 0, 1000, 1, 1, 1, 0, 0, 0, 0, 19, 19, 19, 1, 300, 300, 300, 3, 0, 0, 10, 10, 10)
        Assert.Equal(120.0, lOut.Struct_ArcOfContact_S1)
        Assert.Equal(0.0, lOut.Struct_CD12Corrected)
    End Sub

End Class
