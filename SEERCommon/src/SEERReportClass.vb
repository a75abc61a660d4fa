Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' The report of a calculator's design: a header, then each sub-section with its heading and the
''' rows (text, value, unit) of that sub-section, written as an HTML page into the temporary folder
''' and opened in the browser.
''' </summary>
Public Class SEERReportClass

    ''' <summary>The sub-sections the calculators name; each row names the one it belongs to.</summary>
    Public Enum SubSection
        ''' <summary>
        ''' Enum members take the values 0 upward in the order listed, and a RowStructure whose
        ''' SubSectionType is never set keeps 0, which is AdditionalInputs; such rows are written
        ''' under the first AdditionalInputs sub-section.
        ''' </summary>
        AdditionalInputs
        AdvancedFormulae1
        AdvancedFormulae2
        AdvancedFormulae3
        Advanced_Rack_Part_1
        Advanced_Rack_Part_2
        Advanced_Rack_Part_3
        BasicDimensions
        Basic_Dimensions
        CalculatedDimensions
        CalculatedResults1
        CalculatedResults2
        CalculatedResults4
        CalculatedResultsSmall1Chain
        CalculatedResultsSmall2Chain
        CalculatedResultsSmall3Chain
        CalculatedResultsSmall4Chain
        CalculatedResultsSmall5Chain
        CalculatedResultsSmall6Chain
        CalculatedResultsSmall7Chain
        CalculatedResultsSmall8Chain
        Calculated_Load_Parameters_Rack
        Description
        FailureReasons
        FailureStaticText
        Failure_Reasons
        Forces
        FormFactors
        GearParamFrame1
        GearParamFrame2
        Gear_Param_Part_1
        Gear_Param_Part_2
        GeneralParameters
        GeneralResults
        General_results
        GridStyleSubSection
        Guide
        GuideInformationTable
        GuideRAck
        Header
        HorizontalDockedSubSection
        InputSection
        Inputs
        Inputs_Dim1
        Inputs_Dim2
        Material
        MaterialDT
        MaterialDetailTable
        MaterialSE
        MaterialSEyTable
        MaterialTableData
        MatrlProp
        ResultAdvancedBasic
        ResultAdvancedLoadStrength
        ResultAdvancedStrength
        ResultBasic
        ResultForce
        ResultGearParam
        ResultGen
        ResultStrength
        Results
        SEL_StrengthCheck
        SMaterialFile
        SS_Dimension
        SS_Guide
        SS_SELResultDimensions
        Section
        SelPullyParameters1
        StrengthCheck
        Strength_Validation
        SubSectionName
        SubSectionOptions
        SubSectionTable
        SubSection_Dimensions
        SubSection_Forces
        SubSection_GeneralResults
        SubSection_List1
        SubSection_PullyParameters1
        SubSection_PullyParameters2
        SubSection_StrengthValidation
        VerticalDockedSubSection
        eLargeHeading
        eSS_CalculationParams
        eSS_Gearing
        eSmallHeading
        enSubSec_FailureReason
        lDisplayFailureReasons
        lSectionalPropertiesHeading
        lStrengthValidationHeading
        qMaterialRow
        seeBeamMaterial
        seeBeamMaterialProperties
        seeBeamResultsXY
        seeBeamResultsXZ
        selBeltDimensions
        selFactors
        selGeneralResults
        selGrooveDimensions
        selPullyParameters2
        selStrengthValidation
        ss1
        ss2
        ss3
        ssGuide
        ssMatDT
        ssMaterial_DesignTable
        ssMaterial_SolidEdge_Properties
        ssSub
        ssSubsub
    End Enum

    ''' <summary>
    ''' Header fields left as Nothing or "" produce no row in the header table, because HeaderRow
    ''' skips empty values.
    ''' </summary>
    Public Structure ReportHeaderStructure
        Dim FileName As String
        Dim Author As String
        Dim Title As String
        Dim DocumentNumber As String
        Dim RevisionNumber As String
        Dim ProjectName As String
        Dim GeneratedBy As String
        Dim ComponentName As String
        Dim StrengthValidation As String
        ''' <summary>
        ''' A DateCreated left at its default Date.MinValue writes no Date row.
        ''' </summary>
        Dim DateCreated As Date
        ''' <summary>
        ''' Only 1 to 4 are named in the report; 0 or any other value writes no Standard row.
        ''' </summary>
        Dim Standard As Short
    End Structure

    ''' <summary>
    ''' The heading may be empty; a sub-section with neither a heading nor any rows of its type is
    ''' left out of the page.
    ''' </summary>
    Public Structure SubSectionStructure
        Dim SubSectionType As SubSection
        Dim SubSectionHeading As String
    End Structure

    ''' <summary>
    ''' A row whose three texts are all Nothing is used up but writes no table row, whereas "" in
    ''' any of them still writes a row with empty cells.
    ''' </summary>
    Public Structure RowStructure
        Dim RowText As String
        Dim RowValue As String
        Dim RowUnit As String
        Dim SubSectionType As SubSection
    End Structure

    ''' <summary>
    ''' Index is Standard minus 1, so Standard 3 reads mStandardNames(2), "DIN".
    ''' </summary>
    Private Shared ReadOnly mStandardNames() As String = {"ANSI", "ISO", "DIN", "JIS"}

    Private mPassword As String

    '' The callers pass the password; it is kept as given.
    Public Sub New(ByVal Password As String)
        mPassword = Password
    End Sub

    ''' <summary>The folder the reports are written to.</summary>
    Public Shared ReportFolder As String = Path.GetTempPath()

    ''' <summary>When False the report is written but not opened.</summary>
    Public Shared OpenReport As Boolean = True

    '***************************************************************************
    ' Writes the report and opens it; returns the file written.
    '***************************************************************************
    Public Function CreateReport(ByRef Header As ReportHeaderStructure, ByRef SubSections() As SubSectionStructure, ByRef Rows() As RowStructure) As String
        ' The whole page is built in memory and written in one call after the last sub-section.
        Dim lHtml As New StringBuilder
        ' ComponentName serves as the page title, the main heading and the base of the file name.
        Dim lTitle As String = If(Header.ComponentName, "")
        lHtml.AppendLine("<!DOCTYPE html>")
        lHtml.AppendLine("<html><head><meta charset=""utf-8""><title>" & Html(lTitle) & "</title>")
        ' The styles are written inline, so the single HTML file carries its own look when opened.
        lHtml.AppendLine("<style>body{font-family:sans-serif;font-size:10pt}table{border-collapse:collapse;margin-bottom:12px}" & _
                         "td,th{border:1px solid #999;padding:2px 8px;text-align:left}h2{font-size:11pt;background:#dde;padding:3px}</style>")
        lHtml.AppendLine("</head><body>")
        lHtml.AppendLine("<h1>" & Html(lTitle) & "</h1>")
        lHtml.AppendLine("<table>")
        HeaderRow(lHtml, "File", Header.FileName)
        HeaderRow(lHtml, "Title", Header.Title)
        HeaderRow(lHtml, "Author", Header.Author)
        HeaderRow(lHtml, "Document number", Header.DocumentNumber)
        HeaderRow(lHtml, "Revision", Header.RevisionNumber)
        HeaderRow(lHtml, "Project", Header.ProjectName)
        HeaderRow(lHtml, "Generated by", Header.GeneratedBy)
        If Header.DateCreated <> Date.MinValue Then HeaderRow(lHtml, "Date", Header.DateCreated.ToString())
        ' For example, Standard 2 passes both bounds and writes "ISO"; Standard 5 fails the upper
        ' bound against the four names.
        If Header.Standard >= 1 AndAlso Header.Standard <= mStandardNames.Length Then HeaderRow(lHtml, "Standard", mStandardNames(Header.Standard - 1))
        HeaderRow(lHtml, "Strength validation", Header.StrengthValidation)
        lHtml.AppendLine("</table>")
        ' Each row is written once, under the first sub-section of its type.
        Dim lWritten(If(Rows Is Nothing, 0, Rows.Length)) As Boolean
        If SubSections IsNot Nothing Then
            ' Sub-sections are written in the order given, and each one scans the full row array,
            ' so the cost grows with sections times rows.
            For Each lSection As SubSectionStructure In SubSections
                Dim lRows As New StringBuilder
                If Rows IsNot Nothing Then
                    For i As Integer = 0 To Rows.Length - 1
                        Dim lRow As RowStructure = Rows(i)
                        ' If two sub-sections share a type, for example Results, every Results row
                        ' goes under the first one, and the second gets only its heading.
                        If lWritten(i) OrElse lRow.SubSectionType <> lSection.SubSectionType Then Continue For
                        ' The row is marked before the empty-row check, so an all-Nothing row is
                        ' consumed as well and is never looked at again.
                        lWritten(i) = True
                        If lRow.RowText Is Nothing AndAlso lRow.RowValue Is Nothing AndAlso lRow.RowUnit Is Nothing Then Continue For
                        lRows.AppendLine("<tr><td>" & Html(lRow.RowText) & "</td><td>" & Html(lRow.RowValue) & "</td><td>" & Html(lRow.RowUnit) & "</td></tr>")
                    Next
                End If
                ' Skipping here keeps sub-sections that have neither a heading nor rows from
                ' leaving an empty table or heading in the page.
                If String.IsNullOrEmpty(lSection.SubSectionHeading) AndAlso lRows.Length = 0 Then Continue For
                If Not String.IsNullOrEmpty(lSection.SubSectionHeading) Then lHtml.AppendLine("<h2>" & Html(lSection.SubSectionHeading) & "</h2>")
                ' The rows builder is appended whole, so the table is opened only when at least
                ' one row was written.
                If lRows.Length > 0 Then lHtml.AppendLine("<table>").Append(lRows).AppendLine("</table>")
            Next
        End If
        lHtml.AppendLine("</body></html>")

        ' A blank title falls back to "SEER"; for example "Gear/Rack 2" becomes "Gear_Rack 2",
        ' then "Gear_Rack_2_Report.html".
        Dim lName As String = If(lTitle.Trim() = "", "SEER", lTitle.Trim())
        For Each c As Char In Path.GetInvalidFileNameChars()
            lName = lName.Replace(c, "_"c)
        Next
        ' The name depends only on the title, so a later report for the same component overwrites
        ' the earlier one in ReportFolder.
        Dim lFile As String = Path.Combine(ReportFolder, lName.Replace(" "c, "_"c) & "_Report.html")
        ' An error while writing is not caught here and reaches the caller; UTF-8 matches the
        ' charset declared in the page head.
        File.WriteAllText(lFile, lHtml.ToString(), Encoding.UTF8)
        If OpenReport Then
            Try
                ' Shell execution hands the .html file to the user's default handler for that
                ' type, normally the browser.
                Process.Start(New ProcessStartInfo(lFile) With {.UseShellExecute = True})
            Catch ex As Exception
                ' A failure to open still leaves the file written, and its path is returned below.
                MessageBox.Show("The report was written to " & lFile & " but could not be opened: " & ex.Message, lTitle)
            End Try
        End If
        Return lFile
    End Function

    ''' <summary>
    ''' Skips Nothing and "" so that unset header fields add no row.
    ''' </summary>
    Private Shared Sub HeaderRow(ByVal Builder As StringBuilder, ByVal Name As String, ByVal Value As String)
        If String.IsNullOrEmpty(Value) Then Return
        Builder.AppendLine("<tr><th>" & Html(Name) & "</th><td>" & Html(Value) & "</td></tr>")
    End Sub

    Private Shared Function Html(ByVal Text As String) As String
        ' Nothing becomes "" before encoding, so markup characters in names or values appear as
        ' text and null fields give empty cells.
        Return WebUtility.HtmlEncode(If(Text, ""))
    End Function

End Class
