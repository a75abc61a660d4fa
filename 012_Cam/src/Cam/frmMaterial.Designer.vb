Namespace Cam
Partial Class frmMaterial
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public WithEvents btnHelp As System.Windows.Forms.Button
	Public WithEvents btnOk As System.Windows.Forms.Button
	Public WithEvents txtModOfElasticity2 As System.Windows.Forms.TextBox
	Public WithEvents txtPoisRatio2 As System.Windows.Forms.TextBox
	Public WithEvents comboMaterial2 As System.Windows.Forms.ComboBox
	Public WithEvents lblPoisRatio2 As System.Windows.Forms.Label
	Public WithEvents lblModOfElasticity2 As System.Windows.Forms.Label
	Public WithEvents lblMaterial2 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtAllSpecficPressure As System.Windows.Forms.TextBox
	Public WithEvents txtModOfElasticity1 As System.Windows.Forms.TextBox
	Public WithEvents comboMaterial1 As System.Windows.Forms.ComboBox
	Public WithEvents txtPoisRatio1 As System.Windows.Forms.TextBox
	Public WithEvents lblPoisRatio1 As System.Windows.Forms.Label
	Public WithEvents lblModOfElasticity1 As System.Windows.Forms.Label
	Public WithEvents lblMaterial1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents lblAllowedSPecificPressure As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.txtModOfElasticity2 = New System.Windows.Forms.TextBox()
        Me.txtPoisRatio2 = New System.Windows.Forms.TextBox()
        Me.comboMaterial2 = New System.Windows.Forms.ComboBox()
        Me.lblPoisRatio2 = New System.Windows.Forms.Label()
        Me.lblModOfElasticity2 = New System.Windows.Forms.Label()
        Me.lblMaterial2 = New System.Windows.Forms.Label()
        Me.txtAllSpecficPressure = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtModOfElasticity1 = New System.Windows.Forms.TextBox()
        Me.comboMaterial1 = New System.Windows.Forms.ComboBox()
        Me.txtPoisRatio1 = New System.Windows.Forms.TextBox()
        Me.lblPoisRatio1 = New System.Windows.Forms.Label()
        Me.lblModOfElasticity1 = New System.Windows.Forms.Label()
        Me.lblMaterial1 = New System.Windows.Forms.Label()
        Me.lblAllowedSPecificPressure = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnHelp.Location = New System.Drawing.Point(314, 286)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "&H"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Location = New System.Drawing.Point(224, 286)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "&O"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.txtModOfElasticity2)
        Me.Frame2.Controls.Add(Me.txtPoisRatio2)
        Me.Frame2.Controls.Add(Me.comboMaterial2)
        Me.Frame2.Controls.Add(Me.lblPoisRatio2)
        Me.Frame2.Controls.Add(Me.lblModOfElasticity2)
        Me.Frame2.Controls.Add(Me.lblMaterial2)
        Me.Frame2.Location = New System.Drawing.Point(8, 166)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(385, 114)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Follower"
        Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtModOfElasticity2
        '
        Me.txtModOfElasticity2.AcceptsReturn = True
        Me.txtModOfElasticity2.BackColor = System.Drawing.SystemColors.Window
        Me.txtModOfElasticity2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtModOfElasticity2.Location = New System.Drawing.Point(264, 50)
        Me.txtModOfElasticity2.MaxLength = 0
        Me.txtModOfElasticity2.Name = "txtModOfElasticity2"
        Me.txtModOfElasticity2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtModOfElasticity2.Size = New System.Drawing.Size(80, 20)
        Me.txtModOfElasticity2.TabIndex = 5
        Me.txtModOfElasticity2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPoisRatio2
        '
        Me.txtPoisRatio2.AcceptsReturn = True
        Me.txtPoisRatio2.BackColor = System.Drawing.SystemColors.Window
        Me.txtPoisRatio2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPoisRatio2.Location = New System.Drawing.Point(264, 80)
        Me.txtPoisRatio2.MaxLength = 0
        Me.txtPoisRatio2.Name = "txtPoisRatio2"
        Me.txtPoisRatio2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPoisRatio2.Size = New System.Drawing.Size(80, 20)
        Me.txtPoisRatio2.TabIndex = 6
        Me.txtPoisRatio2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'comboMaterial2
        '
        Me.comboMaterial2.BackColor = System.Drawing.SystemColors.Window
        Me.comboMaterial2.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboMaterial2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboMaterial2.Location = New System.Drawing.Point(127, 20)
        Me.comboMaterial2.Name = "comboMaterial2"
        Me.comboMaterial2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboMaterial2.Size = New System.Drawing.Size(217, 21)
        Me.comboMaterial2.TabIndex = 4
        '
        'lblPoisRatio2
        '
        Me.lblPoisRatio2.AutoSize = True
        Me.lblPoisRatio2.BackColor = System.Drawing.SystemColors.Control
        Me.lblPoisRatio2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPoisRatio2.Location = New System.Drawing.Point(10, 84)
        Me.lblPoisRatio2.Name = "lblPoisRatio2"
        Me.lblPoisRatio2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPoisRatio2.Size = New System.Drawing.Size(77, 13)
        Me.lblPoisRatio2.TabIndex = 17
        Me.lblPoisRatio2.Text = "Piossons Ratio"
        '
        'lblModOfElasticity2
        '
        Me.lblModOfElasticity2.AutoSize = True
        Me.lblModOfElasticity2.BackColor = System.Drawing.SystemColors.Control
        Me.lblModOfElasticity2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblModOfElasticity2.Location = New System.Drawing.Point(10, 54)
        Me.lblModOfElasticity2.Name = "lblModOfElasticity2"
        Me.lblModOfElasticity2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblModOfElasticity2.Size = New System.Drawing.Size(100, 13)
        Me.lblModOfElasticity2.TabIndex = 16
        Me.lblModOfElasticity2.Text = "Module Of Elasticity"
        '
        'lblMaterial2
        '
        Me.lblMaterial2.AutoSize = True
        Me.lblMaterial2.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaterial2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaterial2.Location = New System.Drawing.Point(10, 24)
        Me.lblMaterial2.Name = "lblMaterial2"
        Me.lblMaterial2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaterial2.Size = New System.Drawing.Size(44, 13)
        Me.lblMaterial2.TabIndex = 15
        Me.lblMaterial2.Text = "Material"
        '
        'txtAllSpecficPressure
        '
        Me.txtAllSpecficPressure.AcceptsReturn = True
        Me.txtAllSpecficPressure.BackColor = System.Drawing.SystemColors.Window
        Me.txtAllSpecficPressure.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAllSpecficPressure.Location = New System.Drawing.Point(272, 13)
        Me.txtAllSpecficPressure.MaxLength = 0
        Me.txtAllSpecficPressure.Name = "txtAllSpecficPressure"
        Me.txtAllSpecficPressure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAllSpecficPressure.Size = New System.Drawing.Size(80, 20)
        Me.txtAllSpecficPressure.TabIndex = 0
        Me.txtAllSpecficPressure.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.txtModOfElasticity1)
        Me.Frame1.Controls.Add(Me.comboMaterial1)
        Me.Frame1.Controls.Add(Me.txtPoisRatio1)
        Me.Frame1.Controls.Add(Me.lblPoisRatio1)
        Me.Frame1.Controls.Add(Me.lblModOfElasticity1)
        Me.Frame1.Controls.Add(Me.lblMaterial1)
        Me.Frame1.Location = New System.Drawing.Point(8, 40)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(385, 120)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Cams"
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtModOfElasticity1
        '
        Me.txtModOfElasticity1.AcceptsReturn = True
        Me.txtModOfElasticity1.BackColor = System.Drawing.SystemColors.Window
        Me.txtModOfElasticity1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtModOfElasticity1.Location = New System.Drawing.Point(264, 50)
        Me.txtModOfElasticity1.MaxLength = 0
        Me.txtModOfElasticity1.Name = "txtModOfElasticity1"
        Me.txtModOfElasticity1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtModOfElasticity1.Size = New System.Drawing.Size(80, 20)
        Me.txtModOfElasticity1.TabIndex = 2
        Me.txtModOfElasticity1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'comboMaterial1
        '
        Me.comboMaterial1.BackColor = System.Drawing.SystemColors.Window
        Me.comboMaterial1.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboMaterial1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboMaterial1.Location = New System.Drawing.Point(127, 20)
        Me.comboMaterial1.Name = "comboMaterial1"
        Me.comboMaterial1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboMaterial1.Size = New System.Drawing.Size(217, 21)
        Me.comboMaterial1.TabIndex = 1
        '
        'txtPoisRatio1
        '
        Me.txtPoisRatio1.AcceptsReturn = True
        Me.txtPoisRatio1.BackColor = System.Drawing.SystemColors.Window
        Me.txtPoisRatio1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPoisRatio1.Location = New System.Drawing.Point(264, 80)
        Me.txtPoisRatio1.MaxLength = 0
        Me.txtPoisRatio1.Name = "txtPoisRatio1"
        Me.txtPoisRatio1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPoisRatio1.Size = New System.Drawing.Size(80, 20)
        Me.txtPoisRatio1.TabIndex = 3
        Me.txtPoisRatio1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPoisRatio1
        '
        Me.lblPoisRatio1.AutoSize = True
        Me.lblPoisRatio1.BackColor = System.Drawing.SystemColors.Control
        Me.lblPoisRatio1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPoisRatio1.Location = New System.Drawing.Point(10, 84)
        Me.lblPoisRatio1.Name = "lblPoisRatio1"
        Me.lblPoisRatio1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPoisRatio1.Size = New System.Drawing.Size(77, 13)
        Me.lblPoisRatio1.TabIndex = 3
        Me.lblPoisRatio1.Text = "Piossons Ratio"
        '
        'lblModOfElasticity1
        '
        Me.lblModOfElasticity1.AutoSize = True
        Me.lblModOfElasticity1.BackColor = System.Drawing.SystemColors.Control
        Me.lblModOfElasticity1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblModOfElasticity1.Location = New System.Drawing.Point(10, 54)
        Me.lblModOfElasticity1.Name = "lblModOfElasticity1"
        Me.lblModOfElasticity1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblModOfElasticity1.Size = New System.Drawing.Size(100, 13)
        Me.lblModOfElasticity1.TabIndex = 2
        Me.lblModOfElasticity1.Text = "Module Of Elasticity"
        '
        'lblMaterial1
        '
        Me.lblMaterial1.AutoSize = True
        Me.lblMaterial1.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaterial1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaterial1.Location = New System.Drawing.Point(10, 24)
        Me.lblMaterial1.Name = "lblMaterial1"
        Me.lblMaterial1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaterial1.Size = New System.Drawing.Size(44, 13)
        Me.lblMaterial1.TabIndex = 1
        Me.lblMaterial1.Text = "Material"
        '
        'lblAllowedSPecificPressure
        '
        Me.lblAllowedSPecificPressure.AutoSize = True
        Me.lblAllowedSPecificPressure.BackColor = System.Drawing.SystemColors.Control
        Me.lblAllowedSPecificPressure.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAllowedSPecificPressure.Location = New System.Drawing.Point(16, 16)
        Me.lblAllowedSPecificPressure.Name = "lblAllowedSPecificPressure"
        Me.lblAllowedSPecificPressure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAllowedSPecificPressure.Size = New System.Drawing.Size(129, 13)
        Me.lblAllowedSPecificPressure.TabIndex = 4
        Me.lblAllowedSPecificPressure.Text = "Allowed Specific Pressure"
        '
        'frmMaterial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 323)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.txtAllSpecficPressure)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.lblAllowedSPecificPressure)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMaterial"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
