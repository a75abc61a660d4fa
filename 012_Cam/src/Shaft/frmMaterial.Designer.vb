Namespace Shaft
Partial Class frmMaterial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents groupMaterial As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSelectMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblModulusofElasticity As System.Windows.Forms.Label
    Friend WithEvents lblModulusofRigidity As System.Windows.Forms.Label
    Friend WithEvents lblSpecificMass As System.Windows.Forms.Label
    Friend WithEvents lblUnitModofElas As System.Windows.Forms.Label
    Friend WithEvents lblModRigidity As System.Windows.Forms.Label
    Friend WithEvents lblUnitSpMass As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents txtModElasShaft As System.Windows.Forms.TextBox
    Friend WithEvents txtModRigidity As System.Windows.Forms.TextBox
    Friend WithEvents txtSpMassShaft As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupMaterial = New System.Windows.Forms.GroupBox()
        Me.lblUnitSpMass = New System.Windows.Forms.Label()
        Me.lblModRigidity = New System.Windows.Forms.Label()
        Me.lblUnitModofElas = New System.Windows.Forms.Label()
        Me.txtSpMassShaft = New System.Windows.Forms.TextBox()
        Me.txtModRigidity = New System.Windows.Forms.TextBox()
        Me.txtModElasShaft = New System.Windows.Forms.TextBox()
        Me.lblSpecificMass = New System.Windows.Forms.Label()
        Me.lblModulusofRigidity = New System.Windows.Forms.Label()
        Me.lblModulusofElasticity = New System.Windows.Forms.Label()
        Me.cmbSelectMaterial = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.groupMaterial.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupMaterial
        '
        Me.groupMaterial.Controls.Add(Me.lblUnitSpMass)
        Me.groupMaterial.Controls.Add(Me.lblModRigidity)
        Me.groupMaterial.Controls.Add(Me.lblUnitModofElas)
        Me.groupMaterial.Controls.Add(Me.txtSpMassShaft)
        Me.groupMaterial.Controls.Add(Me.txtModRigidity)
        Me.groupMaterial.Controls.Add(Me.txtModElasShaft)
        Me.groupMaterial.Controls.Add(Me.lblSpecificMass)
        Me.groupMaterial.Controls.Add(Me.lblModulusofRigidity)
        Me.groupMaterial.Controls.Add(Me.lblModulusofElasticity)
        Me.groupMaterial.Controls.Add(Me.cmbSelectMaterial)
        Me.groupMaterial.Location = New System.Drawing.Point(8, 8)
        Me.groupMaterial.Name = "groupMaterial"
        Me.groupMaterial.Size = New System.Drawing.Size(432, 156)
        Me.groupMaterial.TabIndex = 0
        Me.groupMaterial.TabStop = False
        Me.groupMaterial.Text = "groupMaterial"
        Me.groupMaterial.FlatStyle = Global.System.Windows.Forms.FlatStyle.System
        '
        'lblUnitSpMass
        '
        Me.lblUnitSpMass.AutoSize = True
        Me.lblUnitSpMass.Location = New System.Drawing.Point(368, 120)
        Me.lblUnitSpMass.Name = "lblUnitSpMass"
        Me.lblUnitSpMass.Size = New System.Drawing.Size(44, 13)
        Me.lblUnitSpMass.TabIndex = 9
        Me.lblUnitSpMass.Text = "kg/m^3"
        '
        'lblModRigidity
        '
        Me.lblModRigidity.AutoSize = True
        Me.lblModRigidity.Location = New System.Drawing.Point(368, 88)
        Me.lblModRigidity.Name = "lblModRigidity"
        Me.lblModRigidity.Size = New System.Drawing.Size(44, 13)
        Me.lblModRigidity.TabIndex = 8
        Me.lblModRigidity.Text = "kg/m^3"
        '
        'lblUnitModofElas
        '
        Me.lblUnitModofElas.AutoSize = True
        Me.lblUnitModofElas.Location = New System.Drawing.Point(368, 63)
        Me.lblUnitModofElas.Name = "lblUnitModofElas"
        Me.lblUnitModofElas.Size = New System.Drawing.Size(40, 13)
        Me.lblUnitModofElas.TabIndex = 7
        Me.lblUnitModofElas.Text = "N/m^2"
        '
        'txtSpMassShaft
        '
        Me.txtSpMassShaft.Location = New System.Drawing.Point(260, 122)
        Me.txtSpMassShaft.Name = "txtSpMassShaft"
        Me.txtSpMassShaft.Size = New System.Drawing.Size(100, 20)
        Me.txtSpMassShaft.TabIndex = 6
        Me.txtSpMassShaft.Text = "TextBox3"
        '
        'txtModRigidity
        '
        Me.txtModRigidity.Location = New System.Drawing.Point(260, 92)
        Me.txtModRigidity.Name = "txtModRigidity"
        Me.txtModRigidity.Size = New System.Drawing.Size(100, 20)
        Me.txtModRigidity.TabIndex = 5
        Me.txtModRigidity.Text = "TextBox2"
        '
        'txtModElasShaft
        '
        Me.txtModElasShaft.Location = New System.Drawing.Point(260, 58)
        Me.txtModElasShaft.Name = "txtModElasShaft"
        Me.txtModElasShaft.Size = New System.Drawing.Size(100, 20)
        Me.txtModElasShaft.TabIndex = 4
        Me.txtModElasShaft.Text = "TextBox1"
        '
        'lblSpecificMass
        '
        Me.lblSpecificMass.AutoSize = True
        Me.lblSpecificMass.Location = New System.Drawing.Point(19, 122)
        Me.lblSpecificMass.Name = "lblSpecificMass"
        Me.lblSpecificMass.Size = New System.Drawing.Size(39, 13)
        Me.lblSpecificMass.TabIndex = 3
        Me.lblSpecificMass.Text = "Label3"
        '
        'lblModulusofRigidity
        '
        Me.lblModulusofRigidity.AutoSize = True
        Me.lblModulusofRigidity.Location = New System.Drawing.Point(19, 91)
        Me.lblModulusofRigidity.Name = "lblModulusofRigidity"
        Me.lblModulusofRigidity.Size = New System.Drawing.Size(39, 13)
        Me.lblModulusofRigidity.TabIndex = 2
        Me.lblModulusofRigidity.Text = "Label2"
        '
        'lblModulusofElasticity
        '
        Me.lblModulusofElasticity.AutoSize = True
        Me.lblModulusofElasticity.Location = New System.Drawing.Point(19, 62)
        Me.lblModulusofElasticity.Name = "lblModulusofElasticity"
        Me.lblModulusofElasticity.Size = New System.Drawing.Size(39, 13)
        Me.lblModulusofElasticity.TabIndex = 1
        Me.lblModulusofElasticity.Text = "Label1"
        '
        'cmbSelectMaterial
        '
        Me.cmbSelectMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectMaterial.Location = New System.Drawing.Point(15, 23)
        Me.cmbSelectMaterial.Name = "cmbSelectMaterial"
        Me.cmbSelectMaterial.Size = New System.Drawing.Size(345, 21)
        Me.cmbSelectMaterial.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(276, 176)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "btnOK"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(365, 176)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "btnHelp"
        '
        'frmMaterial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 207)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.groupMaterial)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMaterial"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMaterial"
        Me.groupMaterial.ResumeLayout(False)
        Me.groupMaterial.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
