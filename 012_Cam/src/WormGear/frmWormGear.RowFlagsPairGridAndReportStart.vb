' Shows or hides input and result rows according to the worm gear guide settings, keeps the five
' input values on WormGear in step with grid DataGridView1, and writes the report. When chkUser is
' unchecked, clicking a row, or moving to one with Enter, Up or Down, copies that row's five
' columns into Col1Input through Col5Input. When chkUser is checked, each edited cell is checked
' against a range, stored, and written back, and column 3 is recomputed from columns 1 and 2.
' Every one of these grid handlers disables btnCreate. Save As builds a header, subsections and
' rows, then passes them to SEERReportClass.
Imports SEERCommon

Namespace WormGear
Partial Class frmWormGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets each row flag to Add or DoNotAdd from three separate guide choices: geometry with
    ''' design method, driver, and load. When a guide value matches none of the tested cases, the
    ''' related flags keep whatever value they held before this call.
    ''' </summary>
    Private Sub LetAddRowValues()
        ' When the axial module is to be found, its row is added and the center distance row is
        ' not. The design method then picks either the diametral quotient row or the transmission
        ' ratio row, never both.
        If WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindAxialModule Then
            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient Then
                WormDiametralQuotientRow = rowDecision.Add
                TransmissionRatioRow = rowDecision.DoNotAdd
                CenterDistanceRow = rowDecision.DoNotAdd
                AxialModuleRow = rowDecision.Add
            End If
            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnTransmissionRatio Then
                WormDiametralQuotientRow = rowDecision.DoNotAdd
                TransmissionRatioRow = rowDecision.Add
                CenterDistanceRow = rowDecision.DoNotAdd
                AxialModuleRow = rowDecision.Add
            End If
        End If

        ' Mirrors the block above, with the center distance row added in place of the axial module
        ' row.
        If WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindCenterDistance Then
            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient Then
                WormDiametralQuotientRow = rowDecision.Add
                TransmissionRatioRow = rowDecision.DoNotAdd
                CenterDistanceRow = rowDecision.Add
                AxialModuleRow = rowDecision.DoNotAdd
            End If
            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnTransmissionRatio Then
                WormDiametralQuotientRow = rowDecision.DoNotAdd
                TransmissionRatioRow = rowDecision.Add
                CenterDistanceRow = rowDecision.Add
                AxialModuleRow = rowDecision.DoNotAdd
            End If
        End If

        ' Exactly one efficiency row is added. Any driver value other than Worm selects the worm
        ' gear driving row.
        If WormGear.Guide.Driver = SEERWormGearGuide.WormGearDriver.Worm Then
            EfficiencyWithWormDrivingRow = rowDecision.Add
            EfficiencyWithWormGearDrivingRow = rowDecision.DoNotAdd
        Else
            EfficiencyWithWormDrivingRow = rowDecision.DoNotAdd
            EfficiencyWithWormGearDrivingRow = rowDecision.Add
        End If

        ' The quantity being found is left out and the other two load rows are added. For example,
        ' FindSpeed adds the power and torque rows but not the speed row.
        If WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindPower Then
            PowerInputRow = rowDecision.DoNotAdd
            SpeedInputRow = rowDecision.Add
            TorqueInputRow = rowDecision.Add
        End If
        If WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindSpeed Then
            PowerInputRow = rowDecision.Add
            SpeedInputRow = rowDecision.DoNotAdd
            TorqueInputRow = rowDecision.Add
        End If
        If WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindTorque Then
            PowerInputRow = rowDecision.Add
            SpeedInputRow = rowDecision.Add
            TorqueInputRow = rowDecision.DoNotAdd
        End If
    End Sub

    ''' <summary>
    ''' In selection mode (chkUser unchecked), a click on a data row loads all five of its columns
    ''' into the WormGear inputs.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Dim strG As String

        ' If a conversion throws, that assignment is skipped and the next statement runs, so the
        ' other columns still load and the old value stays for the failed one.
        On Error Resume Next
        ' A RowIndex of -1 is the column header, which holds no values.
        If e.RowIndex <> -1 Then
            If Not chkUser.Checked Then
                ' For a negative cell, the first character of its text is dropped and the
                ' remainder is negated. For example, "-0.5" becomes "0.5" and is stored as -0.5.
                ' This relies on the sign being the text's first character.
                If DataGridView1.Item(0, e.RowIndex).Value < 0 Then
                    strG = DataGridView1.Item(0, e.RowIndex).Value
                    strG = strG.Remove(0, 1)
                    WormGear.Col1Input = -1 * CDbl(strG)
                Else
                    WormGear.Col1Input = CDbl(DataGridView1.Item(0, e.RowIndex).Value)
                End If
                If DataGridView1.Item(1, e.RowIndex).Value < 0 Then
                    strG = DataGridView1.Item(1, e.RowIndex).Value
                    strG = strG.Remove(0, 1)
                    WormGear.Col2Input = -1 * CDbl(strG)
                Else
                    WormGear.Col2Input = CDbl(DataGridView1.Item(1, e.RowIndex).Value)
                End If
                If DataGridView1.Item(2, e.RowIndex).Value < 0 Then
                    strG = DataGridView1.Item(2, e.RowIndex).Value
                    strG = strG.Remove(0, 1)
                    WormGear.Col3Input = -1 * CDbl(strG)
                Else
                    WormGear.Col3Input = CDbl(DataGridView1.Item(2, e.RowIndex).Value)
                End If
                If DataGridView1.Item(3, e.RowIndex).Value < 0 Then
                    strG = DataGridView1.Item(3, e.RowIndex).Value
                    strG = strG.Remove(0, 1)
                    WormGear.Col4Input = -1 * CDbl(strG)
                Else
                    WormGear.Col4Input = CDbl(DataGridView1.Item(3, e.RowIndex).Value)
                End If
                If DataGridView1.Item(4, e.RowIndex).Value < 0 Then
                    strG = DataGridView1.Item(4, e.RowIndex).Value
                    strG = strG.Remove(0, 1)
                    WormGear.Col5Input = -1 * CDbl(strG)
                Else
                    WormGear.Col5Input = CDbl(DataGridView1.Item(4, e.RowIndex).Value)
                End If
            End If
            ' A click on any data row disables creation, whichever mode is active.
            btnCreate.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' In user mode (chkUser checked), validates the edited cell, stores accepted values in the
    ''' matching WormGear input, and always rewrites the cell from the stored value rather than from
    ''' the typed text.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        Dim strG As String

        On Error Resume Next
        If chkUser.Checked Then
            If e.RowIndex <> -1 Then
                'parse the input fields only, and leave the results as displayed
                Select Case e.ColumnIndex
                    Case 0
                        ' Columns 0 and 1 accept only values that Val reads as above zero. Typing
                        ' "0" or "abc" keeps the prior input, and the next line puts that value
                        ' back into the cell.
                        If Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) > 0 Then _
                            WormGear.Col1Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col1Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col1Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                    Case 1
                        If Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) > 0 Then _
                            WormGear.Col2Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col2Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col2Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                        ' Under the diametral quotient method, column 3 is the rounded product of
                        ' columns 1 and 2. For example, 10.4 × 2 = 20.8 gives 21. Under the other
                        ' method, editing column 1 only redisplays column 3.
                        If chkUser.Checked Then
                            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient Then
                                WormGear.Col4Input = CInt(WormGear.Col2Input * WormGear.Col3Input)
                            End If
                            strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col4Input, ""))))
                            DataGridView1.Item(3, e.RowIndex).Value = strG
                        End If
                    Case 2
                        ' Columns 2 and 3 pass the check when CInt of the text is at least 1. CInt
                        ' rounds first, so "0.6" becomes 1 and is accepted, while "0.4" becomes 0
                        ' and is rejected.
                        If CInt(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) >= 1 Then _
                            WormGear.Col3Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col3Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CInt(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col3Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                        If chkUser.Checked Then
                            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient Then
                                WormGear.Col4Input = CInt(WormGear.Col2Input * WormGear.Col3Input)
                            Else
                                ' With the transmission ratio method, column 3 comes from
                                ' TransmissionRatioInput instead. For example, a ratio of 20 with
                                ' column 2 at 2 gives 40.
                                WormGear.Col4Input = CInt(WormGear.TransmissionRatioInput * WormGear.Col3Input)
                            End If
                            strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col4Input, ""))))
                            DataGridView1.Item(3, e.RowIndex).Value = strG
                        End If
                    Case 3
                        ' A value typed directly into column 3 is kept only until column 1 or 2 is
                        ' next edited, because those edits recompute it.
                        If CInt(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) >= 1 Then _
                            WormGear.Col4Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col4Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CInt(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col4Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                    Case 4
                        ' Column 4 must lie between -1 and 1, inclusive at both ends. Values
                        ' outside that range keep the stored input.
                        If Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) >= -1 And Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) <= 1 Then _
                            WormGear.Col5Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col5Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col5Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                End Select
            End If
        End If
        ' Runs in both modes, and also for header-row events.
        btnCreate.Enabled = False
    End Sub

    Private Sub DataGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        ' Records the current row so that KeyDown can work out which row a navigation key moves
        ' to.
        DataGridRowIndex = e.RowIndex
    End Sub

    ''' <summary>
    ''' Repeats the CellEndEdit validation when focus leaves a cell in user mode. With no On Error
    ''' statement here, a conversion that throws leaves this handler before btnCreate is disabled.
    ''' </summary>
    Private Sub DataGridView1_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellLeave
        Dim strG As String

        If chkUser.Checked Then
            If e.RowIndex <> -1 Then
                'parse the input fields only, and leave the results as displayed
                Select Case e.ColumnIndex
                    Case 0
                        If Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) > 0 Then _
                            WormGear.Col1Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col1Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col1Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                    Case 1
                        If Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) > 0 Then WormGear.Col2Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col2Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col2Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                        If chkUser.Checked Then
                            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient Then
                                WormGear.Col4Input = CInt(WormGear.Col2Input * WormGear.Col3Input)
                            End If
                            strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col4Input, ""))))
                            DataGridView1.Item(3, e.RowIndex).Value = strG
                        End If
                    Case 2
                        If CInt(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) >= 1 Then _
                            WormGear.Col3Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col3Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col3Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                        If chkUser.Checked Then
                            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient Then
                                WormGear.Col4Input = CInt(WormGear.Col2Input * WormGear.Col3Input)
                            Else
                                WormGear.Col4Input = CInt(WormGear.TransmissionRatioInput * WormGear.Col3Input)
                            End If
                            strG = CStr(CInt(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col4Input, ""))))
                            DataGridView1.Item(3, e.RowIndex).Value = strG
                        End If
                    Case 3
                        If CInt(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) >= 1 Then _
                            WormGear.Col4Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col4Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CInt(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col4Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                    Case 4
                        If Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) >= -1 And Val(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) <= 1 Then _
                        WormGear.Col5Input = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(WormGear.Col5Input, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value, ""), "")
                        strG = CStr(CDbl(regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(WormGear.Col5Input, ""))))
                        DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = strG
                End Select
            End If
        End If
        btnCreate.Enabled = False
    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        Dim strG As String
        ' Defaults to the current row, so a move that would leave the grid reloads the row it
        ' started on.
        Dim rr As Integer = DataGridRowIndex
        On Error Resume Next
        If chkUser.Checked = False Then
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Enter and Down both target the next row. A move from the last row keeps rr
                    ' unchanged.
                    If DataGridRowIndex + 1 < DataGridView1.RowCount Then
                        rr = DataGridRowIndex + 1
                    End If
                Case Keys.Up
                    ' Up from row 0 keeps rr at 0.
                    If DataGridRowIndex - 1 > -1 Then
                        rr = DataGridRowIndex - 1
                    End If
                Case Keys.Down
                    If DataGridRowIndex + 1 < DataGridView1.RowCount Then
                        rr = DataGridRowIndex + 1
                    End If
                Case Else
                    Exit Sub
            End Select
            ' rr stays on the current row when the move would leave the grid, so that row is loaded
            ' in that case. Keys other than Enter, Up and Down exit before any input changes.
            If DataGridView1.Item(0, rr).Value < 0 Then
                ' Same sign handling as CellClick: the first character is stripped and the rest
                ' negated.
                strG = DataGridView1.Item(0, rr).Value
                strG = strG.Remove(0, 1)
                WormGear.Col1Input = -1 * CDbl(strG)
            Else
                WormGear.Col1Input = CDbl(DataGridView1.Item(0, rr).Value)
            End If
            If DataGridView1.Item(1, rr).Value < 0 Then
                strG = DataGridView1.Item(1, rr).Value
                strG = strG.Remove(0, 1)
                WormGear.Col2Input = -1 * CDbl(strG)
            Else
                WormGear.Col2Input = CDbl(DataGridView1.Item(1, rr).Value)
            End If
            If DataGridView1.Item(2, rr).Value < 0 Then
                strG = DataGridView1.Item(2, rr).Value
                strG = strG.Remove(0, 1)
                WormGear.Col3Input = -1 * CDbl(strG)
            Else
                WormGear.Col3Input = CDbl(DataGridView1.Item(2, rr).Value)
            End If
            If DataGridView1.Item(3, rr).Value < 0 Then
                strG = DataGridView1.Item(3, rr).Value
                strG = strG.Remove(0, 1)
                WormGear.Col4Input = -1 * CDbl(strG)
            Else
                WormGear.Col4Input = CDbl(DataGridView1.Item(3, rr).Value)
            End If
            If DataGridView1.Item(4, rr).Value < 0 Then
                strG = DataGridView1.Item(4, rr).Value
                strG = strG.Remove(0, 1)
                WormGear.Col5Input = -1 * CDbl(strG)
            Else
                WormGear.Col5Input = CDbl(DataGridView1.Item(4, rr).Value)
            End If
            ' Unlike the cell handlers, creation is disabled only in selection mode and only for
            ' the three navigation keys.
            btnCreate.Enabled = False
        End If
    End Sub

    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        ' Save As goes straight to report creation. Building and writing both happen in
        ' StartReportWriting.
        StartReportWriting()
    End Sub

    ''' <summary>
    ''' Switching between selection mode and user mode rebuilds the lists through BuildSEList2 and
    ''' BuildSEList3.
    ''' </summary>
    Private Sub chkUser_Click(sender As Object, e As EventArgs) Handles chkUser.Click
        BuildSEList2()
        BuildSEList3(False)
    End Sub

    ''' <summary>
    ''' Builds the report parts and hands them to SEERReportClass. Any exception, including one
    ''' rethrown from InitializeReportClass, ends as a message box rather than leaving this method.
    ''' </summary>
    Private Sub StartReportWriting()
        Dim lRpt As New SEERReportClass("DTSEERV19")
        ' These one-element arrays are only placeholders. InitializeReportClass replaces them
        ' through ByRef before CreateReport reads them.
        Dim lSubSection(0) As SEERReportClass.SubSectionStructure
        Dim lRows(0) As SEERReportClass.RowStructure
        Dim lReportHeader As New SEERReportClass.ReportHeaderStructure

        Try
            ' The parts must be complete before CreateReport runs, so the order of these two calls
            ' matters.
            InitializeReportClass(lReportHeader, lSubSection, lRows)
            lRpt.CreateReport(lReportHeader, lSubSection, lRows)
            ' The failure reasons are reset only after a report is created. If any step throws,
            ' they are kept, no report is written and the error message is shown.
            ReDim FailReasonStringsForReport(0)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

    ''' <summary>
    ''' Fills local working arrays section by section, then copies them into the caller's ByRef
    ''' arguments only after every section builder has returned without error.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure)

        ' Starts at -1 before any section is added. Each builder receives this counter and the
        ' value one above it.
        Dim nHeaderCount As Integer = -1

        Dim lSub(0) As SEERReportClass.SubSectionStructure
        Dim lRow(0) As SEERReportClass.RowStructure
        Dim lHead As New SEERReportClass.ReportHeaderStructure

        Try
            InitializeReportFor_Header(lHead)
            ' The section builders run in a fixed order, inputs through failure reasons, and all
            ' share the same working arrays and counter.
            InitializeReportFor_Inputs(lSub, lRow, nHeaderCount + 1, nHeaderCount)
            InitializeReportFor_MaterialDT(lSub, lRow, nHeaderCount + 1, nHeaderCount)
            InitializeReportFor_MaterialSE(lSub, lRow, nHeaderCount + 1, nHeaderCount)
            InitializeReportFor_Guide(lSub, lRow, nHeaderCount + 1, nHeaderCount)
            InitializeReportFor_Results(lSub, lRow, nHeaderCount + 1, nHeaderCount)
            InitializeReportFor_FailureReasons(lSub, lRow, nHeaderCount + 1, nHeaderCount)

            ' Each result array is one element shorter than its working array, and the copy leaves
            ' out the last slot. For example, a working array with upper bound 5 (six slots)
            ' yields indices 0 to 4, with five elements copied. An upper bound of 0 yields an
            ' empty array.
            ReDim lSubSection(UBound(lSub) - 1)
            ReDim lRows(UBound(lRow) - 1)
            Array.Copy(lSub, lSubSection, UBound(lSub))
            Array.Copy(lRow, lRows, UBound(lRow))
            ' The header is assigned last, so it reaches the caller only together with the trimmed
            ' arrays.
            lReportHeader = lHead
        Catch ex As Exception
            ' Rethrows to StartReportWriting, which shows the message and leaves
            ' FailReasonStringsForReport as it was.
            Throw
        End Try

    End Sub


End Class
End Namespace
