Namespace Beam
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents lblModulusOfElasticity As System.Windows.Forms.Label
    Friend WithEvents txtModulusOFElasticity As System.Windows.Forms.TextBox
    Friend WithEvents lblSpecificMass As System.Windows.Forms.Label
    Friend WithEvents txtSpecificMass As System.Windows.Forms.TextBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblUnitSpecifiMass As System.Windows.Forms.Label
    Friend WithEvents lblUnitModulusOfElasticity As System.Windows.Forms.Label
    Friend WithEvents cboMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblModulusOfRigidity As System.Windows.Forms.Label
    Friend WithEvents txtModulusOfRigidity As System.Windows.Forms.TextBox
    Friend WithEvents lblUnitMoulusOfRigidity As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblUnitMoulusOfRigidity = New System.Windows.Forms.Label
        Me.lblUnitModulusOfElasticity = New System.Windows.Forms.Label
        Me.lblUnitSpecifiMass = New System.Windows.Forms.Label
        Me.txtSpecificMass = New System.Windows.Forms.TextBox
        Me.lblSpecificMass = New System.Windows.Forms.Label
        Me.txtModulusOfRigidity = New System.Windows.Forms.TextBox
        Me.lblModulusOfRigidity = New System.Windows.Forms.Label
        Me.txtModulusOFElasticity = New System.Windows.Forms.TextBox
        Me.lblModulusOfElasticity = New System.Windows.Forms.Label
        Me.cboMaterial = New System.Windows.Forms.ComboBox
        Me.lblMaterial = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblUnitMoulusOfRigidity)
        Me.GroupBox1.Controls.Add(Me.lblUnitModulusOfElasticity)
        Me.GroupBox1.Controls.Add(Me.lblUnitSpecifiMass)
        Me.GroupBox1.Controls.Add(Me.txtSpecificMass)
        Me.GroupBox1.Controls.Add(Me.lblSpecificMass)
        Me.GroupBox1.Controls.Add(Me.txtModulusOfRigidity)
        Me.GroupBox1.Controls.Add(Me.lblModulusOfRigidity)
        Me.GroupBox1.Controls.Add(Me.txtModulusOFElasticity)
        Me.GroupBox1.Controls.Add(Me.lblModulusOfElasticity)
        Me.GroupBox1.Controls.Add(Me.cboMaterial)
        Me.GroupBox1.Controls.Add(Me.lblMaterial)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 160)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.FlatStyle = FlatStyle.System
        '
        'lblUnitMoulusOfRigidity
        '
        Me.lblUnitMoulusOfRigidity.AutoSize = True
        Me.lblUnitMoulusOfRigidity.Location = New System.Drawing.Point(321, 95)
        Me.lblUnitMoulusOfRigidity.Name = "lblUnitMoulusOfRigidity"
        Me.lblUnitMoulusOfRigidity.Size = New System.Drawing.Size(24, 13)
        Me.lblUnitMoulusOfRigidity.TabIndex = 14
        Me.lblUnitMoulusOfRigidity.Text = "unit"
        '
        'lblUnitModulusOfElasticity
        '
        Me.lblUnitModulusOfElasticity.AutoSize = True
        Me.lblUnitModulusOfElasticity.Location = New System.Drawing.Point(321, 67)
        Me.lblUnitModulusOfElasticity.Name = "lblUnitModulusOfElasticity"
        Me.lblUnitModulusOfElasticity.Size = New System.Drawing.Size(24, 13)
        Me.lblUnitModulusOfElasticity.TabIndex = 13
        Me.lblUnitModulusOfElasticity.Text = "unit"
        '
        'lblUnitSpecifiMass
        '
        Me.lblUnitSpecifiMass.AutoSize = True
        Me.lblUnitSpecifiMass.Location = New System.Drawing.Point(321, 127)
        Me.lblUnitSpecifiMass.Name = "lblUnitSpecifiMass"
        Me.lblUnitSpecifiMass.Size = New System.Drawing.Size(24, 13)
        Me.lblUnitSpecifiMass.TabIndex = 12
        Me.lblUnitSpecifiMass.Text = "unit"
        '
        'txtSpecificMass
        '
        Me.txtSpecificMass.BackColor = System.Drawing.SystemColors.Window
        Me.txtSpecificMass.Location = New System.Drawing.Point(209, 123)
        Me.txtSpecificMass.Name = "txtSpecificMass"
        Me.txtSpecificMass.Size = New System.Drawing.Size(100, 20)
        Me.txtSpecificMass.TabIndex = 11
        '
        'lblSpecificMass
        '
        Me.lblSpecificMass.AutoSize = True
        Me.lblSpecificMass.Location = New System.Drawing.Point(24, 123)
        Me.lblSpecificMass.Name = "lblSpecificMass"
        Me.lblSpecificMass.Size = New System.Drawing.Size(80, 13)
        Me.lblSpecificMass.TabIndex = 10
        Me.lblSpecificMass.Text = "lblSpecificMass"
        '
        'txtModulusOfRigidity
        '
        Me.txtModulusOfRigidity.BackColor = System.Drawing.SystemColors.Window
        Me.txtModulusOfRigidity.Location = New System.Drawing.Point(210, 91)
        Me.txtModulusOfRigidity.Name = "txtModulusOfRigidity"
        Me.txtModulusOfRigidity.Size = New System.Drawing.Size(100, 20)
        Me.txtModulusOfRigidity.TabIndex = 9
        '
        'lblModulusOfRigidity
        '
        Me.lblModulusOfRigidity.AutoSize = True
        Me.lblModulusOfRigidity.Location = New System.Drawing.Point(24, 91)
        Me.lblModulusOfRigidity.Name = "lblModulusOfRigidity"
        Me.lblModulusOfRigidity.Size = New System.Drawing.Size(102, 13)
        Me.lblModulusOfRigidity.TabIndex = 8
        Me.lblModulusOfRigidity.Text = "lblModulusOfRigidity"
        '
        'txtModulusOFElasticity
        '
        Me.txtModulusOFElasticity.BackColor = System.Drawing.SystemColors.Window
        Me.txtModulusOFElasticity.Location = New System.Drawing.Point(210, 59)
        Me.txtModulusOFElasticity.Name = "txtModulusOFElasticity"
        Me.txtModulusOFElasticity.Size = New System.Drawing.Size(100, 20)
        Me.txtModulusOFElasticity.TabIndex = 7
        '
        'lblModulusOfElasticity
        '
        Me.lblModulusOfElasticity.AutoSize = True
        Me.lblModulusOfElasticity.Location = New System.Drawing.Point(24, 59)
        Me.lblModulusOfElasticity.Name = "lblModulusOfElasticity"
        Me.lblModulusOfElasticity.Size = New System.Drawing.Size(109, 13)
        Me.lblModulusOfElasticity.TabIndex = 6
        Me.lblModulusOfElasticity.Text = "lblModulusOfElasticity"
        '
        'cboMaterial
        '
        Me.cboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMaterial.Location = New System.Drawing.Point(210, 14)
        Me.cboMaterial.Name = "cboMaterial"
        Me.cboMaterial.Size = New System.Drawing.Size(213, 21)
        Me.cboMaterial.TabIndex = 3
        Me.cboMaterial.TabStop = False
        '
        'lblMaterial
        '
        Me.lblMaterial.AutoSize = True
        Me.lblMaterial.Location = New System.Drawing.Point(24, 16)
        Me.lblMaterial.Name = "lblMaterial"
        Me.lblMaterial.Size = New System.Drawing.Size(54, 13)
        Me.lblMaterial.TabIndex = 2
        Me.lblMaterial.Text = "lblMaterial"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(361, 177)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(276, 177)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 25)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "btnOK"
        '
        'frmMaterial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 208)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMaterial"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMaterial"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
