Option Strict Off
Option Explicit On

Imports SolidEdge.Framework.Interop
Imports SELISTCTRLXLib

Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    ' The result grids of the Results tab, built like buildSELBasicdimensions: the columns, then
    ' one row per result with the values the report writes for it (InitializeReportFor_Results),
    ' formatted through the active document's units; flags of modIOVariables decide which rows
    ' and cells are shown ("Add"), shown as a dash ("AddButDisable") or left out ("DoNotAdd").

    ''' <summary>Inserts a row with its caption and gives back its handle.</summary>
    Private Function AddResultRow(ByVal Grid As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Caption As String) As Object
        ' Appends the row after any existing ones (SELVInsertLast), so rows appear in the order
        ' the build methods call this. The returned handle is what SetResultCell needs to address
        ' that row's cells.
        Return Grid.InsertItem(0, SELVInsertAfter.SELVInsertLast, 1, Caption, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
    End Function

    ''' <summary>Sets a read-only value cell of a row.</summary>
    Private Sub SetResultCell(ByVal Grid As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Row As Object, ByVal Column As Integer, ByVal Text As String, ByVal RowNumber As Integer)
        ' The last argument is the row number the caller gives. In the build methods this is the
        ' row's place in the full list, not its place in the grid. When General Results skips the
        ' gear ratio row, the module row still passes 2, although it is then the first row shown.
        Grid.SetItem(Row, Column, 5, 0, 0, Text, 0, 0, "", 0, 0, 0, 0, RowNumber)
    End Sub

    ''' <summary>The value text for a flag: the value for Add, a dash for AddButDisable, Nothing for DoNotAdd.</summary>
    Private Function FlagText(ByVal Flag As RowDecesion, ByVal Text As String) As String
        ' Any flag other than Add or AddButDisable, DoNotAdd included, falls through to Nothing.
        ' Callers then skip SetResultCell, so the row still exists but that cell stays empty.
        ' Callers format Text before this runs, so a formatting exception is thrown even for cells
        ' that would end up as a dash or blank.
        Select Case Flag
            Case RowDecesion.Add
                Return Text
            Case RowDecesion.AddButDisable
                Return " - "
        End Select
        Return Nothing
    End Function

    ''' <summary>Clears a grid and gives it its column headers.</summary>
    Private Sub StartResultGrid(ByVal Grid As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Headers() As String, ByVal Widths() As Short)
        Dim SearchType As Integer
        Dim Before As Object = Nothing
        ' Both columns and items are removed, so rebuilding a grid replaces its content instead of
        ' adding to it. Widths needs at least as many entries as Headers, or indexing it in the
        ' loop throws.
        Grid.DeleteAllColumns()
        For c As Integer = 0 To Headers.Length - 1
            SearchType = 8
            Grid.InsertColumn(c, Headers(c), 8198, Widths(c), 0, 0, 0, SearchType, Before)
        Next
        Grid.DeleteAllItems()
    End Sub

    Private Sub FinishResultGrid(ByVal Grid As AxSELISTCTRLXLib.AxSEListCtrlX)
        ' This is called from the Finally blocks, so it also runs after a failed build. It then
        ' fits the columns to whatever rows were added before the exception.
        Grid.BestFitAllColumns()
        Grid.SetDirtyCellFontType(1)
        Grid.SingleRowSelection = True
    End Sub

    Private Sub ShowResultGridError(ByVal SEApp As SolidEdge.Framework.Interop.Application)
        ' SEApp is still Nothing when GetObject itself failed, so having no running instance
        ' always leads to the message. With an instance, the message appears only while its
        ' DisplayAlerts is on.
        If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
            ' The flag is set after the first message. When several grids fail in one rebuild,
            ' only one message appears, and none appears again until something sets
            ' InfinityResultPresent back to False.
            If InfinityResultPresent = False Then
                MsgBox(errGeneric, vbInformation, Text)
                InfinityResultPresent = True
            End If
        End If
    End Sub

    Private Sub buildSELGeneralResults()
        Dim SEApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim Row As Object
        Try
            ' GetObject with no path attaches to the running Solid Edge instance and throws if
            ' there is none. The units lookup on the next line needs an active document. Either
            ' failure lands in Catch before any column is built.
            SEApp = GetObject(, "SolidEdge.Application")
            ' Values are formatted through the active document's UnitsOfMeasure, while the
            ' precision arguments are read from RackGear.UOM.
            Dim UOM As UnitsOfMeasure = CType(SEApp.ActiveDocument, SolidEdgeDocument).UnitsOfMeasure
            StartResultGrid(SELGeneralResults, {SELGeneralResults_header1, SELGeneralResults_header2}, {SELGeneralResultsHeader1width, SELGeneralResultsHeader2width})

            ' Only Add shows this row; AddButDisable drops it here just like DoNotAdd. This
            ' differs from the load parameter grid, where AddButDisable gives a dash cell.
            If ActualGearRatioFlag_res = RowDecesion.Add Then
                Row = AddResultRow(SELGeneralResults, SELGeneralResults_row1)
                SetResultCell(SELGeneralResults, Row, 1, regionalObj.FormatNumber(RackGear.ActualGearRatioResult, ""), 1)
            End If
            Row = AddResultRow(SELGeneralResults, SELGeneralResults_row2)
            SetResultCell(SELGeneralResults, Row, 1, UOM.FormatUnit(1, RackGear.ModuleResult, RackGear.UOM.LengthPrecision), 2)
            Row = AddResultRow(SELGeneralResults, SELGeneralResults_row3)
            SetResultCell(SELGeneralResults, Row, 1, regionalObj.FormatNumber(RackGear.ContactRatioResult, ""), 3)
            ' The same rule as the gear ratio row applies: any flag other than Add leaves out the
            ' whole row, and the later rows keep their own row numbers.
            If ProductCenterDistanceFlag_Res = RowDecesion.Add Then
                Row = AddResultRow(SELGeneralResults, SELGeneralResults_row4)
                SetResultCell(SELGeneralResults, Row, 1, UOM.FormatUnit(1, RackGear.ProductCenterDistanceResult, RackGear.UOM.LengthPrecision), 4)
            End If
            Row = AddResultRow(SELGeneralResults, SELGeneralResults_row5)
            SetResultCell(SELGeneralResults, Row, 1, UOM.FormatUnit(1, RackGear.BaseCircularPitchResult, RackGear.UOM.LengthPrecision), 5)
            Row = AddResultRow(SELGeneralResults, SELGeneralResults_row6)
            SetResultCell(SELGeneralResults, Row, 1, UOM.FormatUnit(48, RackGear.DesignPowerResult), 6)
            Row = AddResultRow(SELGeneralResults, SELGeneralResults_row7)
            SetResultCell(SELGeneralResults, Row, 1, regionalObj.FormatNumber(RackGear.TotalUnitCorrectionResult, ""), 7)
            Row = AddResultRow(SELGeneralResults, SELGeneralResults_row8)
            SetResultCell(SELGeneralResults, Row, 1, UOM.FormatUnit(2, RackGear.OperatingPressureAngleResult, RackGear.UOM.AnglePrecision), 8)
        Catch ex As Exception
            ' The exception is not rethrown. The grid keeps the rows added so far and the method
            ' returns normally.
            ShowResultGridError(SEApp)
        Finally
            FinishResultGrid(SELGeneralResults)
        End Try
    End Sub

    ''' <summary>Rack in column 1, pinion in column 2.</summary>
    Private Sub buildSELCalculatedLoadParameters()
        Dim SEApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim Row As Object
        Dim Cell As String
        Try
            SEApp = GetObject(, "SolidEdge.Application")
            Dim UOM As UnitsOfMeasure = CType(SEApp.ActiveDocument, SolidEdgeDocument).UnitsOfMeasure
            StartResultGrid(SELCalculatedLoadParameters, {SELCalculatedLoadParameters_header1, SELCalculatedLoadParameters_header2, SELCalculatedLoadParameters_header3},
                            {SELCalculatedLoadParametersHeader1width, SELCalculatedLoadParametersHeader2width, SELCalculatedLoadParametersHeader3width})

            ' This row is added even when both unit correction flags are DoNotAdd, which leaves
            ' both value cells blank. Only the face width row below can be dropped as a whole.
            Row = AddResultRow(SELCalculatedLoadParameters, SELCalculatedLoadParameters_row1)
            Cell = FlagText(UnitCorrectionRackFlag_Res, regionalObj.FormatNumber(RackGear.UnitCorrectionRackResult, ""))
            If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 1, Cell, 1)
            Cell = FlagText(UnitCorrectionPinionFlag_Res, regionalObj.FormatNumber(RackGear.UnitCorrectionPinionResult, ""))
            If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 2, Cell, 1)

            Row = AddResultRow(SELCalculatedLoadParameters, SELCalculatedLoadParameters_row2)
            Cell = FlagText(SpeedRackFlag_Res, UOM.FormatUnit(12, RackGear.SpeedRackResult))
            If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 1, Cell, 2)
            ' The pinion speed is written without a flag check, so it shows even when the rack
            ' cell is a dash or blank.
            SetResultCell(SELCalculatedLoadParameters, Row, 2, UOM.FormatUnit(12, RackGear.SpeedPinionResult), 2)

            Row = AddResultRow(SELCalculatedLoadParameters, SELCalculatedLoadParameters_row3)
            Cell = FlagText(TorqueRackFlag_Res, UOM.FormatUnit(59, RackGear.TorqueRackResult, RackGear.UOM.TorquePrecision))
            If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 1, Cell, 3)
            ' As with speed, the pinion torque cell is written on every build regardless of
            ' TorqueRackFlag_Res.
            SetResultCell(SELCalculatedLoadParameters, Row, 2, UOM.FormatUnit(59, RackGear.TorquePinionResult), 3)

            Row = AddResultRow(SELCalculatedLoadParameters, SELCalculatedLoadParameters_row4)
            Cell = FlagText(NumberOfTeethRackFlag_Res, regionalObj.FormatNumber(RackGear.NoOfTeethRackResult, ""))
            If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 1, Cell, 4)
            Cell = FlagText(NumberOfTeethPinionFlag_Res, regionalObj.FormatNumber(RackGear.NoOfTeethPinionResult, ""))
            If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 2, Cell, 4)

            ' The row is dropped only when both flags are DoNotAdd. For example, with the rack
            ' flag AddButDisable and the pinion flag DoNotAdd, the row is added with " - " in the
            ' rack column and an empty pinion cell.
            If Not (FaceWidthRackFlag_res = RowDecesion.DoNotAdd And FaceWidthPinionFlag_res = RowDecesion.DoNotAdd) Then
                Row = AddResultRow(SELCalculatedLoadParameters, SELCalculatedLoadParameters_row5)
                Cell = FlagText(FaceWidthRackFlag_res, UOM.FormatUnit(1, RackGear.FaceWidthRackResult, RackGear.UOM.LengthPrecision))
                If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 1, Cell, 5)
                Cell = FlagText(FaceWidthPinionFlag_res, UOM.FormatUnit(1, RackGear.FaceWidthPinionResult, RackGear.UOM.LengthPrecision))
                If Cell IsNot Nothing Then SetResultCell(SELCalculatedLoadParameters, Row, 2, Cell, 5)
            End If

            Row = AddResultRow(SELCalculatedLoadParameters, SELCalculatedLoadParameters_row6)
            ' The rack cell of this row is a fixed dash, whatever the flags.
            SetResultCell(SELCalculatedLoadParameters, Row, 1, " - ", 6)
            SetResultCell(SELCalculatedLoadParameters, Row, 2, regionalObj.FormatNumber(RackGear.RevolutionsPinionResult, ""), 6)
        Catch ex As Exception
            ShowResultGridError(SEApp)
        Finally
            FinishResultGrid(SELCalculatedLoadParameters)
        End Try
    End Sub

    ''' <summary>Rack in column 1, pinion in column 2.</summary>
    Private Sub buildSELStrengthValidation()
        Dim SEApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim Row As Object
        Try
            SEApp = GetObject(, "SolidEdge.Application")
            Dim UOM As UnitsOfMeasure = CType(SEApp.ActiveDocument, SolidEdgeDocument).UnitsOfMeasure
            StartResultGrid(SELStrengthValidation, {SELStrengthValidation_header1, SELStrengthValidation_header2, SELStrengthValidation_header3},
                            {SELStrengthValidationHeader1width, SELStrengthValidationHeader2width, SELStrengthValidationHeader3width})

            ' No flags apply in this grid, so all four rows and both columns are always filled:
            ' bending stress and its safety factor first, then pitting.
            Row = AddResultRow(SELStrengthValidation, SELStrengthValidation_row1)
            SetResultCell(SELStrengthValidation, Row, 1, UOM.FormatUnit(27, RackGear.AllowableBendingStressRackResult), 1)
            SetResultCell(SELStrengthValidation, Row, 2, UOM.FormatUnit(27, RackGear.AllowableBendingStressPinionResult), 1)
            Row = AddResultRow(SELStrengthValidation, SELStrengthValidation_row2)
            ' Safety factors go through regionalObj.FormatNumber as plain numbers with no unit,
            ' unlike the stress rows formatted through the document units.
            SetResultCell(SELStrengthValidation, Row, 1, regionalObj.FormatNumber(RackGear.SaftyFactorInBendingRackResult, ""), 2)
            SetResultCell(SELStrengthValidation, Row, 2, regionalObj.FormatNumber(RackGear.SaftyFactorInBendingPinionResult, ""), 2)
            Row = AddResultRow(SELStrengthValidation, SELStrengthValidation_row3)
            SetResultCell(SELStrengthValidation, Row, 1, UOM.FormatUnit(27, RackGear.AllowablePittingStressRackResult), 3)
            SetResultCell(SELStrengthValidation, Row, 2, UOM.FormatUnit(27, RackGear.AllowablePittingStressPinionResult), 3)
            Row = AddResultRow(SELStrengthValidation, SELStrengthValidation_row4)
            SetResultCell(SELStrengthValidation, Row, 1, regionalObj.FormatNumber(RackGear.SaftyFactorInPittingRackRasult, ""), 4)
            SetResultCell(SELStrengthValidation, Row, 2, regionalObj.FormatNumber(RackGear.SaftyFactorInPittingPinionRasult, ""), 4)
        Catch ex As Exception
            ShowResultGridError(SEApp)
        Finally
            FinishResultGrid(SELStrengthValidation)
        End Try
    End Sub

    ''' <summary>The resonance speed row is for every standard but ANSI (1), as in the report.</summary>
    Private Sub buildSELForces()
        Dim SEApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim Row As Object
        Try
            SEApp = GetObject(, "SolidEdge.Application")
            Dim UOM As UnitsOfMeasure = CType(SEApp.ActiveDocument, SolidEdgeDocument).UnitsOfMeasure
            StartResultGrid(SELForces, {SELForces_header1, SELForces_header2}, {SELForcesHeader1width, SELForcesHeader2width})

            Row = AddResultRow(SELForces, SELForces_row1)
            SetResultCell(SELForces, Row, 1, UOM.FormatUnit(26, RackGear.TangentialForceResult), 1)
            Row = AddResultRow(SELForces, SELForces_row2)
            SetResultCell(SELForces, Row, 1, UOM.FormatUnit(26, RackGear.RadialForceResult), 2)
            Row = AddResultRow(SELForces, SELForces_row3)
            SetResultCell(SELForces, Row, 1, UOM.FormatUnit(26, RackGear.NormalForceResult), 3)
            Row = AddResultRow(SELForces, SELForces_row4)
            SetResultCell(SELForces, Row, 1, UOM.FormatUnit(37, RackGear.CircumferentialVelocityResult), 4)
            ' Rows 1 to 4 are always added. This fifth row depends only on StdChoosen, not on any
            ' row flag, and keeps row number 5 when shown.
            If StdChoosen <> 1 Then
                Row = AddResultRow(SELForces, SELForces_row5)
                SetResultCell(SELForces, Row, 1, UOM.FormatUnit(12, RackGear.ResonanceSpeedResult), 5)
            End If
        Catch ex As Exception
            ShowResultGridError(SEApp)
        Finally
            ' Column fitting and single-row selection apply even when the build stopped early in
            ' Catch.
            FinishResultGrid(SELForces)
        End Try
    End Sub

End Class
End Namespace
