Namespace Chain

Partial Friend Class frmChains
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The state of a corrected centre distance that CreateAssemblyRelations reads: Correct is the
    ''' column state (rowDecision.Add) in which a corrected distance was computed.
    ''' </summary>
    Friend Enum actionDecision
        ''' <summary>
        ''' Correct takes its value from rowDecision.Add, so a column state read from a rowDecision
        ''' field compares equal to actionDecision.Correct exactly when that state is Add.
        ''' </summary>
        Correct = rowDecision.Add
    End Enum

    ''' <summary>
    ''' Fills the per-sprocket result list (one column per sprocket): torque and speed when they are
    ''' results, the number of teeth and the pitch circle diameter as their column states say, and
    ''' the angle of contact. Rows as in the report's CalculatedResultsSmall1Chain section.
    ''' </summary>
    Private Sub BuildSEList4()

        ' sSeparator is never assigned, so every InsertColumn call below receives Nothing as its
        ' last argument.
        Dim sSeparator As Object
        Dim lNewIndex As Object
        Dim iCol As Short
        Dim docDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim objApplication As SolidEdge.Framework.Interop.Application
        ' Both arrays hold all three column states even with two sprockets. The loops read only
        ' indexes below NumOfSprocketsInput, but the row tests further down read all three.
        Dim TeethCol() As rowDecision = {SprocketTeethResultCol_1, SprocketTeethResultCol_2, SprocketTeethResultCol_3}
        Dim PCDCol() As rowDecision = {SprocketPCDResultCol_1, SprocketPCDResultCol_2, SprocketPCDResultCol_3}
        Try
            ' Attaches to a running Solid Edge instance. If none is running, the exception goes to
            ' the Catch with objApplication still Nothing, and the Finally still sizes the
            ' columns.
            objApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            docDocument = CType(objApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

            ' Columns are rebuilt on every call. Column 0 holds the row captions, so the sprocket
            ' at iCol is written to column iCol + 1.
            SEListControl4.DeleteAllColumns()
            SEListControl4.InsertColumn(0, SEListControl4_header1, 8198, SEListControl4_Header1_width, 0, 0, 0, 8, sSeparator)
            SEListControl4.InsertColumn(1, SEListControl4_header2, 8198, SEListControl4_Header2_width, 0, 0, 0, 8, sSeparator)
            SEListControl4.InsertColumn(2, SEListControl4_header3, 8198, SEListControl4_Header3_width, 0, 0, 0, 8, sSeparator)
            If Chains.NumOfSprocketsInput >= 3 Then
                SEListControl4.InsertColumn(3, SEListControl4_header4, 8198, SEListControl4_Header4_width, 0, 0, 0, 8, sSeparator)
            End If

            ' Clearing old items first means that repeated calls do not pile up rows from earlier
            ' results.
            SEListControl4.DeleteAllItems()

            ' The torque row is shown only when TorqueInputRow converts to a nonzero value. Every
            ' sprocket column then gets a formatted value in the active document's units.
            If CInt(TorqueInputRow) <> 0 Then
                ' The last SetItem argument below (1 here, 2 for speed, up to 5 for angle) matches
                ' the row's place in the report section named in the summary.
                lNewIndex = SEListControl4.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl4_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                For iCol = 0 To CShort(Chains.NumOfSprocketsInput - 1)
                    SEListControl4.SetItem(lNewIndex, iCol + 1, 5, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(59, Chains(iCol).TorqueResult)), 0, 0, "", 0, 0, 0, 0, 1)
                Next
            End If

            If CInt(SpeedInputRow) <> 0 Then
                lNewIndex = SEListControl4.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl4_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                For iCol = 0 To CShort(Chains.NumOfSprocketsInput - 1)
                    SEListControl4.SetItem(lNewIndex, iCol + 1, 5, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(12, Chains(iCol).SpeedResult)), 0, 0, "", 0, 0, 0, 0, 2)
                Next
            End If

            ' The row is added unless all three states are DoNotAdd. For example, with Add,
            ' DoNotAdd, DoNotAdd the row appears, and column 2 gets no SetItem, so that cell stays
            ' empty. Any state other than Add or AddButNoResult leaves the cell unset.
            If Not (TeethCol(0) = rowDecision.DoNotAdd And TeethCol(1) = rowDecision.DoNotAdd And TeethCol(2) = rowDecision.DoNotAdd) Then
                lNewIndex = SEListControl4.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl4_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                For iCol = 0 To CShort(Chains.NumOfSprocketsInput - 1)
                    Select Case TeethCol(iCol)
                        Case rowDecision.Add
                            ' The teeth count goes through regional formatting, and then any
                            ' localised negative sign is swapped for a plain minus.
                            SEListControl4.SetItem(lNewIndex, iCol + 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains(iCol).SprocketTeethResult, "")), 0, 0, "", 0, 0, 0, 0, 3)
                        Case rowDecision.AddButNoResult
                            ' A sprocket with no result shows " - " with the 9, 8 style arguments
                            ' instead of the 5, 0 used for values.
                            SEListControl4.SetItem(lNewIndex, iCol + 1, 9, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 3)
                    End Select
                Next
            End If

            If Not (PCDCol(0) = rowDecision.DoNotAdd And PCDCol(1) = rowDecision.DoNotAdd And PCDCol(2) = rowDecision.DoNotAdd) Then
                lNewIndex = SEListControl4.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl4_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                For iCol = 0 To CShort(Chains.NumOfSprocketsInput - 1)
                    Select Case PCDCol(iCol)
                        Case rowDecision.Add
                            ' LengthPrecision sets the decimals, so the PCD matches the precision
                            ' of the other lengths on the form.
                            SEListControl4.SetItem(lNewIndex, iCol + 1, 5, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains(iCol).SprocketPCDResult, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 4)
                        Case rowDecision.AddButNoResult
                            SEListControl4.SetItem(lNewIndex, iCol + 1, 9, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 4)
                    End Select
                Next
            End If

            ' The angle-of-contact row has no decision check and is added for every sprocket on
            ' every successful call.
            lNewIndex = SEListControl4.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl4_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            For iCol = 0 To CShort(Chains.NumOfSprocketsInput - 1)
                SEListControl4.SetItem(lNewIndex, iCol + 1, 5, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(2, Chains(iCol).AngleOfCotactResult)), 0, 0, "", 0, 0, 0, 0, 5)
            Next

        Catch excp As Exception
            ' A message is shown only if Solid Edge could not be reached or alerts are on.
            ' InfinityResultPresent is shared with BuildSEList9, so once it is True, later
            ' failures in either list stay silent.
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts Then
                If InfinityResultPresent = False Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' This runs after a failure too, so a partly filled list is still best-fitted and set
            ' to single-row selection.
            SEListControl4.BestFitAllColumns()
            SEListControl4.SingleRowSelection = True
            objApplication = Nothing
            docDocument = Nothing
            lNewIndex = Nothing
            sSeparator = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tooth-profile list (one column per sprocket) with the maximum or the minimum
    ''' dimensions, as Chains.CurrentDimension says: rows 1, 2, 6, 3, 4, 5 as in the report's
    ''' CalculatedResultsSmall6Chain/7Chain sections (the maximum profile has no root diameter, the
    ''' minimum one no shroud diameter).
    ''' </summary>
    Private Sub BuildSEList9()

        Dim sSeparator As Object
        Dim lNewIndex As Object
        Dim iCol As Short
        Dim IsMax As Boolean
        Dim docDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Try
            objApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            docDocument = CType(objApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            ' Only CurrentDimensionIsMax gives the maximum profile; every other dimension type
            ' shows the minimum one.
            IsMax = (Chains.CurrentDimension = SEERChains.ChainDimensionType.CurrentDimensionIsMax)

            SeListControl9.DeleteAllColumns()
            SeListControl9.InsertColumn(0, SEListControl9_header1, 8198, SEListControl9_Header1_width, 0, 0, 0, 8, sSeparator)
            SeListControl9.InsertColumn(1, SEListControl9_header2, 8198, SEListControl9_Header2_width, 0, 0, 0, 8, sSeparator)
            SeListControl9.InsertColumn(2, SEListControl9_header3, 8198, SEListControl9_Header3_width, 0, 0, 0, 8, sSeparator)
            If Chains.NumOfSprocketsInput >= 3 Then
                SeListControl9.InsertColumn(3, SEListControl9_header4, 8198, SEListControl9_Header4_width, 0, 0, 0, 8, sSeparator)
            End If

            SeListControl9.DeleteAllItems()

            ' Texts and RowInfo are parallel. RowInfo picks the Case for each row and is also
            ' passed as the last SetItem argument, so the radius row (6) appears third while
            ' keeping its number 6.
            Dim Texts() As String = {SEListControl9_row1, SEListControl9_row2, SEListControl9_row6, SEListControl9_row3, SEListControl9_row4, SEListControl9_row5}
            Dim RowInfo() As Integer = {1, 2, 6, 3, 4, 5}
            For iRow As Integer = 0 To 5
                lNewIndex = SeListControl9.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, Texts(iRow), 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                For iCol = 0 To CShort(Chains.NumOfSprocketsInput - 1)
                    ' The placeholder stays in place whenever a Case does not apply. For example,
                    ' with IsMax True, row 4 (root diameter) keeps " - " for every sprocket.
                    Dim Cell As String = " - "
                    With Chains(iCol)
                        Select Case RowInfo(iRow)
                            ' IIf evaluates both the maximum and the minimum property before
                            ' choosing one, so both are read on every call.
                            Case 1 : Cell = docDocument.UnitsOfMeasure.FormatUnit(1, IIf(IsMax, .TipDiameter_MaxResult, .TipDiameter_MinResult), Chains.UOM.LengthPrecision)
                            Case 2 : Cell = docDocument.UnitsOfMeasure.FormatUnit(2, IIf(IsMax, .RollerSeatingAngle_MaxResult, .RollerSeatingAngle_MinResult))
                            Case 6 : Cell = docDocument.UnitsOfMeasure.FormatUnit(1, IIf(IsMax, .RollerSeatingRadius_MaxResult, .RollerSeatingRadius_MinResult), Chains.UOM.LengthPrecision)
                            Case 3 : Cell = docDocument.UnitsOfMeasure.FormatUnit(1, IIf(IsMax, .ToothFlankRadius_MaxResult, .ToothFlankRadius_MinResult), Chains.UOM.LengthPrecision)
                            Case 4 : If Not IsMax Then Cell = docDocument.UnitsOfMeasure.FormatUnit(1, .RootDiameterResult, Chains.UOM.LengthPrecision)
                            Case 5 : If IsMax Then Cell = docDocument.UnitsOfMeasure.FormatUnit(1, .AbsMaxShroudDiaResult, Chains.UOM.LengthPrecision)
                        End Select
                    End With
                    ' Style arguments are chosen by comparing the cell text with the placeholder:
                    ' 9 and 8 for " - ", and 5 and 0 for a formatted value. This matches the
                    ' AddButNoResult cells in BuildSEList4.
                    SeListControl9.SetItem(lNewIndex, iCol + 1, IIf(Cell = " - ", 9, 5), IIf(Cell = " - ", 8, 0), 0, Cell, 0, 0, "", 0, 0, 0, 0, RowInfo(iRow))
                Next
            Next

        Catch excp As Exception
            ' The handling is the same as in BuildSEList4, and the two share the same flag, so one
            ' message covers failures in both lists.
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts Then
                If InfinityResultPresent = False Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' It runs on every exit path, so the list is always sized and set to single-row
            ' selection, even after an exception partway through the rows.
            SeListControl9.BestFitAllColumns()
            SeListControl9.SingleRowSelection = True
            objApplication = Nothing
            docDocument = Nothing
            lNewIndex = Nothing
            sSeparator = Nothing
        End Try
    End Sub

End Class
End Namespace
