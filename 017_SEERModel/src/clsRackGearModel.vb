Option Strict Off
Option Explicit On

Imports SolidEdge.Framework.Interop
Imports SolidEdge.Part.Interop
Imports SolidEdge.Assembly.Interop
Imports SolidEdge.Constant.Interop
Imports SolidEdge.Geometry.Interop
Imports System.Runtime.InteropServices.Marshal
Imports SolidEdge.FrameworkSupport.Interop
Imports System.Math


''' <summary>
''' Updates the rack-and-pinion relations in the active assembly for straight, external and internal
''' racks.
''' </summary>
Public Class clsRackGearModel

    Public Enum FailureReason
        None_DrawnWell = 0
        UnknownError = 1
        ProfileNotClosed = 2
        ProblemWithPattern = 3
        ReferencePlanesNotAddedCorrectly = 4
        SwepthProtrusionNotOk = 5
    End Enum

    Public Enum RackType
        RectangularRack = 0
        CircularRackExternal = 1
        CircularRackInternal = 2
    End Enum

    Public Structure SystemNames
        Dim ToothFeatureName As String
        Dim ToothPatternName As String
        Dim ToothCutName As String
        Dim SimplyProtFeatureName As String
        Dim SimplyCutFeatureName As String
        Dim RackSectorCutOff As String
        Dim BossForRack As String
        Dim HoleCutAgain As String
    End Structure
    Public Structure dim_array
        Dim dim_name As String
        Dim dim_value As Double
    End Structure

    ''' <summary>
    ''' Hides every profile and reference plane, then fits the first window. The document needs at
    ''' least one open window.
    ''' </summary>
    Private Sub HideProfilesAndRefPlanes(ByVal objdoc As SolidEdge.Part.Interop.PartDocument)
        Dim i As Short
        Dim j As Short

        For i = 1 To objdoc.ProfileSets.Count
            For j = 1 To objdoc.ProfileSets.Item(i).Profiles.Count
                objdoc.ProfileSets.Item(i).Profiles.Item(j).Visible = False
            Next

        Next

        For i = 1 To objdoc.RefPlanes.Count
            objdoc.RefPlanes.Item(i).Visible = False
        Next

        Dim objWindow As SolidEdge.Framework.Interop.Window

        objWindow = objdoc.Windows.Item(1)
        objWindow.View.Fit()

        j = 0
        i = 0
        ' This clears only the local parameter and does not affect the caller's reference.
        objdoc = Nothing
    End Sub

    ''' <summary>
    ''' Returns True whenever it completes. There is no error handler, so a failing call raises to
    ''' the caller. Only occurrences of cStrFileName(0) are searched.
    ''' </summary>
    Public Function RSE_EditAssemblyRelations(ByVal cStrFileName() As String, ByVal cGearRatio As Double, ByVal TypeOfRack As RackType, ByVal PinionPitchDiameter As Double) As Boolean

        Dim objApp As SolidEdge.Framework.Interop.Application

        Dim objPartOccurances As Object
        Dim objPartOccurance As Object

        Dim objGearRel As Object
        Dim objAxialRel As Object
        Dim objRelns As Object

        Dim PinPitchCircum As Double = 0.0
        ' π times the pitch diameter; a diameter of 40 gives about 125.66.
        PinPitchCircum = 3.141592653589793 * PinionPitchDiameter


        objApp = GetObject(, "SolidEdge.Application")

        If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
        ElseIf objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
        End If

        objPartOccurances = objApp.ActiveDocument.Occurrences
        For j As Integer = 1 To objPartOccurances.Count
            objPartOccurance = objPartOccurances.Item(j)
            If (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(0))) Then
                Dim Reln_Count As Integer
                Reln_Count = objPartOccurance.Relations3d.Count
                For i As Integer = 1 To Reln_Count
                    objRelns = objPartOccurance.Relations3d.Item(i)
                    ' The tangent offset is set only for internal racks, and it is set to the
                    ' pinion pitch diameter. For other rack types the offset is left unchanged.
                    If objRelns.IsAttributeSetPresent("SEERAsmRel_Tangent") Then
                        objAxialRel = objRelns

                        Select Case TypeOfRack
                            Case RackType.RectangularRack

                            Case RackType.CircularRackExternal

                            Case RackType.CircularRackInternal

                                objAxialRel.Offset = PinionPitchDiameter

                        End Select


                    ElseIf objRelns.IsAttributeSetPresent("SEERAsmRel_Gear") Then
                        objGearRel = objRelns
                        Select Case TypeOfRack
                            ' A straight rack pairs 1 with the pitch circumference instead of a
                            ' tooth ratio.
                            Case RackType.RectangularRack
                                objGearRel.RatioValue1 = 1
                                objGearRel.RatioValue2 = PinPitchCircum

                            ' Circular racks take the caller's ratio directly, with 1 as the
                            ' second value.
                            Case RackType.CircularRackExternal, RackType.CircularRackInternal
                                objGearRel.RatioValue1 = cGearRatio
                                objGearRel.RatioValue2 = 1

                        End Select

                    End If
                Next
            End If
        Next

        RSE_EditAssemblyRelations = True
    End Function


    ''' <summary>
    ''' Returns the text after the last backslash or slash. A string without one comes back whole.
    ''' </summary>
    Private Function ExtractFileNameFromPath(ByVal FNameWithFullPath As String) As String
        Dim strarray() As String
        Dim strTemp As String
        strarray = FNameWithFullPath.Split("\"c, "/"c)
        strTemp = strarray(UBound(strarray))
        ExtractFileNameFromPath = strTemp
    End Function

    ''' <summary>
    ''' Returns the text before the first colon. A name without a colon comes back whole.
    ''' </summary>
    Private Function ExtractFileNameFromOccuranceName(ByVal OccuranceName As String) As String
        Dim strarray() As String
        Dim strTemp As String
        strarray = OccuranceName.Split(":")
        strTemp = strarray(0)
        ExtractFileNameFromOccuranceName = strTemp
    End Function



    ''' <summary>
    ''' External gear (the pinion, or a circular external rack): the involute flank (x, y pairs in
    ''' metres, AR points), tooth counts, and the diameters, face width and root fillet in mm. Sets
    ''' the part's variables from DimArray and the tip and base diameters and root fillet, adds the
    ''' tooth (extruded protrusion) and its pattern and gives back their system names. Returns 0,
    ''' or 1 when the flank is unusable or the part cannot be edited.
    ''' </summary>
    Public Function RSE_ExternalGear(ByVal Arr_AlphaInvolute() As Double, ByVal AR As Integer, ByVal NoOfTeeth As Double, ByVal EffectiveNoOfTeeth As Double,
                                     ByVal FaceWidth As Double, ByVal PitchDiameter As Double, ByVal RootDiameter As Double, ByVal RootFillet As Double,
                                     ByVal BaseDiameter As Double, ByVal MountingHoleDia As Double, ByVal DimArray() As dim_array,
                                     ByVal TipDiameter As Double, ByRef ColName As SystemNames) As Integer
        Try
            If Not ProfileIsUsable(Arr_AlphaInvolute) OrElse AR < 2 Then Return 1
            Dim objDoc As Object = ActiveDocument()
            EditVariables(objDoc, DimArray)
            EditVariable(objDoc, "TD", TipDiameter)
            EditVariable(objDoc, "BD", BaseDiameter)
            EditVariable(objDoc, "RF", RootFillet)
            ' A circular rack is a sector: its pattern covers the effective tooth count.
            Return AddRackTeeth(objDoc, EffectiveNoOfTeeth, ColName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Internal circular rack: the flank, tooth counts, diameters (mm), sector angle (degrees) and
    ''' outside diameter. Sets the variables and the sector angle SA, adds the tooth and its
    ''' pattern. Returns 0, or 1.
    ''' </summary>
    Public Function RSE_InternalGear(ByVal Arr_AlphaInvolute() As Double, ByVal AR As Integer, ByVal NoOfTeeth As Double, ByVal EffectiveNoOfTeeth As Double,
                                     ByVal FaceWidth As Double, ByVal RootDiameter As Double, ByVal RootFillet As Double, ByVal BaseDiameter As Double,
                                     ByVal TipDiameter As Double, ByVal PitchDiameter As Double, ByVal SectorAngle As Double, ByVal OutsideDiameter As Double,
                                     ByVal DimArray() As dim_array, ByRef ColName As SystemNames) As Integer
        Try
            If Not ProfileIsUsable(Arr_AlphaInvolute) OrElse AR < 2 Then Return 1
            Dim objDoc As Object = ActiveDocument()
            EditVariables(objDoc, DimArray)
            EditVariable(objDoc, "RD", RootDiameter)
            EditVariable(objDoc, "TD", TipDiameter)
            EditVariable(objDoc, "RF", RootFillet)
            EditVariable(objDoc, "SA", SectorAngle)
            Return AddRackTeeth(objDoc, EffectiveNoOfTeeth, ColName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Straight rack: face width, root fillet, module (mm), tooth count and pressure angle
    ''' (degrees). Sets the variables (b, H, l, hf of DimArray), the module m and pressure angle PA,
    ''' adds the tooth and its linear pattern. Returns 0, or 1 when a dimension is not positive.
    ''' </summary>
    Public Function RectangularRackGear(ByVal FaceWidth As Double, ByVal RootFillet As Double, ByVal DimArray() As dim_array, ByRef ColName As SystemNames,
                                        ByVal ModuleValue As Double, ByVal NoOfTeeth As Double, ByVal PressureAngle As Double) As Integer
        Try
            If Not (FaceWidth > 0 AndAlso ModuleValue > 0 AndAlso NoOfTeeth >= 1) Then Return 1
            Dim objDoc As Object = ActiveDocument()
            EditVariables(objDoc, DimArray)
            EditVariable(objDoc, "m", ModuleValue)
            EditVariable(objDoc, "PA", PressureAngle)
            EditVariable(objDoc, "RF", RootFillet)
            Return AddRackTeeth(objDoc, NoOfTeeth, ColName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    Private Function AddRackTeeth(ByVal objDoc As Object, ByVal Teeth As Double, ByRef ColName As SystemNames) As Integer
        ColName.ToothCutName = ""
        ColName.RackSectorCutOff = ""
        ColName.BossForRack = ""
        ColName.HoleCutAgain = ""
        Return AddToothAndPattern(objDoc, "ExtrudedProtrusion", Teeth, ColName.ToothFeatureName, ColName.ToothPatternName,
                                  ColName.SimplyProtFeatureName, ColName.SimplyCutFeatureName)
    End Function

    ''' <summary>
    ''' Adds the relations of a pinion (cStrFileName(0)) and its rack (cStrFileName(1)) in the
    ''' active assembly, the rack-and-pinion relation tagged SEERAsmRel_Gear and the tangent
    ''' relation tagged SEERAsmRel_Tangent, then sets them through RSE_EditAssemblyRelations. False
    ''' when the two parts are not placed.
    ''' </summary>
    Public Function RSE_PlaceAssemblyRelations(ByVal cStrFileName() As String, ByVal cGearRatio As Double, ByVal TypeOfRack As RackType,
                                               ByVal PinionPitchDiameter As Double, ByVal PinionTeeth As Double) As Boolean
        Try
            Dim objAsm As Object = ActiveDocument()
            Dim occ1 As String = OccurrenceOf(objAsm, cStrFileName(0))
            Dim occ2 As String = OccurrenceOf(objAsm, cStrFileName(1))
            If occ1 = "" OrElse occ2 = "" Then Return False
            TaggedRelation(objAsm, "SEERAsmRel_Gear", If(TypeOfRack = RackType.RectangularRack, "RackAndPinion", "Gear"), occ1, occ2, True)
            TaggedRelation(objAsm, "SEERAsmRel_Tangent", "Tangent", occ1, occ2, True)
            Return RSE_EditAssemblyRelations(cStrFileName, cGearRatio, TypeOfRack, PinionPitchDiameter)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
