Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form

    ''' <summary>The column headers of the pulley-pair lists: 1-2, 1-3 (and 2-3).</summary>
    Private Function PairCaption(ByVal First As Integer, ByVal Second As Integer, ByVal Joint As String) As String
        ' Joins the two pulley numbers around the joint text, for example (1, 3, "-") gives "1 -
        ' 3"; the report uses the same caption so its row labels match the list columns.
        Return First & " " & Joint & " " & Second
    End Function

    ''' <summary>
    ''' Adds one result row to a list: the label, then one cell per column; a cell of Nothing shows
    ''' " - ".
    ''' </summary>
    Private Sub AddResultRow(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Text As String, ByVal RowNumber As Integer, ByVal ParamArray Cells() As String)
        ' The returned item handle is what the cells below are written into; column 0 holds the
        ' label, so cell i of the array goes to column i + 1.
        Dim Item As Object = List.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, Text, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
        ' With no cells passed, UBound is -1 and the loop does not run, leaving a row with only
        ' its label.
        For i As Integer = 0 To UBound(Cells)
            If Cells(i) Is Nothing Then
                ' Every cell of the row carries the same RowNumber as its last argument, whether
                ' it shows a value or the placeholder.
                List.SetItem(Item, CShort(i + 1), 9, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, RowNumber)
            Else
                List.SetItem(Item, CShort(i + 1), 5, 0, 0, Cells(i), 0, 0, "", 0, 0, 0, 0, RowNumber)
            End If
        Next
    End Sub

    ''' <summary>Clears a two-column result list and sets its headers.</summary>
    Private Sub StartResultList(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Header1 As String, ByVal Width1 As Short, ByVal Header2 As String, ByVal Width2 As Short)
        Dim ColumnItem As Object
        ' Columns are rebuilt before the items are cleared, so the list never keeps rows from a
        ' different header layout.
        List.DeleteAllColumns()
        List.InsertColumn(0, Header1, 8198, Width1, 0, 0, 0, 8, ColumnItem)
        List.InsertColumn(1, Header2, 8198, Width2, 0, 0, 0, 8, ColumnItem)
        List.DeleteAllItems()
    End Sub

    ''' <summary>Shows the generic failure message once per form, when the host shows alerts.</summary>
    Private Sub ReportListFailure(ByVal App As SolidEdge.Framework.Interop.Application)
        ' App is Nothing when attaching to the running host failed, and then no message is shown
        ' at all.
        If Not App Is Nothing AndAlso App.DisplayAlerts Then
            ' InfinityResultPresent is shared by the three result builders, so once one of them
            ' has reported, later failures in any of them stay silent.
            If Not InfinityResultPresent Then
                MsgBox(errGeneric, vbInformation, Me.Text)
                InfinityResultPresent = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The input list of the pulley pairs: the transmission ratios 1-2 and 1-3 (a drop-down of
    ''' ArrayTransmissionRatio, item type 1) and the centre distances 1-2, 1-3 and 2-3 (item type 2),
    ''' each row only when one of its values is an input; CollectSELPulleyDimension2 reads them back.
    ''' </summary>
    Private Sub BuildPulleyDimensions2()
        Dim Item As Object
        Dim ColumnItem As Object
        Dim i, Index As Integer
        Dim seApp As SolidEdge.Framework.Interop.Application
        Dim seDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim Pairs As Integer
        Try
            ' GetObject with no path attaches to the running host; if none is running it throws,
            ' seApp stays Nothing and the Catch shows no message.
            seApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            seDoc = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            ' Pairs is the number of pulley-pair columns: 3 gives 1-2, 1-3 and 2-3, any other
            ' pulley count gives only 1-2, and the loops below index the three-element arrays from
            ' 0 to Pairs - 1.
            Pairs = IIf(VBelt.NumberOfPullys = 3, 3, 1)
            With SELPulleyDimensions2
                .DeleteAllColumns()
                ' Column 0 holds the row labels; the pair columns follow at positions 1 to Pairs,
                ' matching the CShort(i + 1) cell indexes used below.
                .InsertColumn(0, SELPulleyDimensions2_header1, 8198, SELPulleyDimensions2_Header1_width, 0, 0, 0, 8, ColumnItem)
                .InsertColumn(1, PairCaption(1, 2, SELPulleyDimensions2_header2), 8198, SELPulleyDimensions2_Header2_width, 0, 0, 0, 0, ColumnItem)
                If Pairs = 3 Then
                    .InsertColumn(2, PairCaption(1, 3, SELPulleyDimensions2_header2), 8198, SELPulleyDimensions2_Header3_width, 0, 0, 0, 0, ColumnItem)
                    .InsertColumn(3, PairCaption(2, 3, SELPulleyDimensions2_header2), 8198, SELPulleyDimensions2_Header4_width, 0, 0, 0, 0, ColumnItem)
                End If
                .DeleteAllItems()

                ' The third entry is a fixed DoNotAdd with a zero ratio, so with three pulleys the
                ' 2-3 column of the ratio row always shows the placeholder.
                Dim RatioFlags() As modIOVariables.AddAsPerGuide = {TransmissionRatioFlag_1_2, TransmissionRatioFlag_1_3, modIOVariables.AddAsPerGuide.DoNotAdd}
                Dim Ratios() As Double = {VBelt.TransmissionRatio_1_2, VBelt.TransmissionRatio_1_3, 0}
                ' With one pair, the 1-3 flag is ignored; the row appears only if some ratio in a
                ' shown column is an input.
                If RatioFlags(0) = modIOVariables.AddAsPerGuide.Add Or (Pairs = 3 And RatioFlags(1) = modIOVariables.AddAsPerGuide.Add) Then
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions2_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    For i = 0 To Pairs - 1
                        If RatioFlags(i) = modIOVariables.AddAsPerGuide.Add Then
                            ' Looks up the current ratio in the drop-down values by exact Double
                            ' equality; -1 means not found.
                            Index = -1
                            For j As Integer = 0 To UBound(ArrayTransmissionRatio)
                                If ArrayTransmissionRatio(j) = Ratios(i) Then Index = j : Exit For
                            Next
                            ' A ratio not yet in the list is appended so the drop-down can select
                            ' it, for example a list of 1, 1.5, 2 and a ratio of 2.5 gives Index 3
                            ' and a four-element list; the grown array stays grown for later
                            ' builds.
                            If Index < 0 Then
                                Index = UBound(ArrayTransmissionRatio) + 1
                                ReDim Preserve ArrayTransmissionRatio(Index)
                                ArrayTransmissionRatio(Index) = Ratios(i)
                            End If
                            ' The whole ArrayTransmissionRatio array is passed as the cell's
                            ' choices, with Index as the selected entry.
                            .SetItem(Item, CShort(i + 1), 6149, 0, 0, ArrayTransmissionRatio, 0, 0, "", 0, 0, 3, Index, 1)
                        Else
                            ' Columns whose ratio is not an input get the placeholder instead of a
                            ' drop-down, so the user cannot edit them.
                            .SetItem(Item, CShort(i + 1), 13, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
                        End If
                    Next
                End If

                Dim DistanceFlags() As modIOVariables.AddAsPerGuide = {CenterDistanceFlag_1_2, CenterDistanceFlag_1_3, CenterDistanceFlag_2_3}
                Dim Distances() As Double = {VBelt.CenterDistance_1_2, VBelt.CenterDistance_1_3, VBelt.CenterDistance_2_3}
                ' As with ratios, the distance row is added only when at least one shown column
                ' holds an input distance.
                If DistanceFlags(0) = modIOVariables.AddAsPerGuide.Add Or (Pairs = 3 And (DistanceFlags(1) = modIOVariables.AddAsPerGuide.Add Or DistanceFlags(2) = modIOVariables.AddAsPerGuide.Add)) Then
                    Item = .InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions2_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    For i = 0 To Pairs - 1
                        If DistanceFlags(i) = modIOVariables.AddAsPerGuide.Add Then
                            ' Distances are shown through the document's units of measure at the
                            ' length precision; CStr converts the returned value to the cell text.
                            .SetItem(Item, CShort(i + 1), 5, 0, 0, CStr(seDoc.UnitsOfMeasure.FormatUnit(1, Distances(i), VBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                        Else
                            .SetItem(Item, CShort(i + 1), 13, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ' Unlike the result lists, this message is not limited to once per form.
            If Not seApp Is Nothing AndAlso seApp.DisplayAlerts Then MsgBox(errGeneric, vbInformation, Me.Text)
        Finally
            ' Runs after a failure too, so a partly built list is still fitted and set to
            ' single-row selection.
            SELPulleyDimensions2.BestFitAllColumns()
            SELPulleyDimensions2.SingleRowSelection = True
            SELPulleyDimensions2.SetDirtyCellFontType(1)
            seApp = Nothing
            seDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The general results: power to transmit (when a result), design power, total power rating,
    ''' belt pitch length and the standard belt pitch length (when a result).
    ''' </summary>
    Private Sub BuildSELGeneralResults()
        Dim seApp As SolidEdge.Framework.Interop.Application
        Dim Doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            seApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            Doc = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            StartResultList(SELGeneralResults, SELGeneralResults_header1, SELGeneralResults_Header1_width, SELGeneralResults_header2, SELGeneralResults_Header2_width)
            ' Power to transmit is listed as a result only when it was not an input; row numbers
            ' stay fixed, so when this row is skipped the list starts at row number 2.
            If PowerFlag = modIOVariables.AddAsPerGuide.DoNotAdd Then AddResultRow(SELGeneralResults, SELGeneralResults_row1, 1, CStr(Doc.UnitsOfMeasure.FormatUnit(48, VBelt.PowerToBeTransmitedResult)))
            AddResultRow(SELGeneralResults, SELGeneralResults_row2, 2, CStr(Doc.UnitsOfMeasure.FormatUnit(48, VBelt.PowerResult)))
            AddResultRow(SELGeneralResults, SELGeneralResults_row3, 3, CStr(Doc.UnitsOfMeasure.FormatUnit(48, VBelt.TotalPowerRatingResult)))
            AddResultRow(SELGeneralResults, SELGeneralResults_row4, 4, CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.BeltPitchLengthResult, VBelt.UOM.LengthPrecision)))
            ' The standard pitch length is a result only when the belt pitch length was not an
            ' input.
            If BeltPitchLengthFlag = modIOVariables.AddAsPerGuide.DoNotAdd Then AddResultRow(SELGeneralResults, SELGeneralResults_row5, 5, CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.StandardBeltPitchLengthResult, VBelt.UOM.LengthPrecision)))
        Catch ex As Exception
            ' Any failure, including a missing host or document, goes to the shared once-per-form
            ' message.
            ReportListFailure(seApp)
        Finally
            SELGeneralResults.BestFitAllColumns()
            SELGeneralResults.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>
    ''' The belt forces: tangential, centrifugal, tight and slack side forces, the least operating
    ''' tension, the load on the bearing and the circumferential velocity.
    ''' </summary>
    Private Sub BuildSELForces()
        Dim seApp As SolidEdge.Framework.Interop.Application
        Dim Doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            seApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            Doc = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            StartResultList(SELForces, SELForces_header1, SELForces_Header1_width, SELForces_header2, SELForces_Header2_width)
            ' Each row number from 1 to 7 is fixed to its quantity; the unit code differs only for
            ' the velocity row.
            AddResultRow(SELForces, SELForces_row1, 1, CStr(Doc.UnitsOfMeasure.FormatUnit(26, VBelt.TangentialForce)))
            AddResultRow(SELForces, SELForces_row2, 2, CStr(Doc.UnitsOfMeasure.FormatUnit(26, VBelt.CentrifugalForce)))
            AddResultRow(SELForces, SELForces_row3, 3, CStr(Doc.UnitsOfMeasure.FormatUnit(26, VBelt.ForceInTightSideOfBelt)))
            AddResultRow(SELForces, SELForces_row4, 4, CStr(Doc.UnitsOfMeasure.FormatUnit(26, VBelt.ForceInStackSideOfBelt)))
            AddResultRow(SELForces, SELForces_row5, 5, CStr(Doc.UnitsOfMeasure.FormatUnit(26, VBelt.MinOperationalTension)))
            AddResultRow(SELForces, SELForces_row6, 6, CStr(Doc.UnitsOfMeasure.FormatUnit(26, VBelt.LoadOnBearing)))
            AddResultRow(SELForces, SELForces_row7, 7, CStr(Doc.UnitsOfMeasure.FormatUnit(37, VBelt.CircumferentialVelocity)))
        Catch ex As Exception
            ReportListFailure(seApp)
        Finally
            SELForces.BestFitAllColumns()
            SELForces.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>
    ''' The sheave and belt dimensions: sheave width, edge of the pulley, distance between grooves,
    ''' pitch width, least depth and height of the groove, groove angle, and the belt's nominal
    ''' width, pitch width and height.
    ''' </summary>
    Private Sub BuildDimensions()
        Dim seApp As SolidEdge.Framework.Interop.Application
        Dim Doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            seApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            Doc = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            StartResultList(SELDimensions, SELDimensions_header1, SELDimensions_Header1_width, SELDimensions_header2, SELDimensions_Header2_width)
            ' Lengths and Texts are matched by position, so both arrays must keep six entries in
            ' the same order as the loop bound of 5.
            Dim Lengths() As Double = {VBelt.SheaveWidth, VBelt.EdgeOfPulley, VBelt.CenterToCDGrooves, VBelt.PitchWidthOfGroove, VBelt.MinDepthOfGroove, VBelt.MinHeightOfGroove}
            Dim Texts() As String = {SELDimensions_row1, SELDimensions_row2, SELDimensions_row3, SELDimensions_row4, SELDimensions_row5, SELDimensions_row6}
            For i As Integer = 0 To 5
                ' Row number is i + 1, so these six length rows take numbers 1 to 6 and the rows
                ' after continue at 7.
                AddResultRow(SELDimensions, Texts(i), i + 1, CStr(Doc.UnitsOfMeasure.FormatUnit(1, Lengths(i), VBelt.UOM.LengthPrecision)))
            Next
            ' The groove angle is formatted with the angle precision rather than the length
            ' precision.
            AddResultRow(SELDimensions, SELDimensions_row7, 7, CStr(Doc.UnitsOfMeasure.FormatUnit(2, VBelt.NominalIncludedAngle, VBelt.UOM.AnglePrecision)))
            AddResultRow(SELDimensions, SELDimensions_row8, 8, CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.NominalWidthOfBelt, VBelt.UOM.LengthPrecision)))
            AddResultRow(SELDimensions, SELDimensions_row9, 9, CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.PitchWidthOfBelt, VBelt.UOM.LengthPrecision)))
            AddResultRow(SELDimensions, SELDimensions_row10, 10, CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.NominalHeightOfBelt, VBelt.UOM.LengthPrecision)))
        Catch ex As Exception
            ReportListFailure(seApp)
        Finally
            SELDimensions.BestFitAllColumns()
            SELDimensions.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the report: header, inputs, material (design table and host), guide, results and
    ''' failure reasons, each section appending to the working arrays; the last, still empty,
    ''' element of each is left out of the arrays handed back.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)
        ' -1 means no rows yet; each section gets lRowCount + 1 as its first index and writes its
        ' last index back through the ByRef argument.
        Dim lRowCount As Integer = -1
        ' Both working arrays start with one empty element; the helpers always fill that trailing
        ' element and grow by one, so one empty element stays at the end.
        Dim lCurSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim lCurRow(0) As SEERCommon.SEERReportClass.RowStructure
        Dim lCurReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure
        Try
            InitializeReportFor_Header(lCurReportHeader)
            InitializeReportFor_Inputs(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)
            ' This section adds nothing and leaves lRowsLastIndex as passed, so the next section
            ' starts at the same index.
            InitializeReportFor_MaterialDT(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)
            InitializeReportFor_MaterialSE(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)
            InitializeReportFor_Guide(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)
            InitializeReportFor_Results(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)
            InitializeReportFor_FailureReasons(lCurSubSection, lCurRow, lRowCount + 1, lRowCount)

            ' Drops the trailing empty element, for example three sections give UBound 3 and an
            ' output of indexes 0 to 2; with no sections UBound is 0 and the output is an empty
            ' array.
            ReDim lSubSection(UBound(lCurSubSection) - 1)
            ReDim lRows(UBound(lCurRow) - 1)
            ' The copy length equals the output length, so only the filled elements are copied.
            System.Array.Copy(lCurSubSection, lSubSection, UBound(lCurSubSection))
            System.Array.Copy(lCurRow, lRows, UBound(lCurRow))
            ' The header is assigned last, so an exception in any section leaves lReportHeader as
            ' the caller passed it, and the Catch discards the error.
            lReportHeader = lCurReportHeader
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The report header; in edit mode the document fields come from the summary of the selected
    ''' occurrence's part, which is opened only to read them.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
        Dim lApp As SolidEdge.Framework.Interop.Application
        Dim lAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim lSummaryInfo As SolidEdge.Framework.Interop.SummaryInfo
        Dim lPartDoc As SolidEdge.Part.Interop.PartDocument
        Dim lComponentPath As String
        Try
            lReportHeader.StrengthValidation = txtStrengthCheck.Text
            ' Now is converted with the current culture's date format.
            lReportHeader.DateCreated = CStr(Now)
            lReportHeader.GeneratedBy = System.Environment.UserName
            lReportHeader.ComponentName = ComponentName
            lReportHeader.Standard = StdChoosen
            ' Document fields default to empty strings and are filled only in edit mode below.
            lReportHeader.Author = ""
            lReportHeader.FileName = ""
            lReportHeader.Title = ""
            lReportHeader.DocumentNumber = ""
            lReportHeader.RevisionNumber = ""
            lReportHeader.ProjectName = ""
            If EditFlag = True Then
                lApp = GetObject(, "SolidEdge.Application")
                lAsmDoc = lApp.ActiveDocument
                ' The first selected item must be an occurrence; otherwise the cast throws and the
                ' header keeps the fields set so far.
                lComponentPath = (CType(lAsmDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName)
                ' Opening the part makes it the active document, so focus is returned to this form
                ' and the assembly is reactivated after reading the summary.
                lPartDoc = lApp.Documents.Open(lComponentPath)
                lSummaryInfo = lPartDoc.SummaryInfo
                lReportHeader.FileName = lComponentPath
                lReportHeader.Author = lSummaryInfo.Author
                lReportHeader.Title = lSummaryInfo.Title
                lReportHeader.DocumentNumber = lSummaryInfo.DocumentNumber
                lReportHeader.RevisionNumber = lSummaryInfo.RevisionNumber
                lReportHeader.ProjectName = lSummaryInfo.ProjectName
                Focus()
                ' Closing with False closes the part without saving, since it was opened only to
                ' read its summary fields.
                lPartDoc.Close(False)
                lAsmDoc.Activate()
            End If
        Catch ex As System.Exception
        Finally
            lSummaryInfo = Nothing
            lApp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The inputs: the calculation parameters (power, torque and speed only where they are
    ''' inputs), then the pulley dimensions (pitch diameters that are inputs, mounting holes) and the
    ''' pulley-pair inputs (ratios and centre distances that are inputs).
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim Doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' AddReportRow increments before writing, so starting one below lRowsStartIndex puts the
        ' first row at lRowsStartIndex, for example a start of 0 gives Index -1 and the first row
        ' at 0.
        Dim Index As Integer = lRowsStartIndex - 1
        Dim Current As Integer
        Try
            ' A failure here or later ends the section silently, and the Finally still reports how
            ' far Index got.
            Doc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

            ' AddReportSection sets Current, which every row below uses for its section type.
            AddReportSection(lSubSection, Current, groupCalculationParameters.Text, SEERCommon.SEERReportClass.SubSection.Inputs)
            AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row1, CStr(ArrayGrooveProfile(VBelt.GrooveProfile)))
            ' IIf evaluates both lookups, so VBelt.Section must be a valid index in ArraySection1
            ' and ArraySection2 even though only one is shown.
            AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row2, CStr(IIf(VBelt.GrooveProfile = 0, ArraySection1(VBelt.Section), ArraySection2(VBelt.Section))))
            AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row3, CStr(VBelt.NumberOfPullys))
            AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row4, CStr(VBelt.NumberOfBelts))
            ' Pitch length, power, torque and speed are listed here only when they were inputs;
            ' otherwise they belong to the results.
            If BeltPitchLengthFlag = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row5, CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.BeltPitchLength, VBelt.UOM.LengthPrecision)))
            If PowerFlag = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row6, CStr(Doc.UnitsOfMeasure.FormatUnit(48, VBelt.Power)))
            If TorqueFlag = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row7, CStr(Doc.UnitsOfMeasure.FormatUnit(59, VBelt.Torque)))
            If SpeedFlag = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row8, CStr(Doc.UnitsOfMeasure.FormatUnit(12, VBelt.Speed)))
            AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row9, CStr(VBelt.Efficiency))
            AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row10, CStr(VBelt.BeltSlip))
            AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row11, CStr(VBelt.ServiceFactor))
            If AdjustCenterDistanceFlag = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELCalculationParameters_row12, CStr(ArrayAdjustCenterDistance(VBelt.AdjustCenterDistance)))

            AddReportSection(lSubSection, Current, groupPulleyDimensions1.Text, SEERCommon.SEERReportClass.SubSection.Inputs_Dim1)
            Dim PitchFlags() As modIOVariables.AddAsPerGuide = {PitchDiameterFlag1, PitchDiameterFlag2, PitchDiameterFlag3}
            ' One pass per pulley; PitchFlags has three entries, so this relies on NumberOfPullys
            ' being at most 3.
            For p As Integer = 0 To VBelt.NumberOfPullys - 1
                ' The pulley number is appended to the label, for example p = 0 gives "<label> 1";
                ' pitch diameters appear only when they were inputs, mounting holes always.
                If PitchFlags(p) = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELPulleyDimensions1_row1 & " " & (p + 1), CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt(p).PitchDiameter, VBelt.UOM.LengthPrecision)))
                AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELPulleyDimensions1_row2 & " " & (p + 1), CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt(p).MountingHoleDia, VBelt.UOM.LengthPrecision)))
            Next

            AddReportSection(lSubSection, Current, groupPulleyDimensions2.Text, SEERCommon.SEERReportClass.SubSection.Inputs_Dim2)
            ' Ratios are written with plain CStr, not through units of measure, and use the same
            ' pair caption as the list columns.
            If TransmissionRatioFlag_1_2 = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELPulleyDimensions2_row1 & " " & PairCaption(1, 2, SELPulleyDimensions2_header2), CStr(VBelt.TransmissionRatio_1_2))
            If VBelt.NumberOfPullys = 3 And TransmissionRatioFlag_1_3 = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELPulleyDimensions2_row1 & " " & PairCaption(1, 3, SELPulleyDimensions2_header2), CStr(VBelt.TransmissionRatio_1_3))
            If CenterDistanceFlag_1_2 = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELPulleyDimensions2_row2 & " " & PairCaption(1, 2, SELPulleyDimensions2_header2), CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistance_1_2, VBelt.UOM.LengthPrecision)))
            ' The 1-3 and 2-3 distances exist only for three pulleys, matching the list columns.
            If VBelt.NumberOfPullys = 3 Then
                If CenterDistanceFlag_1_3 = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELPulleyDimensions2_row2 & " " & PairCaption(1, 3, SELPulleyDimensions2_header2), CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistance_1_3, VBelt.UOM.LengthPrecision)))
                If CenterDistanceFlag_2_3 = modIOVariables.AddAsPerGuide.Add Then AddReportRow(lRows, Index, lSubSection(Current).SubSectionType, SELPulleyDimensions2_row2 & " " & PairCaption(2, 3, SELPulleyDimensions2_header2), CStr(Doc.UnitsOfMeasure.FormatUnit(1, VBelt.CenterDistance_2_3, VBelt.UOM.LengthPrecision)))
            End If
        Catch ex As Exception
        Finally
            ' Set in Finally so the next section starts after whatever rows were written, even
            ' after a failure; with no rows it equals lRowsStartIndex - 1.
            lRowsLastIndex = Index
            Doc = Nothing
        End Try
    End Sub

    ''' <summary>Appends a report section and makes it the current one.</summary>
    Private Sub AddReportSection(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef Current As Integer, ByVal Heading As String, ByVal Type As SEERCommon.SEERReportClass.SubSection)
        ' The trailing empty element becomes the new section, then the array grows by one so an
        ' empty element again follows it, for example UBound 0 fills element 0 and grows to UBound
        ' 1.
        Current = UBound(lSubSection)
        lSubSection(Current).SubSectionHeading = Heading
        lSubSection(Current).SubSectionType = Type
        ReDim Preserve lSubSection(Current + 1)
    End Sub

    ''' <summary>Appends a report row at Index + 1 and leaves one empty element after it.</summary>
    Private Sub AddReportRow(ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByRef Index As Integer, ByVal Type As SEERCommon.SEERReportClass.SubSection, ByVal Text As String, ByVal Value As String)
        ' In the report flow Index + 1 already equals UBound, so the first write fills the
        ' trailing empty element and the growth check only matters when a caller starts further
        ' ahead.
        Index = Index + 1
        If Index > UBound(lRows) Then ReDim Preserve lRows(Index)
        lRows(Index).SubSectionType = Type
        lRows(Index).RowText = Text
        lRows(Index).RowValue = Value
        ' Keeps one empty element after the row, giving UBound = Index + 1, which
        ' InitializeReportClass relies on when it drops the last element.
        ReDim Preserve lRows(Index + 1)
    End Sub

    ''' <summary>The V-belt drive has no design-table material; the section adds nothing.</summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
    End Sub

End Class
End Namespace
