Imports System.IO
Imports SEERModel
Imports Xunit

' (One host runs at a time: the test classes that start one share a collection.)
' The 017 routines the gear calculators call to build their parts and relations, run against the
' host stand-in on the calculators' own templates (out/SEER/Templates).
<Collection("The running host")>
Public Class GearModelTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for every test and disposes it afterwards. Each test therefore
    ''' gets its own host, and Dispose quits it.
    ''' </summary>
    Private ReadOnly mHost As New SolidEdgeHost.Application()

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Quit()
    End Sub

    Private Function Template(ByVal Name As String) As Object
        ' Creates a new part document from the named template in SEER/Templates under the test's
        ' base directory.
        Return mHost.Documents.Add("SolidEdge.PartDocument", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SEER", "Templates", Name))
    End Function

    Private Shared Function Millimetres(ByVal Doc As Object, ByVal Name As String) As Double
        ' The document's variables hold metres. For example, a stored 0.06708 gives 67.08 mm,
        ' which is comparable with the millimetre inputs.
        Return CDbl(Doc.Variables.Item(Name).Value) * 1000
    End Function

    Private Shared Function Profile() As Double()
        ' The same six numbers are passed as both tooth profiles. Only their presence matters
        ' here, since an empty first profile is refused.
        Return {0.01, 0.0, 0.0105, 0.0005, 0.011, 0.0012}
    End Function

    <Fact>
    Public Sub StraightBevelGearSetsTheBlankAndAddsTheToothAndItsPattern()
        Dim lDoc As Object = Template("SEER_BevelGear.par")
        ' Eight entries, of which only the named ones are set. The rest keep empty names and zero
        ' values.
        Dim lDims(7) As clsSpurGearModel.dim_array
        lDims(0).dim_name = "a1" : lDims(0).dim_value = 67.08
        lDims(1).dim_name = "a2" : lDims(1).dim_value = 20
        lDims(4).dim_name = "alfa1" : lDims(4).dim_value = 23.2
        Dim lNames As clsSpurGearModel.SystemNames

        ' A return of 0 means the part was built. The routine also fills in the feature names held
        ' in lNames.
        Assert.Equal(0S, New clsSpurGearModel().RSE_BevelGear_Straight(Profile(), Profile(), lNames, 24, lDims, 67.08, 47.08, {60.0, 42.1}, 4))

        Assert.Equal(67.08, Millimetres(lDoc, "a1"), 6)
        Assert.Equal(20.0, Millimetres(lDoc, "a2"), 6)
        ' alfa1 is stored in radians and converted back to the 23.2 degrees that was given.
        Assert.Equal(23.2, CDbl(lDoc.Variables.Item("alfa1").Value) * 180 / Math.PI, 6)
        Assert.Equal(47.08, Millimetres(lDoc, "InnerConeDistance"), 6)
        Assert.Equal(24.0, CDbl(lDoc.Variables.Item("NoOfTeeth").Value), 9)
        ' The tooth and its pattern are looked up by the names the routine wrote into lNames.
        Dim lTooth As Object = lDoc.Models.Item(1).SweptCutouts.Item(lNames.ToothFeatureName)
        Assert.Equal("Tooth", lTooth.Name)
        Dim lPattern As Object = lDoc.Models.Item(1).Patterns.Item(lNames.ToothPatternName)
        Assert.False(CBool(lPattern.Suppress))
    End Sub

    <Fact>
    Public Sub ABevelGearWithoutAToothProfileIsNotBuilt()
        Dim lDoc As Object = Template("SEER_BevelGear.par")
        Dim lDims(7) As clsSpurGearModel.dim_array
        Dim lNames As clsSpurGearModel.SystemNames

        ' With an empty first profile the routine returns 1, and the document is left with no
        ' cutouts and no patterns.
        Assert.Equal(1S, New clsSpurGearModel().RSE_BevelGear_Straight(New Double() {}, Profile(), lNames, 24, lDims, 67.08, 47.08, {60.0, 42.1}, 4))
        Assert.Equal(0, CInt(lDoc.Models.Item(1).SweptCutouts.Count))
        Assert.Equal(0, CInt(lDoc.Models.Item(1).Patterns.Count))
    End Sub

    ' A straight rack of module 2, 30 teeth: the bar's variables and a pattern of 30 teeth; a zero
    ' module builds nothing.
    <Fact>
    Public Sub StraightRackSetsTheBarAndTheTeeth()
        Dim lDoc As Object = Template("SEER_RackRectangularGear.par")
        Dim lDims(4) As clsRackGearModel.dim_array
        lDims(1).dim_name = "b" : lDims(1).dim_value = 25
        lDims(2).dim_name = "H" : lDims(2).dim_value = 6
        lDims(3).dim_name = "l" : lDims(3).dim_value = 188.5
        lDims(4).dim_name = "hf" : lDims(4).dim_value = 2.5
        Dim lNames As clsRackGearModel.SystemNames

        ' The bar length is 30 teeth times a pitch of π × 2 mm: 30 × 6.2832 = 188.5 mm, which
        ' matches l.
        Assert.Equal(0, New clsRackGearModel().RectangularRackGear(25, 0.76, lDims, lNames, 2, 30, 20))
        Assert.Equal(188.5, Millimetres(lDoc, "l"), 6)
        Assert.Equal(2.0, Millimetres(lDoc, "m"), 6)
        Assert.Equal(30.0, CDbl(lDoc.Variables.Item("NoOfTeeth").Value), 9)
        Assert.Equal("Tooth", lDoc.Models.Item(1).ExtrudedProtrusions.Item(lNames.ToothFeatureName).Name)

        ' A zero module returns 1 on the same document.
        Assert.Equal(1, New clsRackGearModel().RectangularRackGear(25, 0.76, lDims, lNames, 0, 30, 20))
    End Sub

    ' The worm gear's tooth pattern holds pi d2 / p teeth: d2 = 80 mm, axial pitch 2 pi mm give 40.
    <Fact>
    Public Sub WormGearPatternHoldsTheTeethOfItsPitchCircle()
        Dim lDoc As Object = Template("SEER_WormGear.par")
        Dim lDims(7) As clsWormGearsModel.dim_array
        lDims(0).dim_name = "GW" : lDims(0).dim_value = 18
        lDims(2).dim_name = "CD" : lDims(2).dim_value = 50
        Dim lNames As New clsWormGearsModel.SystemNames

        ' The wheel's pitch circle is π × 80 = 251.3 mm. Dividing by the axial pitch of 2π mm
        ' gives 40 teeth.
        Assert.Equal(0S, New clsWormGearsModel().RSE_WormGear(40, 18, 88, 80, 20, 2 * Math.PI, 3.14, 4.4, 50, 12, 5.71, 15, lDims, lNames))
        Assert.Equal(40.0, CDbl(lDoc.Variables.Item("NoOfTeeth").Value), 9)
        Assert.Equal(50.0, Millimetres(lDoc, "CD"), 6)
        Assert.Equal("Tooth", lDoc.Models.Item(1).RevolvedCutouts.Item(lNames.ToothFeatureName).Name)
    End Sub

    ' Placing a spur pair adds the tagged gear relation (ratio zP : zG) and the axial relation at the
    ' centre distance; editing sets the same relations to the new values without adding others.
    <Fact>
    Public Sub SpurPairRelationsArePlacedThenEdited()
        ' A uniquely named temporary folder keeps runs from clashing, and the Finally block
        ' deletes it.
        Dim lFolder As String = Path.Combine(Path.GetTempPath(), "SEERGearsTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(lFolder)
        Try
            Dim lFiles(1) As String
            For i As Integer = 0 To 1
                Dim lPart As Object = Template("SEER_ExtSpurGear.par")
                lFiles(i) = Path.Combine(lFolder, "Gear" & i & ".par")
                ' Each part is saved and closed so that the assembly can place it from its file.
                lPart.SaveAs(lFiles(i))
                lPart.Close()
            Next
            Dim lAsm As Object = mHost.Documents.Add("SolidEdge.AssemblyDocument")
            lAsm.Occurrences.AddWithTransform(lFiles(0), 0, 0, 0, 0, 0, 0)
            lAsm.Occurrences.AddWithTransform(lFiles(1), 0, 0, 0, 0, 0, 0)
            Dim lModel As New clsSpurGearModel()

            ' The relations are placed with 20 : 40 teeth and a 0.06 m centre distance. The edit
            ' then sets 20 : 50 and 0.07 m.
            Assert.True(lModel.RSE_PlaceAssemblyRelations(lFiles, 2, 0, 0.04, 0.06, 20, 40))
            Assert.True(lModel.RSE_EditAssemblyRelations(lFiles, 2.5, 0, 0.04, 0.07, 20, 50))

            ' Exactly two relations remain, which shows the edit changed the existing relations
            ' rather than adding new ones.
            Assert.Equal(2, CInt(lAsm.Relations3d.Count))
            For Each lRel As Object In lAsm.Relations3d
                ' The attribute set tells the gear relation apart from the axial one.
                If lRel.IsAttributeSetPresent("SEERAsmRel_Gear") Then
                    Assert.Equal(20.0, CDbl(lRel.RatioValue1))
                    Assert.Equal(50.0, CDbl(lRel.RatioValue2))
                Else
                    Assert.True(lRel.IsAttributeSetPresent("SEERAsmRel_Axial"))
                    ' The axial offset holds the edited centre distance, 0.07 m.
                    Assert.Equal(0.07, CDbl(lRel.Offset), 9)
                End If
            Next
        Finally
            Directory.Delete(lFolder, True)
        End Try
    End Sub

End Class
