' Runs the V-belt design form's lifecycle and button, list and help events, attached to a running
' Solid Edge session. Load creates the belt model and database helpers, then fills it from
' document properties in edit mode or from the last saved command otherwise. It opens the
' database, fills the lookup arrays and sets the assembly-relation mode from the active document
' type. Only then does it build the list controls, run the first calculation and size the lists.
' The option dialog and any list edit disable Create and rebuild or recollect values, while Create
' builds the part and, when relations are on, the assembly relations before closing the form.
' Close releases the connection and the shared objects.
Imports AxSELISTCTRLXLib
Imports SELISTCTRLXLib
Imports SolidEdge.Framework.Interop
Imports SEERCommon


Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form

#Region " Define General Variables "
#End Region

#Region " Controls "
#End Region

#Region " Main "

    '-------------------------------------------------------------------------------------------------------
    Private Sub frmVBelt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only Load's own attach to Solid Edge uses these references; the Finally block releases
        ' both whatever path Load leaves by.
        Dim _seApp As Application
        Dim _seAssemblyDoc As SolidEdgeDocument

        Try
            ' Load runs in phases: 0 while loading, 1 once the lists may be built. The checks
            ' below compare against this value.
            loadStatus = 0

            ' These are set again after the lists are built, so Enter calculates and Escape
            ' cancels once loading ends.
            CancelButton = btnCancel
            AcceptButton = btnCalculate

            VBelt = New SEERVBelt
            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERDataBaseClass("DTSEERV19")
            ' Prompts are mapped before anything can fail, so the error boxes below have text to
            ' show.
            Call MapStrings()

            ' In edit mode, values come from the existing part's properties and the current pulley
            ' number is stored as the one being edited. Strings are mapped a second time after
            ' those properties are loaded, and the Create button is relabelled for updating.
            If EditFlag = True Then
                Call Get_SEProperties()
                EditPulleyNumber = CurrentPulleyNumber
                Call MapStrings()
                btnCreate.Text = CaptionUpdate
            Else
                Dim BlnStatus As Boolean
                Dim LastCommand As Integer
                BlnStatus = True
                LastCommand = 10
                ' For a new design, the last command stored under id 10 is read into tempData. It
                ' is split into the model only when the call leaves the status flag True.
                Call New SEERIOProperties().Get_LastCommand(tempData, LastCommand, BlnStatus)
                If BlnStatus = True Then
                    Call Seperate_Data(tempData)
                End If
            End If

            'open Database
            Dbconnection = dbObj.OpenConnection(StdChoosen)
            ' With no connection nothing can be looked up, so the form is disposed and Load stops
            ' before any list is filled.
            If IsNothing(Dbconnection) = True Then
                MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
                Me.Dispose(True)
                Exit Sub
            End If

            If loadStatus = 2 Then
                Me.Dispose(True)
                Exit Sub
            End If

            Call FillArraySections() 'Fill the Arrays for Combo Boxes and other data
            Call FillArrayArrayNumOfBelts()
            Call FillArrayNumOfPullys()
            ' These two arrays depend on the model's current groove profile and section. They run
            ' after the edit or last-command data above has been loaded into the model.
            Call FillArrayBeltPitchLength(VBelt.GrooveProfile, VBelt.Section)
            Call FillArrayPitchdiameter(VBelt.GrooveProfile, VBelt.Section)
            Call FillArrayTransmissionRatio()

            ' GetObject with an empty path attaches to a Solid Edge instance that is already
            ' running. If none is running, the exception goes to the generic message in the Catch
            ' block.
            _seApp = GetObject(, "SolidEdge.Application")
            _seAssemblyDoc = _seApp.ActiveDocument

            ' The assembly-relation mode is decided only during the first load phase. Saved start
            ' document type and count are kept in shared fields for later code.
            If loadStatus = 0 Then
                MyStartDocType = _seApp.ActiveDocumentType
                MyStartDocCount = _seApp.Documents.Count
                If _seApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument _
                    Or _seApp.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then
                    ' An assembly with an empty Path has not been saved yet. The form refuses to
                    ' start in that case and releases its references before leaving.
                    If _seAssemblyDoc.Path = "" Then
                        MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical, Me.Text)
                        Me.Dispose()
                        _seAssemblyDoc = Nothing
                        _seApp = Nothing
                        Exit Sub
                    Else
                        ' New designs in a saved assembly default to relations on. In edit mode,
                        ' the relation value that was already loaded is kept.
                        If EditFlag = False Then
                            VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Yes
                        End If
                    End If
                Else
                    ' Any document that is not an assembly locks the relation setting. The option
                    ' dialog then shows it unchecked and disabled.
                    VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Locked
                End If
            End If

            loadStatus = 1 'Formload complete

            'Initialize the SEListctrlX Controls
            Call LetAddRowValues()
            ' The list controls are built only after loadStatus reaches 1, and the first
            ' calculation runs on the values just loaded.
            Call buildSELCalculationParameters()
            Call BuildPulleyDimensions1()
            Call BuildPulleyDimensions2()

            'Perfom Calculations
            Call Calculate_Results()

            'Reset the Accept and cancel button as Calculate and cancel
            AcceptButton = btnCalculate
            CancelButton = btnCancel
            TabControl1.SelectTab(0)
            btnCalculate.Select()

            'Set the SEListCtrlX width's
            SELCalculationParameters.Width = groupCalculationParameters.Width - ((SEDPIHelperScalePixelsX(2) * SELCalculationParameters.Left))
            ' The height is a fixed share of the group. For example, with an unchanged scale, a
            ' group 221 high gives 221 * (195*100/221) / 100 = 195. The other lists below use
            ' their own pairs of numbers in the same way.
            SELCalculationParameters.Height = groupCalculationParameters.Height * ((SEDPIHelperScalePixelsX(195) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(221)) / SEDPIHelperScalePixelsX(100)

            SELPulleyDimensions1.Width = groupPulleyDimensions1.Width - ((SEDPIHelperScalePixelsX(2) * SELPulleyDimensions1.Left))
            SELPulleyDimensions1.Height = groupPulleyDimensions1.Height * ((SEDPIHelperScalePixelsX(85) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(110)) / SEDPIHelperScalePixelsX(100)

            SELPulleyDimensions2.Width = groupPulleyDimensions2.Width - ((SEDPIHelperScalePixelsX(2) * SELPulleyDimensions2.Left))
            SELPulleyDimensions2.Height = groupPulleyDimensions2.Height * ((SEDPIHelperScalePixelsX(85) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(110)) / SEDPIHelperScalePixelsX(100)

            SELPulleyParameters1.Width = groupPullyParameters1.Width - ((SEDPIHelperScalePixelsX(2) * SELPulleyParameters1.Left))
            SELPulleyParameters1.Height = groupPullyParameters1.Height * ((SEDPIHelperScalePixelsX(105) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(127)) / SEDPIHelperScalePixelsX(100)

            SELPulleyParameters2.Width = groupPullyParameters2.Width - ((SEDPIHelperScalePixelsX(2) * SELPulleyParameters2.Left))
            SELPulleyParameters2.Height = groupPullyParameters2.Height * ((SEDPIHelperScalePixelsX(86) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(109)) / SEDPIHelperScalePixelsX(100)

            SELGeneralResults.Width = groupGeneralResults.Width - ((SEDPIHelperScalePixelsX(2) * SELGeneralResults.Left))
            SELGeneralResults.Height = groupGeneralResults.Height * ((SEDPIHelperScalePixelsX(128) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(163)) / SEDPIHelperScalePixelsX(100)

            SELStrengthValidation.Width = GroupStrengthValidation.Width - ((SEDPIHelperScalePixelsX(2) * SELStrengthValidation.Left))
            SELStrengthValidation.Height = GroupStrengthValidation.Height * ((SEDPIHelperScalePixelsX(173) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(238)) / SEDPIHelperScalePixelsX(100)

            SELForces.Width = groupForces.Width - ((SEDPIHelperScalePixelsX(2) * SELForces.Left))
            SELForces.Height = groupForces.Height * ((SEDPIHelperScalePixelsX(128) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(162)) / SEDPIHelperScalePixelsX(100)

            SELDimensions.Width = groupDimensions.Width - ((SEDPIHelperScalePixelsX(2) * SELDimensions.Left))
            SELDimensions.Height = groupDimensions.Height * ((SEDPIHelperScalePixelsX(233) * SEDPIHelperScalePixelsX(100)) / SEDPIHelperScalePixelsX(264)) / SEDPIHelperScalePixelsX(100)

            SELCalculationParameters.Top = SEDPIHelperScalePixelsX(15)
            SELPulleyDimensions1.Top = SEDPIHelperScalePixelsX(15)
            SELPulleyDimensions2.Top = SEDPIHelperScalePixelsX(15)
            SELPulleyParameters1.Top = SEDPIHelperScalePixelsX(15)
            SELPulleyParameters2.Top = SEDPIHelperScalePixelsX(15)
            SELGeneralResults.Top = SEDPIHelperScalePixelsX(15)
            ' The strength list is placed below the strength-check text box with a small gap, not
            ' at the fixed top used by the other lists.
            SELStrengthValidation.Top = SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height
            SELForces.Top = SEDPIHelperScalePixelsX(15)
            SELDimensions.Top = SEDPIHelperScalePixelsX(15)

            Call SetFlatStyleForAllButtons(Me)
            Call SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception
            ' Any failure during load, including the attach to Solid Edge, ends here with the
            ' generic message. The form itself is left open.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            _seAssemblyDoc = Nothing
            _seApp = Nothing
        End Try

    End Sub

    Private Sub frmVBelt_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try
            ' Help opens the page that matches the selected tab (design, results, dimensions).
            ' Other tab indexes open nothing. btnHelp_Click uses the same mapping.
            Select Case TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "Pulleys_DesignTab.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "Pulleys_CalcResults.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "Pulleys_CalcDim.htm")
            End Select
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub frmVBelt_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The connection is closed and disposed only when it exists and is open. The helper's own
        ' close is then attempted, and any error from it is ignored so cleanup goes on.
        If IsNothing(Dbconnection) = False Then
            If Dbconnection.State = ConnectionState.Open Then
                Dbconnection.Close()
                Dbconnection.Dispose()
            End If
        End If
        Try
            dbObj.CloseConnection1()
            Dbconnection = Nothing
        Catch ex As Exception
        End Try
        ' The shared objects are dropped so a later load starts by creating new ones.
        Dbconnection = Nothing
        dbObj = Nothing
        regObj = Nothing
        regionalObj = Nothing
        VBelt = Nothing
        Me.Dispose(True)
    End Sub

    Private Sub btnOpion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpion.Click
        Dim frmVBeltGuideNew As frmVBeltGuide

        Me.Cursor = Cursors.WaitCursor

        Try
            frmVBeltGuideNew = New frmVBeltGuide
            ' The dialog's option buttons are preset from the model's current guide settings, one
            ' per setting group. A value matching no branch leaves that group at its default.
            If VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnCenterDistance Then
                frmVBeltGuideNew.optionDesignCriteria1.Select()
            ElseIf VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnBeltPitchLength Then
                frmVBeltGuideNew.optionDesignCriteria2.Select()
            End If
            If VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculatePower Then
                frmVBeltGuideNew.optionLoadCalculation1.Select()
            ElseIf VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateTorque Then
                frmVBeltGuideNew.optionLoadCalculation2.Select()
            ElseIf VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateSpeed Then
                frmVBeltGuideNew.optionLoadCalculation3.Select()
            End If
            If VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnPulleyDiameters Then
                frmVBeltGuideNew.optionDesignMethod1.Select()
            ElseIf VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnTransmissionRatio Then
                frmVBeltGuideNew.optionDesignMethod2.Select()
            End If

            If VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Yes Then
                frmVBeltGuideNew.chkAssemblyRelation.Checked = True
            ElseIf VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.No Then
                frmVBeltGuideNew.chkAssemblyRelation.Checked = False
            End If
            ' Editing an existing part never allows the relation choice to change. A Locked
            ' relation in a new design shows as unchecked and disabled.
            If EditFlag = True Then
                frmVBeltGuideNew.chkAssemblyRelation.Enabled = False
            ElseIf VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Locked Then
                frmVBeltGuideNew.chkAssemblyRelation.Checked = False
                frmVBeltGuideNew.chkAssemblyRelation.Enabled = False
            End If

            frmVBeltGuideNew.ShowDialog()
            Me.Cursor = Cursors.Default

            ' The settings are read back only on OK; Cancel leaves the model unchanged.
            If frmVBeltGuideNew.DialogResult = System.Windows.Forms.DialogResult.OK Then
                If frmVBeltGuideNew.optionDesignMethod1.Checked = True Then
                    VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnPulleyDiameters
                ElseIf frmVBeltGuideNew.optionDesignMethod2.Checked = True Then
                    VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnTransmissionRatio
                End If

                If frmVBeltGuideNew.optionLoadCalculation1.Checked = True Then
                    VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculatePower
                ElseIf frmVBeltGuideNew.optionLoadCalculation2.Checked = True Then
                    VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateTorque
                ElseIf frmVBeltGuideNew.optionLoadCalculation3.Checked = True Then
                    VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateSpeed
                End If
                If frmVBeltGuideNew.optionDesignCriteria1.Checked = True Then
                    VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnCenterDistance
                ElseIf frmVBeltGuideNew.optionDesignCriteria2.Checked = True Then
                    VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnBeltPitchLength
                End If

                ' The checkbox maps to Yes or No. Then a disabled box in a new design restores
                ' Locked, because the No written just above would otherwise replace it.
                If frmVBeltGuideNew.chkAssemblyRelation.Checked = True Then
                    VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Yes
                ElseIf frmVBeltGuideNew.chkAssemblyRelation.Checked = False Then
                    VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.No
                End If
                If frmVBeltGuideNew.chkAssemblyRelation.Enabled = False And EditFlag = False Then
                    VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Locked
                End If
                Me.Refresh()
                ' Create is disabled because the shown results no longer match the new settings.
                ' All lists are rebuilt for the changed method, load and criteria.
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
            frmVBeltGuideNew.Dispose()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        Try
            Call Calculate_Results()
            ' After calculating, the form moves to the results tab.
            TabControl1.SelectedTab = TabPage2
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim _seApp As Application = Nothing

        ' The form is hidden while the part is built, and the Finally block closes it whether the
        ' build succeeded or not.
        Me.Hide()

        Try
            _seApp = GetObject(, "SolidEdge.Application")

            Call CreatePart()
            ' Assembly relations are created only when the mode is Yes; No and Locked skip them.
            If VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Yes Then
                Call CreateAssemblyRelations()
            End If

        Catch ex As Exception
            ' The error box appears only when Solid Edge could not be reached or still shows its
            ' alerts. With alerts turned off, failures stay silent.
            If _seApp Is Nothing OrElse _seApp.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            ' Lets pending window messages run before the close (which disposes the form).
            System.Windows.Forms.Application.DoEvents()
            Me.Close()
            _seApp = Nothing
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Call StartReportWriting()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Select Case TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "Pulleys_DesignTab.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "Pulleys_CalcResults.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "Pulleys_CalcDim.htm")
            End Select
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub btnDisplayFailuerForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayFailuerForm.Click
        Try
            ' After the failure reasons are shown, the form returns to the design tab so the
            ' inputs can be changed.
            Call OpenDisplayFailReasonsForm(True)
            TabControl1.SelectedTab = TabPage1
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub SELPulleyDimensions1_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELPulleyDimensions1.DataChanged
        Try
            SELPulleyDimensions1.Refresh()
            ' Any edit to a pulley cell disables Create so a part is not built from values that
            ' have not been recalculated. The changed cell's item and column handles go to the
            ' collector.
            btnCreate.Enabled = False
            Call CollectSELPulleyDimension1(e.hItem, e.hColumn)
            SELPulleyDimensions1.Refresh()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub SELPulleyDimensions2_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELPulleyDimensions2.DataChanged
        Try
            btnCreate.Enabled = False
            SELPulleyDimensions2.Refresh()
            Call CollectSELPulleyDimension2(e.hItem, e.hColumn)
            SELPulleyDimensions2.Refresh()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub SELCalculationParameters_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELCalculationParameters.DataChanged
        Try
            btnCreate.Enabled = False
            ' As with the pulley lists, an edited parameter disables Create before the cell's
            ' value is collected.
            Call CollectSELCalculationParameter(e.hItem, e.hColumn)
            SELCalculationParameters.Refresh()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub SELCalculationParameters_OnItemClicked(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SELCalculationParameters.OnItemClicked

        ' Errors are skipped one by one, so the cursor is always reset at the end even if a call
        ' fails.
        On Error Resume Next

        Dim vStyle As Object = 0
        Dim vReserved As Object = 0
        Dim vItemData As Object = 0

        Me.Cursor = Cursors.WaitCursor

        Dim vDataType As Object = Nothing
        Dim dwState As Object = Nothing
        Dim szImageRes As Object = Nothing
        Dim szPri As Object = Nothing
        Dim szCap As Object = Nothing
        Dim szLook As Object = Nothing
        Dim szList As Object = Nothing
        Dim vList As Object = Nothing

        ' Only the cell's data type is used from this call. The other output variables just
        ' receive the item's remaining fields.
        Me.SELCalculationParameters.GetItem(e.hItem, e.hColumn, SELVColFmtMask.SELVColFmtCellItemType, vItemData, dwState, _
            vStyle, szImageRes, vDataType, szPri, szCap, szLook, szList, vList, vReserved)

        ' The data type comes back as an Object and is turned into an integer through its string
        ' form. Cells with type 11 open a dialog; clicks on any other cell do nothing.
        Select Case Convert.ToInt32(Convert.ToString(vDataType))

            Case 11
                Dim seerObj As New SEERDisplayForms("DTSEERV19")
                ' The service-factor dialog opens with the model's current factor as its starting
                ' value. Its return value replaces the model's factor.
                VBelt.ServiceFactor = seerObj.DisplayServiceFactor(Font_Name, Font_Size, ServiceFactFormCaption, ServiceFactLabel, _
                                                ServiceFactDrivingMachine, ServiceFactDrivenMachine, _
                                                ServiceFactorOption1, ServiceFactorOption2, ServiceFactorOption3, ServiceFactorOption4, _
                                                ButtonOK, ButtonHelp, "SEER_Help.chm", "Pulleys_DesignTab.htm", VBelt.ServiceFactor)
                seerObj = Nothing
                ' The new factor is written to column 1 of the clicked row with the same data type
                ' 11, so later clicks on that cell open the dialog again.
                SELCalculationParameters.SetItem(e.hItem, 1, 5, 0, 0, _
                    VBelt.ServiceFactor, 0, 0, "", _
                    Convert.ToUInt32(0), Convert.ToUInt32(0), 0, _
                    0, 11)
                SELCalculationParameters.Refresh()

                ' Changing the service factor disables Create until the results are recalculated.
                btnCreate.Enabled = False

            Case Else
                Exit Select

        End Select
        Me.Cursor = Cursors.Default

        vStyle = Nothing
        vReserved = Nothing
        vItemData = Nothing
        vDataType = Nothing

    End Sub

#End Region

End Class
End Namespace
