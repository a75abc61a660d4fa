Imports SEERCommon.SEERReportClass
Imports SEERCommon.SEERReportClass.SubSection

Namespace Shaft
Partial Friend Class frmShaft

    ''' <summary>The report's header: the date, the user, the component and standard, and for an edited part its file's summary.</summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As ReportHeaderStructure)
        ' Every header field is filled whatever happens: the identity fields come first, and the
        ' file fields start empty so a new, unedited part reports blanks. If attaching to Solid
        ' Edge or opening the part throws, the empty Catch keeps whatever was set before the
        ' failure.
        Dim App As SolidEdge.Framework.Interop.Application
        Try
            With lReportHeader
                .DateCreated = Now
                .GeneratedBy = System.Environment.UserName
                .ComponentName = ComponentName
                .Standard = stdChoosen
                .Author = "" : .FileName = "" : .Title = "" : .DocumentNumber = "" : .RevisionNumber = "" : .ProjectName = ""
                If EditFlag = True Then
                    App = GetObject(, "SolidEdge.Application")
                    ' SelectSet is 1-based, so only the first selected occurrence supplies the
                    ' file, and this throws when nothing is selected.
                    Dim PartFileName As String = App.ActiveDocument.SelectSet.Item(1).OccurrenceFileName
                    Dim Part As SolidEdge.Part.Interop.PartDocument = App.Documents.Open(PartFileName)
                    .FileName = PartFileName
                    .Author = Part.SummaryInfo.Author
                    .Title = Part.SummaryInfo.Title
                    .DocumentNumber = Part.SummaryInfo.DocumentNumber
                    .RevisionNumber = Part.SummaryInfo.RevisionNumber
                    .ProjectName = Part.SummaryInfo.ProjectName
                    ' The part opened just for its summary is closed without saving.
                    Part.Close(False)
                End If
            End With
        Catch ex As Exception
        Finally
            App = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The inputs: each section (type, diameter, length), each support (distance) and each load
    ''' (distance, radial forces and moments in both planes, axial force, torque).
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' Rows are written at the index after idxRows, so starting one below puts the first row at
        ' lRowsStartIndex.
        Dim idxRows As Integer = lRowsStartIndex - 1
        ' Lengths are formatted in the active document's units. Forces and moments go through
        ' regionalObj with fixed N and Nm captions instead.
        Dim Uom As Object = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument.UnitsOfMeasure
        Dim i As Short

        AddSubSection(lSubSection, groupShaftParameters.Text, Inputs)
        ' Each of the three groups produces 3 rows per section, 1 per support and 6 per load. For
        ' example, 2 sections, 2 supports and 1 load give 6 + 2 + 6 = 14 rows, ending at
        ' lRowsStartIndex + 13.
        For i = 1 To mShaft.Count
            AddRow(lRows, idxRows, Inputs, i & ". " & SELShaftParameters_Row1, CStr(sectionTypeStr(mShaft.Item(i).SectionType)), "")
            AddRow(lRows, idxRows, Inputs, i & ". " & SELShaftParameters_Row2, Uom.FormatUnit(1, mShaft.Item(i).Diameter), "")
            AddRow(lRows, idxRows, Inputs, i & ". " & SELShaftParameters_Row3, Uom.FormatUnit(1, mShaft.Item(i).Length), "")
        Next

        AddSubSection(lSubSection, groupSupportParameters.Text, Inputs_Dim1)
        For i = 1 To mShaft.SupportCount
            AddRow(lRows, idxRows, Inputs_Dim1, i & ". " & SELSupports_Row3, Uom.FormatUnit(1, mShaft.Supports(i).SupportDistance), "")
        Next

        AddSubSection(lSubSection, groupLoadParameters.Text, Inputs_Dim2)
        For i = 1 To mShaft.LoadCount
            With mShaft.Loads(i)
                AddRow(lRows, idxRows, Inputs_Dim2, i & ". " & SELLoads_Row3, Uom.FormatUnit(1, .loadDistance), "")
                AddRow(lRows, idxRows, Inputs_Dim2, i & ". " & SELLoads_Row4, regionalObj.FormatNumber(.RadialForce_XYPlane, ""), strUnit_N)
                AddRow(lRows, idxRows, Inputs_Dim2, i & ". " & SELLoads_Row5, regionalObj.FormatNumber(.RadialForce_XZPlane, ""), strUnit_N)
                AddRow(lRows, idxRows, Inputs_Dim2, i & ". " & SELLoads_Row6, regionalObj.FormatNumber(.BendingMoment_XYPlane, ""), strUnit_Nm)
                AddRow(lRows, idxRows, Inputs_Dim2, i & ". " & SELLoads_Row7, regionalObj.FormatNumber(.BendingMoment_XZPlane, ""), strUnit_Nm)
                AddRow(lRows, idxRows, Inputs_Dim2, i & ". " & SELLoads_Row8, regionalObj.FormatNumber(.AxialForce, ""), strUnit_N)
                AddRow(lRows, idxRows, Inputs_Dim2, i & ". " & SELLoads_Row9, regionalObj.FormatNumber(.Torque, ""), strUnit_Nm)
            End With
        Next
        ' This is the index of the last row written, which is where the next builder's rows
        ' continue from.
        lRowsLastIndex = idxRows
    End Sub

    ''' <summary>
    ''' Fills the spare element at UBound and then appends a new spare one. The array must therefore
    ''' hold at least one element on entry, and successive calls build the subsections in call
    ''' order.
    ''' </summary>
    Private Shared Sub AddSubSection(ByRef lSubSection() As SubSectionStructure, ByVal Heading As String, ByVal Type As SubSection)
        lSubSection(UBound(lSubSection)).SubSectionHeading = Heading
        lSubSection(UBound(lSubSection)).SubSectionType = Type
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)
    End Sub

    ''' <summary>
    ''' Increments before writing and grows the array after, so lRows must already have an element
    ''' at the first index written. Each grown slot then takes the next row.
    ''' </summary>
    Private Shared Sub AddRow(ByRef lRows() As RowStructure, ByRef idxRows As Integer, ByVal Type As SubSection, ByVal Text As String, ByVal Value As String, ByVal Unit As String)
        idxRows += 1
        lRows(idxRows).SubSectionType = Type
        lRows(idxRows).RowText = Text
        lRows(idxRows).RowValue = Value
        lRows(idxRows).RowUnit = Unit
        ReDim Preserve lRows(UBound(lRows) + 1)
    End Sub

End Class

''' <summary>The unit kinds the result lists format with (host unit types).</summary>
Friend Enum DimensionType
    ''' <summary>
    ''' The values are the host's unit type constants themselves, so a member can be passed wherever
    ''' FormatUnit expects a unit type.
    ''' </summary>
    igLinear = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance
    igAngle = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitAngle
    igForce = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForce
