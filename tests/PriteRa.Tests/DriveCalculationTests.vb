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

End Class
