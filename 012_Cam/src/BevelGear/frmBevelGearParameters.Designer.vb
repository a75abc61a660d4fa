Namespace BevelGear
Partial Class frmBevelGearParameters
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
	Public WithEvents txtCircumRunOutP As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationAxialPitchP As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationBasicPitchP As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationBasicPitchG As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationAxialPitchG As System.Windows.Forms.TextBox
	Public WithEvents txtCircumRunOutG As System.Windows.Forms.TextBox
	Public WithEvents lblCircumRunOut As System.Windows.Forms.Label
	Public WithEvents lblLmtDeviationAxialPitch As System.Windows.Forms.Label
	Public WithEvents lblLmtDeviationBasicPitch As System.Windows.Forms.Label
	Public WithEvents lblPinion As System.Windows.Forms.Label
	Public WithEvents lblGear As System.Windows.Forms.Label
	Public WithEvents frameGearParam As System.Windows.Forms.GroupBox
    Public WithEvents btnHelp As Button
    Public WithEvents btnOk As Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.frameGearParam = New System.Windows.Forms.GroupBox
		Me.txtCircumRunOutP = New System.Windows.Forms.TextBox
		Me.txtLmtDeviationAxialPitchP = New System.Windows.Forms.TextBox
		Me.txtLmtDeviationBasicPitchP = New System.Windows.Forms.TextBox
		Me.txtLmtDeviationBasicPitchG = New System.Windows.Forms.TextBox
		Me.txtLmtDeviationAxialPitchG = New System.Windows.Forms.TextBox
		Me.txtCircumRunOutG = New System.Windows.Forms.TextBox
		Me.lblCircumRunOut = New System.Windows.Forms.Label
		Me.lblLmtDeviationAxialPitch = New System.Windows.Forms.Label
		Me.lblLmtDeviationBasicPitch = New System.Windows.Forms.Label
		Me.lblPinion = New System.Windows.Forms.Label
		Me.lblGear = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.frameGearParam.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameGearParam
        '
        Me.frameGearParam.Controls.Add(Me.txtCircumRunOutP)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationAxialPitchP)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationBasicPitchP)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationBasicPitchG)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationAxialPitchG)
        Me.frameGearParam.Controls.Add(Me.txtCircumRunOutG)
        Me.frameGearParam.Controls.Add(Me.lblCircumRunOut)
        Me.frameGearParam.Controls.Add(Me.lblLmtDeviationAxialPitch)
        Me.frameGearParam.Controls.Add(Me.lblLmtDeviationBasicPitch)
        Me.frameGearParam.Controls.Add(Me.lblPinion)
        Me.frameGearParam.Controls.Add(Me.lblGear)
        Me.frameGearParam.Location = New System.Drawing.Point(8, 8)
        Me.frameGearParam.Name = "frameGearParam"
        Me.frameGearParam.Size = New System.Drawing.Size(457, 130)
        Me.frameGearParam.TabIndex = 2
        Me.frameGearParam.TabStop = False
        Me.frameGearParam.Text = "Gear Parameters"
		Me.frameGearParam.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'txtCircumRunOutP
		'
		Me.txtCircumRunOutP.AcceptsReturn = True
		Me.txtCircumRunOutP.BackColor = System.Drawing.SystemColors.Control
		Me.txtCircumRunOutP.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCircumRunOutP.Location = New System.Drawing.Point(264, 97)
		Me.txtCircumRunOutP.MaxLength = 0
		Me.txtCircumRunOutP.Name = "txtCircumRunOutP"
		Me.txtCircumRunOutP.ReadOnly = True
		Me.txtCircumRunOutP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCircumRunOutP.Size = New System.Drawing.Size(80, 20)
		Me.txtCircumRunOutP.TabIndex = 8
		Me.txtCircumRunOutP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtLmtDeviationAxialPitchP
		'
		Me.txtLmtDeviationAxialPitchP.AcceptsReturn = True
		Me.txtLmtDeviationAxialPitchP.BackColor = System.Drawing.SystemColors.Control
		Me.txtLmtDeviationAxialPitchP.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLmtDeviationAxialPitchP.Location = New System.Drawing.Point(266, 37)
		Me.txtLmtDeviationAxialPitchP.MaxLength = 0
		Me.txtLmtDeviationAxialPitchP.Name = "txtLmtDeviationAxialPitchP"
		Me.txtLmtDeviationAxialPitchP.ReadOnly = True
		Me.txtLmtDeviationAxialPitchP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLmtDeviationAxialPitchP.Size = New System.Drawing.Size(80, 20)
		Me.txtLmtDeviationAxialPitchP.TabIndex = 2
		Me.txtLmtDeviationAxialPitchP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtLmtDeviationBasicPitchP
		'
		Me.txtLmtDeviationBasicPitchP.AcceptsReturn = True
		Me.txtLmtDeviationBasicPitchP.BackColor = System.Drawing.SystemColors.Control
		Me.txtLmtDeviationBasicPitchP.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLmtDeviationBasicPitchP.Location = New System.Drawing.Point(266, 67)
		Me.txtLmtDeviationBasicPitchP.MaxLength = 0
		Me.txtLmtDeviationBasicPitchP.Name = "txtLmtDeviationBasicPitchP"
		Me.txtLmtDeviationBasicPitchP.ReadOnly = True
		Me.txtLmtDeviationBasicPitchP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLmtDeviationBasicPitchP.Size = New System.Drawing.Size(80, 20)
		Me.txtLmtDeviationBasicPitchP.TabIndex = 4
		Me.txtLmtDeviationBasicPitchP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtLmtDeviationBasicPitchG
		'
		Me.txtLmtDeviationBasicPitchG.AcceptsReturn = True
		Me.txtLmtDeviationBasicPitchG.BackColor = System.Drawing.SystemColors.Control
		Me.txtLmtDeviationBasicPitchG.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLmtDeviationBasicPitchG.Location = New System.Drawing.Point(362, 67)
		Me.txtLmtDeviationBasicPitchG.MaxLength = 0
		Me.txtLmtDeviationBasicPitchG.Name = "txtLmtDeviationBasicPitchG"
		Me.txtLmtDeviationBasicPitchG.ReadOnly = True
		Me.txtLmtDeviationBasicPitchG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLmtDeviationBasicPitchG.Size = New System.Drawing.Size(80, 20)
		Me.txtLmtDeviationBasicPitchG.TabIndex = 5
		Me.txtLmtDeviationBasicPitchG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtLmtDeviationAxialPitchG
		'
		Me.txtLmtDeviationAxialPitchG.AcceptsReturn = True
		Me.txtLmtDeviationAxialPitchG.BackColor = System.Drawing.SystemColors.Control
		Me.txtLmtDeviationAxialPitchG.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLmtDeviationAxialPitchG.Location = New System.Drawing.Point(362, 37)
		Me.txtLmtDeviationAxialPitchG.MaxLength = 0
		Me.txtLmtDeviationAxialPitchG.Name = "txtLmtDeviationAxialPitchG"
		Me.txtLmtDeviationAxialPitchG.ReadOnly = True
		Me.txtLmtDeviationAxialPitchG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLmtDeviationAxialPitchG.Size = New System.Drawing.Size(80, 20)
		Me.txtLmtDeviationAxialPitchG.TabIndex = 3
		Me.txtLmtDeviationAxialPitchG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtCircumRunOutG
		'
		Me.txtCircumRunOutG.AcceptsReturn = True
		Me.txtCircumRunOutG.BackColor = System.Drawing.SystemColors.Control
		Me.txtCircumRunOutG.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCircumRunOutG.Location = New System.Drawing.Point(360, 97)
		Me.txtCircumRunOutG.MaxLength = 0
		Me.txtCircumRunOutG.Name = "txtCircumRunOutG"
		Me.txtCircumRunOutG.ReadOnly = True
		Me.txtCircumRunOutG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCircumRunOutG.Size = New System.Drawing.Size(80, 20)
		Me.txtCircumRunOutG.TabIndex = 3
		Me.txtCircumRunOutG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'lblCircumRunOut
		'
		Me.lblCircumRunOut.AutoSize = True
		Me.lblCircumRunOut.BackColor = System.Drawing.SystemColors.Control
		Me.lblCircumRunOut.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCircumRunOut.Location = New System.Drawing.Point(10, 100)
		Me.lblCircumRunOut.Name = "lblCircumRunOut"
		Me.lblCircumRunOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCircumRunOut.Size = New System.Drawing.Size(147, 13)
		Me.lblCircumRunOut.TabIndex = 13
		Me.lblCircumRunOut.Text = "Limit Circumferantial Run - out"
		'
		'lblLmtDeviationAxialPitch
		'
		Me.lblLmtDeviationAxialPitch.AutoSize = True
		Me.lblLmtDeviationAxialPitch.BackColor = System.Drawing.SystemColors.Control
		Me.lblLmtDeviationAxialPitch.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLmtDeviationAxialPitch.Location = New System.Drawing.Point(12, 40)
		Me.lblLmtDeviationAxialPitch.Name = "lblLmtDeviationAxialPitch"
		Me.lblLmtDeviationAxialPitch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLmtDeviationAxialPitch.Size = New System.Drawing.Size(140, 13)
		Me.lblLmtDeviationAxialPitch.TabIndex = 12
		Me.lblLmtDeviationAxialPitch.Text = "Limit Deviation of Axial Pitch"
		'
		'lblLmtDeviationBasicPitch
		'
		Me.lblLmtDeviationBasicPitch.AutoSize = True
		Me.lblLmtDeviationBasicPitch.BackColor = System.Drawing.SystemColors.Control
		Me.lblLmtDeviationBasicPitch.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLmtDeviationBasicPitch.Location = New System.Drawing.Point(12, 70)
		Me.lblLmtDeviationBasicPitch.Name = "lblLmtDeviationBasicPitch"
		Me.lblLmtDeviationBasicPitch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLmtDeviationBasicPitch.Size = New System.Drawing.Size(144, 13)
		Me.lblLmtDeviationBasicPitch.TabIndex = 11
		Me.lblLmtDeviationBasicPitch.Text = "Limit Deviation of Basic Pitch"
		'
		'lblPinion
		'
		Me.lblPinion.AutoSize = True
		Me.lblPinion.BackColor = System.Drawing.SystemColors.Control
		Me.lblPinion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPinion.Location = New System.Drawing.Point(288, 16)
		Me.lblPinion.Name = "lblPinion"
		Me.lblPinion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPinion.Size = New System.Drawing.Size(36, 13)
		Me.lblPinion.TabIndex = 10
		Me.lblPinion.Text = "Pinion"
		'
		'lblGear
		'
		Me.lblGear.AutoSize = True
		Me.lblGear.BackColor = System.Drawing.SystemColors.Control
		Me.lblGear.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGear.Location = New System.Drawing.Point(384, 16)
		Me.lblGear.Name = "lblGear"
		Me.lblGear.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGear.Size = New System.Drawing.Size(30, 13)
		Me.lblGear.TabIndex = 9
		Me.lblGear.Text = "Gear"
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnHelp.Location = New System.Drawing.Point(384, 144)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "H"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(296, 144)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "O"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmBevelGearParameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(472, 176)
        Me.Controls.Add(Me.frameGearParam)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBevelGearParameters"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.frameGearParam.ResumeLayout(False)
        Me.frameGearParam.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
