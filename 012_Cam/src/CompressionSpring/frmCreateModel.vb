' A small dialog that labels its controls from shared text settings when it loads. It closes with
' OK through the generate button or with Cancel through the cancel button, so the caller reads the
' choice from the returned DialogResult. A shared default instance is created on demand and built
' again once the last one has been disposed.
Imports SEERModel
Imports SEERCommon

Namespace CompressionSpring
Friend Class frmCreateModel
	Inherits System.Windows.Forms.Form

	Private Shared m_vb6FormDefInstance As frmCreateModel
	Private Shared m_InitializingDefInstance As Boolean

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Public Shared Property DefInstance() As frmCreateModel
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCreateModel()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCreateModel)
			' Assigning replaces the shared instance without closing or disposing the old one;
			' assigning Nothing makes the next read build a fresh form.
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	'********************************************************************************

    Private Sub frmCreateModel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try


            'Call map form captions and grid column headings to the controls
            Call Mapstrings()

            Call Globals.SetFlatStyleForAllButtons(Me)

            Call Globals.SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception
            ' Any failure while labelling, such as a zero Font_Size that the Font constructor
            ' rejects, shows the generic message and leaves the form open with whatever labels
            ' were already set.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub btnGenerate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerate.Click

        Me.DialogResult = DialogResult.OK


        Me.Close()
    End Sub
	
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
		
	End Sub
	
	'********************************************************************************

    Private Sub Mapstrings()
        'Set the Form's Font - Must be at start of this procedure
        Dim FontNew As System.Drawing.Font
        FontNew = New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = FontNew

        Me.Text = CreateModelformCaption

        frmModeler.Text = CreateModelFrameModeler

        optionView_0.Text = CreateModelOptionView1
        optionView_1.Text = CreateModelOptionView2

        btnGenerate.Text = CreateModelbtnGenerate
        btnCancel.Text = ButtonCancel
    End Sub

End Class
End Namespace
