Namespace SyncBelt
Partial Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Private WithEvents TabControl1 As System.Windows.Forms.TabControl
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSyncBelt))
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnOpion = New System.Windows.Forms.Button()
        Me.groupDesignParameters = New System.Windows.Forms.GroupBox()
        Me.groupPulleyDimensions2 = New System.Windows.Forms.GroupBox()
        Me.SELPulleyDimensions2 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupPulleyDimensions1 = New System.Windows.Forms.GroupBox()
        Me.SELPulleyDimensions1 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupCalculationParameters = New System.Windows.Forms.GroupBox()
        Me.SELCalculationParameters = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.pictureDesignParameters = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupCalculatedResults = New System.Windows.Forms.GroupBox()
        Me.groupPullyParameters2 = New System.Windows.Forms.GroupBox()
        Me.SELPulleyParameters2 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupFactors = New System.Windows.Forms.GroupBox()
        Me.SELFactors = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupGeneralResults = New System.Windows.Forms.GroupBox()
        Me.SELGeneralResults = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.GroupStrengthValidation = New System.Windows.Forms.GroupBox()
        Me.txtStrengthCheck = New System.Windows.Forms.TextBox()
        Me.btnDisplayFailuerForm = New System.Windows.Forms.Button()
        Me.lblStrengthValidation = New System.Windows.Forms.Label()
        Me.SELStrengthValidation = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupPullyParameters = New System.Windows.Forms.GroupBox()
        Me.SELPulleyParameters1 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.groupGrooveDimensions = New System.Windows.Forms.GroupBox()
        Me.SELGrooveDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupBeltDimensions = New System.Windows.Forms.GroupBox()
        Me.SELBeltDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.PictureCalculatedresults = New System.Windows.Forms.PictureBox()
        Me.lbl = New System.Windows.Forms.Label()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.groupDesignParameters.SuspendLayout()
        Me.groupPulleyDimensions2.SuspendLayout()
        CType(Me.SELPulleyDimensions2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupPulleyDimensions1.SuspendLayout()
        CType(Me.SELPulleyDimensions1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupCalculationParameters.SuspendLayout()
        CType(Me.SELCalculationParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureDesignParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupCalculatedResults.SuspendLayout()
        Me.groupPullyParameters2.SuspendLayout()
        CType(Me.SELPulleyParameters2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupFactors.SuspendLayout()
        CType(Me.SELFactors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupGeneralResults.SuspendLayout()
        CType(Me.SELGeneralResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupStrengthValidation.SuspendLayout()
        CType(Me.SELStrengthValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupPullyParameters.SuspendLayout()
        CType(Me.SELPulleyParameters1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.groupGrooveDimensions.SuspendLayout()
        CType(Me.SELGrooveDimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBeltDimensions.SuspendLayout()
        CType(Me.SELBeltDimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureCalculatedresults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(606, 487)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(436, 487)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(351, 487)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(266, 487)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(11, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 471)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnOpion)
        Me.TabPage1.Controls.Add(Me.groupDesignParameters)
        Me.TabPage1.Controls.Add(Me.pictureDesignParameters)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(672, 445)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Design Parameters"
        '
        'btnOpion
        '
        Me.btnOpion.Location = New System.Drawing.Point(561, 414)
        Me.btnOpion.Name = "btnOpion"
        Me.btnOpion.Size = New System.Drawing.Size(103, 25)
        Me.btnOpion.TabIndex = 9
        Me.btnOpion.Text = "btnOpion"
        '
        'groupDesignParameters
        '
        Me.groupDesignParameters.Controls.Add(Me.groupPulleyDimensions2)
        Me.groupDesignParameters.Controls.Add(Me.groupPulleyDimensions1)
        Me.groupDesignParameters.Controls.Add(Me.groupCalculationParameters)
        Me.groupDesignParameters.Location = New System.Drawing.Point(11, 168)
        Me.groupDesignParameters.Name = "groupDesignParameters"
        Me.groupDesignParameters.Size = New System.Drawing.Size(656, 241)
        Me.groupDesignParameters.TabIndex = 1
        Me.groupDesignParameters.TabStop = False
        Me.groupDesignParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'groupPulleyDimensions2
        '
        Me.groupPulleyDimensions2.Controls.Add(Me.SELPulleyDimensions2)
        Me.groupPulleyDimensions2.Location = New System.Drawing.Point(296, 123)
        Me.groupPulleyDimensions2.Name = "groupPulleyDimensions2"
        Me.groupPulleyDimensions2.Size = New System.Drawing.Size(354, 109)
        Me.groupPulleyDimensions2.TabIndex = 8
        Me.groupPulleyDimensions2.TabStop = False
        Me.groupPulleyDimensions2.Text = "groupPulleyDimensions2"
        Me.groupPulleyDimensions2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELPulleyDimensions2
        '
        Me.SELPulleyDimensions2.Enabled = True
        Me.SELPulleyDimensions2.Location = New System.Drawing.Point(8, 18)
        Me.SELPulleyDimensions2.Name = "SELPulleyDimensions2"
        Me.SELPulleyDimensions2.OcxState = CType(resources.GetObject("SELPulleyDimensions2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELPulleyDimensions2.Size = New System.Drawing.Size(338, 85)
        Me.SELPulleyDimensions2.TabIndex = 8
        '
        'groupPulleyDimensions1
        '
        Me.groupPulleyDimensions1.Controls.Add(Me.SELPulleyDimensions1)
        Me.groupPulleyDimensions1.Location = New System.Drawing.Point(296, 11)
        Me.groupPulleyDimensions1.Name = "groupPulleyDimensions1"
        Me.groupPulleyDimensions1.Size = New System.Drawing.Size(354, 106)
        Me.groupPulleyDimensions1.TabIndex = 7
        Me.groupPulleyDimensions1.TabStop = False
        Me.groupPulleyDimensions1.Text = "groupPulleyDimensions1"
        Me.groupPulleyDimensions1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELPulleyDimensions1
        '
        Me.SELPulleyDimensions1.Enabled = True
        Me.SELPulleyDimensions1.Location = New System.Drawing.Point(8, 20)
        Me.SELPulleyDimensions1.Name = "SELPulleyDimensions1"
        Me.SELPulleyDimensions1.OcxState = CType(resources.GetObject("SELPulleyDimensions1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELPulleyDimensions1.Size = New System.Drawing.Size(338, 82)
        Me.SELPulleyDimensions1.TabIndex = 7
        '
        'groupCalculationParameters
        '
        Me.groupCalculationParameters.Controls.Add(Me.SELCalculationParameters)
        Me.groupCalculationParameters.Location = New System.Drawing.Point(10, 11)
        Me.groupCalculationParameters.Name = "groupCalculationParameters"
        Me.groupCalculationParameters.Size = New System.Drawing.Size(278, 221)
        Me.groupCalculationParameters.TabIndex = 6
        Me.groupCalculationParameters.TabStop = False
        Me.groupCalculationParameters.Text = "groupCalculationParameters"
        Me.groupCalculationParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELCalculationParameters
        '
        Me.SELCalculationParameters.Enabled = True
        Me.SELCalculationParameters.Location = New System.Drawing.Point(8, 20)
        Me.SELCalculationParameters.Name = "SELCalculationParameters"
        Me.SELCalculationParameters.OcxState = CType(resources.GetObject("SELCalculationParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELCalculationParameters.Size = New System.Drawing.Size(264, 195)
        Me.SELCalculationParameters.TabIndex = 6
        '
        'pictureDesignParameters
        '
        Me.pictureDesignParameters.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictureDesignParameters.Image = CType(resources.GetObject("pictureDesignParameters.Image"), System.Drawing.Image)
        Me.pictureDesignParameters.Location = New System.Drawing.Point(11, 8)
        Me.pictureDesignParameters.Name = "pictureDesignParameters"
        Me.pictureDesignParameters.Size = New System.Drawing.Size(656, 153)
        Me.pictureDesignParameters.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictureDesignParameters.TabIndex = 0
        Me.pictureDesignParameters.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupCalculatedResults)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(672, 445)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Calculation Results"
        '
        'GroupCalculatedResults
        '
        Me.GroupCalculatedResults.Controls.Add(Me.groupPullyParameters2)
        Me.GroupCalculatedResults.Controls.Add(Me.groupFactors)
        Me.GroupCalculatedResults.Controls.Add(Me.groupGeneralResults)
        Me.GroupCalculatedResults.Controls.Add(Me.GroupStrengthValidation)
        Me.GroupCalculatedResults.Controls.Add(Me.groupPullyParameters)
        Me.GroupCalculatedResults.Location = New System.Drawing.Point(11, 8)
        Me.GroupCalculatedResults.Name = "GroupCalculatedResults"
        Me.GroupCalculatedResults.Size = New System.Drawing.Size(656, 424)
        Me.GroupCalculatedResults.TabIndex = 2
        Me.GroupCalculatedResults.TabStop = False
        Me.GroupCalculatedResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'groupPullyParameters2
        '
        Me.groupPullyParameters2.Controls.Add(Me.SELPulleyParameters2)
        Me.groupPullyParameters2.Location = New System.Drawing.Point(8, 138)
        Me.groupPullyParameters2.Name = "groupPullyParameters2"
        Me.groupPullyParameters2.Size = New System.Drawing.Size(324, 109)
        Me.groupPullyParameters2.TabIndex = 11
        Me.groupPullyParameters2.TabStop = False
        Me.groupPullyParameters2.Text = "pp"
        Me.groupPullyParameters2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELPulleyParameters2
        '
        Me.SELPulleyParameters2.Enabled = True
        Me.SELPulleyParameters2.Location = New System.Drawing.Point(8, 17)
        Me.SELPulleyParameters2.Name = "SELPulleyParameters2"
        Me.SELPulleyParameters2.OcxState = CType(resources.GetObject("SELPulleyParameters2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELPulleyParameters2.Size = New System.Drawing.Size(310, 86)
        Me.SELPulleyParameters2.TabIndex = 11
        '
        'groupFactors
        '
        Me.groupFactors.Controls.Add(Me.SELFactors)
        Me.groupFactors.Location = New System.Drawing.Point(343, 256)
        Me.groupFactors.Name = "groupFactors"
        Me.groupFactors.Size = New System.Drawing.Size(307, 160)
        Me.groupFactors.TabIndex = 15
        Me.groupFactors.TabStop = False
        Me.groupFactors.Text = "groupFactors"
        Me.groupFactors.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELFactors
        '
        Me.SELFactors.Enabled = True
        Me.SELFactors.Location = New System.Drawing.Point(8, 20)
        Me.SELFactors.Name = "SELFactors"
        Me.SELFactors.OcxState = CType(resources.GetObject("SELFactors.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELFactors.Size = New System.Drawing.Size(293, 128)
        Me.SELFactors.TabIndex = 15
        '
        'groupGeneralResults
        '
        Me.groupGeneralResults.Controls.Add(Me.SELGeneralResults)
        Me.groupGeneralResults.Location = New System.Drawing.Point(8, 256)
        Me.groupGeneralResults.Name = "groupGeneralResults"
        Me.groupGeneralResults.Size = New System.Drawing.Size(325, 160)
        Me.groupGeneralResults.TabIndex = 12
        Me.groupGeneralResults.TabStop = False
        Me.groupGeneralResults.Text = "groupGeneralResults"
        Me.groupGeneralResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELGeneralResults
        '
        Me.SELGeneralResults.Enabled = True
        Me.SELGeneralResults.Location = New System.Drawing.Point(8, 20)
        Me.SELGeneralResults.Name = "SELGeneralResults"
        Me.SELGeneralResults.OcxState = CType(resources.GetObject("SELGeneralResults.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELGeneralResults.Size = New System.Drawing.Size(310, 128)
        Me.SELGeneralResults.TabIndex = 12
        '
        'GroupStrengthValidation
        '
        Me.GroupStrengthValidation.Controls.Add(Me.txtStrengthCheck)
        Me.GroupStrengthValidation.Controls.Add(Me.btnDisplayFailuerForm)
        Me.GroupStrengthValidation.Controls.Add(Me.lblStrengthValidation)
        Me.GroupStrengthValidation.Controls.Add(Me.SELStrengthValidation)
        Me.GroupStrengthValidation.Location = New System.Drawing.Point(344, 10)
        Me.GroupStrengthValidation.Name = "GroupStrengthValidation"
        Me.GroupStrengthValidation.Size = New System.Drawing.Size(306, 237)
        Me.GroupStrengthValidation.TabIndex = 13
        Me.GroupStrengthValidation.TabStop = False
        Me.GroupStrengthValidation.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtStrengthCheck
        '
        Me.txtStrengthCheck.ForeColor = System.Drawing.Color.White
        Me.txtStrengthCheck.Location = New System.Drawing.Point(169, 24)
        Me.txtStrengthCheck.Name = "txtStrengthCheck"
        Me.txtStrengthCheck.ReadOnly = True
        Me.txtStrengthCheck.Size = New System.Drawing.Size(100, 20)
        Me.txtStrengthCheck.TabIndex = 24
        Me.txtStrengthCheck.TabStop = False
        Me.txtStrengthCheck.Text = "P"
        Me.txtStrengthCheck.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnDisplayFailuerForm
        '
        Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(275, 21)
        Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
        Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(25, 25)
        Me.btnDisplayFailuerForm.TabIndex = 13
        Me.btnDisplayFailuerForm.Text = "?"
        '
        'lblStrengthValidation
        '
        Me.lblStrengthValidation.AutoSize = True
        Me.lblStrengthValidation.Location = New System.Drawing.Point(6, 24)
        Me.lblStrengthValidation.Name = "lblStrengthValidation"
        Me.lblStrengthValidation.Size = New System.Drawing.Size(103, 13)
        Me.lblStrengthValidation.TabIndex = 23
        Me.lblStrengthValidation.Text = "lblStrengthValidation"
        '
        'SELStrengthValidation
        '
        Me.SELStrengthValidation.Enabled = True
        Me.SELStrengthValidation.Location = New System.Drawing.Point(8, 66)
        Me.SELStrengthValidation.Name = "SELStrengthValidation"
        Me.SELStrengthValidation.OcxState = CType(resources.GetObject("SELStrengthValidation.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELStrengthValidation.Size = New System.Drawing.Size(294, 175)
        Me.SELStrengthValidation.TabIndex = 14
        '
        'groupPullyParameters
        '
        Me.groupPullyParameters.Controls.Add(Me.SELPulleyParameters1)
        Me.groupPullyParameters.Location = New System.Drawing.Point(8, 10)
        Me.groupPullyParameters.Name = "groupPullyParameters"
        Me.groupPullyParameters.Size = New System.Drawing.Size(324, 127)
        Me.groupPullyParameters.TabIndex = 10
        Me.groupPullyParameters.TabStop = False
        Me.groupPullyParameters.Text = "groupPullyParameters"
        Me.groupPullyParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELPulleyParameters1
        '
        Me.SELPulleyParameters1.Enabled = True
        Me.SELPulleyParameters1.Location = New System.Drawing.Point(8, 17)
        Me.SELPulleyParameters1.Name = "SELPulleyParameters1"
        Me.SELPulleyParameters1.OcxState = CType(resources.GetObject("SELPulleyParameters1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELPulleyParameters1.Size = New System.Drawing.Size(310, 105)
        Me.SELPulleyParameters1.TabIndex = 10
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.groupGrooveDimensions)
        Me.TabPage3.Controls.Add(Me.groupBeltDimensions)
        Me.TabPage3.Controls.Add(Me.PictureCalculatedresults)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(672, 445)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Calculated Dimensions"
        '
        'groupGrooveDimensions
        '
        Me.groupGrooveDimensions.Controls.Add(Me.SELGrooveDimensions)
        Me.groupGrooveDimensions.Location = New System.Drawing.Point(345, 168)
        Me.groupGrooveDimensions.Name = "groupGrooveDimensions"
        Me.groupGrooveDimensions.Size = New System.Drawing.Size(318, 264)
        Me.groupGrooveDimensions.TabIndex = 17
        Me.groupGrooveDimensions.TabStop = False
        Me.groupGrooveDimensions.Text = "groupGrooveDimensions"
        Me.groupGrooveDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELGrooveDimensions
        '
        Me.SELGrooveDimensions.Enabled = True
        Me.SELGrooveDimensions.Location = New System.Drawing.Point(8, 20)
        Me.SELGrooveDimensions.Name = "SELGrooveDimensions"
        Me.SELGrooveDimensions.OcxState = CType(resources.GetObject("SELGrooveDimensions.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELGrooveDimensions.Size = New System.Drawing.Size(304, 233)
        Me.SELGrooveDimensions.TabIndex = 17
        '
        'groupBeltDimensions
        '
        Me.groupBeltDimensions.Controls.Add(Me.SELBeltDimensions)
        Me.groupBeltDimensions.Location = New System.Drawing.Point(11, 168)
        Me.groupBeltDimensions.Name = "groupBeltDimensions"
        Me.groupBeltDimensions.Size = New System.Drawing.Size(318, 264)
        Me.groupBeltDimensions.TabIndex = 16
        Me.groupBeltDimensions.TabStop = False
        Me.groupBeltDimensions.Text = "groupBeltDimensions"
        Me.groupBeltDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELBeltDimensions
        '
        Me.SELBeltDimensions.Enabled = True
        Me.SELBeltDimensions.Location = New System.Drawing.Point(8, 20)
        Me.SELBeltDimensions.Name = "SELBeltDimensions"
        Me.SELBeltDimensions.OcxState = CType(resources.GetObject("SELBeltDimensions.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELBeltDimensions.Size = New System.Drawing.Size(304, 233)
        Me.SELBeltDimensions.TabIndex = 16
        '
        'PictureCalculatedresults
        '
        Me.PictureCalculatedresults.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureCalculatedresults.ErrorImage = Nothing
        Me.PictureCalculatedresults.Image = CType(resources.GetObject("PictureCalculatedresults.Image"), System.Drawing.Image)
        Me.PictureCalculatedresults.Location = New System.Drawing.Point(11, 8)
        Me.PictureCalculatedresults.Name = "PictureCalculatedresults"
        Me.PictureCalculatedresults.Size = New System.Drawing.Size(656, 153)
        Me.PictureCalculatedresults.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureCalculatedresults.TabIndex = 1
        Me.PictureCalculatedresults.TabStop = False
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.Enabled = False
        Me.lbl.Location = New System.Drawing.Point(-10000, 494)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(39, 13)
        Me.lbl.TabIndex = 22
        Me.lbl.Text = "Label1"
        Me.lbl.Visible = False
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(521, 487)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmSyncBelt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 520)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSyncBelt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSyncBelt"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.groupDesignParameters.ResumeLayout(False)
        Me.groupPulleyDimensions2.ResumeLayout(False)
        CType(Me.SELPulleyDimensions2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupPulleyDimensions1.ResumeLayout(False)
        CType(Me.SELPulleyDimensions1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupCalculationParameters.ResumeLayout(False)
        CType(Me.SELCalculationParameters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureDesignParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupCalculatedResults.ResumeLayout(False)
        Me.groupPullyParameters2.ResumeLayout(False)
        CType(Me.SELPulleyParameters2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupFactors.ResumeLayout(False)
        CType(Me.SELFactors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupGeneralResults.ResumeLayout(False)
        CType(Me.SELGeneralResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupStrengthValidation.ResumeLayout(False)
        Me.GroupStrengthValidation.PerformLayout()
        CType(Me.SELStrengthValidation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupPullyParameters.ResumeLayout(False)
        CType(Me.SELPulleyParameters1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.groupGrooveDimensions.ResumeLayout(False)
        CType(Me.SELGrooveDimensions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBeltDimensions.ResumeLayout(False)
        CType(Me.SELBeltDimensions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureCalculatedresults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
