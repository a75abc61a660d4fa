Imports SEERCommon

Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

#Region "SEL lists"

    ''' <summary>
    ''' Rebuilds the input dimensions list (like the compression spring's buildSELInputs):
    ''' the rows the guide offers (flag 0), each with the row number its DataChanged handler reads.
    ''' The wire diameter is a drop-down of the material's diameters.
    ''' </summary>
    Private Sub buildSELInputDimensions()
        ' Handle of the wire diameter row, the only row this method inserts itself; the other rows
        ' come from AddInputRow.
        Dim newItem As Object
        Dim myDefaultItem As Object
        Dim SwError2 As Integer
        Dim ii As Short
        Dim lTempDefault() As Object
        Dim i As Object
        Dim SolidEdgeFrameworkSupport_definst As SolidEdge.Framework.Interop.Application
        Dim SwDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' With no path, GetObject attaches to the running Solid Edge instance. If none is
            ' running it throws, and because the variable is still Nothing, the Catch below always
            ' shows the message.
            SolidEdgeFrameworkSupport_definst = GetObject(, "SolidEdge.Application")
            SwDocument = SolidEdgeFrameworkSupport_definst.ActiveDocument

            ' The columns and then the items are cleared on every call, so each rebuild starts
            ' from an empty list and never duplicates rows.
            SELInputDimensions.DeleteAllColumns()
            SELInputDimensions.InsertColumn(0, SELInputDimensions_header1, 8198, SELInputDimensionsHeader1width, 0, 0, 0, 8, myDefaultItem)
            SELInputDimensions.InsertColumn(1, SELInputDimensions_header2, 8198, SELInputDimensionsHeader2width, 0, 0, 0, 0, myDefaultItem)
            SELInputDimensions.DeleteAllItems()

            ' ReDim gives ArrayWireDiaSize + 1 slots, indices 0 to ArrayWireDiaSize, which is the
            ' same range the loop fills.
            ReDim lTempDefault(ArrayWireDiaSize)
            ' The current wire diameter is formatted the same way as each choice, so the match
            ' below compares display strings at the document's length precision. For example,
            ' 1.999 and 2.0 both match when both format to the same text.
            i = SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WireDia, ExtensionSpring.UOM.LengthPrecision)
            For ii = 0 To ArrayWireDiaSize
                lTempDefault(ii) = SwDocument.UnitsOfMeasure.FormatUnit(1, ArrayWireDia(ii), ExtensionSpring.UOM.LengthPrecision)
                ' The loop has no Exit For, so if several choices format alike, the last one is
                ' selected. If none match, SwError2 stays 0 and the first diameter is preselected.
                If i = lTempDefault(ii) Then
                    SwError2 = ii
                End If
            Next ii

            ' A flag of 0 means the guide offers the row; any other value leaves the wire diameter
            ' out of the list.
            If WireDiaFlag = 0 Then
                newItem = SELInputDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputDimensions_row1)
                ' The two SetItem calls differ only in the value 2 or 3 passed just before the
                ' selected index.
                If WireDiaComboFlag = 0 Then
                    SELInputDimensions.SetItem(newItem, 1, 6149, 0, 0, lTempDefault, 0, 0, "", 0, 0, 2, SwError2, 1)
                Else
                    SELInputDimensions.SetItem(newItem, 1, 6149, 0, 0, lTempDefault, 0, 0, "", 0, 0, 3, SwError2, 1)
                End If
            End If
            ' Lengths use unit type 1 at the document's length precision, and forces use unit type
            ' 26 with no precision argument. Spring index and total coils have no unit and go
            ' through regionalObj.FormatNumber.
            AddInputRow(FreelengthFlag, SELInputDimensions_row2, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.Freelength, ExtensionSpring.UOM.LengthPrecision), 2)
            AddInputRow(SpringIndexFlag, SELInputDimensions_row3, regionalObj.FormatNumber(ExtensionSpring.SpringIndex, ""), 3)
            AddInputRow(OutsideDiameterFlag, SELInputDimensions_row4, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.OutsideDiameter, ExtensionSpring.UOM.LengthPrecision), 4)
            AddInputRow(MeanDiameterFlag, SELInputDimensions_row5, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MeanDiameter, ExtensionSpring.UOM.LengthPrecision), 5)
            AddInputRow(InsideDiameterFlag, SELInputDimensions_row6, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.InsideDiameter, ExtensionSpring.UOM.LengthPrecision), 6)
            AddInputRow(LengthAtAppliedLoadFlag, SELInputDimensions_row7, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtAppliedLoad, ExtensionSpring.UOM.LengthPrecision), 7)
            AddInputRow(LengthAtPreloadFlag, SELInputDimensions_row8, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtPreload, ExtensionSpring.UOM.LengthPrecision), 8)
            AddInputRow(WorkingDeflectionFlag, SELInputDimensions_row9, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WorkingDeflection, ExtensionSpring.UOM.LengthPrecision), 9)
            AddInputRow(MinimumForceFlag, SELInputDimensions_row10, SwDocument.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MinimumForce), 10)
            AddInputRow(MaximumForceFlag, SELInputDimensions_row11, SwDocument.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MaximumForce), 11)
            AddInputRow(TotalCoilsFlag, SELInputDimensions_row12, regionalObj.FormatNumber(ExtensionSpring.TotalCoils, ""), 12)

        Catch ex As Exception
            ' After attaching to Solid Edge, the error is shown only while Solid Edge alerts are
            ' enabled.
            If SolidEdgeFrameworkSupport_definst Is Nothing OrElse SolidEdgeFrameworkSupport_definst.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Text)
            End If
        Finally
            ' Finally also runs after a failure, so the column fit and selection settings apply to
            ' whatever rows were added before the error.
            SELInputDimensions.BestFitAllColumns()
            SELInputDimensions.SingleRowSelection = True
            SELInputDimensions.SetDirtyCellFontType(1)
            SolidEdgeFrameworkSupport_definst = Nothing
            SwDocument = Nothing
            newItem = Nothing
            lTempDefault = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Rows whose flag is not 0 are skipped, so row numbers in the list can have gaps, for example
    ''' 2 and 4 without 3.
    ''' </summary>
    Private Sub AddInputRow(ByVal flag As AddRowAsPerGuide, ByVal text As String, ByVal value As String, ByVal rowId As Integer)
        If flag <> 0 Then Exit Sub
        Dim newItem As Object = SELInputDimensions.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, text)
        ' Format 5 makes the value cell plain text. The final argument is the row number the
        ' DataChanged handler uses to tell rows apart.
        SELInputDimensions.SetItem(newItem, 1, 5, 0, 0, value, 0, 0, "", 0, 0, 0, 0, rowId)
    End Sub

    ''' <summary>
    ''' Rebuilds the general parameters list (like the compression spring's routine of the
    ''' same name): the rows the guide offers, then safety factor, coil direction and coiling
    ''' process, then the hook type and hook height; row numbers as SELGeneralParameters_DataChanged
    ''' reads them.
    ''' </summary>
    Private Sub buildSELGeneralParameters()
        Dim newItem As Object
        Dim myDefaultItem As Object
        Dim SwError2 As Integer
        Dim SolidEdgeFrameworkSupport_definst As SolidEdge.Framework.Interop.Application
        Dim SwDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' The same attach rule as in buildSELInputDimensions applies: with no running Solid
            ' Edge the Catch always shows the message.
            SolidEdgeFrameworkSupport_definst = GetObject(, "SolidEdge.Application")
            SwDocument = SolidEdgeFrameworkSupport_definst.ActiveDocument

            SELGeneralParameters.DeleteAllColumns()
            SELGeneralParameters.InsertColumn(0, SELGeneralParameters_header1, 8198, SELGeneralParametersHeader1width, 0, 0, 0, 8, myDefaultItem)
            SELGeneralParameters.InsertColumn(1, SELGeneralParameters_header2, 8198, SELGeneralParametersHeader2width, 0, 0, 0, 0, myDefaultItem)
            SELGeneralParameters.DeleteAllItems()

            AddGeneralRow(MinInsideDiameterFlag, SELGeneralParameters_row1, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MinInsideDiameter, ExtensionSpring.UOM.LengthPrecision), 1)
            AddGeneralRow(MaxOutsideDiameterFlag, SELGeneralParameters_row2, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MaxOutsideDiameter, ExtensionSpring.UOM.LengthPrecision), 2)
            ' AddGeneralList does not check any flag, so the caller tests the flag here, and again
            ' for the hook type row.
            If AssemblyDimensionsInputsFlag = 0 Then
                AddGeneralList(SELGeneralParameters_row3, ArrayAssemblyDimensionsInput, ExtensionSpring.SelectAssemblyDimensionsInputs, 3)
            End If
            AddGeneralRow(MinimumDeflectionFlag, SELGeneralParameters_row4, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MinimumDeflection, ExtensionSpring.UOM.LengthPrecision), 4)
            AddGeneralRow(MaximumDeflectionFlag, SELGeneralParameters_row5, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MaximumDeflection, ExtensionSpring.UOM.LengthPrecision), 5)

            ' Reset to 0 so that a safety factor missing from ArraySafty selects the first entry.
            SwError2 = 0
            For i As Short = 0 To UBound(ArraySafty)
                ' Val reads only a period as the decimal separator, so an entry like "1.5" matches
                ' a SaftyFactor of 1.5. Exit For keeps the first match if an entry repeats.
                If ExtensionSpring.SaftyFactor = Val(ArraySafty(i)) Then
                    SwError2 = i
                    Exit For
                End If
            Next i
            AddGeneralList(SELGeneralParameters_row6, ArraySafty, SwError2, 6)
            ' Coil direction and coiling process are stored as indices and used directly as the
            ' selected position in their arrays.
            AddGeneralList(SELGeneralParameters_row7, ArrayCoilDirection, ExtensionSpring.CoilDirection, 7)
            AddGeneralList(SELGeneralParameters_row8, ArrayCoilingProcess, ExtensionSpring.CoilingProcess, 8)
            ' Row number 9 is what SELGeneralParameters_OnItemClicked reads back as the item type,
            ' and only that value opens the hook picker dialog.
            If HookTypeFlag = 0 Then
                AddGeneralList(SELGeneralParameters_row9, ArrayHookType, ExtensionSpring.HookType, 9)
            End If
            ' Row number 10 is not used here; the hook height row keeps number 11.
            AddGeneralRow(HookHeightFlag, SELGeneralParameters_row11, SwDocument.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.HookHeight, ExtensionSpring.UOM.LengthPrecision), 11)

        Catch ex As Exception
            If SolidEdgeFrameworkSupport_definst Is Nothing OrElse SolidEdgeFrameworkSupport_definst.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Text)
            End If
        Finally
            SELGeneralParameters.BestFitAllColumns()
            SELGeneralParameters.SingleRowSelection = True
            SELGeneralParameters.SetDirtyCellFontType(1)
            SolidEdgeFrameworkSupport_definst = Nothing
            SwDocument = Nothing
        End Try
    End Sub

    Private Sub AddGeneralRow(ByVal flag As AddRowAsPerGuide, ByVal text As String, ByVal value As String, ByVal rowId As Integer)
        If flag <> 0 Then Exit Sub
        Dim newItem As Object = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, text)
        SELGeneralParameters.SetItem(newItem, 1, 5, 0, 0, value, 0, 0, "", 0, 0, 0, 0, rowId)
    End Sub

    ''' <summary>
    ''' Format 6157 with style 2 shows choices as a drop-down with selected as its index. Rows added
    ''' this way are always shown; they are not filtered by a flag.
    ''' </summary>
    Private Sub AddGeneralList(ByVal text As String, ByVal choices() As Object, ByVal selected As Integer, ByVal rowId As Integer)
        Dim newItem As Object = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, text)
        SELGeneralParameters.SetItem(newItem, 1, 6157, 0, 0, choices, 0, 0, "", 0, 0, 2, selected, rowId)
    End Sub

#End Region

#Region "Report Generation"

    ''' <summary>
    ''' The result dimensions and strength check subsections, with the rows the result lists show.
    ''' </summary>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' Any failure in attaching to Solid Edge, or in what follows, lands in the empty
            ' Catch. The rows already written stay, and lRowsLastIndex keeps its incoming value.
            doc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
            Dim p As Integer = ExtensionSpring.UOM.LengthPrecision
            ' idx starts one below lRowsStartIndex because AddReportRow increments it before
            ' writing, so the first row lands exactly at lRowsStartIndex.
            Dim idx As Integer = lRowsStartIndex - 1

            ' The last slot of lSubSection is filled, then the array grows by one. This keeps the
            ' rule that the final entry is always the empty slot for the next subsection.
            Dim s As Integer = UBound(lSubSection)
            lSubSection(s).SubSectionHeading = frameResultDimensions.Text
            lSubSection(s).SubSectionType = SEERReportClass.SubSection.SS_SELResultDimensions
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            ' The type is read back after the ReDim; Preserve keeps the filled entry intact.
            Dim t As SEERReportClass.SubSection = lSubSection(s).SubSectionType
            ' When the assembly dimension inputs row is hidden, rows 7 to 9 are reported whatever
            ' their own flags say. For example, with AssemblyDimensionsInputsFlag 1 and
            ' LengthAtPreloadFlag DoNotAddRow, the preload length is still reported.
            Dim lengths As Boolean = (AssemblyDimensionsInputsFlag <> 0)

            AddReportRow(lRows, idx, t, WireDiaFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row1, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WireDiaResult, p))
            AddReportRow(lRows, idx, t, FreelengthFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row2, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.FreelengthResult, p))
            AddReportRow(lRows, idx, t, SpringIndexFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row3, regionalObj.FormatNumber(ExtensionSpring.SpringIndexResult, ""))
            AddReportRow(lRows, idx, t, OutsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row4, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.OutsideDiameterResult, p))
            AddReportRow(lRows, idx, t, MeanDiameterFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row5, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.MeanDiameterResult, p))
            AddReportRow(lRows, idx, t, InsideDiameterFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row6, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.InsideDiameterResult, p))
            AddReportRow(lRows, idx, t, lengths Or LengthAtAppliedLoadFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row7, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtAppliedLoadResult, p))
            AddReportRow(lRows, idx, t, lengths Or LengthAtPreloadFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row8, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthAtPreloadResult, p))
            AddReportRow(lRows, idx, t, lengths Or WorkingDeflectionFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row9, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.WorkingDeflectionResult, p))
            AddReportRow(lRows, idx, t, MinimumForceFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row10, doc.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MinimumForceResult))
            AddReportRow(lRows, idx, t, MaximumForceFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row11, doc.UnitsOfMeasure.FormatUnit(26, ExtensionSpring.MaximumForceResult))
            AddReportRow(lRows, idx, t, TotalCoilsFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row12, regionalObj.FormatNumber(ExtensionSpring.TotalCoilsResult, ""))
            ' The hook height factor has no flag and is always reported.
            AddReportRow(lRows, idx, t, True, SELResultDimensions_row13, regionalObj.FormatNumber(ExtensionSpring.HookHeightFactorResult, ""))
            AddReportRow(lRows, idx, t, HookHeightFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row14, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.HookHeightResult, p))
            ' HookTypeResult is used as an index into ArrayHookType, so it must lie within that
            ' array's bounds.
            AddReportRow(lRows, idx, t, HookTypeFlag = AddRowAsPerGuide.DoNotAddRow, SELResultDimensions_row15, ArrayHookType(ExtensionSpring.HookTypeResult))

            s = UBound(lSubSection)
            lSubSection(s).SubSectionHeading = frmOutput1.Text
            lSubSection(s).SubSectionType = SEERReportClass.SubSection.StrengthCheck
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            t = lSubSection(s).SubSectionType
            ' Every strength check row is reported unconditionally. Dimensionless values go
            ' through FormatNumber, and stresses use unit type 27.
            AddReportRow(lRows, idx, t, True, SELStrengths_row1, regionalObj.FormatNumber(ExtensionSpring.WahlCorrectionFactor))
            AddReportRow(lRows, idx, t, True, SELStrengths_row2, regionalObj.FormatNumber(ExtensionSpring.SpringConstant))
            AddReportRow(lRows, idx, t, True, SELStrengths_row3, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.LengthOfCoiledPart, p))
            AddReportRow(lRows, idx, t, True, SELStrengths_row4, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.PreloadedDeflection, p))
            AddReportRow(lRows, idx, t, True, SELStrengths_row5, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.TotalDeflection, p))
            AddReportRow(lRows, idx, t, True, SELStrengths_row6, doc.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.AllowableTorsionalStress))
            AddReportRow(lRows, idx, t, True, SELStrengths_row7, doc.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.PreloadStress))
            AddReportRow(lRows, idx, t, True, SELStrengths_row8, doc.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.FullLoadStress))
            AddReportRow(lRows, idx, t, True, SELStrengths_row9, doc.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.InitialTension))
            AddReportRow(lRows, idx, t, True, SELStrengths_row10, doc.UnitsOfMeasure.FormatUnit(27, ExtensionSpring.FreeStateStress))
            AddReportRow(lRows, idx, t, True, SELStrengths_row11, doc.UnitsOfMeasure.FormatUnit(1, ExtensionSpring.TheoreticThreadPitch, p))
            ' idx now points at the last row written. If no row was added, it equals
            ' lRowsStartIndex - 1.
            lRowsLastIndex = idx
        Catch ex As Exception

        Finally
            doc = Nothing
        End Try
    End Sub

    Private Sub AddReportRow(ByRef lRows() As SEERReportClass.RowStructure, ByRef idx As Integer, ByVal t As SEERReportClass.SubSection,
                             ByVal shown As Boolean, ByVal text As String, ByVal value As String)
        ' Rows that are not shown leave idx unchanged, so the rows written stay contiguous.
        If Not shown Then Exit Sub
        idx = idx + 1
        ' lRows(idx) must already exist. This holds when the caller starts at UBound(lRows),
        ' because each write grows the array by one and leaves an empty trailing slot for the next
        ' row.
        lRows(idx).SubSectionType = t
        lRows(idx).RowText = text
        ' Values are passed through regionalObj.Convert_LocalisedNegativeSignToMinus before being
        ' stored, so any localised negative sign reaches the report as a minus sign.
        lRows(idx).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(value)
        ReDim Preserve lRows(UBound(lRows) + 1)
    End Sub

    ''' <summary>
    ''' A numbered failure-reasons subsection, only while the failure button is enabled.
    ''' </summary>
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try
            ' The whole subsection is skipped while the failure button is disabled, and in that
            ' case lRowsLastIndex is left as passed in.
            If Me.btnDisplayFailuerForm.Enabled = True Then
                Dim s As Integer = UBound(lSubSection)
                lSubSection(s).SubSectionHeading = DisplayFailureFormCaption
                lSubSection(s).SubSectionType = SEERReportClass.SubSection.Failure_Reasons
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)
                Dim idx As Integer = lRowsStartIndex - 1
                ' This call comes before the loop, which then reads FailReasonStringsForReport.
                OpenDisplayFailReasonsForm(False)
                For n As Integer = 0 To UBound(FailReasonStringsForReport)
                    idx = idx + 1
                    lRows(idx).SubSectionType = lSubSection(s).SubSectionType
                    ' Reasons are numbered from 1, so index 0 appears in the report as "1".
                    lRows(idx).RowText = CStr(n + 1)
                    lRows(idx).RowValue = FailReasonStringsForReport(n)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Next n
                ' Errors are swallowed, so a failure partway through leaves the rows already
                ' written and the incoming last index.
                lRowsLastIndex = idx
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
End Namespace
