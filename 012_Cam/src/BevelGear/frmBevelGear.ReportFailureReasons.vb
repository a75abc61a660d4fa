' Adds a failure-reasons subsection to the bevel gear report when the failure-form button is
' enabled, writing one numbered row per reason into caller-owned arrays. It fills the current last
' subsection slot and the rows from lRowsStartIndex onward, growing each array by one as it goes
' so a fresh empty slot stays at the end.
Imports SEERCommon.Utilities
Imports SEERCommon.SEERReportClass
Imports SEERModel
Imports System.Drawing.Printing
Imports SEERCommon
Imports SEERCommon.ReportFontSet

Imports SEERCommon.modErrorHandler
Imports SEERCommon.SEERReportClass.PatternType
Imports SEERModel.SEERProject.ProjectSummary


Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' lRows must already hold index lRowsStartIndex; lRowsLastIndex is left unchanged when the
    ''' button is disabled.
    ''' </summary>
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try
            Dim lSubSectionTypeIndex As Integer
            Dim lLoopCntr As Integer
            Dim lRowIndex As Integer

            If btnDisplayFailuerForm.Enabled = True Then

                lSubSectionTypeIndex = UBound(lSubSection)
                lSubSection(lSubSectionTypeIndex).SubSectionHeading = DisplayFailureFormCaption
                lSubSection(lSubSectionTypeIndex).SubSectionType = SubSection.FailureStaticText

                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' Starting one below lets the first increment land on lRowsStartIndex; with start
                ' 5 and three reasons, rows 5 to 7 are filled and 7 is returned.
                lRowIndex = lRowsStartIndex - 1

                ' Runs before the loop reads FailReasonStringsForReport.
                Call OpenDisplayFailReasonsForm(False)

                For lLoopCntr = 0 To UBound(FailReasonStringsForReport)
                    lRowIndex += 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionTypeIndex).SubSectionType 'Possible Failure Indicated
                    ' Reasons are numbered from 1 in the report.
                    lRows(lRowIndex).RowText = lLoopCntr + 1
                    lRows(lRowIndex).RowValue = FailReasonStringsForReport(lLoopCntr)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Next lLoopCntr

                lRowsLastIndex = lRowIndex

            End If


        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
