Namespace BevelGear
Partial Class frmBevelGearGuide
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
	Public WithEvents btnOk As System.Windows.Forms.Button
	Public WithEvents btnHelp As System.Windows.Forms.Button
	Public WithEvents lblStrengthCal As System.Windows.Forms.GroupBox
	Public WithEvents lblDistributionCorrection As System.Windows.Forms.GroupBox
	Public WithEvents lblStrengthCal2 As System.Windows.Forms.GroupBox
	Public WithEvents lblLoadCal As System.Windows.Forms.GroupBox
	Public WithEvents optionStrengthCal_0 As System.Windows.Forms.RadioButton
	Public WithEvents optionStrengthCal_1 As System.Windows.Forms.RadioButton
	Public WithEvents optionDistributionCorrection_0 As System.Windows.Forms.RadioButton
	Public WithEvents optionDistributionCorrection_1 As System.Windows.Forms.RadioButton
	Public WithEvents optionStrengthCal2_0 As System.Windows.Forms.RadioButton
	Public WithEvents optionStrengthCal2_1 As System.Windows.Forms.RadioButton
	Public WithEvents optionStrengthCal2_2 As System.Windows.Forms.RadioButton
	Public WithEvents optionLoadCal_0 As System.Windows.Forms.RadioButton
	Public WithEvents optionLoadCal_1 As System.Windows.Forms.RadioButton
	Public WithEvents optionLoadCal_2 As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.lblStrengthCal = New System.Windows.Forms.GroupBox()
        Me.optionStrengthCal_0 = New System.Windows.Forms.RadioButton()
        Me.optionStrengthCal_1 = New System.Windows.Forms.RadioButton()
        Me.lblDistributionCorrection = New System.Windows.Forms.GroupBox()
        Me.optionDistributionCorrection_0 = New System.Windows.Forms.RadioButton()
        Me.optionDistributionCorrection_1 = New System.Windows.Forms.RadioButton()
        Me.lblStrengthCal2 = New System.Windows.Forms.GroupBox()
        Me.optionStrengthCal2_0 = New System.Windows.Forms.RadioButton()
        Me.optionStrengthCal2_1 = New System.Windows.Forms.RadioButton()
        Me.optionStrengthCal2_2 = New System.Windows.Forms.RadioButton()
        Me.lblLoadCal = New System.Windows.Forms.GroupBox()
        Me.optionLoadCal_0 = New System.Windows.Forms.RadioButton()
        Me.optionLoadCal_1 = New System.Windows.Forms.RadioButton()
        Me.optionLoadCal_2 = New System.Windows.Forms.RadioButton()
        Me.lblStrengthCal.SuspendLayout()
        Me.lblDistributionCorrection.SuspendLayout()
        Me.lblStrengthCal2.SuspendLayout()
        Me.lblLoadCal.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Location = New System.Drawing.Point(447, 223)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnHelp.Location = New System.Drawing.Point(535, 223)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'lblStrengthCal
        '
        Me.lblStrengthCal.BackColor = System.Drawing.SystemColors.Control
        Me.lblStrengthCal.Controls.Add(Me.optionStrengthCal_0)
        Me.lblStrengthCal.Controls.Add(Me.optionStrengthCal_1)
        Me.lblStrengthCal.Location = New System.Drawing.Point(8, 8)
        Me.lblStrengthCal.Name = "lblStrengthCal"
        Me.lblStrengthCal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStrengthCal.Size = New System.Drawing.Size(367, 81)
        Me.lblStrengthCal.TabIndex = 0
        Me.lblStrengthCal.TabStop = False
        Me.lblStrengthCal.Text = "Strength Calculation"
        '
        'optionStrengthCal_0
        '
        Me.optionStrengthCal_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal_0.Location = New System.Drawing.Point(16, 20)
        Me.optionStrengthCal_0.Name = "optionStrengthCal_0"
        Me.optionStrengthCal_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal_0.Size = New System.Drawing.Size(332, 24)
        Me.optionStrengthCal_0.TabIndex = 0
        Me.optionStrengthCal_0.TabStop = True
        Me.optionStrengthCal_0.Text = "Simple"
        Me.optionStrengthCal_0.UseVisualStyleBackColor = False
        '
        'optionStrengthCal_1
        '
        Me.optionStrengthCal_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal_1.Location = New System.Drawing.Point(16, 50)
        Me.optionStrengthCal_1.Name = "optionStrengthCal_1"
        Me.optionStrengthCal_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal_1.Size = New System.Drawing.Size(332, 24)
        Me.optionStrengthCal_1.TabIndex = 1
        Me.optionStrengthCal_1.TabStop = True
        Me.optionStrengthCal_1.Text = "Advanced"
        Me.optionStrengthCal_1.UseVisualStyleBackColor = False
        '
        'lblDistributionCorrection
        '
        Me.lblDistributionCorrection.BackColor = System.Drawing.SystemColors.Control
        Me.lblDistributionCorrection.Controls.Add(Me.optionDistributionCorrection_0)
        Me.lblDistributionCorrection.Controls.Add(Me.optionDistributionCorrection_1)
        Me.lblDistributionCorrection.Location = New System.Drawing.Point(381, 8)
        Me.lblDistributionCorrection.Name = "lblDistributionCorrection"
        Me.lblDistributionCorrection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDistributionCorrection.Size = New System.Drawing.Size(230, 81)
        Me.lblDistributionCorrection.TabIndex = 5
        Me.lblDistributionCorrection.TabStop = False
        Me.lblDistributionCorrection.Text = "Distribution Correction"
        '
        'optionDistributionCorrection_0
        '
        Me.optionDistributionCorrection_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionDistributionCorrection_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionDistributionCorrection_0.Location = New System.Drawing.Point(16, 20)
        Me.optionDistributionCorrection_0.Name = "optionDistributionCorrection_0"
        Me.optionDistributionCorrection_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionDistributionCorrection_0.Size = New System.Drawing.Size(208, 24)
        Me.optionDistributionCorrection_0.TabIndex = 5
        Me.optionDistributionCorrection_0.TabStop = True
        Me.optionDistributionCorrection_0.Text = "User1"
        Me.optionDistributionCorrection_0.UseVisualStyleBackColor = False
        '
        'optionDistributionCorrection_1
        '
        Me.optionDistributionCorrection_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionDistributionCorrection_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionDistributionCorrection_1.Location = New System.Drawing.Point(16, 50)
        Me.optionDistributionCorrection_1.Name = "optionDistributionCorrection_1"
        Me.optionDistributionCorrection_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionDistributionCorrection_1.Size = New System.Drawing.Size(208, 24)
        Me.optionDistributionCorrection_1.TabIndex = 6
        Me.optionDistributionCorrection_1.TabStop = True
        Me.optionDistributionCorrection_1.Text = "Design"
        Me.optionDistributionCorrection_1.UseVisualStyleBackColor = False
        '
        'lblStrengthCal2
        '
        Me.lblStrengthCal2.BackColor = System.Drawing.SystemColors.Control
        Me.lblStrengthCal2.Controls.Add(Me.optionStrengthCal2_0)
        Me.lblStrengthCal2.Controls.Add(Me.optionStrengthCal2_1)
        Me.lblStrengthCal2.Controls.Add(Me.optionStrengthCal2_2)
        Me.lblStrengthCal2.Location = New System.Drawing.Point(8, 96)
        Me.lblStrengthCal2.Name = "lblStrengthCal2"
        Me.lblStrengthCal2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStrengthCal2.Size = New System.Drawing.Size(367, 117)
        Me.lblStrengthCal2.TabIndex = 2
        Me.lblStrengthCal2.TabStop = False
        Me.lblStrengthCal2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionStrengthCal2_0
        '
        Me.optionStrengthCal2_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal2_0.Location = New System.Drawing.Point(16, 20)
        Me.optionStrengthCal2_0.Name = "optionStrengthCal2_0"
        Me.optionStrengthCal2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal2_0.Size = New System.Drawing.Size(332, 24)
        Me.optionStrengthCal2_0.TabIndex = 2
        Me.optionStrengthCal2_0.TabStop = True
        Me.optionStrengthCal2_0.Text = "Strength check calculation"
        Me.optionStrengthCal2_0.UseVisualStyleBackColor = False
        '
        'optionStrengthCal2_1
        '
        Me.optionStrengthCal2_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal2_1.Location = New System.Drawing.Point(16, 48)
        Me.optionStrengthCal2_1.Name = "optionStrengthCal2_1"
        Me.optionStrengthCal2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal2_1.Size = New System.Drawing.Size(332, 24)
        Me.optionStrengthCal2_1.TabIndex = 3
        Me.optionStrengthCal2_1.TabStop = True
        Me.optionStrengthCal2_1.Text = "Material values calculation"
        Me.optionStrengthCal2_1.UseVisualStyleBackColor = False
        '
        'optionStrengthCal2_2
        '
        Me.optionStrengthCal2_2.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal2_2.Location = New System.Drawing.Point(16, 76)
        Me.optionStrengthCal2_2.Name = "optionStrengthCal2_2"
        Me.optionStrengthCal2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal2_2.Size = New System.Drawing.Size(332, 24)
        Me.optionStrengthCal2_2.TabIndex = 4
        Me.optionStrengthCal2_2.TabStop = True
        Me.optionStrengthCal2_2.Text = "Geometry Design"
        Me.optionStrengthCal2_2.UseVisualStyleBackColor = False
        '
        'lblLoadCal
        '
        Me.lblLoadCal.BackColor = System.Drawing.SystemColors.Control
        Me.lblLoadCal.Controls.Add(Me.optionLoadCal_0)
        Me.lblLoadCal.Controls.Add(Me.optionLoadCal_1)
        Me.lblLoadCal.Controls.Add(Me.optionLoadCal_2)
        Me.lblLoadCal.Location = New System.Drawing.Point(381, 96)
        Me.lblLoadCal.Name = "lblLoadCal"
        Me.lblLoadCal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLoadCal.Size = New System.Drawing.Size(230, 117)
        Me.lblLoadCal.TabIndex = 7
        Me.lblLoadCal.TabStop = False
        Me.lblLoadCal.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionLoadCal_0
        '
        Me.optionLoadCal_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionLoadCal_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionLoadCal_0.Location = New System.Drawing.Point(16, 20)
        Me.optionLoadCal_0.Name = "optionLoadCal_0"
        Me.optionLoadCal_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionLoadCal_0.Size = New System.Drawing.Size(208, 24)
        Me.optionLoadCal_0.TabIndex = 7
        Me.optionLoadCal_0.TabStop = True
        Me.optionLoadCal_0.Text = "P1, n1 --> MK1"
        Me.optionLoadCal_0.UseVisualStyleBackColor = False
        '
        'optionLoadCal_1
        '
        Me.optionLoadCal_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionLoadCal_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionLoadCal_1.Location = New System.Drawing.Point(16, 48)
        Me.optionLoadCal_1.Name = "optionLoadCal_1"
        Me.optionLoadCal_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionLoadCal_1.Size = New System.Drawing.Size(208, 24)
        Me.optionLoadCal_1.TabIndex = 8
        Me.optionLoadCal_1.TabStop = True
        Me.optionLoadCal_1.Text = "MK1, n1 --> P1"
        Me.optionLoadCal_1.UseVisualStyleBackColor = False
        '
        'optionLoadCal_2
        '
        Me.optionLoadCal_2.BackColor = System.Drawing.SystemColors.Control
        Me.optionLoadCal_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionLoadCal_2.Location = New System.Drawing.Point(16, 76)
        Me.optionLoadCal_2.Name = "optionLoadCal_2"
        Me.optionLoadCal_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionLoadCal_2.Size = New System.Drawing.Size(208, 24)
        Me.optionLoadCal_2.TabIndex = 9
        Me.optionLoadCal_2.TabStop = True
        Me.optionLoadCal_2.Text = "P1, MK1 --> n1"
        Me.optionLoadCal_2.UseVisualStyleBackColor = False
        '
        'frmBevelGearGuide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 256)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblStrengthCal)
        Me.Controls.Add(Me.lblDistributionCorrection)
        Me.Controls.Add(Me.lblStrengthCal2)
        Me.Controls.Add(Me.lblLoadCal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBevelGearGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Design Parameters -Input Conditions"
        Me.lblStrengthCal.ResumeLayout(False)
        Me.lblDistributionCorrection.ResumeLayout(False)
        Me.lblStrengthCal2.ResumeLayout(False)
        Me.lblLoadCal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
