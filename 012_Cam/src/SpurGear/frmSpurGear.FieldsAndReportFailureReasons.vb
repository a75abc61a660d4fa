' Holds the spur gear form's shared state (DPI-scaled list column widths, lookup arrays and status
' flags) and builds the failure-reasons section of the report. The report routine writes a
' subsection heading and then numbered rows into caller-owned arrays, reading the failure reason
' strings only after the failure display routine has run.
Imports SEERCommon
Imports SEERCommon.SEERReportClass

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

    Public SpurGear As New SEERSpurGear

    'SE List Control Width
    Dim SEList1Header1width As Int16 = FileUtils.SEDPIHelperScalePixelsX(180)
    ''' <summary>
    ''' Each width is a base pixel count scaled by the DPI helper when the form is created, so list
    ''' columns follow the display's scaling.
    ''' </summary>
    Dim SEList1Header2width As Int16 = FileUtils.SEDPIHelperScalePixelsX(90)

    Dim SEList2Header1width As Int16 = FileUtils.SEDPIHelperScalePixelsX(150)
    Dim SEList2Header2width As Int16 = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SEList2Header3width As Int16 = FileUtils.SEDPIHelperScalePixelsX(70)

    Dim SELGeneralResultsHeader1width As Int16 = FileUtils.SEDPIHelperScalePixelsX(130)
    Dim SELGeneralResultsHeader2width As Int16 = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELGeneralResultsHeader3width As Int16 = FileUtils.SEDPIHelperScalePixelsX(70)


    Dim SELStrengthCheckHeader1width As Int16 = FileUtils.SEDPIHelperScalePixelsX(145)
    Dim SELStrengthCheckHeader2width As Int16 = FileUtils.SEDPIHelperScalePixelsX(70)
    Dim SELStrengthCheckHeader3width As Int16 = FileUtils.SEDPIHelperScalePixelsX(70)

    Dim SELBasicDimensionsHeader1width As Int16 = FileUtils.SEDPIHelperScalePixelsX(310)
    Dim SELBasicDimensionsHeader2width As Int16 = FileUtils.SEDPIHelperScalePixelsX(155)
    Dim SELBasicDimensionsHeader3width As Int16 = FileUtils.SEDPIHelperScalePixelsX(155)

    Dim SELForcesHeader1width As Int16 = FileUtils.SEDPIHelperScalePixelsX(215)
    Dim SELForcesHeader2width As Int16 = FileUtils.SEDPIHelperScalePixelsX(70)

    Dim arrayDirection(1) As Object
    Dim ArrayStrengthCheck(2) As String
    Dim Arr_AlphaInvolute(5000) As Double

    ''' <summary>
    ''' The report loop emits one row per element from index 0 up, so this one-element array still
    ''' yields a single row.
    ''' </summary>
    Dim FailReasonStringsForReport(0) As String

    Public strYesNo(1) As String
    Dim PartFileNames(2) As String


    Dim ThreadSuspendFlag As Boolean = False
    Dim InfinityResultPresent As Boolean = False

    Private IsSyncAssembly As Boolean = False
    Private BCLS As Boolean = False


    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Fills the empty last subsection slot, then writes reasons from lRowsStartIndex on. For
    ''' example, a start of 5 with three reasons writes rows 5, 6 and 7 and sets lRowsLastIndex to
    ''' 7.
    ''' </summary>
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        Dim i As Integer, j As Integer, RowIndexes As Integer

        Try

            ' With the button disabled nothing is added and lRowsLastIndex keeps its incoming
            ' value.
            If btnDisplayFailuerForm.Enabled = False Then
                Exit Try
            End If


            i = UBound(lSubSection)
            lSubSection(i).SubSectionHeading = DisplayFailureFormCaption
            lSubSection(i).SubSectionType = DefineSubSection.ERROR_WARNING

            ' Appends a new empty slot, keeping the last element free for the next section's
            ' writer.
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)


            ' Starts one below so the loop's first increment lands on lRowsStartIndex.
            RowIndexes = lRowsStartIndex - 1

            ' Runs before the loop because the loop reads FailReasonStringsForReport afterwards.
            Call OpenDisplayFailReasonsForm(False)


            For j = 0 To UBound(FailReasonStringsForReport)

                RowIndexes = RowIndexes + 1

                lRows(RowIndexes).SubSectionType = lSubSection(i).SubSectionType
                lRows(RowIndexes).RowText = CStr(j + 1)
                lRows(RowIndexes).RowValue = FailReasonStringsForReport(j)

                ' Growing by one per row keeps the next index in bounds, provided lRowsStartIndex
                ' was already within lRows.
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next
            lRowsLastIndex = RowIndexes


        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
End Namespace
