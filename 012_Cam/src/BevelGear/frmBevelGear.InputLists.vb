' Fills the two Solid Edge list controls on the bevel gear form. The first list gets the input
' values the calculation needs, and the second gets calculated values in separate P and G columns.
' Both methods attach to the running Solid Edge instance so that lengths, angles and other
' quantities are formatted in the active document's units, while regionalObj formats plain
' numbers. Each method rebuilds its grid from scratch and adds each optional row only while its
' flag is 0. A Finally block then fits the columns, sets single-row selection and releases the COM
' references, whether filling succeeded or not.
Imports SolidEdge.Framework.Interop

Imports SELISTCTRLXLib
Imports SEERCommon

Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

    'Number of characters on the columns, enough to fit the biggest character in the grid

    Private Sub buildSElist1()
        ' DESCRIPTION:    Builds the SElist for the missing variables before calculation


        Dim ItemX As Object
        ' vInsertAfter, vSubItem and vCheckBox are the same for every row, so they are constants.
        ' vColumnHeader only serves as the last argument of InsertColumn and is cleared in
        ' Finally.
        Const vInsertAfter As SELVInsertAfter = CType(-65534, SELVInsertAfter)
        Dim vColumnHeader As Object : Dim vColumnFlags As Integer
        Const vSubItem As Integer = 0
        Const vCheckBox As Integer = 0
        Dim MyApp As SolidEdge.Framework.Interop.Application
        Dim MyDoc As SolidEdgeDocument

        Try

            ' GetObject with an empty path attaches to an already running Solid Edge. If none is
            ' running it throws, MyApp stays Nothing and control jumps to Catch before any column
            ' is deleted, so the grid keeps its previous contents.
            MyApp = GetObject(, "SolidEdge.Application")
            ' The active document is used only for its UnitsOfMeasure, which formats values with
            ' the document's unit settings and the precision stored on BevelGear.UOM.
            MyDoc = CType(MyApp.ActiveDocument, SolidEdgeDocument)

            ' Columns and items are both cleared before being rebuilt, so calling this again after
            ' the inputs change replaces the grid rather than appending a second set of rows.
            SEList1.DeleteAllColumns()

            vColumnFlags = 8
            ' Only the first column gets the flag value 8; the value column gets 0.
            SEList1.InsertColumn(0, SEList1_header1, 8198, SEList1Header1width, vSubItem, vCheckBox, 0, vColumnFlags, vColumnHeader)
            vColumnFlags = 0
            SEList1.InsertColumn(1, SEList1_header2, 8198, SEList1Header2width, vSubItem, vCheckBox, 0, vColumnFlags, vColumnHeader)

            SEList1.DeleteAllItems()

            '1st item
            ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row1, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' The final SetItem argument carries the row's label number (1 to 12, with 9 absent),
            ' not its position. Skipped optional rows therefore do not renumber the rows after
            ' them.
            SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, CStr(regionalObj.FormatNumber(BevelGear.DesiredGearRatio, "")), 0, 0, "", 0, 0, 0, 0, 1)

            '2nd item
            ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row2, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(2, BevelGear.PressureAngle, BevelGear.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 2)

            '3rd item
            ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row3, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(2, BevelGear.SpiralAngle, BevelGear.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 3)

            '4th item
            ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row4, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(2, BevelGear.ShaftAngle, BevelGear.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 4)

            '5th item
            If ModuleFlag = 0 Then
                ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row5, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.Module_Renamed, BevelGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)
            End If

            '6th item
            Dim tmpcheck As Integer
            ' The direction is passed to SetItem as a number next to ArrayDirection, rather than
            ' being formatted as text like the other rows.
            tmpcheck = BevelGear.Direction
            ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row6, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            vColumnFlags = 6149 'Text base
            SEList1.SetItem(ItemX, 1, vColumnFlags, vCheckBox, 0, ArrayDirection, 0, 0, "", 0, 0, 2, tmpcheck, 6)

            '7th item
            ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row7, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, CStr(regionalObj.FormatNumber(BevelGear.ToothThicknessModificationCoefficient, "")), 0, 0, "", 0, 0, 0, 0, 7)

            '8th item
            If GearAccuracyFlag = 0 Then
                ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row8, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, CStr(regionalObj.FormatNumber(BevelGear.PrecisionSpecification, "")), 0, 0, "", 0, 0, 0, 0, 8)
            End If

            '10th item
            If ApplicationFactorFlag = 0 Then
                ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row10, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' This cell passes 13 and 8 where the other rows pass 5 and vCheckBox. This is the
                ' same pattern that buildSElist2 uses for its G-column cells.
                SEList1.SetItem(ItemX, 1, 13, 8, 0, CStr(regionalObj.FormatNumber(BevelGear.ApplicationFactor, "")), 0, 0, "", 0, 0, 0, 0, 10)
            End If

            '11th item
            If DurabilityFlag = 0 Then
                ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row11, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' The durability number and DurabilityLabel are joined with a single space into
                ' one cell.
                SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, CStr(regionalObj.FormatNumber(BevelGear.Durability, "")) + " " + DurabilityLabel, 0, 0, "", 0, 0, 0, 0, 11)
            End If

            '12th item
            ItemX = SEList1.InsertItem(0, vInsertAfter, 1, SEList1_row12, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList1.SetItem(ItemX, 1, 5, vCheckBox, 0, CStr(regionalObj.FormatNumber(BevelGear.RoughnessFactorI, "")), 0, 0, "", 0, 0, 0, 0, 12)

        Catch ex As Exception
            ' Any failure while filling stops at the row that failed, and the rows added before it
            ' stay in the grid. The message appears when the application could not be reached or
            ' has alerts turned on.
            If MyApp Is Nothing OrElse MyApp.DisplayAlerts = True Then
                MsgBox(errCheckInput, vbInformation, Text)
            End If
        Finally
            ' Finally runs on success and failure alike, so the grid is always fitted and set to
            ' single-row selection, even when filling stopped partway.
            SEList1.BestFitAllColumns()
            SEList1.SingleRowSelection = True
            SEList1.SetDirtyCellFontType(1)
            ' Clearing the references releases this method's hold on the Solid Edge COM objects as
            ' soon as it ends.
            MyApp = Nothing
            MyDoc = Nothing
            ItemX = Nothing
            vColumnHeader = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Lays out the calculated values with one row per quantity and separate columns for the P and
    ''' G values. Face width, power, speed, torque and efficiency fill only the P column and leave
    ''' the G cell empty. Rows are added in the order 1, 8, 7, 3, 4, 5, 6, 2, while the final
    ''' SetItem argument keeps each row's label number.
    ''' </summary>
    Private Sub buildSElist2()
        ' DESCRIPTION:    Builds the SElist for the calculated variables

        Dim ItemX As Object
        Const vInsertAfter As SELVInsertAfter = CType(-65534, SELVInsertAfter)
        Dim vColumnHeader As Object : Dim vColumnFlags As Integer
        Const vSubItem As Integer = 0
        Const vCheckBox As Integer = 0
        Dim MyApp As SolidEdge.Framework.Interop.Application
        Dim MyDoc As SolidEdgeDocument

        Try

            ' The attachment works as in buildSElist1. A failure here happens before
            ' DeleteAllColumns, so SEList2 keeps its previous contents.
            MyApp = GetObject(, "SolidEdge.Application")
            MyDoc = CType(MyApp.ActiveDocument, SolidEdgeDocument)

            SEList2.DeleteAllColumns()

            vColumnFlags = 8
            SEList2.InsertColumn(0, SEList2_header1, 8198, SEList2Header1width, vSubItem, vCheckBox, 0, vColumnFlags, vColumnHeader)
            vColumnFlags = 0
            SEList2.InsertColumn(1, SEList2_header2, 8198, SEList2Header2width, vSubItem, vCheckBox, 0, vColumnFlags, vColumnHeader)
            vColumnFlags = 0
            ' This list has three columns where buildSElist1 has two: the row label, the P value
            ' and the G value.
            SEList2.InsertColumn(2, SEList2_header3, 8198, SEList2Header3width, vSubItem, vCheckBox, 0, vColumnFlags, vColumnHeader)

            SEList2.DeleteAllItems()

            '1st item
            ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row1, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, CStr(regionalObj.FormatNumber(BevelGear.NumberOfTeethP, "")), 0, 0, "", 0, 0, 0, 0, 1)
            ' The tooth-count row is the only row apart from unit correction where both columns
            ' come from BevelGear values.
            SEList2.SetItem(ItemX, 2, 13, 8, 0, CStr(regionalObj.FormatNumber(BevelGear.NumberOfTeethG, "")), 0, 0, "", 0, 0, 0, 0, 1)

            '8th item
            ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row8, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.MountingHoleDiameterP, BevelGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 8)
            SEList2.SetItem(ItemX, 2, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.MountingHoleDiameterG, BevelGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 8)

            '7th item
            ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row7, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(1, BevelGear.FaceWidthP, BevelGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 7)
            ' An empty string is written instead of skipping the cell, so the G cell exists for
            ' this row but shows nothing.
            SEList2.SetItem(ItemX, 2, 13, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 7)

            '3rd item
            If PowerFlag = 0 Then
                ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row3, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' Power, speed and torque are formatted by FormatUnit without a precision
                ' argument, unlike the lengths above, which pass BevelGear.UOM.LengthPrecision.
                SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(48, BevelGear.PowerP), 0, 0, "", 0, 0, 0, 0, 3)
                SEList2.SetItem(ItemX, 2, 13, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 3)
            End If

            '4th item
            If SpeedFlag = 0 Then
                ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row4, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(12, BevelGear.SpeedP), 0, 0, "", 0, 0, 0, 0, 4)
                SEList2.SetItem(ItemX, 2, 13, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 4)
            End If

            '5th item
            If TorqueFlag = 0 Then
                ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row5, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, MyDoc.UnitsOfMeasure.FormatUnit(59, BevelGear.TorqueP), 0, 0, "", 0, 0, 0, 0, 5)
                SEList2.SetItem(ItemX, 2, 13, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 5)
            End If

            '6th item
            ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row6, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, CStr(regionalObj.FormatNumber(BevelGear.EffeciencyP, "")), 0, 0, "", 0, 0, 0, 0, 6)
            SEList2.SetItem(ItemX, 2, 13, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 6)

            '2nd item
            If UnitCorrectionFlag = 0 Then
                ItemX = SEList2.InsertItem(0, vInsertAfter, 1, SEList2_row2, vCheckBox, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' Unit correction can be negative, so the localised negative sign in the formatted
                ' text is replaced with a plain minus before the text goes into the cell.
                SEList2.SetItem(ItemX, 1, 5, vCheckBox, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.UnitCorrectionP, "")), 0, 0, "", 0, 0, 0, 0, 2)
                SEList2.SetItem(ItemX, 2, 13, 8, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.UnitCorrectionG, "")), 0, 0, "", 0, 0, 0, 0, 2)
            End If

        Catch ex As Exception
            ' OrElse matters here. When GetObject has failed, MyApp is Nothing, and reading
            ' DisplayAlerts would throw again inside the handler.
            If MyApp Is Nothing OrElse MyApp.DisplayAlerts = True Then
                MsgBox(errCheckInput, vbInformation, Text)
            End If
        Finally
            ' As in the first list, this cleanup runs even when the Catch block has run.
            SEList2.BestFitAllColumns()
            SEList2.SingleRowSelection = True
            SEList2.SetDirtyCellFontType(1)
            MyApp = Nothing
            MyDoc = Nothing
            ItemX = Nothing
            vColumnHeader = Nothing
        End Try

    End Sub

End Class
End Namespace
