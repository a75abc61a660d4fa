' Handles the cam form's material dialog, its picture-box repaints and the building of a report
' from the current cam data. The material button copies values from the shared Cam object into a
' frmMaterial dialog and writes them back only when the dialog returns OK. The save button drives
' report writing: StartReportWriting has InitializeReportClass assemble a header plus flat arrays
' of subsections and rows, then passes them to SEERReportClass.CreateReport. Each section builder
' appends to the shared arrays, which keep one empty spare slot at the end, and reports the last
' row index it filled so the next builder continues from there. Solid Edge is reached through its
' running application, both for formatting values in document units and for reading summary data
' of the edited part.
Imports SEERCommon
Imports SolidEdgeFramework = SolidEdge.Framework.Interop
Imports SolidEdgePart = SolidEdge.Part.Interop
Imports SolidEdgeAssembly = SolidEdge.Assembly.Interop

Namespace Cam
Partial Friend Class frmCams32
    Inherits System.Windows.Forms.Form

#Region "Button Handlers"

    ''' <summary>
    ''' Opens the material dialog filled from Cam and copies the edited values back into Cam only on
    ''' OK; the dialog is disposed either way.
    ''' </summary>
    Private Sub btnSetMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetMaterial.Click
        Dim lfrmMaterial As New frmMaterial

        Dim I As Short

        lfrmMaterial.txtModOfElasticity1.Text = regionalObj.FormatNumber(Cam.ModOfElasticity1, "")
        lfrmMaterial.txtModOfElasticity2.Text = regionalObj.FormatNumber(Cam.ModOfElasticity2, "")
        lfrmMaterial.txtPoisRatio1.Text = regionalObj.FormatNumber(Cam.PoissonsRatio1, "")
        lfrmMaterial.txtPoisRatio2.Text = regionalObj.FormatNumber(Cam.PoissonsRatio2, "")
        ' The stored pressure is shown divided by a million and multiplied back on OK, so a stored
        ' 500000000 appears as 500 in the dialog and entering 500 stores 500000000 again.
        lfrmMaterial.txtAllSpecficPressure.Text = regionalObj.FormatNumber(Cam.AllSpecficPressure, "") / 1000000

        Call lfrmMaterial.comboMaterial1.Items.Clear()
        Call lfrmMaterial.comboMaterial2.Items.Clear()
        ' Both combo boxes receive every entry of ArrayMaterial in the same order, so a material
        ' has the same index in either list and in ArrayMaterial.
        For I = 0 To UBound(ArrayMaterial)
            lfrmMaterial.comboMaterial1.Items.Add(ArrayMaterial(I))
            lfrmMaterial.comboMaterial2.Items.Add(ArrayMaterial(I))
        Next I
        lfrmMaterial.comboMaterial1.SelectedIndex = 0
        lfrmMaterial.comboMaterial2.SelectedIndex = 0

        ' Both values become 206000 passed through the regional formatter and parsed back with
        ' CDbl, before the dialog is shown.
        modOfElasticityP = CDbl(regionalObj.FormatNumber(206000#, ""))
        modOfElasticityG = CDbl(regionalObj.FormatNumber(206000#, ""))

        ' MatID1 and MatID2 are used directly as list indices; a value below -1 or past the last
        ' entry makes this assignment throw ArgumentOutOfRangeException.
        lfrmMaterial.comboMaterial1.SelectedIndex = Cam.MatID1
        lfrmMaterial.comboMaterial2.SelectedIndex = Cam.MatID2

        If lfrmMaterial.ShowDialog() = Windows.Forms.DialogResult.OK Then
            btnCreate.Enabled = False '~~> Disable the Create button
            Cam.ModOfElasticity1 = Convert.ToDouble(lfrmMaterial.txtModOfElasticity1.Text)
            Cam.ModOfElasticity2 = Convert.ToDouble(lfrmMaterial.txtModOfElasticity2.Text)
            Cam.PoissonsRatio1 = Convert.ToDouble(lfrmMaterial.txtPoisRatio1.Text)
            Cam.PoissonsRatio2 = Convert.ToDouble(lfrmMaterial.txtPoisRatio2.Text)
            Cam.AllSpecficPressure = Convert.ToDouble(lfrmMaterial.txtAllSpecficPressure.Text) * 1000000
            Cam.MatID1 = lfrmMaterial.comboMaterial1.SelectedIndex
            Cam.MatID2 = lfrmMaterial.comboMaterial2.SelectedIndex
        End If
        lfrmMaterial.Dispose()
        lfrmMaterial = Nothing
    End Sub

    ''' <summary>
    ''' Delegates to StartReportWriting, which catches and shows any error itself.
    ''' </summary>
    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        Call StartReportWriting()
    End Sub
#End Region

#Region "Picturebox Handlers"
    ''' <summary>
    ''' Draws the bitmap last stored in objBitmapCamProfile at the top-left corner on every repaint;
    ''' the picture box itself holds no image.
    ''' </summary>
    Private Sub picCamProfileDisplay_Paint(sender As Object, e As PaintEventArgs) Handles picCamProfileDisplay.Paint
        e.Graphics.DrawImage(objBitmapCamProfile, 0, 0)
    End Sub
    ''' <summary>
    ''' Same approach as the cam profile box, using objBitmapGraphDisplay.
    ''' </summary>
    Private Sub picGraphDisplay_Paint(sender As Object, e As PaintEventArgs) Handles picGraphDisplay.Paint
        e.Graphics.DrawImage(objBitmapGraphDisplay, 0, 0)
    End Sub
#End Region

#Region "Report Writing Routines"
    ''' <summary>
    ''' Builds the header and the section arrays, then has SEERReportClass produce the report from
    ''' them.
    ''' </summary>
    Private Sub StartReportWriting()
        Dim objSEERReport As New SEERCommon.SEERReportClass("DTSEERV19")
        ' One-element placeholders; InitializeReportClass replaces them through its ByRef
        ' parameters.
        Dim arrSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim arrRows(0) As SEERCommon.SEERReportClass.RowStructure
        Dim ReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure
        ReportHeader = Nothing

        ' Any exception ends report writing and its message is shown to the user.
        Try
            Call InitializeReportClass(ReportHeader, arrSubSection, arrRows)
            Call objSEERReport.CreateReport(ReportHeader, arrSubSection, arrRows)
            ' Failure reasons are cleared only after CreateReport returns, so a failed run keeps
            ' them for the next attempt.
            ReDim FailReasonStringsForReport(0)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the section builders in a fixed order over shared temporary arrays, then drops the
    ''' trailing spare slot when copying to the caller's arrays.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, _
                                     ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, _
                                     ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)

        ' -1 means no row is filled yet, so the first builder starts at row 0.
        Dim lRowsLastIndex As Int32 = -1
        Dim arrTempSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim arrTempRows(0) As SEERCommon.SEERReportClass.RowStructure
        Dim ReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure = Nothing

        Try
            Call InitializeReportFor_Header(ReportHeader)
            ' Each builder takes the next free row as its start and overwrites lRowsLastIndex with
            ' the last row it filled; lRowsLastIndex + 1 is evaluated before the call, and the
            ' order of these calls sets the order of sections in the report.
            Call InitializeReportFor_Inputs(arrTempSubSection, arrTempRows, lRowsLastIndex + 1, lRowsLastIndex)
            Call InitializeReportFor_MaterialDT(arrTempSubSection, arrTempRows, lRowsLastIndex + 1, lRowsLastIndex)
            Call InitializeReportFor_MaterialSE(arrTempSubSection, arrTempRows, lRowsLastIndex + 1, lRowsLastIndex)
            Call InitializeReportFor_Guide(arrTempSubSection, arrTempRows, lRowsLastIndex + 1, lRowsLastIndex)
            Call InitializeReportFor_Results(arrTempSubSection, arrTempRows, lRowsLastIndex + 1, lRowsLastIndex)
            Call InitializeReportFor_FailureReasons(arrTempSubSection, arrTempRows, lRowsLastIndex + 1, lRowsLastIndex)
            ' The temporary arrays end with an unused slot, so UBound equals the filled count;
            ' with three filled subsections UBound is 3, the result is sized 0 to 2 and three
            ' elements are copied.
            ReDim lSubSection(UBound(arrTempSubSection) - 1)
            ReDim lRows(UBound(arrTempRows) - 1)
            Array.Copy(arrTempSubSection, lSubSection, UBound(arrTempSubSection))
            Array.Copy(arrTempRows, lRows, UBound(arrTempRows))
            ' Assigned last, so an exception anywhere above leaves the caller's header and arrays
            ' exactly as they were passed in.
            lReportHeader = ReportHeader

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the report header; in edit mode it also reads the file name and summary properties of
    ''' the part behind the first selected occurrence in the active Solid Edge assembly.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
        Dim SolidEdgeApplication As SolidEdgeFramework.Application = Nothing
        Dim swModelDocSW As SolidEdgePart.PartDocument
        Dim swSumInfoSE As SolidEdgeFramework.SummaryInfo
        Try
            lReportHeader.DateCreated = Now()
            lReportHeader.GeneratedBy = Environment.UserName
            lReportHeader.ComponentName = ComponentName
            lReportHeader.Standard = StdChoosen
            If EditFlag Then
                ' GetObject with no path attaches to the running Solid Edge instance and throws if
                ' none is running; the outer Catch then leaves the file and summary fields unset.
                SolidEdgeApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
                Dim SolidEdgeAssemblyDoc As SolidEdgeAssembly.AssemblyDocument = CType(SolidEdgeApplication.ActiveDocument(), SolidEdgeAssembly.AssemblyDocument)
                ' Takes the first selected item of the assembly; the conversion fails unless that
                ' item is an occurrence.
                Dim objOccurrence As SolidEdgeAssembly.Occurrence = SolidEdgeAssemblyDoc.SelectSet.Item(1)
                Dim sFileName As String = objOccurrence.OccurrenceFileName()

                ' The part file is opened separately to read its SummaryInfo; the Finally below
                ' closes it without saving and reactivates the assembly document.
                swModelDocSW = CType(SolidEdgeApplication.Documents.Open(sFileName), SolidEdgePart.PartDocument)
                Try
                    swSumInfoSE = swModelDocSW.SummaryInfo()
                    lReportHeader.FileName = sFileName
                    lReportHeader.Author = swSumInfoSE.Author
                    lReportHeader.Title = swSumInfoSE.Title
                    lReportHeader.DocumentNumber = swSumInfoSE.DocumentNumber
                    lReportHeader.RevisionNumber = swSumInfoSE.RevisionNumber
                    lReportHeader.ProjectName = swSumInfoSE.ProjectName
                    Me.Focus()
                Finally
                    swModelDocSW.Close(False)
                    SolidEdgeAssemblyDoc.Activate()
                End Try
            Else
                ' Outside edit mode no model document is involved, so file and summary fields are
                ' set to empty strings rather than left Nothing.
                lReportHeader.Author = ""
                lReportHeader.FileName = ""
                lReportHeader.Title = ""
                lReportHeader.DocumentNumber = ""
                lReportHeader.RevisionNumber = ""
                lReportHeader.ProjectName = ""
            End If
        Catch ex As Exception
        Finally
            swSumInfoSE = Nothing
            SolidEdgeApplication = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Appends three AdditionalInputs subsections for cam parameters, loads and per-segment
    ''' settings together with their rows, formatting lengths, angles, time, force and mass through
    ''' the active document's UnitsOfMeasure.
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, _
                                           ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, _
                                           ByVal lRowsStartIndex As Int32, _
                                           ByRef lRowsLastIndex As Int32)
        ' idx(0) is the row cursor and idx(1) the index of the subsection currently being filled.
        Dim idx(1) As Int32
        Dim SolidEdgeDoc As SolidEdgeFramework.SolidEdgeDocument
        Try

            SolidEdgeDoc = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application).ActiveDocument(),  _
                 SolidEdgeFramework.SolidEdgeDocument)
            ' subsection Inputs
            idx(0) = lRowsStartIndex
            ' Set one below the start because every row increments the cursor before writing, so
            ' the first row lands on lRowsStartIndex.
            idx(0) = idx(0) - 1
            ' The last slot of lSubSection is the unused spare, so it receives the new subsection
            ' and the array then grows to keep a spare.
            idx(1) = UBound(lSubSection)
            lSubSection(idx(1)).SubSectionHeading = frmCamParameter.Text
            lSubSection(idx(1)).SubSectionType = SEERCommon.SEERReportClass.SubSection.AdditionalInputs
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            idx(0) = idx(0) + 1
            ' Each row is tagged with its subsection's type and written into the spare slot at the
            ' end of lRows, which is then grown; the cursor and that slot coincide only while
            ' lRowsStartIndex is one past the previous builder's last row.
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row1
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
                Cam.PitchRadius, Cam.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row2
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
               Cam.CamWidth, Cam.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row3
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
               Cam.FollowerRadius, Cam.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row4
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
               Cam.RollerWidth, Cam.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row8
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
               Cam.ShaftDiameter, Cam.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row9
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
               Cam.ShaftWidth, Cam.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row5
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
               Cam.Eccentricity, Cam.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row6
            ' Time is formatted without a precision argument, unlike the lengths and angles.
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitTime, _
               Cam.cycleTime)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamParameters_row7
            ' Cycle speed is formatted as a plain regional number with its unit text in RowUnit
            ' instead of through UnitsOfMeasure; spring rating below is handled the same way.
            lRows(idx(0)).RowValue = regionalObj.FormatNumber(Cam.CycleSpeed, "")
            lRows(idx(0)).RowUnit = SELCamParameters_row7_unit
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(1) = UBound(lSubSection)
            lSubSection(idx(1)).SubSectionHeading = frmCamLoads.Text
            lSubSection(idx(1)).SubSectionType = SEERCommon.SEERReportClass.SubSection.AdditionalInputs
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamLoads_row1
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitForce, _
               Cam.ForceOnRoller)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamLoads_row2
            lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitMass, _
               Cam.WeightOfAccElement)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(0) = idx(0) + 1
            lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
            lRows(idx(0)).RowText = SELCamLoads_row3
            lRows(idx(0)).RowValue = regionalObj.FormatNumber(Cam.SpringRating, "")
            lRows(idx(0)).RowUnit = SELCamLoads_row3_unit
            ReDim Preserve lRows(UBound(lRows) + 1)

            idx(1) = UBound(lSubSection)
            lSubSection(idx(1)).SubSectionHeading = frmSegmentSettings.Text
            lSubSection(idx(1)).SubSectionType = SEERCommon.SEERReportClass.SubSection.AdditionalInputs
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            Dim iCamSegmentNum As Integer

            ' Segments are read from Cam.Segments at indices 1 through the number of entries in
            ' cboSegment, so Cam.Segments must hold that many from index 1; each segment adds 8
            ' rows, so two segments give 16 rows after the 12 parameter and load rows.
            For iCamSegmentNum = 1 To cboSegment.Items.Count
                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                ' The heading row begins with a line break and carries no value, separating one
                ' segment's rows from the previous one.
                lRows(idx(0)).RowText = vbNewLine & lblSegment.Text & " " & iCamSegmentNum
                ReDim Preserve lRows(UBound(lRows) + 1)

                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                lRows(idx(0)).RowText = SELSegSettings_row1
                lRows(idx(0)).RowValue = profileStr(Cam.Segments(iCamSegmentNum).Profiles)
                ReDim Preserve lRows(UBound(lRows) + 1)

                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                lRows(idx(0)).RowText = SELSegSettings_row2
                lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitAngle, _
                   Cam.Segments(iCamSegmentNum).StartingAngle, Cam.UOM.AnglePrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                lRows(idx(0)).RowText = SELSegSettings_row3
                lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitAngle, _
                  Cam.Segments(iCamSegmentNum).EndingAngle, Cam.UOM.AnglePrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                lRows(idx(0)).RowText = SELSegSettings_row4
                lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
                   Cam.Segments(iCamSegmentNum).InitialLift, Cam.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                lRows(idx(0)).RowText = SELSegSettings_row5
                lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
                  Cam.Segments(iCamSegmentNum).FinalLift, Cam.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                lRows(idx(0)).RowText = SELSegSettings_row6
                lRows(idx(0)).RowValue = SolidEdgeDoc.UnitsOfMeasure.FormatUnit(SolidEdgeFramework.UnitTypeConstants.igUnitDistance, _
                Cam.Segments(iCamSegmentNum).MaxRequiredLiftInput, Cam.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                idx(0) = idx(0) + 1
                lRows(idx(0)).SubSectionType = lSubSection(idx(1)).SubSectionType
                lRows(idx(0)).RowText = SELSegSettings_row7
                ' The step value is written with CStr, without unit formatting or a unit label.
                lRows(idx(0)).RowValue = CStr(Cam.Segments(iCamSegmentNum).Step_Renamed)
                ReDim Preserve lRows(UBound(lRows) + 1)

            Next iCamSegmentNum

            ' Reports the last filled row to the caller; with start 0 and two segments it is 27.
            lRowsLastIndex = idx(0)
        Catch ex As Exception
            ' On failure the last filled row is taken as one below the spare slot, so rows already
            ' added are kept; a row written but not yet followed by its ReDim stays in the spare
            ' slot and the next builder overwrites it.
            lRowsLastIndex = UBound(lRows) - 1
        Finally
            SolidEdgeDoc = Nothing
        End Try
    End Sub

#End Region

End Class
End Namespace
