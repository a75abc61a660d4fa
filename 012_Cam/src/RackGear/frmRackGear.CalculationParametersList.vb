' Rebuilds the three-column calculation parameters list on the rack gear form from rack and pinion
' input values and per-row flags. It attaches to the running Solid Edge session so the active
' document's unit formatting can render lengths, angles, time, linear velocity and force. Tooth
' counts and unit corrections go through regionalObj.FormatNumber instead. Columns are recreated
' first, then rows are appended at the list tail in a fixed order, and several rows appear only
' when their flags allow it. Any exception ends the filling early and may show a generic message,
' and the Finally block then applies the list's display settings to whatever was built.
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.DialogResult
Imports SolidEdgeConstants
Imports System.Math
Imports System.Runtime.Remoting
Imports System.Security.Policy

Imports SELISTCTRLXLib
Imports ctlListCtrlx
Imports SEERModel
Imports PriteRa
Imports SEERCommon

Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    Private Sub BuildSELCalculationParameters()

        ' Passed as the trailing argument of every InsertColumn call, and set back to Nothing in
        ' the Finally block.
        Dim myTmpObj As Object = Nothing
        ' Holds the handle returned by InsertItem for the row just appended, so the following
        ' SetItem calls fill columns 1 and 2 of that same row.
        Dim myIndex As Object
        Dim app As SolidEdge.Framework.Interop.Application = Nothing
        Dim mySEColHeader As Integer

        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' Everything from attaching to Solid Edge to the last row sits inside this Try, so any
        ' failure stops the filling early and goes to the Catch.
        Try


            ' GetObject with no path attaches to an already running Solid Edge instance and throws
            ' if none is running; app then stays Nothing, and the Catch uses that to decide on the
            ' message.
            app = GetObject(, "SolidEdge.Application")
            doc = app.ActiveDocument

            ' Existing columns are deleted before new ones are inserted at indexes 0 to 2, so
            ' calling this method again rebuilds the layout instead of adding more columns.
            SELCalculationParameters.DeleteAllColumns()

            ' Only the label column gets a centered header; the other two columns pass 0 for
            ' alignment and header alignment.
            mySEColHeader = CType(SELColHeaderAlignConstants.seColHeaderAlignCenter, Short)
            SELCalculationParameters.InsertColumn(0, SELCalculationParameters_header1, SELColTypeConstants.seColStringList, SELCalculationParametersHeader1width, 0, 0, SELColAlignmentConstants.seColAlignLeft, mySEColHeader, myTmpObj)

            mySEColHeader = 0
            SELCalculationParameters.InsertColumn(1, SELCalculationParameters_header2, SELColTypeConstants.seColStringList, SELCalculationParametersHeader2width, 0, 0, 0, mySEColHeader, myTmpObj)

            mySEColHeader = 0
            SELCalculationParameters.InsertColumn(2, SELCalculationParameters_header3, SELColTypeConstants.seColStringList, SELCalculationParametersHeader3width, 0, 0, 0, mySEColHeader, myTmpObj)

            ' Items are cleared only after the columns exist, so every row below is appended to an
            ' empty list and rows appear in the order the code adds them.
            SELCalculationParameters.DeleteAllItems()

            ' The row is skipped only when both the rack and pinion flags are DoNotAdd. If just
            ' one side is DoNotAdd, the row is still added and that side gets the same empty cell
            ' as AddButDisable.
            If Not (NumberOfTeethPinionFlag_Inp = RowDecesion.DoNotAdd And NumberOfTeethRackFlag_Inp = RowDecesion.DoNotAdd) Then
                ' Column 0 gets the row label passed here; columns 1 and 2 are set afterwards
                ' through myIndex. The trailing number on this row's SetItem calls is 1 and rises
                ' by one per row, up to 10 on the last row.
                myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row1, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
                ' Add writes the formatted value with cell type 5. AddButDisable and DoNotAdd both
                ' write an empty string with cell type 13 and the string-constant attribute.
                Select Case NumberOfTeethRackFlag_Inp
                    Case RowDecesion.Add
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, CStr(regionalObj.FormatNumber(RackGear.NoOfTeethRackInp)), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 1)
                    Case RowDecesion.AddButDisable
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 1)
                    Case RowDecesion.DoNotAdd
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 1)
                End Select

                ' The pinion column follows the same three-way pattern as the rack column, using
                ' the pinion tooth count.
                Select Case NumberOfTeethPinionFlag_Inp
                    Case RowDecesion.Add
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(5), CShort(0), 0, CStr(regionalObj.FormatNumber(RackGear.NoOfTeethPinionInp)), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 1)
                    Case RowDecesion.AddButDisable
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 1)
                    Case RowDecesion.DoNotAdd
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 1)

                End Select

            End If

            ' The root fillet row is always added, whatever the flags. Both sides are formatted as
            ' distances at the length precision from RackGear.UOM.
            myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row2, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)

            SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, RackGear.RootFilletRackInp, RackGear.UOM.LengthPrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 2)
            SELCalculationParameters.SetItem(myIndex, 2, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, RackGear.RootFilletPinionInp, RackGear.UOM.LengthPrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 2)

            ' The mounting hole row is always appended, even when the rack flag is DoNotAdd; in
            ' that case only the rack cell is blank.
            myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row3, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
            Select Case MountingHoleDiaRackFlag_Inp

                Case RowDecesion.Add
                    SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, RackGear.MountingHoleDiaRackInp, RackGear.UOM.LengthPrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 3)
                Case RowDecesion.AddButDisable
                    SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 3)
                Case RowDecesion.DoNotAdd
                    SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 3)

            End Select

            ' The pinion mounting hole diameter is written unconditionally, because no pinion flag
            ' is checked for this row.
            SELCalculationParameters.SetItem(myIndex, 2, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, RackGear.MountingHoleDiaPinionInp, RackGear.UOM.LengthPrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 3)

            ' Face width is gated like the tooth count row. Because rows go to the tail, a skipped
            ' row shifts later rows up: with both face width flags DoNotAdd, the unit correction
            ' row follows the mounting hole row directly.
            If Not (FaceWidthRackFlag_Inp = RowDecesion.DoNotAdd And FaceWidthPinionFlag_Inp = RowDecesion.DoNotAdd) Then
                myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row4, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
                Select Case FaceWidthRackFlag_Inp
                    Case RowDecesion.Add
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, RackGear.FaceWidthRackInp, RackGear.UOM.LengthPrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 4)
                    Case RowDecesion.AddButDisable
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 4)
                    Case RowDecesion.DoNotAdd
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 4)
                End Select

                Select Case FaceWidthPinionFlag_Inp
                    Case RowDecesion.Add
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, RackGear.FaceWidthPinionInp, RackGear.UOM.LengthPrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 4)
                    Case RowDecesion.AddButDisable
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 4)
                    Case RowDecesion.DoNotAdd
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 4)
                End Select
            End If

            ' Unit correction values are plain numbers and go through regionalObj.FormatNumber
            ' rather than the document's unit formatter.
            If Not (UnitCorrectionRackFlag_Inp = RowDecesion.DoNotAdd And UnitCorrectionPinionFlag_Inp = RowDecesion.DoNotAdd) Then
                myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row5, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
                Select Case UnitCorrectionRackFlag_Inp
                    Case RowDecesion.Add
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, CStr(regionalObj.FormatNumber(RackGear.UnitCorrectionRackInp)), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 5)
                    Case RowDecesion.AddButDisable
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 5)
                    Case RowDecesion.DoNotAdd
                        SELCalculationParameters.SetItem(myIndex, 1, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 5)
                End Select

                Select Case UnitCorrectionPinionFlag_Inp
                    Case RowDecesion.Add
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(5), CShort(0), 0, CStr(regionalObj.FormatNumber(RackGear.UnitCorrectionPinionInp)), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 5)
                    Case RowDecesion.AddButDisable
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 5)
                    Case RowDecesion.DoNotAdd
                        SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 5)
                End Select
            End If

            ' Rows 6 to 9 are rack-only and compare their flag with the literal 0 rather than a
            ' RowDecesion member. When added, the pinion cell is always the empty type 13 cell.
            If AngularTravelRackFlag_Inp = 0 Then
                myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row6, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
                ' The angular travel is formatted as an angle at the angle precision, not the
                ' length precision used by the distance rows.
                SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitAngle, RackGear.AngularTravelRackInp, RackGear.UOM.AnglePrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 6)
                SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 6)
            End If

            ' The linear travel row is added only when its flag is 0 and is formatted as a
            ' distance at the length precision.
            If LinearRackTravelFlag_InP = 0 Then
                myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row7, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
                SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitDistance, RackGear.LinearRackTravelRackInp, RackGear.UOM.LengthPrecision), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 7)
                SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 7)
            End If

            If CycleTimeRackFlag_Inp = 0 Then
                myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row8, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
                ' Time is formatted without passing a precision argument, unlike the length and
                ' angle rows above.
                SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitTime, RackGear.CycleTimeRackInp), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 8)
                SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 8)
            End If

            ' The linear speed row is added only when its flag is 0, and it is also formatted
            ' without a precision argument.
            If LinearSpeedRackFlag_Inp = 0 Then
                myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row9, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
                SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitLinearVelocity, RackGear.LinearSpeedRackInp), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 9)
                SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 9)
            End If

            ' The tangential force row is always appended last, carrying trailing number 10. Its
            ' pinion cell is always the empty type 13 cell.
            myIndex = SELCalculationParameters.InsertItem(0, SELVInsertAfter.seListTail, CShort(1), SELCalculationParameters_row10, CShort(0), 0, CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 0)
            SELCalculationParameters.SetItem(myIndex, 1, CShort(5), CShort(0), 0, doc.UnitsOfMeasure.FormatUnit(UnitTypeConstants.igUnitForce, RackGear.TangentialForceRackInp), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 10)
            SELCalculationParameters.SetItem(myIndex, 2, CShort(13), CShort(SELAttributeTypeConstants.seAttributeAsStringConst), CShort(0), CStr(""), CShort(0), CShort(0), "", Convert.ToUInt32(0), Convert.ToUInt32(0), CShort(0), 0, 10)

        Catch ex As Exception

            ' OrElse keeps DisplayAlerts from being read when attaching failed. The message shows
            ' when there is no application or when alerts are enabled, and stays silent when Solid
            ' Edge has alerts turned off.
            If app Is Nothing OrElse app.DisplayAlerts Then

                MsgBox(errGeneric, vbInformation, Me.Text)

            End If

        Finally

            ' The Finally block runs after both success and failure, so a partly filled list still
            ' gets best-fit column widths and the same display settings.
            SELCalculationParameters.BestFitAllColumns()
            ' Dirty cells are shown in italics, and the list allows only one selected row at a
            ' time.
            SELCalculationParameters.SetDirtyCellFontType(SELFontDirtyFlagConstants.seFontDirtyItalic)
            SELCalculationParameters.SingleRowSelection = True

            ' Local references are cleared before leaving; the form keeps no hold on the
            ' application, document or row handle between calls.
            app = Nothing
            doc = Nothing
            myIndex = Nothing
            myTmpObj = Nothing

        End Try

    End Sub

End Class
End Namespace
