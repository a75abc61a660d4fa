Imports System.Threading.Tasks
Imports PriteRa
Imports Xunit

' The spring engines called as the spring calculators call them.
Public Class SpringCalculationTests

    ' An ANSI extension spring of music wire (the table's wires are 0.7 to 6.5 mm), hot coiled,
    ' which takes only wires of 8 mm and more: no wire of the table can be used. Outside diameter
    ' 20 mm, 100 to 300 N, working stroke 20 mm, full length 100 mm; G_DT 3 and 4 are the
    ' deflection methods 3 and 4, G_DAD 1 with the deflection constraint, 0 without it.
    Private Shared Function HotCoiledExtension(ByVal Method As Short, ByVal Constrained As Short) As clsTensSpringC.Struct_TensSpgOutputs
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 1, .G_SSC = 1, .G_DT = Method, .G_DAD = Constrained,
            .G_DSD = If(Constrained = 1, 2S, 1S), .G_SI = 1, .G_ST = 1, .G_IAD = 1, .G_SL = 1, .G_DI = 1, .startDia = 0.7, .endDia = 6.5,
            .txtminimumforce = 100, .txtmaximumforce = 300, .txtmodulus = 81700, .cbosafety = 1, .txtmaterial = 1, .cbomaterial = 1,
            .cbocoilprocess_1 = 1, .txtod = 20, .txtWorkStrk = 20, .txtfulllength = 100, .txtprelength = 80,
            .txtminDeflection = 5, .txtmaxDeflection = 50}
        Dim lRun As Task(Of clsTensSpringC.Struct_TensSpgOutputs) = Task.Run(Function() New clsTensSpringC().Advanced_Calculate(i))
        Assert.True(lRun.Wait(TimeSpan.FromSeconds(120)), "The calculation did not end.")
        Return lRun.Result
    End Function

    ' With no usable wire the calculation ends and reports the spring as failed, "no wire found"
    ' (code 2) among the reasons.
    <Theory>
    <InlineData(3S, 1S)>
    <InlineData(3S, 0S)>
    <InlineData(4S, 1S)>
    <InlineData(4S, 0S)>
    Public Sub AnExtensionSpringWithNoUsableWireEndsAsFailed(ByVal Method As Short, ByVal Constrained As Short)
        Dim lOut As clsTensSpringC.Struct_TensSpgOutputs = HotCoiledExtension(Method, Constrained)
        Assert.False(lOut.lblSprChkRes)
        Assert.Contains("2##", lOut.FailureString)
    End Sub

    ' An ANSI extension spring of music wire with closed half loops (hook 5), outside diameter
    ' 20 mm, 50 to 150 N, 20 mm stroke to 100 mm: method 4 under a maximum deflection finds its
    ' preload length, and method 5 its minimum force, as for the other hooks, and the spring passes.
    <Theory>
    <InlineData(4S, 1S, 3S)>
    <InlineData(5S, 0S, 1S)>
    Public Sub AnExtensionSpringWithClosedHalfLoopsIsFound(ByVal Method As Short, ByVal Constrained As Short, ByVal Constraint As Short)
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 1, .G_SSC = 1, .G_DT = Method, .G_DAD = Constrained,
            .G_DSD = Constraint, .G_ST = 1, .G_IAD = 1, .G_DI = 1, .cboHookTypeListIndex = 5, .startDia = 0.7, .endDia = 6.5,
            .txtminimumforce = 50, .txtmaximumforce = 150, .txtmodulus = 81700, .cbosafety = 1, .txtmaterial = 1, .cbomaterial = 1,
            .txtod = 20, .txtWorkStrk = 20, .txtfulllength = 100, .txtprelength = 80, .txtminDeflection = 5, .txtmaxDeflection = 50}
        Assert.True(New clsTensSpringC().Advanced_Calculate(i).lblSprChkRes)
    End Sub

    ' A DIN hot-coiled extension spring of patented wire SH (material 4), outside diameter 100 mm,
    ' 1000 to 3000 N: the wires of 8 to 12 mm, allowed 0.45 × strength over 600 N/mm², are passed
    ' over and the 13 mm wire is taken.
    <Theory>
    <InlineData(3S, 1S)>
    <InlineData(3S, 0S)>
    <InlineData(4S, 1S)>
    <InlineData(4S, 0S)>
    Public Sub AHotCoiledExtensionSpringPassesOverTheWiresAllowedOver600(ByVal Method As Short, ByVal Constrained As Short)
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 3, .G_SSC = 1, .G_DT = Method, .G_DAD = Constrained,
            .G_DSD = If(Constrained = 1, 2S, 1S), .G_ST = 1, .G_IAD = 1, .G_DI = 1, .txtminimumforce = 1000, .txtmaximumforce = 3000,
            .txtmodulus = 81500, .cbosafety = 1, .txtmaterial = 4, .cbomaterial = 4, .cbocoilprocess_1 = 1, .txtod = 100,
            .txtWorkStrk = 50, .txtfulllength = 500, .txtminDeflection = 20, .txtmaxDeflection = 100, .endDia = 20}
        Assert.Equal(13.0, New clsTensSpringC().Advanced_Calculate(i).cbowiredia)
    End Sub

    ' A given wire of 2 mm, outside diameter 18 mm and 8 coils, at a pitch of 0.35 × 16 mm, with
    ' both lengths given: the coiled part is 7 pitches and a wire, 41.2 mm.
    <Fact>
    Public Sub APitchedExtensionSpringOfGivenLengthsIsCoiledAtItsPitch()
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 1, .G_SSC = 2, .G_SI = 1, .G_DI = 1, .G_ST = 2, .G_SL = 3,
            .cbowiredia = 2, .txtod = 18, .txtTotCoils = 8, .txtfreelength = 60, .txtminimumforce = 50, .txtmaximumforce = 100,
            .txtmodulus = 81700, .cbosafety = 1, .txtmaterial = 1, .cbomaterial = 1, .endDia = 6.5}
        Assert.Equal(41.2, New clsTensSpringC().Advanced_Calculate(i).lblLenCoiledPart, 2)
    End Sub

    ' A given wire of 2 mm, outside diameter 18 mm, 8 close-wound coils and a free length of 37 mm,
    ' at 50 to 100 N: the preload length is the free length and the preload deflection of about
    ' 8.8 mm, rounded to whole millimetres, and the free length is the given one.
    <Fact>
    Public Sub AnExtensionSpringOfGivenCoilsAndFreeLengthKeepsItsFreeLength()
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 1, .G_SSC = 2, .G_SI = 1, .G_DI = 1, .G_ST = 1, .G_SL = 3,
            .cbowiredia = 2, .txtod = 18, .txtTotCoils = 8, .txtfreelength = 37, .txtminimumforce = 50, .txtmaximumforce = 100,
            .txtmodulus = 81700, .cbosafety = 1, .txtmaterial = 1, .cbomaterial = 1, .endDia = 6.5}
        Assert.Equal(37, New clsTensSpringC().Advanced_Calculate(i).txtfreelength, 0)
    End Sub

    ' A given spring of 2 mm music wire, outside diameter 18 mm, 60 mm free with hooks of 10 mm,
    ' drawn to 140 and 160 mm: the 216 N this takes stress the wire to about 1300 N/mm², over the
    ' 1000 allowed, and the check fails it (code 1).
    <Fact>
    Public Sub AnOverdrawnExtensionSpringOfGivenLengthsFailsTheStressCheck()
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 1, .G_SSC = 3, .G_SI = 1, .G_DI = 1, .G_ST = 1, .G_SL = 2,
            .G_IAD = 1, .cbowiredia = 2, .txtod = 18, .txtfreelength = 60, .txtHookH = 10, .txtfulllength = 160, .txtWorkStrk = 20,
            .txtmodulus = 81700, .cbosafety = 1, .txtmaterial = 1, .cbomaterial = 1, .endDia = 6.5}
        Dim lOut As clsTensSpringC.Struct_TensSpgOutputs = New clsTensSpringC().Advanced_Calculate(i)
        Assert.False(lOut.lblSprChkRes)
        Assert.Contains("1", lOut.FailureString.Split({"##"}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    ' A given spring of 2 mm music wire, outside diameter 18 mm and 8 coils, drawn to 80 and 100 mm,
    ' with full-loop hooks of 3 mm, under the 7.7 mm at least that their window allows: no forces
    ' are derived, and the spring fails the check.
    <Fact>
    Public Sub AnExtensionSpringOfGivenHooksOutsideTheirWindowFails()
        Dim i As New clsTensSpringC.Struct_TensSpgInputs With {.stdChoosen = 1, .G_SSC = 3, .G_SI = 1, .G_DI = 1, .G_ST = 1, .G_SL = 1,
            .G_IAD = 1, .cbowiredia = 2, .txtod = 18, .txtTotCoils = 8, .txtHookH = 3, .txtfulllength = 100, .txtWorkStrk = 20,
            .txtmodulus = 81700, .cbosafety = 1, .txtmaterial = 1, .cbomaterial = 1, .endDia = 6.5}
        Assert.False(New clsTensSpringC().Advanced_Calculate(i).lblSprChkRes)
    End Sub

    ' An ANSI compression spring of 300 to 900 N with the buckling check asked for. Design
    ' criteria 1 finds the wire (9 mm stroke, 77.19 mm at the applied load); criteria 2 checks
    ' the given spring: wire 6 mm, outside diameter 37.5 mm, 6 active coils, free length FreeLength.
    Private Shared Function Compression(ByVal Criteria As Short, ByVal Material As Double, ByVal FreeLength As Double) As clsCompSpringC.Struct_CompSpgOutPuts
        Return New clsCompSpringC().Advanced_Calculate(CompressionInputs(Criteria, Material, FreeLength))
    End Function

    Private Shared Function CompressionInputs(ByVal Criteria As Short, ByVal Material As Double, ByVal FreeLength As Double) As clsCompSpringC.Struct_CompSpgInputs
        Return New clsCompSpringC.Struct_CompSpgInputs With {.stdChoosen = 1, .LOADING = 1, .DESIGN_CRITERIA = Criteria, .DESIGN_METHOD = 1,
            .startDia = 0.5, .endDia = 10, .txtminimumforce = 300, .txtmaximumforce = 900, .txtmodulus = 77200, .txtfulllength_1 = 77.19,
            .txtprelength_1 = 80, .txtcompression_1 = 9, .txtmaterial = Material, .cbomaterial = Material, .txtMaterialStrength = 1100,
            .txtmindia = 20, .txtmaxdia = 40, .txtmindfelction = 9, .txtmaxdeflection = 20, .chkbuckle = 1, .cbosafety = 1,
            .optspringdia = 1, .optspringindex = True, .txtspringIndex = 4, .txtfreelength = FreeLength, .cbowiredia = 6, .txtcoils = 6,
            .txtod = 37.5, .txtmd = 30, .txtid = 22.5}
    End Function

    ' A free length of 100 mm on a mean diameter of 31.5 mm is a slenderness of 3.2, over the 2.6
    ' the check allows: the result says so.
    <Fact>
    Public Sub ASlenderCompressionSpringIsReportedByTheBucklingCheck()
        Assert.True(Compression(2, 1, 100).lblbuckleratio)
    End Sub

    ' Under fatigue loading the given spring of a user material of 1100 N/mm² strength, at 50 to
    ' 1050 N (criteria 2) or over a stroke of 15 mm to a full length of 78 mm (criteria 3), has a
    ' stress range of about 490 N/mm² after the endurance share, under the 504 or 513 of the
    ' force: the check fails it (code 9).
    <Theory>
    <InlineData(2S)>
    <InlineData(3S)>
    Public Sub ACompressionSpringUnderFatigueIsCheckedWithTheEnduranceShare(ByVal Criteria As Short)
        Dim i As clsCompSpringC.Struct_CompSpgInputs = CompressionInputs(Criteria, 0, 94)
        i.LOADING = 2 : i.cboFatigue_1 = 1 : i.txtminimumforce = 50 : i.txtmaximumforce = 1050 : i.txtfulllength_1 = 78 : i.txtcompression_1 = 15
        Assert.Contains("9##", New clsCompSpringC().Advanced_Calculate(i).FailureString)
    End Sub

    ' A wire of 1 mm at index 5.25 and 6 active coils: solid length 9 × 1 + 1 × 5.25 × 6 / 50 =
    ' 9.63 mm, the gaps of the coils counted.
    <Fact>
    Public Sub TheSolidLengthOfA1mmWireCountsTheCoilGaps()
        Dim i As clsCompSpringC.Struct_CompSpgInputs = CompressionInputs(2, 1, 100)
        i.cbowiredia = 1 : i.txtod = 6.25
        Assert.Equal(9.63, New clsCompSpringC().Advanced_Calculate(i).lblsolidlength, 2)
    End Sub

    ' A new design in chrome vanadium (material 11) after one in oil-tempered wire (3) searches
    ' the chrome vanadium wires alone: the strength it reports is that table's value for the wire
    ' it chose.
    <Fact>
    Public Sub ACompressionSpringDesignAfterAnotherMaterialUsesItsOwnWires()
        Compression(1, 3, 0)
        Dim lOut As clsCompSpringC.Struct_CompSpgOutPuts = Compression(1, 11, 0)
        Assert.True(lOut.cbowiredia > 0)
        Using lDb As Data.SQLite.SQLiteConnection = New SEERCommon.SEERDataBaseClass("DTSEERV19").OpenConnection(1)
            Dim lCmd As New Data.SQLite.SQLiteCommand("select UTS_1 from SpringStainlessSteel_5 where abs(wire_dia - @d) < 0.0001", lDb)
            lCmd.Parameters.AddWithValue("@d", lOut.cbowiredia)
            Assert.Equal(CDbl(lCmd.ExecuteScalar()), lOut.lbltensilestrength)
        End Using
    End Sub

    ' A light spring of 1 to 2 N whose inside diameter must reach 20 mm: the thin wires run
    ' through every index short of it, and the search goes on to the thicker ones, static or
    ' under fatigue, and finds one that passes.
    <Theory>
    <InlineData(1S)>
    <InlineData(2S)>
    Public Sub ACompressionSpringSearchGoesOnAfterAWireThatRanThroughEveryIndex(ByVal Loading As Short)
        Dim i As clsCompSpringC.Struct_CompSpgInputs = CompressionInputs(1, 1, 0)
        i.LOADING = Loading : i.DESIGN_METHOD = 2 : i.optspringdia_1_1 = True : i.txtminimumforce = 1 : i.txtmaximumforce = 2
        Dim lOut As clsCompSpringC.Struct_CompSpgOutPuts = New clsCompSpringC().Advanced_Calculate(i)
        Assert.True(lOut.lblstrengthcheck, lOut.FailureString)
        Assert.True(lOut.txtid >= 20)
    End Sub

    ' The given spring with a free length of 70 mm, checked under fatigue (criteria 2) or from its
    ' length at preload of 66 mm and 9 mm stroke (criteria 3), reaches 56.5 or 57 mm at the
    ' applied load, under its solid length of 57.78 mm: it fails (code 3), whatever length at
    ' the applied load an earlier design left in the inputs (77.19 mm).
    <Theory>
    <InlineData(2S, 2S, 1S)>
    <InlineData(3S, 1S, 0S)>
    <InlineData(3S, 2S, 1S)>
    Public Sub ACompressionSpringThatGoesSolidBeforeItsDerivedFullLengthFails(ByVal Criteria As Short, ByVal Loading As Short, ByVal Fatigue As Short)
        Dim i As clsCompSpringC.Struct_CompSpgInputs = CompressionInputs(Criteria, 1, 70)
        i.LOADING = Loading : i.cboFatigue_1 = Fatigue : i.cboAssemblyInput = 1 : i.txtprelength_1 = 66
        Assert.Contains("3", New clsCompSpringC().Advanced_Calculate(i).FailureString.Split(New String() {"##"}, StringSplitOptions.None))
    End Sub

End Class
