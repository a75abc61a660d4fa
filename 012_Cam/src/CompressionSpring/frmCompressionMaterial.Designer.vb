Namespace CompressionSpring
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompressionMaterial
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtTensileStrength = New System.Windows.Forms.TextBox()
        Me.txtDensity = New System.Windows.Forms.TextBox()
        Me.txtModulusOfElasticity = New System.Windows.Forms.TextBox()
        Me.cboSelectMaterial = New System.Windows.Forms.ComboBox()
        Me.lblTensileStrengthUnit = New System.Windows.Forms.Label()
        Me.lblTensileStrength = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lblModEleUnit = New System.Windows.Forms.Label()
        Me.lblDensityUnit = New System.Windows.Forms.Label()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.Transparent
        Me.Frame1.Controls.Add(Me.txtTensileStrength)
        Me.Frame1.Controls.Add(Me.txtDensity)
        Me.Frame1.Controls.Add(Me.txtModulusOfElasticity)
        Me.Frame1.Controls.Add(Me.cboSelectMaterial)
        Me.Frame1.Controls.Add(Me.lblTensileStrengthUnit)
        Me.Frame1.Controls.Add(Me.lblTensileStrength)
        Me.Frame1.Controls.Add(Me.lbl2)
        Me.Frame1.Controls.Add(Me.lbl3)
        Me.Frame1.Controls.Add(Me.lblModEleUnit)
        Me.Frame1.Controls.Add(Me.lblDensityUnit)
        Me.Frame1.Controls.Add(Me.lblMaterial)
        Me.Frame1.Location = New System.Drawing.Point(15, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(465, 145)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.FlatStyle = FlatStyle.System
        '
        'txtTensileStrength
        '
        Me.txtTensileStrength.BackColor = System.Drawing.SystemColors.Window
        Me.txtTensileStrength.Location = New System.Drawing.Point(318, 113)
        Me.txtTensileStrength.MaxLength = 0
        Me.txtTensileStrength.Name = "txtTensileStrength"
        Me.txtTensileStrength.ReadOnly = True
        Me.txtTensileStrength.Size = New System.Drawing.Size(80, 20)
        Me.txtTensileStrength.TabIndex = 4
        Me.txtTensileStrength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDensity
        '
        Me.txtDensity.BackColor = System.Drawing.SystemColors.Window
        Me.txtDensity.Location = New System.Drawing.Point(318, 86)
        Me.txtDensity.MaxLength = 0
        Me.txtDensity.Name = "txtDensity"
        Me.txtDensity.ReadOnly = True
        Me.txtDensity.Size = New System.Drawing.Size(80, 20)
        Me.txtDensity.TabIndex = 3
        Me.txtDensity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtModulusOfElasticity
        '
        Me.txtModulusOfElasticity.BackColor = System.Drawing.SystemColors.Window
        Me.txtModulusOfElasticity.Location = New System.Drawing.Point(318, 59)
        Me.txtModulusOfElasticity.MaxLength = 0
        Me.txtModulusOfElasticity.Name = "txtModulusOfElasticity"
        Me.txtModulusOfElasticity.ReadOnly = True
        Me.txtModulusOfElasticity.Size = New System.Drawing.Size(80, 20)
        Me.txtModulusOfElasticity.TabIndex = 2
        Me.txtModulusOfElasticity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboSelectMaterial
        '
        Me.cboSelectMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectMaterial.Location = New System.Drawing.Point(95, 24)
        Me.cboSelectMaterial.Name = "cboSelectMaterial"
        Me.cboSelectMaterial.Size = New System.Drawing.Size(364, 21)
        Me.cboSelectMaterial.TabIndex = 1
        '
        'lblTensileStrengthUnit
        '
        Me.lblTensileStrengthUnit.AutoSize = True
        Me.lblTensileStrengthUnit.Location = New System.Drawing.Point(407, 117)
        Me.lblTensileStrengthUnit.Name = "lblTensileStrengthUnit"
        Me.lblTensileStrengthUnit.Size = New System.Drawing.Size(13, 13)
        Me.lblTensileStrengthUnit.TabIndex = 13
        Me.lblTensileStrengthUnit.Text = "?"
        '
        'lblTensileStrength
        '
        Me.lblTensileStrength.AutoSize = True
        Me.lblTensileStrength.Location = New System.Drawing.Point(12, 117)
        Me.lblTensileStrength.Name = "lblTensileStrength"
        Me.lblTensileStrength.Size = New System.Drawing.Size(130, 13)
        Me.lblTensileStrength.TabIndex = 12
        Me.lblTensileStrength.Text = "Allowable Torsional Stress"
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Location = New System.Drawing.Point(12, 63)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(106, 13)
        Me.lbl2.TabIndex = 10
        Me.lbl2.Text = "Modulus of Elasticity "
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.Location = New System.Drawing.Point(12, 90)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(42, 13)
        Me.lbl3.TabIndex = 9
        Me.lbl3.Text = "Density"
        '
        'lblModEleUnit
        '
        Me.lblModEleUnit.AutoSize = True
        Me.lblModEleUnit.Location = New System.Drawing.Point(407, 63)
        Me.lblModEleUnit.Name = "lblModEleUnit"
        Me.lblModEleUnit.Size = New System.Drawing.Size(13, 13)
        Me.lblModEleUnit.TabIndex = 8
        Me.lblModEleUnit.Text = "?"
        '
        'lblDensityUnit
        '
        Me.lblDensityUnit.AutoSize = True
        Me.lblDensityUnit.Location = New System.Drawing.Point(407, 90)
        Me.lblDensityUnit.Name = "lblDensityUnit"
        Me.lblDensityUnit.Size = New System.Drawing.Size(13, 13)
        Me.lblDensityUnit.TabIndex = 7
        Me.lblDensityUnit.Text = "?"
        '
        'lblMaterial
        '
        Me.lblMaterial.AutoSize = True
        Me.lblMaterial.Location = New System.Drawing.Point(12, 24)
        Me.lblMaterial.Name = "lblMaterial"
        Me.lblMaterial.Size = New System.Drawing.Size(44, 13)
        Me.lblMaterial.TabIndex = 6
        Me.lblMaterial.Text = "Material"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(401, 159)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 6
        Me.btnHelp.Text = "btnHelp"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(316, 159)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "btnOk"
        '
        'frmCompressionMaterial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 192)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompressionMaterial"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCompressionMaterial"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTensileStrength As System.Windows.Forms.TextBox
    Friend WithEvents txtDensity As System.Windows.Forms.TextBox
    Friend WithEvents txtModulusOfElasticity As System.Windows.Forms.TextBox
    Friend WithEvents cboSelectMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblTensileStrengthUnit As System.Windows.Forms.Label
    Friend WithEvents lblTensileStrength As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lblModEleUnit As System.Windows.Forms.Label
    Friend WithEvents lblDensityUnit As System.Windows.Forms.Label
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
#End Region
End Class
End Namespace
