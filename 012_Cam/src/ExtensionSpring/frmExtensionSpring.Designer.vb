Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExtensionSpring))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnMaterial = New System.Windows.Forms.Button()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.frmGeneralParameters = New System.Windows.Forms.GroupBox()
        Me.SELGeneralParameters = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.frmDefelctionConstraints = New System.Windows.Forms.GroupBox()
        Me.optionDeflection_1 = New System.Windows.Forms.RadioButton()
        Me.optionDeflection_0 = New System.Windows.Forms.RadioButton()
        Me.chkDeflectionConstraints = New System.Windows.Forms.CheckBox()
        Me.frmdiameterConstraints = New System.Windows.Forms.GroupBox()
        Me.optionSpringDiameter_1 = New System.Windows.Forms.RadioButton()
        Me.optionSpringDiameter_0 = New System.Windows.Forms.RadioButton()
        Me.chkDiamterCostraints = New System.Windows.Forms.CheckBox()
        Me.frmInputDimensions = New System.Windows.Forms.GroupBox()
        Me.SELInputDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.ImageDesignParameters = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.frmOutput1 = New System.Windows.Forms.GroupBox()
        Me.SELStrengths = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.btnDisplayFailuerForm = New System.Windows.Forms.Button()
        Me.txtStrengthCheck = New System.Windows.Forms.TextBox()
        Me.lblStrengthCheck = New System.Windows.Forms.Label()
        Me.frameResultDimensions = New System.Windows.Forms.GroupBox()
        Me.SELResultDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.lblDimensions = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.PictureBox()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.frmGeneralParameters.SuspendLayout()
        CType(Me.SELGeneralParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmDefelctionConstraints.SuspendLayout()
        Me.frmdiameterConstraints.SuspendLayout()
        Me.frmInputDimensions.SuspendLayout()
        CType(Me.SELInputDimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageDesignParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.frmOutput1.SuspendLayout()
        CType(Me.SELStrengths, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameResultDimensions.SuspendLayout()
        CType(Me.SELResultDimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(9, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 471)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnMaterial)
        Me.TabPage1.Controls.Add(Me.btnOptions)
        Me.TabPage1.Controls.Add(Me.Frame1)
        Me.TabPage1.Controls.Add(Me.ImageDesignParameters)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(672, 445)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "DesignParameters"
        '
        'btnMaterial
        '
        Me.btnMaterial.Location = New System.Drawing.Point(561, 414)
        Me.btnMaterial.Name = "btnMaterial"
        Me.btnMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnMaterial.TabIndex = 15
        Me.btnMaterial.Text = "btnMaterial"
        Me.btnMaterial.UseVisualStyleBackColor = True
        '
        'btnOptions
        '
        Me.btnOptions.Location = New System.Drawing.Point(452, 414)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(103, 25)
        Me.btnOptions.TabIndex = 14
        Me.btnOptions.Text = "btnOptions"
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.frmGeneralParameters)
        Me.Frame1.Controls.Add(Me.frmDefelctionConstraints)
        Me.Frame1.Controls.Add(Me.frmdiameterConstraints)
        Me.Frame1.Controls.Add(Me.frmInputDimensions)
        Me.Frame1.Location = New System.Drawing.Point(9, 168)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(656, 241)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'frmGeneralParameters
        '
        Me.frmGeneralParameters.Controls.Add(Me.SELGeneralParameters)
        Me.frmGeneralParameters.Location = New System.Drawing.Point(296, 93)
        Me.frmGeneralParameters.Name = "frmGeneralParameters"
        Me.frmGeneralParameters.Size = New System.Drawing.Size(354, 137)
        Me.frmGeneralParameters.TabIndex = 13
        Me.frmGeneralParameters.TabStop = False
        Me.frmGeneralParameters.Text = "frmGeneralParameters"
        Me.frmGeneralParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELGeneralParameters
        '
        Me.SELGeneralParameters.Enabled = True
        Me.SELGeneralParameters.Location = New System.Drawing.Point(10, 19)
        Me.SELGeneralParameters.Name = "SELGeneralParameters"
        Me.SELGeneralParameters.OcxState = CType(resources.GetObject("SELGeneralParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELGeneralParameters.Size = New System.Drawing.Size(338, 108)
        Me.SELGeneralParameters.TabIndex = 13
        '
        'frmDefelctionConstraints
        '
        Me.frmDefelctionConstraints.Controls.Add(Me.optionDeflection_1)
        Me.frmDefelctionConstraints.Controls.Add(Me.optionDeflection_0)
        Me.frmDefelctionConstraints.Controls.Add(Me.chkDeflectionConstraints)
        Me.frmDefelctionConstraints.Location = New System.Drawing.Point(478, 10)
        Me.frmDefelctionConstraints.Name = "frmDefelctionConstraints"
        Me.frmDefelctionConstraints.Size = New System.Drawing.Size(173, 80)
        Me.frmDefelctionConstraints.TabIndex = 10
        Me.frmDefelctionConstraints.TabStop = False
        Me.frmDefelctionConstraints.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionDeflection_1
        '
        Me.optionDeflection_1.Location = New System.Drawing.Point(4, 57)
        Me.optionDeflection_1.Name = "optionDeflection_1"
        Me.optionDeflection_1.Size = New System.Drawing.Size(165, 18)
        Me.optionDeflection_1.TabIndex = 12
        Me.optionDeflection_1.Text = "optionDeflection_1"
        '
        'optionDeflection_0
        '
        Me.optionDeflection_0.Location = New System.Drawing.Point(4, 35)
        Me.optionDeflection_0.Name = "optionDeflection_0"
        Me.optionDeflection_0.Size = New System.Drawing.Size(165, 17)
        Me.optionDeflection_0.TabIndex = 11
        Me.optionDeflection_0.TabStop = True
        Me.optionDeflection_0.Text = "optionDeflection_0"
        '
        'chkDeflectionConstraints
        '
        Me.chkDeflectionConstraints.Location = New System.Drawing.Point(4, 12)
        Me.chkDeflectionConstraints.Name = "chkDeflectionConstraints"
        Me.chkDeflectionConstraints.Size = New System.Drawing.Size(165, 17)
        Me.chkDeflectionConstraints.TabIndex = 10
        Me.chkDeflectionConstraints.Text = "chkDeflectionConstraints"
        '
        'frmdiameterConstraints
        '
        Me.frmdiameterConstraints.Controls.Add(Me.optionSpringDiameter_1)
        Me.frmdiameterConstraints.Controls.Add(Me.optionSpringDiameter_0)
        Me.frmdiameterConstraints.Controls.Add(Me.chkDiamterCostraints)
        Me.frmdiameterConstraints.Location = New System.Drawing.Point(296, 10)
        Me.frmdiameterConstraints.Name = "frmdiameterConstraints"
        Me.frmdiameterConstraints.Size = New System.Drawing.Size(178, 80)
        Me.frmdiameterConstraints.TabIndex = 7
        Me.frmdiameterConstraints.TabStop = False
        Me.frmdiameterConstraints.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionSpringDiameter_1
        '
        Me.optionSpringDiameter_1.Location = New System.Drawing.Point(4, 57)
        Me.optionSpringDiameter_1.Name = "optionSpringDiameter_1"
        Me.optionSpringDiameter_1.Size = New System.Drawing.Size(170, 18)
        Me.optionSpringDiameter_1.TabIndex = 9
        Me.optionSpringDiameter_1.Text = "optionSpringDiameter_1"
        '
        'optionSpringDiameter_0
        '
        Me.optionSpringDiameter_0.Location = New System.Drawing.Point(4, 35)
        Me.optionSpringDiameter_0.Name = "optionSpringDiameter_0"
        Me.optionSpringDiameter_0.Size = New System.Drawing.Size(170, 17)
        Me.optionSpringDiameter_0.TabIndex = 8
        Me.optionSpringDiameter_0.TabStop = True
        Me.optionSpringDiameter_0.Text = "optionSpringDiameter_0"
        '
        'chkDiamterCostraints
        '
        Me.chkDiamterCostraints.Location = New System.Drawing.Point(4, 12)
        Me.chkDiamterCostraints.Name = "chkDiamterCostraints"
        Me.chkDiamterCostraints.Size = New System.Drawing.Size(170, 17)
        Me.chkDiamterCostraints.TabIndex = 7
        Me.chkDiamterCostraints.Text = "chkDiamterCostraints"
        '
        'frmInputDimensions
        '
        Me.frmInputDimensions.Controls.Add(Me.SELInputDimensions)
        Me.frmInputDimensions.Location = New System.Drawing.Point(7, 10)
        Me.frmInputDimensions.Name = "frmInputDimensions"
        Me.frmInputDimensions.Size = New System.Drawing.Size(284, 220)
        Me.frmInputDimensions.TabIndex = 6
        Me.frmInputDimensions.TabStop = False
        Me.frmInputDimensions.Text = "frmInputDimensions"
        Me.frmInputDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELInputDimensions
        '
        Me.SELInputDimensions.Enabled = True
        Me.SELInputDimensions.Location = New System.Drawing.Point(10, 20)
        Me.SELInputDimensions.Name = "SELInputDimensions"
        Me.SELInputDimensions.OcxState = CType(resources.GetObject("SELInputDimensions.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELInputDimensions.Size = New System.Drawing.Size(268, 191)
        Me.SELInputDimensions.TabIndex = 6
        '
        'ImageDesignParameters
        '
        Me.ImageDesignParameters.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImageDesignParameters.Image = CType(resources.GetObject("ImageDesignParameters.Image"), System.Drawing.Image)
        Me.ImageDesignParameters.Location = New System.Drawing.Point(8, 8)
        Me.ImageDesignParameters.Name = "ImageDesignParameters"
        Me.ImageDesignParameters.Size = New System.Drawing.Size(656, 153)
        Me.ImageDesignParameters.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImageDesignParameters.TabIndex = 0
        Me.ImageDesignParameters.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.Frame2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(672, 445)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Calculatedresults"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.frmOutput1)
        Me.GroupBox1.Controls.Add(Me.frameResultDimensions)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 168)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(656, 268)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'frmOutput1
        '
        Me.frmOutput1.Controls.Add(Me.SELStrengths)
        Me.frmOutput1.Controls.Add(Me.btnDisplayFailuerForm)
        Me.frmOutput1.Controls.Add(Me.txtStrengthCheck)
        Me.frmOutput1.Controls.Add(Me.lblStrengthCheck)
        Me.frmOutput1.Location = New System.Drawing.Point(338, 13)
        Me.frmOutput1.Name = "frmOutput1"
        Me.frmOutput1.Size = New System.Drawing.Size(309, 242)
        Me.frmOutput1.TabIndex = 17
        Me.frmOutput1.TabStop = False
        Me.frmOutput1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELStrengths
        '
        Me.SELStrengths.Enabled = True
        Me.SELStrengths.Location = New System.Drawing.Point(9, 40)
        Me.SELStrengths.Name = "SELStrengths"
        Me.SELStrengths.OcxState = CType(resources.GetObject("SELStrengths.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELStrengths.Size = New System.Drawing.Size(294, 191)
        Me.SELStrengths.TabIndex = 18
        '
        'btnDisplayFailuerForm
        '
        Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(263, 10)
        Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
        Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(40, 24)
        Me.btnDisplayFailuerForm.TabIndex = 17
        Me.btnDisplayFailuerForm.Text = "?"
        '
        'txtStrengthCheck
        '
        Me.txtStrengthCheck.ForeColor = System.Drawing.Color.White
        Me.txtStrengthCheck.AcceptsReturn = True
        Me.txtStrengthCheck.BackColor = System.Drawing.Color.White
        Me.txtStrengthCheck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStrengthCheck.Location = New System.Drawing.Point(152, 12)
        Me.txtStrengthCheck.MaxLength = 0
        Me.txtStrengthCheck.Name = "txtStrengthCheck"
        Me.txtStrengthCheck.ReadOnly = True
        Me.txtStrengthCheck.Size = New System.Drawing.Size(105, 20)
        Me.txtStrengthCheck.TabIndex = 29
        Me.txtStrengthCheck.TabStop = False
        Me.txtStrengthCheck.Text = "T"
        Me.txtStrengthCheck.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStrengthCheck
        '
        Me.lblStrengthCheck.AutoSize = True
        Me.lblStrengthCheck.Location = New System.Drawing.Point(6, 16)
        Me.lblStrengthCheck.Name = "lblStrengthCheck"
        Me.lblStrengthCheck.Size = New System.Drawing.Size(81, 13)
        Me.lblStrengthCheck.TabIndex = 27
        Me.lblStrengthCheck.Text = "Strength Check"
        '
        'frameResultDimensions
        '
        Me.frameResultDimensions.Controls.Add(Me.SELResultDimensions)
        Me.frameResultDimensions.Controls.Add(Me.lblDimensions)
        Me.frameResultDimensions.Location = New System.Drawing.Point(12, 13)
        Me.frameResultDimensions.Name = "frameResultDimensions"
        Me.frameResultDimensions.Size = New System.Drawing.Size(309, 242)
        Me.frameResultDimensions.TabIndex = 16
        Me.frameResultDimensions.TabStop = False
        Me.frameResultDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELResultDimensions
        '
        Me.SELResultDimensions.Enabled = True
        Me.SELResultDimensions.Location = New System.Drawing.Point(12, 40)
        Me.SELResultDimensions.Name = "SELResultDimensions"
        Me.SELResultDimensions.OcxState = CType(resources.GetObject("SELResultDimensions.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELResultDimensions.Size = New System.Drawing.Size(291, 191)
        Me.SELResultDimensions.TabIndex = 16
        '
        'lblDimensions
        '
        Me.lblDimensions.AutoSize = True
        Me.lblDimensions.Location = New System.Drawing.Point(9, 12)
        Me.lblDimensions.Name = "lblDimensions"
        Me.lblDimensions.Size = New System.Drawing.Size(61, 13)
        Me.lblDimensions.TabIndex = 30
        Me.lblDimensions.Text = "Dimensions"
        '
        'Frame2
        '
        Me.Frame2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Frame2.Image = CType(resources.GetObject("Frame2.Image"), System.Drawing.Image)
        Me.Frame2.Location = New System.Drawing.Point(8, 8)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(656, 153)
        Me.Frame2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(265, 487)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(350, 487)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(435, 487)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(605, 487)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(520, 487)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'frmExtensionSpring
        '
        Me.AcceptButton = Me.btnCalculate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(696, 520)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExtensionSpring"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmExtensionSpring"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.frmGeneralParameters.ResumeLayout(False)
        CType(Me.SELGeneralParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmDefelctionConstraints.ResumeLayout(False)
        Me.frmdiameterConstraints.ResumeLayout(False)
        Me.frmInputDimensions.ResumeLayout(False)
        CType(Me.SELInputDimensions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageDesignParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.frmOutput1.ResumeLayout(False)
        Me.frmOutput1.PerformLayout()
        CType(Me.SELStrengths, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameResultDimensions.ResumeLayout(False)
        Me.frameResultDimensions.PerformLayout()
        CType(Me.SELResultDimensions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents ImageDesignParameters As System.Windows.Forms.PictureBox
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnMaterial As System.Windows.Forms.Button
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents frmInputDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents frmDefelctionConstraints As System.Windows.Forms.GroupBox
    Friend WithEvents frmdiameterConstraints As System.Windows.Forms.GroupBox
    Friend WithEvents frmGeneralParameters As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Frame2 As System.Windows.Forms.PictureBox
    Friend WithEvents frameResultDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents frmOutput1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDisplayFailuerForm As System.Windows.Forms.Button
    Public WithEvents txtStrengthCheck As System.Windows.Forms.TextBox
    Public WithEvents lblStrengthCheck As System.Windows.Forms.Label
    Public WithEvents lblDimensions As System.Windows.Forms.Label
    Friend WithEvents SELStrengths As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELResultDimensions As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELGeneralParameters As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SELInputDimensions As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents chkDeflectionConstraints As System.Windows.Forms.CheckBox
    Friend WithEvents chkDiamterCostraints As System.Windows.Forms.CheckBox
    Public WithEvents optionSpringDiameter_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optionSpringDiameter_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionDeflection_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optionDeflection_0 As System.Windows.Forms.RadioButton
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
End Class
End Namespace
