' Handles the buttons of the extension spring form, using the shared ExtensionSpring object and
' its Guide settings as the state that all handlers read and write. The Options and Material
' handlers follow the same pattern: copy the current values into a modal dialog, show it, and only
' on OK write the dialog's choices back. They then disable btnCreate and rebuild the affected
' displays. The remaining handlers run the calculation, create the model and close the form, close
' without saving, write a report, or open the help topic for the current tab. Every handler except
' Save As catches exceptions and shows the generic error message.
Imports SEERModel
Imports PriteRa
Imports SEERCommon.InputDimensionSpring

Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Translates each Guide enum into the guide dialog's one-hot boolean fields, one boolean per
    ''' radio button, and translates the checked radio buttons back into enums after OK.
    ''' </summary>
    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click

        ' Created before the Try so that the Finally block can dispose it on every path.
        Dim f = New frmExtensionSpringGuide

        Cursor = Cursors.WaitCursor

        Try

            ' If a Guide value matches none of the listed members, for example a Locked value, no
            ' field of that group is assigned here and the dialog keeps its own initial values.
            If ExtensionSpring.Guide.ExtensionSpringCondition = SEERExtensionGuide.SpringCondition.WithInitialTension Then
                f.mSpringCondition_0 = True
                f.mSpringCondition_1 = False
            ElseIf ExtensionSpring.Guide.ExtensionSpringCondition = SEERExtensionGuide.SpringCondition.WithoutInitialTension Then
                f.mSpringCondition_0 = False
                f.mSpringCondition_1 = True
            End If

            If ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.NewDesign Then
                f.mDesignCriteria_0 = True
                f.mDesignCriteria_1 = False
                f.mDesignCriteria_2 = False
            ElseIf ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.SpringTesting Then
                f.mDesignCriteria_0 = False
                f.mDesignCriteria_1 = True
                f.mDesignCriteria_2 = False
            ElseIf ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ForceAnalysis Then
                f.mDesignCriteria_0 = False
                f.mDesignCriteria_1 = False
                f.mDesignCriteria_2 = True
            End If

            If ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.FindSpringIndex Then
                f.mSpringDimensions_0 = True
                f.mSpringDimensions_1 = False
            ElseIf ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.FindMeanDiameter Then
                f.mSpringDimensions_0 = False
                f.mSpringDimensions_1 = True
            End If

            If ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method1 Then
                f.mDesignMethod_0 = True
                f.mDesignMethod_1 = False
                f.mDesignMethod_2 = False
                f.mDesignMethod_3 = False
                f.mDesignMethod_4 = False
            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method2 Then
                f.mDesignMethod_0 = False
                f.mDesignMethod_1 = True
                f.mDesignMethod_2 = False
                f.mDesignMethod_3 = False
                f.mDesignMethod_4 = False
            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method3 Then
                f.mDesignMethod_0 = False
                f.mDesignMethod_1 = False
                f.mDesignMethod_2 = True
                f.mDesignMethod_3 = False
                f.mDesignMethod_4 = False
            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method4 Then
                f.mDesignMethod_0 = False
                f.mDesignMethod_1 = False
                f.mDesignMethod_2 = False
                f.mDesignMethod_3 = True
                f.mDesignMethod_4 = False
            ElseIf ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method5 Then
                f.mDesignMethod_0 = False
                f.mDesignMethod_1 = False
                f.mDesignMethod_2 = False
                f.mDesignMethod_3 = False
                f.mDesignMethod_4 = True
            End If

            If ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.OuterDiameter Then
                f.mDiameterInputs_0 = True
                f.mDiameterInputs_1 = False
                f.mDiameterInputs_2 = False
            ElseIf ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.MeanDiameter Then
                f.mDiameterInputs_0 = False
                f.mDiameterInputs_1 = True
                f.mDiameterInputs_2 = False
            ElseIf ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.InsideDiameter Then
                f.mDiameterInputs_0 = False
                f.mDiameterInputs_1 = False
                f.mDiameterInputs_2 = True
            End If

            If ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.FreelengthGuide Then
                f.mOutParameters_0 = True
                f.mOutParameters_1 = False
                f.mOutParameters_2 = False
            ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.TotalNoCoils Then
                f.mOutParameters_0 = False
                f.mOutParameters_1 = True
                f.mOutParameters_2 = False
            ElseIf ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.HookSize Then
                f.mOutParameters_0 = False
                f.mOutParameters_1 = False
                f.mOutParameters_2 = True
            End If

            ' Guide is changed only when the user accepts; Cancel leaves every setting as it was.
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then

                Refresh()

                ' SpringCondition and DesignCriteria have no Else branch, so if none of their
                ' buttons is checked they keep their previous value. The other four groups fall
                ' back to their Locked member.
                If f.optionSpringCondition_0.Checked Then
                    ExtensionSpring.Guide.ExtensionSpringCondition = SEERExtensionGuide.SpringCondition.WithInitialTension
                ElseIf f.optionSpringCondition_1.Checked Then
                    ExtensionSpring.Guide.ExtensionSpringCondition = SEERExtensionGuide.SpringCondition.WithoutInitialTension
                End If

                If f.optionDesignCriteria_0.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.NewDesign
                ElseIf f.optionDesignCriteria_1.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.SpringTesting
                ElseIf f.optionDesignCriteria_2.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.ForceAnalysis
                End If

                If f.optionDesignMethod_0.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method1
                ElseIf f.optionDesignMethod_1.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method2
                ElseIf f.optionDesignMethod_2.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method3
                ElseIf f.optionDesignMethod_3.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method4
                ElseIf f.optionDesignMethod_4.Checked Then
                    ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method5
                Else
                    ' Reached when none of the five design method buttons is checked.
                    ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.LockedDesignMethod
                End If


                If f.optionSpringDimensions_0.Checked Then
                    ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.FindSpringIndex
                ElseIf f.optionSpringDimensions_1.Checked Then
                    ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.FindMeanDiameter
                Else
                    ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.LockedSpringDimensions
                End If

                If f.optionDiameter_0.Checked Then
                    ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.OuterDiameter
                ElseIf f.optionDiameter_1.Checked Then
                    ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.MeanDiameter
                ElseIf f.optionDiameter_2.Checked Then
                    ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.InsideDiameter
                Else
                    ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.LockedDiameterInputs
                End If

                If f.optionOutParameters_0.Checked Then
                    ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.FreelengthGuide
                ElseIf f.optionOutParameters_1.Checked Then
                    ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.TotalNoCoils
                ElseIf f.optionOutParameters_2.Checked Then
                    ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.HookSize
                Else
                    ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.LockedOutParameters
                End If

                ' These frame checks run after the radio mapping, so a disabled frame wins over a
                ' checked button. For example, optionSpringDimensions_0 still checked inside a
                ' disabled frmSpringDimensions is stored as LockedSpringDimensions, not
                ' FindSpringIndex.
                If Not f.frmSpringDimensions.Enabled Then
                    ExtensionSpring.Guide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.LockedSpringDimensions
                End If

                If Not f.frmDesignMethod.Enabled Then
                    ExtensionSpring.Guide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.LockedDesignMethod
                End If

                If Not f.frmOutParameters.Enabled Then
                    ExtensionSpring.Guide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.LockedOutParameters
                End If

                If Not f.frmDiameter.Enabled Then
                    ExtensionSpring.Guide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.LockedDiameterInputs
                End If

                ' The settings have changed, so model creation is disabled.
                btnCreate.Enabled = False

                ' Refreshes the rows and rebuilds the input, general and result displays so that
                ' they match the updated Guide.
                LetAddRowValues()
                buildSELInputDimensions()
                buildSELGeneralParameters()
                buildSELResultDimensions()

            End If

        Catch ex As Exception

            ' The assignments above are not undone on failure, so Guide may be left partly updated
            ' when this message appears.
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)

        Finally
            ' Restores the cursor and releases the dialog whether the user accepted, cancelled or
            ' an error occurred.
            Cursor = Cursors.Default
            f.Dispose()
            f = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Loads the material list and the current material properties into the material dialog, and on
    ''' OK copies the edited values back into ExtensionSpring.
    ''' </summary>
    Private Sub btnMaterial_Click(sender As Object, e As EventArgs) Handles btnMaterial.Click

        Dim i As Short
        Dim f = New frmExtensionMaterial

        Cursor = Cursors.WaitCursor

        Try

            ' Clearing first keeps the list from holding stale entries before it is refilled.
            ' UBound is inclusive, so the loop adds every element from index 0 to the last.
            f.cboSelectMaterial.Items.Clear()

            For i = 0 To UBound(ArrayMaterial)
                f.cboSelectMaterial.Items.Add(ArrayMaterial(i))
            Next i


            ' Each value is formatted through regionalObj and then parsed by CDbl, which reads it
            ' using the current culture's number format.
            f.mModulusOfElasticity = CDbl(regionalObj.FormatNumber(ExtensionSpring.ModulusOfElasticity, ""))
            f.mDensity = CDbl(regionalObj.FormatNumber(ExtensionSpring.Density, ""))
            ' MaterialTorsionalStress travels through the dialog's mTensileStrength field and is
            ' written back to the same property below.
            f.mTensileStrength = CDbl(regionalObj.FormatNumber(ExtensionSpring.MaterialTorsionalStress, ""))
            f.mMaterial = ExtensionSpring.Material

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then

                Refresh()

                ExtensionSpring.ModulusOfElasticity = f.mModulusOfElasticity
                ExtensionSpring.Density = f.mDensity
                ExtensionSpring.MaterialTorsionalStress = f.mTensileStrength
                ' CShort throws OverflowException if mMaterial is outside the Short range, and the
                ' Catch below reports it.
                ExtensionSpring.Material = CShort(f.mMaterial)
                ' Only the input dimensions display is rebuilt after a material change. The
                ' general and result displays are left as they are.
                buildSELInputDimensions()
                btnCreate.Enabled = False
            End If

        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)

        Finally
            Cursor = Cursors.Default
            f.Dispose()
            f = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The result tab is selected only if Calculate returns without throwing. On an error the user
    ''' stays on the current tab and sees the generic message.
    ''' </summary>
    Private Sub btnCalculate_Click(sender As Object, e As EventArgs) Handles btnCalculate.Click
        Try

            Calculate()
            TabControl1.SelectedTab = TabPage2

        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)

        End Try
    End Sub


    ''' <summary>
    ''' Asks for the model view and builds the model, then closes this form in every case.
    ''' </summary>
    Private Sub btnCreate_Click(sender As Object, e As EventArgs) Handles btnCreate.Click

        Dim f = New frmCreateModel

        Try

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                If f.optionView_0.Checked Then
                    ' modelView is 1 for the first view option and 2 for anything else.
                    modelView = 1
                Else
                    modelView = 2
                End If

                CreateModel()
            End If

        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)

        End Try

        ' Runs after the first Try even when the dialog was cancelled or CreateModel failed, so
        ' the form always closes. Any exception raised while closing is ignored.
        Try
            Close()
            f = Nothing

        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Try
            Close()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, there is no Try here, so an exception from StartReportWriting is
    ''' not caught in this method.
    ''' </summary>
    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        StartReportWriting()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click

        Try
            ' Tab index 0 opens the design topic and index 1 opens the calculate topic. Any other
            ' index opens nothing.
            Select Case TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "tSpring_calculate.htm")
            End Select

        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)

        End Try
    End Sub

End Class
End Namespace
