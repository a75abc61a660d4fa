Namespace Chain
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChainsServiceFactor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code "
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Public WithEvents btnOk As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblApplicationFactor As System.Windows.Forms.Label
    Public WithEvents lblDrivenSprocket As System.Windows.Forms.Label
    Public WithEvents lbDrivingSprocket As System.Windows.Forms.Label
    Public WithEvents txtApplicationFactor As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblServiceFactor As System.Windows.Forms.Label
    Friend WithEvents lblLubricationFactor As System.Windows.Forms.Label
    Public WithEvents lblServiceLifeFactor As System.Windows.Forms.Label
    Public WithEvents lblTemperatureFactor As System.Windows.Forms.Label
    Public WithEvents comboDrivingSprocket As System.Windows.Forms.ComboBox
    Public WithEvents comboDrivenSprocket As System.Windows.Forms.ComboBox
    Public WithEvents comboServiceLifeFactor As System.Windows.Forms.ComboBox
    Public WithEvents comboTempFactor As System.Windows.Forms.ComboBox
    Public WithEvents comboLubriFactor As System.Windows.Forms.ComboBox
    Public WithEvents txtServiceFactor As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.comboDrivenSprocket = New System.Windows.Forms.ComboBox()
        Me.comboDrivingSprocket = New System.Windows.Forms.ComboBox()
        Me.txtApplicationFactor = New System.Windows.Forms.TextBox()
        Me.lblApplicationFactor = New System.Windows.Forms.Label()
        Me.lblDrivenSprocket = New System.Windows.Forms.Label()
        Me.lbDrivingSprocket = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtServiceFactor = New System.Windows.Forms.TextBox()
        Me.lblServiceFactor = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.comboLubriFactor = New System.Windows.Forms.ComboBox()
        Me.comboServiceLifeFactor = New System.Windows.Forms.ComboBox()
        Me.comboTempFactor = New System.Windows.Forms.ComboBox()
        Me.lblLubricationFactor = New System.Windows.Forms.Label()
        Me.lblServiceLifeFactor = New System.Windows.Forms.Label()
        Me.lblTemperatureFactor = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(366, 307)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "H"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Location = New System.Drawing.Point(278, 307)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "o"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.comboDrivenSprocket)
        Me.Frame1.Controls.Add(Me.comboDrivingSprocket)
        Me.Frame1.Controls.Add(Me.txtApplicationFactor)
        Me.Frame1.Controls.Add(Me.lblApplicationFactor)
        Me.Frame1.Controls.Add(Me.lblDrivenSprocket)
        Me.Frame1.Controls.Add(Me.lbDrivingSprocket)
        Me.Frame1.Location = New System.Drawing.Point(12, 54)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(433, 121)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'comboDrivenSprocket
        '
        Me.comboDrivenSprocket.BackColor = System.Drawing.SystemColors.Window
        Me.comboDrivenSprocket.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboDrivenSprocket.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboDrivenSprocket.Location = New System.Drawing.Point(192, 84)
        Me.comboDrivenSprocket.Name = "comboDrivenSprocket"
        Me.comboDrivenSprocket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboDrivenSprocket.Size = New System.Drawing.Size(235, 22)
        Me.comboDrivenSprocket.TabIndex = 3
        '
        'comboDrivingSprocket
        '
        Me.comboDrivingSprocket.BackColor = System.Drawing.SystemColors.Window
        Me.comboDrivingSprocket.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboDrivingSprocket.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboDrivingSprocket.Location = New System.Drawing.Point(192, 48)
        Me.comboDrivingSprocket.Name = "comboDrivingSprocket"
        Me.comboDrivingSprocket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboDrivingSprocket.Size = New System.Drawing.Size(235, 22)
        Me.comboDrivingSprocket.TabIndex = 2
        '
        'txtApplicationFactor
        '
        Me.txtApplicationFactor.AcceptsReturn = True
        Me.txtApplicationFactor.BackColor = System.Drawing.SystemColors.Window
        Me.txtApplicationFactor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtApplicationFactor.Enabled = False
        Me.txtApplicationFactor.Location = New System.Drawing.Point(191, 13)
        Me.txtApplicationFactor.MaxLength = 0
        Me.txtApplicationFactor.Name = "txtApplicationFactor"
        Me.txtApplicationFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtApplicationFactor.Size = New System.Drawing.Size(235, 20)
        Me.txtApplicationFactor.TabIndex = 1
        '
        'lblApplicationFactor
        '
        Me.lblApplicationFactor.AutoSize = True
        Me.lblApplicationFactor.Location = New System.Drawing.Point(8, 16)
        Me.lblApplicationFactor.Name = "lblApplicationFactor"
        Me.lblApplicationFactor.Size = New System.Drawing.Size(113, 14)
        Me.lblApplicationFactor.TabIndex = 11
        Me.lblApplicationFactor.Text = "Application Factor ****"
        '
        'lblDrivenSprocket
        '
        Me.lblDrivenSprocket.AutoSize = True
        Me.lblDrivenSprocket.BackColor = System.Drawing.SystemColors.Control
        Me.lblDrivenSprocket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDrivenSprocket.Location = New System.Drawing.Point(9, 87)
        Me.lblDrivenSprocket.Name = "lblDrivenSprocket"
        Me.lblDrivenSprocket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDrivenSprocket.Size = New System.Drawing.Size(99, 14)
        Me.lblDrivenSprocket.TabIndex = 10
        Me.lblDrivenSprocket.Text = "Driven Sprocket ***"
        '
        'lbDrivingSprocket
        '
        Me.lbDrivingSprocket.AutoSize = True
        Me.lbDrivingSprocket.BackColor = System.Drawing.SystemColors.Control
        Me.lbDrivingSprocket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbDrivingSprocket.Location = New System.Drawing.Point(9, 51)
        Me.lbDrivingSprocket.Name = "lbDrivingSprocket"
        Me.lbDrivingSprocket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbDrivingSprocket.Size = New System.Drawing.Size(101, 14)
        Me.lbDrivingSprocket.TabIndex = 9
        Me.lbDrivingSprocket.Text = "Driving Sprocket ***"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtServiceFactor)
        Me.GroupBox1.Controls.Add(Me.lblServiceFactor)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(433, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtServiceFactor
        '
        Me.txtServiceFactor.AcceptsReturn = True
        Me.txtServiceFactor.BackColor = System.Drawing.SystemColors.Window
        Me.txtServiceFactor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtServiceFactor.Location = New System.Drawing.Point(321, 13)
        Me.txtServiceFactor.MaxLength = 0
        Me.txtServiceFactor.Name = "txtServiceFactor"
        Me.txtServiceFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtServiceFactor.Size = New System.Drawing.Size(106, 20)
        Me.txtServiceFactor.TabIndex = 0
        '
        'lblServiceFactor
        '
        Me.lblServiceFactor.AutoSize = True
        Me.lblServiceFactor.Location = New System.Drawing.Point(8, 16)
        Me.lblServiceFactor.Name = "lblServiceFactor"
        Me.lblServiceFactor.Size = New System.Drawing.Size(99, 13)
        Me.lblServiceFactor.TabIndex = 12
        Me.lblServiceFactor.Text = "Service Factor *****"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.comboLubriFactor)
        Me.GroupBox2.Controls.Add(Me.comboServiceLifeFactor)
        Me.GroupBox2.Controls.Add(Me.comboTempFactor)
        Me.GroupBox2.Controls.Add(Me.lblLubricationFactor)
        Me.GroupBox2.Controls.Add(Me.lblServiceLifeFactor)
        Me.GroupBox2.Controls.Add(Me.lblTemperatureFactor)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 180)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(433, 121)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'comboLubriFactor
        '
        Me.comboLubriFactor.BackColor = System.Drawing.SystemColors.Window
        Me.comboLubriFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboLubriFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboLubriFactor.Location = New System.Drawing.Point(192, 13)
        Me.comboLubriFactor.Name = "comboLubriFactor"
        Me.comboLubriFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboLubriFactor.Size = New System.Drawing.Size(235, 22)
        Me.comboLubriFactor.TabIndex = 4
        '
        'comboServiceLifeFactor
        '
        Me.comboServiceLifeFactor.BackColor = System.Drawing.SystemColors.Window
        Me.comboServiceLifeFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboServiceLifeFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboServiceLifeFactor.Location = New System.Drawing.Point(192, 84)
        Me.comboServiceLifeFactor.Name = "comboServiceLifeFactor"
        Me.comboServiceLifeFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboServiceLifeFactor.Size = New System.Drawing.Size(235, 22)
        Me.comboServiceLifeFactor.TabIndex = 6
        '
        'comboTempFactor
        '
        Me.comboTempFactor.BackColor = System.Drawing.SystemColors.Window
        Me.comboTempFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboTempFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTempFactor.Location = New System.Drawing.Point(192, 48)
        Me.comboTempFactor.Name = "comboTempFactor"
        Me.comboTempFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboTempFactor.Size = New System.Drawing.Size(235, 22)
        Me.comboTempFactor.TabIndex = 5
        '
        'lblLubricationFactor
        '
        Me.lblLubricationFactor.AutoSize = True
        Me.lblLubricationFactor.Location = New System.Drawing.Point(8, 16)
        Me.lblLubricationFactor.Name = "lblLubricationFactor"
        Me.lblLubricationFactor.Size = New System.Drawing.Size(107, 14)
        Me.lblLubricationFactor.TabIndex = 11
        Me.lblLubricationFactor.Text = "Lubrication factor ***"
        '
        'lblServiceLifeFactor
        '
        Me.lblServiceLifeFactor.AutoSize = True
        Me.lblServiceLifeFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblServiceLifeFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblServiceLifeFactor.Location = New System.Drawing.Point(9, 87)
        Me.lblServiceLifeFactor.Name = "lblServiceLifeFactor"
        Me.lblServiceLifeFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblServiceLifeFactor.Size = New System.Drawing.Size(114, 14)
        Me.lblServiceLifeFactor.TabIndex = 10
        Me.lblServiceLifeFactor.Text = "Service Life Factor ***"
        '
        'lblTemperatureFactor
        '
        Me.lblTemperatureFactor.AutoSize = True
        Me.lblTemperatureFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblTemperatureFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTemperatureFactor.Location = New System.Drawing.Point(9, 51)
        Me.lblTemperatureFactor.Name = "lblTemperatureFactor"
        Me.lblTemperatureFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTemperatureFactor.Size = New System.Drawing.Size(117, 14)
        Me.lblTemperatureFactor.TabIndex = 9
        Me.lblTemperatureFactor.Text = "Temperature Factor ***"
        '
        'frmChainsServiceFactor
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 342)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChainsServiceFactor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmChainsServiceFactor"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
