' Builds and refreshes the rack gear form's list controls. buildSELBasicdimensions clears the
' basic-dimensions grid and rebuilds it with three columns. It then appends one row per dimension,
' putting rack values in column 1 and pinion values in column 2, each formatted through the active
' Solid Edge document's units of measure. Flags in modIOVariables decide whether a rack cell gets
' a value, a " - " placeholder or nothing, and whether some rows appear at all. The handlers for
' the gearing and calculation parameter lists pass each edited or clicked cell on, then disable
' the Create button.
Imports SECONSTANTSLib
Imports SolidEdge.Framework.Interop
Imports SEERCommon
Imports Constants_sevb

Namespace RackGear
Partial Class frmRackGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call deletes all columns and items before adding new ones, so repeated calls replace
    ''' the grid rather than stacking duplicate rows. The rows are appended in a fixed order and are
    ''' only partly conditional.
    ''' </summary>
    Private Sub buildSELBasicdimensions()
        Dim insertIndex As Object
        Dim SearchType_Renamed As Integer
        Dim Before As Object
        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim newDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' GetObject with no path attaches to a running Solid Edge instance. If none is running
            ' it throws, the Catch block runs, and SEApp stays Nothing, which the Catch block
            ' checks.
            SEApp = GetObject(, "SolidEdge.Application")
            ' The document is used only for its UnitsOfMeasure.FormatUnit calls. If no document is
            ' open, the first FormatUnit call fails and jumps to Catch, leaving a partly filled
            ' grid.
            newDocument = CType(SEApp.ActiveDocument, SolidEdgeDocument)

            SELBasicDimensions.DeleteAllColumns()
            SearchType_Renamed = 8   'SECXPK_NORMALIZE replaced with 8
            ' Before is never assigned, so every InsertColumn call passes it unset.
            SELBasicDimensions.InsertColumn(0, SELBasicDimensions_header1, 8198, SELBasicDimensionsHeader1width, 0, 0, 0, SearchType_Renamed, Before)
            SearchType_Renamed = 8
            SELBasicDimensions.InsertColumn(1, SELBasicDimensions_header2, 8198, SELBasicDimensionsHeader2width, 0, 0, 0, SearchType_Renamed, Before)
            SearchType_Renamed = 8
            SELBasicDimensions.InsertColumn(2, SELBasicDimensions_header3, 8198, SELBasicDimensionsHeader3width, 0, 0, 0, SearchType_Renamed, Before)
            ' Rows are cleared only after the columns are rebuilt, so the items added below belong
            ' to the new three-column layout.
            SELBasicDimensions.DeleteAllItems()

            ' InsertItem returns a handle to the new row, kept in insertIndex so the SetItem calls
            ' that follow write into that row. The last SetItem argument runs from 1 to 13 in row
            ' order.
            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' Add writes the formatted rack value, AddButDisable writes " - ", and DoNotAdd leaves
            ' the rack cell empty. In every case the row itself is still inserted and the pinion
            ' cell is still filled.
            Select Case modIOVariables.BaseDiaRackFlag_Res
                Case RowDecesion.Add
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.BaseDiameterRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)
                Case RowDecesion.AddButDisable
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
                Case RowDecesion.DoNotAdd
                    'nothing happens
            End Select
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.BaseDiameterPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)

            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Select Case modIOVariables.TipDiaRackFlag_Res
                Case RowDecesion.Add
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.TipDiameterRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 2)
                Case RowDecesion.AddButDisable
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                ' For the tip diameter row, DoNotAdd writes " - " just like AddButDisable, unlike
                ' the other flagged rows where DoNotAdd leaves the cell empty.
                Case RowDecesion.DoNotAdd
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
            End Select
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.TipDiameterPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 2)

            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Select Case modIOVariables.PitchDiaRackFlag_Res
                Case RowDecesion.Add
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.PitchDiameterRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)
                Case RowDecesion.AddButDisable
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 3)
                Case RowDecesion.DoNotAdd
                    'nothing happens
            End Select
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.PitchDiameterPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)
            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Select Case modIOVariables.RootDiaRackFlag_Res
                Case RowDecesion.Add
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.RootDiameterRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)
                Case RowDecesion.AddButDisable
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 4)
                Case RowDecesion.DoNotAdd
                    'nothing happens
            End Select
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.RootDiameterPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)

            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Select Case modIOVariables.WorkingPitchDiaRackFlag_Res
                Case RowDecesion.Add
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.WorkingPitchDiameterRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)
                Case RowDecesion.AddButDisable
                    SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 5)
                Case RowDecesion.DoNotAdd
                    'nothing happens
            End Select
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.WorkingPitchDiameterPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)

            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' The tooth thickness row has no flag, so it is inserted with both cells holding
            ' values on every call.
            SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.ToothThicknessRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 6)
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.ToothThicknessPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 6)
            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' The circular pitch row shows only a pinion value; its rack cell is set to the fixed
            ' placeholder.
            SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 7)
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.CircularPitchPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 7)
            ' The sector angle row is inserted only when its flag equals Add; any other value
            ' drops the whole row. This is the one row formatted as an angle, using igUnitAngle
            ' with AnglePrecision.
            If modIOVariables.SectorAngleRackFlag_Res = RowDecesion.Add Then
                insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitAngle), RackGear.SectorAngleRackResult, RackGear.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 8)
                SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 8)
            End If
            ' Rows are appended in sequence, so skipping a conditional row moves later rows up.
            ' For example, if the sector angle and rectangular length rows are both skipped, the
            ' root fillet row becomes the eighth row instead of the tenth.
            If modIOVariables.RectangularRackLengthFlag_Res = RowDecesion.Add Then
                insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.RectangularRackLengthResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 9)
                SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 9)
            End If
            ' The root fillet row is unconditional and fills both the rack and pinion cells.
            insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.RootFilletRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 10)
            SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.RootFilletPinionResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 10)
            ' Addendum, dedendum and tooth height are rack-only rows, added only under the Add
            ' flag, with " - " in the pinion column.
            If modIOVariables.AddendumRackFlag_res = RowDecesion.Add Then
                insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row11, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.AddendumRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 11)
                SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 11)
            End If
            If modIOVariables.DedendumRackFlag_res = RowDecesion.Add Then
                insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row12, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.DedendumRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 12)
                SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 12)
            End If
            If modIOVariables.ToothHeightRackFlag_res = RowDecesion.Add Then
                insertIndex = SELBasicDimensions.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELBasicDimensions_row13, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELBasicDimensions.SetItem(insertIndex, 1, 5, 0, 0, newDocument.UnitsOfMeasure.FormatUnit((UnitTypeConstants.igUnitLength), RackGear.ToothHeightRackResult, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 13)
                SELBasicDimensions.SetItem(insertIndex, 2, 5, 0, 0, " - ", 0, 0, "", 0, 0, 0, 0, 13)
            End If
        Catch ex As Exception
            ' The message appears only when Solid Edge could not be reached or its DisplayAlerts
            ' is on. InfinityResultPresent is set after the first message, so later failures stay
            ' silent while the flag remains True.
            If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
                If InfinityResultPresent = False Then
                    MsgBox(errGeneric, vbInformation, Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' Finally also runs after a failure, so the column widths, dirty-cell font and
            ' single-row selection are applied to a partly built grid too.
            SELBasicDimensions.BestFitAllColumns()
            SELBasicDimensions.SetDirtyCellFontType(1) 'formatting modified cells
            SELBasicDimensions.SingleRowSelection = True
            ' Releasing the references clears this method's hold on the Solid Edge COM objects.
            SEApp = Nothing
            newDocument = Nothing
            insertIndex = Nothing
            Before = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Reacts to a click in the gearing parameters list. Only a cell whose item type comes back as
    ''' 5 opens the application factor dialog; a click on any other cell does nothing beyond a brief
    ''' wait cursor.
    ''' </summary>
    Private Sub SELGearingParameters_OnItemClicked(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SELGearingParameters.OnItemClicked
        ' With On Error Resume Next, a failure in GetItem, the conversion or the dialog is
        ' skipped, and execution continues, so the cursor is still reset at the end.
        On Error Resume Next
        Dim iImage As Object
        Dim hCode As Object
        Dim hString As Object

        iImage = 0
        hCode = 0
        hString = 0

        Me.Cursor = Cursors.WaitCursor
        Dim FormType As Object, item_text As Object
        ' The mask asks GetItem for the cell item type, which comes back in iImage. The other
        ' ByRef arguments are passed but not used afterwards.
        SELGearingParameters.GetItem(e.hItem, e.hColumn, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, iImage, Nothing, hCode, Nothing, FormType, Nothing, Nothing, Nothing, Nothing, Nothing, hString)
        Dim iButton1 As Integer

        ' iImage is turned into a string and then an Integer. If GetItem leaves it at 0, iButton1
        ' is 0 and no case matches.
        iButton1 = CInt(Convert.ToString(iImage))
        Select Case iButton1
            Case 5
                Dim SevrForm As New SEERCommon.SEERDisplayForms("DTSEERV19")

                ' The current ApplicationFactorInp is passed in as the dialog's starting value,
                ' and the returned value replaces it. The caption and label texts, font, and help
                ' file and topic are passed to the dialog too.
                RackGear.ApplicationFactorInp = SevrForm.DisplayServiceFactor(Font_Name, Font_Size, ApplicationFactFormCaption, ApplicationFactLabel, ApplicationFactDrivingMachine, ApplicationFactDrivenMachine, ApplicationFactorOption1, ApplicationFactorOption2, ApplicationFactorOption3, ApplicationFactorOption4, ButtonOK, ButtonHelp, "SEER_Help.chm", "RackGear_DesignParameters.htm", RackGear.ApplicationFactorInp)
                SevrForm = Nothing

                'Application Factor
                SELGearingParameters.SetItem(e.hItem, 1, 5, 0, 0, RackGear.ApplicationFactorInp, 0, 0, "", 0, 0, 0, 0, 5)
                ' Refresh redraws the list so the new factor shows in column 1 at once.
                SELGearingParameters.Refresh()


                ' Any change to the factor disables Create, the same as an edited cell does in the
                ' DataChanged handlers.
                btnCreate.Enabled = False
        End Select
        Me.Cursor = Cursors.Default

        ' These locals are Object-typed. Setting them to Nothing clears whatever GetItem wrote
        ' into them.
        iImage = Nothing
        hCode = Nothing
        hString = Nothing
        FormType = Nothing
        item_text = Nothing
    End Sub
    ''' <summary>
    ''' Each edit in the gearing parameters list sends the changed cell handles to
    ''' CollectSELGearingParameters and then disables Create.
    ''' </summary>
    Private Sub SELGearingParameters_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELGearingParameters.DataChanged
        Try
            CollectSELGearingParameters(e.hItem, e.hColumn)

            btnCreate.Enabled = False ' "Create" button is disabled
            ' Hiding the control and showing it again makes it repaint after the collect step.
            SELGearingParameters.Visible = False
            SELGearingParameters.Visible = True
        Catch ex As Exception
            ' Unlike the basic-dimensions builder, this message is shown on every failure, with no
            ' DisplayAlerts or InfinityResultPresent check.
            MsgBox(errGeneric, vbInformation, Text)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the gearing handler, but for the calculation parameters list: collect the
    ''' edited cell, disable Create, then repaint the control.
    ''' </summary>
    Private Sub SELCalculationParameters_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELCalculationParameters.DataChanged
        Try
            CollectSELCalculationParameters(e.hItem, e.hColumn)
            btnCreate.Enabled = False ' "Create" button is disabled
            SELCalculationParameters.Visible = False
            SELCalculationParameters.Visible = True
        Catch ex As Exception
            ' Any exception from the collect step or the control updates ends in the generic
            ' message, so the Create button may still be enabled if the collect step failed.
            MsgBox(errGeneric, vbInformation, Text)
        End Try
    End Sub
End Class
End Namespace
