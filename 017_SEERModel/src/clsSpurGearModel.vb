Option Strict Off
Option Explicit On

''' <summary>
''' The kinds of spur gear pair the spur gear calculator's guide names (SpurGear.SEERSpurGuide
''' GearType): an external pair (0) or a pinion in an internal ring gear (1).
''' </summary>
Public Class SpurGearStructure
    Public Enum ComponentType
        gear = 0
        internalGear = 1
    End Enum
End Class

''' <summary>
''' Builds the bevel gear parts (straight and spiral) in the active part from the template's
''' variables, and places or edits the assembly relations of spur and bevel gear pairs: a gear
''' relation tagged SEERAsmRel_Gear with the ratio, plus an axial offset (spur: centre distance)
''' or an angle (bevel: shaft angle) tagged SEERAsmRel_Axial / SEERAsmRel_Angle.
''' </summary>
Public Class clsSpurGearModel

    Public Structure SystemNames
        Dim SimplyCutFeatureName As String
        Dim SimplyProtFeatureName As String
        Dim ToothFeatureName As String
        Dim ToothPatternName As String
    End Structure
    Public Structure dim_array
        Dim dim_name As String
        Dim dim_value As Double
    End Structure

    ''' <summary>
    ''' Straight bevel gear: the outer (ArrDim5) and inner (ArrDim6) tooth profiles as x, y pairs in
    ''' metres, the blank dimensions in cvalue_arr (mm, degrees), the outer and inner cone
    ''' distances Ang/Ang1 (mm), the pitch diameters of the two profile ends and the spacing of the
    ''' pitch points. Sets the blank variables, the cone distances and profile pitch diameters,
    ''' adds the swept tooth cutout and its pattern and returns their system names. Returns 0, or 1
    ''' when a profile is unusable or the part cannot be edited.
    ''' </summary>
    Public Function RSE_BevelGear_Straight(ByVal ArrDim5() As Double, ByVal ArrDim6() As Double, ByRef MySystemNames As SystemNames,
                                           ByVal cNumberofTeeth As Double, ByVal cvalue_arr() As dim_array, ByVal Ang As Double,
                                           ByVal Ang1 As Double, ByVal PitchDias() As Double, ByVal interval As Double) As Short
        Try
            If Not ProfileIsUsable(ArrDim5) OrElse Not ProfileIsUsable(ArrDim6) Then Return 1
            Dim objDoc As Object = ActiveDocument()
            EditVariables(objDoc, cvalue_arr)
            EditVariable(objDoc, "OuterConeDistance", Ang)
            EditVariable(objDoc, "InnerConeDistance", Ang1)
            EditVariable(objDoc, "OuterProfilePitchDia", PitchDias(0))
            EditVariable(objDoc, "InnerProfilePitchDia", PitchDias(1))
            Return AddToothAndPattern(objDoc, "SweptCutout", cNumberofTeeth, MySystemNames.ToothFeatureName, MySystemNames.ToothPatternName,
                                      MySystemNames.SimplyProtFeatureName, MySystemNames.SimplyCutFeatureName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Spiral bevel gear: outer and inner tooth profiles and the spiral (x, y pairs in metres), the
    ''' blank dimensions, the profile radii and pitch diameters (mm), the spiral angle (radians),
    ''' the turn of the inner profile (degrees) and the hand (0 right, 1 left). Sets the blank
    ''' variables and the spiral's, adds the swept tooth cutout and its pattern. Returns 0, or 1.
    ''' </summary>
    Public Function RSE_BevelGear_Spiral(ByVal OuterInvolutePoints() As Double, ByVal InnerInvolutePoints() As Double, ByVal SpiralCurve() As Double,
                                         ByRef system_name As SystemNames, ByVal cNumberofTeeth As Double, ByVal value_accept() As dim_array,
                                         ByVal RcdAddendumRadius As Double, ByVal RstInvRad As Double, ByVal ProfilePitchDia() As Double,
                                         ByVal WidthAddendum() As Integer, ByVal SpiralAngle As Double, ByVal Height_inc As Double,
                                         ByVal SpiralAngDirection As Short) As Short
        Try
            If Not ProfileIsUsable(OuterInvolutePoints) OrElse Not ProfileIsUsable(InnerInvolutePoints) OrElse Not ProfileIsUsable(SpiralCurve) Then Return 1
            Dim objDoc As Object = ActiveDocument()
            EditVariables(objDoc, value_accept)
            EditVariable(objDoc, "OuterConeDistance", RcdAddendumRadius)
            EditVariable(objDoc, "InnerConeDistance", RstInvRad)
            EditVariable(objDoc, "OuterProfilePitchDia", ProfilePitchDia(0))
            EditVariable(objDoc, "InnerProfilePitchDia", ProfilePitchDia(1))
            EditVariable(objDoc, "SpiralAngle", SpiralAngle * 180 / Math.PI)
            EditVariable(objDoc, "SpiralTurn", Height_inc)
            EditVariable(objDoc, "SpiralHand", SpiralAngDirection)
            Return AddToothAndPattern(objDoc, "SweptCutout", cNumberofTeeth, system_name.ToothFeatureName, system_name.ToothPatternName,
                                      system_name.SimplyProtFeatureName, system_name.SimplyCutFeatureName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Places (EditFlag False) or edits the relations of a bevel pair in the active assembly: gear
    ''' ratio zP : zG and the shaft angle (radians) between the axes.
    ''' </summary>
    Public Function Rse_BEVELGearAssembly(ByVal strFiles() As String, ByVal GearRatio As Double, ByVal ShaftAngle As Double,
                                          ByVal NumberOfTeethP As Double, ByVal NumberOfTeethG As Double, ByVal EditFlag As Boolean) As Boolean
        Try
            Dim objAsm As Object = ActiveDocument()
            Dim occ1 As String = OccurrenceOf(objAsm, strFiles(0))
            Dim occ2 As String = OccurrenceOf(objAsm, strFiles(1))
            If occ1 = "" OrElse occ2 = "" Then Return False
            Dim gearRel As Object = TaggedRelation(objAsm, "SEERAsmRel_Gear", "Gear", occ1, occ2, Not EditFlag)
            Dim angleRel As Object = TaggedRelation(objAsm, "SEERAsmRel_Angle", "Angle", occ1, occ2, Not EditFlag)
            If gearRel IsNot Nothing Then
                gearRel.RatioValue1 = NumberOfTeethP
                gearRel.RatioValue2 = NumberOfTeethG
            End If
            If angleRel IsNot Nothing Then angleRel.Offset = ShaftAngle
            objAsm.UpdateAll()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Adds the gear and centre-distance relations of a spur pair, then sets them.</summary>
    Public Function RSE_PlaceAssemblyRelations(ByVal cStrFileName() As String, ByVal cGearRatio As Double, ByVal GearType As Integer,
                                               ByVal PinionPitchDiameter As Double, ByVal CentreDistance As Double,
                                               ByVal NumberOfTeethP As Double, ByVal NumberOfTeethG As Double) As Boolean
        Return SpurRelations(cStrFileName, GearType, CentreDistance, NumberOfTeethP, NumberOfTeethG, True)
    End Function

    ''' <summary>Sets the tagged gear and centre-distance relations of a spur pair placed before.</summary>
    Public Function RSE_EditAssemblyRelations(ByVal cStrFileName() As String, ByVal cGearRatio As Double, ByVal GearType As Integer,
                                              ByVal PinionPitchDiameter As Double, ByVal CentreDistance As Double,
                                              ByVal NumberOfTeethP As Double, ByVal NumberOfTeethG As Double) As Boolean
        Return SpurRelations(cStrFileName, GearType, CentreDistance, NumberOfTeethP, NumberOfTeethG, False)
    End Function

    ''' <summary>
    ''' Ratio zP : zG (an internal pair turns the same way: the ratio is negative), the axes apart by
    ''' the centre distance.
    ''' </summary>
    Private Function SpurRelations(ByVal cStrFileName() As String, ByVal GearType As Integer, ByVal CentreDistance As Double,
                                   ByVal NumberOfTeethP As Double, ByVal NumberOfTeethG As Double, ByVal add As Boolean) As Boolean
        Try
            Dim objAsm As Object = ActiveDocument()
            Dim occ1 As String = OccurrenceOf(objAsm, cStrFileName(0))
            Dim occ2 As String = OccurrenceOf(objAsm, cStrFileName(1))
            If occ1 = "" OrElse occ2 = "" Then Return False
            Dim gearRel As Object = TaggedRelation(objAsm, "SEERAsmRel_Gear", "Gear", occ1, occ2, add)
            Dim axialRel As Object = TaggedRelation(objAsm, "SEERAsmRel_Axial", "Axial", occ1, occ2, add)
            If gearRel IsNot Nothing Then
                gearRel.RatioValue1 = NumberOfTeethP
                gearRel.RatioValue2 = If(GearType = SpurGearStructure.ComponentType.internalGear, -NumberOfTeethG, NumberOfTeethG)
            End If
            If axialRel IsNot Nothing Then axialRel.Offset = CentreDistance
            objAsm.UpdateAll()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
