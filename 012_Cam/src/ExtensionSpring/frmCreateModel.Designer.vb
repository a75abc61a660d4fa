Namespace ExtensionSpring
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCreateModel
#Region "Windows Form Designer generated code "
	Public Sub New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Friend WithEvents frmModeler As System.Windows.Forms.GroupBox
    Friend WithEvents optionView_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optionView_0 As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnGenerate As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.frmModeler = New System.Windows.Forms.GroupBox()
        Me.optionView_1 = New System.Windows.Forms.RadioButton()
        Me.optionView_0 = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.frmModeler.SuspendLayout()
        Me.SuspendLayout()
        '
        'frmModeler
        '
        Me.frmModeler.Controls.Add(Me.optionView_1)
        Me.frmModeler.Controls.Add(Me.optionView_0)
        Me.frmModeler.Location = New System.Drawing.Point(16, 10)
        Me.frmModeler.Name = "frmModeler"
        Me.frmModeler.Size = New System.Drawing.Size(209, 115)
        Me.frmModeler.TabIndex = 0
        Me.frmModeler.TabStop = False
        Me.frmModeler.Text = "frmModeler"
        Me.frmModeler.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionView_1
        '
        Me.optionView_1.Location = New System.Drawing.Point(10, 63)
        Me.optionView_1.Name = "optionView_1"
        Me.optionView_1.Size = New System.Drawing.Size(195, 30)
        Me.optionView_1.TabIndex = 2
        Me.optionView_1.TabStop = True
        Me.optionView_1.Text = "Full extended view"
        Me.optionView_1.UseVisualStyleBackColor = False
        '
        'optionView_0
        '
        Me.optionView_0.Checked = True
        Me.optionView_0.Location = New System.Drawing.Point(10, 26)
        Me.optionView_0.Name = "optionView_0"
        Me.optionView_0.Size = New System.Drawing.Size(195, 30)
        Me.optionView_0.TabIndex = 1
        Me.optionView_0.TabStop = True
        Me.optionView_0.Text = "Preloaded view"
        Me.optionView_0.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(146, 134)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnGenerate
        '
        Me.btnGenerate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnGenerate.Location = New System.Drawing.Point(60, 134)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnGenerate.Size = New System.Drawing.Size(79, 25)
        Me.btnGenerate.TabIndex = 3
        Me.btnGenerate.Tag = "9"
        Me.btnGenerate.Text = "Generate"
        '
        'frmCreateModel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(237, 168)
        Me.Controls.Add(Me.frmModeler)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnGenerate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateModel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCreateModel"
        Me.frmModeler.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
