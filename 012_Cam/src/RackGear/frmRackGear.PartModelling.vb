' Builds or rebuilds one of four gear part types in the running Solid Edge part document: external
' pinion, rectangular rack, external rack or internal rack. When EditFlag is set, ModelABlock
' first walks every model and simplified model and deletes the features whose SystemName matches
' names saved by the previous build. It then calls a clsRackGearModel routine with values from
' RackGear, multiplying lengths by 1000 and converting angles from radians to degrees. After a
' successful build it copies the new feature names from ColName into the shared Edit variables, so
' each edit run depends on the names the run before it saved. It returns 0 on success and 1 on
' failure.
Option Strict Off
Option Explicit On

Imports SEERModel

Namespace RackGear
Partial Friend Class frmRackGear
	Inherits System.Windows.Forms.Form


	'common routine for modelling of Rack Gear(All Types)

	Public Enum ModelType
		''' <summary>
		''' The chosen value picks the branch in each of the three Select Case blocks of
		''' ModelABlock. RectangularRack is the only one built without a PrepGetInvoluteCurve call
		''' beforehand.
		''' </summary>
		ExternalPinion
		RectangularRack
		ExternalRack
		InternalRack
	End Enum

    ''' <summary>
    ''' Returns 1 when the clsRackGearModel routine returns 1 or any runtime error reaches
    ''' ErrHandler, and 0 otherwise. On a failed build the function exits before the Edit name
    ''' variables are updated, so they keep the names from the last successful build.
    ''' </summary>
    Public Function ModelABlock(ByVal DroppingPartType As ModelType) As Integer

        Dim NoOfModels As Integer

        Dim NosSimplyModels As Integer

        Dim swModel As SolidEdge.Part.Interop.Model
        Dim swModels As SolidEdge.Part.Interop.Models
        Dim swExtrudedProtrusion As SolidEdge.Part.Interop.ExtrudedProtrusion
        Dim swLowExtrudedProtrusion As SolidEdge.Part.Interop.ExtrudedProtrusion
        Dim swExtrudedCutout As SolidEdge.Part.Interop.ExtrudedCutout
        Dim swPattern As SolidEdge.Part.Interop.Pattern

        Dim swSimplyExtrudedProtrusion As SolidEdge.Part.Interop.ExtrudedProtrusion
        Dim swSimplyExtrudedCutout As SolidEdge.Part.Interop.ExtrudedCutout

        Dim swSimplyModels As SolidEdge.Part.Interop.SimplifiedModels
        Dim swSimplyModel As SolidEdge.Part.Interop.SimplifiedModel

        Dim Cnt71, Cnt1, Cnt2, Cnt3, Cnt4, Cnt5, Cnt8, Cnt88888 As Integer
        Dim ii As Integer

        ' Indices run from 0 to 4, but each branch fills only slots 1 to 4 with a name and value
        ' pair; slot 0 stays at its default.
        Dim DimArray(4) As clsRackGearModel.dim_array

        Dim swmodelRack As clsRackGearModel
        swmodelRack = New clsRackGearModel


        ' Its fields are read after the build to record the system names that the next edit run
        ' searches for and deletes.
        Dim ColName As SEERModel.clsRackGearModel.SystemNames

        Root_Flag = 0

        ' A runtime error anywhere below, including a failed Delete or a missing Solid Edge
        ' instance, jumps to ErrHandler and returns 1. Features already deleted before the error
        ' stay deleted.
        On Error GoTo ErrHandler

        ModelABlock = 0

        ' In edit mode the old gear features must be removed first; otherwise the rebuild would
        ' add a second set of teeth beside the existing ones.
        If EditFlag = True Then

            Dim Doc As SolidEdge.Part.Interop.PartDocument
            ' GetObject with an empty path attaches to an already running Solid Edge. If none is
            ' running it raises an error, which ErrHandler turns into a return value of 1.
            Doc = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Part.Interop.PartDocument)

            swModels = Doc.Models
            NoOfModels = swModels.Count
            swSimplyModels = Doc.SimplifiedModels
            NosSimplyModels = swSimplyModels.Count

            Select Case DroppingPartType
                Case ModelType.ExternalPinion
                    ' Each model in the document is searched, because the stored names are matched
                    ' by SystemName rather than by position.
                    Cnt71 = swModels.Count
                    For Cnt1 = 1 To Cnt71
                        swModel = swModels.Item(Cnt1)
                        Cnt2 = swModel.Patterns.Count
                        For Cnt3 = 1 To Cnt2
                            swPattern = swModel.Patterns.Item(Cnt3)
                            ' Exit For after the first match removes at most one pattern per
                            ' model. Leaving at once also means the count read before the loop is
                            ' never used against the collection after it has shrunk.
                            If swPattern.SystemName = EditToothPatternNamePinion Then
                                swPattern.Delete()
                                Exit For
                            End If
                        Next Cnt3


                        Cnt4 = swModel.ExtrudedProtrusions.Count
                        For Cnt5 = 1 To Cnt4
                            swLowExtrudedProtrusion = swModel.ExtrudedProtrusions.Item(Cnt5)
                            ' The pinion tooth is an extruded protrusion, so only that collection
                            ' is searched for its stored name.
                            If swLowExtrudedProtrusion.SystemName = EditToothFeatureNamePinion Then
                                swLowExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt5

                    Next Cnt1


                    ' Simplified models hold their own protrusion and cutout, named separately
                    ' from the full model, so they are cleaned in a second pass.
                    Cnt8 = NosSimplyModels
                    For Cnt88888 = 1 To Cnt8
                        swSimplyModel = swSimplyModels.Item(Cnt88888)

                        Cnt2 = swSimplyModel.ExtrudedProtrusions.Count
                        For Cnt3 = 1 To Cnt2
                            swSimplyExtrudedProtrusion = swSimplyModel.ExtrudedProtrusions.Item(Cnt3)
                            If swSimplyExtrudedProtrusion.SystemName = EditSimplyProtFeatureNamePinion Then
                                swSimplyExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt3


                        Cnt4 = swSimplyModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swSimplyExtrudedCutout = swSimplyModel.ExtrudedCutouts.Item(Cnt5)
                            If swSimplyExtrudedCutout.SystemName = EditSimplyCutFeatureNamePinion Then
                                swSimplyExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5

                    Next Cnt88888

                ' The external rack removes more features than the other types: pattern, tooth
                ' protrusion, sector cut-off cutout, hole cutout and boss protrusion, each with
                ' its own search.
                Case ModelType.ExternalRack
                    Cnt71 = swModels.Count
                    For Cnt1 = 1 To Cnt71
                        swModel = swModels.Item(Cnt1)
                        'Delete Pattern
                        Cnt2 = swModel.Patterns.Count
                        For Cnt3 = 1 To Cnt2
                            swPattern = swModel.Patterns.Item(Cnt3)
                            If swPattern.SystemName = EditToothPatternNameRack Then
                                swPattern.Delete()
                                Exit For
                            End If
                        Next Cnt3
                        'Delete tooth protrude
                        Cnt4 = swModel.ExtrudedProtrusions.Count
                        For Cnt5 = 1 To Cnt4
                            swExtrudedProtrusion = swModel.ExtrudedProtrusions.Item(Cnt5)
                            If swExtrudedProtrusion.SystemName = EditToothFeatureNameRack Then
                                swExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt5
                        'Delete sector cutoff cutout
                        Cnt4 = swModel.ExtrudedCutouts.Count
                        ' The cutout count is re-read before each search, so the loop bound
                        ' reflects any cutout removed by the search just above.
                        For Cnt5 = 1 To Cnt4
                            swExtrudedCutout = swModel.ExtrudedCutouts.Item(Cnt5)
                            If swExtrudedCutout.SystemName = EditSectorCutOffRack Then
                                swExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5
                        'Delete holecut cutout
                        Cnt4 = swModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swExtrudedCutout = swModel.ExtrudedCutouts.Item(Cnt5)
                            If swExtrudedCutout.SystemName = EditHoleCutAgainRack Then
                                swExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5
                        'Delete boss protrude
                        Cnt4 = swModel.ExtrudedProtrusions.Count
                        For Cnt5 = 1 To Cnt4
                            swLowExtrudedProtrusion = swModel.ExtrudedProtrusions.Item(Cnt5)
                            ' The boss is searched after the tooth protrusion among the same
                            ' ExtrudedProtrusions, and the count is read again because the tooth
                            ' deletion may have shortened the list.
                            If swLowExtrudedProtrusion.SystemName = EditBossForRack Then
                                swLowExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt5
                    Next Cnt1

                    Cnt88888 = NosSimplyModels
                    ' ii serves as the counter here; the other branches reuse Cnt88888 for the
                    ' same simplified-model walk.
                    For ii = 1 To Cnt88888
                        swSimplyModel = swSimplyModels.Item(ii)
                        Cnt2 = swSimplyModel.ExtrudedProtrusions.Count
                        For Cnt3 = 1 To Cnt2
                            swSimplyExtrudedProtrusion = swSimplyModel.ExtrudedProtrusions.Item(Cnt3)
                            If swSimplyExtrudedProtrusion.SystemName = EditSimplyProtFeatureNameRack Then
                                swSimplyExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt3
                        Cnt4 = swSimplyModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swSimplyExtrudedCutout = swSimplyModel.ExtrudedCutouts.Item(Cnt5)
                            If swSimplyExtrudedCutout.SystemName = EditSimplyCutFeatureNameRack Then
                                swSimplyExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5
                    Next ii


                ' The rectangular rack removes only the pattern and the tooth protrusion from the
                ' full models, then the same two simplified features as the other racks.
                Case ModelType.RectangularRack
                    Cnt71 = swModels.Count
                    For Cnt1 = 1 To Cnt71
                        swModel = swModels.Item(Cnt1)
                        'Delete Pattern
                        Cnt2 = swModel.Patterns.Count
                        For Cnt3 = 1 To Cnt2
                            swPattern = swModel.Patterns.Item(Cnt3)
                            If swPattern.SystemName = EditToothPatternNameRack Then
                                swPattern.Delete()
                                Exit For
                            End If
                        Next Cnt3
                        'Delete tooth protrude
                        Cnt4 = swModel.ExtrudedProtrusions.Count
                        For Cnt5 = 1 To Cnt4
                            swExtrudedProtrusion = swModel.ExtrudedProtrusions.Item(Cnt5)
                            If swExtrudedProtrusion.SystemName = EditToothFeatureNameRack Then
                                swExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt5

                    Next Cnt1


                    Cnt88888 = NosSimplyModels
                    ' The upper bound is evaluated once before the loop starts, so using Cnt88888
                    ' as both bound and counter still visits simplified models 1 through
                    ' NosSimplyModels.
                    For Cnt88888 = 1 To Cnt88888
                        swSimplyModel = swSimplyModels.Item(Cnt88888)
                        Cnt2 = swSimplyModel.ExtrudedProtrusions.Count
                        For Cnt3 = 1 To Cnt2
                            swSimplyExtrudedProtrusion = swSimplyModel.ExtrudedProtrusions.Item(Cnt3)
                            If swSimplyExtrudedProtrusion.SystemName = EditSimplyProtFeatureNameRack Then
                                swSimplyExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt3
                        Cnt4 = swSimplyModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swSimplyExtrudedCutout = swSimplyModel.ExtrudedCutouts.Item(Cnt5)
                            If swSimplyExtrudedCutout.SystemName = EditSimplyCutFeatureNameRack Then
                                swSimplyExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5
                    Next Cnt88888

                ' For the internal rack the tooth feature name is looked up among ExtrudedCutouts,
                ' not ExtrudedProtrusions, followed by separate searches for the tooth cut and the
                ' sector cut-off.
                Case ModelType.InternalRack
                    Cnt71 = swModels.Count
                    For Cnt1 = 1 To Cnt71
                        swModel = swModels.Item(Cnt1)
                        'Delete Pattern
                        Cnt2 = swModel.Patterns.Count
                        For Cnt3 = 1 To Cnt2
                            swPattern = swModel.Patterns.Item(Cnt3)
                            If swPattern.SystemName = EditToothPatternNameRack Then
                                swPattern.Delete()
                                Exit For
                            End If
                        Next Cnt3
                        'Delete tooth cutout
                        Cnt4 = swModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swExtrudedCutout = swModel.ExtrudedCutouts.Item(Cnt5)
                            If swExtrudedCutout.SystemName = EditToothFeatureNameRack Then
                                swExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5
                        'Delete tooth Cut in protrude
                        Cnt4 = swModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swExtrudedCutout = swModel.ExtrudedCutouts.Item(Cnt5)
                            If swExtrudedCutout.SystemName = EditToothCutNameRack Then
                                swExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5
                        'Delete sector cutoff cutout
                        Cnt4 = swModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swExtrudedCutout = swModel.ExtrudedCutouts.Item(Cnt5)
                            If swExtrudedCutout.SystemName = EditSectorCutOffRack Then
                                swExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5

                    Next Cnt1


                    Cnt88888 = NosSimplyModels
                    For Cnt88888 = 1 To Cnt88888
                        swSimplyModel = swSimplyModels.Item(Cnt88888)
                        Cnt2 = swSimplyModel.ExtrudedProtrusions.Count
                        For Cnt3 = 1 To Cnt2
                            swSimplyExtrudedProtrusion = swSimplyModel.ExtrudedProtrusions.Item(Cnt3)
                            If swSimplyExtrudedProtrusion.SystemName = EditSimplyProtFeatureNameRack Then
                                swSimplyExtrudedProtrusion.Delete()
                                Exit For
                            End If
                        Next Cnt3
                        Cnt4 = swSimplyModel.ExtrudedCutouts.Count
                        For Cnt5 = 1 To Cnt4
                            swSimplyExtrudedCutout = swSimplyModel.ExtrudedCutouts.Item(Cnt5)
                            If swSimplyExtrudedCutout.SystemName = EditSimplyCutFeatureNameRack Then
                                swSimplyExtrudedCutout.Delete()
                                Exit For
                            End If
                        Next Cnt5
                    Next Cnt88888

            End Select
        End If

        ' The build runs both in edit mode and for a new part; in edit mode it runs only after the
        ' deletions above have finished.
        Select Case DroppingPartType
            Case ModelType.ExternalPinion

                ' PressureAngleInp / PI * 180 converts radians to degrees; for example, 0.349066
                ' rad gives about 20. Lengths are multiplied by 1000 before they are passed on.
                PrepGetInvoluteCurve_ExternalGear(RackGear.PressureAngleInp / System.Math.PI * 180, RackGear.NoOfTeethPinionResult, RackGear.TipDiameterPinionResult * 1000, RackGear.BaseDiameterPinionResult * 1000, RackGear.PitchDiameterPinionResult * 1000, RackGear.RootDiameterPinionResult * 1000, RackGear.FaceWidthPinionResult * 1000, RackGear.RootFilletPinionResult * 1000)
                DimArray(1).dim_name = "RD"
                DimArray(1).dim_value = RackGear.RootDiameterPinionResult * 1000
                DimArray(2).dim_name = "HD"
                DimArray(2).dim_value = RackGear.MountingHoleDiaPinionInp * 1000
                DimArray(3).dim_name = "GW"
                DimArray(3).dim_value = RackGear.FaceWidthPinionResult * 1000
                DimArray(4).dim_name = "PD"
                DimArray(4).dim_value = RackGear.PitchDiameterPinionResult * 1000
                ' The pinion passes NoOfTeethPinionResult for both tooth-count arguments, whereas
                ' the external rack passes the actual count and EffectiveNoOfTeethRack_Model.
                If swmodelRack.RSE_ExternalGear(Arr_AlphaInvolute, AR, RackGear.NoOfTeethPinionResult, RackGear.NoOfTeethPinionResult, RackGear.FaceWidthPinionResult * 1000, RackGear.PitchDiameterPinionResult * 1000, RackGear.RootDiameterPinionResult * 1000, RackGear.RootFilletPinionResult * 1000, RackGear.BaseDiameterPinionResult * 1000, RackGear.MountingHoleDiaPinionInp * 1000, DimArray, RackGear.TipDiameterPinionResult * 1000, ColName) = 1 Then
                    ModelABlock = 1
                    Exit Function
                End If
            Case ModelType.RectangularRack
                DimArray(1).dim_name = "b"
                DimArray(1).dim_value = RackGear.FaceWidthRackResult * 1000
                DimArray(2).dim_name = "H"
                ' H is three times the module and hf is 1.25 times the module, both scaled by
                ' 1000; with ModuleResult 0.002, H is 6 and hf is 2.5.
                DimArray(2).dim_value = 3 * RackGear.ModuleResult * 1000
                DimArray(3).dim_name = "l"
                DimArray(3).dim_value = RackGear.RectangularRackLengthResult * 1000
                DimArray(4).dim_name = "hf"
                DimArray(4).dim_value = RackGear.ModuleResult * 1.25 * 1000
                ' The rectangular rack builds its teeth from the module, tooth count and pressure
                ' angle rather than from an involute point array.
                If swmodelRack.RectangularRackGear(RackGear.FaceWidthRackResult * 1000, RackGear.RootFilletRackResult * 1000, DimArray, ColName, RackGear.ModuleResult * 1000, RackGear.NoOfTeethRackResult, RackGear.PressureAngleInp / System.Math.PI * 180) = 1 Then
                    ModelABlock = 1
                    Exit Function
                End If
            Case ModelType.ExternalRack

                ' The curve is prepared with EffectiveNoOfTeethRack_Model, not
                ' NoOfTeethRackResult, and the same effective count is passed again to
                ' RSE_ExternalGear.
                PrepGetInvoluteCurve_ExternalGear(RackGear.PressureAngleInp / System.Math.PI * 180, EffectiveNoOfTeethRack_Model, RackGear.TipDiameterRackResult * 1000, RackGear.BaseDiameterRackResult * 1000, RackGear.PitchDiameterRackResult * 1000, RackGear.RootDiameterRackResult * 1000, RackGear.FaceWidthRackResult * 1000, RackGear.RootFilletRackResult * 1000)
                DimArray(1).dim_name = "RD"
                DimArray(1).dim_value = RackGear.RootDiameterRackResult * 1000
                DimArray(2).dim_name = "HD"
                DimArray(2).dim_value = RackGear.MountingHoleDiaRackInp * 1000
                DimArray(3).dim_name = "GW"
                DimArray(3).dim_value = RackGear.FaceWidthRackResult * 1000
                DimArray(4).dim_name = "PD"
                DimArray(4).dim_value = RackGear.PitchDiameterRackResult * 1000
                If swmodelRack.RSE_ExternalGear(Arr_AlphaInvolute, AR, RackGear.NoOfTeethRackResult, EffectiveNoOfTeethRack_Model, RackGear.FaceWidthRackResult * 1000, RackGear.PitchDiameterRackResult * 1000, RackGear.RootDiameterRackResult * 1000, RackGear.RootFilletRackResult * 1000, RackGear.BaseDiameterRackResult * 1000, RackGear.MountingHoleDiaRackInp * 1000, DimArray, RackGear.TipDiameterRackResult * 1000, ColName) = 1 Then
                    ModelABlock = 1
                    Exit Function
                End If

            Case ModelType.InternalRack

                PrepGetInvoluteCurve_InternalGear(RackGear.PressureAngleInp / System.Math.PI * 180, EffectiveNoOfTeethRack_Model, RackGear.TipDiameterRackResult * 1000, RackGear.BaseDiameterRackResult * 1000, RackGear.PitchDiameterRackResult * 1000, RackGear.RootDiameterRackResult * 1000, RackGear.FaceWidthRackResult * 1000, RackGear.RootFilletRackResult * 1000)
                Dim OD As Double
                ' Base plus (Root minus Base) reduces to the root diameter, so OD is 1.3 times
                ' RootDiameterRackResult; a root diameter of 0.2 gives OD 0.26 and a dimension
                ' value of 260.
                OD = (RackGear.BaseDiameterRackResult + (RackGear.RootDiameterRackResult - RackGear.BaseDiameterRackResult)) * 1.3
                DimArray(1).dim_name = "ID"
                ' The first two entries of Arr_AlphaInvolute are read as x and y, and their
                ' distance from the origin is doubled into a diameter; for example, 0.03 and 0.04
                ' give 0.05, doubled to 0.1, times 1000 gives 100.
                DimArray(1).dim_value = System.Math.Sqrt(Arr_AlphaInvolute(0) ^ 2 + Arr_AlphaInvolute(1) ^ 2) * 2 * 1000
                DimArray(2).dim_name = "OD"
                DimArray(2).dim_value = OD * 1000
                DimArray(3).dim_name = "GW"
                DimArray(3).dim_value = RackGear.FaceWidthRackResult * 1000
                DimArray(4).dim_name = "PD"
                DimArray(4).dim_value = RackGear.PitchDiameterRackResult * 1000
                ' The sector angle is converted from radians to degrees like the pressure angle,
                ' and OD is passed already scaled by 1000.
                If swmodelRack.RSE_InternalGear(Arr_AlphaInvolute, AR, RackGear.NoOfTeethRackResult, EffectiveNoOfTeethRack_Model, RackGear.FaceWidthRackResult * 1000, RackGear.RootDiameterRackResult * 1000, RackGear.RootFilletRackResult * 1000, RackGear.BaseDiameterRackResult * 1000, RackGear.TipDiameterRackResult * 1000, RackGear.PitchDiameterRackResult * 1000, RackGear.SectorAngleRackResult / System.Math.PI * 180, OD * 1000, DimArray, ColName) = 1 Then
                    ModelABlock = 1
                    Exit Function
                End If
        End Select

        ' The names are saved only after a successful build, and they are exactly what the
        ' EditFlag branch searches for on the next call.
        Select Case DroppingPartType
            Case ModelType.ExternalPinion
                EditToothFeatureNamePinion = ColName.ToothFeatureName
                EditToothPatternNamePinion = ColName.ToothPatternName
                EditSimplyProtFeatureNamePinion = ColName.SimplyProtFeatureName
                EditSimplyCutFeatureNamePinion = ColName.SimplyCutFeatureName
            ' All three rack types share one set of Edit Rack variables, so a rack edit deletes by
            ' the names from whichever rack type was built last. Fields that a rack type does not
            ' use are still copied from ColName.
            Case ModelType.ExternalRack, ModelType.RectangularRack, ModelType.InternalRack
                EditToothFeatureNameRack = ColName.ToothFeatureName
                EditToothPatternNameRack = ColName.ToothPatternName
                EditSimplyProtFeatureNameRack = ColName.SimplyProtFeatureName
                EditSimplyCutFeatureNameRack = ColName.SimplyCutFeatureName
                EditToothCutNameRack = ColName.ToothCutName
                EditSectorCutOffRack = ColName.RackSectorCutOff
                EditBossForRack = ColName.BossForRack
                EditHoleCutAgainRack = ColName.HoleCutAgain
        End Select

        ' Reached only when the build returned something other than 1 and no runtime error
        ' occurred.
        ModelABlock = 0
        Exit Function

ErrHandler:
        ' A runtime error in the deletion phase, the curve preparation or the build ends here with
        ' a result of 1, and the Edit name variables are left unchanged.
        ModelABlock = 1

    End Function

End Class
End Namespace
