' Drives a running Solid Edge session through late-bound COM calls to build a synchronous-belt
' pulley part and to place or update the assembly relations that couple two or three pulleys. The
' edit functions attach to the running application and walk every occurrence whose name matches a
' given pulley file. They find relations by their attribute-set tags, write teeth ratios into gear
' relations and centre distances into axial offsets, then update the assembly. The place functions
' create relations under the same tag names, so the edit functions can find them later. Loop
' counters and relation holders are class fields shared by all methods, so one instance is not
' suited to overlapping calls. Every public entry point reports 0 for success and 1 for failure
' instead of throwing.
Imports System.Math
Imports SolidEdge.Framework
Imports SolidEdge.Geometry
Imports SolidEdge.Assembly
Imports SolidEdge.Part
Imports SolidEdge.FrameworkSupport

Public Class clsSyncBeltsModel

    Const PI As Double = 3.1415926535897
    Const Seer_Password = "YOUR_PASSWORD"
    Private objApp As SolidEdge.Framework.Interop.Application
    Private objDoc As SolidEdge.Part.Interop.PartDocument
    Private objTradAssembly As SolidEdge.Assembly.Interop.AssemblyDocument
    Private objSyncAssembly As SolidEdge.Assembly.Interop.AssemblyDocument
    ''' <summary>
    ''' Declared as Object so that Occurrences, UpdateAll and the relation properties are resolved
    ''' at run time, whichever assembly document type is active.
    ''' </summary>
    Private objAssembly As Object
    Private objOccurances As Object
    Private activeUnit As Short
    Private objVariables As SolidEdge.Framework.Interop.Variables
    Private objBaseProfile(1) As SolidEdge.Part.Interop.Profile
    Private objModel As SolidEdge.Part.Interop.Model
    Private objModels As SolidEdge.Part.Interop.Models
    Private objSModels As SolidEdge.Part.Interop.SimplifiedModels
    Private objSModel As SolidEdge.Part.Interop.SimplifiedModel
    Private objSimplyfyProfile(2) As SolidEdge.Part.Interop.Profile
    Private objCircle4 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Private objCircle5 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Private objDesignBody As SolidEdge.Part.Interop.Model
    Private objSExtProts As SolidEdge.Part.Interop.ExtrudedProtrusions
    Private objSExtProt As SolidEdge.Part.Interop.ExtrudedProtrusion
    Private objSExtCuts As SolidEdge.Part.Interop.ExtrudedCutouts
    Private objSExtCut As SolidEdge.Part.Interop.ExtrudedCutout
    Private objArc1 As SolidEdge.FrameworkSupport.Interop.Arc2d
    Private objLine1 As SolidEdge.FrameworkSupport.Interop.Line2d
    Private objLine2 As SolidEdge.FrameworkSupport.Interop.Line2d
    Private objLine3 As SolidEdge.FrameworkSupport.Interop.Line2d
    Private objRPlanes As SolidEdge.Part.Interop.RefPlanes
    Private objCircle1 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Private objRevCut1 As SolidEdge.Part.Interop.RevolvedCutout
    Private objRelns As SolidEdge.FrameworkSupport.Interop.Relations2d

    Private objRPatterns As SolidEdge.FrameworkSupport.Interop.CircularPatterns2d
    Private objRPattern As SolidEdge.FrameworkSupport.Interop.CircularPattern2d

    Private objPattern As SolidEdge.Part.Interop.Pattern
    Private objPatternApp As SolidEdge.Framework.Interop.Application
    Private objPatProfile As SolidEdge.Part.Interop.Profile
    Private objPatternPlane As SolidEdge.Part.Interop.RefPlane
    Private lngOffsetType As SolidEdge.Constant.Interop.PatternOffsetTypeConstants
    Private objFeatArray(2) As Object
    Private i As Short
    Private lngStatus As Integer
    Private objExtCut1 As SolidEdge.Part.Interop.ExtrudedCutout
    Private objExtCut2 As SolidEdge.Part.Interop.ExtrudedCutout
    Private objRPProfile As SolidEdge.Part.Interop.Profile
    Private objRefPlane(2) As Object
    Private objWindow As SolidEdge.Framework.Interop.Window
    ''' <summary>
    ''' Class-level counter for the occurrence loops in both edit functions, which is one reason
    ''' calls on one instance must not interleave.
    ''' </summary>
    Private j As Integer
    Private PartOccuranceCount As Integer
    Private objTempFace As SolidEdge.Geometry.Interop.Face
    Private objFirstPart As Object
    Private objSecondPart As Object
    Private objThirdPart As Object
    Private objPartOccurances As Object
    Private objPartOccurance As Object
    Private objGroundRel1 As Object
    Private objGroundRel2 As Object
    Private objGroundRel3 As Object
    Private objAxialRel1 As Object
    Private objAxialRel2 As Object
    Private objAxialRel3 As Object
    Private objAxis1 As Object
    Private objAxis2 As Object
    Private objAxis3 As Object
    Private objCap1 As Object
    Private objCap2 As Object
    Private objCap3 As Object
    Private objSideFaceRef1 As Object
    Private objSideFaceRef2 As Object
    Private objSideFaceRef3 As Object
    Private objFaceAlignRel As Object
    Private objParallelOffsetRel As Object
    Private objGearRel As Object
    ''' <summary>
    ''' Speed ratios relative to pulley 1, e.g. 40 teeth on P2 against 20 on P1 gives GearRatio_12 =
    ''' 2.0.
    ''' </summary>
    Private GearRatio_12, GearRatio_13 As Double
    Private UVMinRange(2), UVMaxRange(2), UVPoints(4) As Double
    Private XYZPoints1(6), XYZPoints2(6), XYZPoints3(6) As Double
    ''' <summary>
    ''' Receives the names of the features created in the pulley part; RSE_SyncBeltsModel fills it
    ''' through its ByRef ModelResult argument.
    ''' </summary>
    Public Structure SystemNames
        Public ToothFeatureName As String
        Public ToothPatternName As String
        Public SimplyProtFeatureName As String
        Public SimplyCutFeatureName As String
    End Structure
    ''' <summary>
    ''' One named part dimension and its value; RSE_SyncBeltsModel hands an array of these to
    ''' EditVariables before setting the groove sizes.
    ''' </summary>
    Public Structure dim_array
        Public dim_name As String
        Public dim_value As Double
    End Structure

    ''' <summary>
    ''' Rewrites the tagged relations reachable from the occurrences of cStrFileName(0) only, so
    ''' relations must be attached to pulley 1's occurrence to be updated; the 0 or 1 result comes
    ''' back boxed in an Object.
    ''' </summary>
    Public Function RSE_EditAssemblyRelationships_2Pulleys(ByVal cStrFileName() As String, _
                                                           ByVal cTeeth_P1 As Double, ByVal cTeeth_P2 As Double, _
                                                           ByVal cCenterDistance12 As Double) As Object

        ' Any COM error jumps to ErrorHandler and returns 1, such as no running Solid Edge, no
        ' active document or a missing property; values written before the error stay, and
        ' UpdateAll is skipped.
        On Error GoTo ErrorHandler

        ' GetObject with no path attaches to an already running Solid Edge instance; if none is
        ' running it raises an error, which returns 1.
        objApp = GetObject(, "SolidEdge.Application")

        If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objAssembly = objTradAssembly
        ElseIf objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objAssembly = objSyncAssembly
        End If


        ' Works on whatever document is active; an active part or draft fails on Occurrences below
        ' and returns 1.
        objAssembly = objApp.ActiveDocument
        ' Double division, so zero teeth on P1 gives Infinity here instead of an error, and the
        ' failure only surfaces when the value is written to the relation.
        GearRatio_12 = cTeeth_P2 / cTeeth_P1

        objPartOccurances = objAssembly.Occurrences
        For j = 1 To objPartOccurances.Count

            objPartOccurance = objPartOccurances.Item(j)

            ' Compares the text before the first colon of the occurrence name, e.g. "p1.par:1"
            ' gives "p1.par", with the file name of the path; every instance of that file matches,
            ' so all of them get edited.
            If ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(0)) Then


                For k As Integer = 1 To objPartOccurance.Relations3d.Count

                    ' Relations are picked by tag, not by type or position; untagged relations are
                    ' left alone, and a relation carrying both tags only takes the gear branch.
                    If objPartOccurance.Relations3d.Item(k).IsAttributeSetPresent("SEERAsmRel_Gear") Then

                        objGearRel = objPartOccurance.Relations3d.Item(k)

                        ' Stored as P2/P1 : 1, e.g. 2 : 1 for 20 and 40 teeth, which is the order
                        ' RSE_PlaceAssemblyRelationships_2Pulleys creates.
                        objGearRel.RatioValue1 = GearRatio_12
                        objGearRel.RatioValue2 = 1

                    ElseIf objPartOccurance.Relations3d.Item(k).IsAttributeSetPresent("SEERAsmRel_Axial") Then

                        objAxialRel1 = objPartOccurance.Relations3d.Item(k)
                        ' The centre distance is passed through unscaled; unlike the groove sizes
                        ' in RSE_SyncBeltsModel, no factor is applied.
                        objAxialRel1.Offset = cCenterDistance12

                    End If
                Next


            End If

        Next

        ' Recomputes the assembly so the new ratios and offsets move the parts.
        objAssembly.UpdateAll(True)
        ' Returning here keeps the success path from falling into ErrorHandler.
        Return 0
ErrorHandler:
        Return 1


    End Function

    ''' <summary>
    ''' Scans the occurrences of all three files, so cStrFileName needs at least three entries or
    ''' the call returns 1. Both gear relations are measured from pulley 1, while pulleys 2 and 3
    ''' are linked only by an axial distance.
    ''' </summary>
    Public Function RSE_EditAssemblyRelationships_3Pulleys(ByVal cStrFileName() As String, _
                                                           ByVal cTeeth_P1 As Double, ByVal cTeeth_P2 As Double, ByVal cTeeth_P3 As Double, _
                                                           ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double, _
                                                           ByVal cCenterDistance23 As Double) As Object

        On Error GoTo ErrorHandler

        objApp = GetObject(, "SolidEdge.Application")

        If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objAssembly = objTradAssembly
        ElseIf objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objAssembly = objSyncAssembly
        End If


        objAssembly = objApp.ActiveDocument
        GearRatio_12 = cTeeth_P2 / cTeeth_P1
        ' With 20, 40 and 30 teeth, the ratios are 2.0 for pulleys 1-2 and 1.5 for pulleys 1-3.
        GearRatio_13 = cTeeth_P3 / cTeeth_P1

        objPartOccurances = objAssembly.Occurrences
        For j = 1 To objPartOccurances.Count

            objPartOccurance = objPartOccurances.Item(j)

            ' Or evaluates all three comparisons; a relation reached from two matching occurrences
            ' is simply written twice with the same value.
            If ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(0)) Or
               ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(1)) Or
               ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(2)) Then


                For k As Integer = 1 To objPartOccurance.Relations3d.Count

                    If objPartOccurance.Relations3d.Item(k).IsAttributeSetPresent("SEERAsmRel_Gear12") Then

                        objGearRel = objPartOccurance.Relations3d.Item(k)

                        ' Stored as 1 : ratio, the reverse of the two-pulley edit, matching the
                        ' order RSE_PlaceAssemblyRelationships_3Pulleys uses for its gear pairs.
                        objGearRel.RatioValue1 = 1
                        objGearRel.RatioValue2 = GearRatio_12

                    ElseIf objPartOccurance.Relations3d.Item(k).IsAttributeSetPresent("SEERAsmRel_Axial12") Then

                        objAxialRel1 = objPartOccurance.Relations3d.Item(k)
                        objAxialRel1.Offset = cCenterDistance12

                    ElseIf objPartOccurance.Relations3d.Item(k).IsAttributeSetPresent("SEERAsmRel_Gear13") Then

                        objGearRel = objPartOccurance.Relations3d.Item(k)
                        objGearRel.RatioValue1 = 1
                        objGearRel.RatioValue2 = GearRatio_13

                    ElseIf objPartOccurance.Relations3d.Item(k).IsAttributeSetPresent("SEERAsmRel_Axial23") Then

                        objAxialRel1 = objPartOccurance.Relations3d.Item(k)
                        ' The Axial23 tag links pulleys 2 and 3 directly; without it only their
                        ' distances to pulley 1 would be held.
                        objAxialRel1.Offset = cCenterDistance23

                    ElseIf objPartOccurance.Relations3d.Item(k).IsAttributeSetPresent("SEERAsmRel_Axial13") Then

                        objAxialRel1 = objPartOccurance.Relations3d.Item(k)
                        objAxialRel1.Offset = cCenterDistance13

                    End If
                Next


            End If

        Next

        objAssembly.UpdateAll(True)
        Return 0
