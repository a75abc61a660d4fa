' Rebuilds the general-results list on the bevel gear form from the current BevelGear calculation
' results. buildSELGeneralResults attaches to a running Solid Edge session, clears the list and
' creates three columns. It then adds one labelled row per result, putting ...P values in column 1
' and, for rows that have them, ...G values in column 2. Dimensioned values are formatted by the
' active document's UnitsOfMeasure, while plain ratios go through modIOVariables.regionalObj. A
' failure is caught and reported at most once through InfinityResultPresent, and the list is
' fitted and configured in Finally whether or not every row was added.
Imports AxSELISTCTRLXLib
Imports SEERCommon
Imports SELISTCTRLXLib
Imports SolidEdge.Framework.Interop

Namespace BevelGear
Partial Class frmBevelGear
    Inherits System.Windows.Forms.Form

#Region "Visual Designer Support"
#End Region

#Region "Form Variables"

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' Can be called repeatedly because it clears columns and items before adding them, so each
    ''' call leaves one fresh set of rows rather than appending to the last one.
    ''' </summary>
    Private Sub buildSELGeneralResults()
        Dim objItem As Object
        Dim intFormat As Integer
        Dim varOptional As Object = Nothing
        Dim objApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' GetObject with no path binds to an already running Solid Edge instance. If none is
            ' running it throws, objApp stays Nothing, and the Catch block's Nothing check then
            ' lets the warning show.
            objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            ' The active document supplies UnitsOfMeasure for every dimensioned row, so a session
            ' with no active document fails no later than the first FormatUnit call and leaves the
            ' list with only the rows added before it.
            objDoc = CType(objApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            ' Columns are removed before items and re-inserted at indexes 0, 1 and 2. The SetItem
            ' calls below write to columns 1 and 2, so those columns must exist first.
            SELGeneralResults.DeleteAllColumns()
            intFormat = 8
            SELGeneralResults.InsertColumn(0, SELGeneralResults_header1, 8198, SELGeneralResultsHeader1width, 0, 0, 0, intFormat, varOptional)
            intFormat = 8
            SELGeneralResults.InsertColumn(1, SELGeneralResults_header2, 8198, SELGeneralResultsHeader2width, 0, 0, 0, intFormat, varOptional)
            intFormat = 8
            SELGeneralResults.InsertColumn(2, SELGeneralResults_header3, 8198, SELGeneralResultsHeader3width, 0, 0, 0, intFormat, varOptional)
            SELGeneralResults.DeleteAllItems()
            ' Each row is a pair of calls: InsertItem creates the row from its label field and
            ' returns the item, and SetItem writes a formatted value into the given column of that
            ' item. The trailing argument of SetItem is the row's number, 1 for this row.
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' Angle rows pass UOM.AnglePrecision and length rows pass UOM.LengthPrecision as the
            ' third FormatUnit argument, so the digits shown follow the gear's unit settings.
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(2, Me.BevelGear.NormalPressureAngle, Me.BevelGear.UOM.AnglePrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 1)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(1, Me.BevelGear.NormalModuleMiddlePlane, Me.BevelGear.UOM.LengthPrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 2)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row3, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(2, Me.BevelGear.TanOperatingPressureAngleP, Me.BevelGear.UOM.AnglePrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 3)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row4, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(2, Me.BevelGear.BaseSpiralAngleP, Me.BevelGear.UOM.AnglePrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 4)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row5, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(1, Me.BevelGear.VirtualCenterDistance, Me.BevelGear.UOM.LengthPrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)
            ' Row 6 exists only for the GeometryDesign strength-calculation choice. When it is
            ' skipped, the later rows keep their numbers, so row 7 directly follows row 5. The
            ' trailing SetItem number is therefore a fixed row number, not the on-screen position.
            If Me.BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.GeometryDesign Then
                objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row6, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
                SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(1, Me.BevelGear.TanModuleP, Me.BevelGear.UOM.LengthPrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 6)
            End If
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row7, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(1, Me.BevelGear.CircularPitchP, Me.BevelGear.UOM.LengthPrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 7)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row8, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(1, Me.BevelGear.TanCircularPitchP, Me.BevelGear.UOM.LengthPrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 8)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row9, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(1, Me.BevelGear.BaseCircularPitchP, Me.BevelGear.UOM.LengthPrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 9)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row10, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' Ratios have no unit, so they are formatted by regionalObj, and any localised
            ' negative sign is replaced by a plain minus before display.
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.VirtualGearRatio, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 10)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row11, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.FaceWidthRatioResultP, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 11)
            ' Rows 11, 15, 16, 17 and 18 set a second value on the same item in column 2, taken
            ' from the matching ...G property. The other rows leave column 2 empty.
            SELGeneralResults.SetItem(objItem, 2, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.FaceWidthRatioResultG, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 11)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row12, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.TransverseContactRatioP, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 12)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row13, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.OverlapRatio, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 13)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row14, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.ModifiedContactRatio, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 14)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row15, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' Power and speed are formatted without a precision argument, unlike the angle, length
            ' and torque rows.
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(48, Me.BevelGear.PowerResultP), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 15)
            SELGeneralResults.SetItem(objItem, 2, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(48, Me.BevelGear.PowerResultG), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 15)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row16, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, CStr(objDoc.UnitsOfMeasure.FormatUnit(12, Me.BevelGear.SpeedResultP)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 16)
            SELGeneralResults.SetItem(objItem, 2, 5, 0, 0, CStr(objDoc.UnitsOfMeasure.FormatUnit(12, Me.BevelGear.SpeedResultG)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 16)
            objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGeneralResults_row17, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' Torque uses UOM.TorquePrecision for both columns.
            SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(59, Me.BevelGear.TorqueResultP, Me.BevelGear.UOM.TorquePrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 17)
            SELGeneralResults.SetItem(objItem, 2, 5, 0, 0, objDoc.UnitsOfMeasure.FormatUnit(59, Me.BevelGear.TorqueResultG, Me.BevelGear.UOM.TorquePrecision), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 17)
            ' The unit-correction row is appended last and only when TotalUnitCorrectionFlag
            ' equals AddRowAsPerGuide.DoNotAddRow. Its label comes from SEList2_row2 rather than
            ' the SELGeneralResults row labels, and it carries number 18.
            If modIOVariables.TotalUnitCorrectionFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow Then
                objItem = SELGeneralResults.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SEList2_row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
                SELGeneralResults.SetItem(objItem, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.UnitCorrectionResultP, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 18)
                SELGeneralResults.SetItem(objItem, 2, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Me.BevelGear.UnitCorrectionResultG, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 18)
            End If
        Catch ex As Exception
            ' The warning appears only when there is no application or its DisplayAlerts is on,
            ' and no earlier failure has already set InfinityResultPresent, so repeated rebuilds
            ' with bad input show one message rather than one per call.
            If (objApp Is Nothing OrElse objApp.DisplayAlerts) AndAlso Not InfinityResultPresent Then
                MsgBox(modIOVariables.errCheckInput, MsgBoxStyle.Information, Me.Text)
                InfinityResultPresent = True
            End If
        Finally
            ' Finally runs after success and after a caught failure, so column widths, single-row
            ' selection and the dirty-cell font are set even on a partly filled list.
            SELGeneralResults.BestFitAllColumns()
            SELGeneralResults.SingleRowSelection = True
            SELGeneralResults.SetDirtyCellFontType(1)
            ' Dropping the local references to the Solid Edge objects ends this method's use of
            ' them, and the list control keeps the rows already inserted.
            objApp = Nothing
            objDoc = Nothing
            objItem = Nothing
            varOptional = Nothing
        End Try
    End Sub

#End Region
End Class
End Namespace
