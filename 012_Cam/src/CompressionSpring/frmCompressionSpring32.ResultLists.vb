' Fills two two-column result grids on the compression spring form with computed spring values.
' Each value is formatted either through the units of measure of the running Solid Edge active
' document or through the regional number helper. Both methods follow the same order: attach to
' Solid Edge, rebuild the columns, clear the rows, then add label/value rows, some of them only
' when a form-level flag allows. Any failure shows one generic message, guarded by the shared
' InfinityResultPresent field. A Finally block always resizes the columns and restores the
' selection and font settings, so a grid that was only partly filled is still laid out.
#Region "Imports"
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports SEERModel

#End Region

Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region "Declarations"


#End Region

#Region "Methods"
    ''' <summary>
    ''' Rebuilds the SELStrengths grid from the computed values on CompressionSpring. Twelve rows
    ''' are always written, and the active coil row is the only optional one. Length values go
    ''' through Solid Edge FormatUnit with the length precision. Stress values go through FormatUnit
    ''' with a different unit code and no precision argument. Unitless values go through the
    ''' regional number helper.
    ''' </summary>
    Private Sub buildSELStrengths()

        Dim HdrIndex As Object
        Dim ItemIndex As Object
        Dim HdrFmt As Integer
        Dim objSolidEdge As SolidEdge.Framework.Interop.Application
        Dim objSolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' Attaches to an already running Solid Edge instance rather than starting one. If none
            ' is running, GetObject raises, objSolidEdge stays Nothing, and the Catch block shows
            ' no message. The active document is needed only for its UnitsOfMeasure.
            objSolidEdge = GetObject(Nothing, "SolidEdge.Application")
            objSolidEdgeDocument = objSolidEdge.ActiveDocument

            ' Columns are deleted and inserted again on every call, so calling the method
            ' repeatedly never stacks extra columns.
            SELStrengths.DeleteAllColumns()

            HdrFmt = 8
            ' Column 0 holds the row labels and column 1 the values. Both headers and widths come
            ' from form fields.
            SELStrengths.InsertColumn(0, SELStrengths_header1, 8198, SELStrengthsHeader1width, 0, 0, 0, HdrFmt, HdrIndex)
            HdrFmt = 8
            SELStrengths.InsertColumn(1, SELStrengths_header2, 8198, SELStrengthsHeader2width, 0, 0, 0, HdrFmt, HdrIndex)

            ' Old rows are cleared after the columns are rebuilt, so each call shows only the
            ' current results.
            SELStrengths.DeleteAllItems()
            SELStrengths.SingleRowSelection = True

            ' Each row is made in two steps. InsertItem places the label in column 0 and returns
            ' the item handle. SetItem then uses that handle to write the formatted value into
            ' column 1. The final SetItem argument is the row's own number, so numbers skip
            ' wherever a row is left out.
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' Length values pass CompressionSpring.UOM.LengthPrecision, so the number of decimals
            ' follows the spring's unit settings, and the unit text comes from the active Solid
            ' Edge document.
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                       CompressionSpring.PitchOfUnloadedSspring, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                       CompressionSpring.DeflectionAtPreload, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 2)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                       CompressionSpring.TotalDeflection, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' This value has no Solid Edge unit. It is formatted by the regional helper, and any
            ' localised negative sign is then replaced by a plain minus sign.
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(CompressionSpring.SpringConstant, "")), 0, 0, "", 0, 0, 0, 0, 4)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(CompressionSpring.WahlsStressFactor, "")), 0, 0, "", 0, 0, 0, 0, 5)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' The stress rows use a different FormatUnit unit code than the length rows and pass
            ' no precision, so Solid Edge's own formatting for that unit applies.
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                                       CompressionSpring.ShearStressAtPreload), 0, 0, "", 0, 0, 0, 0, 6)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                                       CompressionSpring.ShearStressAtAppliedLoad), 0, 0, "", 0, 0, 0, 0, 7)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                                       CompressionSpring.TensileStrength), 0, 0, "", 0, 0, 0, 0, 8)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(27,
                                                                                                       CompressionSpring.PermissibleShearStress), 0, 0, "", 0, 0, 0, 0, 9)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                        CompressionSpring.SolidLength, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 10)
            ' The active coil row is added only when ActiveCoilFlag equals DoNotAddRow. For
            ' example, when the flag has any other value the grid shows 12 rows, and the stored
            ' row numbers jump from 10 to 12.
            If ActiveCoilFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row11, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(CompressionSpring.ActiveCoilsResult, "")), 0, 0, "", 0, 0, 0, 0, 11)
            End If
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row12, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                       CompressionSpring.SpaceBetweenActiveCoils, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 12)
            ItemIndex = SELStrengths.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengths_row13, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' The buckle check value is shown as text looked up from ArrayBuckleCheckGuide at the
            ' integer value of BuckleCheckGuide. If that lookup fails, execution moves to Catch,
            ' and the rows already added stay in place.
            SELStrengths.SetItem(ItemIndex, 1, 5, 0, 0, ArrayBuckleCheckGuide(CInt(CompressionSpring.BuckleCheckGuide)), 0, 0, "", 0, 0, 0, 0, 13)

        Catch ex As Exception
            ' The message appears only when Solid Edge was reached and has alerts enabled, and
            ' only if no earlier failure has already shown one. Setting InfinityResultPresent
            ' silences later failures in both methods until other code clears it.
            If objSolidEdge IsNot Nothing AndAlso objSolidEdge.DisplayAlerts AndAlso Not InfinityResultPresent Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
                InfinityResultPresent = True
            End If

        Finally
            ' Runs on success and on failure alike, so the columns are always fitted to whatever
            ' rows were written.
            SELStrengths.BestFitAllColumns()
            SELStrengths.SingleRowSelection = True
            SELStrengths.SetDirtyCellFontType(1)

            ' Releases the references to the Solid Edge objects held by this method.
            objSolidEdge = Nothing
            objSolidEdgeDocument = Nothing

            HdrIndex = Nothing
            ItemIndex = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the SELResultDimensions grid from CompressionSpring results. Almost every row is
    ''' gated by its own flag and is added only when that flag equals DoNotAddRow. Diameters and
    ''' lengths go through FormatUnit with the length precision, loads use another unit code, and
    ''' the spring index uses the regional number helper. Row numbers 6, 7, 12 and 13 are never
    ''' written here, so the stored numbers have gaps even when every row is shown.
    ''' </summary>
    Public Sub buildSELResultDimensions()

        Dim HdrIndex As Object
        Dim ItemIndex As Object
        Dim HdrFmt As Integer
        Dim objSolidEdge As SolidEdge.Framework.Interop.Application
        Dim objSolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            objSolidEdge = GetObject(Nothing, "SolidEdge.Application")
            objSolidEdgeDocument = objSolidEdge.ActiveDocument

            ' Like the strengths grid, the columns and rows are rebuilt from scratch, so this
            ' method can be called again after each recalculation.
            SELResultDimensions.DeleteAllColumns()

            'insert column header for first and second column
            HdrFmt = 8
            SELResultDimensions.InsertColumn(0, SELResultDimensions_header1, 8198, SELResultDimensionsHeader1width, 0, 0, 0, HdrFmt, HdrIndex)

            HdrFmt = 8
            SELResultDimensions.InsertColumn(1, SELResultDimensions_header2, 8198, SELResultDimensionsHeader2width, 0, 0, 0, HdrFmt, HdrIndex)

            SELResultDimensions.DeleteAllItems()

            SELResultDimensions.SingleRowSelection = True

            ' Each diameter and length row is checked separately, so any mix of rows can appear.
            ' For example, if only WireDiaFlag and MeanDiameterFlag equal DoNotAddRow, the
            ' diameter rows written are row 1 and row 4.
            If WireDiaFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.WireDiaResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)
            End If
            If SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(CompressionSpring.SpringIndexResult, "")), 0, 0, "", 0, 0, 0, 0, 2)
            End If
            If OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.OutsideDiameterResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)
            End If
            If MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.MeanDiameterResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)
            End If
            If InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.InsideDiameterResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)
            End If
            ' The unloaded length row uses label row8 and stores 8, continuing the same numbering
            ' as its label.
            If UnloadedLengthFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.UnloadedLengthResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 8)
            End If
            ' When AssemblyDimensionsInputsFlag is 0, the three length rows (9, 10 and 11) each
            ' depend on their own flag. For any other value, all three are always written, and
            ' those flags are ignored.
            If AssemblyDimensionsInputsFlag = 0 Then
                If LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow Then
                    ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                               CompressionSpring.LengthAtAppliedLoadResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 9)
                End If
                If LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow Then
                    ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                               CompressionSpring.LengthAtPreloadResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 10)
                End If
                If RequiredCompressionFlag = AddRowAsPerGuide.DoNotAddRow Then
                    ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row11, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                               CompressionSpring.RequiredCompressionResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 11)
                End If
            Else
                ' This branch writes the same three rows, with the same labels and formatting as
                ' the flag-gated branch above, but without checking any flag.
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.LengthAtAppliedLoadResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 9)
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.LengthAtPreloadResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 10)
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row11, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1,
                                                                                                           CompressionSpring.RequiredCompressionResult, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 11)
            End If
            ' The load rows use a different FormatUnit unit code than the lengths and pass no
            ' precision argument. Each load row depends only on its own flag, whatever the
            ' assembly dimensions setting.
            If PreloadFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row14, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(26,
                                                                                                               CompressionSpring.PreloadResult), 0, 0, "", 0, 0, 0, 0, 14)
            End If
            If AppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow Then
                ItemIndex = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row15, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELResultDimensions.SetItem(ItemIndex, 1, 5, 0, 0, objSolidEdgeDocument.UnitsOfMeasure.FormatUnit(26,
                                                                                                               CompressionSpring.AppliedLoadResult), 0, 0, "", 0, 0, 0, 0, 15)
            End If

        Catch ex As Exception
            ' This check matches the strengths grid. Both methods share InfinityResultPresent, so
            ' at most one generic message appears across the two grids until other code resets the
            ' field.
            If objSolidEdge IsNot Nothing AndAlso objSolidEdge.DisplayAlerts AndAlso Not InfinityResultPresent Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
                InfinityResultPresent = True
            End If

        Finally
            ' The layout is always restored, even after a failure part-way through, so a partly
            ' filled grid is still fitted and keeps single-row selection.
            SELResultDimensions.BestFitAllColumns()
            SELResultDimensions.SingleRowSelection = True
            SELResultDimensions.SetDirtyCellFontType(1)
            ' Releases the references to the Solid Edge application and document used for unit
            ' formatting.
            objSolidEdge = Nothing
            objSolidEdgeDocument = Nothing

            HdrIndex = Nothing
            ItemIndex = Nothing
        End Try
    End Sub

#End Region

End Class
End Namespace
