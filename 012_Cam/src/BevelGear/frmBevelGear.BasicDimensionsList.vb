' Fills the SELBasicDimensions list control on the bevel gear form with a table of computed gear
' dimensions. The table has one row per quantity and one value column each for the ...P and ...G
' members. The method attaches to the running Solid Edge instance and clears and rebuilds the
' columns and rows. It then formats each length through the active document's units of measure and
' the two tooth-count rows as plain numbers. The values and labels are read from members outside
' this file as they stand when the method runs, and the Finally block always fits the columns and
' resets the selection and font settings.
Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the table from scratch on each call. Exceptions raised in the Try block are handled
    ''' here rather than passed to the caller.
    ''' </summary>
    Private Sub buildSEBasicDimensions()
        Dim oApp As SolidEdge.Framework.Interop.Application
        Dim oActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim k2 As Object
        Try
            ' GetObject with an empty path attaches to an already running Solid Edge instance
            ' rather than starting one. If none is running it raises an error, oApp stays Nothing,
            ' and the Catch block shows the message.
            oApp = GetObject(, "SolidEdge.Application")

            oActiveDoc = oApp.ActiveDocument

            ' Columns and items are both cleared before they are recreated, so calling this again
            ' replaces the table instead of appending a second set of columns or rows.
            SELBasicDimensions.DeleteAllColumns()

            Dim j2 As Integer = 8
            ' Three columns are created. The label passed to each InsertItem fills the first
            ' column, and columns 1 and 2 take the values set by SetItem below. Header texts and
            ' widths come from members outside this file, and 8198 and the other numeric arguments
            ' are passed as they stand.
            SELBasicDimensions.InsertColumn(0, SELBasicDimensions_header1, 8198, SELBasicDimensionsHeader1width, 0, 0, 0, j2, Nothing)
            j2 = 8
            SELBasicDimensions.InsertColumn(1, SELBasicDimensions_header2, 8198, SELBasicDimensionsHeader2width, 0, 0, 0, j2, Nothing)
            j2 = 8
            SELBasicDimensions.InsertColumn(2, SELBasicDimensions_header3, 8198, SELBasicDimensionsHeader3width, 0, 0, 0, j2, Nothing)

            SELBasicDimensions.DeleteAllItems()

            ' Each row follows the same pattern. InsertItem appends a labelled row at the end and
            ' returns a handle kept in k2. The two SetItem calls then use that handle to fill
            ' column 1 with the ...P value and column 2 with the ...G value. The last SetItem
            ' argument counts up with the row, from 1 for this row to 10 for the last.
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row1, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            ' Lengths are formatted by the active document's UnitsOfMeasure.FormatUnit at
            ' BevelGear.UOM.LengthPrecision, so the text follows the document's unit settings
            ' rather than a fixed unit.
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.BaseDiameterP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 1)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.BaseDiameterG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 1)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row2, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.OutsideDiameterP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 2)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.OutsideDiameterG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 2)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row3, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.PitchDiameterP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 3)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.PitchDiameterG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 3)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row4, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.WorkPitchDiameterP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 4)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.WorkPitchDiameterG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 4)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row5, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.RootDiameterP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 5)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.RootDiameterG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 5)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row6, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordalThicknessP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 6)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordalThicknessG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 6)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row7, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordLengthP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 7)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ChordLengthG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 7)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row8, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ToothThicknessP, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 8)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, oActiveDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.ToothThicknessG, BevelGear.UOM.LengthPrecision), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 8)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row9, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            ' The two tooth-count rows are not lengths, so they skip unit formatting. They use
            ' regionalObj.FormatNumber, with Convert_LocalisedNegativeSignToMinus applied to the
            ' formatted text.
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ComparativeNumOfTeethP, "")), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 9)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.ComparativeNumOfTeethG, "")), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 9)
            k2 = SELBasicDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVI_Last, 1, SELBasicDimensions_row10, 0, 0, 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 0)
            SELBasicDimensions.SetItem(k2, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.EquivalentNumOfTeethP, "")), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 10)
            SELBasicDimensions.SetItem(k2, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.EquivalentNumOfTeethG, "")), 0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 10)

        Catch ex As Exception
            ' A failure partway leaves the rows filled so far in place. The warning appears when
            ' Solid Edge could not be reached or its alerts are enabled.
            If oApp Is Nothing OrElse oApp.DisplayAlerts = True Then
                ' InfinityResultPresent limits the message to one showing. Once it is set, later
                ' failures stay silent until other code clears it.
                If InfinityResultPresent = False Then
                    MsgBox(errCheckInput, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' Runs after success or failure, so the columns are fitted to whatever rows were
            ' written, even a partly filled table.
            SELBasicDimensions.BestFitAllColumns()
            SELBasicDimensions.SingleRowSelection = True
            SELBasicDimensions.SetDirtyCellFontType(1)

            ' Clearing the locals drops this method's references to the Solid Edge objects and the
            ' row handle.
            oApp = Nothing
            oActiveDoc = Nothing
            k2 = Nothing
        End Try


    End Sub

End Class
End Namespace
