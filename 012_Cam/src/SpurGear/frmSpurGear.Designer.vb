Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpurGear))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnMaterial = New System.Windows.Forms.Button()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.groupBoxDesignPara = New System.Windows.Forms.GroupBox()
        Me.groupBoxDesignPara2 = New System.Windows.Forms.GroupBox()
        Me.SEList2 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupBoxDesignPara1 = New System.Windows.Forms.GroupBox()
        Me.SEList1 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnAdvanced = New System.Windows.Forms.Button()
        Me.frmCalculationResults = New System.Windows.Forms.GroupBox()
        Me.GroupBoxForces = New System.Windows.Forms.GroupBox()
        Me.SELForces = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnDisplayFailuerForm = New System.Windows.Forms.Button()
        Me.txtStrengthCheck = New System.Windows.Forms.TextBox()
        Me.lblStrengthCheck = New System.Windows.Forms.Label()
        Me.SELStrengthCheck = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.frmGeneralResults = New System.Windows.Forms.GroupBox()
        Me.SELGeneralResults = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBoxBasicDimensions = New System.Windows.Forms.GroupBox()
        Me.SELBasicDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.Image2 = New System.Windows.Forms.PictureBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.groupBoxDesignPara.SuspendLayout()
        Me.groupBoxDesignPara2.SuspendLayout()
        CType(Me.SEList2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBoxDesignPara1.SuspendLayout()
        CType(Me.SEList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.frmCalculationResults.SuspendLayout()
        Me.GroupBoxForces.SuspendLayout()
        CType(Me.SELForces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SELStrengthCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmGeneralResults.SuspendLayout()
        CType(Me.SELGeneralResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBoxBasicDimensions.SuspendLayout()
        CType(Me.SELBasicDimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 11)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 471)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnMaterial)
        Me.TabPage1.Controls.Add(Me.btnOptions)
        Me.TabPage1.Controls.Add(Me.groupBoxDesignPara)
        Me.TabPage1.Controls.Add(Me.Image1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(672, 445)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnMaterial
        '
        Me.btnMaterial.Location = New System.Drawing.Point(561, 414)
        Me.btnMaterial.Name = "btnMaterial"
        Me.btnMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnMaterial.TabIndex = 9
        Me.btnMaterial.Text = "Button1"
        Me.btnMaterial.UseVisualStyleBackColor = True
        '
        'btnOptions
        '
        Me.btnOptions.Location = New System.Drawing.Point(452, 414)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(103, 25)
        Me.btnOptions.TabIndex = 8
        Me.btnOptions.Text = "Button1"
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'groupBoxDesignPara
        '
        Me.groupBoxDesignPara.BackColor = System.Drawing.SystemColors.Control
        Me.groupBoxDesignPara.Controls.Add(Me.groupBoxDesignPara2)
        Me.groupBoxDesignPara.Controls.Add(Me.groupBoxDesignPara1)
        Me.groupBoxDesignPara.Location = New System.Drawing.Point(9, 168)
        Me.groupBoxDesignPara.Name = "groupBoxDesignPara"
        Me.groupBoxDesignPara.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupBoxDesignPara.Size = New System.Drawing.Size(656, 241)
        Me.groupBoxDesignPara.TabIndex = 4
        Me.groupBoxDesignPara.TabStop = False
        Me.groupBoxDesignPara.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'groupBoxDesignPara2
        '
        Me.groupBoxDesignPara2.Controls.Add(Me.SEList2)
        Me.groupBoxDesignPara2.Location = New System.Drawing.Point(339, 11)
        Me.groupBoxDesignPara2.Name = "groupBoxDesignPara2"
        Me.groupBoxDesignPara2.Size = New System.Drawing.Size(311, 223)
        Me.groupBoxDesignPara2.TabIndex = 7
        Me.groupBoxDesignPara2.TabStop = False
        Me.groupBoxDesignPara2.Text = "GroupBox2"
        Me.groupBoxDesignPara2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SEList2
        '
        Me.SEList2.Enabled = True
        Me.SEList2.Location = New System.Drawing.Point(11, 20)
        Me.SEList2.Name = "SEList2"
        Me.SEList2.OcxState = CType(resources.GetObject("SEList2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEList2.Size = New System.Drawing.Size(294, 193)
        Me.SEList2.TabIndex = 7
        '
        'groupBoxDesignPara1
        '
        Me.groupBoxDesignPara1.Controls.Add(Me.SEList1)
        Me.groupBoxDesignPara1.Location = New System.Drawing.Point(12, 11)
        Me.groupBoxDesignPara1.Name = "groupBoxDesignPara1"
        Me.groupBoxDesignPara1.Size = New System.Drawing.Size(311, 223)
        Me.groupBoxDesignPara1.TabIndex = 6
        Me.groupBoxDesignPara1.TabStop = False
        Me.groupBoxDesignPara1.Text = "GroupBox1"
        Me.groupBoxDesignPara1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SEList1
        '
        Me.SEList1.Enabled = True
        Me.SEList1.Location = New System.Drawing.Point(11, 20)
        Me.SEList1.Name = "SEList1"
        Me.SEList1.OcxState = CType(resources.GetObject("SEList1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEList1.Size = New System.Drawing.Size(294, 193)
        Me.SEList1.TabIndex = 6
        '
        'Image1
        '
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(8, 8)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(656, 153)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 29
        Me.Image1.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnAdvanced)
        Me.TabPage2.Controls.Add(Me.frmCalculationResults)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(672, 445)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnAdvanced
        '
        Me.btnAdvanced.Location = New System.Drawing.Point(555, 414)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(111, 24)
        Me.btnAdvanced.TabIndex = 14
        Me.btnAdvanced.Text = "Button1"
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'frmCalculationResults
        '
        Me.frmCalculationResults.Controls.Add(Me.GroupBoxForces)
        Me.frmCalculationResults.Controls.Add(Me.GroupBox1)
        Me.frmCalculationResults.Controls.Add(Me.frmGeneralResults)
        Me.frmCalculationResults.Location = New System.Drawing.Point(8, 8)
        Me.frmCalculationResults.Name = "frmCalculationResults"
        Me.frmCalculationResults.Size = New System.Drawing.Size(656, 400)
        Me.frmCalculationResults.TabIndex = 0
        Me.frmCalculationResults.TabStop = False
        Me.frmCalculationResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'GroupBoxForces
        '
        Me.GroupBoxForces.Controls.Add(Me.SELForces)
        Me.GroupBoxForces.Location = New System.Drawing.Point(339, 185)
        Me.GroupBoxForces.Name = "GroupBoxForces"
        Me.GroupBoxForces.Size = New System.Drawing.Size(311, 209)
        Me.GroupBoxForces.TabIndex = 13
        Me.GroupBoxForces.TabStop = False
        Me.GroupBoxForces.Text = "GroupBox2"
        Me.GroupBoxForces.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELForces
        '
        Me.SELForces.Enabled = True
        Me.SELForces.Location = New System.Drawing.Point(14, 25)
        Me.SELForces.Name = "SELForces"
        Me.SELForces.OcxState = CType(resources.GetObject("SELForces.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELForces.Size = New System.Drawing.Size(288, 172)
        Me.SELForces.TabIndex = 13
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnDisplayFailuerForm)
        Me.GroupBox1.Controls.Add(Me.txtStrengthCheck)
        Me.GroupBox1.Controls.Add(Me.lblStrengthCheck)
        Me.GroupBox1.Controls.Add(Me.SELStrengthCheck)
        Me.GroupBox1.Location = New System.Drawing.Point(339, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(311, 170)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'btnDisplayFailuerForm
        '
        Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(281, 12)
        Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
        Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(24, 24)
        Me.btnDisplayFailuerForm.TabIndex = 11
        Me.btnDisplayFailuerForm.Text = "?"
        '
        'txtStrengthCheck
        '
        Me.txtStrengthCheck.AcceptsReturn = True
        Me.txtStrengthCheck.ForeColor = System.Drawing.Color.White
        Me.txtStrengthCheck.BackColor = System.Drawing.Color.White
        Me.txtStrengthCheck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStrengthCheck.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStrengthCheck.Location = New System.Drawing.Point(170, 14)
        Me.txtStrengthCheck.MaxLength = 0
        Me.txtStrengthCheck.Name = "txtStrengthCheck"
        Me.txtStrengthCheck.ReadOnly = True
        Me.txtStrengthCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStrengthCheck.Size = New System.Drawing.Size(105, 20)
        Me.txtStrengthCheck.TabIndex = 26
        Me.txtStrengthCheck.TabStop = False
        Me.txtStrengthCheck.Text = "T"
        Me.txtStrengthCheck.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStrengthCheck
        '
        Me.lblStrengthCheck.AutoSize = True
        Me.lblStrengthCheck.BackColor = System.Drawing.SystemColors.Control
        Me.lblStrengthCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStrengthCheck.Location = New System.Drawing.Point(11, 20)
        Me.lblStrengthCheck.Name = "lblStrengthCheck"
        Me.lblStrengthCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStrengthCheck.Size = New System.Drawing.Size(81, 13)
        Me.lblStrengthCheck.TabIndex = 25
        Me.lblStrengthCheck.Text = "Strength Check"
        '
        'SELStrengthCheck
        '
        Me.SELStrengthCheck.Enabled = True
        Me.SELStrengthCheck.Location = New System.Drawing.Point(14, 56)
        Me.SELStrengthCheck.Name = "SELStrengthCheck"
        Me.SELStrengthCheck.OcxState = CType(resources.GetObject("SELStrengthCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELStrengthCheck.Size = New System.Drawing.Size(288, 108)
        Me.SELStrengthCheck.TabIndex = 12
        '
        'frmGeneralResults
        '
        Me.frmGeneralResults.Controls.Add(Me.SELGeneralResults)
        Me.frmGeneralResults.Location = New System.Drawing.Point(12, 11)
        Me.frmGeneralResults.Name = "frmGeneralResults"
        Me.frmGeneralResults.Size = New System.Drawing.Size(311, 383)
        Me.frmGeneralResults.TabIndex = 10
        Me.frmGeneralResults.TabStop = False
        Me.frmGeneralResults.Text = "GroupBox1"
        Me.frmGeneralResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELGeneralResults
        '
        Me.SELGeneralResults.Enabled = True
        Me.SELGeneralResults.Location = New System.Drawing.Point(10, 31)
        Me.SELGeneralResults.Name = "SELGeneralResults"
        Me.SELGeneralResults.OcxState = CType(resources.GetObject("SELGeneralResults.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELGeneralResults.Size = New System.Drawing.Size(294, 340)
        Me.SELGeneralResults.TabIndex = 10
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBoxBasicDimensions)
        Me.TabPage3.Controls.Add(Me.Image2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(672, 445)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBoxBasicDimensions
        '
        Me.GroupBoxBasicDimensions.Controls.Add(Me.SELBasicDimensions)
        Me.GroupBoxBasicDimensions.Location = New System.Drawing.Point(9, 168)
        Me.GroupBoxBasicDimensions.Name = "GroupBoxBasicDimensions"
        Me.GroupBoxBasicDimensions.Size = New System.Drawing.Size(656, 268)
        Me.GroupBoxBasicDimensions.TabIndex = 15
        Me.GroupBoxBasicDimensions.TabStop = False
        Me.GroupBoxBasicDimensions.Text = "GroupBox1"
        Me.GroupBoxBasicDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELBasicDimensions
        '
        Me.SELBasicDimensions.Enabled = True
        Me.SELBasicDimensions.Location = New System.Drawing.Point(13, 19)
        Me.SELBasicDimensions.Name = "SELBasicDimensions"
        Me.SELBasicDimensions.OcxState = CType(resources.GetObject("SELBasicDimensions.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELBasicDimensions.Size = New System.Drawing.Size(627, 244)
        Me.SELBasicDimensions.TabIndex = 15
        '
        'Image2
        '
        Me.Image2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(8, 8)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(656, 153)
        Me.Image2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image2.TabIndex = 27
        Me.Image2.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(606, 488)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(436, 488)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(351, 488)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(266, 488)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(521, 488)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmSpurGear
        '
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
        Me.Name = "frmSpurGear"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSpurGear"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.groupBoxDesignPara.ResumeLayout(False)
        Me.groupBoxDesignPara2.ResumeLayout(False)
        CType(Me.SEList2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBoxDesignPara1.ResumeLayout(False)
        CType(Me.SEList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.frmCalculationResults.ResumeLayout(False)
        Me.GroupBoxForces.ResumeLayout(False)
        CType(Me.SELForces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.SELStrengthCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmGeneralResults.ResumeLayout(False)
        CType(Me.SELGeneralResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBoxBasicDimensions.ResumeLayout(False)
        CType(Me.SELBasicDimensions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

End Sub
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents groupBoxDesignPara As System.Windows.Forms.GroupBox
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Friend WithEvents groupBoxDesignPara1 As System.Windows.Forms.GroupBox
	Friend WithEvents groupBoxDesignPara2 As System.Windows.Forms.GroupBox
	Friend WithEvents SEList2 As AxSELISTCTRLXLib.AxSEListCtrlX
	Friend WithEvents SEList1 As AxSELISTCTRLXLib.AxSEListCtrlX
	Friend WithEvents frmCalculationResults As System.Windows.Forms.GroupBox
	Friend WithEvents frmGeneralResults As System.Windows.Forms.GroupBox
	Friend WithEvents SELGeneralResults As AxSELISTCTRLXLib.AxSEListCtrlX
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents SELStrengthCheck As AxSELISTCTRLXLib.AxSEListCtrlX
    Public WithEvents txtStrengthCheck As System.Windows.Forms.TextBox
    Public WithEvents lblStrengthCheck As System.Windows.Forms.Label
    Friend WithEvents GroupBoxForces As System.Windows.Forms.GroupBox
    Friend WithEvents SELForces As AxSELISTCTRLXLib.AxSEListCtrlX
    Public WithEvents Image2 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBoxBasicDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents SELBasicDimensions As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents btnMaterial As System.Windows.Forms.Button
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents btnDisplayFailuerForm As System.Windows.Forms.Button
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
#End Region 
End Class
End Namespace
