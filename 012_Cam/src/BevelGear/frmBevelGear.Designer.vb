Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBevelGear))
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.btnMaterial = New System.Windows.Forms.Button
		Me.btnOptions = New System.Windows.Forms.Button
		Me.GroupBoxDesignParameter = New System.Windows.Forms.GroupBox
		Me.frmInput2 = New System.Windows.Forms.GroupBox
		Me.SEList2 = New AxSELISTCTRLXLib.AxSEListCtrlX
		Me.frmInput1 = New System.Windows.Forms.GroupBox
		Me.SEList1 = New AxSELISTCTRLXLib.AxSEListCtrlX
		Me.Image1 = New System.Windows.Forms.PictureBox
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.btnAdvanced = New System.Windows.Forms.Button
		Me.frmCalculationResults = New System.Windows.Forms.GroupBox
		Me.GroupBoxForces = New System.Windows.Forms.GroupBox
		Me.SELForces = New AxSELISTCTRLXLib.AxSEListCtrlX
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.btnDisplayFailuerForm = New System.Windows.Forms.Button
		Me.txtStrengthCheck = New System.Windows.Forms.TextBox
		Me.lblStrengthCheck = New System.Windows.Forms.Label
		Me.SELStrengthCheck = New AxSELISTCTRLXLib.AxSEListCtrlX
		Me.frmGeneralResults = New System.Windows.Forms.GroupBox
		Me.SELGeneralResults = New AxSELISTCTRLXLib.AxSEListCtrlX
		Me.TabPage3 = New System.Windows.Forms.TabPage
		Me.GroupBoxBasicDimensions = New System.Windows.Forms.GroupBox
		Me.SELBasicDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX
		Me.Image2 = New System.Windows.Forms.PictureBox
		Me.btnHelp = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnCreate = New System.Windows.Forms.Button
		Me.btnCalculate = New System.Windows.Forms.Button
		Me.btnSaveAs = New System.Windows.Forms.Button
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.GroupBoxDesignParameter.SuspendLayout()
		Me.frmInput2.SuspendLayout()
		CType(Me.SEList2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.frmInput1.SuspendLayout()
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
		Me.TabControl1.Location = New System.Drawing.Point(9, 10)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(680, 484)
		Me.TabControl1.TabIndex = 5
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.btnMaterial)
		Me.TabPage1.Controls.Add(Me.btnOptions)
		Me.TabPage1.Controls.Add(Me.GroupBoxDesignParameter)
		Me.TabPage1.Controls.Add(Me.Image1)
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(672, 458)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "TabPage1"
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'btnMaterial
		'
		Me.btnMaterial.Location = New System.Drawing.Point(563, 427)
		Me.btnMaterial.Name = "btnMaterial"
		Me.btnMaterial.Size = New System.Drawing.Size(103, 25)
		Me.btnMaterial.TabIndex = 9
		Me.btnMaterial.Text = "Button1"
		Me.btnMaterial.UseVisualStyleBackColor = True
		'
		'btnOptions
		'
		Me.btnOptions.Location = New System.Drawing.Point(454, 427)
		Me.btnOptions.Name = "btnOptions"
		Me.btnOptions.Size = New System.Drawing.Size(103, 25)
		Me.btnOptions.TabIndex = 8
		Me.btnOptions.Text = "Button1"
		Me.btnOptions.UseVisualStyleBackColor = True
		'
		'GroupBoxDesignParameter
		'
		Me.GroupBoxDesignParameter.Controls.Add(Me.frmInput2)
		Me.GroupBoxDesignParameter.Controls.Add(Me.frmInput1)
		Me.GroupBoxDesignParameter.Location = New System.Drawing.Point(9, 168)
		Me.GroupBoxDesignParameter.Name = "GroupBoxDesignParameter"
		Me.GroupBoxDesignParameter.Size = New System.Drawing.Size(656, 253)
		Me.GroupBoxDesignParameter.TabIndex = 4
		Me.GroupBoxDesignParameter.TabStop = False
		Me.GroupBoxDesignParameter.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'frmInput2
		'
		Me.frmInput2.Controls.Add(Me.SEList2)
		Me.frmInput2.Location = New System.Drawing.Point(336, 19)
		Me.frmInput2.Name = "frmInput2"
		Me.frmInput2.Size = New System.Drawing.Size(314, 227)
		Me.frmInput2.TabIndex = 7
		Me.frmInput2.TabStop = False
		Me.frmInput2.Text = "GroupBox2"
		Me.frmInput2.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'SEList2
		'
		Me.SEList2.Enabled = True
		Me.SEList2.Location = New System.Drawing.Point(6, 24)
		Me.SEList2.Name = "SEList2"
		Me.SEList2.OcxState = CType(resources.GetObject("SEList2.OcxState"), System.Windows.Forms.AxHost.State)
		Me.SEList2.Size = New System.Drawing.Size(302, 192)
		Me.SEList2.TabIndex = 7
		'
		'frmInput1
		'
		Me.frmInput1.Controls.Add(Me.SEList1)
		Me.frmInput1.Location = New System.Drawing.Point(9, 19)
		Me.frmInput1.Name = "frmInput1"
		Me.frmInput1.Size = New System.Drawing.Size(314, 227)
		Me.frmInput1.TabIndex = 6
		Me.frmInput1.TabStop = False
		Me.frmInput1.Text = "GroupBox1"
		Me.frmInput1.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'SEList1
		'
		Me.SEList1.Enabled = True
		Me.SEList1.Location = New System.Drawing.Point(6, 24)
		Me.SEList1.Name = "SEList1"
		Me.SEList1.OcxState = CType(resources.GetObject("SEList1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.SEList1.Size = New System.Drawing.Size(302, 192)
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
		Me.Image1.TabIndex = 19
		Me.Image1.TabStop = False
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.btnAdvanced)
		Me.TabPage2.Controls.Add(Me.frmCalculationResults)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(672, 458)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "TabPage2"
		Me.TabPage2.UseVisualStyleBackColor = True
		'
		'btnAdvanced
		'
		Me.btnAdvanced.Location = New System.Drawing.Point(548, 428)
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
		Me.frmCalculationResults.Location = New System.Drawing.Point(9, 6)
		Me.frmCalculationResults.Name = "frmCalculationResults"
		Me.frmCalculationResults.Size = New System.Drawing.Size(656, 416)
		Me.frmCalculationResults.TabIndex = 1
		Me.frmCalculationResults.TabStop = False
		Me.frmCalculationResults.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'GroupBoxForces
		'
		Me.GroupBoxForces.Controls.Add(Me.SELForces)
		Me.GroupBoxForces.Location = New System.Drawing.Point(336, 210)
		Me.GroupBoxForces.Name = "GroupBoxForces"
		Me.GroupBoxForces.Size = New System.Drawing.Size(314, 200)
		Me.GroupBoxForces.TabIndex = 13
		Me.GroupBoxForces.TabStop = False
		Me.GroupBoxForces.Text = "GroupBox2"
		Me.GroupBoxForces.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'SELForces
		'
		Me.SELForces.Enabled = True
		Me.SELForces.Location = New System.Drawing.Point(6, 23)
		Me.SELForces.Name = "SELForces"
		Me.SELForces.OcxState = CType(resources.GetObject("SELForces.OcxState"), System.Windows.Forms.AxHost.State)
		Me.SELForces.Size = New System.Drawing.Size(302, 171)
		Me.SELForces.TabIndex = 13
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.btnDisplayFailuerForm)
		Me.GroupBox1.Controls.Add(Me.txtStrengthCheck)
		Me.GroupBox1.Controls.Add(Me.lblStrengthCheck)
		Me.GroupBox1.Controls.Add(Me.SELStrengthCheck)
		Me.GroupBox1.Location = New System.Drawing.Point(336, 19)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(314, 170)
		Me.GroupBox1.TabIndex = 11
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'btnDisplayFailuerForm
		'
		Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(283, 15)
		Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
		Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(24, 24)
		Me.btnDisplayFailuerForm.TabIndex = 11
		Me.btnDisplayFailuerForm.Text = "?"
		'
		'txtStrengthCheck
		'
		Me.txtStrengthCheck.AcceptsReturn = True
		Me.txtStrengthCheck.BackColor = System.Drawing.Color.White
		Me.txtStrengthCheck.ForeColor = System.Drawing.Color.White
		Me.txtStrengthCheck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtStrengthCheck.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStrengthCheck.Location = New System.Drawing.Point(172, 17)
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
		Me.lblStrengthCheck.Location = New System.Drawing.Point(6, 20)
		Me.lblStrengthCheck.Name = "lblStrengthCheck"
		Me.lblStrengthCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStrengthCheck.Size = New System.Drawing.Size(81, 13)
		Me.lblStrengthCheck.TabIndex = 25
		Me.lblStrengthCheck.Text = "Strength Check"
		'
		'SELStrengthCheck
		'
		Me.SELStrengthCheck.Enabled = True
		Me.SELStrengthCheck.Location = New System.Drawing.Point(6, 54)
		Me.SELStrengthCheck.Name = "SELStrengthCheck"
		Me.SELStrengthCheck.OcxState = CType(resources.GetObject("SELStrengthCheck.OcxState"), System.Windows.Forms.AxHost.State)
		Me.SELStrengthCheck.Size = New System.Drawing.Size(302, 110)
		Me.SELStrengthCheck.TabIndex = 12
		'
		'frmGeneralResults
		'
		Me.frmGeneralResults.Controls.Add(Me.SELGeneralResults)
		Me.frmGeneralResults.Location = New System.Drawing.Point(6, 19)
		Me.frmGeneralResults.Name = "frmGeneralResults"
		Me.frmGeneralResults.Size = New System.Drawing.Size(314, 385)
		Me.frmGeneralResults.TabIndex = 10
		Me.frmGeneralResults.TabStop = False
		Me.frmGeneralResults.Text = "GroupBox1"
		Me.frmGeneralResults.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'SELGeneralResults
		'
		Me.SELGeneralResults.Enabled = True
		Me.SELGeneralResults.Location = New System.Drawing.Point(6, 17)
		Me.SELGeneralResults.Name = "SELGeneralResults"
		Me.SELGeneralResults.OcxState = CType(resources.GetObject("SELGeneralResults.OcxState"), System.Windows.Forms.AxHost.State)
		Me.SELGeneralResults.Size = New System.Drawing.Size(302, 362)
		Me.SELGeneralResults.TabIndex = 10
		'
		'TabPage3
		'
		Me.TabPage3.Controls.Add(Me.GroupBoxBasicDimensions)
		Me.TabPage3.Controls.Add(Me.Image2)
		Me.TabPage3.Location = New System.Drawing.Point(4, 22)
		Me.TabPage3.Name = "TabPage3"
		Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage3.Size = New System.Drawing.Size(672, 458)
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
		Me.SELBasicDimensions.Location = New System.Drawing.Point(13, 22)
		Me.SELBasicDimensions.Name = "SELBasicDimensions"
		Me.SELBasicDimensions.OcxState = CType(resources.GetObject("SELBasicDimensions.OcxState"), System.Windows.Forms.AxHost.State)
		Me.SELBasicDimensions.Size = New System.Drawing.Size(630, 235)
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
		Me.Image2.TabIndex = 28
		Me.Image2.TabStop = False
		'
		'btnHelp
		'
		Me.btnHelp.Location = New System.Drawing.Point(608, 500)
		Me.btnHelp.Name = "btnHelp"
		Me.btnHelp.Size = New System.Drawing.Size(79, 25)
		Me.btnHelp.TabIndex = 4
		Me.btnHelp.Text = "btnHelp"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(438, 500)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(79, 25)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "btnCancel"
		'
		'btnCreate
		'
		Me.btnCreate.Location = New System.Drawing.Point(353, 500)
		Me.btnCreate.Name = "btnCreate"
		Me.btnCreate.Size = New System.Drawing.Size(79, 25)
		Me.btnCreate.TabIndex = 1
		Me.btnCreate.Text = "btnCreate"
		'
		'btnCalculate
		'
		Me.btnCalculate.Location = New System.Drawing.Point(268, 500)
		Me.btnCalculate.Name = "btnCalculate"
		Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
		Me.btnCalculate.TabIndex = 0
		Me.btnCalculate.Text = "btnCalculate"
		'
		'btnSaveAs
		'
		Me.btnSaveAs.Location = New System.Drawing.Point(523, 500)
		Me.btnSaveAs.Name = "btnSaveAs"
		Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
		Me.btnSaveAs.TabIndex = 3
		Me.btnSaveAs.Text = "btnSaveAs"
		'
		'frmBevelGear
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(696, 537)
		Me.Controls.Add(Me.btnSaveAs)
		Me.Controls.Add(Me.btnHelp)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnCreate)
		Me.Controls.Add(Me.btnCalculate)
		Me.Controls.Add(Me.TabControl1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmBevelGear"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmBevelGear"
		Me.TabControl1.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.GroupBoxDesignParameter.ResumeLayout(False)
		Me.frmInput2.ResumeLayout(False)
		CType(Me.SEList2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.frmInput1.ResumeLayout(False)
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
	Friend WithEvents GroupBoxDesignParameter As System.Windows.Forms.GroupBox
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Friend WithEvents frmInput1 As System.Windows.Forms.GroupBox
	Friend WithEvents frmInput2 As System.Windows.Forms.GroupBox
    Friend WithEvents SEList1 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents SEList2 As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents frmCalculationResults As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBoxForces As System.Windows.Forms.GroupBox
    Friend WithEvents SELForces As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Public WithEvents txtStrengthCheck As System.Windows.Forms.TextBox
	Public WithEvents lblStrengthCheck As System.Windows.Forms.Label
    Friend WithEvents SELStrengthCheck As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents frmGeneralResults As System.Windows.Forms.GroupBox
    Friend WithEvents SELGeneralResults As AxSELISTCTRLXLib.AxSEListCtrlX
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
End Class
End Namespace
