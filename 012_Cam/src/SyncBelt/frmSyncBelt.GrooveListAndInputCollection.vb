' Drives three Solid Edge list-control grids of the synchronous belt form. One routine fills the
' groove dimension table from computed SyncBelt results. The other two respond to an edited cell:
' they read it back, store the value in SyncBelt, and then either rewrite the cell or rebuild the
' grids that depend on it. Each routine attaches to the running Solid Edge instance and formats or
' parses lengths, angles, power, speed and torque through the active document's UnitsOfMeasure, so
' the displayed text follows the document's units. Cells carry a numeric type tag in SetItem's
' last argument, and the collectors read that tag back through GetItem and switch on it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports SELISTCTRLXLib
Imports SolidEdgeConstants
Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the groove table from scratch: all columns and rows are deleted and reinserted, so
    ''' calling it again never stacks duplicate rows. Column 0 holds the row captions and column 1
    ''' the result text.
    ''' </summary>
    Private Sub BuildSELGrooveDimensions()

        Dim insertedItem
        Dim format As Integer
        Dim mask As Integer
        Dim v As Object = Nothing
        Dim SEApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim SEPDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            'sets SE app and document
            SEApp = GetObject(, "SolidEdge.Application")
            ' GetObject with an empty path only binds to an already running Solid Edge; if none is
            ' running the call above throws and the Catch runs with SEApp still Nothing.
            SEPDoc = SEApp.ActiveDocument
            If Not IsNothing(SEPDoc) Then
                SEPDoc = SEApp.ActiveDocument
            End If

            SELGrooveDimensions.DeleteAllColumns()
            format = 8
            mask = 8198
            SELGrooveDimensions.InsertColumn(0, SELGrooveDimensions_header1, mask, SELGrooveDimensions_Header1_width, 0, 0, 0, format, v)
            format = 8
            mask = 8198
            SELGrooveDimensions.InsertColumn(1, SELGrooveDimensions_header2, mask, SELGrooveDimensions_Header2_width, 0, 0, 0, format, v)

            SELGrooveDimensions.DeleteAllItems()
            ' Each row is appended last with its caption, then SetItem fills column 1; the final
            ' SetItem argument numbers the rows 1 to 8 in display order.
            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row1, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.GrooveBottomWidthResult, SyncBelt.UOM.LengthPrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 1)

            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row2, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.GrooveDepthResult, SyncBelt.UOM.LengthPrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 2)

            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row3, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            ' This is the only angle row, so it uses igUnitAngle with AnglePrecision rather than
            ' the length settings.
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitAngle, SyncBelt.GrooveAngleResult, SyncBelt.UOM.AnglePrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 3)

            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row4, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.MaxInsideRootFilletRadiusResult, SyncBelt.UOM.LengthPrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 4)

            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row5, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.MaxOutsideRootFilletRadiusResult, SyncBelt.UOM.LengthPrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 5)

            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row6, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.NominalPulleyWidthResult, SyncBelt.UOM.LengthPrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 6)

            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row7, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.FlangedPulleyWidthResult, SyncBelt.UOM.LengthPrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 7)

            insertedItem = SELGrooveDimensions.InsertItem(0, SELVInsertAfter.SELVKInsertLast, 1, SELGrooveDimensions_row8, 0, 0, 0, 0, "", CUInt(0), CUInt(0), 0, 0, 0)
            mask = 5
            SELGrooveDimensions.SetItem(insertedItem, 1, mask, 0, 0, CStr(SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.UnflangedPulleyWidthResult, SyncBelt.UOM.LengthPrecision)), 0, 0, "", CUInt(0), CUInt(0), 0, 0, 8)

        Catch ex As Exception
            ' OrElse short-circuits so DisplayAlerts is read only when SEApp exists; when Solid
            ' Edge has alerts switched off the failure stays silent.
            If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
                ' InfinityResultPresent latches after the first message, so repeated failing
                ' rebuilds report only once until the flag is cleared.
                If InfinityResultPresent = False Then
                    MsgBox(modIOVariables.errGeneric, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' Runs after a failure as well, so whatever columns and rows were inserted before the
            ' error are still sized and configured.
            SELGrooveDimensions.BestFitAllColumns()
            SELGrooveDimensions.SingleRowSelection = True
            SELGrooveDimensions.SetDirtyCellFontType(1)

            SEApp = Nothing
            SEPDoc = Nothing
            insertedItem = Nothing
            v = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Handles an edit in the calculation parameter grid at hItem/hColumn: the cell's value,
    ''' selection and type tag are read, the value is stored in SyncBelt, and the branch either
    ''' writes normalized text back into the cell or rebuilds the affected grids.
    ''' </summary>
    Private Sub CollectSELCalculationParameter(hItem, hColumn)
        ' Any failing statement is skipped and execution continues with the next one, so the
        ' cleanup and grid formatting at the end are reached even when parsing or Solid Edge
        ' access fails.
        On Error Resume Next

        Dim v As Object = Nothing
        Dim newValue As Object = Nothing
        Dim valueType As Object = Nothing
        Dim lItemdata As Object = Nothing
        Dim localValue As Object

        Dim SEApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim SEPDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = SEApp.ActiveDocument

        ' v receives the cell value (typed text, or for list cells the list that newValue
        ' indexes), newValue the selection, and valueType the tag; the tag alone chooses the
        ' branch below.
        SELCalculationParameters.GetItem(hItem, hColumn, _
         SELVColFmtMask.SELVColFmtCellItemType, lItemdata, Nothing, v, Nothing, _
         valueType, Nothing, Nothing, Nothing, Nothing, Nothing, newValue)

        Select Case CInt(CStr(valueType))
            Case 1 'Section
                ' Section takes the selected index itself; the teeth and designation lists are
                ' refilled for it before index 0 of the new designation list is read as the
                ' default, and only then are the grids rebuilt.
                SyncBelt.Section = CInt(newValue)
                FillArrayNoOfTeeths(SyncBelt.Section)
                FillArrayBeltDesignation(SyncBelt.Section)
                SyncBelt.BeltDesignation = ArrayBeltDesignation(0)
                buildSELCalculationParameters()
                BuildPulleyDimensions1()
            Case 2 'Number Of Pulley
                ' The pulley count is the chosen list entry, not its index; after LetAddRowValues
                ' runs, all pulley dimension and pulley parameter grids are rebuilt along with the
                ' calculation grid.
                SyncBelt.NumberOfPullys = CInt(v(newValue))
                LetAddRowValues()
                buildSELCalculationParameters()
                BuildPulleyDimensions1()
                BuildPulleyDimensions2()
                BuildSELPulleyParameters1()
                BuildSELPulleyParameters2()
            Case 3 'Adjust Center Dsitance
                SyncBelt.AdjustCenterDistance = CInt(newValue)
                LetAddRowValues()
                BuildSELPulleyParameters2()
            Case 4 'Belt Power Transmission Requirement
                ' Parsing and then formatting the same value writes it back in the document's own
                ' units; valueType is passed as the last argument so the cell keeps its tag.
                SyncBelt.Power = SEPDoc.UnitsOfMeasure.ParseUnit(UnitTypeConstants.igUnitPower, CStr(v))
                localValue = SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitPower, SyncBelt.Power)
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, CStr(localValue), 0, 0, "", CUInt(0), CUInt(0), 0, 0, valueType)
            Case 5 'Belt Speed
                SyncBelt.Speed = SEPDoc.UnitsOfMeasure.ParseUnit(UnitTypeConstants.igUnitAngularVelocity, CStr(v))
                localValue = SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitAngularVelocity, SyncBelt.Speed)
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, localValue, 0, 0, "", CUInt(0), CUInt(0), 0, 0, valueType)
            Case 6 'Torque
                SyncBelt.Torque = SEPDoc.UnitsOfMeasure.ParseUnit(UnitTypeConstants.igUnitTorque, CStr(v))
                localValue = SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitTorque, SyncBelt.Torque)
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, localValue, 0, 0, "", CUInt(0), CUInt(0), 0, 0, valueType)
            Case 7 'Efficiency
                ' Efficiency is not a unit quantity: Get_ValidLocalValue is given the previous
                ' value together with the typed text, and the result is passed through
                ' FormatNumber before being stored and echoed.
                SyncBelt.Efficiency = regionalObj.FormatNumber(CDbl(regionalObj.Get_ValidLocalValue(CStr(SyncBelt.Efficiency), CStr(v), "")), "")
                localValue = SyncBelt.Efficiency
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, CStr(localValue), 0, 0, "", CUInt(0), CUInt(0), 0, 0, valueType)
            Case 8 'Belt Pitch length
                SyncBelt.BeltPitchLength = SEPDoc.UnitsOfMeasure.ParseUnit(UnitTypeConstants.igUnitLength, CStr(v))
                localValue = SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt.BeltPitchLength, SyncBelt.UOM.LengthPrecision)
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, CStr(localValue), 0, 0, "", CUInt(0), CUInt(0), 0, 0, valueType)
            Case 9 'Service Factor
                ' Same validation as efficiency, but the result is stored without FormatNumber.
                SyncBelt.ServiceFactor = regionalObj.Get_ValidLocalValue(CStr(SyncBelt.ServiceFactor), CStr(v), "")
                localValue = SyncBelt.ServiceFactor
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, CStr(localValue), 0, 0, "", CUInt(0), CUInt(0), 0, 0, valueType)
            Case 10 'Belt Designation
                ' The designation is the chosen list entry; unlike a section change, only the
                ' calculation grid is rebuilt.
                SyncBelt.BeltDesignation = CInt(v(newValue))
                buildSELCalculationParameters()
        End Select

        v = Nothing
        newValue = Nothing
        valueType = Nothing
        lItemdata = Nothing
        SEApp = Nothing
        SEPDoc = Nothing

        ' Formatting is reapplied after every edit, whichever branch ran.
        SELCalculationParameters.BestFitAllColumns()
        SELCalculationParameters.SingleRowSelection = True
        SELCalculationParameters.SetDirtyCellFontType(1)
    End Sub

    ''' <summary>
    ''' Handles an edit in the first pulley dimension grid, where each column is one pulley: column
    ''' n updates SyncBelt entry n-1.
    ''' </summary>
    Private Sub CollectSELPulleyDimension1(hItem, hColumn)
        On Error Resume Next

        Dim v As Object = Nothing
        Dim newValue As Object = Nothing
        Dim valueType As Object = Nothing
        Dim lItemdata As Object = Nothing
        Dim localValue As Object
        Dim tmppagerow As Short

        Dim SEApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim SEPDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = SEApp.ActiveDocument

        SELPulleyDimensions1.GetItem(hItem, hColumn, _
         SELVColFmtMask.SELVColFmtCellItemType, lItemdata, Nothing, v, Nothing, _
         valueType, Nothing, Nothing, Nothing, Nothing, Nothing, newValue)

        Select Case CInt(CStr(valueType))
            Case 1 'NumberOfTeeth
                tmppagerow = CInt(CStr(hColumn))
                ' The chosen entry is validated against the pulley's current teeth count, then
                ' clamped and matched against the shared lookup list below.
                SyncBelt(tmppagerow - 1).NumberOfTeeth = CInt(regionalObj.Get_ValidLocalValue(CStr(SyncBelt(tmppagerow - 1).NumberOfTeeth), CStr(v(newValue)), ""))

                Dim itr, flag, deletedrow As Integer
                Dim dataitem As Integer
                flag = 0
                'if the lowest value is greater than the value entered by the user,
                'then make the value entered by the user as the lowest value 
                If SyncBelt(tmppagerow - 1).NumberOfTeeth < ArrayNoOfTeeths(0) Then
                    SyncBelt(tmppagerow - 1).NumberOfTeeth = ArrayNoOfTeeths(0)
                End If
                'search the value entered by the user in all the page lookup values from 0 element to max  
                For itr = 0 To UBound(ArrayNoOfTeeths)
                    'if the user entered value is matched with any page lookup value , then search is concluded for the row
                    If ArrayNoOfTeeths(itr) = SyncBelt(tmppagerow - 1).NumberOfTeeth Then
                        ' deletedrow holds the index of the matching entry, which becomes the
                        ' cell's selected position.
                        deletedrow = itr
                        flag = 1
                        Exit For
                    End If
                Next itr
                dataitem = 6149
                'if the value entered by the user is not in the page lookup table, then it is appended
                'after the last entry (itr is UBound + 1 when the search found nothing)
                If flag = 0 Then
                    ' Example: with the list 12, 14, 16 and input 15 the loop ends with itr = 3,
                    ' the list grows to four entries, 15 is stored at index 3 and selected; input
                    ' 10 is first raised to 12 and matches index 0.
                    ReDim Preserve ArrayNoOfTeeths(itr)
                    ArrayNoOfTeeths(itr) = CStr(SyncBelt(tmppagerow - 1).NumberOfTeeth)
                    deletedrow = itr
                End If
                ' The whole list goes back into the cell with the selection index; because
                ' ArrayNoOfTeeths is held by the form, an appended value remains in the list for
                ' later edits.
                SELPulleyDimensions1.SetItem(hItem, hColumn, dataitem, 0, 0, ArrayNoOfTeeths, _
                                                        0, 0, "", CUInt(0), CUInt(0), 3, deletedrow, valueType)
            Case 2 'Mounting Hole Dia
                tmppagerow = CInt(CStr(hColumn))
                ' Same parse-then-format round trip as the calculation grid, stored for this
                ' column's pulley and written back with the tag preserved.
                SyncBelt(tmppagerow - 1).MountingHoleDia = SEPDoc.UnitsOfMeasure.ParseUnit(UnitTypeConstants.igUnitLength, CStr(v))
                localValue = SEPDoc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLength, SyncBelt(tmppagerow - 1).MountingHoleDia, SyncBelt.UOM.LengthPrecision)
                SELPulleyDimensions1.SetItem(hItem, hColumn, 5, 0, 0, CStr(localValue), 0, 0, "", CUInt(0), CUInt(0), 0, 0, valueType)


        End Select

        v = Nothing
        newValue = Nothing
        lItemdata = Nothing
        valueType = Nothing
        localValue = Nothing
        ' Assigning Nothing to the Short sets it to 0.
        tmppagerow = Nothing

        SEApp = Nothing
        SEPDoc = Nothing

        SELPulleyDimensions1.SingleRowSelection = True

    End Sub

End Class
End Namespace
