' Handles the synchronous belt form's events: context help, closing, edits and clicks in the list
' controls, and the command buttons. Any edit to the calculation or pulley dimension lists
' disables the Create button, and nothing in this code turns it back on. Calculate runs the
' calculation and shows the results tab. Create attaches to a running Solid Edge instance, builds
' the part, and adds assembly relations when the guide asks for them. The options button copies
' the shared SyncBelt.Guide settings into a dialog, writes the accepted choices back and rebuilds
' every list. Closing the form releases the database connection and the helper objects.
Imports SEERCommon
Imports SEERModel

Namespace SyncBelt
    Partial Friend Class frmSyncBelt
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Answers F1 with the help topic for the selected tab, using the same mapping as
        ''' btnHelp_Click: 0 is design, 1 is calculation results, 2 is calculated dimensions. Any
        ''' other tab index shows no help.
        ''' </summary>
        Private Sub frmSyncBelt_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
            Try
                Select Case TabControl1.SelectedIndex
                    Case 0
                        ShowHTMLHelp("SEER_Help.chm", "SyncPulleys_DesignTab.htm")
                    Case 1
                        ShowHTMLHelp("SEER_Help.chm", "SyncPulleys_CalcResults.htm")
                    Case 2
                        ShowHTMLHelp("SEER_Help.chm", "SyncPulleys_CalcDim.htm")
                End Select
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        ''' <summary>
        ''' Tears down in order: it closes the connection, asks dbObj to close its own connection,
        ''' drops the shared objects, then disposes the form.
        ''' </summary>
        Private Sub frmSyncBelt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

            ' The connection is closed and disposed only when it exists and is open. A closed or
            ' missing connection is left alone.
            If Not IsNothing(Dbconnection) = True AndAlso Dbconnection.State = ConnectionState.Open Then
                Dbconnection.Close()
                Dbconnection.Dispose()
            End If

            ' Errors from CloseConnection1 are swallowed so the remaining references are still
            ' cleared and the form is still disposed.
            Try
                dbObj.CloseConnection1()
                Dbconnection = Nothing
            Catch ex As Exception
            End Try
            dbObj = Nothing
            regObj = Nothing
            regionalObj = Nothing
            Me.SyncBelt = Nothing
            Dispose(True)
        End Sub

        ''' <summary>
        ''' An edited calculation parameter is passed to CollectSELCalculationParameter by its row
        ''' and column handles. Create is disabled first, so the change also disables it.
        ''' </summary>
        Private Sub SELCalculationParameters_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELCalculationParameters.DataChanged
            Try
                btnCreate.Enabled = False
                CollectSELCalculationParameter(e.hItem, e.hColumn)
                SELCalculationParameters.Refresh()
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        ''' <summary>
        ''' Reacts only to rows whose item data is 9, which open the service factor dialog. Clicks
        ''' on other rows reset the cursor and do nothing else.
        ''' </summary>
        Private Sub SELCalculationParameters_OnItemClicked(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SELCalculationParameters.OnItemClicked
            ' With errors skipped, a failing call moves on to the next statement, so the cursor is
            ' still reset at the end.
            On Error Resume Next
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim kgm2, DesignNum, lnghItemData, iImageType As Object
            ' GetItem fills the Object variables passed to it. Only lnghItemData is used
            ' afterwards.
            Call SELCalculationParameters.GetItem(e.hItem, e.hColumn, SELVColFmtMask.SELVColFmtCellItemType, iImageType, Nothing, DesignNum, Nothing, lnghItemData, Nothing, Nothing, Nothing, Nothing, Nothing, kgm2)
            ' The item data goes through a string before it becomes an integer. If it is not
            ' numeric, the conversion fails, the error is skipped and iItemData stays 0, which
            ' matches no case.
            Dim iItemData As Integer = Convert.ToInt32(Convert.ToString(lnghItemData))
            Select Case iItemData
                Case 9
                    Dim servicefacobj As SEERDisplayForms = New SEERDisplayForms("DTSEERV19")
                    ' The current factor goes to the dialog as a string, and the dialog's return
                    ' value replaces SyncBelt.ServiceFactor.
                    SyncBelt.ServiceFactor = servicefacobj.DisplayServiceFactor(Font_Name, Font_Size, ServiceFactFormCaption, ServiceFactLabel, ServiceFactDrivingMachine, ServiceFactDrivenMachine, ServiceFactorOption1, ServiceFactorOption2, ServiceFactorOption3, ServiceFactorOption4, ButtonOK, ButtonHelp, "SEER_Help.chm", "SyncPulleys_DesignTab.htm", CStr(SyncBelt.ServiceFactor))
                    servicefacobj = Nothing
                    ' Puts the new factor in column 1 of the clicked row so the list matches the
                    ' model.
                    Me.SELCalculationParameters.SetItem(e.hItem, 1, 5, 0, 0, SyncBelt.ServiceFactor, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 9)
                    SELCalculationParameters.Refresh()
                    btnCreate.Enabled = False
            End Select

            Me.Cursor = System.Windows.Forms.Cursors.Default
            DesignNum = Nothing
            lnghItemData = Nothing
            iImageType = Nothing
            kgm2 = Nothing
        End Sub

        ''' <summary>
        ''' The list is refreshed both before and after the edit is collected, so it is redrawn
        ''' around the change.
        ''' </summary>
        Private Sub SELPulleyDimensions1_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELPulleyDimensions1.DataChanged
            Try
                SELPulleyDimensions1.Refresh()
                btnCreate.Enabled = False
                CollectSELPulleyDimension1(e.hItem, e.hColumn)
                SELPulleyDimensions1.Refresh()
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        ''' <summary>
        ''' Works like the first pulley list, but disables Create before the first refresh.
        ''' </summary>
        Private Sub SELPulleyDimensions2_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELPulleyDimensions2.DataChanged
            Try
                btnCreate.Enabled = False
                SELPulleyDimensions2.Refresh()
                CollectSELPulleyDimension2(e.hItem, e.hColumn)
                SELPulleyDimensions2.Refresh()
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        ''' <summary>
        ''' The results tab opens only when Calculate_Results returns without an exception. On
        ''' failure the user stays on the current tab.
        ''' </summary>
        Private Sub btnCalculate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
            Try
                Call Calculate_Results()
                TabControl1.SelectedTab = TabPage2
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        ''' <summary>
        ''' Once hidden, the form never comes back: the Finally block closes it whether the part was
        ''' created or not.
        ''' </summary>
        Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreate.Click

            Me.Hide()
            Dim app As SolidEdge.Framework.Interop.Application
            Try
                ' Attaches to a Solid Edge instance that is already running. If none is running,
                ' the call throws, app stays Nothing and the error message is shown.
                app = GetObject(, "SolidEdge.Application")
                Call CreatePart()
                ' Relations are added only for Yes. No and Locked both skip them.
                If Me.SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Yes Then
                    Call CreateAssemblyRelations()

                End If

            Catch ex As Exception
                ' The error message is shown when Solid Edge could not be attached or its alerts
                ' are enabled.
                If app Is Nothing OrElse app.DisplayAlerts Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
                End If
            Finally
                ' Lets pending window messages run before the close (which disposes the form).
                Application.DoEvents()
                Close()
                app = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Closing goes through frmSyncBelt_FormClosed, which releases the connection and disposes
        ''' the form.
        ''' </summary>
        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            Try
                Me.Close()
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub


        ''' <summary>
        ''' Unlike the other buttons, this call has no handler of its own, so an exception from
        ''' StartReportWriting passes straight to the caller.
        ''' </summary>
        Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click

            StartReportWriting()
        End Sub


        ''' <summary>
        ''' Uses the same tab-to-topic mapping as frmSyncBelt_HelpRequested, so the two must be
        ''' changed together.
        ''' </summary>
        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
            Try
                Select Case TabControl1.SelectedIndex
                    Case 0
                        ShowHTMLHelp("SEER_Help.chm", "SyncPulleys_DesignTab.htm")
                    Case 1
                        ShowHTMLHelp("SEER_Help.chm", "SyncPulleys_CalcResults.htm")

                    Case 2
                        ShowHTMLHelp("SEER_Help.chm", "SyncPulleys_CalcDim.htm")
                End Select
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the failure reasons form and then switches to the first tab.
        ''' </summary>
        Private Sub btnDisplayFailuerForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisplayFailuerForm.Click
            Try
                'Open Failure Form.
                OpenDisplayFailReasonsForm(True)
                TabControl1.SelectedTab = TabPage1
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        ''' <summary>
        ''' Copies the SyncBelt.Guide options into the dialog. If the user accepts, the choices are
        ''' written back and all lists are rebuilt. If the user cancels, the guide and lists stay as
        ''' they were.
        ''' </summary>
        Private Sub btnOpion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpion.Click
            ' Display option form
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try

                ' Using disposes the dialog after its values have been read back, even if an error
                ' is raised.
                Using frm As New frmSyncBeltGuide

                If Me.SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnCenterDistance Then
                    frm.optionDesignCriteria1.Select()
                ElseIf Me.SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnBeltPitchLength Then
                    frm.optionDesignCriteria2.Select()
                End If

                If Me.SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculatePower Then
                    frm.optionLoadCalculation1.Select()
                ElseIf Me.SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateTorque Then
                    frm.optionLoadCalculation2.Select()
                ElseIf Me.SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateSpeed Then
                    frm.optionLoadCalculation3.Select()
                End If

                If Me.SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnPulleyTeeth Then
                    frm.optionDesignMethod1.Select()
                ElseIf SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnTransmissionRatio Then
                    frm.optionDesignMethod2.Select()
                End If
                If Me.SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Yes Then
                    frm.chkAssemblyRelation.Checked = True
                ElseIf SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.No Then
                    frm.chkAssemblyRelation.Checked = False
                End If
                ' While editing, the assembly checkbox cannot be changed. Otherwise it is locked
                ' only when the guide is already Locked, and then it is shown unchecked.
                If EditFlag = True Then
                    frm.chkAssemblyRelation.Enabled = False
                Else
                    If Me.SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Locked Then
                        frm.chkAssemblyRelation.Checked = False
                        frm.chkAssemblyRelation.Enabled = False
                    End If
                End If
                frm.ShowDialog()

                ' The Guide fields change only when the dialog returns OK.
                If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then

                    'Collect the user selected items from the options form.
                    If frm.optionDesignMethod1.Checked = True Then
                        Me.SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnPulleyTeeth
                    ElseIf frm.optionDesignMethod2.Checked = True Then
                        Me.SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnTransmissionRatio
                    End If

                    If frm.optionLoadCalculation1.Checked = True Then
                        Me.SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculatePower
                    ElseIf frm.optionLoadCalculation2.Checked = True Then
                        Me.SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateTorque
                    ElseIf frm.optionLoadCalculation3.Checked = True Then
                        Me.SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateSpeed
                    End If

                    If frm.optionDesignCriteria1.Checked = True Then
                        Me.SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnCenterDistance
                    ElseIf frm.optionDesignCriteria2.Checked = True Then
                        Me.SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnBeltPitchLength
                    End If
                    ' The checkbox first maps to Yes or No.
                    If frm.chkAssemblyRelation.Checked Then
                        Me.SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Yes
                    ElseIf frm.chkAssemblyRelation.Checked = False Then
                        Me.SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.No
                    End If
                    ' Restores Locked after the checkbox step. For example, a Locked guide outside
                    ' edit mode shows a disabled, unchecked box, which reads back as No and is
                    ' then set back to Locked. In edit mode the disabled box keeps the Yes or No
                    ' it was given.
                    If frm.chkAssemblyRelation.Enabled = False And EditFlag = False Then
                        Me.SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Locked
                    End If
                    ' New options can change every list, so Create is disabled and LetAddRowValues
                    ' runs before each list is rebuilt from the updated guide.
                    btnCreate.Enabled = False
                    Call LetAddRowValues()
                    Call buildSELCalculationParameters()
                    Call BuildPulleyDimensions1()
                    Call BuildPulleyDimensions2()
                    Call BuildSELPulleyParameters1()
                    Call BuildSELPulleyParameters2()
                    Call BuildSELGeneralResults()
                    Me.Refresh()

                End If
                End Using
            Catch ex As Exception
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            Finally
                ' The cursor is reset in Finally so it returns to normal after OK, Cancel or an
                ' error.
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End Sub


    End Class

End Namespace
