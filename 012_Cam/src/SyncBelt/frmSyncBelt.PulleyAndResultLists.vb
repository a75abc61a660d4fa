
Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    ''' <summary>Metres (the calculation's unit) to millimetres (the template's variables).</summary>
    Private Const MeterToMilli As Double = 1000

    ''' <summary>
    ''' A row's state as the report reads it: Unlocked is an input row (AddAsPerGuide.Add), Locked
    ''' a row that the calculation fills.
    ''' </summary>
    Friend Enum VariableStatus
        ''' <summary>
        ''' Each member takes its value from AddAsPerGuide, so a row flag such as TorqueFlag becomes
        ''' a status with a plain cast and no lookup.
        ''' </summary>
        Unlocked = AddAsPerGuide.Add
        Locked = AddAsPerGuide.DoNotAdd
    End Enum

    ''' <summary>The belt standards of StdChoosen: 1 to 3 rate a belt by load, 4 by power.</summary>
    Friend Enum enmStandard
        ''' <summary>
        ''' Numbering starts at 1, so a zero value matches no member of this enum.
        ''' </summary>
        GATES_2012 = 1
        PLUS_RB = 2
        PLUS_SHORE = 3
        CARLISLE = 4
    End Enum

    ''' <summary>The unit kind of the centre-distance cells.</summary>
    Friend Enum UnitTypeConst
        ''' <summary>
        ''' Inside the form, the name UnitTypeConst resolves to this nested enum ahead of any
        ''' imported type of that name. Its value 1 is the same literal 1 passed as the length unit
        ''' type to FormatUnit in the result lists below.
        ''' </summary>
        igUnitLength = 1
    End Enum

    ''' <summary>The column headers of the pulley-pair lists: 1-2, 1-3 (and 2-3).</summary>
    Private Function PairCaption(ByVal First As Integer, ByVal Second As Integer, ByVal Joint As String) As String
        ' The & operator turns the two integers into text. For example, First 1, Second 3 and
        ' Joint "x" give "1 x 3".
        Return First & " " & Joint & " " & Second
    End Function

    ''' <summary>
    ''' The input list of the pulley pairs: the transmission ratios 1-2 and 1-3 (a drop-down of
    ''' ArrayTransmissionRatio, group value 1) and the centre distances 1-2, 1-3 and 2-3 (group value
    ''' 2), each row only when one of its values is an input; cells whose value is a result are
    ''' greyed. CollectSELPulleyDimension2 reads the cells back.
    ''' </summary>
    Private Sub BuildPulleyDimensions2()
        Dim Item As Object
        Dim ColumnItem As Object
        Dim i, Index As Integer
        Dim _Application As SolidEdge.Framework.Interop.Application
        Dim oSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim Pairs As Integer
        Try
            ' With no running Solid Edge instance, GetObject throws and control goes to the Catch.
            ' The Finally block still runs afterwards.
            _Application = GetObject(, "SolidEdge.Application")
            oSEDoc = _Application.ActiveDocument
            ' Only a count of exactly 3 gives three pair columns (1-2, 1-3, 2-3). Two pulleys, or
            ' any other count, give the single 1-2 column.
            Pairs = IIf(SyncBelt.NumberOfPullys = 3, 3, 1)
            With SELPulleyDimensions2
                ' Columns and rows are rebuilt from nothing on each call, so calling again after
                ' the flags change replaces the whole list.
                .DeleteAllColumns()
                ' Column 0 holds the row labels. The pair columns are 1 to Pairs, which are the
                ' hColumn values CollectSELPulleyDimension2 tests.
                .InsertColumn(0, SELPulleyDimensions2_header1, 8198, SELPulleyDimensions2_Header1_width, 0, 0, 0, 8, ColumnItem)
                .InsertColumn(1, PairCaption(1, 2, SELPulleyDimensions2_header2), 8198, SELPulleyDimensions2_Header2_width, 0, 0, 0, 0, ColumnItem)
                If Pairs = 3 Then
                    .InsertColumn(2, PairCaption(1, 3, SELPulleyDimensions2_header2), 8198, SELPulleyDimensions2_Header3_width, 0, 0, 0, 0, ColumnItem)
                    .InsertColumn(3, PairCaption(2, 3, SELPulleyDimensions2_header2), 8198, SELPulleyDimensions2_Header4_width, 0, 0, 0, 0, ColumnItem)
                End If
                .DeleteAllItems()

                ' There is no 2-3 transmission ratio, so its entry is fixed to DoNotAdd. The 2-3
                ' column of the ratio row therefore always gets the " - " cell.
                Dim RatioFlags() As AddAsPerGuide = {TransmissionRatioFlag_1_2, TransmissionRatioFlag_1_3, AddAsPerGuide.DoNotAdd}
                Dim Ratios() As Double = {SyncBelt.TransmissionRatio_1_2, SyncBelt.TransmissionRatio_1_3, 0}
                ' The ratio row is added only when a visible column holds an input ratio.
                ' RatioFlags(1) counts only with three pairs, because column 2 does not exist
                ' otherwise.
                If RatioFlags(0) = AddAsPerGuide.Add Or (Pairs = 3 And RatioFlags(1) = AddAsPerGuide.Add) Then
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions2_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    For i = 0 To Pairs - 1
                        If RatioFlags(i) = AddAsPerGuide.Add Then
                            ' The stored ratio is looked up by exact Double equality, and Index
                            ' stays -1 when no entry matches.
                            Index = -1
                            For j As Integer = 0 To UBound(ArrayTransmissionRatio)
                                If ArrayTransmissionRatio(j) = Ratios(i) Then Index = j : Exit For
                            Next
                            ' An unmatched ratio is appended one past the current end. For
                            ' example, a list with indices 0 to 3 and no match gives Index 4 and
                            ' five entries. Unlike the growth to ColArray in
                            ' CollectSELPulleyDimension2, this never drops entries.
                            If Index < 0 Then
                                Index = UBound(ArrayTransmissionRatio) + 1
                                ReDim Preserve ArrayTransmissionRatio(Index)
                                ArrayTransmissionRatio(Index) = Ratios(i)
                            End If
                            ' The cell gets the whole ratio list with Index selected. The last
                            ' argument 1 is the group value that CollectSELPulleyDimension2 reads
                            ' to take its ratio branch.
                            .SetItem(Item, CShort(i + 1), 6149, 0, 0, ArrayTransmissionRatio, 0, 0, "", 0, 0, 3, Index, 1)
                        Else
                            ' The " - " placeholder cell still carries group value 1, like the
                            ' input cells of this row.
                            .SetItem(Item, CShort(i + 1), 13, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
                        End If
                    Next
                End If

                Dim DistanceFlags() As AddAsPerGuide = {CenterDistanceFlag_1_2, CenterDistanceFlag_1_3, CenterDistanceFlag_2_3}
                Dim Distances() As Double = {SyncBelt.CenterDistance_1_2, SyncBelt.CenterDistance_1_3, SyncBelt.CenterDistance_2_3}
                ' The distance row appears when the 1-2 distance is an input, or, with three
                ' pairs, when either the 1-3 or the 2-3 distance is one.
                If DistanceFlags(0) = AddAsPerGuide.Add Or (Pairs = 3 And (DistanceFlags(1) = AddAsPerGuide.Add Or DistanceFlags(2) = AddAsPerGuide.Add)) Then
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions2_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    For i = 0 To Pairs - 1
                        If DistanceFlags(i) = AddAsPerGuide.Add Then
                            ' The value is formatted in the active document's length units at
                            ' LengthPrecision, the same formatting CollectSELPulleyDimension2
                            ' writes back after an edit. Group value 2 sends clicks on this row to
                            ' that method's distance branch.
                            .SetItem(Item, CShort(i + 1), 5, 0, 0, CStr(oSEDoc.UnitsOfMeasure.FormatUnit(UnitTypeConst.igUnitLength, Distances(i), SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                        Else
                            .SetItem(Item, CShort(i + 1), 13, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                        End If
                    Next
                End If
            End With
        Catch excep As Exception
            ' A failure shows the generic message only when Solid Edge was not reached or its
            ' DisplayAlerts is True. Otherwise it passes silently.
            If _Application Is Nothing OrElse _Application.DisplayAlerts = True Then
                MsgBox(errGeneric, vbInformation, Me.Text)
            End If
        Finally
            ' Because this runs in Finally, the list is fitted and set to single-row selection
            ' even when building stopped part way.
            SELPulleyDimensions2.BestFitAllColumns()
            SELPulleyDimensions2.SingleRowSelection = True
            SELPulleyDimensions2.SetDirtyCellFontType(1)
            _Application = Nothing
            oSEDoc = Nothing
            Item = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds one result row to a list: the label, then one cell per column; a cell of Nothing shows
    ''' " - ".
    ''' </summary>
    Private Sub AddResultRow(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Text As String, ByVal RowNumber As Integer, ByVal ParamArray Cells() As String)
        ' The label goes into column 0 of a new row, and the cells fill columns 1 onward in array
        ' order.
        Dim Item As Object = List.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, Text, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        ' An array passed as Cells is used as the ParamArray itself, so its length sets how many
        ' columns are filled. For example, an array of three entries fills columns 1 to 3.
        For i As Integer = 0 To UBound(Cells)
            ' Array entries that were declared but never assigned are Nothing, and that is how
            ' result cells are left blank.
            If Cells(i) Is Nothing Then
                ' RowNumber is passed as the last argument of every cell in the row, whether the
                ' cell holds a value or " - ".
                List.SetItem(Item, CShort(i + 1), 9, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, RowNumber)
            Else
                List.SetItem(Item, CShort(i + 1), 5, 0, 0, Cells(i), 0, 0, "", 0, 0, 0, 0, RowNumber)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The per-pulley results, one column per pulley: torque and speed where they are results, the
    ''' number of teeth (" - " for a pulley whose teeth were an input, when another pulley's are a
    ''' result), pitch and outside diameters and the angle of contact. Rows as in the report's
    ''' pulley-parameters section.
    ''' </summary>
    Private Sub BuildSELPulleyParameters1()
        Dim ColumnItem As Object
        Dim oSEApplication As SolidEdge.Framework.Interop.Application
        Dim Doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' n sets both the column count and the array sizes. TeethFlags has three entries, so a
        ' pulley count above 3 throws inside the Try and ends in the Catch.
        Dim n As Integer = SyncBelt.NumberOfPullys
        Dim i As Integer
        Try
            oSEApplication = GetObject(, "SolidEdge.Application")
            Doc = oSEApplication.ActiveDocument
            SELPulleyParameters1.DeleteAllColumns()
            SELPulleyParameters1.InsertColumn(0, SELPullyParameters1_header1, 8198, SELPullyParameters1_Header1_width, 0, 0, 0, 8, ColumnItem)
            For i = 1 To n
                SELPulleyParameters1.InsertColumn(i, SELPullyParameters1_header2 & " " & i, 8198, SELPullyParameters1_Header2_width, 0, 0, 0, 8, ColumnItem)
            Next
            SELPulleyParameters1.DeleteAllItems()

            ' Each array has n entries. Any entry not assigned below stays Nothing and shows as "
            ' - ".
            Dim Torque(n - 1), Speed(n - 1), Teeth(n - 1), Pitch(n - 1), Outside(n - 1), Angle(n - 1) As String
            Dim TeethFlags() As AddAsPerGuide = {NoOfTeethOnPulleyFlag_1, NoOfTeethOnPulleyFlag_2, NoOfTeethOnPulleyFlag_3}
            ' The teeth row is shown when at least one pulley's teeth count is a result. For
            ' example, with the transmission ratio method and two pulleys, the flags are Add and
            ' DoNotAdd, so the row appears with " - " for pulley 1 and the result for pulley 2.
            Dim AnyTeeth As Boolean = False
            For i = 0 To n - 1
                If TeethFlags(i) = AddAsPerGuide.DoNotAdd Then AnyTeeth = True
            Next
            For i = 0 To n - 1
                ' Torque and speed are computed for every pulley, but their rows are added only
                ' when that quantity is a result.
                Torque(i) = CStr(Doc.UnitsOfMeasure.FormatUnit(59, SyncBelt(i).TorqueResult))
                Speed(i) = CStr(Doc.UnitsOfMeasure.FormatUnit(12, SyncBelt(i).SpeedResult))
                ' Teeth are filled only where they are a result. Localised minus signs are turned
                ' into a plain minus for the cell.
                If TeethFlags(i) = AddAsPerGuide.DoNotAdd Then Teeth(i) = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SyncBelt(i).NumberOfTeethResult, "")))
                Pitch(i) = CStr(Doc.UnitsOfMeasure.FormatUnit(1, SyncBelt(i).PitchDiameterResult, SyncBelt.UOM.LengthPrecision))
                Outside(i) = CStr(Doc.UnitsOfMeasure.FormatUnit(1, SyncBelt(i).OutsideDiameterResult, SyncBelt.UOM.LengthPrecision))
                Angle(i) = CStr(Doc.UnitsOfMeasure.FormatUnit(2, SyncBelt(i).AngleOfContactResult, SyncBelt.UOM.AnglePrecision))
            Next
            ' TorqueFlag and SpeedFlag are input flags, so DoNotAdd means the quantity is
            ' calculated and belongs in this results list.
            If TorqueFlag = AddAsPerGuide.DoNotAdd Then AddResultRow(SELPulleyParameters1, SELPullyParameters1_row1, 1, Torque)
            If SpeedFlag = AddAsPerGuide.DoNotAdd Then AddResultRow(SELPulleyParameters1, SELPullyParameters1_row2, 2, Speed)
            If AnyTeeth Then AddResultRow(SELPulleyParameters1, SELPullyParameters1_row3, 3, Teeth)
            AddResultRow(SELPulleyParameters1, SELPullyParameters1_row4, 4, Pitch)
            AddResultRow(SELPulleyParameters1, SELPullyParameters1_row5, 5, Outside)
            AddResultRow(SELPulleyParameters1, SELPullyParameters1_row6, 6, Angle)
        Catch ex As Exception
            If oSEApplication Is Nothing OrElse oSEApplication.DisplayAlerts Then
                ' InfinityResultPresent limits the message to one showing. While it stays set, a
                ' failure in any of the three result builders shows nothing.
                If Not InfinityResultPresent Then
                    MsgBox(errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            SELPulleyParameters1.BestFitAllColumns()
            SELPulleyParameters1.SingleRowSelection = True
            oSEApplication = Nothing
            Doc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The pulley-pair results, one column per pair (1-2; with three pulleys also 1-3 and 2-3): the
    ''' transmission ratios, centre distances and corrected centre distances that are results.
    ''' </summary>
    Private Sub BuildSELPulleyParameters2()
        Dim ColumnItem As Object
        Dim oSEApplication As SolidEdge.Framework.Interop.Application
        Dim Doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' Pairs follows the same rule as the input list: three columns for three pulleys,
        ' otherwise one.
        Dim Pairs As Integer = IIf(SyncBelt.NumberOfPullys = 3, 3, 1)
        Dim i As Integer
        Try
            oSEApplication = GetObject(, "SolidEdge.Application")
            Doc = oSEApplication.ActiveDocument
            SELPulleyParameters2.DeleteAllColumns()
            SELPulleyParameters2.InsertColumn(0, SELPullyParameters2_header1, 8198, SELPullyParameters2_Header1_width, 0, 0, 0, 8, ColumnItem)
            SELPulleyParameters2.InsertColumn(1, PairCaption(1, 2, SELPullyParameters2_header2), 8198, SELPullyParameters2_Header2_width, 0, 0, 0, 8, ColumnItem)
            If Pairs = 3 Then
                SELPulleyParameters2.InsertColumn(2, PairCaption(1, 3, SELPullyParameters2_header2), 8198, SELPullyParameters2_Header3_width, 0, 0, 0, 8, ColumnItem)
                SELPulleyParameters2.InsertColumn(3, PairCaption(2, 3, SELPullyParameters2_header2), 8198, SELPullyParameters2_Header4_width, 0, 0, 0, 8, ColumnItem)
            End If
            SELPulleyParameters2.DeleteAllItems()

            Dim Ratio(Pairs - 1), Distance(Pairs - 1), Corrected(Pairs - 1) As String
            ' The third ratio flag is Add, so the 2-3 ratio cell is never filled and always shows
            ' " - ".
            Dim RatioFlags() As AddAsPerGuide = {TransmissionRatioFlag_1_2, TransmissionRatioFlag_1_3, AddAsPerGuide.Add}
            Dim RatioValues() As Double = {SyncBelt.TransmissionRatioResult_1_2, SyncBelt.TransmissionRatioResult_1_3, 0}
            Dim DistanceFlags() As AddAsPerGuide = {CenterDistanceFlag_1_2, CenterDistanceFlag_1_3, CenterDistanceFlag_2_3}
            Dim DistanceValues() As Double = {SyncBelt.CenterDistanceResult_1_2, SyncBelt.CenterDistanceResult_1_3, SyncBelt.CenterDistanceResult_2_3}
            Dim CorrectedFlags() As AddAsPerGuide = {CorrectedCenterDistanceResultFlag_1_2, CorrectedCenterDistanceResultFlag_1_3, CorrectedCenterDistanceResultFlag_2_3}
            Dim CorrectedValues() As Double = {SyncBelt.CorrectedCenterDistanceResult_1_2, SyncBelt.CorrectedCenterDistanceResult_1_3, SyncBelt.CorrectedCenterDistanceResult_2_3}
            Dim AnyRatio, AnyDistance, AnyCorrected As Boolean
            For i = 0 To Pairs - 1
                ' Ratios and distances are shown where their input flag is DoNotAdd. Corrected
                ' distances use result flags, so they are shown where the flag is Add. For
                ' example, with three pulleys, design by centre distance and pulley teeth, and
                ' AdjustCenterDistance 0, this gives a ratio row (1-2, 1-3, then " - "), no
                ' distance row, and a corrected row with only the 1-3 value.
                If RatioFlags(i) = AddAsPerGuide.DoNotAdd Then
                    Ratio(i) = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(RatioValues(i), "")))
                    AnyRatio = True
                End If
                If DistanceFlags(i) = AddAsPerGuide.DoNotAdd Then
                    Distance(i) = CStr(Doc.UnitsOfMeasure.FormatUnit(1, DistanceValues(i), SyncBelt.UOM.LengthPrecision))
                    AnyDistance = True
                End If
                If CorrectedFlags(i) = AddAsPerGuide.Add Then
                    Corrected(i) = CStr(Doc.UnitsOfMeasure.FormatUnit(1, CorrectedValues(i), SyncBelt.UOM.LengthPrecision))
                    AnyCorrected = True
                End If
            Next
            ' Each row is added only if at least one of its columns received a value.
            If AnyRatio Then AddResultRow(SELPulleyParameters2, SELPullyParameters2_row1, 1, Ratio)
            If AnyDistance Then AddResultRow(SELPulleyParameters2, SELPullyParameters2_row2, 2, Distance)
            If AnyCorrected Then AddResultRow(SELPulleyParameters2, SELPullyParameters2_row3, 3, Corrected)
        Catch ex As Exception
            If oSEApplication Is Nothing OrElse oSEApplication.DisplayAlerts Then
                If Not InfinityResultPresent Then
                    MsgBox(errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            SELPulleyParameters2.BestFitAllColumns()
            SELPulleyParameters2.SingleRowSelection = True
            oSEApplication = Nothing
            Doc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The drive's general results: power to transmit (when a result), design power, calculated
    ''' and standard belt pitch lengths, circumferential velocity, number of belt teeth and the
    ''' standard belt length designation, as the report's general-results section shows them.
    ''' </summary>
    Private Sub BuildSELGeneralResults()
        Dim ColumnItem As Object
        Dim oSEApplication As SolidEdge.Framework.Interop.Application
        Dim Doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            oSEApplication = GetObject(, "SolidEdge.Application")
            Doc = oSEApplication.ActiveDocument
            SELGeneralResults.DeleteAllColumns()
            SELGeneralResults.InsertColumn(0, SELGeneralResults_header1, 8198, SELGeneralResults_Header1_width, 0, 0, 0, 8, ColumnItem)
            SELGeneralResults.InsertColumn(1, SELGeneralResults_header2, 8198, SELGeneralResults_Header2_width, 0, 0, 0, 8, ColumnItem)
            SELGeneralResults.DeleteAllItems()
            ' The power row appears only when power is the calculated quantity, which
            ' LetAddRowValues sets for LoadCalculation 0.
            If PowerFlag = AddAsPerGuide.DoNotAdd Then AddResultRow(SELGeneralResults, SELGeneralResults_row1, 1, CStr(Doc.UnitsOfMeasure.FormatUnit(48, SyncBelt.PowerToBeTransmitedResult)))
            ' Design power and circumferential velocity are shown on every run.
            AddResultRow(SELGeneralResults, SELGeneralResults_row2, 2, CStr(Doc.UnitsOfMeasure.FormatUnit(48, SyncBelt.DesignPowerResult)))
            If CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add Then AddResultRow(SELGeneralResults, SELGeneralResults_row3, 3, CStr(Doc.UnitsOfMeasure.FormatUnit(1, SyncBelt.CalculatedBeltPitchLengthResult, SyncBelt.UOM.LengthPrecision)))
            If StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add Then AddResultRow(SELGeneralResults, SELGeneralResults_row4, 4, CStr(Doc.UnitsOfMeasure.FormatUnit(1, SyncBelt.StandardBeltPitchLengthResult, SyncBelt.UOM.LengthPrecision)))
            AddResultRow(SELGeneralResults, SELGeneralResults_row5, 5, CStr(Doc.UnitsOfMeasure.FormatUnit(37, SyncBelt.CicumferentialValocityResult)))
            ' The belt teeth row uses CalculatedBeltPitchLengthResultFlag. In each of the four
            ' criterion blocks of LetAddRowValues, that flag matches NoOfTeethOnBeltResultFlag.
            If CalculatedBeltPitchLengthResultFlag = AddAsPerGuide.Add Then AddResultRow(SELGeneralResults, SELGeneralResults_row6, 6, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SyncBelt.NoOfTeethOnBeltResult, ""))))
            If StandardBeltLengthDesignationResultFlag = AddAsPerGuide.Add Then AddResultRow(SELGeneralResults, SELGeneralResults_row7, 7, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SyncBelt.StandardBeltLengthDesignationResult, ""))))
        Catch ex As Exception
            If oSEApplication Is Nothing OrElse oSEApplication.DisplayAlerts Then
                If Not InfinityResultPresent Then
                    MsgBox(errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' Running in Finally, this fits the columns whether or not building the rows failed.
            SELGeneralResults.BestFitAllColumns()
            SELGeneralResults.SingleRowSelection = True
            oSEApplication = Nothing
            Doc = Nothing
        End Try
    End Sub

End Class
End Namespace
