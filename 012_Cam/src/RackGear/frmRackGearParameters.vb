' A dialog whose font, caption, frame titles, labels and button texts come from shared values in
' modIOVariables, filled in on every load before the common button and text box styling is
' applied. The Help button and the form's F1 help request open the same topic in the shared help
' file, and OK closes the form. DefInstance lazily keeps a single shared instance and builds a new
' one once the old one is disposed.
Option Strict Off
Option Explicit On
Namespace RackGear
Friend Class frmRackGearParameters
	Inherits System.Windows.Forms.Form
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmRackGearParameters
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmRackGearParameters
		Get
			' A new form is created whenever none exists yet or the held one is disposed, since a
			' disposed form cannot be shown again.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag is true only while the constructor runs.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmRackGearParameters()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmRackGearParameters)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
	Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
		
		SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
		
	End Sub
	
	Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
		ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedResults.htm")
	End Sub
	
	''' <summary>
	''' Uses the same topic as the Help button, so both routes open the identical page.
	''' </summary>
	Private Sub frmRackGearParameters_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedResults.htm")
	End Sub
	
	Private Sub frmRackGearParameters_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		MapStrings()
		Globals.SetFlatStyleForAllButtons(Me)
		Globals.SetBackColorForAllTextBoxes(Me)
		
	End Sub
	
	Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
		' Only closes the form; nothing is saved or returned to a caller.
		Me.Close()
	End Sub
	
	Private Sub MapStrings()
		Dim DefaultFont As System.Drawing.Font
		
		' The font is rebuilt on every load, and setting Me.Font passes it on to child controls
		' that do not set their own font.
		DefaultFont = New System.Drawing.Font(modIOVariables.Font_Name, modIOVariables.Font_Size)
		
		Me.Font = DefaultFont
		Me.Text = modIOVariables.GearParamFormCaption
		frameGearingParam.Text = modIOVariables.GearParamFrame1Caption
		lblLmtDeviationHelixAngle.Text = modIOVariables.GearParamFrame1Label1
		lblLmtDeviationHelixAngleFx.Text = modIOVariables.GearParamFrame1Label2
		lblLmtDeviationHelixAngleFy.Text = modIOVariables.GearParamFrame1Label3
		
		lblPinion.Text = modIOVariables.GearParamPinion
		lblRack.Text = modIOVariables.GearParamRack
		frameGearParam.Text = modIOVariables.GearParamFrame2Caption
		lblLmtDeviationAxialPitch.Text = modIOVariables.GearParamFrame2Label2
		lblLmtDeviationBasicPitch.Text = modIOVariables.GearParamFrame2Label3
		
		btnHelp.Text = modIOVariables.ButtonHelp
		btnOk.Text = modIOVariables.ButtonOK
	End Sub
End Class
End Namespace
