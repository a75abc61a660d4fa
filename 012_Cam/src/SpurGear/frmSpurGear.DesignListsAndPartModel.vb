Option Strict Off
Option Explicit On

Imports SEERCommon
Imports SEERModel
Imports SELISTCTRLXLib

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

    ' The design-parameter lists (SEList1, SEList2), their input handler for list 1, the general
    ' results list and the part builder, written like the bevel gear's buildSElist1/2,
    ' CollectSEList1, buildSELGeneralResults and ModelABlock. The rows, their guide flags and the
    ' values are those of the report (InitializeReportFor_Inputs and _Results); the last argument
    ' of SetItem is the row number, which CollectSEList1/2 and SEList1_OnItemClicked read back.

    Private Const InsertLast As SELVInsertAfter = SELVInsertAfter.SELVInsertLast

    ''' <summary>
    ''' Appends a row at the end of List with Caption in column 0 and returns the row handle that
    ''' SetSpurCell and SetItem need. Rows appear in call order, so the order of calls in each
    ''' builder is the order shown on screen.
    ''' </summary>
    Private Function AddSpurRow(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Caption As String) As Object
        Return List.InsertItem(0, InsertLast, 1, Caption, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Writes Text into one cell of Row and stores RowNumber on it. The number names the quantity,
    ''' not its place: with the helix angle row hidden, the module row is shown third but still
    ''' carries 4, so CollectSEList1 still treats it as the module. Both cells of a two-column row
    ''' get the same number.
    ''' </summary>
    Private Sub SetSpurCell(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Row As Object, ByVal Column As Integer, ByVal Text As String, ByVal RowNumber As Integer)
        List.SetItem(Row, Column, 5, 0, 0, Text, 0, 0, "", 0, 0, 0, 0, RowNumber)
    End Sub

    ''' <summary>
    ''' Rebuilds the columns from Headers and Widths, which are read at the same index. Widths
    ''' therefore needs at least as many entries as Headers, or the loop throws. The first column
    ''' gets a different format flag from the others.
    ''' </summary>
    Private Sub StartSpurList(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Headers() As String, ByVal Widths() As Short)
        Dim vColumnHeader As Object = Nothing
        ' Columns are dropped before the items, and every builder calls this first. Calling a
        ' builder again therefore replaces the list instead of appending to it, which
        ' CollectSEList1 relies on when it rebuilds list 2.
        List.DeleteAllColumns()
        For c As Integer = 0 To Headers.Length - 1
            List.InsertColumn(c, Headers(c), 8198, Widths(c), 0, 0, 0, If(c = 0, 8, 0), vColumnHeader)
        Next
        List.DeleteAllItems()
    End Sub

    ''' <summary>Design parameters 1: ratio, angles, module, centre distance, hand, fillet and the factors the guide asks for.</summary>
    Private Sub buildSElist1()
        ' Attaching to the running application is inside the Try as well. If that fails, the
        ' message is shown and the old rows stay, because StartSpurList has not run yet. A later
        ' failure leaves only the rows added so far.
        Try
            Dim MyApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
            ' All unit formatting here goes through the active document's units, so lengths and
            ' angles appear in that document's unit settings and precision.
            Dim U As SolidEdge.Framework.Interop.UnitsOfMeasure = CType(MyApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).UnitsOfMeasure
            Dim Row As Object
            StartSpurList(SEList1, {SEList1_header1, SEList1_header2}, {SEList1Header1width, SEList1Header2width})

            ' Rows 1, 2 and 7 are always added. Each of the other rows depends on its own guide
            ' flag, and the row number passed stays the same whether or not earlier rows were
            ' skipped.
            Row = AddSpurRow(SEList1, SEList1_row1)
            SetSpurCell(SEList1, Row, 1, regionalObj.FormatNumber(SpurGear.DesiredGearRatio, ""), 1)
            Row = AddSpurRow(SEList1, SEList1_row2)
            SetSpurCell(SEList1, Row, 1, U.FormatUnit(2, SpurGear.PressureAngle, SpurGear.UOM.AnglePrecision), 2)
            If HelixAngleFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row3)
                SetSpurCell(SEList1, Row, 1, U.FormatUnit(2, SpurGear.HelixAngle, SpurGear.UOM.AnglePrecision), 3)
            End If
            If NumOfModuleFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row4)
                SetSpurCell(SEList1, Row, 1, U.FormatUnit(1, SpurGear.Module_Renamed, SpurGear.UOM.LengthPrecision), 4)
            End If
            If CenterDistanceFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row5)
                SetSpurCell(SEList1, Row, 1, U.FormatUnit(1, SpurGear.CentreDistance, SpurGear.UOM.LengthPrecision), 5)
            End If
            If HelixAngleDirectionFlag = AddRowAsPerGuide.AddRow Then
                ' A drop-down of the two hands; the current one is selected.
                Row = AddSpurRow(SEList1, SEList1_row6)
                ' The drop-down is filled from arrayDirection, and CInt(SpurGear.Direction) is
                ' passed as its selected entry. The row still carries 6 as its last argument, so
                ' edits to it reach the direction case of CollectSEList1.
                SEList1.SetItem(Row, 1, 6149, 0, 0, arrayDirection, 0, 0, "", 0, 0, 2, CInt(SpurGear.Direction), 6)
            End If
            Row = AddSpurRow(SEList1, SEList1_row7)
            SetSpurCell(SEList1, Row, 1, U.FormatUnit(1, SpurGear.RootFillet, SpurGear.UOM.LengthPrecision), 7)
            If TotalUnitCorrectionFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row8)
                SetSpurCell(SEList1, Row, 1, regionalObj.FormatNumber(SpurGear.TotalUnitCorrection, ""), 8)
            End If
            If GearAccuracyFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row9)
                SetSpurCell(SEList1, Row, 1, regionalObj.FormatNumber(SpurGear.GearAccuracy, ""), 9)
            End If
            If ApplicationFactorFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row10)
                SetSpurCell(SEList1, Row, 1, regionalObj.FormatNumber(SpurGear.ApplicationFactor, ""), 10)
            End If
            If PinionMountConstantFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row11)
                ' The mounting constant may be negative. Its localised negative sign is turned
                ' into a plain minus for display, and case 11 of CollectSEList1 rewrites the cell
                ' the same way.
                SetSpurCell(SEList1, Row, 1, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SpurGear.MountingConstant, ""))), 11)
            End If
            ' This one flag adds two rows, 12 and 13. Both therefore appear or disappear together.
            If DurabilityFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row12)
                SetSpurCell(SEList1, Row, 1, regionalObj.FormatNumber(SpurGear.Durability, ""), 12)
                Row = AddSpurRow(SEList1, SEList1_row13)
                SetSpurCell(SEList1, Row, 1, regionalObj.FormatNumber(SpurGear.ToothRootSurfaceFactor, ""), 13)
            End If
            ' ToothRootFactor is tested against the same AddRow value as the flags above, and it
            ' controls row 14.
            If ToothRootFactor = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList1, SEList1_row14)
                SetSpurCell(SEList1, Row, 1, regionalObj.FormatNumber(SpurGear.AdvancedRoughnessFactor, ""), 14)
            End If
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        Finally
            ' The Finally runs after an error too, so columns are always fitted and the dirty-cell
            ' font and single-row selection are always set, even on a partly built list.
            SEList1.BestFitAllColumns()
            SEList1.SetDirtyCellFontType(1)
            SEList1.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>Design parameters 2: pinion in column 1, gear in column 2 (the gear's tooth count follows the ratio).</summary>
    Private Sub buildSElist2()
        Try
            Dim MyApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
            Dim U As SolidEdge.Framework.Interop.UnitsOfMeasure = CType(MyApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).UnitsOfMeasure
            ' L turns a length into a string with the design's length precision. It is used for
            ' the face widths and the mounting hole diameters below.
            Dim L = Function(v As Double) CStr(U.FormatUnit(1, v, SpurGear.UOM.LengthPrecision))
            Dim Row As Object
            StartSpurList(SEList2, {SEList2_header1, SEList2_header2, SEList2_header3}, {SEList2Header1width, SEList2Header2width, SEList2Header3width})

            ' The tooth count row sets both cells, pinion in column 1 and gear in column 2, and
            ' both cells carry row number 1.
            If NumOfTeethFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList2, SEList2_row1)
                SetSpurCell(SEList2, Row, 1, regionalObj.FormatNumber(SpurGear.NumberOfTeethP, ""), 1)
                SetSpurCell(SEList2, Row, 2, regionalObj.FormatNumber(SpurGear.NumberOfTeethG, ""), 1)
            End If
            If FaceWidthFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList2, SEList2_row2)
                SetSpurCell(SEList2, Row, 1, L(SpurGear.FaceWidthP), 2)
                SetSpurCell(SEList2, Row, 2, L(SpurGear.FaceWidthG), 2)
            End If
            If UnitCorrectionFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList2, SEList2_row3)
                SetSpurCell(SEList2, Row, 1, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.UnitCorrectionP)), 3)
                SetSpurCell(SEList2, Row, 2, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.UnitCorrectionG)), 3)
            End If
            If PowerFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList2, SEList2_row4)
                ' Power, speed and torque are entered for the pinion only, so the gear column
                ' shows "-". The gear's values appear in the general results list instead.
                SetSpurCell(SEList2, Row, 1, U.FormatUnit(48, SpurGear.PowerP), 4)
                SetSpurCell(SEList2, Row, 2, "-", 4)
            End If
            If SpeedFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList2, SEList2_row5)
                SetSpurCell(SEList2, Row, 1, U.FormatUnit(12, SpurGear.SpeedP), 5)
                SetSpurCell(SEList2, Row, 2, "-", 5)
            End If
            If TorqueFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList2, SEList2_row6)
                SetSpurCell(SEList2, Row, 1, U.FormatUnit(59, SpurGear.TorqueP), 6)
                SetSpurCell(SEList2, Row, 2, "-", 6)
            End If
            ' The efficiency row has no guide flag and is always added, with "-" in the gear
            ' column.
            Row = AddSpurRow(SEList2, SEList2_row7)
            SetSpurCell(SEList2, Row, 1, regionalObj.FormatNumber(SpurGear.EffeciencyP, ""), 7)
            SetSpurCell(SEList2, Row, 2, "-", 7)
            ' ContactStressFlag adds two rows at once: the contact size factors as row 8 and the
            ' bending size factors as row 9.
            If ContactStressFlag = AddRowAsPerGuide.AddRow Then
                Row = AddSpurRow(SEList2, SEList2_row8)
                SetSpurCell(SEList2, Row, 1, regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorContactP, ""), 8)
                SetSpurCell(SEList2, Row, 2, regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorContactG, ""), 8)
                Row = AddSpurRow(SEList2, SEList2_row9)
                SetSpurCell(SEList2, Row, 1, regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorBendingP, ""), 9)
                SetSpurCell(SEList2, Row, 2, regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorBendingG, ""), 9)
            End If
            ' The mounting hole row is always added. Only its gear cell depends on the gear type.
            Row = AddSpurRow(SEList2, SEList2_row10)
            SetSpurCell(SEList2, Row, 1, L(SpurGear.MountingHoleDiameterP), 10)
            ' An internal gear (a ring) has no mounting hole.
            SetSpurCell(SEList2, Row, 2, If(SpurGear.Guide.GearType = SpurGearStructure.ComponentType.gear, L(SpurGear.MountingHoleDiameterG), "-"), 10)
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        Finally
            SEList2.BestFitAllColumns()
            SEList2.SetDirtyCellFontType(1)
            SEList2.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads an edited cell of list 1 back into the design, by the row number stored on the row,
    ''' and shows the value as kept. Text that does not read as a value keeps the old value. A new
    ''' ratio also gives the gear's tooth count.
    ''' </summary>
    Private Sub CollectSEList1(ByVal hItem As Object, ByVal hColumn As Object)
        ' There is no Try here. A failure to attach, to read the stored row number or to parse the
        ' text passes up to the caller.
        Dim App As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim U As SolidEdge.Framework.Interop.UnitsOfMeasure = CType(App.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).UnitsOfMeasure
        Dim hitem1 As Object = Nothing
        Dim Flags1 As Object = Nothing
        Dim item_Text As Object = Nothing
        Dim item_type As Object = Nothing

        ' Column 0 holds the caption, so an edit there changes no design value and is ignored.
        If CInt(hColumn) = 0 Then Exit Sub
        ' GetItem returns the cell text, the stored row number in item_type, and the flags. The
        ' flags are read only in case 6, for the drop-down's choice.
        SEList1.GetItem(hItem, hColumn, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, hitem1, Nothing, item_Text, Nothing, item_type, Nothing, Nothing, Nothing, Nothing, Nothing, Flags1)
        Dim Text As String = CStr(item_Text)
        ' Convert.ToInt32 throws if the stored value does not read as an integer, and that error
        ' is not caught here.
        Dim RowNumber As Integer = Convert.ToInt32(Convert.ToString(item_type))

        ' Each case stores the new value and then rewrites the cell from the stored value. The
        ' cell thus shows the value as kept and formatted, not the raw text typed. A row number
        ' with no case changes nothing.
        Select Case RowNumber
            Case 1
                SpurGear.DesiredGearRatio = regionalObj.Get_ValidLocalValue(SpurGear.DesiredGearRatio, Text, "")
                SetSpurCell(SEList1, hItem, 1, regionalObj.FormatNumber(SpurGear.DesiredGearRatio, ""), 1)
                ' The gear's tooth count is the pinion's count times the ratio; for example, 20
                ' teeth and a ratio of 2.5 give 50. The formatted result is assigned back through
                ' late conversion under Option Strict Off. List 2 is then rebuilt so the new count
                ' is shown.
                SpurGear.NumberOfTeethG = regionalObj.FormatNumber(SpurGear.NumberOfTeethP * SpurGear.DesiredGearRatio)
                buildSElist2()
            Case 2
                ' Parsing and the rewrite below use the same unit code, so the cell shows the
                ' parsed angle in the document's own format.
                SpurGear.PressureAngle = U.ParseUnit(2, Text)
                SetSpurCell(SEList1, hItem, 1, U.FormatUnit(2, SpurGear.PressureAngle, SpurGear.UOM.AnglePrecision), 2)
            Case 3
                SpurGear.HelixAngle = U.ParseUnit(2, Text)
                SetSpurCell(SEList1, hItem, 1, U.FormatUnit(2, SpurGear.HelixAngle, SpurGear.UOM.AnglePrecision), 3)
            Case 4
                SpurGear.Module_Renamed = U.ParseUnit(1, Text)
                SetSpurCell(SEList1, hItem, 1, U.FormatUnit(1, SpurGear.Module_Renamed, SpurGear.UOM.LengthPrecision), 4)
            Case 5
                SpurGear.CentreDistance = U.ParseUnit(1, Text)
                SetSpurCell(SEList1, hItem, 1, U.FormatUnit(1, SpurGear.CentreDistance, SpurGear.UOM.LengthPrecision), 5)
            Case 6
                ' The drop-down gives the index of the chosen hand in its flags.
                SpurGear.Direction = Val(Convert.ToString(Flags1))
            Case 7
                SpurGear.RootFillet = U.ParseUnit(1, Text)
                SetSpurCell(SEList1, hItem, 1, U.FormatUnit(1, SpurGear.RootFillet, SpurGear.UOM.LengthPrecision), 7)
            Case 8
                ' If Reject_LocalisedMinusInput returns True, TotalUnitCorrection is left as it
                ' was. The rewrite below then replaces the typed text with the kept value.
                If regionalObj.Reject_LocalisedMinusInput(Text) = False Then
                    SpurGear.TotalUnitCorrection = regionalObj.Convert_MinusToLocalisedNegativeNumber(regionalObj.Get_ValidLocalValue(SpurGear.TotalUnitCorrection, Text, ""))
                End If
                ' The stored value is shown with a plain minus, matching how buildSElist1 first
                ' shows row 8.
                SetSpurCell(SEList1, hItem, 1, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.TotalUnitCorrection, "")), 8)
            Case 9
                SpurGear.GearAccuracy = regionalObj.Get_ValidLocalValue(SpurGear.GearAccuracy, Text, "")
                SetSpurCell(SEList1, hItem, 1, regionalObj.FormatNumber(SpurGear.GearAccuracy, ""), 9)
            Case 10
                SpurGear.ApplicationFactor = regionalObj.Get_ValidLocalValue(SpurGear.ApplicationFactor, Text, "")
                SetSpurCell(SEList1, hItem, 1, regionalObj.FormatNumber(SpurGear.ApplicationFactor, ""), 10)
            Case 11
                ' The mounting constant accepts negative values here, unlike row 8, which first
                ' passes its text through the rejection check.
                SpurGear.MountingConstant = regionalObj.Get_ValidLocalValue(SpurGear.MountingConstant, Text, "")
                SetSpurCell(SEList1, hItem, 1, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SpurGear.MountingConstant, ""))), 11)
            Case 12
                SpurGear.Durability = regionalObj.Get_ValidLocalValue(SpurGear.Durability, Text, "")
                SetSpurCell(SEList1, hItem, 1, regionalObj.FormatNumber(SpurGear.Durability, ""), 12)
            Case 13
                SpurGear.ToothRootSurfaceFactor = regionalObj.Get_ValidLocalValue(SpurGear.ToothRootSurfaceFactor, Text, "")
                SetSpurCell(SEList1, hItem, 1, regionalObj.FormatNumber(SpurGear.ToothRootSurfaceFactor, ""), 13)
            Case 14
                SpurGear.AdvancedRoughnessFactor = regionalObj.Get_ValidLocalValue(SpurGear.AdvancedRoughnessFactor, Text, "")
                SetSpurCell(SEList1, hItem, 1, regionalObj.FormatNumber(SpurGear.AdvancedRoughnessFactor, ""), 14)
        End Select
    End Sub

    ''' <summary>General results: the pair's values, then the pinion (column 1) and gear (column 2) results.</summary>
    Private Sub buildSELGeneralResults()
        ' Unlike the two input lists, the Catch here is empty. A failure shows no message and
        ' leaves the rows added before it.
        Try
            Dim MyApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
            Dim U As SolidEdge.Framework.Interop.UnitsOfMeasure = CType(MyApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument).UnitsOfMeasure
            ' A, L and N format an angle, a length, and a plain number with its negative sign
            ' shown as a plain minus.
            Dim A = Function(v As Double) CStr(U.FormatUnit(2, v, SpurGear.UOM.AnglePrecision))
            Dim L = Function(v As Double) CStr(U.FormatUnit(1, v, SpurGear.UOM.LengthPrecision))
            Dim N = Function(v As Double) CStr(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(v, "")))
            Dim Row As Object
            StartSpurList(SELGeneralResults, {SELGeneralResults_header1, SELGeneralResults_header2, SELGeneralResults_header3},
                          {SELGeneralResultsHeader1width, SELGeneralResultsHeader2width, SELGeneralResultsHeader3width})

            ' The row numbers here, 1 to 22, belong to this list only. CollectSEList1 reads back
            ' only SEList1, so these numbers are never routed to an edit.
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row12)
            SetSpurCell(SELGeneralResults, Row, 1, N(SpurGear.ActualGearRatioP), 12)
            ' Each result row here appears only when the matching input row is hidden. For
            ' example, with the module absent from list 1, ModuleResultP is shown here, so each
            ' quantity appears once, either as an input or as a result.
            If NumOfModuleFlag = AddRowAsPerGuide.DoNotAddRow Then
                Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row11)
                SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.ModuleResultP), 11)
            End If
            If TotalUnitCorrectionFlag = AddRowAsPerGuide.DoNotAddRow Then
                Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row19)
                SetSpurCell(SELGeneralResults, Row, 1, N(SpurGear.TotalUnitCorrectionResultP), 19)
            End If
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row10)
            SetSpurCell(SELGeneralResults, Row, 1, N(SpurGear.ContactRatioP), 10)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row1)
            SetSpurCell(SELGeneralResults, Row, 1, A(SpurGear.TanPressureAngleP), 1)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row2)
            SetSpurCell(SELGeneralResults, Row, 1, A(SpurGear.OperatingPressureAngleP), 2)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row3)
            SetSpurCell(SELGeneralResults, Row, 1, A(SpurGear.TanOperatingPressureAngleP), 3)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row4)
            SetSpurCell(SELGeneralResults, Row, 1, A(SpurGear.BaseHelixAngleP), 4)
            ' The helix result is also skipped for an internal gear. It reuses list 1's row 3
            ' caption but carries its own number, 21.
            If HelixAngleFlag = AddRowAsPerGuide.DoNotAddRow And SpurGear.Guide.GearType <> SEERSpurGuide.SpurGearType.InternalGear Then
                Row = AddSpurRow(SELGeneralResults, SEList1_row3)
                SetSpurCell(SELGeneralResults, Row, 1, A(SpurGear.HelixAngleResult), 21)
            End If
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row5)
            SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.ProductCenterDistanceP), 5)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row6)
            SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.TanModuleP), 6)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row7)
            SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.CircularPitchP), 7)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row8)
            SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.TanCircularPitchP), 8)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row9)
            SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.BaseCircularPitchP), 9)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row20)
            SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.RootFilletResultP), 20)

            ' When tooth counts are not inputs, both the pinion and gear counts appear here on one
            ' row.
            If NumOfTeethFlag = AddRowAsPerGuide.DoNotAddRow Then
                Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row13)
                SetSpurCell(SELGeneralResults, Row, 1, N(SpurGear.NumberOfTeethResultP), 13)
                SetSpurCell(SELGeneralResults, Row, 2, N(SpurGear.NumberOfTeethResultG), 13)
            End If
            If FaceWidthFlag = AddRowAsPerGuide.DoNotAddRow Then
                ' This reuses list 2's face width caption and carries number 22.
                Row = AddSpurRow(SELGeneralResults, SEList2_row2)
                SetSpurCell(SELGeneralResults, Row, 1, L(SpurGear.FaceWidthResultP), 22)
                SetSpurCell(SELGeneralResults, Row, 2, L(SpurGear.FaceWidthResultG), 22)
            End If
            ' The face width ratio row is always shown, with a value for each gear.
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row17)
            SetSpurCell(SELGeneralResults, Row, 1, N(SpurGear.FaceWidthRatioP), 17)
            SetSpurCell(SELGeneralResults, Row, 2, N(SpurGear.FaceWidthRatioG), 17)
            If UnitCorrectionFlag = AddRowAsPerGuide.DoNotAddRow Then
                Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row18)
                SetSpurCell(SELGeneralResults, Row, 1, N(SpurGear.UnitCorrectionResultP), 18)
                SetSpurCell(SELGeneralResults, Row, 2, N(SpurGear.UnitCorrectionResultG), 18)
            End If
            ' Power, speed and torque results fill both columns. They use the same format codes as
            ' the pinion inputs in list 2.
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row14)
            SetSpurCell(SELGeneralResults, Row, 1, U.FormatUnit(48, SpurGear.PowerResultP), 14)
            SetSpurCell(SELGeneralResults, Row, 2, U.FormatUnit(48, SpurGear.PowerResultG), 14)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row15)
            SetSpurCell(SELGeneralResults, Row, 1, U.FormatUnit(12, SpurGear.SpeedResultP), 15)
            SetSpurCell(SELGeneralResults, Row, 2, U.FormatUnit(12, SpurGear.SpeedResultG), 15)
            Row = AddSpurRow(SELGeneralResults, SELGeneralResults_row16)
            SetSpurCell(SELGeneralResults, Row, 1, U.FormatUnit(59, SpurGear.TorqueResultP), 16)
            SetSpurCell(SELGeneralResults, Row, 2, U.FormatUnit(59, SpurGear.TorqueResultG), 16)
        Catch ex As Exception
        Finally
            SELGeneralResults.BestFitAllColumns()
            SELGeneralResults.SetDirtyCellFontType(1)
            SELGeneralResults.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tooth form of one gear of the pair in the active part (pass 0 the pinion, pass 1
    ''' the gear; CurrentGearNumber 11/12 external pair, 21/22 pinion and internal gear). An edit
    ''' first deletes the gear's tooth pattern and tooth, found by their stored system names. The
    ''' involute flank is sampled from the base circle to the tip circle (metres) and handed, with
    ''' the blank's dimensions in mm, to the gear builders of 017 (as the rack's pinion is built).
    ''' Returns True when the part could not be built.
    ''' </summary>
    Private Function ModelABlock(ByVal iCount As Short, ByVal EditFileName As String) As Boolean
        Try
            ' Gear numbers 12 and 22 take the gear's values, and any other number takes the
            ' pinion's. Only 22 builds an internal gear, so 11 and 21 both produce an external
            ' pinion.
            Dim IsGear As Boolean = (CurrentGearNumber = 12 OrElse CurrentGearNumber = 22)
            Dim IsInternal As Boolean = (CurrentGearNumber = 22)
            ' Doc is late-bound, so the feature calls below are resolved at run time under Option
            ' Strict Off.
            Dim Doc As Object = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

            If EditFlag Then
                Dim ToothName As String = If(IsGear, EditToothFeatureNameG, EditToothFeatureNameP)
                Dim PatternName As String = If(IsGear, EditToothPatternNameG, EditToothPatternNameP)
                ' Matching features are collected first and deleted afterwards, so the Features
                ' collection is not changed while it is being enumerated. Only the stored tooth
                ' and pattern names are matched here.
                Dim Features As New List(Of Object)
                For Each f As Object In Doc.Models.Item(1).Features
                    If f.SystemName = ToothName OrElse f.SystemName = PatternName Then Features.Add(f)
                Next
                For Each f As Object In Features
                    f.Delete()
                Next
            End If

            ' Diameters and widths are multiplied by 1000 for the builders, so a stored 0.05
            ' becomes 50.
            Dim Teeth As Double = If(IsGear, SpurGear.NumberOfTeethResultG, SpurGear.NumberOfTeethResultP)
            Dim TipDia As Double = If(IsGear, SpurGear.OutsideDiameterG, SpurGear.OutsideDiameterP) * 1000
            Dim BaseDia As Double = If(IsGear, SpurGear.BaseDiameterG, SpurGear.BaseDiameterP) * 1000
            Dim PitchDia As Double = If(IsGear, SpurGear.PitchDiameterG, SpurGear.PitchDiameterP) * 1000
            Dim RootDia As Double = If(IsGear, SpurGear.RootDiameterG, SpurGear.RootDiameterP) * 1000
            Dim Width As Double = If(IsGear, SpurGear.FaceWidthResultG, SpurGear.FaceWidthResultP) * 1000
            Dim Hole As Double = If(IsGear, SpurGear.MountingHoleDiameterG, SpurGear.MountingHoleDiameterP) * 1000
            ' The fillet always comes from the pinion's result, whichever gear is being built.
            Dim Fillet As Double = SpurGear.RootFilletResultP * 1000

            ' Flank points (x, y) of the involute of the base circle, up to the tip circle.
            Dim Flank As New List(Of Double)
            Dim BaseR As Double = BaseDia / 2
            ' Limit is the involute parameter where the curve meets the tip circle. A point at t
            ' lies at radius BaseR·sqrt(1+t²), so t = sqrt((Rtip/BaseR)²−1). With base 40 and tip
            ' 50, BaseR is 20 and Limit is sqrt(625/400−1) = 0.75; at that t the point is about
            ' (24.86, 2.66), at radius 25. If the tip is not larger than the base, Limit is 0 and
            ' every point is (BaseR, 0).
            Dim Limit As Double = If(TipDia > BaseDia, Math.Sqrt((TipDia / 2) ^ 2 / BaseR ^ 2 - 1), 0)
            ' Eleven evenly spaced samples are stored as x, y pairs. Flank thus holds 22 values,
            ' and Flank.Count \ 2 passes 11 points.
            For k As Integer = 0 To 10
                Dim t As Double = Limit * k / 10
                ' Dividing by 1000 puts the flank points back in metres, while the diameters
                ' passed beside them stay in mm.
                Flank.Add(BaseR * (Math.Cos(t) + t * Math.Sin(t)) / 1000)
                Flank.Add(BaseR * (Math.Sin(t) - t * Math.Cos(t)) / 1000)
            Next

            Dim Names As clsRackGearModel.SystemNames
            ' Dims has indices 0 to 4. Only 1 to 4 are filled below, and element 0 keeps its
            ' default.
            Dim Dims(4) As clsRackGearModel.dim_array
            Dim Builder As New clsRackGearModel()
            Dim Result As Integer
            If IsInternal Then
                Dims(1).dim_name = "ID" : Dims(1).dim_value = TipDia
                ' For the internal ring, the inner diameter is the tip diameter and the outer
                ' diameter is 1.3 times the root diameter; for example, a root of 100 gives 130.
                ' That outer value is passed both as a dimension and as an argument.
                Dims(2).dim_name = "OD" : Dims(2).dim_value = RootDia * 1.3
                Dims(3).dim_name = "GW" : Dims(3).dim_value = Width
                Dims(4).dim_name = "PD" : Dims(4).dim_value = PitchDia
                ' Teeth is passed in two argument positions, for both builders.
                Result = Builder.RSE_InternalGear(Flank.ToArray(), Flank.Count \ 2, Teeth, Teeth, Width, RootDia, Fillet, BaseDia, TipDia, PitchDia, 360, RootDia * 1.3, Dims, Names)
            Else
                ' The external gear's named dimensions are root, hole, width and pitch, in that
                ' order from 1 to 4.
                Dims(1).dim_name = "RD" : Dims(1).dim_value = RootDia
                Dims(2).dim_name = "HD" : Dims(2).dim_value = Hole
                Dims(3).dim_name = "GW" : Dims(3).dim_value = Width
                Dims(4).dim_name = "PD" : Dims(4).dim_value = PitchDia
                Result = Builder.RSE_ExternalGear(Flank.ToArray(), Flank.Count \ 2, Teeth, Teeth, Width, PitchDia, RootDia, Fillet, BaseDia, Hole, Dims, TipDia, Names)
            End If
            ' Only a result of 1 counts as failure. Any other value goes on to store the feature
            ' names.
            If Result = 1 Then Return True

            ' The names filled in by the builder are kept so the next edit pass (EditFlag) can
            ' find and delete this gear's tooth and pattern. The pinion's and gear's names are
            ' kept apart, so rebuilding one leaves the other's features alone.
            If IsGear Then
                EditToothFeatureNameG = Names.ToothFeatureName
                EditToothPatternNameG = Names.ToothPatternName
                EditSimplyProtFeatureNameG = Names.SimplyProtFeatureName
                EditSimplyCutFeatureNameG = Names.SimplyCutFeatureName
            Else
                EditToothFeatureNameP = Names.ToothFeatureName
                EditToothPatternNameP = Names.ToothPatternName
                EditSimplyProtFeatureNameP = Names.SimplyProtFeatureName
                EditSimplyCutFeatureNameP = Names.SimplyCutFeatureName
            End If
            Return False
        Catch ex As Exception
            ' Any exception, such as no running instance or no active document, is reported only
            ' through the True return. No message is shown.
            Return True
        End Try
    End Function

End Class
End Namespace
