Namespace WormGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFactors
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtCoefOfFriction = New System.Windows.Forms.TextBox()
        Me.txtTempSafetyFact = New System.Windows.Forms.TextBox()
        Me.lblCoefOfFriction = New System.Windows.Forms.Label()
        Me.lblTempSafetyFact = New System.Windows.Forms.Label()
        Me.txtZoneFact = New System.Windows.Forms.TextBox()
        Me.lblZoneFact = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblWormGear = New System.Windows.Forms.Label()
        Me.lblWorm = New System.Windows.Forms.Label()
        Me.txtSpdFactStrengthWG = New System.Windows.Forms.TextBox()
        Me.txtSpdFactWG = New System.Windows.Forms.TextBox()
        Me.txtSpdFactStrengthW = New System.Windows.Forms.TextBox()
        Me.txtSpdFactW = New System.Windows.Forms.TextBox()
        Me.lblSpdFactStrength = New System.Windows.Forms.Label()
        Me.lblSpdFact = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtCoefOfFriction)
        Me.GroupBox2.Controls.Add(Me.txtTempSafetyFact)
        Me.GroupBox2.Controls.Add(Me.lblCoefOfFriction)
        Me.GroupBox2.Controls.Add(Me.lblTempSafetyFact)
        Me.GroupBox2.Controls.Add(Me.txtZoneFact)
        Me.GroupBox2.Controls.Add(Me.lblZoneFact)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 113)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(404, 117)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtCoefOfFriction
        '
        Me.txtCoefOfFriction.BackColor = System.Drawing.SystemColors.Control
        Me.txtCoefOfFriction.Location = New System.Drawing.Point(307, 87)
        Me.txtCoefOfFriction.Name = "txtCoefOfFriction"
        Me.txtCoefOfFriction.ReadOnly = True
        Me.txtCoefOfFriction.Size = New System.Drawing.Size(82, 20)
        Me.txtCoefOfFriction.TabIndex = 8
        '
        'txtTempSafetyFact
        '
        Me.txtTempSafetyFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtTempSafetyFact.Location = New System.Drawing.Point(307, 57)
        Me.txtTempSafetyFact.Name = "txtTempSafetyFact"
        Me.txtTempSafetyFact.ReadOnly = True
        Me.txtTempSafetyFact.Size = New System.Drawing.Size(82, 20)
        Me.txtTempSafetyFact.TabIndex = 7
        '
        'lblCoefOfFriction
        '
        Me.lblCoefOfFriction.AutoSize = True
        Me.lblCoefOfFriction.Location = New System.Drawing.Point(17, 91)
        Me.lblCoefOfFriction.Name = "lblCoefOfFriction"
        Me.lblCoefOfFriction.Size = New System.Drawing.Size(39, 13)
        Me.lblCoefOfFriction.TabIndex = 27
        Me.lblCoefOfFriction.Text = "Label5"
        '
        'lblTempSafetyFact
        '
        Me.lblTempSafetyFact.AutoSize = True
        Me.lblTempSafetyFact.Location = New System.Drawing.Point(17, 61)
        Me.lblTempSafetyFact.Name = "lblTempSafetyFact"
        Me.lblTempSafetyFact.Size = New System.Drawing.Size(39, 13)
        Me.lblTempSafetyFact.TabIndex = 26
        Me.lblTempSafetyFact.Text = "Label4"
        '
        'txtZoneFact
        '
        Me.txtZoneFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtZoneFact.Location = New System.Drawing.Point(307, 24)
        Me.txtZoneFact.Name = "txtZoneFact"
        Me.txtZoneFact.ReadOnly = True
        Me.txtZoneFact.Size = New System.Drawing.Size(82, 20)
        Me.txtZoneFact.TabIndex = 6
        '
        'lblZoneFact
        '
        Me.lblZoneFact.AutoSize = True
        Me.lblZoneFact.Location = New System.Drawing.Point(17, 28)
        Me.lblZoneFact.Name = "lblZoneFact"
        Me.lblZoneFact.Size = New System.Drawing.Size(39, 13)
        Me.lblZoneFact.TabIndex = 2
        Me.lblZoneFact.Text = "Label3"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(449, 171)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(449, 203)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblWormGear)
        Me.GroupBox1.Controls.Add(Me.lblWorm)
        Me.GroupBox1.Controls.Add(Me.txtSpdFactStrengthWG)
        Me.GroupBox1.Controls.Add(Me.txtSpdFactWG)
        Me.GroupBox1.Controls.Add(Me.txtSpdFactStrengthW)
        Me.GroupBox1.Controls.Add(Me.txtSpdFactW)
        Me.GroupBox1.Controls.Add(Me.lblSpdFactStrength)
        Me.GroupBox1.Controls.Add(Me.lblSpdFact)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(516, 104)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'lblWormGear
        '
        Me.lblWormGear.AutoSize = True
        Me.lblWormGear.Location = New System.Drawing.Point(419, 16)
        Me.lblWormGear.Name = "lblWormGear"
        Me.lblWormGear.Size = New System.Drawing.Size(39, 13)
        Me.lblWormGear.TabIndex = 43
        Me.lblWormGear.Text = "Label1"
        '
        'lblWorm
        '
        Me.lblWorm.AutoSize = True
        Me.lblWorm.Location = New System.Drawing.Point(327, 16)
        Me.lblWorm.Name = "lblWorm"
        Me.lblWorm.Size = New System.Drawing.Size(39, 13)
        Me.lblWorm.TabIndex = 42
        Me.lblWorm.Text = "Label1"
        '
        'txtSpdFactStrengthWG
        '
        Me.txtSpdFactStrengthWG.BackColor = System.Drawing.SystemColors.Control
        Me.txtSpdFactStrengthWG.Location = New System.Drawing.Point(419, 72)
        Me.txtSpdFactStrengthWG.Name = "txtSpdFactStrengthWG"
        Me.txtSpdFactStrengthWG.ReadOnly = True
        Me.txtSpdFactStrengthWG.Size = New System.Drawing.Size(82, 20)
        Me.txtSpdFactStrengthWG.TabIndex = 5
        '
        'txtSpdFactWG
        '
        Me.txtSpdFactWG.BackColor = System.Drawing.SystemColors.Control
        Me.txtSpdFactWG.Location = New System.Drawing.Point(419, 42)
        Me.txtSpdFactWG.Name = "txtSpdFactWG"
        Me.txtSpdFactWG.ReadOnly = True
        Me.txtSpdFactWG.Size = New System.Drawing.Size(82, 20)
        Me.txtSpdFactWG.TabIndex = 3
        '
        'txtSpdFactStrengthW
        '
        Me.txtSpdFactStrengthW.BackColor = System.Drawing.SystemColors.Control
        Me.txtSpdFactStrengthW.Location = New System.Drawing.Point(307, 72)
        Me.txtSpdFactStrengthW.Name = "txtSpdFactStrengthW"
        Me.txtSpdFactStrengthW.ReadOnly = True
        Me.txtSpdFactStrengthW.Size = New System.Drawing.Size(82, 20)
        Me.txtSpdFactStrengthW.TabIndex = 4
        '
        'txtSpdFactW
        '
        Me.txtSpdFactW.BackColor = System.Drawing.SystemColors.Control
        Me.txtSpdFactW.Location = New System.Drawing.Point(307, 42)
        Me.txtSpdFactW.Name = "txtSpdFactW"
        Me.txtSpdFactW.ReadOnly = True
        Me.txtSpdFactW.Size = New System.Drawing.Size(82, 20)
        Me.txtSpdFactW.TabIndex = 2
        '
        'lblSpdFactStrength
        '
        Me.lblSpdFactStrength.AutoSize = True
        Me.lblSpdFactStrength.Location = New System.Drawing.Point(21, 76)
        Me.lblSpdFactStrength.Name = "lblSpdFactStrength"
        Me.lblSpdFactStrength.Size = New System.Drawing.Size(39, 13)
        Me.lblSpdFactStrength.TabIndex = 37
        Me.lblSpdFactStrength.Text = "Label2"
        '
        'lblSpdFact
        '
        Me.lblSpdFact.AutoSize = True
        Me.lblSpdFact.Location = New System.Drawing.Point(21, 46)
        Me.lblSpdFact.Name = "lblSpdFact"
        Me.lblSpdFact.Size = New System.Drawing.Size(39, 13)
        Me.lblSpdFact.TabIndex = 36
        Me.lblSpdFact.Text = "Label1"
        '
        'frmFactors
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(533, 240)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFactors"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmFactors"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblZoneFact As System.Windows.Forms.Label
    Friend WithEvents txtZoneFact As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSpdFactStrengthWG As System.Windows.Forms.TextBox
    Friend WithEvents txtSpdFactWG As System.Windows.Forms.TextBox
    Friend WithEvents txtSpdFactStrengthW As System.Windows.Forms.TextBox
    Friend WithEvents txtSpdFactW As System.Windows.Forms.TextBox
    Friend WithEvents lblSpdFactStrength As System.Windows.Forms.Label
    Friend WithEvents lblSpdFact As System.Windows.Forms.Label
    Friend WithEvents lblWormGear As System.Windows.Forms.Label
    Friend WithEvents lblWorm As System.Windows.Forms.Label
    Friend WithEvents txtCoefOfFriction As System.Windows.Forms.TextBox
    Friend WithEvents txtTempSafetyFact As System.Windows.Forms.TextBox
    Friend WithEvents lblCoefOfFriction As System.Windows.Forms.Label
    Friend WithEvents lblTempSafetyFact As System.Windows.Forms.Label
End Class
End Namespace
