Namespace RackGear
Partial Class frmRackGear
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRackGear))
        Me.SELGeneralResults = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBasicDimensions = New System.Windows.Forms.GroupBox
        Me.SELBasicDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.PictureCalculatedresults = New System.Windows.Forms.PictureBox
        Me.GroupForces = New System.Windows.Forms.GroupBox
        Me.SELForces = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnDisplayFailuerForm = New System.Windows.Forms.Button
        Me.txtStrengthValidation = New System.Windows.Forms.TextBox
        Me.lblStrengthValidation = New System.Windows.Forms.Label
        Me.SELStrengthValidation = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnReports = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button
        Me.btnCalculate = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.groupStrengthValidation = New System.Windows.Forms.GroupBox
        Me.groupBoxDesignPara = New System.Windows.Forms.GroupBox
        Me.groupCalculationParameters = New System.Windows.Forms.GroupBox
        Me.SELCalculationParameters = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.groupGearingParameters = New System.Windows.Forms.GroupBox
        Me.SELGearingParameters = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnOptions = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnMaterial = New System.Windows.Forms.Button
        Me.pictureDesignParameter = New System.Windows.Forms.PictureBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.btnAdvanced = New System.Windows.Forms.Button
        Me.frmCalculationResults = New System.Windows.Forms.GroupBox
        Me.groupCalculatedLoadParameters = New System.Windows.Forms.GroupBox
        Me.SELCalculatedLoadParameters = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.groupGeneralResults = New System.Windows.Forms.GroupBox
        CType(Me.SELGeneralResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBasicDimensions.SuspendLayout()
        CType(Me.SELBasicDimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureCalculatedresults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupForces.SuspendLayout()
        CType(Me.SELForces, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SELStrengthValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupStrengthValidation.SuspendLayout()
        Me.groupBoxDesignPara.SuspendLayout()
        Me.groupCalculationParameters.SuspendLayout()
        CType(Me.SELCalculationParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupGearingParameters.SuspendLayout()
        CType(Me.SELGearingParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.pictureDesignParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.frmCalculationResults.SuspendLayout()
        Me.groupCalculatedLoadParameters.SuspendLayout()
        CType(Me.SELCalculatedLoadParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupGeneralResults.SuspendLayout()
        Me.SuspendLayout()
        '
        'SELGeneralResults
        '
        Me.SELGeneralResults.Enabled = True
        Me.SELGeneralResults.Location = New System.Drawing.Point(10, 20)
        Me.SELGeneralResults.Name = "SELGeneralResults"
        Me.SELGeneralResults.OcxState = CType(resources.GetObject("SELGeneralResults.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELGeneralResults.Size = New System.Drawing.Size(294, 160)
        Me.SELGeneralResults.TabIndex = 10
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBasicDimensions)
        Me.TabPage3.Controls.Add(Me.PictureCalculatedresults)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(672, 445)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBasicDimensions
        '
        Me.GroupBasicDimensions.Controls.Add(Me.SELBasicDimensions)
        Me.GroupBasicDimensions.Location = New System.Drawing.Point(9, 168)
        Me.GroupBasicDimensions.Name = "GroupBasicDimensions"
        Me.GroupBasicDimensions.Size = New System.Drawing.Size(656, 268)
        Me.GroupBasicDimensions.TabIndex = 16
        Me.GroupBasicDimensions.TabStop = False
        Me.GroupBasicDimensions.Text = "GroupBox1"
        Me.GroupBasicDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELBasicDimensions
        '
        Me.SELBasicDimensions.Enabled = True
        Me.SELBasicDimensions.Location = New System.Drawing.Point(13, 19)
        Me.SELBasicDimensions.Name = "SELBasicDimensions"
        Me.SELBasicDimensions.OcxState = CType(resources.GetObject("SELBasicDimensions.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELBasicDimensions.Size = New System.Drawing.Size(637, 244)
        Me.SELBasicDimensions.TabIndex = 16
        '
        'PictureCalculatedresults
        '
        Me.PictureCalculatedresults.BackColor = System.Drawing.Color.Transparent
        Me.PictureCalculatedresults.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureCalculatedresults.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureCalculatedresults.Image = CType(resources.GetObject("PictureCalculatedresults.Image"), System.Drawing.Image)
        Me.PictureCalculatedresults.Location = New System.Drawing.Point(11, 8)
        Me.PictureCalculatedresults.Name = "PictureCalculatedresults"
        Me.PictureCalculatedresults.Size = New System.Drawing.Size(656, 153)
        Me.PictureCalculatedresults.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureCalculatedresults.TabIndex = 27
        Me.PictureCalculatedresults.TabStop = False
        '
        'GroupForces
        '
        Me.GroupForces.Controls.Add(Me.SELForces)
        Me.GroupForces.Location = New System.Drawing.Point(339, 202)
        Me.GroupForces.Name = "GroupForces"
        Me.GroupForces.Size = New System.Drawing.Size(311, 190)
        Me.GroupForces.TabIndex = 14
        Me.GroupForces.TabStop = False
        Me.GroupForces.Text = "GroupBox2"
        Me.GroupForces.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELForces
        '
        Me.SELForces.Enabled = True
        Me.SELForces.Location = New System.Drawing.Point(14, 19)
        Me.SELForces.Name = "SELForces"
        Me.SELForces.OcxState = CType(resources.GetObject("SELForces.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELForces.Size = New System.Drawing.Size(288, 165)
        Me.SELForces.TabIndex = 14
        '
        'btnDisplayFailuerForm
        '
        Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(272, 16)
        Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
        Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(24, 24)
        Me.btnDisplayFailuerForm.TabIndex = 12
        Me.btnDisplayFailuerForm.Text = "?"
        '
        'txtStrengthValidation
        '
        Me.txtStrengthValidation.BackColor = System.Drawing.Color.White
        Me.txtStrengthValidation.ForeColor = System.Drawing.Color.White
        Me.txtStrengthValidation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStrengthValidation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStrengthValidation.Location = New System.Drawing.Point(161, 18)
        Me.txtStrengthValidation.MaxLength = 0
        Me.txtStrengthValidation.Name = "txtStrengthValidation"
        Me.txtStrengthValidation.ReadOnly = True
        Me.txtStrengthValidation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStrengthValidation.Size = New System.Drawing.Size(105, 20)
        Me.txtStrengthValidation.TabIndex = 26
        Me.txtStrengthValidation.TabStop = False
        Me.txtStrengthValidation.Text = "T"
        Me.txtStrengthValidation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStrengthValidation
        '
        Me.lblStrengthValidation.AutoSize = True
        Me.lblStrengthValidation.BackColor = System.Drawing.SystemColors.Control
        Me.lblStrengthValidation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStrengthValidation.Location = New System.Drawing.Point(11, 22)
        Me.lblStrengthValidation.Name = "lblStrengthValidation"
        Me.lblStrengthValidation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStrengthValidation.Size = New System.Drawing.Size(81, 13)
        Me.lblStrengthValidation.TabIndex = 25
        Me.lblStrengthValidation.Text = "Strength Check"
        '
        'SELStrengthValidation
        '
        Me.SELStrengthValidation.Enabled = True
        Me.SELStrengthValidation.Location = New System.Drawing.Point(14, 56)
        Me.SELStrengthValidation.Name = "SELStrengthValidation"
        Me.SELStrengthValidation.OcxState = CType(resources.GetObject("SELStrengthValidation.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELStrengthValidation.Size = New System.Drawing.Size(288, 124)
        Me.SELStrengthValidation.TabIndex = 13
        '
        'btnReports
        '
        Me.btnReports.Location = New System.Drawing.Point(520, 487)
        Me.btnReports.Name = "btnReports"
        Me.btnReports.Size = New System.Drawing.Size(79, 25)
        Me.btnReports.TabIndex = 3
        Me.btnReports.Text = "btnReports"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(350, 487)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(265, 487)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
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
        'groupStrengthValidation
        '
        Me.groupStrengthValidation.Controls.Add(Me.btnDisplayFailuerForm)
        Me.groupStrengthValidation.Controls.Add(Me.txtStrengthValidation)
        Me.groupStrengthValidation.Controls.Add(Me.lblStrengthValidation)
        Me.groupStrengthValidation.Controls.Add(Me.SELStrengthValidation)
        Me.groupStrengthValidation.Location = New System.Drawing.Point(339, 11)
        Me.groupStrengthValidation.Name = "groupStrengthValidation"
        Me.groupStrengthValidation.Size = New System.Drawing.Size(311, 185)
        Me.groupStrengthValidation.TabIndex = 12
        Me.groupStrengthValidation.TabStop = False
        Me.groupStrengthValidation.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'groupBoxDesignPara
        '
        Me.groupBoxDesignPara.BackColor = System.Drawing.SystemColors.Control
        Me.groupBoxDesignPara.Controls.Add(Me.groupCalculationParameters)
        Me.groupBoxDesignPara.Controls.Add(Me.groupGearingParameters)
        Me.groupBoxDesignPara.Location = New System.Drawing.Point(9, 168)
        Me.groupBoxDesignPara.Name = "groupBoxDesignPara"
        Me.groupBoxDesignPara.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.groupBoxDesignPara.Size = New System.Drawing.Size(656, 241)
        Me.groupBoxDesignPara.TabIndex = 4
        Me.groupBoxDesignPara.TabStop = False
        Me.groupBoxDesignPara.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'groupCalculationParameters
        '
        Me.groupCalculationParameters.Controls.Add(Me.SELCalculationParameters)
        Me.groupCalculationParameters.Location = New System.Drawing.Point(339, 11)
        Me.groupCalculationParameters.Name = "groupCalculationParameters"
        Me.groupCalculationParameters.Size = New System.Drawing.Size(311, 223)
        Me.groupCalculationParameters.TabIndex = 7
        Me.groupCalculationParameters.TabStop = False
        Me.groupCalculationParameters.Text = "groupCalculationParameters"
        Me.groupCalculationParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELCalculationParameters
        '
        Me.SELCalculationParameters.Enabled = True
        Me.SELCalculationParameters.Location = New System.Drawing.Point(11, 20)
        Me.SELCalculationParameters.Name = "SELCalculationParameters"
        Me.SELCalculationParameters.OcxState = CType(resources.GetObject("SELCalculationParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELCalculationParameters.Size = New System.Drawing.Size(294, 193)
        Me.SELCalculationParameters.TabIndex = 7
        '
        'groupGearingParameters
        '
        Me.groupGearingParameters.Controls.Add(Me.SELGearingParameters)
        Me.groupGearingParameters.Location = New System.Drawing.Point(12, 11)
        Me.groupGearingParameters.Name = "groupGearingParameters"
        Me.groupGearingParameters.Size = New System.Drawing.Size(311, 223)
        Me.groupGearingParameters.TabIndex = 6
        Me.groupGearingParameters.TabStop = False
        Me.groupGearingParameters.Text = "groupGearingParameters"
        Me.groupGearingParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELGearingParameters
        '
        Me.SELGearingParameters.Enabled = True
        Me.SELGearingParameters.Location = New System.Drawing.Point(11, 20)
        Me.SELGearingParameters.Name = "SELGearingParameters"
        Me.SELGearingParameters.OcxState = CType(resources.GetObject("SELGearingParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELGearingParameters.Size = New System.Drawing.Size(294, 193)
        Me.SELGearingParameters.TabIndex = 6
        '
        'btnOptions
        '
        Me.btnOptions.Location = New System.Drawing.Point(452, 414)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(103, 25)
        Me.btnOptions.TabIndex = 8
        Me.btnOptions.Text = "btnOption"
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(8, 9)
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
        Me.TabPage1.Controls.Add(Me.pictureDesignParameter)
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
        Me.btnMaterial.Text = "btnMaterial"
        Me.btnMaterial.UseVisualStyleBackColor = True
        '
        'pictureDesignParameter
        '
        Me.pictureDesignParameter.BackColor = System.Drawing.Color.Transparent
        Me.pictureDesignParameter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictureDesignParameter.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictureDesignParameter.Image = CType(resources.GetObject("pictureDesignParameter.Image"), System.Drawing.Image)
        Me.pictureDesignParameter.Location = New System.Drawing.Point(11, 8)
        Me.pictureDesignParameter.Name = "pictureDesignParameter"
        Me.pictureDesignParameter.Size = New System.Drawing.Size(656, 153)
        Me.pictureDesignParameter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictureDesignParameter.TabIndex = 29
        Me.pictureDesignParameter.TabStop = False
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
        Me.btnAdvanced.Location = New System.Drawing.Point(553, 415)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(111, 24)
        Me.btnAdvanced.TabIndex = 15
        Me.btnAdvanced.Text = "Button1"
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'frmCalculationResults
        '
        Me.frmCalculationResults.Controls.Add(Me.groupCalculatedLoadParameters)
        Me.frmCalculationResults.Controls.Add(Me.GroupForces)
        Me.frmCalculationResults.Controls.Add(Me.groupStrengthValidation)
        Me.frmCalculationResults.Controls.Add(Me.groupGeneralResults)
        Me.frmCalculationResults.Location = New System.Drawing.Point(8, 8)
        Me.frmCalculationResults.Name = "frmCalculationResults"
        Me.frmCalculationResults.Size = New System.Drawing.Size(656, 400)
        Me.frmCalculationResults.TabIndex = 0
        Me.frmCalculationResults.TabStop = False
        Me.frmCalculationResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'groupCalculatedLoadParameters
        '
        Me.groupCalculatedLoadParameters.Controls.Add(Me.SELCalculatedLoadParameters)
        Me.groupCalculatedLoadParameters.Location = New System.Drawing.Point(13, 202)
        Me.groupCalculatedLoadParameters.Name = "groupCalculatedLoadParameters"
        Me.groupCalculatedLoadParameters.Size = New System.Drawing.Size(311, 190)
        Me.groupCalculatedLoadParameters.TabIndex = 11
        Me.groupCalculatedLoadParameters.TabStop = False
        Me.groupCalculatedLoadParameters.Text = "GroupBox1"
        Me.groupCalculatedLoadParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELCalculatedLoadParameters
        '
        Me.SELCalculatedLoadParameters.Enabled = True
        Me.SELCalculatedLoadParameters.Location = New System.Drawing.Point(10, 19)
        Me.SELCalculatedLoadParameters.Name = "SELCalculatedLoadParameters"
        Me.SELCalculatedLoadParameters.OcxState = CType(resources.GetObject("SELCalculatedLoadParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELCalculatedLoadParameters.Size = New System.Drawing.Size(294, 165)
        Me.SELCalculatedLoadParameters.TabIndex = 11
        '
        'groupGeneralResults
        '
        Me.groupGeneralResults.Controls.Add(Me.SELGeneralResults)
        Me.groupGeneralResults.Location = New System.Drawing.Point(12, 11)
        Me.groupGeneralResults.Name = "groupGeneralResults"
        Me.groupGeneralResults.Size = New System.Drawing.Size(311, 185)
        Me.groupGeneralResults.TabIndex = 10
        Me.groupGeneralResults.TabStop = False
        Me.groupGeneralResults.Text = "GroupBox1"
        Me.groupGeneralResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'frmRackGear
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 520)
        Me.Controls.Add(Me.btnReports)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRackGear"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmRachGear"
        CType(Me.SELGeneralResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBasicDimensions.ResumeLayout(False)
        CType(Me.SELBasicDimensions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureCalculatedresults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupForces.ResumeLayout(False)
        CType(Me.SELForces, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SELStrengthValidation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupStrengthValidation.ResumeLayout(False)
        Me.groupStrengthValidation.PerformLayout()
        Me.groupBoxDesignPara.ResumeLayout(False)
        Me.groupCalculationParameters.ResumeLayout(False)
        CType(Me.SELCalculationParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupGearingParameters.ResumeLayout(False)
        CType(Me.SELGearingParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.pictureDesignParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.frmCalculationResults.ResumeLayout(False)
        Me.groupCalculatedLoadParameters.ResumeLayout(False)
        CType(Me.SELCalculatedLoadParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupGeneralResults.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SELGeneralResults As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBasicDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents SELBasicDimensions As AxSELISTCTRLXLib.AxSEListCtrlX
    Public WithEvents PictureCalculatedresults As System.Windows.Forms.PictureBox
    Friend WithEvents GroupForces As System.Windows.Forms.GroupBox
    Friend WithEvents SELForces As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnDisplayFailuerForm As System.Windows.Forms.Button
    Public WithEvents txtStrengthValidation As System.Windows.Forms.TextBox
    Public WithEvents lblStrengthValidation As System.Windows.Forms.Label
    Friend WithEvents SELStrengthValidation As AxSELISTCTRLXLib.AxSEListCtrlX
    Friend WithEvents btnReports As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button

End Class
End Namespace
