' A guide dialog for bevel gear design choices: when the form loads, its font and the captions of
' its strength calculation, distribution correction and load calculation labels and controls are
' filled from shared string values, then buttons and text boxes are styled. The Help button and F1
' open the same topic in a compiled help file. OK returns an OK dialog result and closes. A shared
' default instance is created on first use and rebuilt once disposed.
Namespace BevelGear
Friend Class frmBevelGearGuide
	Inherits System.Windows.Forms.Form
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmBevelGearGuide
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmBevelGearGuide
		Get
			' A new form is built when none exists or the last one was disposed, so callers of
			' DefInstance get a usable form; the setter replaces it without disposing the old one.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmBevelGearGuide()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmBevelGearGuide)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	''' <summary>
	''' This form is passed as the owner of the help window.
	''' </summary>
	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		SEERCommon.SEERHelp.ShowHtmlHelp(ME, ChmHelpFileName, HtmlTopicFileName)
	End Sub
	
Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
  ' Any exception from opening help is swallowed, so a missing help file leaves the dialog working
  ' with no error shown.
  Try

    ShowHtmlHelp("SEER_Help.chm", "bgear_design.htm")

  Catch ex As Exception

  End Try
End Sub

Private Sub frmBevelGearGuide_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
  Try

    ShowHtmlHelp("SEER_Help.chm", "bgear_design.htm")

  Catch ex As Exception

  End Try
End Sub

Private Sub frmBevelGearGuide_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	
	' An error inside MapStrings abandons its remaining captions, but execution resumes here and
	' the button and text box styling still runs.
	On Error Resume Next
	
	MapStrings()
	  Globals.SetFlatStyleForAllButtons(Me)
	  Globals.SetBackColorForAllTextBoxes(Me)
End Sub

Private Sub MapStrings()
    Dim myFont As New System.Drawing.Font(Font_Name, Font_Size)

    Me.Font = myFont

    Me.Text = GuideFormCaption

    Me.lblStrengthCal.Text = GuideFrameStrengthCalculation
    Me.optionStrengthCal_0.Text = GuideOptionStrengthCalculation_1
    Me.optionStrengthCal_1.Text = GuideOptionStrengthCalculation_2


    Me.lblStrengthCal2.Text = GuideFrameStrengthCalculation2
    Me.optionStrengthCal2_0.Text = GuideOptionStrengthCalculation2_1
    Me.optionStrengthCal2_1.Text = GuideOptionStrengthCalculation2_2
    Me.optionStrengthCal2_2.Text = GuideOptionStrengthCalculation2_3

    Me.lblDistributionCorrection.Text = GuideFrameDistributionCorrection
    Me.optionDistributionCorrection_0.Text = GuideOptionDistributionCorrection_1
    Me.optionDistributionCorrection_1.Text = GuideOptionDistributionCorrection_2

    Me.lblLoadCal.Text = GuideFrameLaodCalculation
    Me.optionLoadCal_0.Text = GuideOptionLaodCalculation_1
    Me.optionLoadCal_1.Text = GuideOptionLaodCalculation_2
    Me.optionLoadCal_2.Text = GuideOptionLaodCalculation_3

    Me.btnOk.Text = btnOkCaption
    Me.btnHelp.Text = btnHelpCaption

End Sub

Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click

    ' The OK result reaches a ShowDialog caller; Close then ends the modal display.
    Me.DialogResult = Windows.Forms.DialogResult.OK

    Me.Close()
End Sub
End Class
End Namespace
