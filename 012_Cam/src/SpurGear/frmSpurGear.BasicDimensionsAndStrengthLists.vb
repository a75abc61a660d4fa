' Fills two three-column grids on the spur gear form with results already stored in SpurGear: one
' for basic dimensions and one for the strength check. Each builder attaches to the running Solid
' Edge instance through GetObject and uses the active document's UnitsOfMeasure to turn numbers
' into display strings. It then deletes and reinserts every column and row, adding some rows only
' when settings in SpurGear.Guide or ContactStressFlag allow them. Both builders share the
' InfinityResultPresent flag, so a failure while filling either grid shows errCheckInput at most
' once while that flag stays True. Their Finally blocks fit the columns and set selection mode
' whether or not the fill succeeded.
Imports SEERCommon.Constants
Imports SEERCommon.Legacy
Imports SEERCommon.Utils
Imports SEERCommon.Utils.SESupport
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports SolidEdge.Framework.Interop

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Rebuilds the basic dimensions grid. Column 0 holds the row label, column 1 the value whose
    ''' name ends in P, and column 2 the value ending in G; every length is formatted with
    ''' SpurGear.UOM.LengthPrecision.
    ''' </summary>
    Private Sub buildSEBasicDimensions()
        'Build the SE List Control - Basic Dimensions
        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SEDoc As SolidEdgeDocument

        Dim insertFlags As Object
        Dim alignFlags As Integer

        Dim row As Object

        Try

            ' GetObject with no path attaches to an already running Solid Edge instance rather
            ' than starting one, so the form relies on Solid Edge being open.
            SEApp = GetObject(, "SolidEdge.Application")
            ' The active document's UnitsOfMeasure formats every value below, so the numbers
            ' appear in that document's units.
            SEDoc = SEApp.ActiveDocument

        'Delete all columns
        SELBasicDimensions.DeleteAllColumns()

        alignFlags = 8
        ' Columns are deleted and reinserted on every call, so the headers and widths always come
        ' from the current SELBasicDimensions header and width members.
        SELBasicDimensions.InsertColumn(0, SELBasicDimensions_header1, 8198, SELBasicDimensionsHeader1width, 0, 0, 0, alignFlags, insertFlags)
        alignFlags = 8
        SELBasicDimensions.InsertColumn(1, SELBasicDimensions_header2, 8198, SELBasicDimensionsHeader2width, 0, 0, 0, alignFlags, insertFlags)
        alignFlags = 8
        SELBasicDimensions.InsertColumn(2, SELBasicDimensions_header3, 8198, SELBasicDimensionsHeader3width, 0, 0, 0, alignFlags, insertFlags)

        'Delete all items
        SELBasicDimensions.DeleteAllItems()

        'Fill grid with items
        row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        ' The last SetItem argument matches the number in the row's label name (8 for row8 here, 9
        ' for row9 below), not the row's position in this list; row8 is the first row inserted.
        SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.BaseDiameterP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 8)
        SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.BaseDiameterG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 8)

        row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.OutsideDiameterP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)
        SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.OutsideDiameterG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)

        row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PitchDiameterP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 2)
        SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PitchDiameterG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 2)

        row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.RootDiameterP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)
        SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.RootDiameterG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)

        row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.WorkPitchDiameterP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)
        SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.WorkPitchDiameterG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)

        ' The four chordal and tooth thickness rows are added only when advanced calculations are
        ' set to No; otherwise the grid stops after the work pitch diameter row, with five rows in
        ' all.
        If SpurGear.Guide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.No Then
            row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)
            SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)

            row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessHeightP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 6)
            SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessHeightG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 6)

            ' The row9 label is inserted between row6 and row7, so the label numbers do not follow
            ' call order.
            row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalDimensionP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 9)
            SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalDimensionG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 9)

            row = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELBasicDimensions.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ToothThicknessP, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 7)
            SELBasicDimensions.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ToothThicknessG, SpurGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 7)
        End If

        Catch eB As Exception
            ' Any exception raised inside the Try lands here, including one from FormatUnit. The
            ' message appears only when Solid Edge alerts are on and no build has shown it yet,
            ' and setting the flag also silences it for the strength grid.
            If SEApp.DisplayAlerts = True Then
                If InfinityResultPresent = False Then
                    MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' This runs after success and failure alike, so even a partly filled grid gets fitted
            ' columns, single-row selection and the dirty-cell font setting.
            SELBasicDimensions.BestFitAllColumns()
            SELBasicDimensions.SingleRowSelection = True
            SELBasicDimensions.SetDirtyCellFontType(1)
            ' Clears the local references to the Solid Edge objects and the row handle before the
            ' method returns.
            SEApp = Nothing
            SEDoc = Nothing
            row = Nothing
            insertFlags = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the strength check grid in the same way as the basic dimensions grid. Loads and
    ''' stresses use FormatUnit with unit type 27 and Missing.Value in place of the optional
    ''' precision argument, while safety factors are formatted through regionalObj.
    ''' </summary>
    Private Sub buildSEStrengthCheck()
        'Build the SE List Control - Strength Check
        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SEDoc As SolidEdgeDocument

        Dim insertFlags As Object
        Dim alignFlags As Integer

        Dim row As Object

        Try

            ' Like the basic dimensions builder, this needs a running Solid Edge instance with an
            ' active document to format the values.
            SEApp = GetObject(, "SolidEdge.Application")
            SEDoc = SEApp.ActiveDocument

        'Delete all columns
        SELStrengthCheck.DeleteAllColumns()

        alignFlags = 8
        SELStrengthCheck.InsertColumn(0, SELStrengthCheck_header1, 8198, SELStrengthCheckHeader1width, 0, 0, 0, alignFlags, insertFlags)
        alignFlags = 8
        SELStrengthCheck.InsertColumn(1, SELStrengthCheck_header2, 8198, SELStrengthCheckHeader2width, 0, 0, 0, alignFlags, insertFlags)
        alignFlags = 8
        SELStrengthCheck.InsertColumn(2, SELStrengthCheck_header3, 8198, SELStrengthCheckHeader3width, 0, 0, 0, alignFlags, insertFlags)

        'Delete all items
        SELStrengthCheck.DeleteAllItems()

        'Fill grid with items
        row = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        SELStrengthCheck.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowableBendingLoadP, Missing.Value), 0, 0, "", 0, 0, 0, 0, 1)
        SELStrengthCheck.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowableBendingLoadG, Missing.Value), 0, 0, "", 0, 0, 0, 0, 1)

        row = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        ' Safety factors are not passed through the document's unit formatter.
        ' regionalObj.FormatNumber formats them with an empty format string, and the result then
        ' goes through Convert_LocalisedNegativeSignToMinus before display.
        SELStrengthCheck.SetItem(row, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SpurGear.SafetyFactorBendingP, ""))), 0, 0, "", 0, 0, 0, 0, 2)
        SELStrengthCheck.SetItem(row, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SpurGear.SafetyFactorBendingG, ""))), 0, 0, "", 0, 0, 0, 0, 2)

        ' The pitting load and pitting safety factor rows appear only when ContactStressFlag is 0.
        If ContactStressFlag = 0 Then
            row = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengthCheck.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowablePittingLoadP, Missing.Value), 0, 0, "", 0, 0, 0, 0, 3)
            SELStrengthCheck.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowablePittingLoadG, Missing.Value), 0, 0, "", 0, 0, 0, 0, 3)

            row = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengthCheck.SetItem(row, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SpurGear.SafetyFactorPittingP, ""))), 0, 0, "", 0, 0, 0, 0, 4)
            SELStrengthCheck.SetItem(row, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SpurGear.SafetyFactorPittingG, ""))), 0, 0, "", 0, 0, 0, 0, 4)
        End If

        ' Worked example: with ContactStressFlag 0, MaterialValues and Advanced, the grid gets six
        ' rows (row1, row2, row3, row4, row6, row5). If Advanced is not set it gets five, and
        ' without MaterialValues it gets four; a nonzero flag removes two more.
        If SpurGear.Guide.StrengthCalculation2 = SEERSpurGuide.SpurStrengthCalculation2.MaterialValues Then
            row = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELStrengthCheck.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.BendingStress1Result, Missing.Value), 0, 0, "", 0, 0, 0, 0, 5)
            SELStrengthCheck.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.BendingStress2Result, Missing.Value), 0, 0, "", 0, 0, 0, 0, 5)

            ' The contact stress row (label row5, tag 6) is nested here, so it needs both
            ' MaterialValues and an Advanced strength calculation.
            If SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Advanced Then
                row = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELStrengthCheck.SetItem(row, 1, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.ContactStress1Result, Missing.Value), 0, 0, "", 0, 0, 0, 0, 6)
                SELStrengthCheck.SetItem(row, 2, 5, 0, 0, SEDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.ContactStress2Result, Missing.Value), 0, 0, "", 0, 0, 0, 0, 6)
            End If
        End If

        Catch eB As Exception
            ' Uses the same one-time message rule as the basic dimensions grid, so whichever grid
            ' fails first shows the message and the other stays silent.
            If SEApp.DisplayAlerts = True Then
                If InfinityResultPresent = False Then
                    MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' Fitting and selection settings are applied even when the Catch ran, so the grid
            ' never keeps its pre-build sizing.
            SELStrengthCheck.BestFitAllColumns()
            SELStrengthCheck.SingleRowSelection = True
            SELStrengthCheck.SetDirtyCellFontType(1)
            SEApp = Nothing
            SEDoc = Nothing
            row = Nothing
            insertFlags = Nothing
        End Try

    End Sub

End Class
End Namespace
