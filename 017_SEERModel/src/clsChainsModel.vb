' Works in a running Solid Edge session to build chain sprockets and link them in an assembly.
' RSE_ChainsModel writes the sprocket's sizes into the active part's variables, adds the tooth,
' pattern, bore and strand cuts, and reports their system names through SystemNames. The Place
' functions add gear and axial relations between sprocket occurrences, each tagged with an
' attribute set. The Edit functions later find those relations by the same tags and rewrite their
' ratio and offset, so the tag strings on both sides must match. Option Strict Off lets the
' Object-typed members below be called late-bound, and each public function returns 0 on success
' or 1 on failure.
Option Strict Off
Option Explicit On

Imports SolidEdge.Framework.Interop
Imports SolidEdge.Part.Interop
Imports SolidEdge.Assembly.Interop
Imports SolidEdge.Constant.Interop
Imports SolidEdge.Geometry.Interop
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports SolidEdge.FrameworkSupport.Interop
Imports System.Math

Public Class clsChainsModel
    Const PI As Double = 3.141592653589793
    Const Seer_Password As String = "<password>"

    Dim objApp As SolidEdge.Framework.Interop.Application
    Dim objDoc As SolidEdge.Part.Interop.PartDocument
    Dim objTradAssembly As SolidEdge.Assembly.Interop.AssemblyDocument
    Dim objSyncAssembly As SolidEdge.Assembly.Interop.AssemblyDocument

    ''' <summary>
    ''' Late-bound handle to the assembly. Both the Edit and Place functions assign it, so it keeps
    ''' whatever document the last call used.
    ''' </summary>
    Dim objAssembly As Object
    Dim activeUnit As Short
    Dim objVariables As SolidEdge.Framework.Interop.Variables
    Dim objBaseProfile(0 To 5) As SolidEdge.Part.Interop.Profile
    Dim objModel As SolidEdge.Part.Interop.Model
    Dim objModels As SolidEdge.Part.Interop.Models

    Dim objSModels As SolidEdge.Part.Interop.SimplifiedModels
    Dim objSModel As SolidEdge.Part.Interop.SimplifiedModel
    Dim objSimplyfyProfile(0 To 2) As SolidEdge.Part.Interop.Profile
    Dim objCircle4 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Dim objCircle5 As SolidEdge.FrameworkSupport.Interop.Circle2d

    Dim objDesignBody As SolidEdge.Part.Interop.Model
    Dim objSExtProts As SolidEdge.Part.Interop.ExtrudedProtrusions
    Dim objSExtProt As SolidEdge.Part.Interop.ExtrudedProtrusion
    Dim objSExtCuts As SolidEdge.Part.Interop.ExtrudedCutouts
    Dim objSExtCut As SolidEdge.Part.Interop.ExtrudedCutout
    Dim objArc1 As SolidEdge.FrameworkSupport.Interop.Arc2d
    Dim objArc2 As SolidEdge.FrameworkSupport.Interop.Arc2d
    Dim objArc3 As SolidEdge.FrameworkSupport.Interop.Arc2d
    Dim objArc4 As SolidEdge.FrameworkSupport.Interop.Arc2d
    Dim objArc5 As SolidEdge.FrameworkSupport.Interop.Arc2d
    Dim objLine1 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine2 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine3 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine4 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objRPAxisLine As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objAxisProfile As SolidEdge.Part.Interop.Profile
    Dim objRPRAxis As SolidEdge.Part.Interop.RefAxis
    Dim objLine5 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objRPlanes As SolidEdge.Part.Interop.RefPlanes
    Dim objCircle1 As SolidEdge.FrameworkSupport.Interop.Circle2d
    Dim objRevCut1 As SolidEdge.Part.Interop.RevolvedCutout
    Dim objRelns As SolidEdge.FrameworkSupport.Interop.Relations2d
    Dim objRPatterns As SolidEdge.FrameworkSupport.Interop.CircularPatterns2d
    Dim objRPattern As SolidEdge.FrameworkSupport.Interop.CircularPattern2d
    Dim objPattern As SolidEdge.Part.Interop.Pattern
    Dim objPatternApp As SolidEdge.Framework.Interop.Application
    Dim objPatProfile As SolidEdge.Part.Interop.Profile
    Dim objPatternPlane As SolidEdge.Part.Interop.RefPlane
    Dim lngOffsetType As SolidEdge.Constant.Interop.PatternOffsetTypeConstants
    Dim objFeatArray(0 To 2) As Object
    ''' <summary>
    ''' Class-level loop counter for the relation loops in the Edit functions. Being Short, it
    ''' limits the relation index to 32767.
    ''' </summary>
    Dim i As Short
    Dim lngStatus As Integer
    Dim objExtCut1 As SolidEdge.Part.Interop.ExtrudedCutout
    Dim objExtCut2 As SolidEdge.Part.Interop.ExtrudedCutout
    Dim objRPProfile As SolidEdge.Part.Interop.Profile
    Dim objRefPlane(0 To 2) As Object
    Dim objWindow As SolidEdge.Framework.Interop.Window
    ''' <summary>
    ''' Class-level loop counter over occurrences. Because it is shared, calls that overlap on one
    ''' instance would disturb each other's loops.
    ''' </summary>
    Dim j As Integer
    Dim PartOccuranceCount As Integer
    Dim objTempFace As SolidEdge.Geometry.Interop.Face
    Dim objFirstPart As Object
    Dim objSecondPart As Object
    Dim objThirdPart As Object
    Dim objPartOccurances As Object
    Dim objPartOccurance As Object
    Dim objGroundRel1 As Object
    Dim objGroundRel2 As Object
    Dim objGroundRel3 As Object
    Dim objAxialRel1 As Object
    Dim objAxialRel2 As Object
    Dim objAxialRel3 As Object
    Dim objAxis1 As Object
    Dim objAxis2 As Object
    Dim objAxis3 As Object
    Dim objCap1 As Object
    Dim objCap2 As Object
    Dim objCap3 As Object
    Dim objSideFaceRef1 As Object
    Dim objSideFaceRef2 As Object
    Dim objSideFaceRef3 As Object
    Dim objFaceAlignRel As Object
    Dim objParallelOffsetRel As Object
    Dim objGearRel As Object
    ''' <summary>
    ''' Ratios from the last Edit call stay in these fields after it returns; nothing else shown
    ''' reads them.
    ''' </summary>
    Dim GearRatio_12 As Double
    Dim GearRatio_13 As Double

    Dim UVMinRange(0 To 2) As Double
    Dim UVMaxRange(0 To 2) As Double
    Dim UVPoints(0 To 4) As Double
    Dim XYZPoints1(0 To 6) As Double
    Dim XYZPoints2(0 To 6) As Double
    Dim XYZPoints3(0 To 6) As Double

    Dim objConstructions As SolidEdge.Part.Interop.Constructions
    Dim objFaces As SolidEdge.Geometry.Interop.Faces

    ''' <summary>
    ''' Filled by RSE_ChainsModel with the system names of the features it added, so later code can
    ''' find or delete those features by name.
    ''' </summary>
    Public Structure SystemNames
        Dim CutFeatureName1 As String
        Dim CutFeatureName2 As String
        Dim ToothFeatureName As String
        Dim ToothPatternName As String
        Dim HoleFeatureName As String
        Dim SimplyProtFeatureName As String
        Dim SimplyCutFeatureName As String
    End Structure
    ''' <summary>
    ''' Name and value pairs handed to EditVariables to set the part's dimension table.
    ''' </summary>
    Public Structure dim_array
        Dim dim_name As String
        Dim dim_value As Double
    End Structure

    ''' <summary>
    ''' Re-drives an existing two-sprocket assembly. It finds the occurrence of the first file,
    ''' walks its 3D relations and updates only those carrying the SEER tags. Any COM error jumps to
    ''' oops and returns 1.
    ''' </summary>
    Public Function RSE_EditAssemblyRelationships_2Sprockets(ByVal cStrFileName() As String, ByVal cTeeth_P1 As Double, cTeeth_P2 As Double, _
         cCenterDistance12 As Double) As Object

        Dim objRelns As Object

        On Error GoTo oops
        ' Attaches to an already running Solid Edge. If none is running, GetObject raises an error
        ' and the function returns 1.
        objApp = GetObject(, "SolidEdge.Application")

        If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objAssembly = objTradAssembly
        ElseIf objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objAssembly = objSyncAssembly
        End If
        ' objAssembly ends up as the active document in every case. It must be an assembly
        ' exposing Occurrences and UpdateAll, otherwise the late-bound calls fail into oops.
        objAssembly = objApp.ActiveDocument

        ' Driven teeth over driving teeth. For example, 18 teeth driving 36 gives 2, which goes
        ' into RatioValue1 against 1.
        GearRatio_12 = (cTeeth_P2 / cTeeth_P1)

        objPartOccurances = objAssembly.Occurrences
        For j = 1 To objPartOccurances.Count
            objPartOccurance = objPartOccurances.Item(j)
            ' Compares the occurrence name up to its colon with the path's last segment. For
            ' example, "Sprocket1.par:1" and "C:\Parts\Sprocket1.par" both reduce to
            ' "Sprocket1.par".
            If (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(0))) Then

                Dim Reln_Count As Integer
                ' Only relations reached through the first sprocket's occurrence are examined, so
                ' the tagged relations must belong to it.
                Reln_Count = objPartOccurance.Relations3d.Count
                For i = 1 To Reln_Count
                    objRelns = objPartOccurance.Relations3d.Item(i)

                    ' The attribute set name is the only thing that identifies which relation is
                    ' which. It has to match the tag used when the relation was placed.
                    If (objRelns.IsAttributeSetPresent("SEERAsmRel_Gear")) Then
                        objGearRel = objRelns
                        objGearRel.RatioValue1 = GearRatio_12
                        objGearRel.RatioValue2 = 1

                    ElseIf (objRelns.IsAttributeSetPresent("SEERAsmRel_Axial")) Then
                        objAxialRel3 = objRelns
                        ' The axial relation's offset is what holds the two shafts at the centre
                        ' distance.
                        objAxialRel3.Offset = cCenterDistance12
                    End If

                Next
            End If

        Next
        ' Recomputes the assembly so the new ratio and offset take effect before the function
        ' reports success.
        objAssembly.UpdateAll()

        RSE_EditAssemblyRelationships_2Sprockets = 0
        Exit Function