ErrorHandler:
        Return 1


    End Function

    ''' <summary>
    ''' Keeps the text after the last backslash or slash, so "C:\Drive\p1.par" and "/drive/p1.par"
    ''' give "p1.par". A path with neither is returned whole.
    ''' </summary>
    Private Function ExtractFileNameFromPath(ByVal FNameWithFullPath As String) As String
        Dim s() As String = FNameWithFullPath.Split("\"c, "/"c)
        ExtractFileNameFromPath = s(UBound(s))
    End Function

    Private Function ExtractFileNameFromOccuranceName(ByVal OccuranceName As String) As String
        ' Occurrence names carry a ":n" instance suffix, and this keeps the part before the first
        ' colon; a name without a colon is returned whole.
        Dim s() As String = OccuranceName.Split(":")
        ExtractFileNameFromOccuranceName = s(0)
    End Function



    ''' <summary>
    ''' Builds the timing-belt pulley in the active part (made from the pulley template): writes the
    ''' dimension table (OD, HD, PW, PD in mm) and the groove sizes (GD depth and GB bottom width in
    ''' mm, GA angle in degrees) into the part's variables, then adds the tooth groove with its
    ''' pattern of NoOfTeeth and the simplified body, and gives their system names back. Returns 0, or
    ''' 1 when there is no host, no active part or no design model.
    ''' </summary>
    Public Function RSE_SyncBeltsModel(ByVal dims() As dim_array, ByVal cNoOfTeeth As Double, ByVal cPitchDiameter As Double,
                                       ByVal cOutsideDiameter As Double, ByVal cGrooveDepth As Double, ByVal cGrooveBottomWidth As Double,
                                       ByVal cGrooveAngle As Double, ByVal cPulleyWidth As Double, ByRef ModelResult As SystemNames) As Short
        ' Any exception, including late-bound COM failures, returns 1; variables already written
        ' before the failure keep their new values.
        Try
            Dim objPart As Object = ActiveDocument()
            ' OrElse keeps Models from being read on Nothing; a part with no model has no body to
            ' cut teeth into.
            If objPart Is Nothing OrElse objPart.Models.Count < 1 Then Return 1
            ' The dimension table is written first, so the tooth profile built by
            ' AddToothAndPattern sees the updated sizes.
            EditVariables(objPart, dims)
            ' Depth and bottom width are scaled by 1000 before storing, e.g. 0.002 becomes 2; the
            ' angle is stored unscaled.
            EditVariable(objPart, "GD", cGrooveDepth * 1000.0)
            EditVariable(objPart, "GB", cGrooveBottomWidth * 1000.0)
            EditVariable(objPart, "GA", cGrooveAngle)
            ' The feature names are filled into ModelResult, and AddToothAndPattern's status is
            ' passed straight through as this function's result.
            Return AddToothAndPattern(objPart, "ExtrudedCutout", cNoOfTeeth, ModelResult.ToothFeatureName, ModelResult.ToothPatternName,
                                      ModelResult.SimplyProtFeatureName, ModelResult.SimplyCutFeatureName)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Places the relations of a two-pulley drive between the occurrences of cStrFileName(0) and (1),
    ''' tagged as RSE_EditAssemblyRelationships_2Pulleys finds them (SEERAsmRel_Gear with the teeth
    ''' ratio, SEERAsmRel_Axial with the centre distance). Returns 0, or 1 on failure.
    ''' </summary>
    Public Function RSE_PlaceAssemblyRelationships_2Pulleys(ByVal cStrFileName() As String, ByVal cTeeth_P1 As Double, ByVal cTeeth_P2 As Double,
                                                            ByVal cCenterDistance12 As Double) As Object
        Try
            ' Any error here or in PlaceDrivePair, including an active document that is not an
            ' assembly, ends in the Catch and returns 1.
            objAssembly = ActiveDocument()
            ' Ratio P2/P1 : 1 under the tags RSE_EditAssemblyRelationships_2Pulleys searches for,
            ' so a later edit keeps the same sense.
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(1), "SEERAsmRel_Gear", cTeeth_P2 / cTeeth_P1, 1, "SEERAsmRel_Axial", cCenterDistance12)
            objAssembly.UpdateAll()
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Places the relations of a three-pulley drive, tagged as RSE_EditAssemblyRelationships_3Pulleys
    ''' finds them (gear 1-2 and 1-3, axial 1-2, 1-3 and 2-3). Returns 0, or 1 on failure.
    ''' </summary>
    Public Function RSE_PlaceAssemblyRelationships_3Pulleys(ByVal cStrFileName() As String, ByVal cTeeth_P1 As Double, ByVal cTeeth_P2 As Double,
                                                            ByVal cTeeth_P3 As Double, ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double,
                                                            ByVal cCenterDistance23 As Double) As Object
        Try
            objAssembly = ActiveDocument()
            ' Gear ratios are stored as 1 : ratio under numbered tags, matching the order and
            ' names RSE_EditAssemblyRelationships_3Pulleys expects.
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(1), "SEERAsmRel_Gear12", 1, cTeeth_P2 / cTeeth_P1, "SEERAsmRel_Axial12", cCenterDistance12)
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(2), "SEERAsmRel_Gear13", 1, cTeeth_P3 / cTeeth_P1, "SEERAsmRel_Axial13", cCenterDistance13)
            ' The 2-3 pair only needs the Axial23 tag, since the edit function reads no gear tag
            ' for pulleys 2 and 3.
            PlaceDrivePair(objAssembly, cStrFileName(1), cStrFileName(2), "", 1, 1, "SEERAsmRel_Axial23", cCenterDistance23)
            ' Recomputes once after all three pairs are placed, so the solve sees every relation
            ' together.
            objAssembly.UpdateAll()
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function
End Class
