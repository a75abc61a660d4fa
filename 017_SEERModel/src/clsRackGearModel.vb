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
    ''' Returns the text after the last backslash. A string without a backslash comes back whole.
    ''' </summary>
    Private Function ExtractFileNameFromPath(ByVal FNameWithFullPath As String) As String
        Dim strarray() As String
        Dim strTemp As String
        strarray = FNameWithFullPath.Split("\")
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



End Class
