' Uses Solid Edge through COM to build a V-belt pulley part, and to place or edit the assembly
' relations that join two or three pulleys into a belt drive. The edit routines attach to the
' running Solid Edge and walk the occurrences whose names match the given pulley files. They find
' each gear and axial relation by its attribute set tag, then set ratios from the pitch diameters
' and offsets from the centre distances. The place routines use the same tags and the same ratio
' order, so the two sets of routines must stay in step. The assembly routines return False on
' success and True on failure, while the pulley routine returns 0 or 1. Class fields such as the
' assembly, the loop index and the gear ratios are shared and are overwritten by every call.
Imports SolidEdge.Constant.Interop
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Assembly.Interop


Public Class clsVBeltsModel
    'Variable Declaration
    Const PI As Double = 3.1415926535897
    Private Const Seer_Password As String = "<password>"
    Private objApp As SolidEdge.Framework.Interop.Application
    Private objDoc As SolidEdge.Part.Interop.PartDocument
    Private objTradAssembly As SolidEdge.Assembly.Interop.AssemblyDocument
    Private objSyncAssembly As SolidEdge.Assembly.Interop.AssemblyDocument
    ''' <summary>
    ''' Declared as Object, so calls such as Occurrences, UpdateAll and Relations3d on it are
    ''' late-bound and are resolved only at run time.
    ''' </summary>
    Private objAssembly As Object
    Private activeUnit As Short
    Private objVariables As Variables
    Dim objBaseProfile(3) As SolidEdge.Part.Interop.Profile
    'Document model
    Dim objModel As SolidEdge.Part.Interop.Model
    Dim objModels As SolidEdge.Part.Interop.Models
    'main profile
    Dim objLine1 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine2 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine3 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objLine4 As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objRelns As SolidEdge.FrameworkSupport.Interop.Relations2d
    Dim objRPatterns As SolidEdge.FrameworkSupport.Interop.RectangularPatterns2d
    Dim objRPattern As SolidEdge.FrameworkSupport.Interop.RectangularPattern2d
    Dim objPattern As SolidEdge.Part.Interop.Pattern
    Dim objPatternApp As SolidEdge.Framework.Interop.Application
    Dim objPatProfile As SolidEdge.Part.Interop.Profile
    Dim objPatternPlane As SolidEdge.Part.Interop.RefPlane
    Dim objFeatArray(2) As Object
    Dim i As Short
    Dim lngStatus As Integer

    Dim objFinRevCut As SolidEdge.Part.Interop.RevolvedCutout
    Dim objRPAxisLine As SolidEdge.FrameworkSupport.Interop.Line2d
    Dim objRPProfile As SolidEdge.Part.Interop.Profile
    Dim objRPRAxis As SolidEdge.Part.Interop.RefAxis
    Private objRefPlane(2) As SolidEdge.Part.Interop.RefPlane
    Private objWindow As SolidEdge.Framework.Interop.Window
    ''' <summary>
    ''' Class-level loop index over occurrences, reused by both edit routines; a nested or
    ''' concurrent call would overwrite it.
    ''' </summary>
    Dim j As Integer

    Dim objFirstPart As Object
    Dim objSecondPart As Object
    Dim objThirdPart As Object
    Dim objPartOccurances As Object
    Dim objPartOccurance As Object
    Dim PartOccuranceCount As Integer
    Dim objTempFace As SolidEdge.Geometry.Interop.Face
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
    ''' <summary>
    ''' The ratio fields keep the last computed values; each edit call recomputes them before use.
    ''' </summary>
    Dim GearRatio_12 As Double
    Dim GearRatio_13 As Double
    Dim objFaceAlignRel As Object
    Dim objParallelOffsetRel As Object
    Dim objGearRel As Object
    Dim UVMinRange(2) As Double
    Dim UVMaxRange(2) As Double
    Dim UVPoints(4) As Double
    Dim XYZPoints1(6) As Double
    Dim XYZPoints2(6) As Double
    Dim XYZPoints3(6) As Double

    ''' <summary>
    ''' Receives the system names of the groove feature and its pattern from RSE_VBeltsPulleyModel.
    ''' </summary>
    Public Structure SystemNames
        Dim GrooveFeatureName As String
        Dim GroovePatternName As String
    End Structure

    ''' <summary>
    ''' Name/value pairs that RSE_VBeltsPulleyModel hands to EditVariables as the pulley's dimension
    ''' table.
    ''' </summary>
    Public Structure dim_array
        Dim dim_name As String
        Dim dim_value As Double
    End Structure
    ''' <summary>
    ''' Sets the gear ratio and centre distance on the tagged relations of an existing two-pulley
    ''' drive. Returns False when all steps ran and True when any runtime error jumped to L0.
    ''' </summary>
    Public Function RSE_EditAssemblyRelationships_2Pulleys(ByVal cStrFileName() As String, ByVal cPitchDia_P1 As Double, ByVal cPitchDia_P2 As Double, ByVal cCenterDistance12 As Double) As Boolean

        On Error GoTo L0
        ' Attaches to an already running Solid Edge instance; if none is running, the error
        ' branches to L0.
        objApp = GetObject(, "SolidEdge.Application")

        If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objAssembly = objTradAssembly

        ElseIf objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objAssembly = objSyncAssembly
        End If

        ' Whatever the branch above chose, the working assembly is always the active document from
        ' here on.
        objAssembly = objApp.ActiveDocument

        ' Example: pitch diameters 100 and 250 give a ratio of 2.5. Double division by a zero P1
        ' yields Infinity rather than raising an error.
        GearRatio_12 = cPitchDia_P2 / cPitchDia_P1

        objPartOccurances = objAssembly.Occurrences

        For j = 1 To objPartOccurances.Count
            objPartOccurance = objPartOccurances.Item(j)

            ' Only occurrences of the first pulley file are scanned. For example, the occurrence
            ' "Pulley1.par:1" reduces to "Pulley1.par" and is compared with the file name cut from
            ' the full path.
            If (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(0))) Then

                For RelCount As Integer = 1 To objPartOccurance.Relations3d.Count
                    Dim objRel As Object = objPartOccurance.Relations3d.Item(RelCount)
                    ' Relations are identified by attribute set tag, not by type; a relation
                    ' carrying neither tag is left unchanged.
                    If objRel.IsAttributeSetPresent("SEERAsmRel_Gear") Then  'Gear Relation
                        Dim objRel1 As Object = objRel
                        ' The ratio goes in RatioValue1 with 1 in RatioValue2, the same order the
                        ' two-pulley place routine passes.
                        objRel1.RatioValue1 = GearRatio_12 'gear ratio for circles
                        objRel1.RatioValue2 = 1
                    ElseIf objRel.IsAttributeSetPresent("SEERAsmRel_Axial") Then 'Axial Relation
                        objRel.Offset = cCenterDistance12
                    End If
                Next

            End If

        Next

        ' Recomputes the assembly so the changed ratios and offsets take effect before returning.
        objAssembly.UpdateAll()
        Return False

