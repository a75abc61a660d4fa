Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChains))
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.lbl = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.groupDesignParameters = New System.Windows.Forms.GroupBox()
        Me.groupDesignParameters3 = New System.Windows.Forms.GroupBox()
        Me.SEListControl3 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupDesignParameters2 = New System.Windows.Forms.GroupBox()
        Me.SEListControl2 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupDesignParameters1 = New System.Windows.Forms.GroupBox()
        Me.SEListControl1 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.btnOpion = New System.Windows.Forms.Button()
        Me.pictureDesignParameters = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.groupCalculatedResults = New System.Windows.Forms.GroupBox()
        Me.groupCalculatedResults3 = New System.Windows.Forms.GroupBox()
        Me.SEListControl6 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupCalculatedResults2 = New System.Windows.Forms.GroupBox()
        Me.SEListControl5 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.groupStrengthValidation = New System.Windows.Forms.GroupBox()
        Me.SEListControl7 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.btnDisplayFailuerForm = New System.Windows.Forms.Button()
        Me.txtStrengthCheck = New System.Windows.Forms.TextBox()
        Me.lblStrengthValidation = New System.Windows.Forms.Label()
        Me.groupCalculatedResults1 = New System.Windows.Forms.GroupBox()
        Me.SEListControl4 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.groupDimensions = New System.Windows.Forms.GroupBox()
        Me.groupDimensions3 = New System.Windows.Forms.GroupBox()
        Me.SeListControl10 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.radioMin = New System.Windows.Forms.RadioButton()
        Me.radioMax = New System.Windows.Forms.RadioButton()
        Me.lblDimensions = New System.Windows.Forms.Label()
        Me.groupDimensions2 = New System.Windows.Forms.GroupBox()
        Me.SeListControl9 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupDimensions1 = New System.Windows.Forms.GroupBox()
        Me.SEListControl8 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.PictureCalculatedresults = New System.Windows.Forms.PictureBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabPage1.SuspendLayout()
        Me.groupDesignParameters.SuspendLayout()
        Me.groupDesignParameters3.SuspendLayout()
        CType(Me.SEListControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDesignParameters2.SuspendLayout()
        CType(Me.SEListControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDesignParameters1.SuspendLayout()
        CType(Me.SEListControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureDesignParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.groupCalculatedResults.SuspendLayout()
        Me.groupCalculatedResults3.SuspendLayout()
        CType(Me.SEListControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupCalculatedResults2.SuspendLayout()
        CType(Me.SEListControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupStrengthValidation.SuspendLayout()
        CType(Me.SEListControl7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupCalculatedResults1.SuspendLayout()
        CType(Me.SEListControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.groupDimensions.SuspendLayout()
        Me.groupDimensions3.SuspendLayout()
        CType(Me.SeListControl10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDimensions2.SuspendLayout()
        CType(Me.SeListControl9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDimensions1.SuspendLayout()
        CType(Me.SEListControl8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureCalculatedresults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(301, 487)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(386, 487)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(471, 487)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(641, 487)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'lbl
        '
        Me.lbl.Enabled = False
        Me.lbl.Location = New System.Drawing.Point(-10000, 496)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(212, 16)
        Me.lbl.TabIndex = 17
        Me.lbl.Text = "Adjust Center Distance "
        Me.lbl.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.groupDesignParameters)
        Me.TabPage1.Controls.Add(Me.btnOpion)
        Me.TabPage1.Controls.Add(Me.pictureDesignParameters)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(703, 445)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Design Parameters"
        '
        'groupDesignParameters
        '
        Me.groupDesignParameters.Controls.Add(Me.groupDesignParameters3)
        Me.groupDesignParameters.Controls.Add(Me.groupDesignParameters2)
        Me.groupDesignParameters.Controls.Add(Me.groupDesignParameters1)
        Me.groupDesignParameters.Location = New System.Drawing.Point(9, 168)
        Me.groupDesignParameters.Name = "groupDesignParameters"
        Me.groupDesignParameters.Size = New System.Drawing.Size(679, 241)
        Me.groupDesignParameters.TabIndex = 4
        Me.groupDesignParameters.TabStop = False
        Me.groupDesignParameters.FlatStyle = FlatStyle.System
        '
        'groupDesignParameters3
        '
        Me.groupDesignParameters3.Controls.Add(Me.SEListControl3)
        Me.groupDesignParameters3.Location = New System.Drawing.Point(337, 123)
        Me.groupDesignParameters3.Name = "groupDesignParameters3"
        Me.groupDesignParameters3.Size = New System.Drawing.Size(336, 112)
        Me.groupDesignParameters3.TabIndex = 8
        Me.groupDesignParameters3.TabStop = False
        Me.groupDesignParameters3.Text = "No Caption *****"
        Me.groupDesignParameters3.FlatStyle = FlatStyle.System
        '
        'SEListControl3
        '
        Me.SEListControl3.Enabled = True
        Me.SEListControl3.Location = New System.Drawing.Point(8, 19)
        Me.SEListControl3.Name = "SEListControl3"
        Me.SEListControl3.OcxState = CType(resources.GetObject("SEListControl3.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl3.Size = New System.Drawing.Size(322, 87)
        Me.SEListControl3.TabIndex = 8
        '
        'groupDesignParameters2
        '
        Me.groupDesignParameters2.Controls.Add(Me.SEListControl2)
        Me.groupDesignParameters2.Location = New System.Drawing.Point(337, 11)
        Me.groupDesignParameters2.Name = "groupDesignParameters2"
        Me.groupDesignParameters2.Size = New System.Drawing.Size(336, 110)
        Me.groupDesignParameters2.TabIndex = 7
        Me.groupDesignParameters2.TabStop = False
        Me.groupDesignParameters2.Text = "Sprocket Dimensions ******"
        Me.groupDesignParameters2.FlatStyle = FlatStyle.System
        '
        'SEListControl2
        '
        Me.SEListControl2.Enabled = True
        Me.SEListControl2.Location = New System.Drawing.Point(8, 19)
        Me.SEListControl2.Name = "SEListControl2"
        Me.SEListControl2.OcxState = CType(resources.GetObject("SEListControl2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl2.Size = New System.Drawing.Size(322, 85)
        Me.SEListControl2.TabIndex = 7
        '
        'groupDesignParameters1
        '
        Me.groupDesignParameters1.Controls.Add(Me.SEListControl1)
        Me.groupDesignParameters1.Location = New System.Drawing.Point(10, 14)
        Me.groupDesignParameters1.Name = "groupDesignParameters1"
        Me.groupDesignParameters1.Size = New System.Drawing.Size(312, 221)
        Me.groupDesignParameters1.TabIndex = 6
        Me.groupDesignParameters1.TabStop = False
        Me.groupDesignParameters1.Text = "Design Parameters *****"
        Me.groupDesignParameters1.FlatStyle = FlatStyle.System
        '
        'SEListControl1
        '
        Me.SEListControl1.Enabled = True
        Me.SEListControl1.Location = New System.Drawing.Point(8, 20)
        Me.SEListControl1.Name = "SEListControl1"
        Me.SEListControl1.OcxState = CType(resources.GetObject("SEListControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl1.Size = New System.Drawing.Size(296, 192)
        Me.SEListControl1.TabIndex = 6
        '
        'btnOpion
        '
        Me.btnOpion.Location = New System.Drawing.Point(585, 414)
        Me.btnOpion.Name = "btnOpion"
        Me.btnOpion.Size = New System.Drawing.Size(103, 25)
        Me.btnOpion.TabIndex = 9
        Me.btnOpion.Text = "btnOpion"
        '
        'pictureDesignParameters
        '
        Me.pictureDesignParameters.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictureDesignParameters.Image = CType(resources.GetObject("pictureDesignParameters.Image"), System.Drawing.Image)
        Me.pictureDesignParameters.Location = New System.Drawing.Point(8, 8)
        Me.pictureDesignParameters.Name = "pictureDesignParameters"
        Me.pictureDesignParameters.Size = New System.Drawing.Size(680, 153)
        Me.pictureDesignParameters.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictureDesignParameters.TabIndex = 0
        Me.pictureDesignParameters.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.groupCalculatedResults)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(703, 445)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Calculation Results"
        '
        'groupCalculatedResults
        '
        Me.groupCalculatedResults.Controls.Add(Me.groupCalculatedResults3)
        Me.groupCalculatedResults.Controls.Add(Me.groupCalculatedResults2)
        Me.groupCalculatedResults.Controls.Add(Me.PictureBox1)
        Me.groupCalculatedResults.Controls.Add(Me.groupStrengthValidation)
        Me.groupCalculatedResults.Controls.Add(Me.groupCalculatedResults1)
        Me.groupCalculatedResults.Location = New System.Drawing.Point(9, 8)
        Me.groupCalculatedResults.Name = "groupCalculatedResults"
        Me.groupCalculatedResults.Size = New System.Drawing.Size(680, 424)
        Me.groupCalculatedResults.TabIndex = 14
        Me.groupCalculatedResults.TabStop = False
        Me.groupCalculatedResults.FlatStyle = FlatStyle.System
        '
        'groupCalculatedResults3
        '
        Me.groupCalculatedResults3.Controls.Add(Me.SEListControl6)
        Me.groupCalculatedResults3.Location = New System.Drawing.Point(8, 264)
        Me.groupCalculatedResults3.Name = "groupCalculatedResults3"
        Me.groupCalculatedResults3.Size = New System.Drawing.Size(335, 153)
        Me.groupCalculatedResults3.TabIndex = 12
        Me.groupCalculatedResults3.TabStop = False
        Me.groupCalculatedResults3.Text = "Forces ********"
        Me.groupCalculatedResults3.FlatStyle = FlatStyle.System
        '
        'SEListControl6
        '
        Me.SEListControl6.Enabled = True
        Me.SEListControl6.Location = New System.Drawing.Point(8, 21)
        Me.SEListControl6.Name = "SEListControl6"
        Me.SEListControl6.OcxState = CType(resources.GetObject("SEListControl6.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl6.Size = New System.Drawing.Size(316, 125)
        Me.SEListControl6.TabIndex = 12
        '
        'groupCalculatedResults2
        '
        Me.groupCalculatedResults2.Controls.Add(Me.SEListControl5)
        Me.groupCalculatedResults2.Location = New System.Drawing.Point(8, 166)
        Me.groupCalculatedResults2.Name = "groupCalculatedResults2"
        Me.groupCalculatedResults2.Size = New System.Drawing.Size(335, 92)
        Me.groupCalculatedResults2.TabIndex = 11
        Me.groupCalculatedResults2.TabStop = False
        Me.groupCalculatedResults2.Text = "General Results *******"
        Me.groupCalculatedResults2.FlatStyle = FlatStyle.System
        '
        'SEListControl5
        '
        Me.SEListControl5.Enabled = True
        Me.SEListControl5.Location = New System.Drawing.Point(8, 19)
        Me.SEListControl5.Name = "SEListControl5"
        Me.SEListControl5.OcxState = CType(resources.GetObject("SEListControl5.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl5.Size = New System.Drawing.Size(316, 65)
        Me.SEListControl5.TabIndex = 11
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(354, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(320, 144)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'groupStrengthValidation
        '
        Me.groupStrengthValidation.Controls.Add(Me.SEListControl7)
        Me.groupStrengthValidation.Controls.Add(Me.btnDisplayFailuerForm)
        Me.groupStrengthValidation.Controls.Add(Me.txtStrengthCheck)
        Me.groupStrengthValidation.Controls.Add(Me.lblStrengthValidation)
        Me.groupStrengthValidation.Location = New System.Drawing.Point(354, 167)
        Me.groupStrengthValidation.Name = "groupStrengthValidation"
        Me.groupStrengthValidation.Size = New System.Drawing.Size(320, 249)
        Me.groupStrengthValidation.TabIndex = 13
        Me.groupStrengthValidation.TabStop = False
        Me.groupStrengthValidation.Text = "******"
        Me.groupStrengthValidation.FlatStyle = FlatStyle.System
        '
        'SEListControl7
        '
        Me.SEListControl7.Enabled = True
        Me.SEListControl7.Location = New System.Drawing.Point(13, 53)
        Me.SEListControl7.Name = "SEListControl7"
        Me.SEListControl7.OcxState = CType(resources.GetObject("SEListControl7.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl7.Size = New System.Drawing.Size(293, 190)
        Me.SEListControl7.TabIndex = 13
        '
        'btnDisplayFailuerForm
        '
        Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(282, 16)
        Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
        Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(24, 24)
        Me.btnDisplayFailuerForm.TabIndex = 14
        Me.btnDisplayFailuerForm.Text = "?"
        '
        'txtStrengthCheck
        '
        Me.txtStrengthCheck.ForeColor = System.Drawing.Color.White
        Me.txtStrengthCheck.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtStrengthCheck.Location = New System.Drawing.Point(172, 18)
        Me.txtStrengthCheck.Name = "txtStrengthCheck"
        Me.txtStrengthCheck.ReadOnly = True
        Me.txtStrengthCheck.Size = New System.Drawing.Size(100, 20)
        Me.txtStrengthCheck.TabIndex = 14
        Me.txtStrengthCheck.TabStop = False
        Me.txtStrengthCheck.Text = "P"
        Me.txtStrengthCheck.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStrengthValidation
        '
        Me.lblStrengthValidation.AutoSize = True
        Me.lblStrengthValidation.Location = New System.Drawing.Point(8, 20)
        Me.lblStrengthValidation.Name = "lblStrengthValidation"
        Me.lblStrengthValidation.Size = New System.Drawing.Size(39, 13)
        Me.lblStrengthValidation.TabIndex = 12
        Me.lblStrengthValidation.Text = "Label2"
        '
        'groupCalculatedResults1
        '
        Me.groupCalculatedResults1.Controls.Add(Me.SEListControl4)
        Me.groupCalculatedResults1.Location = New System.Drawing.Point(8, 16)
        Me.groupCalculatedResults1.Name = "groupCalculatedResults1"
        Me.groupCalculatedResults1.Size = New System.Drawing.Size(335, 144)
        Me.groupCalculatedResults1.TabIndex = 10
        Me.groupCalculatedResults1.TabStop = False
        Me.groupCalculatedResults1.Text = "Sprocket Parameters *******"
        Me.groupCalculatedResults1.FlatStyle = FlatStyle.System
        '
        'SEListControl4
        '
        Me.SEListControl4.Enabled = True
        Me.SEListControl4.Location = New System.Drawing.Point(8, 25)
        Me.SEListControl4.Name = "SEListControl4"
        Me.SEListControl4.OcxState = CType(resources.GetObject("SEListControl4.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl4.Size = New System.Drawing.Size(316, 108)
        Me.SEListControl4.TabIndex = 10
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.groupDimensions)
        Me.TabPage3.Controls.Add(Me.PictureCalculatedresults)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(703, 445)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Calculated Dimensions"
        '
        'groupDimensions
        '
        Me.groupDimensions.Controls.Add(Me.groupDimensions3)
        Me.groupDimensions.Controls.Add(Me.radioMin)
        Me.groupDimensions.Controls.Add(Me.radioMax)
        Me.groupDimensions.Controls.Add(Me.lblDimensions)
        Me.groupDimensions.Controls.Add(Me.groupDimensions2)
        Me.groupDimensions.Controls.Add(Me.groupDimensions1)
        Me.groupDimensions.Location = New System.Drawing.Point(9, 168)
        Me.groupDimensions.Name = "groupDimensions"
        Me.groupDimensions.Size = New System.Drawing.Size(679, 268)
        Me.groupDimensions.TabIndex = 20
        Me.groupDimensions.TabStop = False
        Me.groupDimensions.FlatStyle = FlatStyle.System
        '
        'groupDimensions3
        '
        Me.groupDimensions3.Controls.Add(Me.SeListControl10)
        Me.groupDimensions3.Location = New System.Drawing.Point(337, 160)
        Me.groupDimensions3.Name = "groupDimensions3"
        Me.groupDimensions3.Size = New System.Drawing.Size(328, 96)
        Me.groupDimensions3.TabIndex = 19
        Me.groupDimensions3.TabStop = False
        Me.groupDimensions3.Text = "No Caption *****"
        Me.groupDimensions3.FlatStyle = FlatStyle.System
        '
        'SeListControl10
        '
        Me.SeListControl10.Enabled = True
        Me.SeListControl10.Location = New System.Drawing.Point(8, 23)
        Me.SeListControl10.Name = "SeListControl10"
        Me.SeListControl10.OcxState = CType(resources.GetObject("SeListControl10.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SeListControl10.Size = New System.Drawing.Size(310, 65)
        Me.SeListControl10.TabIndex = 19
        '
        'radioMin
        '
        Me.radioMin.Location = New System.Drawing.Point(565, 11)
        Me.radioMin.Name = "radioMin"
        Me.radioMin.Size = New System.Drawing.Size(100, 25)
        Me.radioMin.TabIndex = 17
        Me.radioMin.Text = "Min"
        '
        'radioMax
        '
        Me.radioMax.Location = New System.Drawing.Point(450, 11)
        Me.radioMax.Name = "radioMax"
        Me.radioMax.Size = New System.Drawing.Size(100, 25)
        Me.radioMax.TabIndex = 16
        Me.radioMax.Text = "Max"
        '
        'lblDimensions
        '
        Me.lblDimensions.AutoSize = True
        Me.lblDimensions.Location = New System.Drawing.Point(334, 17)
        Me.lblDimensions.Name = "lblDimensions"
        Me.lblDimensions.Size = New System.Drawing.Size(37, 13)
        Me.lblDimensions.TabIndex = 11
        Me.lblDimensions.Text = "Dimen"
        '
        'groupDimensions2
        '
        Me.groupDimensions2.Controls.Add(Me.SeListControl9)
        Me.groupDimensions2.Location = New System.Drawing.Point(337, 41)
        Me.groupDimensions2.Name = "groupDimensions2"
        Me.groupDimensions2.Size = New System.Drawing.Size(328, 111)
        Me.groupDimensions2.TabIndex = 18
        Me.groupDimensions2.TabStop = False
        Me.groupDimensions2.Text = "Sprocket Dimensions ***"
        Me.groupDimensions2.FlatStyle = FlatStyle.System
        '
        'SeListControl9
        '
        Me.SeListControl9.Enabled = True
        Me.SeListControl9.Location = New System.Drawing.Point(8, 19)
        Me.SeListControl9.Name = "SeListControl9"
        Me.SeListControl9.OcxState = CType(resources.GetObject("SeListControl9.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SeListControl9.Size = New System.Drawing.Size(310, 85)
        Me.SeListControl9.TabIndex = 18
        '
        'groupDimensions1
        '
        Me.groupDimensions1.Controls.Add(Me.SEListControl8)
        Me.groupDimensions1.Location = New System.Drawing.Point(10, 11)
        Me.groupDimensions1.Name = "groupDimensions1"
        Me.groupDimensions1.Size = New System.Drawing.Size(312, 245)
        Me.groupDimensions1.TabIndex = 15
        Me.groupDimensions1.TabStop = False
        Me.groupDimensions1.Text = "Chain Dimensions"
        Me.groupDimensions1.FlatStyle = FlatStyle.System
        '
        'SEListControl8
        '
        Me.SEListControl8.Enabled = True
        Me.SEListControl8.Location = New System.Drawing.Point(8, 24)
        Me.SEListControl8.Name = "SEListControl8"
        Me.SEListControl8.OcxState = CType(resources.GetObject("SEListControl8.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListControl8.Size = New System.Drawing.Size(296, 213)
        Me.SEListControl8.TabIndex = 15
        '
        'PictureCalculatedresults
        '
        Me.PictureCalculatedresults.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureCalculatedresults.Image = CType(resources.GetObject("PictureCalculatedresults.Image"), System.Drawing.Image)
        Me.PictureCalculatedresults.Location = New System.Drawing.Point(8, 8)
        Me.PictureCalculatedresults.Name = "PictureCalculatedresults"
        Me.PictureCalculatedresults.Size = New System.Drawing.Size(680, 153)
        Me.PictureCalculatedresults.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureCalculatedresults.TabIndex = 1
        Me.PictureCalculatedresults.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(9, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(711, 471)
        Me.TabControl1.TabIndex = 5
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(556, 487)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmChains
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(732, 520)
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
        Me.Name = "frmChains"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmComponentName"
        Me.TabPage1.ResumeLayout(False)
        Me.groupDesignParameters.ResumeLayout(False)
        Me.groupDesignParameters3.ResumeLayout(False)
        CType(Me.SEListControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDesignParameters2.ResumeLayout(False)
        CType(Me.SEListControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDesignParameters1.ResumeLayout(False)
        CType(Me.SEListControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureDesignParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.groupCalculatedResults.ResumeLayout(False)
        Me.groupCalculatedResults3.ResumeLayout(False)
        CType(Me.SEListControl6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupCalculatedResults2.ResumeLayout(False)
        CType(Me.SEListControl5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupStrengthValidation.ResumeLayout(False)
        Me.groupStrengthValidation.PerformLayout()
        CType(Me.SEListControl7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupCalculatedResults1.ResumeLayout(False)
        CType(Me.SEListControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.groupDimensions.ResumeLayout(False)
        Me.groupDimensions.PerformLayout()
        Me.groupDimensions3.ResumeLayout(False)
        CType(Me.SeListControl10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDimensions2.ResumeLayout(False)
        CType(Me.SeListControl9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDimensions1.ResumeLayout(False)
        CType(Me.SEListControl8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureCalculatedresults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Tears down the form's data access when it closes; the helper's CloseConnection1 runs only
    ''' when DbConnection was set, while the object references below are cleared in every case.
    ''' </summary>
    Private Sub frmChains_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not IsNothing(DbConnection) Then
            ' A connection that exists but is already closed skips both Close and Dispose here.
            If DbConnection.State = ConnectionState.Open Then
                DbConnection.Close()
                DbConnection.Dispose()
            End If
            ' Runs whether or not the connection was still open, so the helper's own connection is
            ' released too.
            dbObj.CloseConnection1()
            DbConnection = Nothing
        End If

        ' Cleared even when no connection existed, so these objects are unusable once the form has
        ' closed.
        dbObj = Nothing
        regObj = Nothing
        regionalObj = Nothing
        Chains = Nothing
        ' Releases the form's controls after the shared objects are dropped.
        Dispose(True)
    End Sub

    ''' <summary>
    ''' Raised when the user asks for help (for example with F1) and opens the help page that
    ''' matches the selected tab.
    ''' </summary>
    Private Sub frmChains_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Any failure to open help is caught and ignored, so the form stays open.
        Try
            ' The help page follows the selected tab's index; a new or reordered tab needs a
            ' matching case here, and any other index opens nothing.
            Select Case TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "Sprockets_DesignTab.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "Sprockets_CalcResults.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "Sprockets_CalcDim.htm")
            End Select

        Catch ex As Exception
        End Try

    End Sub

End Class
End Namespace
