#Region " Imported Namespaces "

Imports System.Windows
Imports System.Math

Imports SEERModel
Imports PriteRa

#End Region
#Region " Form Code "

Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region " Data Entry - Event Handlers "

    'handles SELInputs events
    Private Sub SELInputs_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELInputs.DataChanged
        ' If collecting the value throws, the message is shown and Create keeps its current state.
        ' Otherwise Create is switched off, since earlier results no longer match the inputs.
        Try
            'call sub to collect SELInput data
            CollectSELInputs(e.hItem,  e.hColumn)
            'disable the create button on form
            btnCreate.Enabled = False
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    'handles SELGeneralParameters events
    Private Sub SELGeneralParameters_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELGeneralParameters.DataChanged
        ' Same rule as the inputs grid. Create is disabled only after the general parameter has
        ' been collected without error.
        Try
            'call sub to collect SELInput data
            CollectSELGeneralParameters(e.hItem, e.hColumn)
            btnCreate.Enabled = False
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    'handles btnOptions control Click event
    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        ' Copies the current guide settings into the options dialog, one flag per option button.
        ' The choices are written back to the guide only when the dialog returns OK.
        Dim objForm As New frmCompressionSpringGuide

        'set cursor
        MyBase.Cursor = Cursors.WaitCursor

        Try
            'If Spring is under Cyclic or static loading
            If CompressionSpring.Guide.CompressionLoading = SEERCompressionGuide.SpingLoading.StaticLoading Then 'static loading
                ' Each group sets at most one flag to True, so the dialog opens with no more than
                ' one button selected per group.
                objForm.mSpingLoading_0 = True 'static 
                objForm.mSpingLoading_1 = False
            Else 'fatigue loading
                objForm.mSpingLoading_0 = False 'static
                objForm.mSpingLoading_1 = True 'fatigue
            End If
            'If Spring is to be designed, for testing or for force analysis
            If CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.NewDesign Then  'new design 
                objForm.mSpingDesignCriteria_0 = True 'new 
                objForm.mSpingDesignCriteria_1 = False
                objForm.mSpingDesignCriteria_2 = False
            ElseIf CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.SpringTesting Then 'spring testing 
                objForm.mSpingDesignCriteria_0 = False
                objForm.mSpingDesignCriteria_1 = True 'spring testing
                objForm.mSpingDesignCriteria_2 = False
            Else 'force analysis only
                ' Any criterion other than NewDesign or SpringTesting opens as force analysis.
                objForm.mSpingDesignCriteria_0 = False
                objForm.mSpingDesignCriteria_1 = False
                objForm.mSpingDesignCriteria_2 = True 'force analysis
            End If
            'If Spring Dimensions are to be done
            If CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.FindSpringIndex Then  'find index 
                objForm.mSpringDimensions_0 = True 'find spring Index 
                objForm.mSpringDimensions_1 = False
            ElseIf CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.FindMeanDiameter Then  'find mean diameter
                objForm.mSpringDimensions_0 = False
                objForm.mSpringDimensions_1 = True 'find spring mean diameter
            Else
                ' Any other dimensions setting, such as LockedSpringDimensions, clears both flags,
                ' so the dialog opens with no dimensions button selected.
                objForm.mSpringDimensions_0 = False
                objForm.mSpringDimensions_1 = False 'none
            End If

            'If Spring Diameter or Deflection are known then apply the restriction 
            If CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.None Then  'None
                objForm.mSpringConstraint_0 = True 'none
                objForm.mSpringConstraint_1 = False
                objForm.mSpringConstraint_2 = False
            ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.SpringDiameter Then  ' spring outer diameter
                objForm.mSpringConstraint_0 = False
                objForm.mSpringConstraint_1 = True 'spring diameter
                objForm.mSpringConstraint_2 = False
            ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.Deflection Then  'spring deflection 
                objForm.mSpringConstraint_0 = False
                objForm.mSpringConstraint_1 = False
                objForm.mSpringConstraint_2 = True 'spring deflection
            Else
                ' A Locked constraint, or any value not matched above, clears all three flags.
                objForm.mSpringConstraint_0 = False
                objForm.mSpringConstraint_1 = False
                objForm.mSpringConstraint_2 = False
            End If

            'If Spring Diameters are known
            If CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.OuterDiameter Then  'outer Diameter
                objForm.mDiameterInputs_0 = True 'outer 
                objForm.mDiameterInputs_1 = False
                objForm.mDiameterInputs_2 = False
            ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.MeanDiameter Then 'mean spring diameter
                objForm.mDiameterInputs_0 = False
                objForm.mDiameterInputs_1 = True 'mean spring
                objForm.mDiameterInputs_2 = False
            ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.InsideDiameter Then 'inner diameter
                objForm.mDiameterInputs_0 = False
                objForm.mDiameterInputs_1 = False
                objForm.mDiameterInputs_2 = True 'inner
            Else
                ' A Locked diameter input, or any value not matched above, clears all three flags.
                objForm.mDiameterInputs_0 = False
                objForm.mDiameterInputs_1 = False
                objForm.mDiameterInputs_2 = False
            End If

            'If buckling Check is to be done
            If CompressionSpring.Guide.CompressionBuckleCheck = SEERCompressionGuide.BuckleCheck.BuckleCheckTrue Then
                objForm.mBuckleCheck = True
            Else
                objForm.mBuckleCheck = False
            End If

            'show form
            If objForm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'REFRESH TO ENSURE THAT HOURGLASS IS DISPLAYED DURING CALCULATION
                Me.Refresh()

                'If Spring is under Cyclic or static loading
                If objForm.optionLoading_0.Checked = True Then
                    ' If neither loading button is checked, CompressionLoading keeps whatever
                    ' value it had before the dialog.
                    CompressionSpring.Guide.CompressionLoading = SEERCompressionGuide.SpingLoading.StaticLoading 'static loading
                ElseIf objForm.optionLoading_1.Checked = True Then
                    CompressionSpring.Guide.CompressionLoading = SEERCompressionGuide.SpingLoading.FatigueLoading 'fatigue loading
                End If

                'If Spring is to be designed, for testing or for force analysis
                If objForm.optionDesignCriteria_0.Checked = True Then
                    ' If no criteria button is checked, CompressionDesignCriteria is left
                    ' unchanged.
                    CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.NewDesign 'new design
                ElseIf objForm.optionDesignCriteria_1.Checked = True Then
                    CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.SpringTesting 'spring testing
                ElseIf objForm.optionDesignCriteria_2.Checked = True Then
                    CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.ForceAnalysis 'force analysis
                End If

                'If Spring Diameter or Deflection are known then apply the restriction
                If objForm.optionSpringConstraint_0.Checked = True Then
                    CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.None 'none
                ElseIf objForm.optionSpringConstraint_1.Checked = True Then
                    CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.SpringDiameter 'spring diameter
                ElseIf objForm.optionSpringConstraint_2.Checked = True Then
                    CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.Deflection 'deflection
                Else
                    ' When no constraint button is checked, the constraint becomes Locked. Loading
                    ' and design criteria work differently: with no button checked they keep their
                    ' previous value.
                    CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.LockedSpringConstraint 'locked
                End If

                'If Spring Dimensions are to be done
                If objForm.optionSpringDimensions_0.Checked = True Then
                    CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.FindSpringIndex 'find spring index
                ElseIf objForm.optionSpringDimensions_1.Checked = True Then
                    CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.FindMeanDiameter 'find spring mean diameter
                Else
                    CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.LockedSpringDimensions 'none
                    CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.LockedDiameterInputs 'none
                End If

                'If Spring Diameters are known
                If objForm.optionDiameter_0.Checked = True Then
                    CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.OuterDiameter 'outer
                ElseIf objForm.optionDiameter_1.Checked = True Then
                    CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.MeanDiameter 'mean spring
                ElseIf objForm.optionDiameter_2.Checked = True Then
                    CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.InsideDiameter 'inner
                Else
                    ' With no diameter button checked, the diameter input becomes Locked.
                    CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.LockedDiameterInputs 'none
                End If

                'If buckling check is to be done
                If objForm.chkBuckleCheck.CheckState = CheckState.Checked Then
                    CompressionSpring.Guide.CompressionBuckleCheck = SEERCompressionGuide.BuckleCheck.BuckleCheckTrue
                Else
                    CompressionSpring.Guide.CompressionBuckleCheck = SEERCompressionGuide.BuckleCheck.BuckleCheckFalse
                End If

                'resolve diameter input setting
                If objForm.frmDiameter.Enabled = False Then
                    ' These three checks run after all the option reads above, so a disabled group
                    ' ends up Locked even if one of its buttons is still checked. Moving them
                    ' earlier would let a stale choice from a greyed-out group survive.
                    CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.LockedDiameterInputs
                End If

                'resolve spring dimensions setting
                If objForm.frmSpringDimensions.Enabled = False Then
                    CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.LockedSpringDimensions
                End If

                'resolve spring constraints setting
                If objForm.frmSpringConstraints.Enabled = False Then
                    CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.LockedSpringConstraint
                End If

                'update controls collection on form and in SELInputs
                LetAddRowValues()

                'update controls
                buildSELInputs()
                buildSELGeneralParameters()
                buildSELResultDimensions()

                'disable the create button until data is recalculated
                btnCreate.Enabled = False

            End If
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            'reset cursor
            MyBase.Cursor = Cursors.Default
            ' The cursor is reset in Finally, so it is restored after Cancel and after an error as
            ' well.
            objForm.Dispose()
            objForm = Nothing
        End Try
    End Sub

    'handles btnMaterial control Click event
    Private Sub btnMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaterial.Click
        ' Fills the material list from ArrayMaterial and passes in the current material values.
        ' They are written back only on OK.
        Dim objForm As New frmCompressionMaterial

        'set cursor
        MyBase.Cursor = Cursors.WaitCursor

        Try

            objForm.cboSelectMaterial.Items.Clear()
            Dim j As Integer
            ' UBound is inclusive, so an array with UBound 4 adds five entries, indices 0 through
            ' 4.
            For j = 0 To UBound(ArrayMaterial)
                objForm.cboSelectMaterial.Items.Add(ArrayMaterial(j))
            Next

            'get form data from current row
            objForm.mModulusOfElasticity = CDbl(regionalObj.FormatNumber(CompressionSpring.ModulusOfElasticity, ""))
            ' CDbl parses with the current culture. The text from regionalObj.FormatNumber has to
            ' use that culture's separators, or the value is misread or the conversion fails.
            objForm.mDensity = CDbl(regionalObj.FormatNumber(CompressionSpring.Density, ""))
            objForm.mTensileStrength = CDbl(regionalObj.FormatNumber(CompressionSpring.MaterialTensileStrength, ""))
            objForm.mMaterial = CompressionSpring.Material

            'show form
            If objForm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'REFRESH TO ENSURE THAT HOURGLASS IS DISPLAYED DURING CALCULATION
                Me.Refresh()

                'read form data into row
                CompressionSpring.ModulusOfElasticity = objForm.mModulusOfElasticity
                CompressionSpring.Density = objForm.mDensity
                CompressionSpring.MaterialTensileStrength = objForm.mTensileStrength
                ' CType to Short throws if the value is outside the Short range. The Catch then
                ' shows the generic message, but the modulus, density and tensile strength written
                ' just above stay changed.
                CompressionSpring.Material = CType(objForm.mMaterial, Short)

                'update controls
                buildSELInputs()

                'disable the create button on form
                btnCreate.Enabled = False

                'reset cursor
                MyBase.Cursor = Cursors.Default
            End If
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            'reset cursor
            MyBase.Cursor = Cursors.Default
            objForm.Dispose()
            objForm = Nothing
        End Try
    End Sub

    'buttons on bottom of form
    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        ' The tab switches only if Calculate returns without throwing. On an error the user stays
        ' on the current tab.
        Try
            'calculate model
            Calculate()
            'switch to last tab
            TabControl1.SelectedTab = TabPage2
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' This form closes after the create dialog whatever the outcome, including Cancel or an
    ''' exception from CreateModel.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click

        Dim objForm As New frmCreateModel

        Try

            'show form
            If objForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                'set view view model data
                If objForm.optionView_0.Checked = True Then
                    ' CreateModel reads modelView, so it is set before the call. It is 1 when the
                    ' first view option is checked and 2 otherwise.
                    modelView = 1
                Else
                    modelView = 2
                End If

                'draw model
                CreateModel()
            End If
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try

        Try
            ' Errors raised while closing are ignored and no message is shown.
            Me.Close()
            objForm.Dispose()
            objForm = Nothing
        Catch exc As Exception
            'supress
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' This handler has no Try, so an exception from StartReportWriting is not caught here.
    ''' </summary>
    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        StartReportWriting()
    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Only tabs 0 and 1 have a help topic. Any other index opens nothing.
            Select Case TabControl1.SelectedIndex
                Case 0 'data entry
                    ShowHtmlHelp("SEER_Help.chm", "CSpring_design.htm")
                Case 1 'data calculation
                    ShowHtmlHelp("SEER_Help.chm", "CSpring_calculate.htm")
            End Select
        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' After the failure reasons are shown, this returns to the entry tab with focus on Calculate,
    ''' ready for the inputs to be edited and recalculated.
    ''' </summary>
    Private Sub btnDisplayFailuerForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayFailuerForm.Click
        Try
            'show form
            OpenDisplayFailReasonsForm(True)

            'show tab
            TabControl1.SelectedTab = TabPage1
            btnCalculate.Focus()

        Catch exc As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

#End Region

End Class
End Namespace
#End Region
