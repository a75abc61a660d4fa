' Builds one sprocket's geometry in the running Solid Edge part document by passing values from
' the chain calculation results to clsChainsModel.RSE_ChainsModel. In edit mode it first removes
' that sprocket's earlier features. ModelABlock shares state with the rest of the form through
' EditFlag, EditSprocketNumber and the Edit...FeatureName_for1/2/3 fields. A successful build
' stores the system names of the new features under that sprocket's number, and a later edit call
' looks those names up to delete the old features before rebuilding, so a sprocket's names must
' have been stored before an edit can clear its old geometry. Each successful edit moves
' EditSprocketNumber on to the next sprocket, and the function returns 1 when the model call
' reports 1 or any exception is raised.
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO.FileSystem
Namespace Chain
    Partial Friend Class frmChains
        Inherits System.Windows.Forms.Form

#Region "VARIABLE DECLARATIONS"

#End Region

#Region "Function ModelABlock"

        ''' <summary>
        ''' When EditFlag is False, DroppingSprocketNum picks which sprocket (1 to 3) is built. When
        ''' EditFlag is True it is ignored, and EditSprocketNumber picks the sprocket both for the
        ''' deletions and for the build call. The Short result is a status, not a count: 1 means
        ''' failure, and every exit that does not assign 1 returns 0, either explicitly or because
        ''' ModelABlock keeps its default.
        ''' </summary>
        Public Function ModelABlock(ByVal DroppingSprocketNum As Short) As Short
            ' Receives the system names of the features that RSE_ChainsModel creates; its fields
            ' are read after a 0 result and copied into the per-sprocket Edit name fields.
            Dim ModelResult As SEERModel.clsChainsModel.SystemNames
            ' Three named dimensions at indexes 0 to 2 (OD, PD, GW), filled below from the chosen
            ' sprocket's results.
            Dim dim_array(2) As SEERModel.clsChainsModel.dim_array
            ' A fresh clsChainsModel is created on each call; nothing from an earlier build is
            ' kept in it, and the only state carried between calls lives in the form's Edit
            ' fields.
            Dim ToothCalcs As New SEERModel.clsChainsModel

            ' Any exception ends in the Catch and returns 1. This includes GetObject finding no
            ' running Solid Edge session and a COM call failing during a deletion.
            Try

                ' Edit pass: the features recorded for sprocket EditSprocketNumber are found by
                ' system name and deleted from the active part, before the same sprocket is
                ' rebuilt further down.
                If EditFlag = True Then
                    Dim SEApp As SolidEdge.Framework.Interop.Application
                    Dim activeDoc As SolidEdge.Part.Interop.PartDocument
                    ' GetObject with no path and a class name attaches to an instance that is
                    ' already running instead of starting one. The active document is then
                    ' assigned to a PartDocument variable, so any other document type raises an
                    ' exception that the Catch turns into 1.
                    SEApp = GetObject(, "SolidEdge.Application")
                    activeDoc = SEApp.ActiveDocument

                    Dim smModels As SolidEdge.Part.Interop.Models
                    Dim smModel As SolidEdge.Part.Interop.Model

                    smModels = activeDoc.Models
                    Dim intModel As Short
                    ' The loop only leaves smModel set to the last model in the collection, and
                    ' every deletion on the main body below works on that one model. With no
                    ' models, smModel stays Nothing, and its first use at the pattern count raises
                    ' an exception that ends as 1.
                    For intModel = 1 To smModels.Count
                        smModel = smModels.Item(intModel)
                    Next intModel

                    Dim smExtrudedCutouts As SolidEdge.Part.Interop.ExtrudedCutouts
                    Dim smExtrudedCutout As SolidEdge.Part.Interop.ExtrudedCutout

                    Dim smRevolvedCutouts As SolidEdge.Part.Interop.RevolvedCutouts
                    Dim smRevolvedCutout As SolidEdge.Part.Interop.RevolvedCutout

                    Dim PatternNum As Integer, i As Integer
                    Dim smPatterns As SolidEdge.Part.Interop.Patterns
                    Dim smPattern As SolidEdge.Part.Interop.Pattern

                    PatternNum = 1
                    ' The For bound is fixed at the count read here. Each matching branch leaves
                    ' the loop right after Delete, so the loop never indexes past the collection
                    ' that the deletion has just shortened.
                    Dim PatternCount As Integer = smModel.Patterns.Count
                    ' Lets the form process pending window messages before the COM deletions
                    ' start.
                    Application.DoEvents()
                    ' Deletes only the first pattern whose system name equals the name stored for
                    ' the sprocket being edited. If EditSprocketNumber is outside 1 to 3, or no
                    ' name matches, nothing is deleted and the loop simply runs to the end.
                    For PatternNum = 1 To PatternCount

                        smPattern = smModel.Patterns.Item(PatternNum)

                        If EditSprocketNumber = 1 Then
                            If smPattern.SystemName = EditToothPatternName_for1 Then

                                ' The pattern is deleted before the tooth cutout search below, so
                                ' the cutout collection is read only after the pattern removal has
                                ' taken effect.
                                smPattern.Delete()
                                Exit For

                            End If
                        End If

                        If EditSprocketNumber = 2 Then
                            If smPattern.SystemName = EditToothPatternName_for2 Then

                                smPattern.Delete()
                                Exit For

                            End If
                        End If

                        If EditSprocketNumber = 3 Then
                            If smPattern.SystemName = EditToothPatternName_for3 Then

                                smPattern.Delete()
                                Exit For

                            End If
                        End If

                    Next 'PatternNum

                    i = 1
                    ' Tooth cutout search on the main model, using the same first-match rule as
                    ' the patterns. The Exit For matters here too, because Delete shrinks
                    ' ExtrudedCutouts while the bound stays at its starting value.
                    For i = 1 To smModel.ExtrudedCutouts.Count

                        smExtrudedCutout = smModel.ExtrudedCutouts.Item(i)

                        'This will only delete the first cutouts it matches
                        If EditSprocketNumber = 1 Then
                            If smExtrudedCutout.SystemName = EditToothFeatureName_for1 Then
                                smExtrudedCutout.Delete()
                                Exit For

                            End If
                        End If

                        If EditSprocketNumber = 2 Then
                            If smExtrudedCutout.SystemName = EditToothFeatureName_for2 Then
                                smExtrudedCutout.Delete()
                                Exit For

                            End If
                        End If

                        If EditSprocketNumber = 3 Then
                            If smExtrudedCutout.SystemName = EditToothFeatureName_for3 Then
                                smExtrudedCutout.Delete()
                                Exit For

                            End If

                        End If

                    Next 'i

                    i = 1
                    ' A second pass over the extruded cutouts, this time for the hole feature. The
                    ' bound is read again at loop start, so it already reflects the deleted tooth
                    ' cutout: for example, 5 cutouts before, one tooth cutout deleted, and this
                    ' loop runs from 1 to 4.
                    For i = 1 To smModel.ExtrudedCutouts.Count

                        smExtrudedCutout = smModel.ExtrudedCutouts.Item(i)

                        'This will only delete the first cutouts it matches
                        If EditSprocketNumber = 1 Then
                            If smExtrudedCutout.SystemName = EditHoleFeatureName_for1 Then
                                smExtrudedCutout.Delete()
                                Exit For

                            End If
                        End If

                        If EditSprocketNumber = 2 Then
                            If smExtrudedCutout.SystemName = EditHoleFeatureName_for2 Then
                                smExtrudedCutout.Delete()
                                Exit For

                            End If
                        End If

                        If EditSprocketNumber = 3 Then
                            If smExtrudedCutout.SystemName = EditHoleFeatureName_for3 Then
                                smExtrudedCutout.Delete()
                                Exit For

                            End If
                        End If

                    Next 'i

                    Dim StrandCount As Double = Chains.NumOfChainStrandInput
                    Dim RevolvedCount As Integer

                    ' Which revolved cutouts are removed depends on the strand count. With 2
                    ' strands only the first cut name is searched; with 3 strands both the first
                    ' and the second are searched. With 1 strand, or any other count, no revolved
                    ' cutout is deleted.
                    If Chains.NumOfChainStrandInput = 2 Then
                        Dim i2 As Integer
                        i2 = 1
                        RevolvedCount = smModel.RevolvedCutouts.Count
                        ' RevolvedCount is read just before the loop, and the loop stops at the
                        ' first match, so the index never runs past the shortened collection.
                        For i2 = 1 To RevolvedCount

                            smRevolvedCutout = smModel.RevolvedCutouts.Item(i2)

                            If EditSprocketNumber = 1 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName1_for1 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                            If EditSprocketNumber = 2 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName1_for2 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                            If EditSprocketNumber = 3 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName1_for3 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                        Next 'i2

                    End If

                    ' The three-strand case first repeats the search for the first cut name, then
                    ' searches separately for the second cut name.
                    If Chains.NumOfChainStrandInput = 3 Then
                        Dim i2 As Integer
                        i2 = 1
                        RevolvedCount = smModel.RevolvedCutouts.Count
                        For i2 = 1 To RevolvedCount

                            smRevolvedCutout = smModel.RevolvedCutouts.Item(i2)

                            If EditSprocketNumber = 1 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName1_for1 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                            If EditSprocketNumber = 2 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName1_for2 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                            If EditSprocketNumber = 3 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName1_for3 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                        Next 'i2

                        Dim i3 As Integer
                        ' The bound is read anew here after the first revolved deletion. With 4
                        ' revolved cutouts and one deleted, this loop runs from 1 to 3.
                        For i3 = 1 To smModel.RevolvedCutouts.Count

                            smRevolvedCutout = smModel.RevolvedCutouts.Item(i3)

                            If EditSprocketNumber = 1 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName2_for1 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                            If EditSprocketNumber = 2 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName2_for2 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                            If EditSprocketNumber = 3 Then
                                If smRevolvedCutout.SystemName = EditCutFeatureName2_for3 Then

                                    smRevolvedCutout.Delete()
                                    Exit For

                                End If
                            End If

                        Next 'i3

                    End If

                    Dim smSimplyfiedModels As SolidEdge.Part.Interop.SimplifiedModels
                    Dim smSimplyfiedModel As SolidEdge.Part.Interop.SimplifiedModel
                    Dim smExtrudedProtrusions As SolidEdge.Part.Interop.ExtrudedProtrusions
                    Dim smExtrudedProtrusion As SolidEdge.Part.Interop.ExtrudedProtrusion

                    ' Simplified models are reached through the document, not through smModel, so
                    ' their features need a separate search. Each simplified model is checked in
                    ' turn, and the first recorded simplified protrusion and cutout found in it
                    ' are deleted.
                    smSimplyfiedModels = activeDoc.SimplifiedModels

                    Dim SimplifiedCount As Integer
                    i = 1
                    SimplifiedCount = smSimplyfiedModels.Count

                    ' When the count is zero the whole simplified pass is skipped. The inner
                    ' counts are guarded the same way, so an empty collection is never indexed.
                    If Not 0 = SimplifiedCount Then
                        For i = 1 To SimplifiedCount
                            smSimplyfiedModel = smSimplyfiedModels.Item(i)
                            Dim test As Integer
                            test = smSimplyfiedModel.Features.Count
                            Dim j As Integer
                            Dim ProtrusionCount As Integer
                            ' The protrusion count is read per simplified model, because each
                            ' simplified model has its own ExtrudedProtrusions collection.
                            ProtrusionCount = smSimplyfiedModel.ExtrudedProtrusions.Count
                            If Not 0 = ProtrusionCount Then
                                ' The protrusion search stops at the first match, like the
                                ' searches on the main model, so at most one protrusion per
                                ' simplified model is deleted.
                                For j = 1 To ProtrusionCount
                                    smExtrudedProtrusion = smSimplyfiedModel.ExtrudedProtrusions.Item(j)
                                    If EditSprocketNumber = 1 Then
                                        If smExtrudedProtrusion.SystemName = EditSimplyProtFeatureName_for1 Then
                                            smExtrudedProtrusion.Delete()
                                            Exit For
                                        End If
                                    End If

                                    If EditSprocketNumber = 2 Then
                                        If smExtrudedProtrusion.SystemName = EditSimplyProtFeatureName_for2 Then
                                            smExtrudedProtrusion.Delete()
                                            Exit For
                                        End If
                                    End If

                                    If EditSprocketNumber = 3 Then
                                        If smExtrudedProtrusion.SystemName = EditSimplyProtFeatureName_for3 Then
                                            smExtrudedProtrusion.Delete()
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            Dim CutoutCount As Integer
                            Dim jc As Integer
                            ' The cutout name searched in simplified models is the separate
                            ' simplified-cutout name, not the tooth or hole names used on the main
                            ' model.
                            CutoutCount = smSimplyfiedModel.ExtrudedCutouts.Count

                            If Not 0 = CutoutCount Then
                                ' At most one matching cutout per simplified model is deleted, and
                                ' the Exit For keeps the index within the shortened collection.
                                For jc = 1 To CutoutCount
                                    smExtrudedCutout = smSimplyfiedModel.ExtrudedCutouts.Item(jc)
                                    If EditSprocketNumber = 1 Then
                                        If smExtrudedCutout.SystemName = EditSimplyCutFeatureName_for1 Then
                                            smExtrudedCutout.Delete()
                                            Exit For
                                        End If
                                    End If

                                    If EditSprocketNumber = 2 Then
                                        If smExtrudedCutout.SystemName = EditSimplyCutFeatureName_for2 Then
                                            smExtrudedCutout.Delete()
                                            Exit For
                                        End If
                                    End If

                                    If EditSprocketNumber = 3 Then
                                        If smExtrudedCutout.SystemName = EditSimplyCutFeatureName_for3 Then
                                            smExtrudedCutout.Delete()
                                            Exit For
                                        End If
                                    End If
                                Next

                            End If

                            Dim test4 As Integer
                            test4 = smSimplyfiedModel.Features.Count
                        Next
                    End If
                End If

                Dim RES_ModelResult As Short
                Dim RireS_ChainStrands As Short
                Dim RireS_TipDiameter_Min As Double, RireS_TipDiameter_Max As Double, Rires_PCD As Double, RireS_ToothWidth As Double
                Dim RireS_MinRollerDiameter As Double, RireS_NoOfTeeth As Double
                Dim RireS_AbsMaxShroudDia As Double, RireS_MountingHole As Double, RireS_MaxSeatingRollerAngle As Double, RireS_RadialClearance As Double, RireS_WidthOverTeeth As Double, RireS_ChainPitch As Double

                Dim RireS_ToothFlankRadius As Double

                ' Values shared by every sprocket are multiplied by 1000 before they reach the
                ' model call: a pitch stored as 0.0127 becomes 12.7. The strand count is passed
                ' unscaled.
                RireS_ToothWidth = Chains.ToothWidthDimensionsResult * 1000.0
                RireS_WidthOverTeeth = Chains.WidthOverTeeth * 1000.0
                RireS_ChainPitch = Chains.ChainPitchResult * 1000.0
                RireS_MinRollerDiameter = Chains.MinRollerDiameterResult * 1000.0
                RireS_ChainStrands = Chains.NumOfChainStrandInput

                ' The build branch reads results for DroppingSprocketNum and the edit branch for
                ' EditSprocketNumber, with sprocket n taken from Chains(n - 1). A number outside 1
                ' to 3 matches no branch, so the model call still runs, but with zero per-sprocket
                ' values and unnamed dimensions.
                If EditFlag = False Then

                    If DroppingSprocketNum = 1 Then
                        ' Among the per-sprocket values, only the maximum tip diameter and the PCD
                        ' are multiplied by 1000. Teeth, shroud diameter, mounting hole and the
                        ' clearance value pass through unscaled.
                        RireS_NoOfTeeth = Chains(0).SprocketTeethResult
                        RireS_TipDiameter_Min = Chains(0).TipDiameter_MinResult
                        RireS_TipDiameter_Max = Chains(0).TipDiameter_MaxResult * 1000.0
                        Rires_PCD = Chains(0).SprocketPCDResult * 1000.0
                        RireS_AbsMaxShroudDia = Chains(0).AbsMaxShroudDiaResult
                        RireS_MountingHole = Chains(0).MountingHoleDiaInput
                        ' Radians to degrees: a maximum seating angle of 0.5236 becomes about
                        ' 30.0.
                        RireS_MaxSeatingRollerAngle = Chains(0).RollerSeatingAngle_MaxResult * (180.0 / Math.PI)
                        ' The value passed in the radial clearance argument comes from
                        ' ToothFlankRadius_MaxResult.
                        RireS_RadialClearance = Chains(0).ToothFlankRadius_MaxResult

                        ' OD, PD and GW carry the scaled maximum tip diameter, the PCD and the
                        ' width over teeth. The same three values are also passed again as
                        ' separate arguments to the model call.
                        dim_array(0).dim_name = "OD"
                        dim_array(0).dim_value = RireS_TipDiameter_Max
                        dim_array(1).dim_name = "PD"
                        dim_array(1).dim_value = Rires_PCD
                        dim_array(2).dim_name = "GW"
                        dim_array(2).dim_value = RireS_WidthOverTeeth
                    ElseIf DroppingSprocketNum = 2 Then
                        RireS_NoOfTeeth = Chains(1).SprocketTeethResult
                        RireS_TipDiameter_Min = Chains(1).TipDiameter_MinResult
                        RireS_TipDiameter_Max = Chains(1).TipDiameter_MaxResult * 1000.0
                        Rires_PCD = Chains(1).SprocketPCDResult * 1000.0
                        RireS_AbsMaxShroudDia = Chains(1).AbsMaxShroudDiaResult
                        RireS_MountingHole = Chains(1).MountingHoleDiaInput
                        RireS_MaxSeatingRollerAngle = Chains(1).RollerSeatingAngle_MaxResult * (180.0 / Math.PI)
                        RireS_RadialClearance = Chains(1).ToothFlankRadius_MaxResult

                        dim_array(0).dim_name = "OD"
                        dim_array(0).dim_value = RireS_TipDiameter_Max
                        dim_array(1).dim_name = "PD"
                        dim_array(1).dim_value = Rires_PCD
                        dim_array(2).dim_name = "GW"
                        dim_array(2).dim_value = RireS_WidthOverTeeth
                    ElseIf DroppingSprocketNum = 3 Then
                        RireS_NoOfTeeth = Chains(2).SprocketTeethResult
                        RireS_TipDiameter_Min = Chains(2).TipDiameter_MinResult
                        RireS_TipDiameter_Max = Chains(2).TipDiameter_MaxResult * 1000.0
                        Rires_PCD = Chains(2).SprocketPCDResult * 1000.0
                        RireS_AbsMaxShroudDia = Chains(2).AbsMaxShroudDiaResult
                        RireS_MountingHole = Chains(2).MountingHoleDiaInput
                        RireS_MaxSeatingRollerAngle = Chains(2).RollerSeatingAngle_MaxResult * (180.0 / Math.PI)
                        RireS_RadialClearance = Chains(2).ToothFlankRadius_MaxResult

                        dim_array(0).dim_name = "OD"
                        dim_array(0).dim_value = RireS_TipDiameter_Max
                        dim_array(1).dim_name = "PD"
                        dim_array(1).dim_value = Rires_PCD
                        dim_array(2).dim_name = "GW"
                        dim_array(2).dim_value = RireS_WidthOverTeeth
                    End If

                    ' The result is converted to Short, and only 1 is treated as failure,
                    ' returning at once. In that case the Edit name fields keep their previous
                    ' values, because the name copying further down is skipped.
                    RES_ModelResult = CShort(ToothCalcs.RSE_ChainsModel(dim_array, RireS_NoOfTeeth, RireS_TipDiameter_Max, Rires_PCD, RireS_MinRollerDiameter, RireS_AbsMaxShroudDia, RireS_MountingHole, RireS_MaxSeatingRollerAngle, RireS_ToothWidth, RireS_WidthOverTeeth, RireS_ChainPitch, RireS_RadialClearance, RireS_ChainStrands, ModelResult, DroppingSprocketNum))
                    If RES_ModelResult = 1 Then
                        ModelABlock = 1
                        Exit Function
                    Else

                    End If

                ElseIf EditFlag = True Then
                    ' Same value selection as the build branch, but keyed on EditSprocketNumber,
                    ' the sprocket whose features were deleted above.
                    If EditSprocketNumber = 1 Then
                        RireS_NoOfTeeth = Chains(0).SprocketTeethResult
                        RireS_TipDiameter_Min = Chains(0).TipDiameter_MinResult
                        RireS_TipDiameter_Max = Chains(0).TipDiameter_MaxResult * 1000.0
                        Rires_PCD = Chains(0).SprocketPCDResult * 1000.0
                        RireS_AbsMaxShroudDia = Chains(0).AbsMaxShroudDiaResult
                        RireS_MountingHole = Chains(0).MountingHoleDiaInput
                        RireS_MaxSeatingRollerAngle = Chains(0).RollerSeatingAngle_MaxResult * (180.0 / Math.PI)
                        RireS_RadialClearance = Chains(0).ToothFlankRadius_MaxResult

                        dim_array(0).dim_name = "OD"
                        dim_array(0).dim_value = RireS_TipDiameter_Max
                        dim_array(1).dim_name = "PD"
                        dim_array(1).dim_value = Rires_PCD
                        dim_array(2).dim_name = "GW"
                        dim_array(2).dim_value = RireS_WidthOverTeeth
                    ElseIf EditSprocketNumber = 2 Then
                        RireS_NoOfTeeth = Chains(1).SprocketTeethResult
                        RireS_TipDiameter_Min = Chains(1).TipDiameter_MinResult
                        RireS_TipDiameter_Max = Chains(1).TipDiameter_MaxResult * 1000.0
                        Rires_PCD = Chains(1).SprocketPCDResult * 1000.0
                        RireS_AbsMaxShroudDia = Chains(1).AbsMaxShroudDiaResult
                        RireS_MountingHole = Chains(1).MountingHoleDiaInput
                        RireS_MaxSeatingRollerAngle = Chains(1).RollerSeatingAngle_MaxResult * (180.0 / Math.PI)
                        RireS_RadialClearance = Chains(1).ToothFlankRadius_MaxResult

                        dim_array(0).dim_name = "OD"
                        dim_array(0).dim_value = RireS_TipDiameter_Max
                        dim_array(1).dim_name = "PD"
                        dim_array(1).dim_value = Rires_PCD
                        dim_array(2).dim_name = "GW"
                        dim_array(2).dim_value = RireS_WidthOverTeeth
                    ElseIf EditSprocketNumber = 3 Then
                        RireS_NoOfTeeth = Chains(2).SprocketTeethResult
                        RireS_TipDiameter_Min = Chains(2).TipDiameter_MinResult
                        RireS_TipDiameter_Max = Chains(2).TipDiameter_MaxResult * 1000.0
                        Rires_PCD = Chains(2).SprocketPCDResult * 1000.0
                        RireS_AbsMaxShroudDia = Chains(2).AbsMaxShroudDiaResult
                        RireS_MountingHole = Chains(2).MountingHoleDiaInput
                        RireS_MaxSeatingRollerAngle = Chains(2).RollerSeatingAngle_MaxResult * (180.0 / Math.PI)
                        RireS_RadialClearance = Chains(2).ToothFlankRadius_MaxResult

                        dim_array(0).dim_name = "OD"
                        dim_array(0).dim_value = RireS_TipDiameter_Max
                        dim_array(1).dim_name = "PD"
                        dim_array(1).dim_value = Rires_PCD
                        dim_array(2).dim_name = "GW"
                        dim_array(2).dim_value = RireS_WidthOverTeeth
                    End If

                    ' Passing EditSprocketNumber as the sprocket number makes the rebuild target
                    ' the same sprocket that the deletion pass cleared.
                    RES_ModelResult = CShort(ToothCalcs.RSE_ChainsModel(dim_array, RireS_NoOfTeeth, RireS_TipDiameter_Max, Rires_PCD, RireS_MinRollerDiameter, RireS_AbsMaxShroudDia, RireS_MountingHole, RireS_MaxSeatingRollerAngle, RireS_ToothWidth, RireS_WidthOverTeeth, RireS_ChainPitch, RireS_RadialClearance, RireS_ChainStrands, ModelResult, EditSprocketNumber))
                    If RES_ModelResult = 1 Then
                        ModelABlock = 1
                        Exit Function
                    End If

                End If

                ' On a 0 result, the names returned in ModelResult replace the stored names for
                ' the sprocket just built. These stored names are what the next edit pass searches
                ' for, so a rebuilt sprocket's new features are the ones deleted next time.
                If RES_ModelResult = 0 Then
                    If Not EditFlag Then
                        ' In build mode the names are filed under DroppingSprocketNum. With any
                        ' other number, nothing is stored.
                        If DroppingSprocketNum = 1 Then
                            EditCutFeatureName1_for1 = ModelResult.CutFeatureName1
                            EditCutFeatureName2_for1 = ModelResult.CutFeatureName2
                            EditToothFeatureName_for1 = ModelResult.ToothFeatureName
                            EditToothPatternName_for1 = ModelResult.ToothPatternName
                            EditHoleFeatureName_for1 = ModelResult.HoleFeatureName
                            EditSimplyCutFeatureName_for1 = ModelResult.SimplyCutFeatureName
                            EditSimplyProtFeatureName_for1 = ModelResult.SimplyProtFeatureName
                        End If

                        If DroppingSprocketNum = 2 Then
                            EditCutFeatureName1_for2 = ModelResult.CutFeatureName1
                            EditCutFeatureName2_for2 = ModelResult.CutFeatureName2
                            EditToothFeatureName_for2 = ModelResult.ToothFeatureName
                            EditToothPatternName_for2 = ModelResult.ToothPatternName
                            EditHoleFeatureName_for2 = ModelResult.HoleFeatureName
                            EditSimplyCutFeatureName_for2 = ModelResult.SimplyCutFeatureName
                            EditSimplyProtFeatureName_for2 = ModelResult.SimplyProtFeatureName
                        End If

                        If DroppingSprocketNum = 3 Then
                            EditCutFeatureName1_for3 = ModelResult.CutFeatureName1
                            EditCutFeatureName2_for3 = ModelResult.CutFeatureName2
                            EditToothFeatureName_for3 = ModelResult.ToothFeatureName
                            EditToothPatternName_for3 = ModelResult.ToothPatternName
                            EditHoleFeatureName_for3 = ModelResult.HoleFeatureName
                            EditSimplyCutFeatureName_for3 = ModelResult.SimplyCutFeatureName
                            EditSimplyProtFeatureName_for3 = ModelResult.SimplyProtFeatureName
                        End If
                    ElseIf EditFlag Then
                        ' In edit mode the names are filed under EditSprocketNumber before that
                        ' number is advanced below, so they land on the sprocket that was actually
                        ' rebuilt.
                        If EditSprocketNumber = 1 Then
                            EditCutFeatureName1_for1 = ModelResult.CutFeatureName1
                            EditCutFeatureName2_for1 = ModelResult.CutFeatureName2
                            EditToothFeatureName_for1 = ModelResult.ToothFeatureName
                            EditToothPatternName_for1 = ModelResult.ToothPatternName
                            EditHoleFeatureName_for1 = ModelResult.HoleFeatureName
                            EditSimplyCutFeatureName_for1 = ModelResult.SimplyCutFeatureName
                            EditSimplyProtFeatureName_for1 = ModelResult.SimplyProtFeatureName
                        End If

                        If EditSprocketNumber = 2 Then
                            EditCutFeatureName1_for2 = ModelResult.CutFeatureName1
                            EditCutFeatureName2_for2 = ModelResult.CutFeatureName2
                            EditToothFeatureName_for2 = ModelResult.ToothFeatureName
                            EditToothPatternName_for2 = ModelResult.ToothPatternName
                            EditHoleFeatureName_for2 = ModelResult.HoleFeatureName
                            EditSimplyCutFeatureName_for2 = ModelResult.SimplyCutFeatureName
                            EditSimplyProtFeatureName_for2 = ModelResult.SimplyProtFeatureName
                        End If

                        If EditSprocketNumber = 3 Then
                            EditCutFeatureName1_for3 = ModelResult.CutFeatureName1
                            EditCutFeatureName2_for3 = ModelResult.CutFeatureName2
                            EditToothFeatureName_for3 = ModelResult.ToothFeatureName
                            EditToothPatternName_for3 = ModelResult.ToothPatternName
                            EditHoleFeatureName_for3 = ModelResult.HoleFeatureName
                            EditSimplyCutFeatureName_for3 = ModelResult.SimplyCutFeatureName
                            EditSimplyProtFeatureName_for3 = ModelResult.SimplyProtFeatureName
                        End If
                    End If
                    ' After a successful edit, EditSprocketNumber advances so the next edit call
                    ' handles another sprocket: 1 goes to 2; 2 goes to 1 when NumOfSprocketsInput
                    ' is 2, or to 3 when it is 3; 3 wraps to 1. With two sprockets the cycle is 1,
                    ' 2, 1, 2. Each Exit Function here returns 0, since ModelABlock was never
                    ' assigned.
                    If Not EditFlag Then

                    Else
                        If EditSprocketNumber = 1 Then
                            EditSprocketNumber = 2
                            Exit Function
                        ElseIf EditSprocketNumber = 2 Then
                            ' If EditSprocketNumber is 2 and the sprocket count is neither 2 nor
                            ' 3, the number is left unchanged and control falls through to the
                            ' final assignment of 0.
                            If Chains.NumOfSprocketsInput = 2 Then
                                EditSprocketNumber = 1
                                Exit Function
                            ElseIf Chains.NumOfSprocketsInput = 3 Then
                                EditSprocketNumber = 3
                                Exit Function
                            End If

                        ElseIf EditSprocketNumber = 3 Then
                            EditSprocketNumber = 1
                            Exit Function
                        End If
                    End If
                Else
                    ModelABlock = 1
                End If
                ' Reached after a successful build in build mode, and in edit mode whenever none
                ' of the advance branches exits first.
                ModelABlock = 0
            Catch ex As Exception
                ' Failure status for any exception raised during the deletions, the gathering of
                ' values or the model call. Features already deleted before the exception stay
                ' deleted.
                ModelABlock = 1
            End Try
        End Function

#End Region

    End Class
End Namespace
