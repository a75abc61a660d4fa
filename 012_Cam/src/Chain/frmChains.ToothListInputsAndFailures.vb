' Builds and reads the Solid Edge list controls on the chain design form, and turns recorded
' failure codes into displayed text. BuildSEList10 fills a two-column table of computed tooth
' dimensions. Each CollectSEListControl routine reads one cell of list 1, 2 or 3, uses the row
' number stored in that cell to pick which Chains value to update, then writes the normalised
' value back into the same cell. Length, power and speed values go through the active document's
' UnitsOfMeasure, so every routine first attaches to the running Solid Edge instance.
' OpenDisplayFailReasonsForm splits the failure code string, removes repeated codes through
' SortFailureStringsnumber, maps each code to ArrayFailReasons text and keeps the result for the
' report.
Imports System.Runtime.InteropServices
Imports PriteRa

Namespace Chain

Partial Friend Class frmChains
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds list control 10 from scratch on each call: columns and items are deleted before
    ''' they are inserted, so repeated calls do not stack rows. Each value cell shows a Chains
    ''' result formatted with unit type 1 at Chains.UOM.LengthPrecision. The last SetItem argument
    ''' stores the row number (1, 2, 5, 6 or 7), the same slot the Collect routines read back as
    ''' Rowinfo in their lists.
    ''' </summary>
    Private Sub BuildSEList10()

        Dim Item3 As Object
        Dim Column3 As Object

        Dim ColumnFormat3 As Integer
        Dim ColumnType3 As Integer

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim SolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            ' GetObject attaches to an already running Solid Edge. If none is running, this throws
            ' and the Catch runs with Application still Nothing.
            Application = CType(GetObject(Nothing, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            SolidEdgeDocument = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

            If Not IsNothing(SolidEdgeDocument) Then
                SolidEdgeDocument = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            End If


            SeListControl10.DeleteAllColumns()

            ColumnFormat3 = 8
            ColumnType3 = 8198
            SeListControl10.InsertColumn(0, SEListControl10_header1, ColumnType3, SEListControl10_Header1_width, 0, 0, 0, ColumnFormat3, Column3)

            ColumnFormat3 = 8
            ColumnType3 = 8198
            SeListControl10.InsertColumn(1, SEListControl10_header2, ColumnType3, SEListControl10_Header2_width, 0, 0, 0, ColumnFormat3, Column3)

            SeListControl10.DeleteAllItems()

            ' The handle returned by InsertItem is what the following SetItem uses to fill column
            ' 1 of that same row, so each pair must stay together.
            Item3 = SeListControl10.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl10_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColumnType3 = 5
            ' If no document is open, SolidEdgeDocument is Nothing and this first FormatUnit
            ' throws. None of the value cells are then filled, and control goes to the Catch.
            SeListControl10.SetItem(Item3, 1, ColumnType3, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, Chains.ToothWidthDimensionsResult, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 1)

            Item3 = SeListControl10.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl10_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColumnType3 = 5
            SeListControl10.SetItem(Item3, 1, ColumnType3, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, Chains.ToothSideReliefResult, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)

            Item3 = SeListControl10.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl10_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColumnType3 = 5
            SeListControl10.SetItem(Item3, 1, ColumnType3, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, Chains.WidthOverTeeth, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 5)

            Item3 = SeListControl10.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl10_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColumnType3 = 5
            SeListControl10.SetItem(Item3, 1, ColumnType3, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, Chains.TransversePitch, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 6)

            Item3 = SeListControl10.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl10_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColumnType3 = 5
            SeListControl10.SetItem(Item3, 1, ColumnType3, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, Chains.ToothSideRadius, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 7)

        Catch ex As Exception

            ' The generic message appears only when alerts can be shown. Once
            ' InfinityResultPresent is True it is not shown again from here, so repeated rebuild
            ' failures do not stack message boxes.
            If Application Is Nothing OrElse Application.DisplayAlerts = True Then
                If InfinityResultPresent = False Then
                    MsgBox(modIOVariables.errGeneric, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally

            ' Runs whether or not the build failed, so a partly filled list still gets sized
            ' columns and single-row selection.
            SeListControl10.BestFitAllColumns()
            SeListControl10.SingleRowSelection = True

            Application = Nothing
            SolidEdgeDocument = Nothing
            Item3 = Nothing
            Column3 = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Reads the edited cell of list 1 and stores it in the matching Chains input. Under On Error
    ''' Resume Next a statement that throws is skipped. If parsing the new text fails, the Chains
    ''' field keeps its old value and the following SetItem writes that old value back, so a bad
    ''' entry reverts the cell instead of stopping the form.
    ''' </summary>
    Private Sub CollectSEListControl1(ByVal hItem As Object, ByVal hColumn As Object)
        '********************************************************************************************
        ' Gather data entered in List Control 1
        On Error Resume Next

        Dim ColumnData As Object
        Dim ColumnText As Object
        Dim Item As Object
        Dim Rowinfo As Object

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim SolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Application = CType(GetObject(Nothing, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        SolidEdgeDocument = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        ' Rowinfo receives the row number stored in the last SetItem argument when the list was
        ' built. The Select below dispatches on it, which is why every write-back passes Rowinfo
        ' again.
        SEListControl1.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, Item, Nothing, ColumnText, Nothing, Rowinfo, Nothing, Nothing, Nothing, Nothing, Nothing, ColumnData)

        Select Case Convert.ToInt32(Convert.ToString(Rowinfo))
            Case 1
                ' Row 1 takes ColumnData, the cell's numeric data, rather than its text.
                Chains.ChainSelectionInput = Convert.ToDouble(ColumnData)
            Case 2
                ' The text is parsed with unit type 48 and reformatted with the same type at
                ' default precision, so the cell shows the stored value in the document's display
                ' units.
                Chains.PowerInput = Convert.ToDouble(SolidEdgeDocument.UnitsOfMeasure.ParseUnit(48, Convert.ToString(ColumnText)))
                SEListControl1.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(48, Chains.PowerInput, Type.Missing)), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))

            Case 3
                ' Here the count comes from ColumnText indexed by ColumnData, not from the text
                ' itself.
                Chains.NumOfSprocketsInput = Convert.ToDouble(ColumnText(ColumnData))

                'Return no. of chains data to lists and repopulate
                LetAddRowValues()

                ' After LetAddRowValues, lists 1, 2, 4, 9, 3 and 5 are rebuilt so they are redrawn
                ' from the new sprocket count.
                BuildSEList1()
                BuildSEList2()
                BuildSEList4()
                BuildSEList9()

                BuildSEList3()
                BuildSEList5()
            Case 4
                Chains.NumOfChainStrandInput = Convert.ToDouble(ColumnText(ColumnData))
            Case 5
                Chains.SpeedInput = Convert.ToDouble(SolidEdgeDocument.UnitsOfMeasure.ParseUnit(12, Convert.ToString(ColumnText)))
                SEListControl1.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(12, Chains.SpeedInput, Type.Missing)), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))
            Case 6
                ' Get_ValidLocalValue receives the current torque as text along with the new text
                ' and the unit label. The result is formatted by regionalObj and written back
                ' followed by that unit label.
                Chains.TorqueInput = regionalObj.FormatNumber(Convert.ToDouble(regionalObj.Get_ValidLocalValue(Convert.ToString(Chains.TorqueInput), Convert.ToString(ColumnText), SEListControl1_row6_Unit)), "")
                SEListControl1.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Chains.TorqueInput) & " " & SEListControl1_row6_Unit, 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))

            Case 7
                ' CInt rounds a fractional entry to the nearest integer, with halves going to
                ' even, so 12.5 becomes 12. The cell is then rewritten with that integer.
                Chains.NumOfLinksInput = CInt(regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(ColumnText)))
                SEListControl1.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Chains.NumOfLinksInput), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))

            Case 8
                Chains.ServiceFactorInput = CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(ColumnText)))

                SEListControl1.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Chains.ServiceFactorInput), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))
            Case 9
                'Total Center Distance To Adjust
                'Redraw the List Control depending on the option selected

                If 0.0# = Convert.ToDouble(ColumnData) Then
                    ' ColumnData 0 selects the 1-3 center distance for adjustment and any other
                    ' value selects 2-3. The two flags are always set as a pair, so exactly one is
                    ' True.
                    Chains.AdjustCenterDistance_1_3 = True
                    Chains.AdjustCenterDistance_2_3 = False
                Else
                    Chains.AdjustCenterDistance_1_3 = False
                    Chains.AdjustCenterDistance_2_3 = True
                End If

                BuildSEList5()

            Case 10
                Chains.EfficiencyInput = regionalObj.FormatNumber(Convert.ToDouble(regionalObj.Get_ValidLocalValue(Convert.ToString(Chains.EfficiencyInput), Convert.ToString(ColumnText), "")), "")

                SEListControl1.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Chains.EfficiencyInput), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))
            Case 11
                ' FillArrayChainSelectionInput is called with the new chain type before list 1 is
                ' rebuilt.
                Chains.ChainType = CShort(Convert.ToDouble(ColumnData))
                FillArrayChainSelectionInput(Chains.ChainType)
                BuildSEList1()

        End Select


        Item = Nothing


        Rowinfo = Nothing
        ColumnData = Nothing
        ColumnText = Nothing


        Application = Nothing
        SolidEdgeDocument = Nothing

        ' Execution reaches this line even when statements above failed, because On Error Resume
        ' Next skips them.
        SEListControl1.SingleRowSelection = True

    End Sub

    ''' <summary>
    ''' Column 1 of list 2 maps to Chains(0), column 2 to Chains(1), and so on; column 0 also maps
    ''' to Chains(0). Row 1 holds the tooth count and row 2 the mounting hole diameter.
    ''' </summary>
    Private Sub CollectSEListControl2(ByVal hItem As Object, ByVal hColumn As Object)
        '********************************************************************************************
        ' Gather data entered in List Control 2
        On Error Resume Next

        Dim ColumnData As Object
        Dim ColumnText As Object
        Dim Index As Short
        Dim Item As Object
        Dim Rowinfo As Object

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim SolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Application = CType(GetObject(Nothing, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        SolidEdgeDocument = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        SEListControl2.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, Item, Nothing, ColumnText, Nothing, Rowinfo, Nothing, Nothing, Nothing, Nothing, Nothing, ColumnData)

        Select Case Convert.ToInt32(Convert.ToString(Rowinfo))

            Case 1

                If hColumn > 0 Then
                    Index = CShort(hColumn - 1)
                Else
                    Index = 0
                End If
                Chains(Index).NumberOfTeethInput = CInt(regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(ColumnText)))
                SEListControl2.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Chains(Index).NumberOfTeethInput), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))
            Case 2

                If hColumn > 0 Then
                    Index = CShort(hColumn - 1)
                Else
                    Index = 0
                End If
                ' The diameter is parsed with unit type 1 and written back at
                ' Chains.UOM.LengthPrecision, the same formatting BuildSEList10 uses for lengths.
                Chains(Index).MountingHoleDiaInput = CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(Convert.ToDouble(SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnText))))))
                SEListControl2.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, Chains(Index).MountingHoleDiaInput, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))

        End Select


        Item = Nothing


        Rowinfo = Nothing
        ColumnData = Nothing
        ColumnText = Nothing


        Application = Nothing
        SolidEdgeDocument = Nothing


        SEListControl2.SingleRowSelection = True


    End Sub

    ''' <summary>
    ''' Row 1 holds transmission ratios and row 2 center distances, and the column chooses the
    ''' sprocket pair. Columns 0 and 1 write the 1-2 value and column 2 the 1-3 value; in row 2,
    ''' column 3 writes the 2-3 value. TempColumnData carries whichever value was set, so a single
    ''' SetItem can write it back.
    ''' </summary>
    Private Sub CollectSEListControl3(ByVal hItem As Object, ByVal hColumn As Object)
        '********************************************************************************************
        ' Gather data entered in List Control 3
        On Error Resume Next

        Dim ColumnData As Object
        Dim ColumnText As Object
        Dim Item As Object
        Dim Rowinfo As Object
        Dim TempColumnData As Object

        Dim Application As SolidEdge.Framework.Interop.Application
        Dim SolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Application = CType(GetObject(Nothing, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        SolidEdgeDocument = CType(Application.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        SEListControl3.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, Item, Nothing, ColumnText, Nothing, Rowinfo, Nothing, Nothing, Nothing, Nothing, Nothing, ColumnData)

        Select Case Convert.ToInt32(Convert.ToString(Rowinfo))
            Case 1
                If hColumn = 0 Or hColumn = 1 Then
                    Chains.TransmissionRatioInput_1_2 = regionalObj.FormatNumber(Convert.ToDouble(regionalObj.Get_ValidLocalValue(Convert.ToString(Chains.TransmissionRatioInput_1_2), Convert.ToString(ColumnText), "")), "")
                    TempColumnData = Chains.TransmissionRatioInput_1_2
                End If
                If hColumn = 2 Then
                    Chains.TransmissionRatioInput_1_3 = regionalObj.FormatNumber(Convert.ToDouble(regionalObj.Get_ValidLocalValue(Convert.ToString(Chains.TransmissionRatioInput_1_3), Convert.ToString(ColumnText), "")), "")
                    TempColumnData = Chains.TransmissionRatioInput_1_3
                End If
                SEListControl3.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(TempColumnData), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))

            Case 2
                If hColumn = 0 Or hColumn = 1 Then
                    Chains.CenterDistanceInput_1_2 = Convert.ToDouble(SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnText)))
                    TempColumnData = Chains.CenterDistanceInput_1_2
                End If
                If hColumn = 2 Then
                    Chains.CenterDistanceInput_1_3 = Convert.ToDouble(SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnText)))
                    TempColumnData = Chains.CenterDistanceInput_1_3
                End If
                If hColumn = 3 Then
                    Chains.CenterDistanceInput_2_3 = Convert.ToDouble(SolidEdgeDocument.UnitsOfMeasure.ParseUnit(1, Convert.ToString(ColumnText)))
                    TempColumnData = Chains.CenterDistanceInput_2_3
                End If

                ' Center distances are written back at the default precision (Type.Missing), not
                ' at Chains.UOM.LengthPrecision as in list 2.
                SEListControl3.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(SolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, CDbl(TempColumnData), Type.Missing)), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(Rowinfo)))

        End Select


        Item = Nothing


        Rowinfo = Nothing
        ColumnData = Nothing
        ColumnText = Nothing


        Application = Nothing
        SolidEdgeDocument = Nothing

        SEListControl3.SingleRowSelection = True


    End Sub


    ''' <summary>
    ''' Turns FailureReasonNumbers, a string of codes separated by "##", into failure texts. For
    ''' example, "##3##7##3" loses its leading marker, splits into 3, 7, 3, is reduced to 3, 7, and
    ''' becomes ArrayFailReasons(3) and ArrayFailReasons(7). The texts are shown only when ShowForm
    ''' is True, but they are copied into FailReasonStringsForReport whenever no error occurs first.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)

        Dim U As Integer

        Dim ReasonNumbers() As String
        Dim ArrayPosition() As String
        Dim NumericFailureReasons() As String
        Const TWO_CHAR As String = "##"
        Dim newForm As SEERCommon.SEERDisplayForms

        newForm = New SEERCommon.SEERDisplayForms("DTSEERV19")

        Try
            '---Obtain Failure reason numbers and check they are nos.
            If FailureReasonNumbers.Length > 2 Then
                ' Removing the leading marker keeps Split from producing an empty first entry,
                ' which could not convert to an index.
                If String.Compare(FailureReasonNumbers.Substring(0, 2), TWO_CHAR) = 0 Then
                    FailureReasonNumbers = FailureReasonNumbers.Substring(2)
                End If
            Else
                ' A string of two characters or fewer must be numeric on its own, such as "5".
                ' Anything else, including "##" alone, becomes "0", so ArrayFailReasons(0) is
                ' shown.
                If Not IsNumeric(FailureReasonNumbers) Then
                    FailureReasonNumbers = CStr(0)
                End If
            End If

            '---Split failure reasons into an array 
            ReasonNumbers = Split(FailureReasonNumbers, TWO_CHAR)
            '---Rearrange failure reasons into correct order
            SortFailureStringsnumber(ReasonNumbers, ArrayPosition)

            '---Display failure reasons
            ReDim NumericFailureReasons(UBound(ArrayPosition))
            For U = 0 To UBound(ArrayPosition)
                ' Each code must convert to Integer. A non-numeric code throws, and the Catch
                ' shows the generic message and leaves FailReasonStringsForReport unchanged.
                NumericFailureReasons(U) = ArrayFailReasons(CType(ArrayPosition(U), Integer))
            Next

            If ShowForm = True Then
                newForm.DisplayFailReasons(modIOVariables.Font_Name, modIOVariables.Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, NumericFailureReasons, modIOVariables.ButtonClose)
            End If
            newForm = Nothing

            ReDim FailReasonStringsForReport(UBound(NumericFailureReasons))
            Array.Copy(NumericFailureReasons, FailReasonStringsForReport, NumericFailureReasons.Length)

        Catch ex As Exception
            MsgBox(modIOVariables.errGeneric, MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Removes repeated entries while keeping the order of first occurrence; it does not sort.
    ''' SourceArray must have at least one element. For 3, 7, 3 the second 3 matches sortedArray(0)
    ''' and is skipped, leaving 3, 7.
    ''' </summary>
    Private Sub SortFailureStringsnumber(ByVal SourceArray As String(), ByRef sortedArray As String())
        Dim I As Integer
        Dim U As Integer
        Dim IsInclusive As Boolean

        ReDim sortedArray(UBound(SourceArray))

        sortedArray(0) = SourceArray(0)
        Dim SortArrayCount As Short = 1

        For I = 1 To UBound(SourceArray)
            ' The scan covers the whole array, including slots not yet filled. Those slots hold
            ' Nothing, which VB string equality treats as equal to an empty string, so an empty
            ' entry after the first is always dropped.
            For U = 0 To UBound(sortedArray) 'U length of sortedArray
                IsInclusive = CBool(SourceArray(I) = sortedArray(U))
                If IsInclusive = True Then
                    Exit For
                End If
            Next U
            ' U equals UBound + 1 only when the loop ended without Exit For, meaning no match was
            ' found.
            If U = UBound(sortedArray) + 1 Then
                sortedArray(SortArrayCount) = SourceArray(I)
                SortArrayCount = CShort(SortArrayCount + 1)
            End If
        Next I

        ' Trims the unused slots so the array length equals the number of distinct entries kept.
        ReDim Preserve sortedArray(SortArrayCount - 1)
    End Sub

End Class
End Namespace
