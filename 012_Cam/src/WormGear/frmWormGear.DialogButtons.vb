' Handles the worm gear form's dialog buttons: options, material, help and failure display. The
' options and material handlers follow the same pattern. They set the dialog's captions from this
' form's caption fields and load the dialog from the shared WormGear object. On OK they write the
' dialog state back, disable btnCreate, and dispose the dialog in Finally. The options handler
' also rebuilds the SE lists after every showing, including a cancel. Exceptions in the options,
' help and failure handlers are caught with no message shown.
Imports SEERCom.Access
Imports SEERModel.Utility

Namespace WormGear
Partial Class frmWormGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the current guide choices in frmGuide. On OK it stores the chosen radio and check
    ''' states in WormGear.Guide.
    ''' </summary>
    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        'show the current worm gear design to the user in the guide
        Dim fGuide As New frmGuide

        Try
            ' Every caption comes from a field of this form, so the dialog shows whatever text
            ' those fields hold when it opens.
            fGuide.groupOutGeoPparam.Text = Guideframe1Caption
            fGuide.groupDesignMethod.Text = Guideframe2Caption
            fGuide.groupLoad.Text = Guideframe3Caption
            fGuide.groupDriver.Text = Guideframe4Caption
            fGuide.groupCooling.Text = Guideframe5Caption
            fGuide.groupLubrication.Text = Guideframe6Caption
            fGuide.RadioFindModule.Text = RadioFindModuleCaption
            fGuide.RadioFindCentDist.Text = RadioFindCentDistCaption
            fGuide.RadioDiametralQuotien.Text = RadioDiametralQuotienCaption
            fGuide.RadioTransmissionRatio.Text = RadioTransmissionRatioCaption
            fGuide.RadioFindPower.Text = RadioFindPowerCaption
            fGuide.RadioFindTorque.Text = RadioFindTorqueCaption
            fGuide.RadioFindSpeed.Text = RadioFindSpeedCaption
            fGuide.RadioWorm.Text = RadioWormCaption
            fGuide.RadioWormWheel.Text = RadioWormWheelCaption
            fGuide.CheckWithFan.Text = CheckWithFanCaption
            fGuide.CheckOilCooling.Text = CheckOilCoolingCaption
            fGuide.RadioSplashLubrication.Text = RadioSplashLubricationCaption
            fGuide.RadioOilLubrication.Text = RadioOilLubricationCaption

            fGuide.Text = guideFormCaption
            fGuide.btnOk.Text = ButtonOK
            fGuide.btnHelp.Text = ButtonHelp

            ' These settings have two options, so any value other than FindModule checks
            ' FindCentDist. This leaves exactly one radio checked in the group.
            If WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindModule Then
                fGuide.RadioFindModule.Checked = True
            Else
                fGuide.RadioFindCentDist.Checked = True
            End If

            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient Then
                fGuide.RadioDiametralQuotien.Checked = True
            Else
                fGuide.RadioTransmissionRatio.Checked = True
            End If

            ' Any Load other than FindPower or FindSpeed is shown as FindTorque, and it is saved
            ' back as FindTorque on OK.
            If WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindPower Then
                fGuide.RadioFindPower.Checked = True
            ElseIf WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindSpeed Then
                fGuide.RadioFindSpeed.Checked = True
            Else
                fGuide.RadioFindTorque.Checked = True
            End If

            If WormGear.Guide.Driver = SEERWormGearGuide.WormGearDriver.Worm Then
                fGuide.RadioWorm.Checked = True
            Else
                fGuide.RadioWormWheel.Checked = True
            End If


            ' Fan and oil cooling checkboxes are only ever set here, never cleared. They rely on
            ' the dialog starting unchecked.
            If WormGear.Guide.WithFan = SEERWormGearGuide.WormGearCooling.Checked Then
                fGuide.CheckWithFan.Checked = True
            End If

            ' The lubrication group can be used only when oil cooling is checked.
            If WormGear.Guide.OilCooling = SEERWormGearGuide.WormGearCooling.Checked Then
                fGuide.CheckOilCooling.Checked = True
                fGuide.groupLubrication.Enabled = True

            Else
                fGuide.groupLubrication.Enabled = False
            End If

            ' When Lubrication is NotSelected or any other value, neither lubrication radio is
            ' checked.
            If WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.SplashLubrication Then
                fGuide.RadioSplashLubrication.Checked = True

            ElseIf WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.PressurizedOilLubrication Then
                fGuide.RadioOilLubrication.Checked = True

            End If

            If fGuide.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' btnCreate is disabled on every OK, even when no choice changed.
                btnCreate.Enabled = False

                If fGuide.RadioFindModule.Checked = True Then
                    WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindModule

                Else
                    WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindCenterDistance
                End If

                If fGuide.RadioDiametralQuotien.Checked = True Then
                    WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient

                Else
                    WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnTransmissionRatio
                End If

                If fGuide.RadioFindPower.Checked = True Then
                    WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindPower

                ElseIf fGuide.RadioFindSpeed.Checked = True Then
                    WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindSpeed


                Else
                    WormGear.Guide.Load = SEERWormGearGuide.WormGearLoad.FindTorque
                End If

                If fGuide.RadioWorm.Checked = True Then
                    WormGear.Guide.Driver = SEERWormGearGuide.WormGearDriver.Worm

                Else
                    WormGear.Guide.Driver = SEERWormGearGuide.WormGearDriver.WormWheel
                End If
                ' If neither lubrication radio is checked, Lubrication keeps its previous value.
                If fGuide.RadioSplashLubrication.Checked = True Then
                    WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.SplashLubrication

                ElseIf fGuide.RadioOilLubrication.Checked = True Then
                    WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.PressurizedOilLubrication

                End If


                If fGuide.CheckWithFan.Checked = True Then
                    WormGear.Guide.WithFan = SEERWormGearGuide.WormGearCooling.Checked

                Else
                    WormGear.Guide.WithFan = SEERWormGearGuide.WormGearCooling.Unchecked
                End If

                ' This runs after the lubrication step. With oil cooling unchecked, Lubrication
                ' becomes NotSelected even if a radio was chosen. For example, Splash plus no oil
                ' cooling ends as NotSelected.
                If fGuide.CheckOilCooling.Checked = True Then
                    WormGear.Guide.OilCooling = SEERWormGearGuide.WormGearCooling.Checked


                Else
                    WormGear.Guide.OilCooling = SEERWormGearGuide.WormGearCooling.Unchecked
                    WormGear.Guide.Lubrication = SEERWormGearGuide.WormGearLubrication.NotSelected

                End If

            End If

        Catch ex As Exception

        Finally
            ' Finally runs after OK, cancel or an exception, so the lists are always rebuilt from
            ' the current guide. ChangeQueryForSEList3 is called before BuildSEList3, keeping that
            ' order.
            LetAddRowValues()
            BuildSEList1()
            BuildSEList2()
            ChangeQueryForSEList3()
            BuildSEList3(True)
            BuildSEList4()
            BuildSEList6()
            ' The dialog is disposed here because ShowDialog does not dispose the form.
            fGuide.Dispose()
            fGuide = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads the worm and wheel materials and their stress factors into frmMaterial. On OK it
    ''' validates the five numeric fields before storing anything.
    ''' </summary>
    Private Sub btnMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaterial.Click
        'show the current worm gear design to the user in the dialogbox
        Dim fMat As New frmMaterial
        Try
            fMat.GroupBox1.Text = materialCaption
            fMat.Frame1.Text = materialFrame1Caption
            fMat.Frame2.Text = materialFrame2Caption
            fMat.lblMaterialW.Text = materialMaterialW
            fMat.lblMaterialWG.Text = materialMaterialWG
            fMat.lblBendingStressW.Text = materialBendingStressW
            fMat.lblBendingStressWG.Text = materialBendingStressWG
            fMat.lblContactStressW.Text = materialContactStressW
            fMat.lblContactStressWG.Text = materialContactStressWG
            fMat.lblTensileStrengthWG.Text = materialTensileStrengthWG

            fMat.btnOk.Text = ButtonOK
            fMat.btnHelp.Text = ButtonHelp

            fMat.Text = materialFormCaption

            fMat.comboSelectMaterialW.Items.Clear()
            fMat.comboSelectMaterialWG.Items.Clear()

            ' Only ArrayMaterial entries from index 3 upward are listed, so combo index 0 maps to
            ' ArrayMaterial(3).
            For ic As Short = 3 To UBound(ArrayMaterial)
                fMat.comboSelectMaterialW.Items.Add(ArrayMaterial(ic))
            Next ic

            fMat.comboSelectMaterialW.SelectedIndex = WormGear.WormMaterial - 4
            fMat.comboSelectMaterialWG_selectedIndex = WormGear.WormGearMaterial - 1

            ' Numeric properties are assigned to Text through Visual Basic implicit conversion.
            fMat.txtContactStressW.Text = WormGear.SurfaceStressFactorSC1
            fMat.txtBendingStressW.Text = WormGear.BendingStressFactorSB1

            fMat.txtContactStressWG.Text = WormGear.SurfaceStressFactorSC2
            fMat.txtBendingStressWG.Text = WormGear.BendingStressFactorSB2
            fMat.txtTensileStrengthWG.Text = WormGear.UltimateTensileStrength

            If fMat.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' All five fields must pass IsNumeric. If any fails, FormatException is thrown
                ' before any assignment, so WormGear is unchanged and btnCreate stays enabled.
                If Not (IsNumeric(fMat.txtBendingStressW.Text) AndAlso IsNumeric(fMat.txtContactStressW.Text) AndAlso IsNumeric(fMat.txtBendingStressWG.Text) AndAlso IsNumeric(fMat.txtContactStressWG.Text) AndAlso IsNumeric(fMat.txtTensileStrengthWG.Text)) Then
                    Throw New FormatException()
                End If
                btnCreate.Enabled = False

                WormGear.WormMaterial = fMat.comboSelectMaterialW.SelectedIndex + 4
                ' The text is converted implicitly to the property types, which the IsNumeric
                ' check above allows.
                WormGear.BendingStressFactorSB1 = fMat.txtBendingStressW.Text
                WormGear.SurfaceStressFactorSC1 = fMat.txtContactStressW.Text

                WormGear.WormGearMaterial = fMat.comboSelectMaterialWG.SelectedIndex + 1
                WormGear.BendingStressFactorSB2 = fMat.txtBendingStressWG.Text
                WormGear.SurfaceStressFactorSC2 = fMat.txtContactStressWG.Text
                WormGear.UltimateTensileStrength = fMat.txtTensileStrengthWG.Text
            End If

        Catch ex As Exception
            ' The exception message is shown with the material form caption, for example after a
            ' non-numeric entry.
            MessageBox.Show(ex.Message, materialFormCaption)
        Finally
            ' The dialog is disposed whether the user pressed OK or cancel, or an exception
            ' occurred.
            fMat.Dispose()
            fMat = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Opens the help topic that matches the active tab.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Only tabs 0 to 2 have a topic; any other index opens nothing.
            Select Case TabControl1.SelectedIndex
                Case 0 'Design Tab
                    ShowHtmlHelp("SEER_Help.chm", "WormGear_DesignTab.htm")

                Case 1 ' Result Tab
                    ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcResults.htm")

                Case 2 ' Dimension Tab
                    ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcDim.htm")

            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the failure reasons form with True, then switches to the first tab.
    ''' </summary>
    Private Sub btnDisplayFailuerForm_Click(sender As Object, e As EventArgs) Handles btnDisplayFailuerForm.Click
        Try
            ' If this call throws, the tab switch below is skipped and nothing is reported.
            OpenDisplayFailReasonsForm(True)
            TabControl1.SelectedTab = TabPage1
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
