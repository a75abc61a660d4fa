Imports PriteRa
Imports Xunit

' The gear engines called as the calculators call them, on the calculators' default designs.
Public Class GearCalculationTests

    ' Straight bevel pair of 30 and 30 teeth (or Teeth_1 and Teeth_2), module 3 mm, shaft angle 90
    ' degrees, face width 22 mm, 1 kW at 1000 rpm, advanced calculation (SC 2) in standard 1.
    Private Shared Function Bevel(ByVal SC2 As Short, ByVal ContactLimit As Double, Optional ByVal Teeth_1 As Long = 30, Optional ByVal Teeth_2 As Long = 30) As clsBevelGearC.Struct_BevelGearOutPuts
        Dim i As New clsBevelGearC.Struct_BevelGearInputs With {.Stdchoosen = "1", .SC = 2, .SC2 = SC2, .LC = 1, .DC = 1,
            .GearRatio = Teeth_2 / Teeth_1, .Teeth_1 = Teeth_1, .Teeth_2 = Teeth_2, .TanAng = 20, .ShaftAngle = 90, .TanModule = 3, .FaceWidth = 22,
            .Power = 1, .Speed1 = 1000, .Speed2 = 1000, .Efficiency = 0.92, .App_Factor = 1.2, .GearAccuracyGrade = 1,
            .ContFatLimt1 = ContactLimit, .ContFatLimt2 = ContactLimit, .BendFatLimt1 = 300, .BendFatLimt2 = 300,
            .Durabiliy = 10000, .YR = 1, .Mat1 = "1", .Mat2 = "1", .Gear1 = True}
        Return New clsBevelGearC().Advanced_Calculate(i)
    End Function

    ' Material values (SC2 2) solve for the contact limit that gives the pinion the target
    ' pitting safety factor 1.4; checking the pair with that limit gives 1.4 back.
    <Fact>
    Public Sub BevelRequiredContactLimitGivesTheTargetSafetyFactor()
        Dim Required As Double = Bevel(2, 1140).txtMV1_Contact
        Assert.InRange(CDbl(Bevel(1, Required).txtFactRpitting1), 1.39, 1.41)
    End Sub

    ' Beside a pinion of 8 teeth the proportions give the gear an addendum of 0.325 module: its
    ' outer diameter is 48 + 2 x 0.975 x cos 63.43 degrees = 48.872 mm, not that of the pinion's
    ' addendum of 1.285 module.
    <Fact>
    Public Sub ABevelGearBesideAShortPinionTakesItsOwnAddendum()
        Assert.Equal(48.872, CDbl(Bevel(1, 1140, 8, 16).lblOuterDiaG), 3)
    End Sub

    ' Spur pair of 30 and 30 teeth, module 3 mm, face width 30 mm, given teeth and module (CG 3),
    ' ISO strength check (SC 3) in standard 2, accuracy grade 1, materials of the first group.
    Private Shared Function Spur(ByVal Cycles As Double, Optional ByVal AC As Short = 2) As clsSpurGearC.Struct_SpurGearOutPuts
        Dim i As New clsSpurGearC.Struct_SpurGearInputs With {.stdChoosen = 2, .TG = 1, .CG = 3, .LC = 1, .SC = 3, .SC2 = 1,
            .FV_Renamed = 1, .AC = AC, .LastCommandLoad = True, .txtPower1 = 1, .txtPower = 1, .txtSpeed1 = 1000, .cboSpecification = 1,
            .cboDGearRatio = 1, .cboTeeth1 = 30, .cboTeeth2 = 30, .cboTanAng = 20, .cboModule = 3, .cboCentDist = 90,
            .txtFaceW1 = 30, .txtFaceW2 = 30, .txtContFatLimt1 = 1140, .txtContFatLimt2 = 1140, .txtBendFatLimt1 = 605,
            .txtBendFatLimt2 = 390, .Mat1 = 1, .Mat2 = 1, .txtModElasticityP = 206000, .txtModElasticityG = 206000,
            .txtDurability = Cycles, .Brg_span = 80, .Tooth_thk = 8, .RootRad = 0.2, .K_dash = 0.8, .YR1 = 1, .YX1 = 1,
            .YX2 = 1, .ZS1 = 1, .ZS2 = 1, .App_Factor = 1.2, .txtApplFact = 1.2, .txtEfficiency = 0.92, .cmdGear1 = True}
        Return New clsSpurGearC().Advanced_Calculate(i)
    End Function

    ' The helix slope deviation is the grade-1 value of SpurGearFHB for the reference diameter
    ' band 50-125 mm (d = 90 mm) and the face width band 20-40 mm (b = 30 mm): 1.5 um.
    <Fact>
    Public Sub SpurHelixSlopeDeviationComesFromTheFaceWidthBand()
        Assert.Equal(1.5, Spur(10000).txtHelixSlopeDeviation * 1000, 6)
    End Sub

    ' The contact life factor falls linearly from 1.6 at 6e5 cycles to 1.3 at 1e7 and from 1 at
    ' 1e9 to 0.85 at 1e10: 5e6 cycles give about 1.46 and 5e9 cycles about 0.93.
    <Fact>
    Public Sub SpurContactLifeFactorIsInterpolatedWithinItsBand()
        Dim Mid As clsSpurGearC.Struct_SpurGearOutPuts = Spur(5000000.0)
        Assert.InRange(Mid.txtFactCLife1, 1.44, 1.47)
        Assert.InRange(Mid.txtFactCLife2, 1.44, 1.47)
        Dim Long_ As clsSpurGearC.Struct_SpurGearOutPuts = Spur(5000000000.0)
        Assert.InRange(Long_.txtFactCLife1, 0.91, 0.94)
        Assert.InRange(Long_.txtFactCLife2, 0.91, 0.94)
    End Sub

    ' The advanced calculation (AC 1, values of the last command) reads the document's units from
    ' the running host; with none running it fails, and the pair is not reported as passing.
    <Fact>
    Public Sub SpurAdvancedCalculationWithoutTheHostDoesNotPass()
        Assert.True(Spur(10000).txtStrCheck)
        Assert.False(Spur(10000, 1).txtStrCheck)
    End Sub

End Class
