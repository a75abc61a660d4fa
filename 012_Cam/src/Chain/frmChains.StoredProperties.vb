' Saves and restores the chain design inputs of this form as one delimited string, kept in a
' document property named "SEER_Parameters" in a running Solid Edge session. Let_SEProperties
' stores the string built by Concat_Data on the active document. Get_SEProperties reads the string
' from the single selected part occurrence and hands it to Seperate_Data, which writes the values
' back into Chains, its Guide and the form's feature-name fields. Concat_Data and Seperate_Data
' must agree on field order: a "SEERCH" header carrying StdChoosen, followed by fields joined with
' "#ER#" at fixed positions. A failed read sets loadStatus to 2.
Option Strict Off
Option Explicit On

Imports SEERCommon

Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GetObject with an empty path attaches to an already running Solid Edge instance. If no
    ''' instance is running, it throws, and the Catch below sets loadStatus to 2.
    ''' </summary>
    Public Sub Get_SEProperties()
        Dim swApp As SolidEdge.Framework.Interop.Application
        Dim swModelDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim selectedSet As SolidEdge.Framework.Interop.SelectSet

        Dim stepProperty As Object

        Try
            swApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            swModelDoc = CType(swApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            selectedSet = swModelDoc.SelectSet


            ' Leaves without touching loadStatus unless exactly one part is selected. OrElse
            ' short-circuits, so Item(1) is never read on an empty selection.
            If Not (selectedSet.Count = 1) OrElse selectedSet.Item(1).Type <> SolidEdge.Constant.Interop.ObjectType.igPart Then
                Exit Sub
            End If

            ' Reads from the selected occurrence's own document, not from the document that holds
            ' the selection. A missing "Custom" set or a missing property throws and lands in the
            ' Catch.
            stepProperty = selectedSet.Item(1).OccurrenceDocument.Properties("Custom")("SEER_Parameters").Value


            ' Seperate_Data has its own error handling, so a malformed string is reported there
            ' rather than here.
            Call Seperate_Data(stepProperty)

            Exit Sub
        Catch ex As Exception
            ' Reached when attaching, selecting or reading the property fails. Parsing failures
            ' are handled inside Seperate_Data.
            loadStatus = 2
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes to whichever document is active. This can differ from the occurrence document that
    ''' Get_SEProperties later reads.
    ''' </summary>
    Public Sub Let_SEProperties()
        Dim swApp As SolidEdge.Framework.Interop.Application = Nothing

        Try
            swApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

            ' Concat_Data runs at this point, so the stored string reflects the current Chains
            ' values. The set is chosen by index 4 here, while the reader looks up the "Custom"
            ' set by name.
            swApp.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", Concat_Data)


            Exit Sub
        Catch ex As Exception
            ' If GetObject failed, swApp is still Nothing and no message is shown. Otherwise the
            ' message appears only when Solid Edge alerts are enabled.
            If swApp IsNot Nothing AndAlso (swApp.DisplayAlerts = True) Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If

            Exit Sub
        Finally
            swApp = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Builds the string that Seperate_Data parses by position. Each numeric value goes through
    ''' CStr and then Convert_LocalisedDecimalNumToDecimalNum; the reader applies
    ''' Convert_DecimalNumToLocalisedDecimalNum before converting back. With StdChoosen = 1, the
    ''' string starts "SEERCH1#ER#" followed by ChainSelectionInput.
    ''' </summary>
    Private Function Concat_Data() As String

        Dim DataStr As String
        Dim ConcatStr As String
        Dim DStr As SEERReginalSetttingsClass
        Dim delimit As String

        ConcatStr = "SEERCH" & CStr(StdChoosen)
        delimit = "#ER#"
        DataStr = ConcatStr
        DStr = New SEERReginalSetttingsClass("DTSEERV19")

        With Chains
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.ChainSelectionInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.PowerInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.NumOfSprocketsInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.NumOfChainStrandInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.SpeedInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.TorqueInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.NumOfLinksInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.ServiceFactorInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.ApplicationFactorInput))
            ' Booleans are stored as integers, True as "-1" and False as "0", without the decimal
            ' conversion. CBool in Seperate_Data turns these back into True and False.
            DataStr = DataStr & delimit & CStr(CInt(.AdjustCenterDistance_1_3))
            DataStr = DataStr & delimit & CStr(CInt(.AdjustCenterDistance_2_3))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.EfficiencyInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.ChainType))

            ' All three sprocket items are written, whatever NumOfSprocketsInput holds, so fields
            ' 14 to 19 are always present.
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.Item(0).NumberOfTeethInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.Item(0).MountingHoleDiaInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.Item(1).NumberOfTeethInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.Item(1).MountingHoleDiaInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.Item(2).NumberOfTeethInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.Item(2).MountingHoleDiaInput))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.TransmissionRatioInput_1_2))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.TransmissionRatioInput_1_3))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.CenterDistanceInput_1_2))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.CenterDistanceInput_1_3))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(.CenterDistanceInput_2_3))

            ' Enum values are stored as their integer values, in fields 25 to 28. Field 29 holds
            ' CurrentSprocketNumber.
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(CInt(.Guide.DesignCriteria)))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(CInt(.Guide.DesignMethod)))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(CInt(.Guide.LoadCalculation)))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(CInt(.Guide.NumOfChainLinks)))
            DataStr = DataStr & delimit & DStr.Convert_LocalisedDecimalNumToDecimalNum(CStr(CurrentSprocketNumber))

            ' Feature names are appended unconverted. A name containing "#ER#" would split into
            ' extra fields and shift every later position on read.
            DataStr = DataStr & delimit & EditCutFeatureName1_for1
            DataStr = DataStr & delimit & EditCutFeatureName2_for1
            DataStr = DataStr & delimit & EditToothFeatureName_for1
            DataStr = DataStr & delimit & EditToothPatternName_for1
            DataStr = DataStr & delimit & EditHoleFeatureName_for1
            DataStr = DataStr & delimit & EditSimplyProtFeatureName_for1
            DataStr = DataStr & delimit & EditSimplyCutFeatureName_for1

            DataStr = DataStr & delimit & EditCutFeatureName1_for2
            DataStr = DataStr & delimit & EditCutFeatureName2_for2
            DataStr = DataStr & delimit & EditToothFeatureName_for2
            DataStr = DataStr & delimit & EditToothPatternName_for2
            DataStr = DataStr & delimit & EditHoleFeatureName_for2
            DataStr = DataStr & delimit & EditSimplyProtFeatureName_for2
            DataStr = DataStr & delimit & EditSimplyCutFeatureName_for2

            DataStr = DataStr & delimit & EditCutFeatureName1_for3
            DataStr = DataStr & delimit & EditCutFeatureName2_for3
            DataStr = DataStr & delimit & EditToothFeatureName_for3
            DataStr = DataStr & delimit & EditToothPatternName_for3
            DataStr = DataStr & delimit & EditHoleFeatureName_for3
            DataStr = DataStr & delimit & EditSimplyProtFeatureName_for3
            DataStr = DataStr & delimit & EditSimplyCutFeatureName_for3

            ' AnotherEditFileName1 is field 51.
            DataStr = DataStr & delimit & AnotherEditFileName1

            ' The second file name is written only for three sprockets, and this moves
            ' AssemblyRelation from position 52 to 53. For two sprockets the string has 53 fields
            ' (indices 0 to 52), and the last one is AssemblyRelation.
            If .NumOfSprocketsInput = 3 Then
                DataStr = DataStr & delimit & AnotherEditFileName2
            End If

            DataStr = DataStr & delimit & CStr(CInt(.Guide.AssemblyRelation))

        End With

        Concat_Data = DataStr

    End Function


    ''' <summary>
    ''' Reverses Concat_Data by splitting on "#ER#" and reading each field by its fixed index.
    ''' Fields are assigned in order, so if a field later in the string fails to convert, or an
    ''' index runs past the array, the values already assigned stay in place and the outer Catch
    ''' sets loadStatus to 2.
    ''' </summary>
    Private Sub Seperate_Data(ByRef originalData As String)
        Dim sKvpArray() As String
        Dim DataStr As String
        Dim delimit As String
        Dim DStr As SEERReginalSetttingsClass

        Try
            delimit = "#ER#"
            DataStr = "SEERCH"

            sKvpArray = Split(originalData, delimit)
            ' A string without the delimiter splits into a single element. That case returns
            ' without changing loadStatus.
            If UBound(sKvpArray) = 0 Then
                Exit Sub
            End If


            DStr = New SEERReginalSetttingsClass("DTSEERV19")
            DataStr = DataStr & CStr(StdChoosen)

            ' The header must equal "SEERCH" followed by the current StdChoosen. For example, a
            ' string saved as "SEERCH2" and read while StdChoosen is 1 assigns nothing and sets
            ' loadStatus to 2.
            If StrComp(sKvpArray(0), DataStr) = 0 Then

                With Chains
                    .ChainSelectionInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(1)))
                    .PowerInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(2)))
                    .NumOfSprocketsInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(3)))
                    .NumOfChainStrandInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(4)))
                    .SpeedInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(5)))
                    .TorqueInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(6)))
                    ' CInt rounds a fractional value to the nearest integer, with halves going to
                    ' the even integer, so "20.5" becomes 20.
                    .NumOfLinksInput = CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(7)))
                    .ServiceFactorInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(8)))
                    .ApplicationFactorInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(9)))
                    .AdjustCenterDistance_1_3 = CBool(sKvpArray(10))
                    .AdjustCenterDistance_2_3 = CBool(sKvpArray(11))
                    .EfficiencyInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(12)))
                    ' ChainType is parsed as a Double first and then narrowed to Short.
                    .ChainType = CShort(CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(13))))

                    .Item(0).NumberOfTeethInput = CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(14)))
                    .Item(0).MountingHoleDiaInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(15)))
                    .Item(1).NumberOfTeethInput = CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(16)))
                    .Item(1).MountingHoleDiaInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(17)))
                    .Item(2).NumberOfTeethInput = CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(18)))
                    .Item(2).MountingHoleDiaInput = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(19)))
                    .TransmissionRatioInput_1_2 = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(20)))
                    .TransmissionRatioInput_1_3 = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(21)))
                    .CenterDistanceInput_1_2 = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(22)))
                    .CenterDistanceInput_1_3 = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(23)))
                    .CenterDistanceInput_2_3 = CDbl(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(24)))

                    .Guide.DesignCriteria = CType(CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(25))), SEERChainsGuide.ChainsDesignCriteria)
                    .Guide.DesignMethod = CType(CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(26))), SEERChainsGuide.ChainsDesignMethod)
                    .Guide.LoadCalculation = CType(CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(27))), SEERChainsGuide.ChainsLoadCalculation)
                    .Guide.NumOfChainLinks = CType(CInt(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(28))), SEERChainsGuide.ChainsNumOfChainLinks)

                    CurrentSprocketNumber = CShort(DStr.Convert_DecimalNumToLocalisedDecimalNum(sKvpArray(29)))
                    ' EditSprocketNumber takes the same value as CurrentSprocketNumber, converted
                    ' back through the localised form.
                    EditSprocketNumber = CShort(DStr.Convert_DecimalNumToLocalisedDecimalNum(CStr(CurrentSprocketNumber)))

                    EditCutFeatureName1_for1 = sKvpArray(30)
                    EditCutFeatureName2_for1 = sKvpArray(31)
                    EditToothFeatureName_for1 = sKvpArray(32)
                    EditToothPatternName_for1 = sKvpArray(33)
                    EditHoleFeatureName_for1 = sKvpArray(34)
                    EditSimplyProtFeatureName_for1 = sKvpArray(35)
                    EditSimplyCutFeatureName_for1 = sKvpArray(36)

                    EditCutFeatureName1_for2 = sKvpArray(37)
                    EditCutFeatureName2_for2 = sKvpArray(38)
                    EditToothFeatureName_for2 = sKvpArray(39)
                    EditToothPatternName_for2 = sKvpArray(40)
                    EditHoleFeatureName_for2 = sKvpArray(41)
                    EditSimplyProtFeatureName_for2 = sKvpArray(42)
                    EditSimplyCutFeatureName_for2 = sKvpArray(43)

                    EditCutFeatureName1_for3 = sKvpArray(44)
                    EditCutFeatureName2_for3 = sKvpArray(45)
                    EditToothFeatureName_for3 = sKvpArray(46)
                    EditToothPatternName_for3 = sKvpArray(47)
                    EditHoleFeatureName_for3 = sKvpArray(48)
                    EditSimplyProtFeatureName_for3 = sKvpArray(49)
                    EditSimplyCutFeatureName_for3 = sKvpArray(50)

                    AnotherEditFileName1 = sKvpArray(51)

                    ' For sprocket counts other than three, AnotherEditFileName2 keeps whatever
                    ' value it held before this call.
                    If .NumOfSprocketsInput = 3 Then
                        AnotherEditFileName2 = sKvpArray(52)
                    End If

                    ' The inner Try keeps a missing or unconvertible AssemblyRelation from failing
                    ' the whole load. A string that ends before this field raises an index error,
                    ' which falls back to No.
                    Try
                        If .NumOfSprocketsInput = 2 Then
                            ' Position 52 is used for two sprockets and position 53 for any other
                            ' count. The string field is converted through its numeric value into
                            ' the enum.
                            .Guide.AssemblyRelation = CType(sKvpArray(52), SEERChainsGuide.ChainsAssemblyRelation)
                        Else
                            .Guide.AssemblyRelation = CType(sKvpArray(53), SEERChainsGuide.ChainsAssemblyRelation)
                        End If

                    Catch ex As Exception
                        .Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.No

                    End Try

                End With

            Else
                ' A header mismatch marks the load as failed without changing any inputs.
                loadStatus = 2
            End If

        Catch ex As Exception
            ' Any conversion or indexing failure before the inner Try ends up here.
            loadStatus = 2
        End Try

    End Sub

End Class
End Namespace
