' Builds the failure-reasons sub-section of a report, with one numbered row for each entry in
' FailReasonStringsForReport. It adds nothing when the failure-display button is disabled.
Imports SEERCommon.SEERReportClass

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, Optional ByRef lRows() As RowStructure = Nothing, Optional ByVal lRowsStartIndex As Integer = -1, Optional ByRef lRowsLastIndex As Integer = -1)

        Dim lSubSectionIndex As Integer
        Dim lCurRow As Integer
        Dim lIndex As Integer
        Try


            ' On this early exit, neither array grows and lRowsLastIndex keeps its incoming value.
            If Not btnDisplayFailuerForm.Enabled Then Exit Sub

            ' The heading goes into the current last slot of lSubSection, then a fresh empty slot
            ' is appended for the next section.
            lSubSectionIndex = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = DisplayFailureFormCaption
            lSubSection(lSubSectionIndex).SubSectionType = SubSection.SubSection_List1
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            ' The loop increments before writing, so the first row lands at lRowsStartIndex.
            lCurRow = lRowsStartIndex - 1

            OpenDisplayFailReasonsForm(False)

            For lIndex = 0 To UBound(FailReasonStringsForReport)
                lCurRow = lCurRow + 1
                lRows(lCurRow).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                ' Row labels are 1-based: index 0 shows "1".
                lRows(lCurRow).RowText = CStr(lIndex + 1)
                lRows(lCurRow).RowValue = FailReasonStringsForReport(lIndex)
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next
            ' For example, a start of 5 with 3 reasons writes rows 5, 6 and 7, so this returns 7.
            lRowsLastIndex = lCurRow

        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
End Namespace
