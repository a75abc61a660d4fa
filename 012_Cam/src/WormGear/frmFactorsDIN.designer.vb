Namespace WormGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFactorsDIN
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtLifeFactor = New System.Windows.Forms.TextBox()
        Me.txtHelixAngleFactor = New System.Windows.Forms.TextBox()
        Me.txtFormFactor = New System.Windows.Forms.TextBox()
        Me.txtContRatioFactor = New System.Windows.Forms.TextBox()
        Me.txtOilFactor = New System.Windows.Forms.TextBox()
        Me.txtContStressFactor = New System.Windows.Forms.TextBox()
        Me.txtVelocityFactor = New System.Windows.Forms.TextBox()
        Me.txtLubricantFactor = New System.Windows.Forms.TextBox()
        Me.txtRoughnessFactor = New System.Windows.Forms.TextBox()
        Me.txtMaterialFactor = New System.Windows.Forms.TextBox()
        Me.txtGeometryFactor = New System.Windows.Forms.TextBox()
        Me.txtBendStressFactor = New System.Windows.Forms.TextBox()
        Me.txtCoefOfFriction = New System.Windows.Forms.TextBox()
        Me.txtTempSafetyFact = New System.Windows.Forms.TextBox()
        Me.lblLifeFactor = New System.Windows.Forms.Label()
        Me.lblHelixAngleFactor = New System.Windows.Forms.Label()
        Me.lblFormFactor = New System.Windows.Forms.Label()
        Me.lblContRatioFactor = New System.Windows.Forms.Label()
        Me.lblOilFactor = New System.Windows.Forms.Label()
        Me.lblContStressFactor = New System.Windows.Forms.Label()
        Me.lblVelocityFactor = New System.Windows.Forms.Label()
        Me.lblLubricantFactor = New System.Windows.Forms.Label()
        Me.lblRoughnessFactor = New System.Windows.Forms.Label()
        Me.lblMaterialFactor = New System.Windows.Forms.Label()
        Me.lblGeometryFactor = New System.Windows.Forms.Label()
        Me.lblBendStressFactor = New System.Windows.Forms.Label()
        Me.lblCoefOfFriction = New System.Windows.Forms.Label()
        Me.lblTempSafetyFact = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLifeFactor)
        Me.GroupBox1.Controls.Add(Me.txtHelixAngleFactor)
        Me.GroupBox1.Controls.Add(Me.txtFormFactor)
        Me.GroupBox1.Controls.Add(Me.txtContRatioFactor)
        Me.GroupBox1.Controls.Add(Me.txtOilFactor)
        Me.GroupBox1.Controls.Add(Me.txtContStressFactor)
        Me.GroupBox1.Controls.Add(Me.txtVelocityFactor)
        Me.GroupBox1.Controls.Add(Me.txtLubricantFactor)
        Me.GroupBox1.Controls.Add(Me.txtRoughnessFactor)
        Me.GroupBox1.Controls.Add(Me.txtMaterialFactor)
        Me.GroupBox1.Controls.Add(Me.txtGeometryFactor)
        Me.GroupBox1.Controls.Add(Me.txtBendStressFactor)
        Me.GroupBox1.Controls.Add(Me.txtCoefOfFriction)
        Me.GroupBox1.Controls.Add(Me.txtTempSafetyFact)
        Me.GroupBox1.Controls.Add(Me.lblLifeFactor)
        Me.GroupBox1.Controls.Add(Me.lblHelixAngleFactor)
        Me.GroupBox1.Controls.Add(Me.lblFormFactor)
        Me.GroupBox1.Controls.Add(Me.lblContRatioFactor)
        Me.GroupBox1.Controls.Add(Me.lblOilFactor)
        Me.GroupBox1.Controls.Add(Me.lblContStressFactor)
        Me.GroupBox1.Controls.Add(Me.lblVelocityFactor)
        Me.GroupBox1.Controls.Add(Me.lblLubricantFactor)
        Me.GroupBox1.Controls.Add(Me.lblRoughnessFactor)
        Me.GroupBox1.Controls.Add(Me.lblMaterialFactor)
        Me.GroupBox1.Controls.Add(Me.lblGeometryFactor)
        Me.GroupBox1.Controls.Add(Me.lblBendStressFactor)
        Me.GroupBox1.Controls.Add(Me.lblCoefOfFriction)
        Me.GroupBox1.Controls.Add(Me.lblTempSafetyFact)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(402, 440)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtLifeFactor
        '
        Me.txtLifeFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtLifeFactor.Location = New System.Drawing.Point(305, 408)
        Me.txtLifeFactor.Name = "txtLifeFactor"
        Me.txtLifeFactor.ReadOnly = True
        Me.txtLifeFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtLifeFactor.TabIndex = 15
        '
        'txtHelixAngleFactor
        '
        Me.txtHelixAngleFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtHelixAngleFactor.Location = New System.Drawing.Point(305, 378)
        Me.txtHelixAngleFactor.Name = "txtHelixAngleFactor"
        Me.txtHelixAngleFactor.ReadOnly = True
        Me.txtHelixAngleFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtHelixAngleFactor.TabIndex = 14
        '
        'txtFormFactor
        '
        Me.txtFormFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtFormFactor.Location = New System.Drawing.Point(305, 348)
        Me.txtFormFactor.Name = "txtFormFactor"
        Me.txtFormFactor.ReadOnly = True
        Me.txtFormFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtFormFactor.TabIndex = 13
        '
        'txtContRatioFactor
        '
        Me.txtContRatioFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtContRatioFactor.Location = New System.Drawing.Point(305, 318)
        Me.txtContRatioFactor.Name = "txtContRatioFactor"
        Me.txtContRatioFactor.ReadOnly = True
        Me.txtContRatioFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtContRatioFactor.TabIndex = 12
        '
        'txtOilFactor
        '
        Me.txtOilFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtOilFactor.Location = New System.Drawing.Point(305, 288)
        Me.txtOilFactor.Name = "txtOilFactor"
        Me.txtOilFactor.ReadOnly = True
        Me.txtOilFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtOilFactor.TabIndex = 11
        '
        'txtContStressFactor
        '
        Me.txtContStressFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtContStressFactor.Location = New System.Drawing.Point(305, 258)
        Me.txtContStressFactor.Name = "txtContStressFactor"
        Me.txtContStressFactor.ReadOnly = True
        Me.txtContStressFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtContStressFactor.TabIndex = 10
        '
        'txtVelocityFactor
        '
        Me.txtVelocityFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtVelocityFactor.Location = New System.Drawing.Point(305, 228)
        Me.txtVelocityFactor.Name = "txtVelocityFactor"
        Me.txtVelocityFactor.ReadOnly = True
        Me.txtVelocityFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtVelocityFactor.TabIndex = 9
        '
        'txtLubricantFactor
        '
        Me.txtLubricantFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtLubricantFactor.Location = New System.Drawing.Point(305, 198)
        Me.txtLubricantFactor.Name = "txtLubricantFactor"
        Me.txtLubricantFactor.ReadOnly = True
        Me.txtLubricantFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtLubricantFactor.TabIndex = 8
        '
        'txtRoughnessFactor
        '
        Me.txtRoughnessFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtRoughnessFactor.Location = New System.Drawing.Point(305, 168)
        Me.txtRoughnessFactor.Name = "txtRoughnessFactor"
        Me.txtRoughnessFactor.ReadOnly = True
        Me.txtRoughnessFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtRoughnessFactor.TabIndex = 7
        '
        'txtMaterialFactor
        '
        Me.txtMaterialFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtMaterialFactor.Location = New System.Drawing.Point(305, 138)
        Me.txtMaterialFactor.Name = "txtMaterialFactor"
        Me.txtMaterialFactor.ReadOnly = True
        Me.txtMaterialFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtMaterialFactor.TabIndex = 6
        '
        'txtGeometryFactor
        '
        Me.txtGeometryFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtGeometryFactor.Location = New System.Drawing.Point(305, 108)
        Me.txtGeometryFactor.Name = "txtGeometryFactor"
        Me.txtGeometryFactor.ReadOnly = True
        Me.txtGeometryFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtGeometryFactor.TabIndex = 5
        '
        'txtBendStressFactor
        '
        Me.txtBendStressFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtBendStressFactor.Location = New System.Drawing.Point(305, 78)
        Me.txtBendStressFactor.Name = "txtBendStressFactor"
        Me.txtBendStressFactor.ReadOnly = True
        Me.txtBendStressFactor.Size = New System.Drawing.Size(82, 20)
        Me.txtBendStressFactor.TabIndex = 4
        '
        'txtCoefOfFriction
        '
        Me.txtCoefOfFriction.BackColor = System.Drawing.SystemColors.Control
        Me.txtCoefOfFriction.Location = New System.Drawing.Point(305, 48)
        Me.txtCoefOfFriction.Name = "txtCoefOfFriction"
        Me.txtCoefOfFriction.ReadOnly = True
        Me.txtCoefOfFriction.Size = New System.Drawing.Size(82, 20)
        Me.txtCoefOfFriction.TabIndex = 3
        '
        'txtTempSafetyFact
        '
        Me.txtTempSafetyFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtTempSafetyFact.Location = New System.Drawing.Point(305, 18)
        Me.txtTempSafetyFact.Name = "txtTempSafetyFact"
        Me.txtTempSafetyFact.ReadOnly = True
        Me.txtTempSafetyFact.Size = New System.Drawing.Size(82, 20)
        Me.txtTempSafetyFact.TabIndex = 2
        '
        'lblLifeFactor
        '
        Me.lblLifeFactor.AutoSize = True
        Me.lblLifeFactor.Location = New System.Drawing.Point(15, 412)
        Me.lblLifeFactor.Name = "lblLifeFactor"
        Me.lblLifeFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblLifeFactor.TabIndex = 44
        Me.lblLifeFactor.Text = "Label17"
        '
        'lblHelixAngleFactor
        '
        Me.lblHelixAngleFactor.AutoSize = True
        Me.lblHelixAngleFactor.Location = New System.Drawing.Point(15, 382)
        Me.lblHelixAngleFactor.Name = "lblHelixAngleFactor"
        Me.lblHelixAngleFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblHelixAngleFactor.TabIndex = 42
        Me.lblHelixAngleFactor.Text = "Label16"
        '
        'lblFormFactor
        '
        Me.lblFormFactor.AutoSize = True
        Me.lblFormFactor.Location = New System.Drawing.Point(15, 352)
        Me.lblFormFactor.Name = "lblFormFactor"
        Me.lblFormFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblFormFactor.TabIndex = 40
        Me.lblFormFactor.Text = "Label15"
        '
        'lblContRatioFactor
        '
        Me.lblContRatioFactor.AutoSize = True
        Me.lblContRatioFactor.Location = New System.Drawing.Point(15, 322)
        Me.lblContRatioFactor.Name = "lblContRatioFactor"
        Me.lblContRatioFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblContRatioFactor.TabIndex = 38
        Me.lblContRatioFactor.Text = "Label14"
        '
        'lblOilFactor
        '
        Me.lblOilFactor.AutoSize = True
        Me.lblOilFactor.Location = New System.Drawing.Point(15, 292)
        Me.lblOilFactor.Name = "lblOilFactor"
        Me.lblOilFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblOilFactor.TabIndex = 35
        Me.lblOilFactor.Text = "Label13"
        '
        'lblContStressFactor
        '
        Me.lblContStressFactor.AutoSize = True
        Me.lblContStressFactor.Location = New System.Drawing.Point(15, 262)
        Me.lblContStressFactor.Name = "lblContStressFactor"
        Me.lblContStressFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblContStressFactor.TabIndex = 34
        Me.lblContStressFactor.Text = "Label12"
        '
        'lblVelocityFactor
        '
        Me.lblVelocityFactor.AutoSize = True
        Me.lblVelocityFactor.Location = New System.Drawing.Point(15, 232)
        Me.lblVelocityFactor.Name = "lblVelocityFactor"
        Me.lblVelocityFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblVelocityFactor.TabIndex = 31
        Me.lblVelocityFactor.Text = "Label11"
        '
        'lblLubricantFactor
        '
        Me.lblLubricantFactor.AutoSize = True
        Me.lblLubricantFactor.Location = New System.Drawing.Point(15, 202)
        Me.lblLubricantFactor.Name = "lblLubricantFactor"
        Me.lblLubricantFactor.Size = New System.Drawing.Size(45, 13)
        Me.lblLubricantFactor.TabIndex = 29
        Me.lblLubricantFactor.Text = "Label10"
        '
        'lblRoughnessFactor
        '
        Me.lblRoughnessFactor.AutoSize = True
        Me.lblRoughnessFactor.Location = New System.Drawing.Point(15, 172)
        Me.lblRoughnessFactor.Name = "lblRoughnessFactor"
        Me.lblRoughnessFactor.Size = New System.Drawing.Size(39, 13)
        Me.lblRoughnessFactor.TabIndex = 28
        Me.lblRoughnessFactor.Text = "Label9"
        '
        'lblMaterialFactor
        '
        Me.lblMaterialFactor.AutoSize = True
        Me.lblMaterialFactor.Location = New System.Drawing.Point(15, 142)
        Me.lblMaterialFactor.Name = "lblMaterialFactor"
        Me.lblMaterialFactor.Size = New System.Drawing.Size(39, 13)
        Me.lblMaterialFactor.TabIndex = 26
        Me.lblMaterialFactor.Text = "Label8"
        '
        'lblGeometryFactor
        '
        Me.lblGeometryFactor.AutoSize = True
        Me.lblGeometryFactor.Location = New System.Drawing.Point(15, 112)
        Me.lblGeometryFactor.Name = "lblGeometryFactor"
        Me.lblGeometryFactor.Size = New System.Drawing.Size(39, 13)
        Me.lblGeometryFactor.TabIndex = 24
        Me.lblGeometryFactor.Text = "Label7"
        '
        'lblBendStressFactor
        '
        Me.lblBendStressFactor.AutoSize = True
        Me.lblBendStressFactor.Location = New System.Drawing.Point(15, 82)
        Me.lblBendStressFactor.Name = "lblBendStressFactor"
        Me.lblBendStressFactor.Size = New System.Drawing.Size(39, 13)
        Me.lblBendStressFactor.TabIndex = 22
        Me.lblBendStressFactor.Text = "Label6"
        '
        'lblCoefOfFriction
        '
        Me.lblCoefOfFriction.AutoSize = True
        Me.lblCoefOfFriction.Location = New System.Drawing.Point(15, 52)
        Me.lblCoefOfFriction.Name = "lblCoefOfFriction"
        Me.lblCoefOfFriction.Size = New System.Drawing.Size(39, 13)
        Me.lblCoefOfFriction.TabIndex = 21
        Me.lblCoefOfFriction.Text = "Label5"
        '
        'lblTempSafetyFact
        '
        Me.lblTempSafetyFact.AutoSize = True
        Me.lblTempSafetyFact.Location = New System.Drawing.Point(15, 22)
        Me.lblTempSafetyFact.Name = "lblTempSafetyFact"
        Me.lblTempSafetyFact.Size = New System.Drawing.Size(39, 13)
        Me.lblTempSafetyFact.TabIndex = 20
        Me.lblTempSafetyFact.Text = "Label4"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(249, 465)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(334, 465)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmFactorsDIN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 502)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFactorsDIN"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmFactorsJis"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLifeFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtHelixAngleFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtFormFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtContRatioFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtOilFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtContStressFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtVelocityFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtLubricantFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtRoughnessFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtMaterialFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtGeometryFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtBendStressFactor As System.Windows.Forms.TextBox
    Friend WithEvents txtCoefOfFriction As System.Windows.Forms.TextBox
    Friend WithEvents txtTempSafetyFact As System.Windows.Forms.TextBox
    Friend WithEvents lblLifeFactor As System.Windows.Forms.Label
    Friend WithEvents lblHelixAngleFactor As System.Windows.Forms.Label
    Friend WithEvents lblFormFactor As System.Windows.Forms.Label
    Friend WithEvents lblContRatioFactor As System.Windows.Forms.Label
    Friend WithEvents lblOilFactor As System.Windows.Forms.Label
    Friend WithEvents lblContStressFactor As System.Windows.Forms.Label
    Friend WithEvents lblVelocityFactor As System.Windows.Forms.Label
    Friend WithEvents lblLubricantFactor As System.Windows.Forms.Label
    Friend WithEvents lblRoughnessFactor As System.Windows.Forms.Label
    Friend WithEvents lblMaterialFactor As System.Windows.Forms.Label
    Friend WithEvents lblGeometryFactor As System.Windows.Forms.Label
    Friend WithEvents lblBendStressFactor As System.Windows.Forms.Label
    Friend WithEvents lblCoefOfFriction As System.Windows.Forms.Label
    Friend WithEvents lblTempSafetyFact As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button


End Class
End Namespace
