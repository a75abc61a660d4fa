' Presents the rack gear design guide as a dialog of grouped radio options and one check box, with
' captions filled from shared string values at load. Choosing a rack type keeps the rack span
' options consistent: type 1 rules out span option 2, while types 2 and 3 rule out span option 3.
' F1 and the Help button open the same help topic, and OK closes the dialog with an OK result.
Namespace RackGear
Friend Class frmRackGearGuide

#Region "Help section"

    ''' <summary>
    ''' Handles F1 anywhere on the form by opening the same topic as the Help button.
    ''' </summary>
    Private Sub frmRackGearGuide_HelpRequested(ByVal sender As Object, _
                                               ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "RackGear_DesignParameters.htm")
    End Sub

#End Region

    Private Sub frmRackGearGuide_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Captions are set first, then the shared button and text box styling and the configured
        ' font are applied to the whole form.
        Mapstrings()
        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)
        Me.Font = New System.Drawing.Font(Font_Name, Font_Size)
        groupTypeOfRack.Select()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Setting DialogResult before closing lets a caller that used ShowDialog read OK as the
        ' outcome.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "RackGear_DesignParameters.htm")
    End Sub

#Region "Subroutines"

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub Mapstrings()

        Me.Text = GuideFormCaption

        groupTypeOfRack.Text = GuideGroupTypeOfRack
        radioTypeOfRack1.Text = GuideRadioTypeOfRack_1
        radioTypeOfRack2.Text = GuideRadioTypeOfRack_2
        radioTypeOfRack3.Text = GuideRadioTypeOfRack_3

        groupRackSpanCalculation.Text = GuideGroupRackSpanCalculation
        radioRackSpanCalculation1.Text = GuideRadioRackSpanCalculation_1
        radioRackSpanCalculation2.Text = GuideRadioRackSpanCalculation_2
        radioRackSpanCalculation3.Text = GuideRadioRackSpanCalculation_3

        groupUnitCorrection.Text = GuideGroupUnitCorrection
        radioUnitCorrection1.Text = GuideRadioUnitCorrection_1
        radioUnitCorrection2.Text = GuideRadioUnitCorrection_2

        groupFaceWidth.Text = GuideGroupFaceWidth
        radioFaceWidth1.Text = GuideRadioFaceWidth_1
        radioFaceWidth2.Text = GuideRadioFaceWidth_2

        groupOutputGeometricalParameters.Text = GuideOutputGeometricalParameters
        radioOutputGeometricalParameters1.Text = GuideOutputGeometricalParameters_1
        radioOutputGeometricalParameters2.Text = GuideOutputGeometricalParameters_2

        chkAssemblyRelation.Text = GuideChkAssemblyRelation

        btnHelp.Text = ButtonHelp
        btnOK.Text = ButtonOK

    End Sub

    Private Sub radioTypeOfRack1_CheckedChanged(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles radioTypeOfRack1.CheckedChanged

        ' Span option 2 does not fit rack type 1, so if it is the current choice the first span
        ' option is selected before option 2 is disabled; option 3 is re-enabled in case a type 2
        ' or 3 choice had disabled it.
        If radioRackSpanCalculation2.Checked Then
            'Change selected radiobutton to the first one
            radioRackSpanCalculation1.Select()
        End If
        radioRackSpanCalculation2.Enabled = False
        radioRackSpanCalculation3.Enabled = True
    End Sub

    Private Sub radioTypeOfRack2_3_CheckedChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) Handles radioTypeOfRack2.CheckedChanged, radioTypeOfRack3.CheckedChanged

        ' Mirrors the type 1 handler: span option 3 does not fit rack types 2 and 3, so a checked
        ' option 3 gives way to option 1, and option 2 is re-enabled.
        If radioRackSpanCalculation3.Checked Then
            'Change selected radiobutton to the first one
            radioRackSpanCalculation1.Select()
        End If
        radioRackSpanCalculation3.Enabled = False
        radioRackSpanCalculation2.Enabled = True
    End Sub

#End Region

End Class
End Namespace
