' Fills two Solid Edge list controls on the V-belt form from the VBelt model: a
' calculation-parameter grid with one value column, and a pulley-dimension grid with one column
' per pulley. Both routines attach to the running Solid Edge instance and format values through
' the active document's UnitsOfMeasure. Each clears and rebuilds its columns before its rows, and
' adds every row with InsertItem followed by SetItem on the returned row handle. Optional rows
' follow the form's AddAsPerGuide flags, and dropdown rows pick the entry matching the model
' value. Any failure gives one generic message, while the Finally block still sizes and configures
' the grid.
Option Strict Off
Option Explicit On

Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds SELCalculationParameters from scratch, so calling it again after the model changes
    ''' shows the current values rather than adding to the old rows.
    ''' </summary>
    Private Sub buildSELCalculationParameters()
        Dim oApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim InsertBeforeOrAfterIndex As Object
        Dim vbColHeadFmt As Object = Nothing
        Try
            oApp = GetObject(, "SolidEdge.Application")
            oDoc = oApp.ActiveDocument
            If Not IsNothing(oDoc) Then
                oDoc = oApp.ActiveDocument
            End If
            ' Columns are dropped before new ones are inserted, so the grid always ends up with
            ' exactly the two columns built below.
            SELCalculationParameters.DeleteAllColumns()

            'Build SEL List Control Columns
            Dim nColType, ColType As Integer
            nColType = 8
            ColType = 8198
            ' The label column and the value column use the same ColType and differ only in
            ' nColType; the headers and widths come from form fields.
            SELCalculationParameters.InsertColumn(0, SELCalculationParameters_header1, ColType, SELCalculationParameters_Header1_width, 0, 0, 0, nColType, vbColHeadFmt)

            nColType = 0
            ColType = 8198
            SELCalculationParameters.InsertColumn(1, SELCalculationParameters_header2, ColType, SELCalculationParameters_Header2_width, 0, 0, 0, nColType, vbColHeadFmt)

            'Build SEL List Control Rows
            SELCalculationParameters.DeleteAllItems()
            Dim ColData As Integer
            'Flag1C: Cross Section Field 
            Dim Flag1C As Integer
            ' For the dropdown rows, Flag1C holds the zero-based index of the entry shown as
            ' selected, and it is reused row by row.
            Flag1C = VBelt.GrooveProfile

            'Row 1 
            InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 6149
            ' The last argument carries the row's number from the comments above. Row 12 keeps the
            ' number 12 even though it is inserted right after row 3.
            SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, ArrayGrooveProfile, Nothing, Nothing, "", 0, 0, 2, Flag1C, 1)

            'Row 2 
            Flag1C = VBelt.Section
            InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 6405
            ' The section list depends on the groove profile chosen in row 1. With GrooveProfile 0
            ' the choices come from ArraySection1; any other value uses ArraySection2.
            ' VBelt.Section indexes whichever list is used.
            If VBelt.GrooveProfile = 0 Then
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, ArraySection1, Nothing, Nothing, "", 0, 0, 2, Flag1C, 2)
            Else
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, ArraySection2, Nothing, Nothing, "", 0, 0, 2, Flag1C, 2)
            End If

            'Row 3 
            Dim I As Integer
            ' The pulley count is stored as a value, not an index, so the list is searched for it.
            ' Exit For keeps the first matching position.
            For I = 0 To UBound((ArrayNumOfPullys))
                If ArrayNumOfPullys(I) = (VBelt.NumberOfPullys) Then
                    Flag1C = I
                    Exit For
                End If
            Next
            InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 6157
            ' In edit mode this row is set up with different control arguments than when creating.
            ' The list and the selected index are the same in both cases.
            If EditFlag = True Then
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, 8, Nothing, ArrayNumOfPullys, Nothing, Nothing, "", 0, 0, 0, Flag1C, 3)
            Else
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, ArrayNumOfPullys, Nothing, Nothing, "", 0, 0, 2, Flag1C, 3)
            End If


            'Row 12 Adjust Center Distance
            If AdjustCenterDistanceFlag = AddAsPerGuide.Add Then
                Flag1C = VBelt.AdjustCenterDistance
                InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row12, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ColData = 6149
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, ArrayAdjustCenterDistance, Nothing, Nothing, "", 0, 0, 2, Flag1C, 12)
            End If

            'Row 4 
            For I = 0 To UBound(ArrayNumOfBelts)
                If ArrayNumOfBelts(I) = (VBelt.NumberOfBelts) Then
                    Flag1C = I
                    Exit For
                End If
            Next
            InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 6149
            SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, ArrayNumOfBelts, Nothing, Nothing, "", 0, 0, 2, Flag1C, 4)

            'Row 5 Belt Pitch Length
            If BeltPitchLengthFlag = AddAsPerGuide.Add Then
                ReDim tempBeltPitchLength(UBound(ArrayBeltPitchLength))
                ' Values are compared as formatted text at the model's length precision, not as
                ' raw numbers. Two lengths that differ only beyond the displayed digits count as
                ' equal.
                Dim vReqBeltPitchLength As Object = oDoc.UnitsOfMeasure.FormatUnit(1, VBelt.BeltPitchLength, VBelt.UOM.LengthPrecision)
                Flag1C = 0
                ' There is no Exit For, so if several catalog entries format to the same text, the
                ' last one is selected. If none match, Flag1C stays 0 and the first entry is used.
                For I = 0 To UBound(ArrayBeltPitchLength)
                    tempBeltPitchLength(I) = oDoc.UnitsOfMeasure.FormatUnit(1, ArrayBeltPitchLength(I), VBelt.UOM.LengthPrecision)
                    If vReqBeltPitchLength = tempBeltPitchLength(I) Then
                        Flag1C = I
                    End If
                Next I
                ' The stored belt pitch length is replaced by the catalog value at the selected
                ' index (the first entry when none matches), so the model holds the exact catalog
                ' length rather than the entered one.
                VBelt.BeltPitchLength = ArrayBeltPitchLength(Flag1C)
                InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ColData = 6149
                ' The dropdown shows the formatted strings in tempBeltPitchLength rather than the
                ' raw catalog numbers. Those strings are the same ones used for matching above.
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, tempBeltPitchLength, Nothing, Nothing, "", 0, 0, 2, Flag1C, 5)

            End If


            'Row 6 Power
            If PowerFlag = AddAsPerGuide.Add Then
                InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ColData = 5
                ' Power, torque and speed are each formatted with their own unit type code. Unlike
                ' the length rows, no precision is passed here.
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, CStr(oDoc.UnitsOfMeasure.FormatUnit(48, VBelt.Power)), Nothing, Nothing, "", 0, 0, 0, 0, 6)
            End If

            'Row 7 Torque
            If TorqueFlag = AddAsPerGuide.Add Then
                InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ColData = 5
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, CStr(oDoc.UnitsOfMeasure.FormatUnit(59, VBelt.Torque)), Nothing, Nothing, "", 0, 0, 0, 0, 7)
            End If

            'Row 8 Speed
            If SpeedFlag = AddAsPerGuide.Add Then
                InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ColData = 5
                SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, CStr(oDoc.UnitsOfMeasure.FormatUnit(12, (VBelt.Speed))), Nothing, Nothing, "", 0, 0, 0, 0, 8)
            End If

            'Row 9 Efficiency
            InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 5
            ' Efficiency and belt slip are shown through CStr with no unit formatting. They appear
            ' exactly as the model stores them.
            SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, CStr(VBelt.Efficiency), Nothing, Nothing, "", 0, 0, 0, 0, 9)

            'Row 10 Belt slip
            InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 5
            SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, CStr(VBelt.BeltSlip), Nothing, Nothing, "", 0, 0, 0, 0, 10)

            'Row 11 Service Factor
            InsertBeforeOrAfterIndex = SELCalculationParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELCalculationParameters_row11, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 13
            ' Service factor uses its own ColData code and passes 8 in the fourth argument, as the
            ' edit-mode pulley row does. Rows 9 and 10 pass Nothing there.
            SELCalculationParameters.SetItem(InsertBeforeOrAfterIndex, 1, ColData, 8, Nothing, CStr(VBelt.ServiceFactor), Nothing, Nothing, "", 0, 0, 0, 0, 11)

        Catch
            ' If GetObject fails, oApp is still Nothing and the message is always shown. Otherwise
            ' it is shown only when Solid Edge's DisplayAlerts is on.
            If oApp Is Nothing OrElse oApp.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If

        Finally
            ' This runs even after an error, so a partly built grid is still sized to its contents
            ' and set to single-row selection.
            SELCalculationParameters.BestFitAllColumns()
            SELCalculationParameters.SingleRowSelection = True
            SELCalculationParameters.SetDirtyCellFontType(1)
            oApp = Nothing
            oDoc = Nothing
            InsertBeforeOrAfterIndex = Nothing
            vbColHeadFmt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds SELPulleyDimensions1 with a label column plus one column per pulley, titled with the
    ''' header text and the pulley's number. For example, three pulleys give columns 1 to 3. Each
    ''' pulley gets a pitch-diameter row and a mounting-hole-diameter row.
    ''' </summary>
    Private Sub BuildPulleyDimensions1()
        Dim oApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim InsertBeforeOrAfterIndex As Object
        Dim vbColHeadFmt As Object = Nothing
        Try
            oApp = GetObject(, "SolidEdge.Application")
            oDoc = oApp.ActiveDocument
            If Not IsNothing(oDoc) Then
                oDoc = oApp.ActiveDocument
            End If
            SELPulleyDimensions1.DeleteAllColumns()

            'Build SEL List Control Columns
            Dim nColType, ColType As Integer
            nColType = 8
            ColType = 8198
            SELPulleyDimensions1.InsertColumn(0, SELPulleyDimensions1_header1, ColType, SELPulleyDimensions1_Header1_width, 0, 0, 0, nColType, vbColHeadFmt)

            Dim NumOfPulleys As Integer
            For NumOfPulleys = 1 To Me.VBelt.NumberOfPullys
                nColType = 0
                ColType = 8198
                SELPulleyDimensions1.InsertColumn(NumOfPulleys, SELPulleyDimensions1_header2 & " " & NumOfPulleys, ColType, SELPulleyDimensions1_Header2_width, 0, 0, 0, nColType, vbColHeadFmt)

            Next

            'Build SEL List Control Rows
            SELPulleyDimensions1.DeleteAllItems()
            Dim index2, ColData As Integer
            ReDim tempPitchDiaArray(UBound(ArrayPitchDiameter))
            InsertBeforeOrAfterIndex = SELPulleyDimensions1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions1_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 6157

            ' Every pulley cell of the pitch-diameter row is first set up as an empty cell. The
            ' dropdowns below then replace cells only for pulleys whose flag is set.
            For index2 = 0 To Me.VBelt.NumberOfPullys - 1

                SELPulleyDimensions1.SetItem(InsertBeforeOrAfterIndex, index2 + 1, ColData, 8, Nothing, "", Nothing, Nothing, "", 0, 0, 0, 0, 1)

            Next

            Dim Index1 As Integer
            Dim myIndex As Integer
            Dim newRow3 As Integer
            For Index2 = 0 To VBelt.NumberOfPullys - 1
                Dim found As Integer = 0
                Dim requiredPitchDia As Object
                ' Each pulley is matched against the catalog by formatted text, with the same
                ' precision rule as the belt pitch length. The last matching entry wins.
                requiredPitchDia = oDoc.UnitsOfMeasure.FormatUnit(1, VBelt.Item(Index2).PitchDiameter, VBelt.UOM.LengthPrecision)
                ReDim tempPitchDiaArray(UBound(ArrayPitchDiameter))
                For Index1 = 0 To UBound((ArrayPitchDiameter))
                    tempPitchDiaArray(Index1) = oDoc.UnitsOfMeasure.FormatUnit(1, ArrayPitchDiameter(Index1), VBelt.UOM.LengthPrecision)
                    If requiredPitchDia = tempPitchDiaArray(Index1) Then
                        myIndex = Index1
                        found = 1
                    End If
                Next
                ' A fresh copy of the formatted list is made for every pulley, so an entry added
                ' for one pulley's custom diameter does not carry over to the next.
                Dim pitchDiaArray1(UBound((tempPitchDiaArray))) As Object
                Array.Copy(tempPitchDiaArray, pitchDiaArray1, tempPitchDiaArray.Length)
                ' When no catalog entry matches, the loop has left Index1 one past the last index.
                ' The list then grows by one and the entered diameter goes at the end. For
                ' example, with five catalog entries (0 to 4), the custom value becomes entry 5
                ' and is selected.
                If found = 0 Then
                    ReDim Preserve tempPitchDiaArray(Index1)
                    ReDim pitchDiaArray1(Index1)
                    tempPitchDiaArray(Index1) = oDoc.UnitsOfMeasure.FormatUnit(1, VBelt.Item(Index2).PitchDiameter, VBelt.UOM.LengthPrecision)
                    myIndex = Index1
                    Array.Copy(tempPitchDiaArray, pitchDiaArray1, tempPitchDiaArray.Length)
                End If
                ' Only the first three pulleys can get a pitch-diameter dropdown, each controlled
                ' by its own flag. Any further pulley keeps the empty cell set earlier.
                If Index2 = 0 And PitchDiameterFlag1 = AddAsPerGuide.Add Then
                    SELPulleyDimensions1.SetItem(InsertBeforeOrAfterIndex, 1, ColData, Nothing, Nothing, pitchDiaArray1, Nothing, Nothing, "", 0, 0, 3, myIndex, 1)
                End If
                If Index2 = 1 And PitchDiameterFlag2 = AddAsPerGuide.Add Then
                    SELPulleyDimensions1.SetItem(InsertBeforeOrAfterIndex, 2, ColData, Nothing, Nothing, pitchDiaArray1, Nothing, Nothing, "", 0, 0, 3, myIndex, 1)
                End If
                If Index2 = 2 And PitchDiameterFlag3 = AddAsPerGuide.Add Then
                    SELPulleyDimensions1.SetItem(InsertBeforeOrAfterIndex, 3, ColData, Nothing, Nothing, pitchDiaArray1, Nothing, Nothing, "", 0, 0, 3, myIndex, 1)
                End If
            Next

            ' The second row holds each pulley's mounting hole diameter as formatted text, one
            ' cell per pulley column, with no dropdown.
            InsertBeforeOrAfterIndex = SELPulleyDimensions1.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELPulleyDimensions1_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ColData = 13

            For newRow3 = 0 To VBelt.NumberOfPullys - 1
                SELPulleyDimensions1.SetItem(InsertBeforeOrAfterIndex, newRow3 + 1, ColData, Nothing, Nothing, CStr(oDoc.UnitsOfMeasure.FormatUnit(1, VBelt.Item(newRow3).MountingHoleDia, VBelt.UOM.LengthPrecision)), Nothing, Nothing, "", 0, 0, 0, 0, 2)
            Next

        Catch
            If oApp Is Nothing OrElse oApp.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If

        Finally
            ' As in the parameter grid, the column sizing and selection settings run even if
            ' building the rows failed.
            SELPulleyDimensions1.BestFitAllColumns()
            SELPulleyDimensions1.SingleRowSelection = True
            SELPulleyDimensions1.SetDirtyCellFontType(1)
            oApp = Nothing
            oDoc = Nothing
            InsertBeforeOrAfterIndex = Nothing
            vbColHeadFmt = Nothing
        End Try

    End Sub

End Class
End Namespace