' Any runtime error in the body lands here, including a missing file entry in cStrFileName.
L0:
        Return True

    End Function
    ''' <summary>
    ''' Three-pulley version of the edit routine, with pulley 1 as the reference for both gear
    ''' ratios. It has the same False/True result convention.
    ''' </summary>
    Public Function RSE_EditAssemblyRelationships_3Pulleys(ByVal cStrFileName() As String, ByVal cPitchDia_P1 As Double, ByVal cPitchDia_P2 As Double, ByVal cPitchDia_P3 As Double, ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double, ByVal cCenterDistance23 As Double) As Boolean

        On Error GoTo L0
        objApp = GetObject(, "SolidEdge.Application")

        If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objAssembly = objTradAssembly

        ElseIf objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objAssembly = objSyncAssembly
        End If

        objAssembly = objApp.ActiveDocument

        GearRatio_12 = cPitchDia_P2 / cPitchDia_P1
        ' Example: with P1 = 100 and P3 = 150, GearRatio_13 = 1.5.
        GearRatio_13 = cPitchDia_P3 / cPitchDia_P1

        objPartOccurances = objAssembly.Occurrences

        For j = 1 To objPartOccurances.Count

            objPartOccurance = objPartOccurances.Item(j)

            ' An occurrence of any of the three files qualifies. A relation listed under two
            ' matched occurrences is simply set again to the same value.
            If (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(0))) Or (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(1))) Or (ExtractFileNameFromOccuranceName(objPartOccurance.Name) = ExtractFileNameFromPath(cStrFileName(2))) Then

                For RelCount As Integer = 1 To objPartOccurance.Relations3d.Count

                    Dim objRel As Object = objPartOccurance.Relations3d.Item(RelCount)

                    ' The tags are tested in order, so each relation gets at most one edit. Here
                    ' the ratio sits in RatioValue2 with 1 in RatioValue1, the reverse of the
                    ' two-pulley case and the same as the three-pulley place routine.
                    If objRel.IsAttributeSetPresent("SEERAsmRel_Gear12") Then  'Gear Relation
                        Dim objRel1 As Object = objRel
                        objRel1.RatioValue1 = 1
                        objRel1.RatioValue2 = GearRatio_12
                    ElseIf objRel.IsAttributeSetPresent("SEERAsmRel_Axial12") Then 'Axial Relation
                        objRel.Offset = cCenterDistance12
                    ElseIf objRel.IsAttributeSetPresent("SEERAsmRel_Gear13") Then  'Gear Relation
                        Dim objRel1 As Object = objRel
                        objRel1.RatioValue1 = 1
                        objRel1.RatioValue2 = GearRatio_13
                    ElseIf objRel.IsAttributeSetPresent("SEERAsmRel_Axial23") Then 'Axial Relation23
                        objRel.Offset = cCenterDistance23
                    ElseIf objRel.IsAttributeSetPresent("SEERAsmRel_Axial13") Then  'Axial Relation13
                        objRel.Offset = cCenterDistance13
                    End If

                Next

            End If

        Next

        objAssembly.UpdateAll()
        Return False

