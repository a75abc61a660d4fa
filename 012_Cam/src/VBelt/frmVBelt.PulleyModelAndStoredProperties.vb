' Builds and edits the Solid Edge geometry of V-belt pulleys, and saves or restores the form's
' V-belt design as one delimited string in a document property. ModelABlock takes one pulley's
' dimensions from the shared VBelt object. In edit mode it first deletes that pulley's earlier
' groove pattern and cutout, then calls RSE_VBeltsPulleyModel, records the new groove names and
' advances EditPulleyNumber. Concat_Data and Seperate_Data share one field order and are used by
' Let_SEProperties and Get_SEProperties. The groove names ModelABlock stores travel in that
' string, which is how a later edit finds the features to delete.
Option Strict Off
Option Explicit On

Imports System.Math
Imports SEERModel
Imports SEERCommon

Namespace VBelt
Partial Friend Class frmVBelt
	Inherits System.Windows.Forms.Form

    'public critical dimentions values

    '#END DECLARATION
#Region "Method Functions & Subs"


    'call vbelt Pulley Model (Solid Edge)
    Function ModelABlock(ByVal DroppingPulleyNum As Short) As Short
        ' Created before the Try so the Finally block can release it on every exit path, including
        ' the early Exit Function returns.
        Dim VBeltModel As New SEERModel.clsVBeltsModel
        ' Returns 0 on success and 1 when the model call reports an error, returns an unexpected
        ' code, or any step throws.
        Try
            ModelABlock = 0
            Dim ModelOut As SEERModel.clsVBeltsModel.SystemNames
            Dim DimensionArray(4) As SEERModel.clsVBeltsModel.dim_array

            ' In edit mode the pulley being rebuilt already has a groove pattern and revolved
            ' cutout in the open part, so they are removed first and the new groove does not sit
            ' on top of the old one.
            If EditFlag = True Then
                'visible the model is not merinagging 
                Dim seApp As SolidEdge.Framework.Interop.Application = CType(GetObject(Nothing, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
                Dim SEApplicaDoc As SolidEdge.Part.Interop.PartDocument = CType(seApp.ActiveDocument, SolidEdge.Part.Interop.PartDocument)
                Dim seModels As SolidEdge.Part.Interop.Models = SEApplicaDoc.Models
                Dim seModel As SolidEdge.Part.Interop.Model = Nothing
                Dim Idx, Count As Short
                Dim ManualGroovePattern As SolidEdge.Part.Interop.Pattern
                Dim ManualGrooveFeature As SolidEdge.Part.Interop.RevolvedCutout

                ' After this loop seModel holds the last model in the collection, and that is the
                ' model searched for the old groove features.
                For Idx = 1 To seModels.Count
                    seModel = seModels.Item(Idx)
                Next Idx

                Dim iCount As Integer
                Dim iPatternCount As Integer

                'delete groove pattern
                iCount = 1
                ' The count is read once, and a For loop's upper bound is also fixed when the loop
                ' starts, so neither follows the collection as items are deleted.
                iPatternCount = seModel.Patterns.Count
                Application.DoEvents()
                ' Matches by the SystemName stored for the pulley selected by EditPulleyNumber; at
                ' most one pattern is deleted because Exit For stops the loop at the first match,
                ' before later indexes could pass the shrunken collection's end.
                For iCount = 1 To iPatternCount
                    ManualGroovePattern = seModel.Patterns.Item(iCount)
                    ' EditPulleyNumber 1, 2 and 3 pick the name pairs ending in 1, 2 and 3; any
                    ' other value deletes nothing.
                    If EditPulleyNumber = 1 Then
                        If ManualGroovePattern.SystemName = EditGroovePatternName1 Then
                            ManualGroovePattern.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 2 Then
                        If ManualGroovePattern.SystemName = EditGroovePatternName2 Then
                            ManualGroovePattern.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 3 Then
                        If ManualGroovePattern.SystemName = EditGroovePatternName3 Then
                            ManualGroovePattern.Delete()
                            Exit For
                        End If
                    End If
                Next


                iCount = 1
                ' Same search as for patterns, but over revolved cutouts using the stored feature
                ' name; the pattern is deleted before its cutout.
                For iCount = 1 To seModel.RevolvedCutouts.Count
                    ManualGrooveFeature = seModel.RevolvedCutouts.Item(iCount)
                    If EditPulleyNumber = 1 Then
                        If ManualGrooveFeature.SystemName = EditGrooveFeatureName1 Then
                            ManualGrooveFeature.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 2 Then
                        If ManualGrooveFeature.SystemName = EditGrooveFeatureName2 Then
                            ManualGrooveFeature.Delete()
                            Exit For
                        End If
                    ElseIf EditPulleyNumber = 3 Then
                        If ManualGrooveFeature.SystemName = EditGrooveFeatureName3 Then
                            ManualGrooveFeature.Delete()
                            Exit For
                        End If
                    End If
                Next

            End If

            ' All lengths below are multiplied by 1000 before reaching the model call, and the
            ' groove angle is converted from radians to degrees (for example 0.6109 rad becomes
            ' about 35).
            Dim PW, OD, PD, BW, GD, MGD, NV, GA As Double
            Dim SealOfHeight As Double
            Dim Temp As Short

            'get variables value from VBelt Class
            PW = VBelt.SheaveWidth * 1000
            GD = VBelt.NominalWidthOfBelt * 1000
            NV = VBelt.CenterToCDGrooves * 1000
            ' BW gets NumberOfBelts unscaled, unlike the other values, and is passed on as a
            ' count.
            BW = VBelt.NumberOfBelts
            MGD = VBelt.MinDepthOfGroove * 1000
            SealOfHeight = VBelt.EdgeOfPulley * 1000

            ' The pulley is chosen by DroppingPulleyNum when creating and by EditPulleyNumber when
            ' editing; pulley n reads VBelt.Item(n - 1). With any other number, OD, PD and GA stay
            ' 0 and slots 1 to 4 of DimensionArray stay empty, yet the model call still runs.
            If EditFlag = False Then
                If DroppingPulleyNum = 1 Then
                    OD = VBelt.Item(0).OutsideDiameter * 1000
                    PD = VBelt.Item(0).PitchDiameterResult * 1000
                    GA = VBelt.Item(0).GrooveAngle * (180 / Math.PI)
                    ' Only slots 1 to 4 of the five-element DimensionArray are filled; slot 0
                    ' stays empty. Each slot pairs a name with a value for the model class.
                    DimensionArray(1).dim_name = "OD"
                    DimensionArray(1).dim_value = OD
                    DimensionArray(2).dim_name = "HD"
                    DimensionArray(2).dim_value = VBelt.Item(0).MountingHoleDia * 1000
                    DimensionArray(3).dim_name = "PW"
                    DimensionArray(3).dim_value = PW
                    DimensionArray(4).dim_name = "PD"
                    DimensionArray(4).dim_value = PD
                ElseIf DroppingPulleyNum = 2 Then
                    OD = VBelt.Item(1).OutsideDiameter * 1000
                    PD = VBelt.Item(1).PitchDiameterResult * 1000
                    GA = VBelt.Item(1).GrooveAngle * (180 / Math.PI)
                    DimensionArray(1).dim_name = "OD"
                    DimensionArray(1).dim_value = OD
                    DimensionArray(2).dim_name = "HD"
                    DimensionArray(2).dim_value = VBelt.Item(1).MountingHoleDia * 1000
                    DimensionArray(3).dim_name = "PW"
                    DimensionArray(3).dim_value = PW
                    DimensionArray(4).dim_name = "PD"
                    DimensionArray(4).dim_value = PD
                ElseIf DroppingPulleyNum = 3 Then
                    OD = VBelt.Item(2).OutsideDiameter * 1000
                    PD = VBelt.Item(2).PitchDiameterResult * 1000
                    GA = VBelt.Item(2).GrooveAngle * (180 / Math.PI)
                    DimensionArray(1).dim_name = "OD"
                    DimensionArray(1).dim_value = OD
                    DimensionArray(2).dim_name = "HD"
                    DimensionArray(2).dim_value = VBelt.Item(2).MountingHoleDia * 1000
                    DimensionArray(3).dim_name = "PW"
                    DimensionArray(3).dim_value = PW
                    DimensionArray(4).dim_name = "PD"
                    DimensionArray(4).dim_value = PD

                End If
            ElseIf EditFlag = True Then
                If EditPulleyNumber = 1 Then
                    OD = VBelt.Item(0).OutsideDiameter * 1000
                    PD = VBelt.Item(0).PitchDiameterResult * 1000
                    GA = VBelt.Item(0).GrooveAngle * (180 / Math.PI)
                    DimensionArray(1).dim_name = "OD"
                    DimensionArray(1).dim_value = OD
                    DimensionArray(2).dim_name = "HD"
                    DimensionArray(2).dim_value = VBelt.Item(0).MountingHoleDia * 1000
                    DimensionArray(3).dim_name = "PW"
                    DimensionArray(3).dim_value = PW
                    DimensionArray(4).dim_name = "PD"
                    DimensionArray(4).dim_value = PD
                ElseIf EditPulleyNumber = 2 Then
                    OD = VBelt.Item(1).OutsideDiameter * 1000
                    PD = VBelt.Item(1).PitchDiameterResult * 1000
                    GA = VBelt.Item(1).GrooveAngle * (180 / Math.PI)
                    DimensionArray(1).dim_name = "OD"
                    DimensionArray(1).dim_value = OD
                    DimensionArray(2).dim_name = "HD"
                    DimensionArray(2).dim_value = VBelt.Item(1).MountingHoleDia * 1000
                    DimensionArray(3).dim_name = "PW"
                    DimensionArray(3).dim_value = PW
                    DimensionArray(4).dim_name = "PD"
                    DimensionArray(4).dim_value = PD

                ElseIf EditPulleyNumber = 3 Then
                    OD = VBelt.Item(2).OutsideDiameter * 1000
                    PD = VBelt.Item(2).PitchDiameterResult * 1000
                    GA = VBelt.Item(2).GrooveAngle * (180 / Math.PI)
                    DimensionArray(1).dim_name = "OD"
                    DimensionArray(1).dim_value = OD
                    DimensionArray(2).dim_name = "HD"
                    DimensionArray(2).dim_value = VBelt.Item(2).MountingHoleDia * 1000
                    DimensionArray(3).dim_name = "PW"
                    DimensionArray(3).dim_value = PW
                    DimensionArray(4).dim_name = "PD"
                    DimensionArray(4).dim_value = PD
                End If
            End If

            'model Pulley use variables and other objects
            Temp = VBeltModel.RSE_VBeltsPulleyModel(DimensionArray, OD, SealOfHeight, _
            GD, MGD, BW, GA, NV, PW, PD, ModelOut)

            ' 1 means the model call failed. 0 means success. Any other code is treated as failure
            ' by the final Else.
            If Temp = 1 Then
                'error occure cease Vbelt Model
                ModelABlock = 1
                Exit Function
            ElseIf Temp = 0 Then
                'continue Vbelt Model
                If EditFlag = False Then
                    ' Stores the new names in the slot for the pulley just built. They are written
                    ' out by Concat_Data, so a later edit can find and delete these features.
                    If DroppingPulleyNum = 1 Then
                        EditGrooveFeatureName1 = ModelOut.GrooveFeatureName
                        EditGroovePatternName1 = ModelOut.GroovePatternName
                    ElseIf DroppingPulleyNum = 2 Then
                        EditGrooveFeatureName2 = ModelOut.GrooveFeatureName
                        EditGroovePatternName2 = ModelOut.GroovePatternName
                    ElseIf DroppingPulleyNum = 3 Then
                        EditGrooveFeatureName3 = ModelOut.GrooveFeatureName
                        EditGroovePatternName3 = ModelOut.GroovePatternName
                    End If

                ElseIf EditFlag = True Then
                    If EditPulleyNumber = 1 Then
                        EditGrooveFeatureName1 = ModelOut.GrooveFeatureName
                        EditGroovePatternName1 = ModelOut.GroovePatternName
                    ElseIf EditPulleyNumber = 2 Then
                        EditGrooveFeatureName2 = ModelOut.GrooveFeatureName
                        EditGroovePatternName2 = ModelOut.GroovePatternName
                    ElseIf EditPulleyNumber = 3 Then
                        EditGrooveFeatureName3 = ModelOut.GrooveFeatureName
                        EditGroovePatternName3 = ModelOut.GroovePatternName
                    End If
                End If

                ' Moves EditPulleyNumber to the next pulley on every successful build, create or
                ' edit. With three pulleys it cycles 1, 2, 3, 1. With two pulleys, 2 goes back to
                ' 1. If EditPulleyNumber is 2 with another pulley count, it is left unchanged and
                ' control goes to Last.
                If EditPulleyNumber = 1 Then
                    EditPulleyNumber = 2
                    GoTo finish
                ElseIf EditPulleyNumber = 2 Then
                    If VBelt.NumberOfPullys = 2 Then
                        EditPulleyNumber = 1
                        GoTo finish
                    ElseIf VBelt.NumberOfPullys = 3 Then
                        EditPulleyNumber = 3
                        GoTo finish
                    End If
                ElseIf EditPulleyNumber = 3 Then
                    EditPulleyNumber = 1
                    GoTo finish
                End If
                ' Reached only when EditPulleyNumber is not 1 to 3, or is 2 with a pulley count
                ' other than 2 or 3; it skips the finish label but the result is still 0.
                GoTo Last
' The finish label sits inside the Temp = 0 branch, so jumping here leaves the If and reaches Last
' with ModelABlock still 0.
finish:
            Else
                ModelABlock = 1
                Exit Function
            End If
Last:
            Exit Function
        Catch ex As Exception
            ' Any exception, including a failed COM lookup or a document that is not a part, makes
            ' the result 1. Side effects already done, such as deleted groove features, are not
            ' undone.
            ModelABlock = 1
        Finally
            ' Runs after the Exit Function statements too, so the model object reference is always
            ' dropped.
            VBeltModel = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the saved design from the single selected part occurrence. loadStatus is set to 2 when
    ''' the selection is wrong, the property cannot be read, or parsing fails.
    ''' </summary>
    Sub Get_SEProperties()

        Dim PropertyItem As Object = New Object
        Dim VariableArray As Object = New Object
        Dim selSet As SolidEdge.Framework.Interop.SelectSet

        Try
            'Attach Solid Edge

            Dim AppSolidEdge As SolidEdge.Framework.Interop.Application = CType(GetObject(Nothing, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            Dim ApDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = CType(AppSolidEdge.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            selSet = CType(AppSolidEdge.ActiveDocument.SelectSet, SolidEdge.Framework.Interop.SelectSet)

            ' Requires exactly one selected item and that it is a part. Or evaluates both sides,
            ' so with an empty selection Item(1) is still called; if it throws, the Catch sets
            ' loadStatus to 2 as well.
            If selSet.Count <> 1 Or selSet.Item(1).Type <> SolidEdge.Framework.Interop.ObjectType.igPart Then
                loadStatus = 2
                Exit Sub
            End If

            'Get Vbelt class variables' value for Solid Edge

            'Attach propertys
            Dim seDocProp As Object = selSet.Item(1).OccurrenceDocument.Properties

            'Get values fom propertys
            'attach data
            PropertyItem = seDocProp("Custom")("SEER_Parameters").Value
            ' Reads the SEER_Parameters entry of the occurrence document's Custom property set,
            ' the string that Concat_Data produces, and spreads it back into VBelt and the edit
            ' fields.
            Seperate_Data(CType(PropertyItem, String))
            selSet = Nothing
            PropertyItem = Nothing

        Catch ex As Exception
            loadStatus = 2
        Finally
            selSet = Nothing
            PropertyItem = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Stores the current design string in the active document under the name SEER_Parameters. No
    ''' error handling here, so a missing Solid Edge instance raises to the caller.
    ''' </summary>
    Sub Let_SEProperties()
        Dim seApp As SolidEdge.Framework.Interop.Application = CType(GetObject(Nothing, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        Application.DoEvents()
        ' Get_SEProperties reads the same name back from the Custom set of a selected occurrence's
        ' document.
        seApp.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", Concat_Data)
    End Sub

    ''' <summary>
    ''' Builds the saved-design string: a header of SEERVB followed by StdChoosen, then fields
    ''' joined by #ER#. Seperate_Data reads them back by position, so the order here and the indexes
    ''' there must change together.
    ''' </summary>
    Private Function Concat_Data() As String
        Dim strWorkingVariable As String
        Dim strWorkingData As String

        ' The header carries the chosen standard, so a string saved under a different standard is
        ' rejected when read back.
        strWorkingVariable = "SEERVB" & StdChoosen
        strWorkingData = strWorkingVariable
        ' Numeric fields pass through Convert_LocalisedDecimalNumToDecimalNum before being joined,
        ' and Seperate_Data applies the reverse conversion, so the stored text and the form's
        ' regional number format are converted in both directions.
        Dim NativeData As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        ' Header is field 0, the 27 numeric values are fields 1 to 27 (CurrentPulleyNumber is 27),
        ' the six groove names are 28 to 33, and AnotherEditFileName1 is 34.
        strWorkingData = strWorkingData & "#ER#" _
        & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.GrooveProfile) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Section) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.NumberOfPullys) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.NumberOfBelts) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.BeltPitchLength) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Power) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Torque) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Speed) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Efficiency) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.BeltSlip) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.ServiceFactor) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.AdjustCenterDistance) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Item(0).PitchDiameter) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Item(1).PitchDiameter) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Item(2).PitchDiameter) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Item(0).MountingHoleDia) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Item(1).MountingHoleDia) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Item(2).MountingHoleDia) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.TransmissionRatio_1_2) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.TransmissionRatio_1_3) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.CenterDistance_1_2) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.CenterDistance_1_3) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.CenterDistance_2_3) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Guide.DesignCriteria) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Guide.DesignMethod) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(VBelt.Guide.LoadCalculation) _
        & "#ER#" & NativeData.Convert_LocalisedDecimalNumToDecimalNum(CurrentPulleyNumber) _
        & "#ER#" & EditGroovePatternName1 _
        & "#ER#" & EditGrooveFeatureName1 _
        & "#ER#" & EditGroovePatternName2 _
        & "#ER#" & EditGrooveFeatureName2 _
        & "#ER#" & EditGroovePatternName3 _
        & "#ER#" & EditGrooveFeatureName3 _
        & "#ER#" & AnotherEditFileName1
        ' A second file name is added only for three pulleys, which moves the final
        ' AssemblyRelation field from index 35 to 36.
        If VBelt.NumberOfPullys = 3 Then
            strWorkingData = strWorkingData _
            & "#ER#" & AnotherEditFileName2
        End If
        ' AssemblyRelation is always the last field.
        strWorkingData = strWorkingData & "#ER#" & VBelt.Guide.AssemblyRelation
        Concat_Data = strWorkingData
    End Function


    ''' <summary>
    ''' Parses a Concat_Data string back into VBelt and the form's edit fields. It does nothing when
    ''' the text has no #ER# separator or the header does not match SEERVB plus the current
    ''' StdChoosen.
    ''' </summary>
    Private Sub Seperate_Data(ByRef originalData As String)
        Try

            Dim tempString, strWorkingVariable As String
            Dim tempData() As String

            'reinitialise the variables
            strWorkingVariable = "SEERVB"
            tempString = "#ER#"

            tempData = Split(originalData, tempString)
            ' Split returns a single element when the separator is absent, for example on an empty
            ' property, so nothing is loaded and loadStatus is left unchanged.
            If UBound(tempData) = 0 Then Exit Sub

            Dim NativeData As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            strWorkingVariable = strWorkingVariable & StdChoosen

            ' StrComp returns 0 only on an exact match, so the header must match both the prefix
            ' and the currently chosen standard.
            If StrComp(tempData(0), strWorkingVariable) = 0 Then
                VBelt.GrooveProfile = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(1))
                VBelt.Section = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(2))
                ' NumberOfPullys is read early because it later decides whether field 35 is a file
                ' name or the assembly relation.
                VBelt.NumberOfPullys = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(3))
                VBelt.NumberOfBelts = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(4))
                VBelt.BeltPitchLength = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(5))
                VBelt.Power = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(6))
                VBelt.Torque = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(7))
                VBelt.Speed = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(8))
                VBelt.Efficiency = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(9))
                VBelt.BeltSlip = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(10))
                VBelt.ServiceFactor = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(11))
                VBelt.AdjustCenterDistance = CDbl(NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(12)))
                VBelt.Item(0).PitchDiameter = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(13))
                VBelt.Item(1).PitchDiameter = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(14))
                VBelt.Item(2).PitchDiameter = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(15))
                VBelt.Item(0).MountingHoleDia = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(16))
                VBelt.Item(1).MountingHoleDia = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(17))
                VBelt.Item(2).MountingHoleDia = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(18))
                VBelt.TransmissionRatio_1_2 = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(19))
                VBelt.TransmissionRatio_1_3 = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(20))
                VBelt.CenterDistance_1_2 = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(21))
                VBelt.CenterDistance_1_3 = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(22))
                VBelt.CenterDistance_2_3 = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(23))
                VBelt.Guide.DesignCriteria = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(24))
                VBelt.Guide.DesignMethod = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(25))
                VBelt.Guide.LoadCalculation = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(26))
                ' The saved current pulley also becomes the pulley ModelABlock will rebuild next
                ' in edit mode.
                CurrentPulleyNumber = NativeData.Convert_DecimalNumToLocalisedDecimalNum(tempData(27))
                EditPulleyNumber = NativeData.Convert_DecimalNumToLocalisedDecimalNum(CurrentPulleyNumber)
                ' Groove names are plain text and skip number conversion; ModelABlock later
                ' matches them against SystemName to delete the old features.
                EditGroovePatternName1 = tempData(28)
                EditGrooveFeatureName1 = tempData(29)
                EditGroovePatternName2 = tempData(30)
                EditGrooveFeatureName2 = tempData(31)
                EditGroovePatternName3 = tempData(32)
                EditGrooveFeatureName3 = tempData(33)
                AnotherEditFileName1 = tempData(34)
                ' If the string has fewer fields than expected here, the outer Catch sets
                ' loadStatus to 2, but fields already assigned keep their new values.
                If VBelt.NumberOfPullys = 3 Then
                    AnotherEditFileName2 = tempData(35)
                End If
                'New Version Assembly Relation's Status can be five or six,so I need use try & catch to process it.
                Try
                    ' A string that ends before the AssemblyRelation field makes the index go out
                    ' of range; the inner Catch then sets No instead of failing the whole load.
                    If VBelt.NumberOfPullys = 2 Then
                        VBelt.Guide.AssemblyRelation = tempData(35)
                    ElseIf VBelt.NumberOfPullys = 3 Then
                        VBelt.Guide.AssemblyRelation = tempData(36)
                    End If
                Catch ex As Exception
                    VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.No
                End Try

            End If
        Catch ex As Exception
            loadStatus = 2
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the form and topic to the shared help class so the help window is tied to this
    ''' form.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        Call SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)

    End Sub


    ''' <summary>
    ''' Builds the report from structures filled by InitializeReportClass. Any failure is shown to
    ''' the user in a message box, not raised to the caller.
    ''' </summary>
    Private Sub StartReportWriting()
        Dim SEERRTFObj As New SEERCommon.SEERReportClass("DTSEERV19")
        Dim Sections(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim TableRows(0) As SEERCommon.SEERReportClass.RowStructure
        Dim ReportHead As SEERCommon.SEERReportClass.ReportHeaderStructure
        Try
            ' Sections and TableRows start with one element each and are passed on for
            ' InitializeReportClass to fill before CreateReport reads them.
            Call InitializeReportClass(ReportHead, Sections, TableRows)

            SEERRTFObj.CreateReport(ReportHead, Sections, TableRows)
            ' The failure-reason list is reset after CreateReport returns. If anything
            ' throws, it is reset in the Catch.
            ReDim FailReasonStringsForReport(0)
        Catch ex As Exception
            ReDim FailReasonStringsForReport(0)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub


#End Region

End Class
End Namespace