oops:
        RSE_EditAssemblyRelationships_2Sprockets = 1
    End Function
    ''' <summary>
    ''' Three-sprocket version of the edit. It inspects the relations of all three occurrences, and
    ''' the tag alone decides which ratio or distance a relation gets. A relation reached from two
    ''' occurrences is simply set twice to the same value.
    ''' </summary>
    Public Function RSE_EditAssemblyRelationships_3Sprockets(ByVal cStrFileName() As String, ByVal cTeeth_P1 As Double, cTeeth_P2 As Double, _
    ByVal cTeeth_P3 As Double, cCenterDistance12 As Double, cCenterDistance13 As Double, cCenterDistance23 As Double) As Object

        Dim objRelns As Object

        On Error GoTo oops
        objApp = GetObject(, "SolidEdge.Application")

        If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objAssembly = objTradAssembly
        ElseIf objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objAssembly = objSyncAssembly
        End If
        objAssembly = objApp.ActiveDocument

        GearRatio_12 = (cTeeth_P2 / cTeeth_P1)
        ' Both ratios are taken against sprocket 1. For example, teeth 20, 40 and 30 give 2 and
        ' 1.5.
        GearRatio_13 = (cTeeth_P3 / cTeeth_P1)

        objPartOccurances = objAssembly.Occurrences
        For j = 1 To objPartOccurances.Count
            objPartOccurance = objPartOccurances.Item(j)
            If (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(0))) Or _
            (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(1))) Or _
            (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(2))) Then
                Dim Reln_Count As Integer
                Reln_Count = objPartOccurance.Relations3d.Count
                For i = 1 To Reln_Count
                    objRelns = objPartOccurance.Relations3d.Item(i)

                    ' Here the ratio sits in RatioValue2 with RatioValue1 at 1, the reverse of the
                    ' two-sprocket case, matching how the three-sprocket relations are placed.
                    If (objRelns.IsAttributeSetPresent("SEERAsmRel_Gear12")) Then
                        objGearRel = objRelns
                        objGearRel.RatioValue1 = 1
                        objGearRel.RatioValue2 = GearRatio_12

                    ElseIf (objRelns.IsAttributeSetPresent("SEERAsmRel_Axial12")) Then
                        objAxialRel3 = objRelns
                        objAxialRel3.Offset = cCenterDistance12
                    ElseIf (objRelns.IsAttributeSetPresent("SEERAsmRel_Gear13")) Then
                        objGearRel = objRelns
                        objGearRel.RatioValue1 = 1
                        objGearRel.RatioValue2 = GearRatio_13
                    ElseIf (objRelns.IsAttributeSetPresent("SEERAsmRel_Axial23")) Then
                        objAxialRel3 = objRelns
                        objAxialRel3.Offset = cCenterDistance23
                    ElseIf (objRelns.IsAttributeSetPresent("SEERAsmRel_Axial13")) Then
                        objAxialRel3 = objRelns
                        objAxialRel3.Offset = cCenterDistance13
                    End If

                Next
            End If

        Next
        objAssembly.UpdateAll()

        RSE_EditAssemblyRelationships_3Sprockets = 0
        Exit Function
oops:
        RSE_EditAssemblyRelationships_3Sprockets = 1
    End Function
    ''' <summary>
    ''' Returns the text after the last backslash or slash. A string without either comes back
    ''' whole.
    ''' </summary>
    Private Function ExtractFileNameFromPath(ByVal FNameWithFullPath As String) As String
        Dim strarray() As String
        Dim strTemp As String
        strarray = FNameWithFullPath.Split("\"c, "/"c)
        strTemp = strarray(UBound(strarray))
        ExtractFileNameFromPath = strTemp
    End Function

    ''' <summary>
    ''' Returns the text before the first colon, which drops the instance suffix Solid Edge puts on
    ''' occurrence names. For example, "Hub.par:3" gives "Hub.par", and a name without a colon comes
    ''' back whole.
    ''' </summary>
    Private Function ExtractFileNameFromOccuranceName(ByVal OccuranceName As String) As String
        Dim strarray() As String
        Dim strTemp As String
        strarray = OccuranceName.Split(":")
        strTemp = strarray(0)
        ExtractFileNameFromOccuranceName = strTemp
    End Function

    ''' <summary>
    ''' Builds the sprocket in the active part (made from the sprocket template): writes the dimension
    ''' table (OD, PD, GW in mm) and the sprocket's other sizes into the part's variables (mm and
    ''' degrees: HD mounting hole, CP chain pitch, RD roller diameter, TW tooth width, WT width over
    ''' teeth, RC radial clearance, SA roller seating angle, NS strands), then adds the tooth gap with
    ''' its pattern of NoOfTeeth, the bore, the cut between the strands of a multi-strand sprocket (one
    ''' for two strands, two for three; the edit deletes them by these names) and the simplified body, and
    ''' gives their system names back in ModelResult. Returns 0, or 1 when there is no host, no active
    ''' part or no design model.
    ''' </summary>
    Public Function RSE_ChainsModel(ByVal dims() As dim_array, ByVal cNoOfTeeth As Double, ByVal cTipDiameter_Max As Double, ByVal cPCD As Double,
                                    ByVal cMinRollerDiameter As Double, ByVal cAbsMaxShroudDia As Double, ByVal cMountingHole As Double,
                                    ByVal cMaxSeatingRollerAngle As Double, ByVal cToothWidth As Double, ByVal cWidthOverTeeth As Double,
                                    ByVal cChainPitch As Double, ByVal cRadialClearance As Double, ByVal cChainStrands As Short,
                                    ByRef ModelResult As SystemNames, ByVal SprocketNum As Short) As Object
        Try
            Dim objPart As Object = ActiveDocument()
            ' The design body is taken as Models.Item(1) further down, so a part without a model
            ' is rejected here before anything is written.
            If objPart Is Nothing OrElse objPart.Models.Count < 1 Then Return 1
            EditVariables(objPart, dims)
            ' HD and RC are scaled by 1000 while the other sizes go in as given. For example, a
            ' 0.025 mounting hole becomes 25.
            EditVariable(objPart, "HD", cMountingHole * 1000.0)
            EditVariable(objPart, "CP", cChainPitch)
            EditVariable(objPart, "RD", cMinRollerDiameter)
            EditVariable(objPart, "TW", cToothWidth)
            EditVariable(objPart, "WT", cWidthOverTeeth)
            EditVariable(objPart, "RC", cRadialClearance * 1000.0)
            EditVariable(objPart, "SA", cMaxSeatingRollerAngle)
            EditVariable(objPart, "NS", cChainStrands)

            ' The tooth gap and its pattern come first. If they fail, the bore and strand cuts are
            ' never added and 1 is returned.
            If AddToothAndPattern(objPart, "ExtrudedCutout", cNoOfTeeth, ModelResult.ToothFeatureName, ModelResult.ToothPatternName,
                                  ModelResult.SimplyProtFeatureName, ModelResult.SimplyCutFeatureName) <> 0 Then Return 1
            Dim objDesign As Object = objPart.Models.Item(1)
            ModelResult.HoleFeatureName = AddFeature(objPart, objDesign, "ExtrudedCutout", "Hole").SystemName
            ' Cleared first, so a single-strand sprocket reports empty cut names rather than names
            ' left over from an earlier call.
            ModelResult.CutFeatureName1 = ""
            ModelResult.CutFeatureName2 = ""
            ' Strand count chooses the gap cuts. For example, 3 strands add StrandGap1 and
            ' StrandGap2, 2 strands add only StrandGap1, and 1 strand adds none.
            If cChainStrands > 1 Then
                ModelResult.CutFeatureName1 = AddFeature(objPart, objDesign, "RevolvedCutout", "StrandGap1").SystemName
                If cChainStrands > 2 Then ModelResult.CutFeatureName2 = AddFeature(objPart, objDesign, "RevolvedCutout", "StrandGap2").SystemName
            End If
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Places the relations of a two-sprocket drive between the occurrences of cStrFileName(0) and (1)
    ''' in the active assembly, tagged as RSE_EditAssemblyRelationships_2Sprockets finds them: the gear
    ''' relation (SEERAsmRel_Gear, ratio teeth 2 / teeth 1 : 1) and the axial relation
    ''' (SEERAsmRel_Axial, offset the centre distance). Returns 0, or 1 on failure.
    ''' </summary>
    Public Function RSE_PlaceAssemblyRelationships_2Sprockets(ByVal cStrFileName() As String, ByVal cTeeth_P1 As Double, ByVal cTeeth_P2 As Double,
                                                              ByVal cCenterDistance12 As Double) As Object
        Try
            ' Stores the active document in the shared field, so a later Edit call starts from the
            ' same assembly.
            objAssembly = ActiveDocument()
            ' The ratio is teeth 2 over teeth 1 against 1, in the same slots the two-sprocket edit
            ' writes. For example, 15 and 45 teeth give 3 : 1.
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(1), "SEERAsmRel_Gear", cTeeth_P2 / cTeeth_P1, 1, "SEERAsmRel_Axial", cCenterDistance12)
            ' Solves the assembly once all relations are placed.
            objAssembly.UpdateAll()
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Places the relations of a three-sprocket drive, tagged as RSE_EditAssemblyRelationships_3Sprockets
    ''' finds them: gear relations 1-2 and 1-3 (SEERAsmRel_Gear12/13, ratio 1 : teeth n / teeth 1) and
    ''' axial relations 1-2, 1-3 and 2-3 (SEERAsmRel_Axial12/13/23, offsets the centre distances).
    ''' Returns 0, or 1 on failure.
    ''' </summary>
    Public Function RSE_PlaceAssemblyRelationships_3Sprockets(ByVal cStrFileName() As String, ByVal cTeeth_P1 As Double, ByVal cTeeth_P2 As Double,
                                                              ByVal cTeeth_P3 As Double, ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double,
                                                              ByVal cCenterDistance23 As Double) As Object
        Try
            objAssembly = ActiveDocument()
            ' Each pair gets its own tags, so the edit can tell the 1-2 and 1-3 relations apart.
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(1), "SEERAsmRel_Gear12", 1, cTeeth_P2 / cTeeth_P1, "SEERAsmRel_Axial12", cCenterDistance12)
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(2), "SEERAsmRel_Gear13", 1, cTeeth_P3 / cTeeth_P1, "SEERAsmRel_Axial13", cCenterDistance13)
            ' The 2-3 pair is given no gear tag. The edit looks only for the Axial23 tag here,
            ' since sprocket 2 and 3 are both already geared to sprocket 1.
            PlaceDrivePair(objAssembly, cStrFileName(1), cStrFileName(2), "", 1, 1, "SEERAsmRel_Axial23", cCenterDistance23)
            objAssembly.UpdateAll()
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function
End Class
