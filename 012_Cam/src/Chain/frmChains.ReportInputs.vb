' Builds the input part of the chain-design report by turning the values held in Chains and the
' form's row-decision flags into labelled rows. InitializeReportFor_Inputs attaches to the running
' Solid Edge application and uses the active document's UnitsOfMeasure to format quantities. It
' fills three subsections in a fixed order, headed by the texts of groupDesignParameters1,
' groupDesignParameters2 and groupDesignParameters3. Both arrays are passed ByRef and grown in
' place, so the caller keeps the rows and continues from the returned last index. Which optional
' rows appear depends on the row-decision flags and on the sprocket count.
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Constants
Imports SEERCommon.SEERReportClass

Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the input rows from lRowsStartIndex onward and opens three subsections. The caller's
    ''' lRows must already have a slot at lRowsStartIndex. Every write below is followed by a
    ''' one-element ReDim Preserve, so one empty slot always stays past rowcount. Any exception is
    ''' caught here and shown to the user; lRowsLastIndex is then left as the caller passed it.
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        ' Lookup table for the sprocket-count row, indexed by NumOfSprocketsInput - 2, so a count
        ' of 2 shows "2" and a count of 3 shows "3".
        Dim NumOfSprocketsID2 = New Object() {"2", "3"}
        ' Used for the maximum-strands row with index NumOfChainStrandInput - 1, so strand counts
        ' 1 to 3 map to "1" to "3".
        Dim NumOfLinksID3 = New Object() {"1", "2", "3"}
        Dim NumOfChainStrandID4 = New Object() {"1", "2"}

        'Start of the variables
        Dim swApp As SolidEdge.Framework.Interop.Application
        ' Needed only to reach UnitsOfMeasure.FormatUnit; the Finally block clears it on both the
        ' normal and the error path.
        Dim swDoc As SolidEdgeDocument
        'Misc
        Dim rowcount As Integer
        ' Index of the subsection being filled; every row copies that subsection's SubSectionType
        ' so the report can group rows under their heading.
        Dim subsectionCount As Integer
        ' Reused scratch index into whichever lookup array the current row needs.
        Dim index As Integer

        ' Any failure inside, including a lookup index out of range, ends in the Catch, so rows
        ' already appended stay in the caller's arrays.
        Try

            ' GetObject with the path omitted returns the Solid Edge instance that is already
            ' running; if none is running it raises an error, which the Catch turns into the
            ' generic message.
            swApp = GetObject(, "SolidEdge.Application")
            ' The active document's unit settings decide how power, speed, torque and distances
            ' are written in the report.
            swDoc = swApp.ActiveDocument

            'Show the first subsection heading and key the necessary data ------------------------------------------------------------------------------------------
            rowcount = lRowsStartIndex - 1
            ' Writes into the caller's last subsection slot and then appends a fresh empty one,
            ' the same trailing-slot rule used for rows. Example: a caller array with UBound 2
            ' gets headings at 2, 3 and 4 and ends with UBound 5.
            subsectionCount = UBound(lSubSection)
            lSubSection(subsectionCount).SubSectionHeading = groupDesignParameters1.Text
            lSubSection(subsectionCount).SubSectionType = SubSection.ss1
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Chain Type
            If StdChoosen = 2 Or StdChoosen = 4 Then
                ' The chain-type row is added only for standards 2 and 4; ChainType is used
                ' directly as the index into ArrayChianType.
                index = Chains.ChainType
                rowcount += 1
                ' rowcount starts at lRowsStartIndex - 1, so this first increment places the first
                ' row exactly at lRowsStartIndex. Example: start index 5 gives rowcount 4, then 5.
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = SEListControl1_row13
                lRows(rowcount).RowValue = ArrayChianType(index)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Chain selection row
            index = CInt(Chains.ChainSelectionInput)
            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = SEListControl1_row1
            lRows(rowcount).RowValue = ArrayChainSelectionInput(index)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Power row
            If PowerInputRow = rowDecision.Add Then
                rowcount += 1
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = SEListControl1_row2
                ' FormatUnit returns the value expressed in the document's units, with the numeric
                ' unit type passed as the first argument; Convert.ToString stores the result as
                ' text.
                lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(48, Chains.PowerInput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Effeciency row
            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = SEListControl1_row12
            ' The empty format argument leaves the number format to regionalObj.
            lRows(rowcount).RowValue = regionalObj.FormatNumber(Chains.EfficiencyInput, "")
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Number of Sprocket row
            index = CInt(Chains.NumOfSprocketsInput - 2)
            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = SEListControl1_row3
            lRows(rowcount).RowValue = NumOfSprocketsID2(index)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Adjust Center Distance row
            If AdjustCenterDistanceRow = rowDecision.Add Then
                ' Both list texts are copied into ArrayAdjustCenterDistance on every call before
                ' indexing, so a True AdjustCenterDistance_1_3 shows the row10 text and False
                ' shows the row11 text.
                ArrayAdjustCenterDistance(0) = SEListControl1_row10
                ArrayAdjustCenterDistance(1) = SEListControl1_row11
                If Chains.AdjustCenterDistance_1_3 Then index = 0 Else index = 1
                rowcount += 1
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = SEListControl1_row9
                lRows(rowcount).RowValue = ArrayAdjustCenterDistance(index)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Maximum number of Strands
            index = CInt(Chains.NumOfChainStrandInput - 1)
            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = SEListControl1_row4
            lRows(rowcount).RowValue = NumOfLinksID3(index)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Speed row
            If SpeedInputRow = rowDecision.Add Then
                rowcount += 1
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = SEListControl1_row5
                lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(12, Chains.SpeedInput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Torque row
            If TorqueInputRow = rowDecision.Add Then
                rowcount += 1
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = SEListControl1_row6
                lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(59, Chains.TorqueInput))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Number of Links row
            If NumOfLinksInputRow = rowDecision.Add Then
                rowcount += 1
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = SEListControl1_row7
                ' The link count is converted to Double so it goes through the same regional
                ' number formatting as the efficiency value.
                lRows(rowcount).RowValue = regionalObj.FormatNumber(CDbl(Chains.NumOfLinksInput), "")
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Service Factor row
            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = SEListControl1_row8
            ' The service factor is stored as held, with no unit or regional formatting.
            lRows(rowcount).RowValue = Chains.ServiceFactorInput
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Show the second subsection heading and key the necessary data ------------------------------------------------------------------------------------------
            subsectionCount = UBound(lSubSection)
            lSubSection(subsectionCount).SubSectionHeading = groupDesignParameters2.Text
            lSubSection(subsectionCount).SubSectionType = SubSection.ss2
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            ' Column header rows set only RowText, prefixed with a line break to separate the
            ' sprocket blocks; RowValue is not set.
            lRows(rowcount).RowText = vbNewLine & SEListControl2_header2
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' For the first sprocket only Add writes a teeth row; the other three decisions add
            ' nothing.
            Select Case NumberOfTeethInputCol_1 'Col 1
                Case rowDecision.Add
                    rowcount += 1
                    lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                    lRows(rowcount).RowText = SEListControl2_row1
                    lRows(rowcount).RowValue = Chains(0).NumberOfTeethInput
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Case rowDecision.DoNotAdd
                Case rowDecision.AddButDisabled
                Case rowDecision.AddButNoResult
            End Select

            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = SEListControl2_row2
            ' The mounting-hole diameter row is written for each sprocket shown, whatever the
            ' teeth decision, using the length precision from Chains.UOM.
            lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains(0).MountingHoleDiaInput, Chains.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = vbNewLine & SEListControl2_header3
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' For the second and third sprockets Add and AddButDisabled both write the same teeth
            ' row; AddButNoResult adds none.
            Select Case NumberOfTeethInputCol_2 'Col 2
                Case rowDecision.Add
                    rowcount += 1
                    lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                    lRows(rowcount).RowText = SEListControl2_row1
                    lRows(rowcount).RowValue = Chains(1).NumberOfTeethInput
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Case rowDecision.AddButDisabled
                    rowcount += 1
                    lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                    lRows(rowcount).RowText = SEListControl2_row1
                    lRows(rowcount).RowValue = Chains(1).NumberOfTeethInput
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Case rowDecision.AddButNoResult
            End Select

            rowcount += 1
            lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
            lRows(rowcount).RowText = SEListControl2_row2
            lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains(1).MountingHoleDiaInput, Chains.UOM.LengthPrecision))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The third sprocket's header, teeth and diameter rows appear only when at least three
            ' sprockets are set.
            If Chains.NumOfSprocketsInput >= 3 Then
                rowcount += 1
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = vbNewLine & SEListControl2_header4
                ReDim Preserve lRows(UBound(lRows) + 1)

                Select Case NumberOfTeethInputCol_3 'Col 3
                    Case rowDecision.Add
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl2_row1
                        lRows(rowcount).RowValue = Chains(2).NumberOfTeethInput
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    Case rowDecision.AddButDisabled
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl2_row1
                        lRows(rowcount).RowValue = Chains(2).NumberOfTeethInput
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    Case rowDecision.AddButNoResult
                End Select

                rowcount += 1
                lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                lRows(rowcount).RowText = SEListControl2_row2
                lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains(2).MountingHoleDiaInput, Chains.UOM.LengthPrecision))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            'Show the third subsection heading and key the necessary data ------------------------------------------------------------------------------------------
            subsectionCount = UBound(lSubSection)
            lSubSection(subsectionCount).SubSectionHeading = groupDesignParameters3.Text
            lSubSection(subsectionCount).SubSectionType = SubSection.ss3
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Transmission Radio 1-2
            Select Case TransmissionRatioInputCol_1 'Col 1-2
                Case rowDecision.Add
                    rowcount += 1
                    lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                    ' Row labels join the quantity text with the column header text by a single
                    ' space, naming the sprocket pair.
                    lRows(rowcount).RowText = SEListControl3_row1 & " " & SEListControl3_header2
                    lRows(rowcount).RowValue = Chains.TransmissionRatioInput_1_2
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Case rowDecision.DoNotAdd
                Case rowDecision.AddButDisabled
                Case rowDecision.AddButNoResult
            End Select

            ' Ratio 1-3 applies only with three sprockets.
            If Chains.NumOfSprocketsInput >= 3 Then
                Select Case TransmissionRatioInputCol_2 'Col 1-3
                    Case rowDecision.AddButNoResult
                        ' The label sits directly after this block, so the jump has the same
                        ' result as adding no row.
                        GoTo NotIncludingAdjustingCenterDistance
                    Case rowDecision.Add
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl3_row1 & " " & SEListControl3_header3
                        lRows(rowcount).RowValue = Chains.TransmissionRatioInput_1_3
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    Case rowDecision.AddButDisabled
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl3_row1 & " " & SEListControl3_header3
                        lRows(rowcount).RowValue = Chains.TransmissionRatioInput_1_3
                        ReDim Preserve lRows(UBound(lRows) + 1)
                End Select
            End If

' Reached both by falling through and by the jump above; the center-distance rows follow in either
' case.
NotIncludingAdjustingCenterDistance:

            'Center Distance 1-2
            Select Case CenterDistanceInputCol_1_2 'Col 1-2
                Case rowDecision.Add
                    rowcount += 1
                    lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                    lRows(rowcount).RowText = SEListControl3_row2 & " " & SEListControl3_header2
                    lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains.CenterDistanceInput_1_2, Chains.UOM.LengthPrecision))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Case rowDecision.DoNotAdd
                Case rowDecision.AddButDisabled
                Case rowDecision.AddButNoResult
            End Select

            ' The 1-3 and 2-3 center distances apply only with three sprockets; for each, Add and
            ' AddButDisabled write the same row.
            If Chains.NumOfSprocketsInput >= 3 Then
                Select Case CenterDistanceInputCol_1_3 'Col 1-3
                    Case rowDecision.Add
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl3_row2 & " " & SEListControl3_header3
                        lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains.CenterDistanceInput_1_3, Chains.UOM.LengthPrecision))
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    Case rowDecision.AddButDisabled
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl3_row2 & " " & SEListControl3_header3
                        lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains.CenterDistanceInput_1_3, Chains.UOM.LengthPrecision))
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    Case rowDecision.AddButNoResult
                End Select

                Select Case CenterDistanceInputCol_2_3 'Col 2-3
                    Case rowDecision.AddButNoResult
                        ' The target label follows the End If directly, so this jump only skips
                        ' the 2-3 row, as the other non-adding cases would.
                        GoTo EndImportantData
                    Case rowDecision.Add
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl3_row2 & " " & SEListControl3_header4
                        lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains.CenterDistanceInput_2_3, Chains.UOM.LengthPrecision))
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    Case rowDecision.AddButDisabled
                        rowcount += 1
                        lRows(rowcount).SubSectionType = lSubSection(subsectionCount).SubSectionType
                        lRows(rowcount).RowText = SEListControl3_row2 & " " & SEListControl3_header4
                        lRows(rowcount).RowValue = Convert.ToString(swDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, Chains.CenterDistanceInput_2_3, Chains.UOM.LengthPrecision))
                        ReDim Preserve lRows(UBound(lRows) + 1)
                End Select
            End If

EndImportantData:
            ' Returns the index of the last row written, not of the trailing empty slot. Example:
            ' start index 5 with 20 rows gives 24, while lRows then has UBound 25.
            lRowsLastIndex = rowcount
            ' Leaving here still runs the Finally block.
            Exit Sub

        Catch ex As Exception
            ' The message replaces the exception details; lRowsLastIndex stays unchanged while
            ' lRows and lSubSection may already hold appended rows and slots.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            ' Runs on success and on error alike, dropping the document reference.
            swDoc = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The body is empty, so a call adds no rows or subsections and leaves lRowsLastIndex as
    ''' passed.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

    End Sub

End Class
End Namespace
