' Rebuilds the two-column result list on the extension spring form from the computed spring
' results, attaching to the running Solid Edge instance so that lengths and forces are formatted
' in the active document's units. The one method clears the list's columns and rows, re-creates a
' label column and a value column, then inserts one row per result, each block checking its own
' flag. For each row, the number passed as the last argument of SetItem runs from 1 to 15 and
' follows the row's position in the full list. A failure anywhere in the build shows a generic
' message at most once, guarded by a shared flag. The Finally block re-fits the columns and
' restores the selection and font settings even when only some rows were added.
Option Strict Off
Option Explicit On
Imports SolidEdge.Framework.Interop

Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A row is added only when its flag equals AddRowAsPerGuide.DoNotAddRow. The one exception is
    ''' the hook height factor row, which is added on every call. The order of the blocks below sets
    ''' the order of the InsertItem calls.
    ''' </summary>
    Sub buildSELResultDimensions()

        Dim item As Object
        Dim colOrder As Integer
        ' This is never assigned, so both InsertColumn calls pass Nothing as the format argument.
        Dim nullFormat As Object

        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SEDoc As SolidEdgeDocument
        Try
            ' GetObject with an empty path attaches to an already running instance. If none is
            ' running it raises, and control jumps to Catch with SEApp still Nothing, so the
            ' message can be shown.
            SEApp = GetObject(, "SolidEdge.Application") ' 'Attach to the active copy of Solid Edge
            ' SEDoc is only used for its UnitsOfMeasure. If there is no active document, the first
            ' FormatUnit call fails, and any row label already inserted stays in the list.
            SEDoc = SEApp.ActiveDocument

            ' The columns are removed before being re-created, so repeated calls do not stack
            ' extra columns.
            Call SELResultDimensions.DeleteAllColumns()

            colOrder = 8
            Call SELResultDimensions.InsertColumn(0, SELResultDimensions_header1, 8198, SELResultDimensionsHeader1width, 0, 0, 0, colOrder, nullFormat)
            colOrder = 8
            ' The two InsertColumn calls differ only in index, header text and width.
            Call SELResultDimensions.InsertColumn(1, SELResultDimensions_header2, 8198, SELResultDimensionsHeader2width, 0, 0, 0, colOrder, nullFormat)

            ' Old rows are cleared after the columns are rebuilt, so every call starts from an
            ' empty list.
            Call SELResultDimensions.DeleteAllItems()
            SELResultDimensions.SingleRowSelection = True

            If (WireDiaFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row1, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                ' Length results use FormatUnit with unit type 1 and the shared LengthPrecision.
                ' The displayed text therefore follows the document's length units, not the raw
                ' stored value.
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WireDiaResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 1)
            End If

            If (FreelengthFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row2, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.FreelengthResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 2)
            End If

            If (SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row3, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                ' The spring index is formatted as a plain number through regionalObj rather than
                ' document units. The localised negative sign is then replaced with a minus sign.
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(ExtensionSpring.SpringIndexResult, "")), 0, 0, "", 0UI, 0UI, 0, 0, 3)
            End If

            If (OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row4, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.OutsideDiameterResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 4)
            End If

            If (MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row5, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MeanDiameterResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 5)
            End If

            If (InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row6, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.InsideDiameterResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 6)
            End If

            ' When AssemblyDimensionsInputsFlag is 0, the three rows below follow their own flags.
            ' For any other value, the Else branch adds all three unconditionally. For example,
            ' with the input flag at 1, rows 7, 8 and 9 appear even if LengthAtPreloadFlag would
            ' exclude row 8.
            If (AssemblyDimensionsInputsFlag = 0) Then
                If (LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow) Then
                    item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row7, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                    Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtAppliedLoadResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 7)
                End If

                If (LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow) Then
                    item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row8, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                    Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtPreloadResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 8)
                End If

                If (WorkingDeflectionFlag = AddRowAsPerGuide.DoNotAddRow) Then
                    item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row9, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                    Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WorkingDeflectionResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 9)
                End If
            Else
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row7, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtAppliedLoadResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 7)
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row8, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtPreloadResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 8)
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row9, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WorkingDeflectionResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 9)
            End If

            If (MinimumForceFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row10, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                ' Forces use unit type 26 and, unlike the length rows, no precision argument.
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MinimumForceResult), 0, 0, "", 0UI, 0UI, 0, 0, 10)
            End If

            If (MaximumForceFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row11, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MaximumForceResult), 0, 0, "", 0UI, 0UI, 0, 0, 11)
            End If

            If (TotalCoilsFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row12, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                ' Total coils go through the same regional number formatting as the spring index,
                ' not through document units.
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(ExtensionSpring.TotalCoilsResult, "")), 0, 0, "", 0UI, 0UI, 0, 0, 12)
            End If

            ' This row has no flag check, so the hook height factor is listed on every successful
            ' build.
            item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row13, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
            Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(ExtensionSpring.HookHeightFactorResult, "")), 0, 0, "", 0UI, 0UI, 0, 0, 13)

            If (HookHeightFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row14, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.HookHeightResult, ExtensionSpring.UOM.LengthPrecision), 0, 0, "", 0UI, 0UI, 0, 0, 14)
            End If

            If (HookTypeFlag = AddRowAsPerGuide.DoNotAddRow) Then
                item = SELResultDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELResultDimensions_row15, 0, 0, 0, 0, "", 0UI, 0UI, 0, 0, 0)
                ' The hook type text comes from ArrayHookType indexed by HookTypeResult. An index
                ' outside the array raises and lands in Catch, after the row label is already
                ' inserted.
                Call SELResultDimensions.SetItem(item, 1, 5, 0, 0, ArrayHookType(ExtensionSpring.HookTypeResult), 0, 0, "", 0UI, 0UI, 0, 0, 15)
            End If


        Catch
            ' The message appears only if Solid Edge could not be reached or its alerts are on. It
            ' also requires InfinityResultPresent to be False. Setting that flag to True keeps
            ' later failing rebuilds silent until something sets it back to False.
            If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
                If (InfinityResultPresent = False) Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' This runs after an error as well, so a partly filled list still gets fitted columns,
            ' single-row selection and the dirty-cell font setting.
            Call SELResultDimensions.BestFitAllColumns()
            SELResultDimensions.SingleRowSelection = True
            Call SELResultDimensions.SetDirtyCellFontType(1)

            ' Clearing the local references drops this method's hold on the Solid Edge COM objects
            ' once the list is built.
            SEApp = Nothing
            SEDoc = Nothing
            item = Nothing
            nullFormat = Nothing
        End Try
    End Sub
End Class
End Namespace
