Namespace CompressionSpring
Partial Class frmCreateModel
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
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
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents frmModeler As System.Windows.Forms.GroupBox
	Friend WithEvents optionView_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optionView_0 As System.Windows.Forms.RadioButton
	Friend WithEvents btnGenerate As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.frmModeler = New System.Windows.Forms.GroupBox()
        Me.optionView_1 = New System.Windows.Forms.RadioButton()
        Me.optionView_0 = New System.Windows.Forms.RadioButton()
        Me.frmModeler.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(148, 133)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnGenerate
        '
        Me.btnGenerate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnGenerate.Location = New System.Drawing.Point(63, 133)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(79, 25)
        Me.btnGenerate.TabIndex = 3
        Me.btnGenerate.Tag = "9"
        Me.btnGenerate.Text = "Generate"
        '
        'frmModeler
        '
        Me.frmModeler.Controls.Add(Me.optionView_1)
        Me.frmModeler.Controls.Add(Me.optionView_0)
        Me.frmModeler.Location = New System.Drawing.Point(18, 9)
        Me.frmModeler.Name = "frmModeler"
        Me.frmModeler.Size = New System.Drawing.Size(209, 115)
        Me.frmModeler.TabIndex = 0
        Me.frmModeler.TabStop = False
        Me.frmModeler.Text = "frmModeler"
        Me.frmModeler.FlatStyle = FlatStyle.System
        '
        'optionView_1
        '
        Me.optionView_1.Location = New System.Drawing.Point(10, 63)
        Me.optionView_1.Name = "optionView_1"
        Me.optionView_1.Size = New System.Drawing.Size(195, 30)
        Me.optionView_1.TabIndex = 2
        Me.optionView_1.TabStop = True
        Me.optionView_1.Text = "Full compressed view"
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
        '
        'frmCreateModel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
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
        Me.Text = "Compression Spring"
        Me.frmModeler.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