L0:
        Return True

    End Function
    ''' <summary>
    ''' Returns the text after the last backslash or slash, for example "C:\Parts\Pulley1.par" gives
    ''' "Pulley1.par". A path with neither is returned whole.
    ''' </summary>
    Private Function ExtractFileNameFromPath(ByVal FNameWithFullPath As String) As String
        Dim StrArray() As String = Nothing
        Dim FName As String

        ' Splitting on both separators handles either path style. A path ending in a separator
        ' gives an empty last element, so the result is "".
        StrArray = FNameWithFullPath.Split("\"c, "/"c)
        FName = StrArray(UBound(StrArray))
        ExtractFileNameFromPath = FName
    End Function
    ''' <summary>
    ''' Returns the text before the first colon of an occurrence name, e.g. "Pulley1.par:1" gives
    ''' "Pulley1.par". A name with no colon is returned whole.
    ''' </summary>
    Private Function ExtractFileNameFromOccuranceName(ByVal OccuranceName As String) As String
        Dim StrArray() As String
        Dim SubFileName As String

        StrArray = OccuranceName.Split(":"c)
        SubFileName = StrArray(0)
        ExtractFileNameFromOccuranceName = SubFileName

    End Function

    ''' <summary>
    ''' Builds the V-belt pulley in the active part (made from the pulley template): writes the
    ''' dimension table (OD, HD, PW, PD in mm) and the groove sizes into the part's variables (mm and
    ''' degrees: SH edge of the pulley, BW nominal belt width, GD least groove depth, GA groove angle,
    ''' GP groove pitch, NoOfGrooves), then adds the groove and its pattern of one groove per belt
    ''' (suppressed for one belt) and gives their system names back. Returns 0, or 1 when there is
    ''' no host, no active part or no design model.
    ''' </summary>
    Public Function RSE_VBeltsPulleyModel(ByVal dims() As dim_array, ByVal cOutsideDiameter As Double, ByVal cEdgeOfPulley As Double,
                                          ByVal cBeltWidth As Double, ByVal cMinGrooveDepth As Double, ByVal cNumberOfBelts As Double,
                                          ByVal cGrooveAngle As Double, ByVal cGroovePitch As Double, ByVal cPulleyWidth As Double,
                                          ByVal cPitchDiameter As Double, ByRef ModelResult As SystemNames) As Short
        Try
            Dim objPart As Object = ActiveDocument()
            ' The Count check guarantees that Models.Item(1) below exists (the COM collection is
            ' 1-based).
            If objPart Is Nothing OrElse objPart.Models.Count < 1 Then Return 1
            EditVariables(objPart, dims)
            EditVariable(objPart, "SH", cEdgeOfPulley)
            EditVariable(objPart, "BW", cBeltWidth)
            EditVariable(objPart, "GD", cMinGrooveDepth)
            EditVariable(objPart, "GA", cGrooveAngle)
            EditVariable(objPart, "GP", cGroovePitch)
            ' Math.Round rounds half to even by default, so 2.5 belts gives 2 grooves and 3.5
            ' gives 4.
            EditVariable(objPart, "NoOfGrooves", Math.Round(cNumberOfBelts))
            Dim objDesign As Object = objPart.Models.Item(1)
            ' The groove is added before its pattern. Its name is stored at once, so if a later
            ' step throws, ModelResult (passed ByRef) already holds the groove name.
            ModelResult.GrooveFeatureName = AddFeature(objPart, objDesign, "RevolvedCutout", "Groove").SystemName
            Dim objPattern As Object = AddFeature(objPart, objDesign, "Pattern", "GroovePattern")
            ' With one belt the pattern is suppressed rather than left out, so GroovePatternName
            ' is still filled; two or more belts leave it active.
            objPattern.Suppress = (cNumberOfBelts < 2)
            ModelResult.GroovePatternName = objPattern.SystemName
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Places the relations of a two-pulley drive between the occurrences of cStrFileName(0) and (1),
    ''' tagged as RSE_EditAssemblyRelationships_2Pulleys finds them (SEERAsmRel_Gear with the pitch
    ''' diameter ratio, SEERAsmRel_Axial with the centre distance). Returns False, or True on failure,
    ''' as the edit routine does.
    ''' </summary>
    Public Function RSE_PlaceAssemblyRelationships_2Pulleys(ByVal cStrFileName() As String, ByVal cPitchDia_P1 As Double, ByVal cPitchDia_P2 As Double, ByVal cCenterDistance12 As Double) As Boolean
        Try
            ' Stores the active document in the shared field, which the edit routines also
            ' reassign.
            objAssembly = ActiveDocument()
            ' Passes the ratio first and 1 second, matching how
            ' RSE_EditAssemblyRelationships_2Pulleys rewrites RatioValue1 and RatioValue2.
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(1), "SEERAsmRel_Gear", cPitchDia_P2 / cPitchDia_P1, 1, "SEERAsmRel_Axial", cCenterDistance12)
            objAssembly.UpdateAll()
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Places the relations of a three-pulley drive, tagged as RSE_EditAssemblyRelationships_3Pulleys
    ''' finds them (gear 1-2 and 1-3, axial 1-2, 1-3 and 2-3). Returns False, or True on failure.
    ''' </summary>
    Public Function RSE_PlaceAssemblyRelationships_3Pulleys(ByVal cStrFileName() As String, ByVal cPitchDia_P1 As Double, ByVal cPitchDia_P2 As Double, ByVal cPitchDia_P3 As Double, ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double, ByVal cCenterDistance23 As Double) As Boolean
        Try
            objAssembly = ActiveDocument()
            ' The three pairs are placed in the order 1-2, 1-3, 2-3, each with pulley 1's pitch
            ' diameter as the divisor of its ratio.
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(1), "SEERAsmRel_Gear12", 1, cPitchDia_P2 / cPitchDia_P1, "SEERAsmRel_Axial12", cCenterDistance12)
            PlaceDrivePair(objAssembly, cStrFileName(0), cStrFileName(2), "SEERAsmRel_Gear13", 1, cPitchDia_P3 / cPitchDia_P1, "SEERAsmRel_Axial13", cCenterDistance13)
            PlaceDrivePair(objAssembly, cStrFileName(1), cStrFileName(2), "", 1, 1, "SEERAsmRel_Axial23", cCenterDistance23)
            ' A single UpdateAll after all three pairs recomputes the assembly once.
            objAssembly.UpdateAll()
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function
End Class 'clsVBeltsModel
