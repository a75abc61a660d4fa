Namespace WormGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaterial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.comboSelectMaterialWG = New System.Windows.Forms.ComboBox()
        Me.lblMaterialWG = New System.Windows.Forms.Label()
        Me.comboSelectMaterialW = New System.Windows.Forms.ComboBox()
        Me.lblMaterialW = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtBendingStressW = New System.Windows.Forms.TextBox()
        Me.txtContactStressW = New System.Windows.Forms.TextBox()
        Me.lblContactStressW = New System.Windows.Forms.Label()
        Me.lblBendingStressW = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.txtTensileStrengthWG = New System.Windows.Forms.TextBox()
        Me.lblTensileStrengthWG = New System.Windows.Forms.Label()
        Me.txtBendingStressWG = New System.Windows.Forms.TextBox()
        Me.txtContactStressWG = New System.Windows.Forms.TextBox()
        Me.lblBendingStressWG = New System.Windows.Forms.Label()
        Me.lblContactStressWG = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(510, 219)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(604, 219)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.comboSelectMaterialWG)
        Me.GroupBox1.Controls.Add(Me.lblMaterialWG)
        Me.GroupBox1.Controls.Add(Me.comboSelectMaterialW)
        Me.GroupBox1.Controls.Add(Me.lblMaterialW)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(671, 81)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Material **"
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'comboSelectMaterialWG
        '
        Me.comboSelectMaterialWG.BackColor = System.Drawing.SystemColors.Window
        Me.comboSelectMaterialWG.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboSelectMaterialWG.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboSelectMaterialWG.Location = New System.Drawing.Point(233, 49)
        Me.comboSelectMaterialWG.Name = "comboSelectMaterialWG"
        Me.comboSelectMaterialWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboSelectMaterialWG.Size = New System.Drawing.Size(432, 21)
        Me.comboSelectMaterialWG.TabIndex = 1
        '
        'lblMaterialWG
        '
        Me.lblMaterialWG.AutoSize = True
        Me.lblMaterialWG.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaterialWG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaterialWG.Location = New System.Drawing.Point(13, 53)
        Me.lblMaterialWG.Name = "lblMaterialWG"
        Me.lblMaterialWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaterialWG.Size = New System.Drawing.Size(44, 13)
        Me.lblMaterialWG.TabIndex = 14
        Me.lblMaterialWG.Text = "Material"
        '
        'comboSelectMaterialW
        '
        Me.comboSelectMaterialW.BackColor = System.Drawing.SystemColors.Window
        Me.comboSelectMaterialW.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboSelectMaterialW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboSelectMaterialW.Location = New System.Drawing.Point(233, 19)
        Me.comboSelectMaterialW.Name = "comboSelectMaterialW"
        Me.comboSelectMaterialW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboSelectMaterialW.Size = New System.Drawing.Size(432, 21)
        Me.comboSelectMaterialW.TabIndex = 0
        '
        'lblMaterialW
        '
        Me.lblMaterialW.AutoSize = True
        Me.lblMaterialW.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaterialW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaterialW.Location = New System.Drawing.Point(13, 23)
        Me.lblMaterialW.Name = "lblMaterialW"
        Me.lblMaterialW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaterialW.Size = New System.Drawing.Size(59, 13)
        Me.lblMaterialW.TabIndex = 8
        Me.lblMaterialW.Text = "Material ***"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.txtBendingStressW)
        Me.Frame1.Controls.Add(Me.txtContactStressW)
        Me.Frame1.Controls.Add(Me.lblContactStressW)
        Me.Frame1.Controls.Add(Me.lblBendingStressW)
        Me.Frame1.Location = New System.Drawing.Point(12, 99)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(299, 114)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "GroupBox2"
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtBendingStressW
        '
        Me.txtBendingStressW.AcceptsReturn = True
        Me.txtBendingStressW.BackColor = System.Drawing.SystemColors.Window
        Me.txtBendingStressW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBendingStressW.Location = New System.Drawing.Point(203, 56)
        Me.txtBendingStressW.MaxLength = 0
        Me.txtBendingStressW.Name = "txtBendingStressW"
        Me.txtBendingStressW.ReadOnly = True
        Me.txtBendingStressW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBendingStressW.Size = New System.Drawing.Size(80, 20)
        Me.txtBendingStressW.TabIndex = 3
        Me.txtBendingStressW.Text = "605"
        Me.txtBendingStressW.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtContactStressW
        '
        Me.txtContactStressW.AcceptsReturn = True
        Me.txtContactStressW.BackColor = System.Drawing.SystemColors.Window
        Me.txtContactStressW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContactStressW.Location = New System.Drawing.Point(203, 25)
        Me.txtContactStressW.MaxLength = 0
        Me.txtContactStressW.Name = "txtContactStressW"
        Me.txtContactStressW.ReadOnly = True
        Me.txtContactStressW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContactStressW.Size = New System.Drawing.Size(80, 20)
        Me.txtContactStressW.TabIndex = 2
        Me.txtContactStressW.Text = "1140"
        Me.txtContactStressW.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblContactStressW
        '
        Me.lblContactStressW.AutoSize = True
        Me.lblContactStressW.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactStressW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactStressW.Location = New System.Drawing.Point(8, 28)
        Me.lblContactStressW.Name = "lblContactStressW"
        Me.lblContactStressW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactStressW.Size = New System.Drawing.Size(91, 13)
        Me.lblContactStressW.TabIndex = 10
        Me.lblContactStressW.Text = "Surface Stress ***"
        '
        'lblBendingStressW
        '
        Me.lblBendingStressW.AutoSize = True
        Me.lblBendingStressW.BackColor = System.Drawing.SystemColors.Control
        Me.lblBendingStressW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBendingStressW.Location = New System.Drawing.Point(8, 59)
        Me.lblBendingStressW.Name = "lblBendingStressW"
        Me.lblBendingStressW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBendingStressW.Size = New System.Drawing.Size(93, 13)
        Me.lblBendingStressW.TabIndex = 9
        Me.lblBendingStressW.Text = "Bending Stress ***"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.txtTensileStrengthWG)
        Me.Frame2.Controls.Add(Me.lblTensileStrengthWG)
        Me.Frame2.Controls.Add(Me.txtBendingStressWG)
        Me.Frame2.Controls.Add(Me.txtContactStressWG)
        Me.Frame2.Controls.Add(Me.lblBendingStressWG)
        Me.Frame2.Controls.Add(Me.lblContactStressWG)
        Me.Frame2.Location = New System.Drawing.Point(317, 99)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(366, 114)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "GroupBox2"
        Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtTensileStrengthWG
        '
        Me.txtTensileStrengthWG.AcceptsReturn = True
        Me.txtTensileStrengthWG.BackColor = System.Drawing.SystemColors.Window
        Me.txtTensileStrengthWG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTensileStrengthWG.Location = New System.Drawing.Point(280, 88)
        Me.txtTensileStrengthWG.MaxLength = 0
        Me.txtTensileStrengthWG.Name = "txtTensileStrengthWG"
        Me.txtTensileStrengthWG.ReadOnly = True
        Me.txtTensileStrengthWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTensileStrengthWG.Size = New System.Drawing.Size(80, 20)
        Me.txtTensileStrengthWG.TabIndex = 6
        Me.txtTensileStrengthWG.Text = "390"
        Me.txtTensileStrengthWG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTensileStrengthWG
        '
        Me.lblTensileStrengthWG.AutoSize = True
        Me.lblTensileStrengthWG.BackColor = System.Drawing.SystemColors.Control
        Me.lblTensileStrengthWG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTensileStrengthWG.Location = New System.Drawing.Point(13, 91)
        Me.lblTensileStrengthWG.Name = "lblTensileStrengthWG"
        Me.lblTensileStrengthWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTensileStrengthWG.Size = New System.Drawing.Size(134, 13)
        Me.lblTensileStrengthWG.TabIndex = 22
        Me.lblTensileStrengthWG.Text = "Ultimate tensile strength ***"
        '
        'txtBendingStressWG
        '
        Me.txtBendingStressWG.AcceptsReturn = True
        Me.txtBendingStressWG.BackColor = System.Drawing.SystemColors.Window
        Me.txtBendingStressWG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBendingStressWG.Location = New System.Drawing.Point(280, 56)
        Me.txtBendingStressWG.MaxLength = 0
        Me.txtBendingStressWG.Name = "txtBendingStressWG"
        Me.txtBendingStressWG.ReadOnly = True
        Me.txtBendingStressWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBendingStressWG.Size = New System.Drawing.Size(80, 20)
        Me.txtBendingStressWG.TabIndex = 5
        Me.txtBendingStressWG.Text = "390"
        Me.txtBendingStressWG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtContactStressWG
        '
        Me.txtContactStressWG.AcceptsReturn = True
        Me.txtContactStressWG.BackColor = System.Drawing.SystemColors.Window
        Me.txtContactStressWG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContactStressWG.Location = New System.Drawing.Point(280, 24)
        Me.txtContactStressWG.MaxLength = 0
        Me.txtContactStressWG.Name = "txtContactStressWG"
        Me.txtContactStressWG.ReadOnly = True
        Me.txtContactStressWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContactStressWG.Size = New System.Drawing.Size(80, 20)
        Me.txtContactStressWG.TabIndex = 4
        Me.txtContactStressWG.Text = "1140"
        Me.txtContactStressWG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblBendingStressWG
        '
        Me.lblBendingStressWG.AutoSize = True
        Me.lblBendingStressWG.BackColor = System.Drawing.SystemColors.Control
        Me.lblBendingStressWG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBendingStressWG.Location = New System.Drawing.Point(13, 59)
        Me.lblBendingStressWG.Name = "lblBendingStressWG"
        Me.lblBendingStressWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBendingStressWG.Size = New System.Drawing.Size(93, 13)
        Me.lblBendingStressWG.TabIndex = 19
        Me.lblBendingStressWG.Text = "Bending Stress ***"
        '
        'lblContactStressWG
        '
        Me.lblContactStressWG.AutoSize = True
        Me.lblContactStressWG.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactStressWG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactStressWG.Location = New System.Drawing.Point(13, 27)
        Me.lblContactStressWG.Name = "lblContactStressWG"
        Me.lblContactStressWG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactStressWG.Size = New System.Drawing.Size(91, 13)
        Me.lblContactStressWG.TabIndex = 18
        Me.lblContactStressWG.Text = "Surface Stress ***"
        '
        'frmMaterial
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(695, 249)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMaterial"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMaterial"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents comboSelectMaterialWG As System.Windows.Forms.ComboBox
    Public WithEvents lblMaterialWG As System.Windows.Forms.Label
    Public WithEvents comboSelectMaterialW As System.Windows.Forms.ComboBox
    Public WithEvents lblMaterialW As System.Windows.Forms.Label
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtBendingStressW As System.Windows.Forms.TextBox
    Public WithEvents txtContactStressW As System.Windows.Forms.TextBox
    Public WithEvents lblContactStressW As System.Windows.Forms.Label
    Public WithEvents lblBendingStressW As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents txtTensileStrengthWG As System.Windows.Forms.TextBox
    Public WithEvents lblTensileStrengthWG As System.Windows.Forms.Label
    Public WithEvents txtBendingStressWG As System.Windows.Forms.TextBox
    Public WithEvents txtContactStressWG As System.Windows.Forms.TextBox
    Public WithEvents lblBendingStressWG As System.Windows.Forms.Label
    Public WithEvents lblContactStressWG As System.Windows.Forms.Label
End Class
End Namespace
