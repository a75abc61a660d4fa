Imports Xunit

' Results of the chain and V-belt calculators (ISO) against the hand calculation of the stated design.
Public Class HandCalcTests

    Private Shared Sub Calculate(ByVal frm As Form)
        CType(frm.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
    End Sub

    ''' <summary>The rows of a result list as caption and value.</summary>
    Private Shared Function Rows(ByVal frm As Form, ByVal list As String) As List(Of String())
        Dim lGrid As DataGridView = CType(frm.Controls.Find(list, True)(0).Controls(0), DataGridView)
        Return lGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) New String() {CStr(r.Cells(0).Value), CStr(r.Cells(1).Value)}).ToList()
    End Function

    ' Chain 16A (p 25.4 mm), z1 19, ratio 3 (z2 57), C 600 mm: links X = 2C/p + (z1 + z2)/2 +
    ' p (z2 - z1)^2 / (4 pi^2 C) = 86.79, taken as 87; the corrected centre distance
    ' a = p/4 (X - c + sqrt((X - c)^2 - 8 ((z2 - z1)/(2 pi))^2)), c = (z1 + z2)/2, is 602.72 mm.
    ' Given its 87 links instead, the drive gets the same distance (searched in 0.1 mm steps).
    <Fact>
    Public Sub ChainByRatioGetsTheCentreDistanceOfItsWholeLinks()
        Chain.modIOVariables.StdChoosen = 2
        Chain.modIOVariables.EditFlag = False
        Dim pitch, teeth2, links, corrected, byLinks As Double
        DriveTests.WithDialog(New Chain.frmChains(), Sub(frm)
                                                         Dim chains As Object = DriveTests.Field(frm, "Chains")
                                                         chains.Item(0).NumberOfTeethInput = 19
                                                         chains.TransmissionRatioInput_1_2 = 3.0
                                                         chains.CenterDistanceInput_1_2 = 0.6
                                                         Calculate(frm)
                                                         pitch = chains.ChainPitchResult * 1000
                                                         teeth2 = chains.Item(1).SprocketTeethResult
                                                         links = chains.NumOfChainLinksResult
                                                         corrected = chains.CorrectedCenterDistanceResult_1_2 * 1000
                                                         chains.Guide.DesignCriteria = Chain.SEERChainsGuide.ChainsDesignCriteria.BasedOnChainLinks
                                                         chains.NumOfLinksInput = 87
                                                         Calculate(frm)
                                                         byLinks = chains.CorrectedCenterDistanceResult_1_2 * 1000
                                                     End Sub, pressCalculate:=False)
        Assert.Equal(25.4, pitch, 6)
        Assert.Equal(57.0, teeth2)
        Assert.Equal(Math.Round(2 * 600 / pitch + (19 + 57) / 2 + pitch * 38 ^ 2 / (4 * Math.PI ^ 2 * 600)), links)
        Dim c As Double = (19 + 57) / 2
        Dim hand As Double = pitch / 4 * (links - c + Math.Sqrt((links - c) ^ 2 - 8 * (38 / (2 * Math.PI)) ^ 2))
        Assert.Equal(602.72, hand, 2)
        Assert.Equal(hand, corrected, 2)
        Assert.InRange(byLinks, hand, hand + 0.3)
    End Sub

    ' V-belt, default design (Z, d 125 mm both, C 200 mm): belt length 2C + pi d = 792.7 mm, the
    ' standard length below is 780 mm, so the corrected centre distance is (780 - pi 125)/2 =
    ' 193.65 mm, shown in the pulley pair results; the last pulley row shows the 38 degree groove.
    <Fact>
    Public Sub VBeltPairResultsShowTheCorrectedCentreDistance()
        VBelt.modIOVariables.StdChoosen = 2
        VBelt.modIOVariables.EditFlag = False
        Dim corrected, standard As Double
        Dim pairs, pulleys As List(Of String())
        DriveTests.WithDialog(New VBelt.frmVBelt(), Sub(frm)
                                                        Dim belt As Object = DriveTests.Field(frm, "VBelt")
                                                        corrected = belt.CorrectedCenterDistanceResult_1_2 * 1000
                                                        standard = belt.StandardBeltPitchLengthResult * 1000
                                                        pairs = Rows(frm, "SELPulleyParameters2")
                                                        pulleys = Rows(frm, "SELPulleyParameters1")
                                                    End Sub)
        Assert.Equal(780.0, standard, 6)
        Assert.InRange(corrected, (780 - Math.PI * 125) / 2 - 0.1, (780 - Math.PI * 125) / 2 + 0.1)
        Assert.Equal({"Corrected center distance", "193.60 mm"}, pairs.Single())
        Assert.Equal({"Groove angle", "38.00 °"}, pulleys.Last())
    End Sub

    ' V-belt, three pulleys designed by a belt pitch length of 1400 mm: no corrected centre distance
    ' is a result, so the pair results hold the ratios and the 2-3 centre distance the engine
    ' computed (222.2 mm), and no corrected row.
    <Fact>
    Public Sub VBeltThreePulleysByBeltLengthShowNoCorrectedCentreDistance()
        VBelt.modIOVariables.StdChoosen = 2
        VBelt.modIOVariables.EditFlag = False
        Dim distance23 As Double
        Dim pairs As List(Of String()) = Nothing
        DriveTests.WithDialog(New VBelt.frmVBelt(), Sub(frm)
                                                        distance23 = DriveTests.Field(frm, "VBelt").CenterDistanceResult_2_3 * 1000
                                                        Dim lGrid As DataGridView = CType(frm.Controls.Find("SELPulleyParameters2", True)(0).Controls(0), DataGridView)
                                                        pairs = lGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) New String() {CStr(r.Cells(0).Value), CStr(r.Cells(3).Value)}).ToList()
                                                    End Sub,
                   Sub() Call New SEERCommon.SEERIOProperties().Save_LastCommand("SEERVB2#ER#0#ER#1#ER#3#ER#1#ER#1.4#ER#1000#ER#0.6#ER#104.71975511966#ER#0.92#ER#5#ER#1#ER#1#ER#0.125#ER#0.224#ER#0.18#ER#0.01#ER#0.02#ER#0.03#ER#1#ER#2#ER#0.2#ER#0.3#ER#0.25#ER#1#ER#0#ER#0#ER#2#ER#Pattern_1#ER#RevolvedCutout_1#ER#Pattern_1#ER#RevolvedCutout_1#ER##ER##ER##ER##ER#0", 10))
        Assert.Equal(222.2, distance23, 1)
        Assert.Equal({"Transmission ratio", "Center distance"}, pairs.Select(Function(p) p(0)))
        Assert.Equal("222.20 mm", pairs.Last()(1))
    End Sub

    ' V-belt arc-of-contact factor 1.25 (1 - 5^(-b/180)): 1 for both pulleys of the default design
    ' (b 180 degrees); at ratio 2 (d2 250 mm, C 200 mm) the small pulley's arc is
    ' 2 acos(125/400) = 144 degrees, factor 0.905 (table 0.91), the large one's 216 degrees, 1.
    <Fact>
    Public Sub VBeltContactFactorIsOneAt180DegreesAndFallsWithTheArc()
        VBelt.modIOVariables.StdChoosen = 2
        VBelt.modIOVariables.EditFlag = False
        Dim factors(3), arcs(1) As Double
        DriveTests.WithDialog(New VBelt.frmVBelt(), Sub(frm)
                                                        Dim belt As Object = DriveTests.Field(frm, "VBelt")
                                                        Calculate(frm)
                                                        factors(0) = belt.Item(0).ArcOfContactCorrectionFactor
                                                        factors(1) = belt.Item(1).ArcOfContactCorrectionFactor
                                                        belt.TransmissionRatio_1_2 = 2.0
                                                        Calculate(frm)
                                                        arcs(0) = belt.Item(0).ArcOfContact * 180 / Math.PI
                                                        arcs(1) = belt.Item(1).ArcOfContact * 180 / Math.PI
                                                        factors(2) = belt.Item(0).ArcOfContactCorrectionFactor
                                                        factors(3) = belt.Item(1).ArcOfContactCorrectionFactor
                                                    End Sub, pressCalculate:=False)
        Assert.Equal({1.0, 1.0}, {factors(0), factors(1)})
        Assert.Equal(144.0, arcs(0), 6)
        Assert.Equal(216.0, arcs(1), 6)
        Dim hand As Double = 1.25 * (1 - 5 ^ (-144 / 180))
        Assert.InRange(factors(2), hand - 0.01, hand + 0.01)
        Assert.Equal(1.0, factors(3))
    End Sub

End Class
