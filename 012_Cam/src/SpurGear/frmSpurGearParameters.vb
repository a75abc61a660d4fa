' A spur-gear parameters dialog that, on load, sets its font and captions from shared string and
' font values, then styles its buttons and text boxes. The OK button only closes the form, and the
' Help button and F1 both open the same topic in the compiled help file. A shared, lazily created
' default instance gives callers one form to reuse.
Imports SEERCommon

Namespace SpurGear
Friend Class frmSpurGearParameters
    Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmSpurGearParameters
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Creates the form on first use, and again after an earlier instance was closed and disposed.
	''' The initializing flag is true only while the constructor runs.
	''' </summary>
	Public Shared Property DefInstance() As frmSpurGearParameters
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmSpurGearParameters()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
	''' <summary>
	''' The form is passed as the help window's owner.
	''' </summary>
	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		
		SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
		
	End Sub

	
	Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
		ShowHtmlHelp("SEER_Help.chm", "sgear_calculate.htm")
	End Sub

	
    Private Sub frmSpurGearParameters_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
		ShowHtmlHelp("SEER_Help.chm", "sgear_calculate.htm")
	End Sub

	
    Private Sub frmSpurGearParameters_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MapStrings()
        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)
    End Sub

	
    ''' <summary>
    ''' Nothing is read or stored here; closing is the only effect.
    ''' </summary>
    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

	Private Sub MapStrings()

		' Child controls without their own font inherit the font assigned to the form.
		Dim fnt As New System.Drawing.Font(Font_Name, Font_Size)
		
		Me.Font = fnt
		
		Me.Text = GearParamFormCaption
        frameGearingParam.Text = GearParamFrame1Caption : lblLmtDeviationHelixAngle.Text = GearParamFrame1Label1 : lblLmtDeviationHelixAngleFx.Text = GearParamFrame1Label2 : lblLmtDeviationHelixAngleFy.Text = GearParamFrame1Label3 : lblPinion.Text = GearParamPinion : lblGear.Text = GearParamGear
		frameGearParam.Text = GearParamFrame2Caption : lblCircumRunOut.Text = GearParamFrame2Label1 : lblLmtDeviationAxialPitch.Text = GearParamFrame2Label2 : lblLmtDeviationBasicPitch.Text = GearParamFrame2Label3
		btnOk.Text = GearParamBtnOk : btnHelp.Text = GearParamBtnHelp
				
	End Sub

End Class
End Namespace
