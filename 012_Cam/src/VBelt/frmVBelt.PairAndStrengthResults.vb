' Fills two Solid Edge list-control grids on the V-belt form with results taken from shared VBelt
' values and from the form's per-pair flags. Both builders attach to the running Solid Edge
' application to reach the active document, whose units of measure format lengths and loads, while
' plain factors go through regionalObj's number formatting. Each builder deletes all columns and
' items before adding any, so it can be called again after every recalculation without leaving
' stale rows. Errors from either builder are reported through one message box, gated by the shared
' InfinityResultPresent field. The Finally blocks always size the columns and set selection
' behaviour, even when a grid was only partly built.
Option Explicit On
Option Infer Off

Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the pulley grid from scratch. Column 0 holds row labels and columns 1 to 3 hold the
    ''' pairs 1-2, 1-3 and 2-3. A row is added only when at least one pair's flag is DoNotAdd (not
    ''' an input), and only those pairs get a value; the corrected center distance flags are result
    ''' flags, whose pairs are shown when they are Add.
    ''' </summary>
    Private Sub BuildSELPulleyParameters2()
        ' itemIndex holds the handle of the row inserted most recently, and every SetItem in a
        ' block writes to that row. A block must therefore insert its own row before it sets any
        ' cell, or its values would land on the previous block's row.
        Dim itemIndex As Object
        Dim ErrNumber, ErrSEF As Integer
        Dim dispFormat As Object
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' flag records whether the current block inserted a row. It gates the " - " placeholder
        ' cells and is reset before each block, so a placeholder never lands on a row that belongs
        ' to an earlier block.
        Dim flag As Boolean = False

        Try
            ' GetObject with no path attaches to an instance that is already running and raises an
            ' error if none is. In that case the Catch finds objApplication still Nothing and
            ' shows the message.
            objApplication = GetObject(, "SolidEdge.Application")
            ' doc supplies UnitsOfMeasure for every length cell below. If there is no active
            ' document, the first FormatUnit call throws, and the grid keeps only what was built
            ' before that point.
            doc = objApplication.ActiveDocument()
            If IsNothing(doc) = False Then
                doc = objApplication.ActiveDocument()
            End If

            'Delete all columns and content for the list view
            '-----------------
            SELPulleyParameters2.DeleteAllColumns()
            '-----------------

            'Now we can add columns,items,subitems and rows to the list view.
            '--------------------------------------------------

            ErrSEF = 8
            ' ErrNumber and ErrSEF are passed to InsertColumn unchanged. ErrNumber is later
            ' overwritten for the SetItem calls, so it is set again before each column insert.
            ErrNumber = 8198
            'Add header label (column)
            SELPulleyParameters2.InsertColumn(0, SELPullyParameters2_header1, ErrNumber, SELPullyParameters2_Header1_width, 0, 0, 0, ErrSEF, dispFormat)

            ErrSEF = 8
            ErrNumber = 8198
            'Add header label (column)
            SELPulleyParameters2.InsertColumn(1, "1 " + SELPullyParameters2_header2 + " 2", ErrNumber, SELPullyParameters2_Header2_width, 0, 0, 0, ErrSEF, dispFormat)

            ' Pairs 1-3 and 2-3 exist only with three pulleys. With two pulleys the grid has just
            ' the label column and the 1-2 column, and a pulley count other than 2 or 3 gets
            ' headers but no rows.
            If VBelt.NumberOfPullys = 3 Then
                ErrSEF = 8
                ErrNumber = 8198
                'Add header label (column)
                SELPulleyParameters2.InsertColumn(2, "1 " + SELPullyParameters2_header2 + " 3", ErrNumber, SELPullyParameters2_Header2_width, 0, 0, 0, ErrSEF, dispFormat)

                ErrSEF = 8
                ErrNumber = 8198
                'Add header label (column)
                SELPulleyParameters2.InsertColumn(3, "2 " + SELPullyParameters2_header2 + " 3", ErrNumber, SELPullyParameters2_Header2_width, 0, 0, 0, ErrSEF, dispFormat)
            End If

            'Delete all the previous contents
            SELPulleyParameters2.DeleteAllItems()
            flag = False



            'Transmission Ratio
            'Check for pulley count first
            '-----------------------------------------------
            If VBelt.NumberOfPullys = 2 Then
                'If Infinity Result is selected, skip Transmission ratio
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then

                    'Add row header (item)
                    '-----------------------------------------------
                    itemIndex = SELPulleyParameters2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPullyParameters2_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    '-----------------------------------------------
                    ErrNumber = 5
                    'Set row contents for 1st element in column
                    '-----------------
                    flag = True
                End If

                ' With two pulleys the row exists exactly when the 1-2 flag is DoNotAdd, so the
                ' value written here always goes to the row that was just inserted.
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt.TransmissionRatioResult_1_2, ""))), 0, 0, "", 0, 0, 0, 0, 1)
                ElseIf TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
                    flag = False
                End If
            End If

            If VBelt.NumberOfPullys = 3 Then

                ' With three pulleys, one DoNotAdd flag is enough to create the row, and the other
                ' pair then gets " - " so that no cell is left blank. Example: 1-2 DoNotAdd and
                ' 1-3 Add gives the 1-2 ratio, then " - " in columns 2 and 3. Both flags Add
                ' creates no row.
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Or TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    'Add row header (item)
                    '-----------------------------------------------
                    itemIndex = SELPulleyParameters2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPullyParameters2_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    '-----------------------------------------------
                    ErrNumber = 5
                    'Set row contents for 1st element in column
                    '-----------------
                    flag = True
                End If

                If TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt.TransmissionRatioResult_1_2, ""))), 0, 0, "", 0, 0, 0, 0, 1)
                ElseIf TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
                End If

                If TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.SetItem(itemIndex, 2, ErrNumber, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt.TransmissionRatioResult_1_3, ""))), 0, 0, "", 0, 0, 0, 0, 1)
                ElseIf TransmissionRatioFlag_1_3 = AddAsPerGuide.Add And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 2, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
                End If
                ' Column 3 (pair 2-3) never shows a transmission ratio. It receives " - " whenever
                ' the ratio row was created, and stays untouched otherwise.
                If flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 3, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
                End If
                flag = False
            End If
            'End of Transmission Ratio Block

            'Center distance
            '-----------------------------------------------
            flag = False
            'Check for pulley count first
            '-----------------------------------------------
            If VBelt.NumberOfPullys = 2 Then

                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    'Add row header (item)
                    '-----------------------------------------------
                    itemIndex = SELPulleyParameters2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPullyParameters2_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    '-----------------------------------------------
                    ErrNumber = 5
                    'Set row contents for 1st element in column
                    '-----------------
                    flag = True
                End If

                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    ' The length is formatted through the active document's units with
                    ' VBelt.UOM.LengthPrecision, so the displayed unit and number of decimals
                    ' follow the document's settings rather than the form's.
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_1_2, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                    flag = False
                End If

            End If


            If VBelt.NumberOfPullys = 3 Then

                ' Any one of the three flags being DoNotAdd creates the row. Example: only 2-3
                ' DoNotAdd gives " - " in columns 1 and 2 and the 2-3 distance in column 3. All
                ' three flags Add creates no row.
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Or CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd _
                    Or CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    'Add row header (item)
                    '-----------------------------------------------
                    itemIndex = SELPulleyParameters2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPullyParameters2_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    '-----------------------------------------------
                    ErrNumber = 5
                    'Set row contents for 1st element in column
                    '-----------------
                    flag = True
                End If

                ' Each DoNotAdd pair here is covered by the row test above, so these value writes
                ' always target the center distance row and never the ratio row.
                If CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_1_2, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End If

                If CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.SetItem(itemIndex, 2, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_1_3, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                ElseIf CenterDistanceFlag_1_3 = AddAsPerGuide.Add And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 2, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End If

                If CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.SetItem(itemIndex, 3, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistanceResult_2_3, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                ElseIf CenterDistanceFlag_2_3 = AddAsPerGuide.Add And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 3, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End If
                ' Reset so that the corrected block starts out without a row of its own. Its
                ' placeholders are then tied only to a row that this block inserts.
                flag = False
            End If
            'End of Center distance block

            'Corrected Center distance
            '-----------------------------------------------
            flag = False
            'Check for pulley count first
            '-----------------------------------------------
            If VBelt.NumberOfPullys = 2 Then

                'If Infinity Result is selected, skip Center Distance
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    'Add row header (item)
                    '-----------------------------------------------
                    itemIndex = SELPulleyParameters2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPullyParameters2_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    '-----------------------------------------------
                    ErrNumber = 5
                    'Set row contents for 1st element in column
                    '-----------------
                    flag = True
                End If

                ' With two pulleys a corrected value is written only to the row inserted just
                ' above. When the flag is DoNotAdd, neither the row nor any cell is created.
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CorrectedCenterDistanceResult_1_2, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 3)
                ElseIf CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 3)
                    flag = False
                End If
                flag = False
            End If
            If VBelt.NumberOfPullys = 3 Then

                ' The test is inverted relative to the earlier blocks: any Add flag creates the
                ' row. Example: 1-3 Add and the others DoNotAdd gives " - ", the corrected 1-3
                ' distance, then " - ".
                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Or CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add _
                    Or CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                    'Add row header (item)
                    '-----------------------------------------------
                    itemIndex = SELPulleyParameters2.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPullyParameters2_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    '-----------------------------------------------
                    ErrNumber = 5
                    'Set row contents for 1st element in column
                    '-----------------
                    flag = True
                End If

                If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CorrectedCenterDistanceResult_1_2, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 3)
                ElseIf CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 1, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 3)
                End If

                If CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add Then
                    SELPulleyParameters2.SetItem(itemIndex, 2, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CorrectedCenterDistanceResult_1_3, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 3)
                ElseIf CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 2, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 3)
                End If

                If CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                    SELPulleyParameters2.SetItem(itemIndex, 3, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(1, VBelt.CorrectedCenterDistanceResult_2_3, VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 3)
                ElseIf CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd And flag = True Then
                    SELPulleyParameters2.SetItem(itemIndex, 3, ErrNumber, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 3)
                End If
                flag = False
            End If
            'End of Corrected Center distance block

            If VBelt.NumberOfPullys = 2 Then
                ' When no block could have inserted a row, the columns are removed as well. The
                ' grid is then left empty instead of showing headers over no data.
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And CenterDistanceFlag_1_2 = AddAsPerGuide.Add And CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.DeleteAllColumns()
                End If
            ElseIf VBelt.NumberOfPullys = 3 Then
                ' All five input flags must be Add and all three corrected flags DoNotAdd before
                ' the headers are dropped. If any one of them differs, at least one row was built
                ' above and the columns stay.
                If TransmissionRatioFlag_1_2 = AddAsPerGuide.Add And TransmissionRatioFlag_1_3 = AddAsPerGuide.Add And
                    CenterDistanceFlag_1_2 = AddAsPerGuide.Add And CenterDistanceFlag_1_3 = AddAsPerGuide.Add And
                    CenterDistanceFlag_2_3 = AddAsPerGuide.Add And CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd And
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd And CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters2.DeleteAllColumns()
                End If
            End If

        Catch ex As Exception

            ' The message appears only when Solid Edge could not be reached or its alerts are on,
            ' and only once. InfinityResultPresent is set after the message is shown and is also
            ' checked by BuildSELStrengthValidation, so while it stays True neither builder shows
            ' the message again.
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts = True Then
                If InfinityResultPresent = False Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If

        Finally
            ' Runs after success and after an exception alike. A partly filled grid is therefore
            ' still fitted to its content and kept to single-row selection.
            SELPulleyParameters2.BestFitAllColumns()
            SELPulleyParameters2.SingleRowSelection = True
            SELPulleyParameters2.SetDirtyCellFontType(1)
            ' Clearing the references drops this method's hold on the Solid Edge COM objects. The
            ' next build attaches again through GetObject.
            objApplication = Nothing
            doc = Nothing
            itemIndex = Nothing
            dispFormat = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the strength grid as a fixed table of five labelled rows with one value column.
    ''' Unlike the pulley grid, no row here depends on a flag, so all five rows are attempted on
    ''' every call.
    ''' </summary>
    Private Sub BuildSELStrengthValidation()
        Dim itemIndex As Object
        Dim ErrNumber, ErrSEF As Integer
        Dim dispFormat As Object
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' Attaches to the running Solid Edge in the same way as the pulley builder. If no
            ' instance is running, no columns are built and the Catch reports the failure.
            objApplication = GetObject(, "SolidEdge.Application")
            ' doc is needed for three of the five values: theoretical, allowable and calculated
            ' load are formatted through its UnitsOfMeasure with unit code 26. The two factors
            ' instead use regionalObj, which swaps any localised minus sign for a plain one.
            doc = objApplication.ActiveDocument()
            If IsNothing(doc) = False Then
                doc = objApplication.ActiveDocument()
            End If

            'Delete all columns and content for the list view
            '-----------------
            SELStrengthValidation.DeleteAllColumns()
            '-----------------

            'Now we can add columns,items,subitems and rows to the list view.
            '--------------------------------------------------

            ErrSEF = 8
            ' ErrNumber is reset here because each row's SetItem below leaves it at 5.
            ErrNumber = 8198
            'Add header label (column)
            SELStrengthValidation.InsertColumn(0, SELStrengthValidation_header1, ErrNumber, SELStrengthValidation_Header1_width, 0, 0, 0, ErrSEF, dispFormat)

            ' The value column is the only data column. Each row is inserted and immediately given
            ' its value in column 1, so an exception midway keeps the rows built so far, which the
            ' Finally still fits.
            ErrSEF = 8
            ErrNumber = 8198
            'Add header label (column)
            SELStrengthValidation.InsertColumn(1, SELStrengthValidation_header2, ErrNumber, SELStrengthValidation_Header2_width, 0, 0, 0, ErrSEF, dispFormat)

            'Delete all the previous contents
            SELStrengthValidation.DeleteAllItems()

            'Add row header (item)
            '-----------------------------------------------
            itemIndex = SELStrengthValidation.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthValidation_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            '-----------------------------------------------
            ErrNumber = 5
            'Set row contents for 1st element in column
            '-----------------
            SELStrengthValidation.SetItem(itemIndex, 1, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(26, VBelt.TheoreticalLoad)), 0, 0, "", 0, 0, 0, 0, 1)

            'Add row header (item)
            '-----------------------------------------------
            itemIndex = SELStrengthValidation.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthValidation_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            '-----------------------------------------------
            ErrNumber = 5
            'Set row contents for 1st element in column
            '-----------------
            SELStrengthValidation.SetItem(itemIndex, 1, ErrNumber, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt.BeltLengthCorrectionFactor, ""))), 0, 0, "", 0, 0, 0, 0, 2)

            'Add row header (item)
            '-----------------------------------------------
            itemIndex = SELStrengthValidation.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthValidation_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            '-----------------------------------------------
            ErrNumber = 5
            'Set row contents for 1st element in column
            '-----------------
            SELStrengthValidation.SetItem(itemIndex, 1, ErrNumber, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt.BeltNumberFactor, ""))), 0, 0, "", 0, 0, 0, 0, 3)

            'Add row header (item)
            '-----------------------------------------------
            itemIndex = SELStrengthValidation.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthValidation_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            '-----------------------------------------------
            ErrNumber = 5
            'Set row contents for 1st element in column
            '-----------------
            SELStrengthValidation.SetItem(itemIndex, 1, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(26, VBelt.AllowableLoad)), 0, 0, "", 0, 0, 0, 0, 4)

            'Add row header (item)
            '-----------------------------------------------
            itemIndex = SELStrengthValidation.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthValidation_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            '-----------------------------------------------
            ErrNumber = 5
            'Set row contents for 1st element in column
            '-----------------
            SELStrengthValidation.SetItem(itemIndex, 1, ErrNumber, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(26, VBelt.CalculatedLoad)), 0, 0, "", 0, 0, 0, 0, 5)


        Catch ex As Exception
            ' Shares the once-only guard with the pulley builder. If that builder has already
            ' shown the message, a failure here stays silent.
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts = True Then
                If InfinityResultPresent = False Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If

            End If

        Finally
            ' Runs whether or not the rows were all added, fitting the columns to whatever content
            ' the grid now holds.
            SELStrengthValidation.BestFitAllColumns()
            SELStrengthValidation.SingleRowSelection = True
            SELStrengthValidation.SetDirtyCellFontType(1)
            ' Releases the Solid Edge references acquired above, so the next call attaches to the
            ' application again.
            objApplication = Nothing
            doc = Nothing
            itemIndex = Nothing
            dispFormat = Nothing
        End Try


    End Sub

End Class
End Namespace
