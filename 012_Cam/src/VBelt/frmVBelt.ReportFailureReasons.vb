Imports SEERModel
Imports PriteRa
Imports SEERCommon
Imports SEERCommon.SEERReportClass
Imports SEERCommon.SEERDecimalClass
Imports SEERCommon.SEERCloseFormCaptionClass
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form
#Region "Objects and Variables"
#End Region
    ' *******************************************************************************************************
    ' Procedure : InitializeReportFor_FailureReasons
    ' Purpose   : This procedure arranges the values that are to be shown in Report Generated for each
    '             Failure Reason.
    ' *******************************************************************************************************
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try

            Dim cnt As Integer
            Dim lLastRowIndex As Integer
            ' The failure section is added only while the failure button is enabled; otherwise
            ' both arrays and lRowsLastIndex are left untouched.
            If btnDisplayFailuerForm.Enabled = True Then
                'Adding new subsection for each failure reason
                With lSubSection(UBound(lSubSection))
                    'Section Failure Reasons
                    .SubSectionHeading = DisplayFailureFormCaption
                    .SubSectionType = SubSection.FailureReasons
                End With
                ' The last subsection slot is filled, then an empty one is appended, so a spare
                ' slot always sits at UBound and this section is at UBound - 1.
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)
                ' Rows are written from lRowsStartIndex onward, so lRows must already hold an
                ' element at that index.
                lLastRowIndex = lRowsStartIndex - 1
                'Calcualting values to be displayed in the report (Failure Reasons)
                'Calling this procedure to populate the Failure Reason list. it will
                'called again when the form in loaded modally
                Call OpenDisplayFailReasonsForm(False)
                'Adding each validation message individually to report
                For cnt = 0 To UBound(FailReasonStringsForReport)

                    ' Numbering is 1-based: three reasons give rows 1, 2 and 3 at lRowsStartIndex
                    ' to lRowsStartIndex + 2.
                    lLastRowIndex += 1
                    lRows(lLastRowIndex).SubSectionType = lSubSection(UBound(lSubSection) - 1).SubSectionType
                    'Failure Reason
                    lRows(lLastRowIndex).RowText = (cnt + 1)
                    'Validation Message
                    lRows(lLastRowIndex).RowValue = FailReasonStringsForReport(cnt)
                    ' One spare row is kept after each write so the next pass has a slot to fill.
                    ReDim Preserve lRows(UBound(lRows) + 1)
                Next cnt
                ' This points at the last written row, not the spare one.
                lRowsLastIndex = lLastRowIndex
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
