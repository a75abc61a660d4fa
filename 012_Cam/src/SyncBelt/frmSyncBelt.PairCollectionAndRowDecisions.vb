' Handles two jobs of the belt-design form. The first takes an edited cell from the second
' pulley-dimensions grid, turns its text into a transmission ratio or a length, stores it on the
' shared SyncBelt model and writes the normalized value back into the same cell. The second reads
' the guide's design criteria, design method, pulley count and load-calculation choice and sets
' the form's Add/DoNotAdd row flags. Both methods work on form-level state
' (ArrayTransmissionRatio, the row flags) and on SyncBelt fields. The flags match the current
' guide settings only after LetAddRowValues has run again following a change to those settings.
Imports SolidEdge.Framework.Interop
Imports SolidEdgeConstants
Imports PriteRa
Imports SEERModel
Imports SyncBelt
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.ComponentModel
Imports SEERCommon
Imports System.CodeDom
Imports SELISTCTRLXLib
Imports AxSELISTCTRLXLib

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    '    Added the below code for selectionchange event on 4dec2006
    '*******************************************************************************
    '* DESCRIPTION : This procedure will keep track not only that an item is 
    '*             : selected but also which column within the data grid was clicked.
    '*******************************************************************************

    'CR-403266-Yearly ISO Update
    Private Sub CollectSELPulleyDimension2(ByVal hItem As Object, ByVal hColumn As Object)
        ' Any failing statement is skipped and execution goes on with the next one. A text that
        ' cannot be converted therefore leaves the SyncBelt field at its previous value, because
        ' the assignment never completes. A missing Solid Edge session likewise leaves ActiveDoc
        ' as Nothing without any message.
        On Error Resume Next
        ' Both are left untyped because GetItem fills them by reference. The ratio group indexes
        ' ValueArray by ColArray, while the length group converts the whole of ValueArray to a
        ' string.
        Dim ValueArray, ColArray
        ' Added  on 4th feb 2008
        Dim retval As Integer
        ' retind is the list position later passed to SetItem as the selected entry. retval
        ' becomes 1 only when the entered ratio already exists in ArrayTransmissionRatio. Both
        ' start at 0 on every call.
        Dim retind As Integer
        Dim GrdRows As Integer
        Dim i As Integer
        Dim SEObj As SolidEdge.Framework.Interop.Application
        Dim ActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Dim GroupValue As Object
        Dim strDiaValue As Object
        Dim lParam As Object

        ' GetObject with an empty path attaches to the running Solid Edge instance. Its active
        ' document's units of measure are needed below to parse and format center distances.
        SEObj = GetObject(, "SolidEdge.Application")
        ActiveDoc = SEObj.ActiveDocument

        ' Single-row selection is forced before reading the item, so that hItem names one row.
        SELPulleyDimensions2.SingleRowSelection = True

        '-------- Get the item that is selected ----------------
        SELPulleyDimensions2.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, _
                                     lParam, Nothing, ValueArray, Nothing, GroupValue, Nothing, Nothing, _
                                     Nothing, Nothing, Nothing, _
                                     ColArray)
        '-------------------------------------------------------
        Select Case Convert.ToInt32(Convert.ToString(GroupValue))
            ' Group 1 holds transmission ratios: column 1 feeds TransmissionRatio_1_2 and column 2
            ' feeds TransmissionRatio_1_3. The entered text goes through
            ' regionalObj.Get_ValidLocalValue, with the current ratio passed as its first
            ' argument, before conversion to Double.
            Case 1
                If CInt(hColumn) = 1 Then
                    SyncBelt.TransmissionRatio_1_2 = Convert.ToDouble(regionalObj.Get_ValidLocalValue(Convert.ToString(SyncBelt.TransmissionRatio_1_2), CStr(ValueArray(ColArray)), ""))

                    ' The search uses exact Double equality. For example, if the array holds 1.5,
                    ' 2 and 3 and the user enters 2, retind becomes 1 and retval becomes 1, so the
                    ' existing entry is selected and nothing is added. A value differing only in a
                    ' late digit counts as new.
                    For i = 0 To UBound(ArrayTransmissionRatio)
                        If ArrayTransmissionRatio(i) = SyncBelt.TransmissionRatio_1_2 Then
                            retind = i
                            retval = 1
                            Exit For
                        End If
                    Next i
                ElseIf CInt(hColumn) = 2 Then
                    SyncBelt.TransmissionRatio_1_3 = Convert.ToDouble(regionalObj.Get_ValidLocalValue(Convert.ToString(SyncBelt.TransmissionRatio_1_3), Convert.ToString(ValueArray(ColArray)), ""))

                    ' Same search as for column 1, but against the ratio 1-3 just stored.
                    For i = 0 To UBound(ArrayTransmissionRatio)
                        If ArrayTransmissionRatio(i) = SyncBelt.TransmissionRatio_1_3 Then
                            retind = i
                            retval = 1
                            Exit For
                        End If
                    Next i
                End If

                ' 6149 is passed unchanged as SetItem's third argument for ratio cells, whereas
                ' the center-distance cells below pass 5.
                GrdRows = 6149

                If retval = 0 Then
                    ReDim Preserve ArrayTransmissionRatio(ColArray)
                    ArrayTransmissionRatio(ColArray) = Convert.ToDouble(ValueArray(ColArray))
                    retind = ColArray
                End If

                ' The whole ratio array is handed to the cell as its list, with retind as the
                ' selected position. Column 1 is rewritten for any pulley count.
                If hColumn = 1 Then SELPulleyDimensions2.SetItem(hItem, 1, GrdRows, 0, 0, ArrayTransmissionRatio, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 3, retind, GroupValue)

                ' Columns 2 and 3 are rewritten only with three pulleys. With two pulleys, an edit
                ' in column 2 still updates TransmissionRatio_1_3, but the cell is not refreshed.
                If SyncBelt.NumberOfPullys = 3 Then
                    If hColumn = 2 Then SELPulleyDimensions2.SetItem(hItem, 2, GrdRows, 0, 0, ArrayTransmissionRatio, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 3, retind, GroupValue)
                    If hColumn = 3 Then SELPulleyDimensions2.SetItem(hItem, 3, GrdRows, 0, 0, ArrayTransmissionRatio, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 3, retind, GroupValue)
                End If
            ' Group 2 holds center distances, with columns 1, 2 and 3 mapped to the pairs 1-2, 1-3
            ' and 2-3. ParseUnit reads the text in the document's length units, so SyncBelt stores
            ' the parsed number. FormatUnit then rebuilds the cell text at UOM.LengthPrecision, so
            ' the user sees the entry rounded and re-formatted.
            Case 2
                If hColumn = 1 Then
                    SyncBelt.CenterDistance_1_2 = Convert.ToDouble(ActiveDoc.UnitsOfMeasure.ParseUnit(UnitTypeConst.igUnitLength, Convert.ToString(ValueArray)))
                    strDiaValue = ActiveDoc.UnitsOfMeasure.FormatUnit(UnitTypeConst.igUnitLength, SyncBelt.CenterDistance_1_2, SyncBelt.UOM.LengthPrecision)
                    SELPulleyDimensions2.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(strDiaValue), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, GroupValue)
                End If

                ' Separate If blocks rather than ElseIf, but hColumn matches at most one of them,
                ' so only one center distance changes per call.
                If hColumn = 2 Then
                    SyncBelt.CenterDistance_1_3 = Convert.ToDouble(ActiveDoc.UnitsOfMeasure.ParseUnit(UnitTypeConst.igUnitLength, Convert.ToString(ValueArray)))
                    strDiaValue = ActiveDoc.UnitsOfMeasure.FormatUnit(UnitTypeConst.igUnitLength, SyncBelt.CenterDistance_1_3, SyncBelt.UOM.LengthPrecision)
                    SELPulleyDimensions2.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(strDiaValue), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, GroupValue)
                End If

                If hColumn = 3 Then
                    SyncBelt.CenterDistance_2_3 = Convert.ToDouble(ActiveDoc.UnitsOfMeasure.ParseUnit(UnitTypeConst.igUnitLength, Convert.ToString(ValueArray)))
                    strDiaValue = ActiveDoc.UnitsOfMeasure.FormatUnit(UnitTypeConst.igUnitLength, SyncBelt.CenterDistance_2_3, SyncBelt.UOM.LengthPrecision)
                    SELPulleyDimensions2.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(strDiaValue), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, GroupValue)
                End If
            ' Group 3, and any group number not listed, changes neither SyncBelt nor the grid.
            Case 3

        End Select

        ' Locals, including the COM references to the application and document, are cleared so
        ' that the method holds nothing after returning. This runs even after a swallowed error.
        ValueArray = Nothing
        ColArray = Nothing
        lParam = Nothing
        GroupValue = Nothing
        strDiaValue = Nothing
        SEObj = Nothing
        ActiveDoc = Nothing
    End Sub

    ''' <summary>
    ''' Sets each row flag according to the guide. The four blocks test distinct criteria/method
    ''' pairs, so at most one of them runs, and then the load block. A flag not assigned on the
    ''' taken path keeps its earlier value. For example, a pulley count other than 2 or 3 leaves
    ''' every per-pulley flag unchanged, and only the belt result flags (and, in the pitch-length
    ''' blocks, AdjustCenterDistanceFlag) are set.
    ''' </summary>
    Private Sub LetAddRowValues()

        '------------------------------For DBC and DBPS1------------------------------

        If SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnCenterDistance And SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnPulleyTeeth Then
            ' Center distance with pulley teeth, two pulleys: both teeth counts and one center
            ' distance are entered. Ratio, belt length and belt designation inputs are hidden, and
            ' the 1-2 corrected distance and both belt pitch length results are shown.
            If SyncBelt.NumberOfPullys = 2 Then
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd
                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                BeltDesignationFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add
            ElseIf SyncBelt.NumberOfPullys = 3 Then
                ' With three pulleys, all teeth counts and all three center distances are shown,
                ' as well as the adjust-center-distance input.
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.Add

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.Add
                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                BeltDesignationFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.Add

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add

                ' Only one corrected center distance result is shown for three pulleys. An
                ' AdjustCenterDistance of 0 picks 1-3, and any other value picks 2-3. The 1-2
                ' result is never shown in this case.
                If SyncBelt.AdjustCenterDistance = 0 Then

                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                Else
                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add
                End If
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add
            End If

            ' Set after the inner If, so it applies to both pulley counts. The belt teeth and
            ' standard length designation results are shown under the center-distance criteria.
            NoOfTeethOnBeltResultFlag = AddAsPerGuide.Add
            StandardBeltLengthDesignationResultFlag = AddAsPerGuide.Add
        End If

        '------------------------------For DBC and DBTR--------------

        If SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnCenterDistance And SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnTransmissionRatio Then
            ' Center distance with transmission ratio: only pulley 1 teeth are entered. The other
            ' teeth rows are replaced by ratio rows, 1-2 for two pulleys, and 1-2 plus 1-3 for
            ' three.
            If SyncBelt.NumberOfPullys = 2 Then
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.DoNotAdd
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd
                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                BeltDesignationFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add
                AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add
            ElseIf SyncBelt.NumberOfPullys = 3 Then
                ' Same three-pulley layout as the teeth method, except that teeth 2 and 3 give way
                ' to both ratio inputs.
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.DoNotAdd
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.Add

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.Add
                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                BeltDesignationFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.Add

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add

                ' Same corrected-distance choice as in the teeth method: 0 shows 1-3, anything
                ' else shows 2-3.
                If SyncBelt.AdjustCenterDistance = 0 Then
                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                Else
                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add
                End If
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add
            End If

            ' As in the first block, both belt result rows are shown for either pulley count.
            NoOfTeethOnBeltResultFlag = AddAsPerGuide.Add
            StandardBeltLengthDesignationResultFlag = AddAsPerGuide.Add
        End If

        '----------------------DBBPL and DBPS----------------

        If SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnBeltPitchLength And SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnPulleyTeeth Then
            ' Under the belt pitch length criteria, the adjust-center-distance input is hidden for
            ' both pulley counts. It is set before the inner If so that it is assigned even when
            ' the pulley count matches neither branch.
            AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd
            If SyncBelt.NumberOfPullys = 2 Then
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                ' Belt pitch length and designation become inputs here, so the corrected distance
                ' and belt pitch length result rows are all hidden.
                BeltPitchLengthFlag = AddAsPerGuide.Add
                BeltDesignationFlag = AddAsPerGuide.Add

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd

            ElseIf SyncBelt.NumberOfPullys = 3 Then
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.Add

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd
                ' With three pulleys, center distances 1-2 and 1-3 are inputs, but 2-3 is not.
                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.Add
                BeltDesignationFlag = AddAsPerGuide.Add

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd

            End If
            ' Opposite of the center-distance blocks: belt teeth and designation results are
            ' hidden whenever the criteria is belt pitch length.
            NoOfTeethOnBeltResultFlag = AddAsPerGuide.DoNotAdd
            StandardBeltLengthDesignationResultFlag = AddAsPerGuide.DoNotAdd
        End If

        '----------------------DBBPL and DBTR--------------------

        If SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnBeltPitchLength And SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnTransmissionRatio Then
            ' Pitch length with ratio: as in the previous block, the adjust input is hidden for
            ' every pulley count.
            AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd
            If SyncBelt.NumberOfPullys = 2 Then
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.DoNotAdd
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.Add
                BeltDesignationFlag = AddAsPerGuide.Add

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd
            ElseIf SyncBelt.NumberOfPullys = 3 Then
                ' Only pulley 1 teeth are entered, and both ratios are used. Center distances 1-2
                ' and 1-3 are inputs and 2-3 is not, matching the teeth method.
                NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add
                NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.DoNotAdd
                NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.Add
                BeltDesignationFlag = AddAsPerGuide.Add

                PitchCircleDiameterResultFlag = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd
                CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd
            End If

            ' Same hidden belt results as the other pitch-length block.
            NoOfTeethOnBeltResultFlag = AddAsPerGuide.DoNotAdd
            StandardBeltLengthDesignationResultFlag = AddAsPerGuide.DoNotAdd
        End If

        ' The quantity being calculated is hidden and the other two are shown: 0 hides Power,
        ' CalculateTorque hides Torque and CalculateSpeed hides Speed. Any other value leaves all
        ' three flags as they were.
        If SyncBelt.Guide.LoadCalculation = 0 Then
            PowerFlag = AddAsPerGuide.DoNotAdd
            TorqueFlag = AddAsPerGuide.Add
            SpeedFlag = AddAsPerGuide.Add

        ElseIf SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateTorque Then
            PowerFlag = AddAsPerGuide.Add
            TorqueFlag = AddAsPerGuide.DoNotAdd
            SpeedFlag = AddAsPerGuide.Add

        ElseIf SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateSpeed Then
            PowerFlag = AddAsPerGuide.Add
            TorqueFlag = AddAsPerGuide.Add
            SpeedFlag = AddAsPerGuide.DoNotAdd

        End If
    End Sub

End Class
End Namespace
