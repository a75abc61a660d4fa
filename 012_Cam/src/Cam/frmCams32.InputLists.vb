' Fills three two-column property grids on the cam form from the cam model: the overall cam
' parameters, the loads, and the settings of one chosen segment. Each builder attaches to the
' running Solid Edge application with GetObject and uses the active document's UnitsOfMeasure to
' turn stored values into display text, so a Solid Edge session with an open document must exist
' before any of them is called. Each one clears its grid, adds a label column and a value column,
' then adds one row per quantity and writes the formatted value into column 1. A failure stops the
' filling and may show an information message, while the Finally block still fits the columns,
' sets single-row selection and drops the COM references.
Namespace Cam
Partial Friend Class frmCams32
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the cam parameters grid: seven length rows formatted at the model's length
    ''' precision, a cycle time row, and a cycle speed row whose text comes from regionalObj instead
    ''' of Solid Edge unit formatting.
    ''' </summary>
    Private Sub buildCamParameters()
        ' mRowInsertIndex holds the handle returned by each InsertItem so the following SetItem
        ' writes into the row just added; vColDefInit is passed unchanged to both InsertColumn
        ' calls.
        Dim mRowInsertIndex As Object = New Object
        Dim hdrFmtMask As Integer
        Dim vColDefInit As Object = New Object
        Dim swApp As SolidEdge.Framework.Interop.Application
        Dim swDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' GetObject with no path attaches to an already running instance and throws when none
            ' is running; swApp then stays Nothing, which the Catch block tests.
            swApp = GetObject(, "SolidEdge.Application")
            swDoc = swApp.ActiveDocument

            ' Columns and rows are removed first so a repeat call replaces the grid instead of
            ' appending a second set.
            SELCamParameters.DeleteAllColumns()
            hdrFmtMask = SELISTCTRLXLib.SELVHdrFmtMask.SELVHdrFmtTextLeft
            ' The label column is left-aligned, while the value column at index 1 keeps the
            ' default header format; both widths come from form fields.
            SELCamParameters.InsertColumn(0, SELCamParameters_header1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtText, CamParamHeader1width, 0, 0, 0, hdrFmtMask, vColDefInit)
            hdrFmtMask = SELISTCTRLXLib.SELVHdrFmtMask.SELVHdrFmtDefault
            SELCamParameters.InsertColumn(1, SELCamParameters_header2, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtText, CamParamHeader2width, 0, 0, 0, hdrFmtMask, vColDefInit)
            SELCamParameters.DeleteAllItems()

            'Populate INPUT CAM PARAMETERS
            'Pitch radius
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' FormatUnit returns the stored value as text in the document's length units, rounded
            ' to Cam.UOM.LengthPrecision. The last SetItem argument matches the suffix of the
            ' row's label constant, so row1 gets 1.
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.PitchRadius, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)

            'Cam Width
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.CamWidth, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 2)

            'Follower Radius
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.FollowerRadius, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)

            'Roller Width
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.RollerWidth, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)

            'Shaft Diameter
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' The last argument follows the label, not the position: shaft diameter uses row8 and
            ' gets 8 although it is the fifth row added.
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.ShaftDiameter, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 8)

            'Shaft Width
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.ShaftWidth, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 9)

            'Eccentricity
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.Eccentricity, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)

            'Cam Cycle Time
            'Cam Cycle Time
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' Missing.Value leaves FormatUnit's optional precision argument unsupplied, so cycle
            ' time uses the default precision instead of a value from Cam.UOM.
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitTime, Cam.cycleTime, Reflection.Missing.Value), 0, 0, "", 0, 0, 0, 0, 6)


            'Cam Cycle Speed
            'Cam Cycle Speed
            mRowInsertIndex = SELCamParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamParameters_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' Cycle speed bypasses UnitsOfMeasure: regionalObj formats the number and the fixed
            ' text SELCamParameters_row7_unit is appended after a space, so this value does not
            ' follow the document's unit settings. The cell also uses the cell item type format
            ' with type 8 rather than the plain display string of the rows above.
            SELCamParameters.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, 8, 0, regionalObj.FormatNumber(Cam.CycleSpeed, "") & " " & SELCamParameters_row7_unit, 0, 0, "", 0, 0, 0, 0, 7)

        Catch ex As Exception
            ' Rows added before the failure stay in the grid. The message appears only when an
            ' application instance was found and its alerts are on.
            If swApp IsNot Nothing AndAlso swApp.DisplayAlerts Then MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        Finally

            ' Finally runs after success or failure, so a partly filled grid still gets fitted
            ' columns and the same selection and dirty-cell font settings.
            SELCamParameters.BestFitAllColumns()
            SELCamParameters.SingleRowSelection = True
            SELCamParameters.SetDirtyCellFontType(1)
            swDoc = Nothing : swApp = Nothing

        End Try
	End Sub

    ''' <summary>
    ''' Rebuilds the loads grid with three rows: force on roller and weight through Solid Edge unit
    ''' formatting, and spring rating through regionalObj with a fixed unit suffix.
    ''' </summary>
    Private Sub buildCamLoads()
        Dim mRowInsertIndex As Object = New Object
        Dim hdrFmtMask As Integer
        Dim vColDefInit As Object = New Object
        Dim swApp As SolidEdge.Framework.Interop.Application
        Dim swDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            swApp = GetObject(, "SolidEdge.Application")
            swDoc = swApp.ActiveDocument

            SELCamLoads.DeleteAllColumns()
            hdrFmtMask = SELISTCTRLXLib.SELVHdrFmtMask.SELVHdrFmtTextLeft
            SELCamLoads.InsertColumn(0, SELCamLoads_header1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtText, CamLoadsHeader1width, 0, 0, 0, hdrFmtMask, vColDefInit)
            hdrFmtMask = SELISTCTRLXLib.SELVHdrFmtMask.SELVHdrFmtDefault
            SELCamLoads.InsertColumn(1, SELCamLoads_header2, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtText, CamLoadsHeader2width, 0, 0, 0, hdrFmtMask, vColDefInit)
            SELCamLoads.DeleteAllItems()

            'Force on Roller
            mRowInsertIndex = SELCamLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamLoads_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' seUnitMassForce and seUnitWeight select different unit types for the two rows, and
            ' both pass Missing.Value, so neither uses a precision from Cam.UOM.
            SELCamLoads.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitMassForce, Cam.ForceOnRoller, Reflection.Missing.Value), 0, 0, "", 0, 0, 0, 0, 1)

            'Weight of Acc Element
            mRowInsertIndex = SELCamLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamLoads_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELCamLoads.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitWeight, Cam.WeightOfAccElement, Reflection.Missing.Value), 0, 0, "", 0, 0, 0, 0, 2)


            'Spring Rating
            'Spring Rating
            mRowInsertIndex = SELCamLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELCamLoads_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' As with cycle speed, the spring rating text ignores the document units;
            ' SELCamLoads_row3_unit is appended verbatim after a space.
            SELCamLoads.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString, 0, 0, regionalObj.FormatNumber(Cam.SpringRating, "") & " " & SELCamLoads_row3_unit, 0, 0, "", 0, 0, 0, 0, 3)

        Catch ex As Exception
            ' An exception anywhere, including inside FormatUnit for a single row, abandons every
            ' row after it.
            If swApp IsNot Nothing AndAlso swApp.DisplayAlerts Then MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        Finally

            SELCamLoads.BestFitAllColumns()
            SELCamLoads.SingleRowSelection = True
            SELCamLoads.SetDirtyCellFontType(1)
            ' Besides the COM references, this also clears the row handle and the column argument
            ' object.
            swDoc = Nothing : swApp = Nothing : mRowInsertIndex = Nothing : vColDefInit = Nothing

        End Try
	End Sub

    ''' <summary>
    ''' Rebuilds the segment settings grid for Cam.Item(mSegmentIndex): a profile picker, start and
    ''' end angles, initial and final lift, maximum required lift, and a step picker. Whether a
    ''' value cell gets the cell item type format or a plain display string depends on the number at
    ''' the start of cboSegment's text.
    ''' </summary>
    Private Sub buildSegSettings(ByRef mSegmentIndex As Short)
        Dim mRowInsertIndex As Object = New Object
        Dim hdrFmtMask As Integer
        Dim vColDefInit As Object = New Object
        Dim iSel As Int32
        Dim indexCnt As Short
        ' Six slots, indexes 0 to 5, for the standard step values; the array can grow to seven
        ' slots below.
        Dim vProfileValues(5) As Object
        Dim swApp As SolidEdge.Framework.Interop.Application
        Dim swDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            swApp = GetObject(, "SolidEdge.Application")
            swDoc = swApp.ActiveDocument

            SELSegmentSettings.DeleteAllColumns()
            hdrFmtMask = SELISTCTRLXLib.SELVHdrFmtMask.SELVHdrFmtTextLeft
            SELSegmentSettings.InsertColumn(0, SELSegSettings_header1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtText, SegmentSettingsHeader1width, 0, 0, 0, hdrFmtMask, vColDefInit)
            hdrFmtMask = SELISTCTRLXLib.SELVHdrFmtMask.SELVHdrFmtDefault
            SELSegmentSettings.InsertColumn(1, SELSegSettings_header2, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtText, SegmentSettingsHeader2width, 0, 0, 0, hdrFmtMask, vColDefInit)

            hdrFmtMask = SELISTCTRLXLib.SELVHdrFmtMask.SELVHdrFmtTextLeft
            SELSegmentSettings.DeleteAllItems()

            ' The values are stored as numbers first so the step comparison in the loop below is
            ' numeric.
            vProfileValues(0) = 72
            vProfileValues(1) = 120
            vProfileValues(2) = 180
            vProfileValues(3) = 360
            vProfileValues(4) = 540
            vProfileValues(5) = 720

            ' The segment's Profiles value is used directly as the selected position in
            ' profileStr, whose list is numbered from zero.
            iSel = Cam.Item(mSegmentIndex).Profiles

            'Profile
            mRowInsertIndex = SELSegmentSettings.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELSegSettings_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' hdrFmtMask is reused here as the cell format passed to SetItem, not as a header
            ' format.
            hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtStringListEditOrText
            SELSegmentSettings.SetItem(mRowInsertIndex, 1, hdrFmtMask, 0, 0, profileStr, 0, 0, "", 0, 0, SELISTCTRLXLib.SELVStringListFmt.SELVStringListFmtEditing Or SELISTCTRLXLib.SELVStringListFmt.SELVStringListFmtTextOrEdit Or SELISTCTRLXLib.SELVStringListFmt.SELVStringListFmtIntFromZero, iSel, 1)

            'Starting Angle
            mRowInsertIndex = SELSegmentSettings.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELSegSettings_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELSegmentSettings.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, 8, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitAngle, Cam.Item(mSegmentIndex).StartingAngle, Cam.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 2)

            'Ending Angle
            mRowInsertIndex = SELSegmentSettings.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELSegSettings_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' Val reads only the leading number of the combo text, so "3" gives 3 while text
            ' starting with a letter gives 0 and takes the display-string branch. Ending angle and
            ' final lift switch together on segment 3.
            If Val(cboSegment.Text) = 3 Then
                hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType
            Else
                hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString
            End If
            SELSegmentSettings.SetItem(mRowInsertIndex, 1, hdrFmtMask, 8, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitAngle, Cam.Item(mSegmentIndex).EndingAngle, Cam.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 3)

            'Initial Lift
            mRowInsertIndex = SELSegmentSettings.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELSegSettings_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELSegmentSettings.SetItem(mRowInsertIndex, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, 8, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.Item(mSegmentIndex).InitialLift, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)

            'Final Lift
            mRowInsertIndex = SELSegmentSettings.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELSegSettings_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            If Val(cboSegment.Text) = 3 Then
                hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType
            Else
                hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString
            End If
            SELSegmentSettings.SetItem(mRowInsertIndex, 1, hdrFmtMask, 8, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.Item(mSegmentIndex).FinalLift, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)

            'Max Required Lift Input

            If Val(cboSegment.Text) = 1 Then
                ' Here only segment 1 shows the value as a plain display string; every other
                ' segment, 3 included, gets the cell item type format.
                hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtDisplayString
            Else
                hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType
            End If

            mRowInsertIndex = SELSegmentSettings.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELSegSettings_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELSegmentSettings.SetItem(mRowInsertIndex, 1, hdrFmtMask, 8, 0, swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.SEUnitTypeConstants.seUnitLength, Cam.Item(mSegmentIndex).MaxRequiredLiftInput, Cam.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 6)

            'step
            iSel = 0
            iSel = Cam.Item(mSegmentIndex).Step_Renamed

            ' Searches the standard step values for the segment's step; on a match the loop exits
            ' with indexCnt at that position and iSel set to it.
            For indexCnt = 0 To UBound(vProfileValues)
                If Cam.Item(mSegmentIndex).Step_Renamed = vProfileValues(indexCnt) Then
                    iSel = indexCnt
                    Exit For
                End If
            Next indexCnt

            ' With no match the loop leaves indexCnt at UBound plus one, 6, so a step of 90 gives
            ' ReDim to indexes 0 to 6, "90" in slot 6 and iSel 6. A match on 720 at index 5 also
            ' enters here, but only writes "720" back into slot 5 with iSel 5.
            If indexCnt >= UBound(vProfileValues) Then
                ReDim vProfileValues(indexCnt)
                vProfileValues(indexCnt) = CStr(Cam.Item(mSegmentIndex).Step_Renamed)
                iSel = indexCnt
            End If

            ' ReDim without Preserve empties the array, so the six standard entries are written
            ' back here, now as strings for the combo list; slot 6, when present, keeps the custom
            ' step.
            vProfileValues(0) = "72"
            vProfileValues(1) = "120"
            vProfileValues(2) = "180"
            vProfileValues(3) = "360"
            vProfileValues(4) = "540"
            vProfileValues(5) = "720"

            mRowInsertIndex = SELSegmentSettings.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertFirst, 1, SELSegSettings_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            hdrFmtMask = SELISTCTRLXLib.SELVColFmtMask.SELVColFmtStringListEditOrText
            ' The step cell is an editable combo built from vProfileValues with iSel as the
            ' selected entry, so a nonstandard step shows up as the last choice.
            SELSegmentSettings.SetItem(mRowInsertIndex, 1, hdrFmtMask, SELISTCTRLXLib.SELVCellItemTypeMask.SELVCellItemTypeComboEditable, 0, vProfileValues, 0, 0, "", 0, 0, SELISTCTRLXLib.SELVStringListFmt.SELVStringListFmtEditing Or SELISTCTRLXLib.SELVStringListFmt.SELVStringListFmtTextOrEdit Or SELISTCTRLXLib.SELVStringListFmt.SELVStringListFmtIntFromCustomStart, iSel, 7)

        Catch ex As Exception
            ' As in the other builders, rows added before the error remain and the later rows are
            ' skipped.
            If swApp IsNot Nothing AndAlso swApp.DisplayAlerts Then MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        Finally

            ' Runs even after an error, so the grid is fitted and set to single-row selection with
            ' whatever rows were added.
            SELSegmentSettings.BestFitAllColumns()
            SELSegmentSettings.SingleRowSelection = True
            SELSegmentSettings.SetDirtyCellFontType(1)
            swDoc = Nothing : swApp = Nothing : mRowInsertIndex = Nothing : vColDefInit = Nothing

        End Try

	End Sub

End Class
End Namespace
