' Fills two Solid Edge SELECT list controls on the form from the SyncBelt model: a table of
' calculation parameters and a table of per-pulley dimensions. Both builders attach to the running
' Solid Edge instance and use its active document only to format values with its units of measure.
' Each builder clears and recreates its columns and rows, then in Finally best-fits the columns,
' turns on single-row selection and drops its COM references. Rows that offer a choice are bound
' to form-level arrays and preselect the entry matching the model, and the designation and
' tooth-count arrays grow when the model's value is missing. Optional rows appear only when their
' flag equals AddAsPerGuide.Add.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Exception
Imports System.Math
Imports System.Windows.Forms
Imports System.IO

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form
    '-----------------------------------------------------------------------------------------------------
    'Private fields for SELECT List Control
    '-----------------------------------------------------------------------------------------------------

    '----------------------------------------------------------------------------------------------------------
    Private Sub buildSELCalculationParameters()
        ' Item holds the row handle returned by each InsertItem, and the SetItem call that follows
        ' fills column 1 of that same row.
        Dim Item As Object
        Dim MaskEnum As Integer
        Dim mask As Integer
        Dim ColumnItem As Object
        Dim _Application As SolidEdge.Framework.Interop.Application
        '---------------------------------------------------------------------------------------------------
        'Variables for SolidEdge UOM
        Dim oSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' Any exception in the build goes to Catch, and Finally runs after both Exit Sub
        ' statements, so column fitting happens even on failure.
        Try
            '---------------------------------------------------------------------------------------------------
            'Get solid Edge application and doc file
            '----------------------------------------------------------------------------------------------------
            _Application = GetObject(, "SolidEdge.Application")

            ' The GetObject call above attaches to an already running Solid Edge and raises an
            ' error when none is running, which leaves _Application Nothing. ActiveDocument may be
            ' Nothing without an error here, but any later FormatUnit call then throws and lands
            ' in Catch.
            oSEDoc = _Application.ActiveDocument

            If Not IsNothing(oSEDoc) Then
                oSEDoc = _Application.ActiveDocument
            End If

            '----------------------------------------------------------------------------------------------------
            'Assign Sync Belt
            '----------------------------------------------------------------------------------------------------
            With SELCalculationParameters
                '-----------------------------------------------------------------------------------------------------------------------------
                'Delete all items
                '-----------------------------------------------------------------------------------------------------------------------------
                .DeleteAllColumns()
                '-----------------------------------------------------------------------------------------------------------------------------
                'Setup columns
                '-----------------------------------------------------------------------------------------------------------------------------
                MaskEnum = 8
                mask = 8198
                ' Deleting every column first makes the build repeatable. Column 0 receives each
                ' row's label from InsertItem and column 1 receives the value from SetItem.
                .InsertColumn(0, SELCalculationParameters_header1, mask, SELCalculationParameters_Header1_width, 0, 0, 0, MaskEnum, ColumnItem)
                MaskEnum = 0
                mask = 8198
                .InsertColumn(1, SELCalculationParameters_header2, mask, SELCalculationParameters_Header2_width, 0, 0, 0, MaskEnum, ColumnItem)
                .DeleteAllItems()
                '------------------------------------------------------------------------------------------------------------------------------------------------
                'Populate columns
                '------------------------------------------------------------------------------------------------------------------------------------------------
                Dim i_array As Integer
                ' Section is not searched for but used directly as the selected index into
                ' ArraySection, so it must lie between 0 and UBound(ArraySection).
                i_array = SyncBelt.Section

                Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                mask = 6149
                ' The last SetItem argument equals the numeric suffix of the row label, from row1
                ' giving 1 up to row10 giving 10. It is kept even when optional rows are skipped,
                ' so the numbers need not be consecutive.
                .SetItem(Item, 1, mask, 0, 0, ArraySection, 0, 0, "", 0, 0, 2, i_array, 1)

                Dim jj As Integer

                ' Finds the position of the stored pulley count in ArrayNumOfPullys, and the first
                ' equal entry wins.
                For jj = 0 To UBound(ArrayNumOfPullys)
                    If ArrayNumOfPullys(jj) = SyncBelt.NumberOfPullys Then
                        i_array = jj
                        Exit For
                    End If
                Next

                Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                mask = 6157
                ' In edit mode the pulley-count cell gets the values 8 and 0 that the pitch-length
                ' and service-factor rows also use, instead of 0 and 2 as in the other list rows.
                If EditFlag = True Then
                    .SetItem(Item, 1, mask, 8, 0, ArrayNumOfPullys, 0, 0, "", 0, 0, 0, i_array, 2)
                Else
                    .SetItem(Item, 1, mask, 0, 0, ArrayNumOfPullys, 0, 0, "", 0, 0, 2, i_array, 2)
                End If

                If AdjustCenterDistanceFlag = AddAsPerGuide.Add Then
                    ' AdjustCenterDistance, like Section, is taken directly as an index into
                    ' ArrayAdjustCenterDistance.
                    i_array = SyncBelt.AdjustCenterDistance

                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    mask = 6149
                    .SetItem(Item, 1, mask, 0, 0, ArrayAdjustCenterDistance, 0, 0, "", 0, 0, 2, i_array, 3)

                End If

                If PowerFlag = AddAsPerGuide.Add Then
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    mask = 5
                    ' Power, speed and torque become display text through the active document's
                    ' UnitsOfMeasure.FormatUnit, each with its own unit-type code, so they follow
                    ' that document's unit settings.
                    .SetItem(Item, 1, mask, 0, 0, CStr(oSEDoc.UnitsOfMeasure.FormatUnit(48, SyncBelt.Power)), 0, 0, "", 0, 0, 0, 0, 4)
                End If

                If SpeedFlag = AddAsPerGuide.Add Then
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    mask = 5
                    .SetItem(Item, 1, mask, 0, 0, CStr(oSEDoc.UnitsOfMeasure.FormatUnit(12, SyncBelt.Speed)), 0, 0, "", 0, 0, 0, 0, 5)

                End If
                If TorqueFlag = AddAsPerGuide.Add Then
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    mask = 5
                    .SetItem(Item, 1, mask, 0, 0, CStr(oSEDoc.UnitsOfMeasure.FormatUnit(59, SyncBelt.Torque)), 0, 0, "", 0, 0, 0, 0, 6)
                End If
                Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                mask = 5
                ' Efficiency is written with CStr alone, so it is not unit-formatted and follows
                ' the current culture's number format.
                .SetItem(Item, 1, mask, 0, 0, CStr(SyncBelt.Efficiency), 0, 0, "", 0, 0, 0, 0, 7)
                If BeltDesignationFlag = AddAsPerGuide.Add Then
                    Dim Arraybd As Integer
                    ' The first match wins. With no match, the stored designation is appended
                    ' to the list and selected.
                    For Arraybd = 0 To UBound(ArrayBeltDesignation)
                        If ArrayBeltDesignation(Arraybd) = SyncBelt.BeltDesignation Then
                            i_array = Arraybd
                            Exit For
                        End If
                    Next
                    ' When the loop ends without Exit For, Arraybd is one past UBound. For
                    ' example, five entries 0 to 4 and no match leave Arraybd = 5, so ReDim
                    ' Preserve grows the array to six entries and the new last entry is selected.
                    ' The appended value stays in the form's array for later builds.
                    If Arraybd > UBound(ArrayBeltDesignation) Then
                        ReDim Preserve ArrayBeltDesignation(Arraybd)
                        ArrayBeltDesignation(Arraybd) = CStr(SyncBelt.BeltDesignation)
                        i_array = Arraybd
                    End If
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    mask = 6149
                    .SetItem(Item, 1, mask, 0, 0, ArrayBeltDesignation, 0, 0, "", 0, 0, 2, i_array, 10)
                End If
                If BeltPitchLengthFlag = AddAsPerGuide.Add Then
                    ' Pitch length is recomputed from the designation and written back to the
                    ' model on each build, for example designation 500 gives 500 * 2.54 / 1000 =
                    ' 1.27. When this row is not shown, the model keeps its earlier value.
                    SyncBelt.BeltPitchLength = SyncBelt.BeltDesignation * 2.54 / 1000
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    mask = 13
                    ' The length is formatted with the model's LengthPrecision, so the number of
                    ' decimals shown follows SyncBelt.UOM.
                    .SetItem(Item, 1, mask, 8, 0, CStr(oSEDoc.UnitsOfMeasure.FormatUnit(1, SyncBelt.BeltPitchLength, SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 8)
                End If

                Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                mask = 13
                ' ServiceFactor, like Efficiency, is converted with plain CStr and is not
                ' unit-formatted.
                .SetItem(Item, 1, mask, 8, 0, CStr(SyncBelt.ServiceFactor), 0, 0, "", 0, 0, 0, 0, 9)

            End With
            Exit Sub
        Catch
            ' The generic message appears when Solid Edge alerts are on or the application could
            ' not be reached. Otherwise the failure is silent and the table keeps whatever rows
            ' were added before the error.
            If _Application Is Nothing OrElse _Application.DisplayAlerts = True Then
                MsgBox(errGeneric, vbInformation, Me.Text)
            End If
            Exit Sub
        Finally
            ' This runs after either Exit Sub, so a partly built table is still fitted and set to
            ' single-row selection. Clearing the locals drops the references to the Solid Edge
            ' objects.
            SELCalculationParameters.BestFitAllColumns()
            SELCalculationParameters.SingleRowSelection = True
            SELCalculationParameters.SetDirtyCellFontType(1)
            _Application = Nothing
            oSEDoc = Nothing
            Item = Nothing
            ColumnItem = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Builds the per-pulley table, where column 0 holds the row labels and each pulley gets its
    ''' own column, so the column count follows SyncBelt.NumberOfPullys.
    ''' </summary>
    Private Sub BuildPulleyDimensions1()
        Dim Item As Object
        Dim MaskEnum As Integer
        Dim mask As Integer
        Dim ColumnItem As Object
        Dim index As Integer
        Dim _Application As SolidEdge.Framework.Interop.Application
        ' i walks the pulleys and their columns, j searches the tooth list, and k records whether
        ' that search found a match (1) or not (0).
        Dim i, j As Integer, k As Integer
        '---------------------------------------------------------------------------------------------------
        'Variables for SolidEdge UOM
        Dim oSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            '---------------------------------------------------------------------------------------------------
            'Get solid Edge application and doc file
            '----------------------------------------------------------------------------------------------------
            _Application = GetObject(, "SolidEdge.Application")
            ' This is the same attach as in buildSELCalculationParameters. With no active
            ' document, the FormatUnit call in the mounting hole row throws and Catch handles it.
            oSEDoc = _Application.ActiveDocument
            If Not IsNothing(oSEDoc) Then
                oSEDoc = _Application.ActiveDocument
            End If
            '----------------------------------------------------------------------------------------------------
            'Assign Sync Belt
            '----------------------------------------------------------------------------------------------------
            With SELPulleyDimensions1
                '-----------------------------------------------------------------------------------------------------------------------------
                'Delete all items
                '-----------------------------------------------------------------------------------------------------------------------------
                .DeleteAllColumns()
                '-----------------------------------------------------------------------------------------------------------------------------
                'Setup columns
                '-----------------------------------------------------------------------------------------------------------------------------
                MaskEnum = 8
                mask = 8198
                .InsertColumn(0, SELPulleyDimensions1_header1, mask, SELPulleyDimensions1_Header1_width, 0, 0, 0, MaskEnum, ColumnItem)

                ' Pulley columns are numbered from 1, so three pulleys give headers ending in " 1"
                ' to " 3" at positions 1 to 3. Zero pulleys leave only the label column.
                For i = 1 To SyncBelt.NumberOfPullys
                    MaskEnum = 0
                    mask = 8198
                    .InsertColumn(i, SELPulleyDimensions1_header2 & " " & i, mask, SELPulleyDimensions1_Header2_width, 0, 0, 0, MaskEnum, ColumnItem)
                Next
                .DeleteAllItems()
                '------------------------------------------------------------------------------------------------------------------------------------------------
                'Populate columns
                '------------------------------------------------------------------------------------------------------------------------------------------------
                Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions1_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                mask = 6157
                ' Every pulley cell of the teeth row is first filled with an empty entry, so
                ' pulleys without an Add flag, and any pulley past the third, keep a blank cell.
                For i = 0 To SyncBelt.NumberOfPullys - 1
                    .SetItem(Item, CShort(i + 1), mask, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 1)
                Next
                'Populate columns
                '------------------------------------------------------------------------------------------------------------------------------------------------
                For i = 0 To SyncBelt.NumberOfPullys - 1
                    ' k is reset for each pulley so that a match found for one pulley does not
                    ' suppress the append for the next.
                    k = 0

                    ' Tooth counts below the first list entry are raised to it and written back
                    ' into the model, so building the table can change SyncBelt.Item(i).
                    If SyncBelt.Item(i).NumberOfTeeth < ArrayNoOfTeeths(0) Then
                        SyncBelt.Item(i).NumberOfTeeth = ArrayNoOfTeeths(0)
                    End If

                    For j = 0 To UBound(ArrayNoOfTeeths)
                        If ArrayNoOfTeeths(j) = SyncBelt.Item(i).NumberOfTeeth Then
                            index = j
                            k = 1
                            Exit For
                        End If
                    Next
                    ' As with belt designations, a full loop leaves j at UBound + 1. For example,
                    ' 20 entries and no match give j = 20, the array grows to 21 entries and index
                    ' points at the new one. Because ArrayNoOfTeeths is shared, a count appended
                    ' for one pulley is matched directly for the next.
                    If k = 0 Then
                        ReDim Preserve ArrayNoOfTeeths(j)
                        ArrayNoOfTeeths(j) = CStr(SyncBelt.Item(i).NumberOfTeeth)
                        index = j
                    End If
                    ' Only the first three pulleys have their own flag, and each of these calls
                    ' replaces the blank cell in column i + 1 with the tooth list, preselecting
                    ' index.
                    If NoOfTeethOnPulleyFlag_1 = AddAsPerGuide.Add And i = 0 Then
                        .SetItem(Item, CShort(i + 1), mask, 0, 0, ArrayNoOfTeeths, 0, 0, "", 0, 0, 3, index, 1)
                    End If
                    If NoOfTeethOnPulleyFlag_2 = AddAsPerGuide.Add And i = 1 Then
                        .SetItem(Item, CShort(i + 1), mask, 0, 0, ArrayNoOfTeeths, 0, 0, "", 0, 0, 3, index, 1)
                    End If

                    If NoOfTeethOnPulleyFlag_3 = AddAsPerGuide.Add And i = 2 Then
                        .SetItem(Item, CShort(i + 1), mask, 0, 0, ArrayNoOfTeeths, 0, 0, "", 0, 0, 3, index, 1)
                    End If
                Next



                'Now add stuff that is user defined
                '--------------------------------------------
                Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions1_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                mask = 13
                For i = 0 To SyncBelt.NumberOfPullys - 1
                    ' Mounting hole diameters use the same length unit code and precision as the
                    ' belt pitch length, one cell per pulley, with CShort(i) indexing the model's
                    ' pulley items.
                    .SetItem(Item, CShort(i + 1), mask, 0, 0, CStr(oSEDoc.UnitsOfMeasure.FormatUnit(1, SyncBelt.Item(CShort(i)).MountingHoleDia, SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                Next

            End With
            Exit Sub
        Catch excep As Exception
            If _Application Is Nothing OrElse _Application.DisplayAlerts = True Then
                MsgBox(errGeneric, vbInformation, Me.Text)
            End If
            Exit Sub
        Finally
            ' As in the parameter table, fitting and selection settings run even after a failed
            ' build, and the Solid Edge references are released.
            SELPulleyDimensions1.BestFitAllColumns()
            SELPulleyDimensions1.SingleRowSelection = True
            SELPulleyDimensions1.SetDirtyCellFontType(1)
            _Application = Nothing
            oSEDoc = Nothing
            Item = Nothing
            ColumnItem = Nothing
        End Try
    End Sub
End Class
End Namespace
