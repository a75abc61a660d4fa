#Region "Imports"

Imports System
Imports PriteRa
Imports SEERCommon
Imports SEERModel
Imports System.Math
Imports SEERUnitsConverter.UnitsConverter
Imports SELISTCTRLXLib
#End Region

Namespace Chain
Partial Friend Class frmChains
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Adds a failure-reasons header to the report and one numbered row per reason, but only while
	''' the failure button is enabled. Otherwise neither array nor lRowsLastIndex changes.
	''' </summary>
	Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

		'*****************************************************
		'
		'   This SubRoutine Initializes DI Report String Array for
		'                FailReasonStringsForReport
		'   based on the Failure reason
		'
		'*****************************************************
		Dim lColumn As Integer
		Dim lRowsIndex As Integer
		Dim lSubSectionIndex As Integer

		Try

			If btnDisplayFailuerForm.Enabled Then

				'       Add SubSection in SEER Report Type Array
				'       ================================
				lSubSectionIndex = UBound(lSubSection)

				' The last slot of lSubSection is filled, then the array grows by one so the next
				' section finds an empty slot.
				lSubSection(lSubSectionIndex).SubSectionHeading = DisplayFailureFormCaption
				lSubSection(lSubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Header

				'       Redimension Subsection
				'       ======================
				ReDim Preserve lSubSection(UBound(lSubSection) + 1)


				'       Assign Failure Reason in Row Type Array
				'       ===================================
				lRowsIndex = lRowsStartIndex - 1

				'       Open Form for Display Failure, if Enabled
				'       We want a Failure Count before generating the report
				'       ====================================================
				OpenDisplayFailReasonsForm(False)


				For lColumn = 0 To UBound(FailReasonStringsForReport)
					lRowsIndex = lRowsIndex + 1

					lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
					' Reasons are numbered from 1, so index 0 shows as row 1.
					lRows(lRowsIndex).RowText = lColumn + 1
					lRows(lRowsIndex).RowValue = FailReasonStringsForReport(lColumn)

					'           Redimension Row
					'           ===============
					ReDim Preserve lRows(UBound(lRows) + 1)

				Next

				' For example, start 10 with three reasons gives 12.
				lRowsLastIndex = lRowsIndex

			End If

		Catch ex As Exception
			Throw
		End Try

	End Sub

End Class
End Namespace
