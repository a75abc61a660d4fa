' Shows the chain design guide dialog. On load it sets the form font and every caption from shared
' caption strings, then applies the common button and text box styling. OK stores an OK result and
' closes the form. The Closed handler turns any other result into Cancel. The Help button and the
' F1 help request both open the same topic in the same help file.
Imports SEERCommon
Namespace Chain
Partial Friend Class frmChainsGuide

	Public Sub New()
		InitializeComponent()
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub frmChainsGuide_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		MapString()
		SetFlatStyleForAllButtons(Me)
		SetBackColorForAllTextBoxes(Me)
	End Sub

	Private Sub frmChainsGuide_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		' Closing by any route other than OK, such as the window's close box, is reported to the
		' caller as Cancel.
		If DialogResult <> System.Windows.Forms.DialogResult.OK Then
			DialogResult = System.Windows.Forms.DialogResult.Cancel
		End If
	End Sub
	Private Sub MapString()
		' Controls that set no font of their own inherit the form's font, so this one assignment
		' resizes the whole dialog.
		Dim font1 = New System.Drawing.Font(Font_Name, Font_Size)
		Me.Font = font1
		Me.Text = ChainsGuideFormCaption
		Me.groupDesignCriteria.Text = groupDesignCriteriaCaption
		Me.radioBasedOnCenDist.Text = radioBasedOnCenDistCaption
		Me.radioBasedOnNumChainLinks.Text = radioBasedOnNumChainLinksCaption
		Me.groupLoadCalculation.Text = groupLoadCalculationCaption
		Me.radioCalculateTorque.Text = radioCalculateTorqueCaption
		Me.radioCalculatePower.Text = radioCalculatePowerCaption
		Me.radioCalculateSpeed.Text = radioCalculateSpeedCaption
		Me.groupDesignMethod.Text = groupDesignMethodCaption
		Me.radioBasedOnSprocketTeeth.Text = radioBasedOnSprocketTeethCaption
		Me.radioBasedOnTransRatio.Text = radioBasedOnTransRatioCaption
		Me.groupNumberOfChainLinks.Text = groupNumberOfChainLinksCaption
		Me.radioOddEven.Text = radioOddEvenCaption
		Me.radioEven.Text = radioEvenCaption
		Me.chkAssemblyRelation.Text = chkAssemblyRelationCaption
		Me.btnOK.Text = ButtonOK
		Me.btnHelp.Text = ButtonHelp
	End Sub

	Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "Sprockets_DesignTab.htm")
    End Sub
    ''' <summary>
    ''' Both help paths route through here so they always open the same file and topic.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub
	Private Sub frmChainsGuide_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "Sprockets_DesignTab.htm")
    End Sub
End Class
End Namespace
