' Dialog offering two design criteria options for columns. Loading maps the display strings onto
' its controls and applies the shared button, text box and font styling. OK closes it with an OK
' dialog result, and both F1 and the Help button open the same Columns design topic in the help
' file.
Namespace Column
Friend Class frmColumnsGuide

	Private Sub frmColumnsGuide_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
		Try
			ShowHtmlHelp("SEER_Help.chm", "Columns_DesignTab.htm")
		Catch mExcep As Exception
			' Any failure to show help is reported as a general error message rather than passed
			' on.
			MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
		End Try
	End Sub

	Private Sub frmColumnsGuide_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim ltempfont As Font
        MapStrings()
        SetFlatStyleForAllButtons(Me)
        SetBackColorForAllTextBoxes(Me)
        ltempfont = New Font(Font_Name, Font_Size)
		Me.Font = ltempfont
	End Sub

	Private Sub MapStrings()
		Me.Text = strGuideFormTitle
		GroupBox1.Text = strDesignCriteria
		optDesignCriteria1.Text = strCheckCalculation
		optDesignCriteria2.Text = strMaterialDesign
		btnOK.Text = strOK
		btnHelp.Text = strHelp
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
		Try
			ShowHtmlHelp("SEER_Help.chm", "Columns_DesignTab.htm")
		Catch mExcep As Exception
			MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
		End Try
	End Sub

	''' <summary>
	''' Both help entry points route through here, passing this form to the shared help routine.
	''' </summary>
	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
	End Sub
End Class
End Namespace