End Enum

''' <summary>The side of a section's feature, as the Tag of the left/right option buttons.</summary>
Friend Enum FeatureSide
    ''' <summary>
    ''' These match CInt(sender.Tag) in FeatureSideChanged. The section itself stores the side as a
    ''' Boolean, where False is left and True is right.
    ''' </summary>
    LEFT = 1
    RIGHT = 2
End Enum

''' <summary>The dialog's loadStatus values: 0 loading, 1 loaded, 2 loading failed (the dialog closes).</summary>
Friend Enum ComponentSavedStatus As Short
    ''' <summary>
    ''' While loadStatus is 0, TabControl1_SelectedIndexChanged skips the results calculation.
    ''' </summary>
    ld_Loading = 0
    ld_Loaded = 1
    ld_LoadingError = 2
End Enum

''' <summary>
''' InitializeReportFor_Results gives its XY and XZ subsections these types, and each of their rows
''' copies the type.
''' </summary>
Module modReportSections
    ''' <summary>The report's subsections of the results in the XY and in the XZ plane.</summary>
    Friend Const Results_XYPlane As SEERCommon.SEERReportClass.SubSection = SEERCommon.SEERReportClass.SubSection.seeBeamResultsXY
    Friend Const Results_XZPlane As SEERCommon.SEERReportClass.SubSection = SEERCommon.SEERReportClass.SubSection.seeBeamResultsXZ
End Module
End Namespace
