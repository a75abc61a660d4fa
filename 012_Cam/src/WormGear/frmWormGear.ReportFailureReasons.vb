' Appends a failure-reasons section to a report whose subsections and rows are built up in
' caller-owned arrays. It runs only when the failure-form button is enabled. It titles the last
' subsection, grows that array by one, and refreshes the reasons through
' OpenDisplayFailReasonsForm(False). It then writes one numbered row per reason, starting at the
' caller's row index.
Option Strict Off
Option Explicit On
Imports SEERCommon.SEERReportClass
Imports System.Object
Imports SEERCommon

Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form


    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try
            If btnDisplayFailuerForm.Enabled Then
                Dim LastSubSectionIndex, LastRowIndex, i As Integer
                LastSubSectionIndex = UBound(lSubSection)

                With lSubSection(LastSubSectionIndex)
                    .SubSectionHeading = DisplayFailureFormCaption
                    .SubSectionType = SubSection.Description
                End With

                '1 Add one, as 'LastSubSectionIndex' is index of last subsection. WE ALWAYS NEED A ONE MORE
                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' Starts one below the requested index so the increment at the top of the loop
                ' lands on lRowsStartIndex first; lRows must already have a slot there.
                LastRowIndex = lRowsStartIndex - 1     'Update From this index in lRows
                OpenDisplayFailReasonsForm(False)
                For i = 0 To UBound(FailReasonStringsForReport)    'Gives Failure Reasons
                    LastRowIndex = LastRowIndex + 1
                    With lRows(LastRowIndex)
                        .SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
                        ' Rows are numbered from 1, so the reason at index 0 appears as row 1.
                        .RowText = i + 1
                        .RowValue = FailReasonStringsForReport(i)
                        ' Each row written grows lRows by one, so the next pass always finds a
                        ' slot; the array ends with one spare element past the last row.
                        ReDim Preserve lRows(UBound(lRows) + 1)         'Keep one extra
                    End With
                Next i
                ' When FailReasonStringsForReport is empty (UBound -1) no rows are written and
                ' this reports lRowsStartIndex - 1; when the button is disabled the value passed
                ' in is kept.
                lRowsLastIndex = LastRowIndex
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
End Namespace
