' Decides which input and result rows and columns of the chain calculation list are included, by
' writing a rowDecision value (DoNotAdd, Add, AddButNoResult or AddButDisabled) into a set of form
' fields. Every flag is first reset to DoNotAdd. One of eight geometry layouts is then chosen from
' the sprocket count (2 or 3), the design criteria (centre distance or chain links) and the design
' method (sprocket PCD or transmission ratio). Finally, the load-calculation mode picks which of
' the power, speed and torque input rows appear. The sub only reads the Chains settings and writes
' these flags, so the settings must be current before it is called.
Imports SEERCommon
Imports SEERCommon.Utilities
Imports SEERCommon.Calculations
Imports SEERModel.Guides
Imports SEERModel.Chains
Imports System.Math
Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

#Region "Sub explaining which rows and columns are used"


    ''' <summary>
    ''' Each call rebuilds every flag from scratch, so the result depends only on the current Chains
    ''' settings and not on earlier calls. If NumOfSprocketsInput is neither 2 nor 3, or the
    ''' criteria or method matches none of the tested values, all geometry flags stay DoNotAdd.
    ''' Likewise, an unmatched LoadCalculation leaves the power, speed and torque rows at DoNotAdd.
    ''' </summary>
    Private Sub LetAddRowValues()

        ' < ----------- According to chosen options, rows (result of calculation) can / cannot be added into list ------ > '

        'Initialisation.
        NumOfLinksInputRow = rowDecision.DoNotAdd
        ' The reset covers the whole-row flags, the per-column flags (suffix _1, _2, _3, or a pair
        ' such as _1_2 for centre distances between two sprockets) and the three load rows at the
        ' end. The geometry branches below never touch the load rows.
        NumOfChainLinksResultRow = rowDecision.DoNotAdd
        AdjustCenterDistanceRow = rowDecision.DoNotAdd
        NumberOfTeethInputCol_1 = rowDecision.DoNotAdd
        NumberOfTeethInputCol_2 = rowDecision.DoNotAdd
        NumberOfTeethInputCol_3 = rowDecision.DoNotAdd
        TransmissionRatioInputCol_1 = rowDecision.DoNotAdd
        TransmissionRatioInputCol_2 = rowDecision.DoNotAdd
        CenterDistanceInputCol_1_2 = rowDecision.DoNotAdd
        CenterDistanceInputCol_1_3 = rowDecision.DoNotAdd
        CenterDistanceInputCol_2_3 = rowDecision.DoNotAdd
        SprocketTeethResultCol_1 = rowDecision.DoNotAdd
        SprocketTeethResultCol_2 = rowDecision.DoNotAdd
        SprocketTeethResultCol_3 = rowDecision.DoNotAdd
        SprocketPCDResultCol_1 = rowDecision.DoNotAdd
        SprocketPCDResultCol_2 = rowDecision.DoNotAdd
        SprocketPCDResultCol_3 = rowDecision.DoNotAdd
        TransmissionRatioResultCol_1 = rowDecision.DoNotAdd
        TransmissionRatioResultCol_2 = rowDecision.DoNotAdd
        CorrectedCenterDistanceResultCol_1 = rowDecision.DoNotAdd
        CorrectedCenterDistanceResultCol_2 = rowDecision.DoNotAdd
        CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd
        CenterDistanceResultCol_1 = rowDecision.DoNotAdd
        CenterDistanceResultCol_2 = rowDecision.DoNotAdd
        CenterDistanceResultCol_3 = rowDecision.DoNotAdd
        PowerInputRow = rowDecision.DoNotAdd
        SpeedInputRow = rowDecision.DoNotAdd
        TorqueInputRow = rowDecision.DoNotAdd


        ' The sprocket-count blocks and the inner criteria and method tests are separate If
        ' statements rather than ElseIf. Each one compares the same property against a different
        ' value, so at most one branch per level runs.
        If Chains.NumOfSprocketsInput = 2 Then

            '**** Based on Design Criteria Center Distance.
            If Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnCenterDistance Then

                ' Each geometry branch assigns every geometry flag explicitly, even those already
                ' DoNotAdd from the reset, so each branch reads as a complete table. When changing
                ' one value, compare it with the sibling branches rather than relying on the
                ' reset.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnSprocketPCD Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.DoNotAdd
                    ' With centre distance as the criterion, the links input row is omitted and
                    ' NumOfChainLinksResultRow is added at the end of the branch. With only two
                    ' sprockets, every third-column flag and the 1_3 and 2_3 centre-distance
                    ' inputs stay DoNotAdd.
                    AdjustCenterDistanceRow = rowDecision.DoNotAdd
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.Add
                    NumberOfTeethInputCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_2 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_1_2 = rowDecision.Add
                    CenterDistanceInputCol_1_3 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_2_3 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_1 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_2 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_3 = rowDecision.DoNotAdd
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_1 = rowDecision.Add
                    ' In the two-sprocket centre-distance layouts, column 1 of this row and of the
                    ' corrected centre distance row is Add, while column 2 is AddButNoResult.
                    TransmissionRatioResultCol_2 = rowDecision.AddButNoResult
                    CorrectedCenterDistanceResultCol_1 = rowDecision.Add
                    CorrectedCenterDistanceResultCol_2 = rowDecision.AddButNoResult
                    CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_3 = rowDecision.DoNotAdd

                    ' The chain links result row is Add in both sprocket counts under the
                    ' centre-distance criterion and DoNotAdd in every chain-links branch, where
                    ' the link count is an input instead.
                    NumOfChainLinksResultRow = rowDecision.Add

                End If

                ' The transmission-ratio method takes the ratio as input, so
                ' TransmissionRatioInputCol_1 is added and both transmission ratio result columns
                ' are dropped. Sprocket teeth results appear for column 2, while column 1 of that
                ' row is AddButNoResult.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnTransmissionRatio Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.DoNotAdd
                    AdjustCenterDistanceRow = rowDecision.DoNotAdd
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.AddButNoResult 'NumOfTeethSprocket2 is calculated automatically.
                    NumberOfTeethInputCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_1 = rowDecision.Add
                    ' This is the only use of AddButDisabled in this sub. The two-sprocket
                    ' chain-links branch sets the same column to AddButNoResult, so the two
                    ' layouts differ in this cell.
                    TransmissionRatioInputCol_2 = rowDecision.AddButDisabled 'TransmissionRatio2 is already mentionned in the cell 1.
                    CenterDistanceInputCol_1_2 = rowDecision.Add
                    CenterDistanceInputCol_1_3 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_2_3 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_1 = rowDecision.AddButNoResult
                    SprocketTeethResultCol_2 = rowDecision.Add
                    SprocketTeethResultCol_3 = rowDecision.DoNotAdd
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_1 = rowDecision.Add
                    CorrectedCenterDistanceResultCol_2 = rowDecision.AddButNoResult
                    CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_3 = rowDecision.DoNotAdd

                    NumOfChainLinksResultRow = rowDecision.Add

                End If

            End If

            '**** Based on Design Criteria chain links.
            If Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnChainLinks Then

                ' Under the chain-links criterion, the number of links becomes an input and centre
                ' distance appears as a result instead of an entry. For two sprockets this means
                ' every centre distance input and every corrected centre distance column is
                ' DoNotAdd.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnSprocketPCD Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.Add
                    AdjustCenterDistanceRow = rowDecision.DoNotAdd
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.Add
                    NumberOfTeethInputCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_2 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_1_2 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_1_3 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_2_3 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_1 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_2 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_3 = rowDecision.DoNotAdd
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_1 = rowDecision.Add
                    TransmissionRatioResultCol_2 = rowDecision.AddButNoResult
                    CorrectedCenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd
                    ' Only column 1 of the centre distance result is added in the two-sprocket
                    ' chain-links layouts, matching the single sprocket pair.
                    CenterDistanceResultCol_1 = rowDecision.Add
                    CenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_3 = rowDecision.DoNotAdd

                    ' This mirrors the centre-distance branches: here the link count is an input,
                    ' so its result row is left out.
                    NumOfChainLinksResultRow = rowDecision.DoNotAdd

                End If

                ' Links and centre distance follow the PCD chain-links branch above. The
                ' transmission-ratio changes are applied on top: teeth input column 2 and sprocket
                ' teeth result column 1 become AddButNoResult, the ratio input is added and the
                ' ratio results are dropped.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnTransmissionRatio Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.Add
                    AdjustCenterDistanceRow = rowDecision.DoNotAdd
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.AddButNoResult 'NumOfTeethSprocket2 is calculated automatically.
                    NumberOfTeethInputCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_1 = rowDecision.Add
                    TransmissionRatioInputCol_2 = rowDecision.AddButNoResult 'TransmissionRatio2 is already mentionned in the cells 1.
                    CenterDistanceInputCol_1_2 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_1_3 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_2_3 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_1 = rowDecision.AddButNoResult
                    SprocketTeethResultCol_2 = rowDecision.Add
                    SprocketTeethResultCol_3 = rowDecision.DoNotAdd
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_1 = rowDecision.Add
                    CenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_3 = rowDecision.DoNotAdd

                    NumOfChainLinksResultRow = rowDecision.DoNotAdd

                End If

            End If

        End If


        ' The three-sprocket layouts add the third-column flags and the 1_3 and 2_3
        ' centre-distance inputs where the geometry uses them, in addition to the columns used for
        ' two sprockets.
        If Chains.NumOfSprocketsInput = 3 Then

            '**** Based on Design Criteria Center Distance.
            If Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnCenterDistance Then

                ' With three sprockets and the PCD method, all three teeth inputs and all three
                ' pair centre distances are entered. Both transmission ratio result columns are
                ' Add, whereas two sprockets use AddButNoResult for column 2.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnSprocketPCD Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.DoNotAdd
                    ' AdjustCenterDistanceRow is Add only in the two three-sprocket
                    ' centre-distance branches. Every other branch, and the reset, leaves it
                    ' DoNotAdd.
                    AdjustCenterDistanceRow = rowDecision.Add
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.Add
                    NumberOfTeethInputCol_3 = rowDecision.Add
                    TransmissionRatioInputCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_2 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_1_2 = rowDecision.Add
                    CenterDistanceInputCol_1_3 = rowDecision.Add
                    CenterDistanceInputCol_2_3 = rowDecision.Add
                    SprocketTeethResultCol_1 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_2 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_3 = rowDecision.DoNotAdd
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.Add
                    TransmissionRatioResultCol_1 = rowDecision.Add
                    TransmissionRatioResultCol_2 = rowDecision.Add
                    ' In both three-sprocket centre-distance branches, the corrected centre
                    ' distance pattern is column 1 AddButNoResult and columns 2 and 3 Add. This
                    ' reverses the two-sprocket pattern, where column 1 is Add and column 2 is
                    ' AddButNoResult.
                    CorrectedCenterDistanceResultCol_1 = rowDecision.AddButNoResult 'CorrectedCenterDistanceA designed to add and show the color of the cell
                    CorrectedCenterDistanceResultCol_2 = rowDecision.Add
                    CorrectedCenterDistanceResultCol_3 = rowDecision.Add
                    CenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_3 = rowDecision.DoNotAdd

                    ' As with two sprockets, the centre-distance criterion shows chain links as a
                    ' result row.
                    NumOfChainLinksResultRow = rowDecision.Add

                End If

                ' With ratios as input, only the sprocket 1 teeth input is Add, and both
                ' TransmissionRatioInputCol_1 and _2 are Add. The teeth results for sprockets 2
                ' and 3 are Add, while column 1 of that row is AddButNoResult.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnTransmissionRatio Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.DoNotAdd
                    AdjustCenterDistanceRow = rowDecision.Add
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.AddButNoResult 'NumOfTeethSprocket2 is calculated automatically.
                    NumberOfTeethInputCol_3 = rowDecision.AddButNoResult 'NumOfTeethSprocket3 is calculated automatically.
                    TransmissionRatioInputCol_1 = rowDecision.Add
                    TransmissionRatioInputCol_2 = rowDecision.Add
                    CenterDistanceInputCol_1_2 = rowDecision.Add
                    CenterDistanceInputCol_1_3 = rowDecision.Add
                    CenterDistanceInputCol_2_3 = rowDecision.Add
                    SprocketTeethResultCol_1 = rowDecision.AddButNoResult
                    SprocketTeethResultCol_2 = rowDecision.Add
                    SprocketTeethResultCol_3 = rowDecision.Add
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.Add
                    TransmissionRatioResultCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_1 = rowDecision.AddButNoResult 'CorrectedCenterDistanceA designed to add and show the color of the cell
                    CorrectedCenterDistanceResultCol_2 = rowDecision.Add
                    CorrectedCenterDistanceResultCol_3 = rowDecision.Add
                    CenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_3 = rowDecision.DoNotAdd

                    NumOfChainLinksResultRow = rowDecision.Add

                End If

            End If

            '**** Based on Design Criteria chain links.
            If Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnChainLinks Then


                ' With three sprockets and chain links, the link count is an input. Centre
                ' distances 1_2 and 1_3 are entered, while 2_3 is AddButNoResult. In the centre
                ' distance result row only column 3 is Add; columns 1 and 2 are AddButNoResult.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnSprocketPCD Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.Add
                    AdjustCenterDistanceRow = rowDecision.DoNotAdd
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.Add
                    NumberOfTeethInputCol_3 = rowDecision.Add
                    TransmissionRatioInputCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioInputCol_2 = rowDecision.DoNotAdd
                    CenterDistanceInputCol_1_2 = rowDecision.Add
                    CenterDistanceInputCol_1_3 = rowDecision.Add
                    ' Same value as the matching column in the transmission-ratio branch below.
                    ' These two three-sprocket chain-links branches share their centre-distance
                    ' flags and differ only in the teeth and ratio rows.
                    CenterDistanceInputCol_2_3 = rowDecision.AddButNoResult
                    SprocketTeethResultCol_1 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_2 = rowDecision.DoNotAdd
                    SprocketTeethResultCol_3 = rowDecision.DoNotAdd
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.Add
                    TransmissionRatioResultCol_1 = rowDecision.Add
                    TransmissionRatioResultCol_2 = rowDecision.Add
                    CorrectedCenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd
                    CenterDistanceResultCol_1 = rowDecision.AddButNoResult
                    CenterDistanceResultCol_2 = rowDecision.AddButNoResult
                    CenterDistanceResultCol_3 = rowDecision.Add


                    NumOfChainLinksResultRow = rowDecision.DoNotAdd

                End If

                ' Example: three sprockets, chain links, transmission ratio and CalculateTorque.
                ' This gives NumOfLinksInputRow Add, teeth inputs Add, AddButNoResult and
                ' AddButNoResult, and CenterDistanceResultCol_3 Add. After the load section, power
                ' and speed are Add and torque is DoNotAdd.
                If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnTransmissionRatio Then

                    'Setting Add's value.
                    NumOfLinksInputRow = rowDecision.Add
                    AdjustCenterDistanceRow = rowDecision.DoNotAdd
                    NumberOfTeethInputCol_1 = rowDecision.Add
                    NumberOfTeethInputCol_2 = rowDecision.AddButNoResult 'NumOfTeethSprocket2 is calculated automatically.
                    NumberOfTeethInputCol_3 = rowDecision.AddButNoResult 'NumOfTeethSprocket3 is calculated automatically.
                    TransmissionRatioInputCol_1 = rowDecision.Add
                    TransmissionRatioInputCol_2 = rowDecision.Add
                    CenterDistanceInputCol_1_2 = rowDecision.Add
                    CenterDistanceInputCol_1_3 = rowDecision.Add
                    CenterDistanceInputCol_2_3 = rowDecision.AddButNoResult
                    SprocketTeethResultCol_1 = rowDecision.AddButNoResult
                    SprocketTeethResultCol_2 = rowDecision.Add
                    SprocketTeethResultCol_3 = rowDecision.Add
                    SprocketPCDResultCol_1 = rowDecision.Add
                    SprocketPCDResultCol_2 = rowDecision.Add
                    SprocketPCDResultCol_3 = rowDecision.Add
                    TransmissionRatioResultCol_1 = rowDecision.DoNotAdd
                    TransmissionRatioResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_1 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_2 = rowDecision.DoNotAdd
                    CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd
                    ' This follows the same centre distance result pattern as the PCD branch
                    ' above: only column 3 is Add.
                    CenterDistanceResultCol_1 = rowDecision.AddButNoResult
                    CenterDistanceResultCol_2 = rowDecision.AddButNoResult
                    CenterDistanceResultCol_3 = rowDecision.Add

                    NumOfChainLinksResultRow = rowDecision.DoNotAdd

                End If

            End If

        End If

        '-----------
        'Common part
        '-----------
        'Load calculation.
        If Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculatePower Then

            'Reset values.
            PowerInputRow = rowDecision.DoNotAdd 'Computed value
            ' The load section runs after the geometry branches and independently of them, so it
            ' applies to any sprocket count, including one that matched no geometry branch. The
            ' quantity being calculated has its input row left out and the other two are added;
            ' CalculatePower, for example, keeps torque and speed as inputs.
            TorqueInputRow = rowDecision.Add
            SpeedInputRow = rowDecision.Add

        End If

        ' With CalculateSpeed, power and torque are entered and the speed input row is omitted.
        If Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculateSpeed Then

            'Reset values.
            PowerInputRow = rowDecision.Add
            TorqueInputRow = rowDecision.Add
            SpeedInputRow = rowDecision.DoNotAdd 'Computed value

        End If

        ' With CalculateTorque, power and speed are entered and the torque input row is omitted.
        If Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculateTorque Then

            'Reset values.
            PowerInputRow = rowDecision.Add
            TorqueInputRow = rowDecision.DoNotAdd 'Computed value
            SpeedInputRow = rowDecision.Add

        End If

    End Sub
#End Region

End Class
End Namespace
