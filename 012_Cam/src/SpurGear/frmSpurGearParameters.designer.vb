Namespace SpurGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpurGearParameters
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
	Public WithEvents txtCircumRunOutG As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationAxialPitchG As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationBasicPitchG As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationBasicPitchP As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationAxialPitchP As System.Windows.Forms.TextBox
	Public WithEvents txtCircumRunOutP As System.Windows.Forms.TextBox
	Public WithEvents lblGear As System.Windows.Forms.Label
	Public WithEvents lblPinion As System.Windows.Forms.Label
	Public WithEvents lblLmtDeviationBasicPitch As System.Windows.Forms.Label
	Public WithEvents lblLmtDeviationAxialPitch As System.Windows.Forms.Label
	Public WithEvents lblCircumRunOut As System.Windows.Forms.Label
	Public WithEvents frameGearParam As System.Windows.Forms.GroupBox
	Public WithEvents txtLmtDeviationHelixAngleFy As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationHelixAngleFx As System.Windows.Forms.TextBox
	Public WithEvents txtLmtDeviationHelixAngle As System.Windows.Forms.TextBox
	Public WithEvents lblLmtDeviationHelixAngleFy As System.Windows.Forms.Label
	Public WithEvents lblLmtDeviationHelixAngleFx As System.Windows.Forms.Label
	Public WithEvents lblLmtDeviationHelixAngle As System.Windows.Forms.Label
	Public WithEvents frameGearingParam As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.frameGearParam = New System.Windows.Forms.GroupBox
        Me.txtCircumRunOutG = New System.Windows.Forms.TextBox
        Me.txtLmtDeviationAxialPitchG = New System.Windows.Forms.TextBox
        Me.txtLmtDeviationBasicPitchG = New System.Windows.Forms.TextBox
        Me.txtLmtDeviationBasicPitchP = New System.Windows.Forms.TextBox
        Me.txtLmtDeviationAxialPitchP = New System.Windows.Forms.TextBox
        Me.txtCircumRunOutP = New System.Windows.Forms.TextBox
        Me.lblGear = New System.Windows.Forms.Label
        Me.lblPinion = New System.Windows.Forms.Label
        Me.lblLmtDeviationBasicPitch = New System.Windows.Forms.Label
        Me.lblLmtDeviationAxialPitch = New System.Windows.Forms.Label
        Me.lblCircumRunOut = New System.Windows.Forms.Label
        Me.frameGearingParam = New System.Windows.Forms.GroupBox
        Me.txtLmtDeviationHelixAngleFy = New System.Windows.Forms.TextBox
        Me.txtLmtDeviationHelixAngleFx = New System.Windows.Forms.TextBox
        Me.txtLmtDeviationHelixAngle = New System.Windows.Forms.TextBox
        Me.lblLmtDeviationHelixAngleFy = New System.Windows.Forms.Label
        Me.lblLmtDeviationHelixAngleFx = New System.Windows.Forms.Label
        Me.lblLmtDeviationHelixAngle = New System.Windows.Forms.Label
        Me.frameGearParam.SuspendLayout()
        Me.frameGearingParam.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Location = New System.Drawing.Point(304, 238)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "O"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnHelp.Location = New System.Drawing.Point(394, 238)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "H"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frameGearParam
        '
        Me.frameGearParam.Controls.Add(Me.txtCircumRunOutG)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationAxialPitchG)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationBasicPitchG)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationBasicPitchP)
        Me.frameGearParam.Controls.Add(Me.txtLmtDeviationAxialPitchP)
        Me.frameGearParam.Controls.Add(Me.txtCircumRunOutP)
        Me.frameGearParam.Controls.Add(Me.lblGear)
        Me.frameGearParam.Controls.Add(Me.lblPinion)
        Me.frameGearParam.Controls.Add(Me.lblLmtDeviationBasicPitch)
        Me.frameGearParam.Controls.Add(Me.lblLmtDeviationAxialPitch)
        Me.frameGearParam.Controls.Add(Me.lblCircumRunOut)
        Me.frameGearParam.Location = New System.Drawing.Point(8, 130)
        Me.frameGearParam.Name = "frameGearParam"
        Me.frameGearParam.Size = New System.Drawing.Size(465, 95)
        Me.frameGearParam.TabIndex = 9
        Me.frameGearParam.TabStop = False
        Me.frameGearParam.Text = "Gear Parameters"
        Me.frameGearParam.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtCircumRunOutG
        '
        Me.txtCircumRunOutG.AcceptsReturn = True
        Me.txtCircumRunOutG.BackColor = System.Drawing.SystemColors.Control
        Me.txtCircumRunOutG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCircumRunOutG.Location = New System.Drawing.Point(360, 113)
        Me.txtCircumRunOutG.MaxLength = 0
        Me.txtCircumRunOutG.Name = "txtCircumRunOutG"
        Me.txtCircumRunOutG.ReadOnly = True
        Me.txtCircumRunOutG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCircumRunOutG.Size = New System.Drawing.Size(80, 20)
        Me.txtCircumRunOutG.TabIndex = 20
        Me.txtCircumRunOutG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtCircumRunOutG.Visible = False
        '
        'txtLmtDeviationAxialPitchG
        '
        Me.txtLmtDeviationAxialPitchG.AcceptsReturn = True
        Me.txtLmtDeviationAxialPitchG.BackColor = System.Drawing.SystemColors.Control
        Me.txtLmtDeviationAxialPitchG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLmtDeviationAxialPitchG.Location = New System.Drawing.Point(360, 37)
        Me.txtLmtDeviationAxialPitchG.MaxLength = 0
        Me.txtLmtDeviationAxialPitchG.Name = "txtLmtDeviationAxialPitchG"
        Me.txtLmtDeviationAxialPitchG.ReadOnly = True
        Me.txtLmtDeviationAxialPitchG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLmtDeviationAxialPitchG.Size = New System.Drawing.Size(80, 20)
        Me.txtLmtDeviationAxialPitchG.TabIndex = 6
        Me.txtLmtDeviationAxialPitchG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLmtDeviationBasicPitchG
        '
        Me.txtLmtDeviationBasicPitchG.AcceptsReturn = True
        Me.txtLmtDeviationBasicPitchG.BackColor = System.Drawing.SystemColors.Control
        Me.txtLmtDeviationBasicPitchG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLmtDeviationBasicPitchG.Location = New System.Drawing.Point(360, 67)
        Me.txtLmtDeviationBasicPitchG.MaxLength = 0
        Me.txtLmtDeviationBasicPitchG.Name = "txtLmtDeviationBasicPitchG"
        Me.txtLmtDeviationBasicPitchG.ReadOnly = True
        Me.txtLmtDeviationBasicPitchG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLmtDeviationBasicPitchG.Size = New System.Drawing.Size(80, 20)
        Me.txtLmtDeviationBasicPitchG.TabIndex = 8
        Me.txtLmtDeviationBasicPitchG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLmtDeviationBasicPitchP
        '
        Me.txtLmtDeviationBasicPitchP.AcceptsReturn = True
        Me.txtLmtDeviationBasicPitchP.BackColor = System.Drawing.SystemColors.Control
        Me.txtLmtDeviationBasicPitchP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLmtDeviationBasicPitchP.Location = New System.Drawing.Point(264, 67)
        Me.txtLmtDeviationBasicPitchP.MaxLength = 0
        Me.txtLmtDeviationBasicPitchP.Name = "txtLmtDeviationBasicPitchP"
        Me.txtLmtDeviationBasicPitchP.ReadOnly = True
        Me.txtLmtDeviationBasicPitchP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLmtDeviationBasicPitchP.Size = New System.Drawing.Size(80, 20)
        Me.txtLmtDeviationBasicPitchP.TabIndex = 7
        Me.txtLmtDeviationBasicPitchP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLmtDeviationAxialPitchP
        '
        Me.txtLmtDeviationAxialPitchP.AcceptsReturn = True
        Me.txtLmtDeviationAxialPitchP.BackColor = System.Drawing.SystemColors.Control
        Me.txtLmtDeviationAxialPitchP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLmtDeviationAxialPitchP.Location = New System.Drawing.Point(264, 37)
        Me.txtLmtDeviationAxialPitchP.MaxLength = 0
        Me.txtLmtDeviationAxialPitchP.Name = "txtLmtDeviationAxialPitchP"
        Me.txtLmtDeviationAxialPitchP.ReadOnly = True
        Me.txtLmtDeviationAxialPitchP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLmtDeviationAxialPitchP.Size = New System.Drawing.Size(80, 20)
        Me.txtLmtDeviationAxialPitchP.TabIndex = 5
        Me.txtLmtDeviationAxialPitchP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCircumRunOutP
        '
        Me.txtCircumRunOutP.AcceptsReturn = True
        Me.txtCircumRunOutP.BackColor = System.Drawing.SystemColors.Control
        Me.txtCircumRunOutP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCircumRunOutP.Location = New System.Drawing.Point(264, 113)
        Me.txtCircumRunOutP.MaxLength = 0
        Me.txtCircumRunOutP.Name = "txtCircumRunOutP"
        Me.txtCircumRunOutP.ReadOnly = True
        Me.txtCircumRunOutP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCircumRunOutP.Size = New System.Drawing.Size(80, 20)
        Me.txtCircumRunOutP.TabIndex = 15
        Me.txtCircumRunOutP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtCircumRunOutP.Visible = False
        '
        'lblGear
        '
        Me.lblGear.AutoSize = True
        Me.lblGear.BackColor = System.Drawing.SystemColors.Control
        Me.lblGear.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGear.Location = New System.Drawing.Point(384, 16)
        Me.lblGear.Name = "lblGear"
        Me.lblGear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGear.Size = New System.Drawing.Size(31, 14)
        Me.lblGear.TabIndex = 14
        Me.lblGear.Text = "Gear"
        '
        'lblPinion
        '
        Me.lblPinion.AutoSize = True
        Me.lblPinion.BackColor = System.Drawing.SystemColors.Control
        Me.lblPinion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPinion.Location = New System.Drawing.Point(288, 16)
        Me.lblPinion.Name = "lblPinion"
        Me.lblPinion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPinion.Size = New System.Drawing.Size(35, 14)
        Me.lblPinion.TabIndex = 13
        Me.lblPinion.Text = "Pinion"
        '
        'lblLmtDeviationBasicPitch
        '
        Me.lblLmtDeviationBasicPitch.AutoSize = True
        Me.lblLmtDeviationBasicPitch.BackColor = System.Drawing.SystemColors.Control
        Me.lblLmtDeviationBasicPitch.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLmtDeviationBasicPitch.Location = New System.Drawing.Point(10, 70)
        Me.lblLmtDeviationBasicPitch.Name = "lblLmtDeviationBasicPitch"
        Me.lblLmtDeviationBasicPitch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLmtDeviationBasicPitch.Size = New System.Drawing.Size(144, 14)
        Me.lblLmtDeviationBasicPitch.TabIndex = 12
        Me.lblLmtDeviationBasicPitch.Text = "Limit Deviation of Basic Pitch"
        '
        'lblLmtDeviationAxialPitch
        '
        Me.lblLmtDeviationAxialPitch.AutoSize = True
        Me.lblLmtDeviationAxialPitch.BackColor = System.Drawing.SystemColors.Control
        Me.lblLmtDeviationAxialPitch.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLmtDeviationAxialPitch.Location = New System.Drawing.Point(10, 40)
        Me.lblLmtDeviationAxialPitch.Name = "lblLmtDeviationAxialPitch"
        Me.lblLmtDeviationAxialPitch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLmtDeviationAxialPitch.Size = New System.Drawing.Size(141, 14)
        Me.lblLmtDeviationAxialPitch.TabIndex = 11
        Me.lblLmtDeviationAxialPitch.Text = "Limit Deviation of Axial Pitch"
        '
        'lblCircumRunOut
        '
        Me.lblCircumRunOut.AutoSize = True
        Me.lblCircumRunOut.BackColor = System.Drawing.SystemColors.Control
        Me.lblCircumRunOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCircumRunOut.Location = New System.Drawing.Point(10, 104)
        Me.lblCircumRunOut.Name = "lblCircumRunOut"
        Me.lblCircumRunOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCircumRunOut.Size = New System.Drawing.Size(150, 14)
        Me.lblCircumRunOut.TabIndex = 10
        Me.lblCircumRunOut.Text = "Limit Circumferantial Run - out"
        Me.lblCircumRunOut.Visible = False
        '
        'frameGearingParam
        '
        Me.frameGearingParam.Controls.Add(Me.txtLmtDeviationHelixAngleFy)
        Me.frameGearingParam.Controls.Add(Me.txtLmtDeviationHelixAngleFx)
        Me.frameGearingParam.Controls.Add(Me.txtLmtDeviationHelixAngle)
        Me.frameGearingParam.Controls.Add(Me.lblLmtDeviationHelixAngleFy)
        Me.frameGearingParam.Controls.Add(Me.lblLmtDeviationHelixAngleFx)
        Me.frameGearingParam.Controls.Add(Me.lblLmtDeviationHelixAngle)
        Me.frameGearingParam.Location = New System.Drawing.Point(8, 8)
        Me.frameGearingParam.Name = "frameGearingParam"
        Me.frameGearingParam.Size = New System.Drawing.Size(465, 116)
        Me.frameGearingParam.TabIndex = 2
        Me.frameGearingParam.TabStop = False
        Me.frameGearingParam.Text = "Gearing Parameters"
        Me.frameGearingParam.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtLmtDeviationHelixAngleFy
        '
        Me.txtLmtDeviationHelixAngleFy.AcceptsReturn = True
        Me.txtLmtDeviationHelixAngleFy.BackColor = System.Drawing.SystemColors.Control
        Me.txtLmtDeviationHelixAngleFy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLmtDeviationHelixAngleFy.Location = New System.Drawing.Point(360, 84)
        Me.txtLmtDeviationHelixAngleFy.MaxLength = 0
        Me.txtLmtDeviationHelixAngleFy.Name = "txtLmtDeviationHelixAngleFy"
        Me.txtLmtDeviationHelixAngleFy.ReadOnly = True
        Me.txtLmtDeviationHelixAngleFy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLmtDeviationHelixAngleFy.Size = New System.Drawing.Size(80, 20)
        Me.txtLmtDeviationHelixAngleFy.TabIndex = 4
        Me.txtLmtDeviationHelixAngleFy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLmtDeviationHelixAngleFx
        '
        Me.txtLmtDeviationHelixAngleFx.AcceptsReturn = True
        Me.txtLmtDeviationHelixAngleFx.BackColor = System.Drawing.SystemColors.Control
        Me.txtLmtDeviationHelixAngleFx.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLmtDeviationHelixAngleFx.Location = New System.Drawing.Point(360, 54)
        Me.txtLmtDeviationHelixAngleFx.MaxLength = 0
        Me.txtLmtDeviationHelixAngleFx.Name = "txtLmtDeviationHelixAngleFx"
        Me.txtLmtDeviationHelixAngleFx.ReadOnly = True
        Me.txtLmtDeviationHelixAngleFx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLmtDeviationHelixAngleFx.Size = New System.Drawing.Size(80, 20)
        Me.txtLmtDeviationHelixAngleFx.TabIndex = 3
        Me.txtLmtDeviationHelixAngleFx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLmtDeviationHelixAngle
        '
        Me.txtLmtDeviationHelixAngle.AcceptsReturn = True
        Me.txtLmtDeviationHelixAngle.BackColor = System.Drawing.SystemColors.Control
        Me.txtLmtDeviationHelixAngle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLmtDeviationHelixAngle.Location = New System.Drawing.Point(360, 24)
        Me.txtLmtDeviationHelixAngle.MaxLength = 0
        Me.txtLmtDeviationHelixAngle.Name = "txtLmtDeviationHelixAngle"
        Me.txtLmtDeviationHelixAngle.ReadOnly = True
        Me.txtLmtDeviationHelixAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLmtDeviationHelixAngle.Size = New System.Drawing.Size(80, 20)
        Me.txtLmtDeviationHelixAngle.TabIndex = 2
        Me.txtLmtDeviationHelixAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLmtDeviationHelixAngleFy
        '
        Me.lblLmtDeviationHelixAngleFy.AutoSize = True
        Me.lblLmtDeviationHelixAngleFy.BackColor = System.Drawing.SystemColors.Control
        Me.lblLmtDeviationHelixAngleFy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLmtDeviationHelixAngleFy.Location = New System.Drawing.Point(10, 87)
        Me.lblLmtDeviationHelixAngleFy.Name = "lblLmtDeviationHelixAngleFy"
        Me.lblLmtDeviationHelixAngleFy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLmtDeviationHelixAngleFy.Size = New System.Drawing.Size(213, 14)
        Me.lblLmtDeviationHelixAngleFy.TabIndex = 5
        Me.lblLmtDeviationHelixAngleFy.Text = "Limit Deviation of Helix Axis Parallelity  (Fy)"
        '
        'lblLmtDeviationHelixAngleFx
        '
        Me.lblLmtDeviationHelixAngleFx.AutoSize = True
        Me.lblLmtDeviationHelixAngleFx.BackColor = System.Drawing.SystemColors.Control
        Me.lblLmtDeviationHelixAngleFx.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLmtDeviationHelixAngleFx.Location = New System.Drawing.Point(10, 57)
        Me.lblLmtDeviationHelixAngleFx.Name = "lblLmtDeviationHelixAngleFx"
        Me.lblLmtDeviationHelixAngleFx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLmtDeviationHelixAngleFx.Size = New System.Drawing.Size(213, 14)
        Me.lblLmtDeviationHelixAngleFx.TabIndex = 4
        Me.lblLmtDeviationHelixAngleFx.Text = "Limit Deviation of Helix Axis Parallelity  (Fx)"
        '
        'lblLmtDeviationHelixAngle
        '
        Me.lblLmtDeviationHelixAngle.AutoSize = True
        Me.lblLmtDeviationHelixAngle.BackColor = System.Drawing.SystemColors.Control
        Me.lblLmtDeviationHelixAngle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLmtDeviationHelixAngle.Location = New System.Drawing.Point(10, 27)
        Me.lblLmtDeviationHelixAngle.Name = "lblLmtDeviationHelixAngle"
        Me.lblLmtDeviationHelixAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLmtDeviationHelixAngle.Size = New System.Drawing.Size(145, 14)
        Me.lblLmtDeviationHelixAngle.TabIndex = 3
        Me.lblLmtDeviationHelixAngle.Text = "Limit Deviation of Helix Angle"
        '
        'frmSpurGearParameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 268)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.frameGearParam)
        Me.Controls.Add(Me.frameGearingParam)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpurGearParameters"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.frameGearParam.ResumeLayout(False)
        Me.frameGearParam.PerformLayout()
        Me.frameGearingParam.ResumeLayout(False)
        Me.frameGearingParam.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
