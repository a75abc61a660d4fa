' Builds the results part of a report by adding, for each cam segment listed in cboSegment, a
' heading row plus twelve value rows to the caller's sub-section and row arrays. Values come from
' the Cam array and are formatted either by the active Solid Edge document's units of measure or
' by regionalObj. Both arrays keep one spare empty slot at the end: each write fills the current
' last slot and then grows the array by one. The caller must therefore supply a slot at
' lRowsStartIndex, and reads lRowsLastIndex back to know where its next rows go.
Option Strict Off
Option Explicit On

Imports SEERCommon

Namespace Cam
Partial Friend Class frmCams32
	Inherits System.Windows.Forms.Form

#Region "REPORT GENERATION"

    'Need to keep these variables which will be representing labels and hearders of maxvalue results and segmnet settings
    'coz we are now using same control to get these values for all the activeX (seer/valve)

    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim lRowsIndex As Integer
        Dim lSubSectionIndex As Integer
        Dim lSEApp As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' Attaches to a Solid Edge instance that is already running; if none is, GetObject
            ' throws and the Catch runs before any row is written.
            lSEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
            lRowsIndex = lRowsStartIndex
            ' Starting one below lRowsStartIndex lets every block pre-increment, so the first row
            ' lands exactly on lRowsStartIndex.
            lRowsIndex = lRowsIndex - 1

            ' The heading goes into the spare last slot, and the array is then grown so a new
            ' spare slot exists for the next sub-section.
            lSubSectionIndex = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = frmMaxValResults.Text
            lSubSection(lSubSectionIndex).SubSectionType = SEERReportClass.SubSection.Results
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            Dim i As Integer
            ' Cam is read from index 1 by segment number, up to the combo's item count. With no
            ' items the loop is skipped and lRowsLastIndex becomes lRowsStartIndex - 1, meaning no
            ' rows were added.
            For i = 1 To cboSegment.Items.Count()
                ' Each segment adds thirteen rows. For example, with lRowsStartIndex 5 and two
                ' segments, rows 5 to 30 are filled, lRowsLastIndex is 30 and UBound(lRows) ends
                ' at 31.
                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                ' The leading vbCrLf sets each segment heading apart from the rows of the segment
                ' before it.
                lRows(lRowsIndex).RowText = vbCrLf & lblSegment.Text & " " & CStr(i)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row2 & " + " & SELSegSettings_header2
                ' The plus and minus velocity rows use the same FormatUnit code, so both sides are
                ' shown in the same unit.
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(37, Cam(i).MaxVelocity)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row2 & " - " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(37, Cam(i).MaxVelocityN)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row3 & " + " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = modIOVariables.regionalObj.FormatNumber(Cam(i).MaxAcceleration, "")
                lRows(lRowsIndex).RowUnit = SELMaxValResults_row3_unit
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row3 & " - " & SELSegSettings_header2
                ' Only the minus-side text goes through Convert_LocalisedNegativeSignToMinus after
                ' FormatNumber. Its unit is stored separately in RowUnit, because FormatNumber is
                ' given no unit text.
                lRows(lRowsIndex).RowValue = modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(Cam(i).MaxAccelerationN, ""))
                lRows(lRowsIndex).RowUnit = SELMaxValResults_row3_unit
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row4 & " + " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = modIOVariables.regionalObj.FormatNumber(Cam(i).MaxPulse, "")
                lRows(lRowsIndex).RowUnit = SELMaxValResults_row4_unit
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row4 & " - " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber(Cam(i).MaxPulseN, ""))
                lRows(lRowsIndex).RowUnit = SELMaxValResults_row4_unit
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row5 & " + " & SELSegSettings_header2
                ' Angle rows pass Cam.UOM.AnglePrecision explicitly, unlike the other FormatUnit
                ' calls.
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(2, Cam(i).MaxPressureAngle, Cam.UOM.AnglePrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row5 & " - " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(2, Cam(i).MaxPressureAngleN, Cam.UOM.AnglePrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row6 & " + " & SELSegSettings_header2
                ' From here on, follower force, normal force, torque and specific pressure each
                ' get only a plus-side row.
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(26, Cam(i).MaxFollowerForce)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row7 & " + " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(26, Cam(i).MaxNormalForce)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row8 & " + " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(59, Cam(i).MaxTorque)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsIndex = lRowsIndex + 1
                lRows(lRowsIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowsIndex).RowText = SELMaxValResults_row9 & " + " & SELSegSettings_header2
                lRows(lRowsIndex).RowValue = lSEApp.UnitsOfMeasure.FormatUnit(27, Cam(i).MaxSpecificPressure)
                ReDim Preserve lRows(UBound(lRows) + 1)

            Next
            ' Reached only when every segment is written. After an exception the Catch keeps the
            ' rows already filled.
            lRowsLastIndex = lRowsIndex

        Catch ex As Exception
            ' Because each write is followed by a grow, UBound(lRows) - 1 is the last slot whose
            ' row was completed. A row whose value formatting threw after its text was set sits in
            ' the last slot and is left out.
            lRowsLastIndex = UBound(lRows) - 1
        Finally
            ' The reference to the document is dropped on both the success and the exception path.
            lSEApp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Has an empty body, so the arrays and lRowsLastIndex keep the values the caller passed in.
    ''' </summary>
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)


    End Sub
#End Region
End Class
End Namespace 'Cam
