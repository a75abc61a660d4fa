Namespace WormGear
Partial Class frmWormGear
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWormGear))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnMaterial = New System.Windows.Forms.Button()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.groupDesignParameters = New System.Windows.Forms.GroupBox()
        Me.groupDesignParameters3 = New System.Windows.Forms.GroupBox()
        Me.chkUser = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.groupDesignParameters2 = New System.Windows.Forms.GroupBox()
        Me.SEListCtrl2 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupDesignParameters1 = New System.Windows.Forms.GroupBox()
        Me.SEListCtrl1 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnAdvanced = New System.Windows.Forms.Button()
        Me.groupCalculatedResults = New System.Windows.Forms.GroupBox()
        Me.groupCalculatedResults2 = New System.Windows.Forms.GroupBox()
        Me.SEListCtrl5 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupCalculatedResults4 = New System.Windows.Forms.GroupBox()
        Me.SEListCtrl6 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupCalculatedResults3 = New System.Windows.Forms.GroupBox()
        Me.SEListCtrl7 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.btnDisplayFailuerForm = New System.Windows.Forms.Button()
        Me.txtStrengthCheck = New System.Windows.Forms.TextBox()
        Me.lblStrengthCheck = New System.Windows.Forms.Label()
        Me.groupCalculatedResults1 = New System.Windows.Forms.GroupBox()
        Me.SEListCtrl4 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.groupCalculatedDimensions = New System.Windows.Forms.GroupBox()
        Me.SEListCtrl8 = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.groupDesignParameters.SuspendLayout()
        Me.groupDesignParameters3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDesignParameters2.SuspendLayout()
        CType(Me.SEListCtrl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDesignParameters1.SuspendLayout()
        CType(Me.SEListCtrl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.groupCalculatedResults.SuspendLayout()
        Me.groupCalculatedResults2.SuspendLayout()
        CType(Me.SEListCtrl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupCalculatedResults4.SuspendLayout()
        CType(Me.SEListCtrl6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupCalculatedResults3.SuspendLayout()
        CType(Me.SEListCtrl7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupCalculatedResults1.SuspendLayout()
        CType(Me.SEListCtrl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.groupCalculatedDimensions.SuspendLayout()
        CType(Me.SEListCtrl8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(9, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 488)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnMaterial)
        Me.TabPage1.Controls.Add(Me.btnOptions)
        Me.TabPage1.Controls.Add(Me.groupDesignParameters)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(672, 462)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnMaterial
        '
        Me.btnMaterial.Location = New System.Drawing.Point(561, 431)
        Me.btnMaterial.Name = "btnMaterial"
        Me.btnMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnMaterial.TabIndex = 10
        Me.btnMaterial.Text = "Button1"
        Me.btnMaterial.UseVisualStyleBackColor = True
        '
        'btnOptions
        '
        Me.btnOptions.Location = New System.Drawing.Point(452, 431)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(103, 25)
        Me.btnOptions.TabIndex = 9
        Me.btnOptions.Text = "Button1"
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'groupDesignParameters
        '
        Me.groupDesignParameters.Controls.Add(Me.groupDesignParameters3)
        Me.groupDesignParameters.Controls.Add(Me.groupDesignParameters2)
        Me.groupDesignParameters.Controls.Add(Me.groupDesignParameters1)
        Me.groupDesignParameters.Location = New System.Drawing.Point(9, 161)
        Me.groupDesignParameters.Name = "groupDesignParameters"
        Me.groupDesignParameters.Size = New System.Drawing.Size(656, 264)
        Me.groupDesignParameters.TabIndex = 1
        Me.groupDesignParameters.TabStop = False
        Me.groupDesignParameters.FlatStyle = FlatStyle.System
        '
        'groupDesignParameters3
        '
        Me.groupDesignParameters3.Controls.Add(Me.chkUser)
        Me.groupDesignParameters3.Controls.Add(Me.Panel1)
        Me.groupDesignParameters3.Location = New System.Drawing.Point(338, 22)
        Me.groupDesignParameters3.Name = "groupDesignParameters3"
        Me.groupDesignParameters3.Size = New System.Drawing.Size(312, 233)
        Me.groupDesignParameters3.TabIndex = 8
        Me.groupDesignParameters3.TabStop = False
        Me.groupDesignParameters3.Text = "GroupBox1"
        Me.groupDesignParameters3.FlatStyle = FlatStyle.System
        '
        'chkUser
        '
        Me.chkUser.Location = New System.Drawing.Point(15, 15)
        Me.chkUser.Name = "chkUser"
        Me.chkUser.Size = New System.Drawing.Size(289, 32)
        Me.chkUser.TabIndex = 5
        Me.chkUser.Text = "chkUser"
        Me.chkUser.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.DataGridView1)
        Me.Panel1.Location = New System.Drawing.Point(13, 53)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(293, 172)
        Me.Panel1.TabIndex = 1
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(289, 168)
        Me.DataGridView1.TabIndex = 2
        '
        'groupDesignParameters2
        '
        Me.groupDesignParameters2.Controls.Add(Me.SEListCtrl2)
        Me.groupDesignParameters2.Location = New System.Drawing.Point(10, 153)
        Me.groupDesignParameters2.Name = "groupDesignParameters2"
        Me.groupDesignParameters2.Size = New System.Drawing.Size(312, 105)
        Me.groupDesignParameters2.TabIndex = 7
        Me.groupDesignParameters2.TabStop = False
        Me.groupDesignParameters2.Text = "GroupBox3"
        Me.groupDesignParameters2.FlatStyle = FlatStyle.System
        '
        'SEListCtrl2
        '
        Me.SEListCtrl2.Enabled = True
        Me.SEListCtrl2.Location = New System.Drawing.Point(6, 19)
        Me.SEListCtrl2.Name = "SEListCtrl2"
        Me.SEListCtrl2.OcxState = CType(resources.GetObject("SEListCtrl2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListCtrl2.Size = New System.Drawing.Size(295, 80)
        Me.SEListCtrl2.TabIndex = 7
        '
        'groupDesignParameters1
        '
        Me.groupDesignParameters1.Controls.Add(Me.SEListCtrl1)
        Me.groupDesignParameters1.Location = New System.Drawing.Point(10, 22)
        Me.groupDesignParameters1.Name = "groupDesignParameters1"
        Me.groupDesignParameters1.Size = New System.Drawing.Size(312, 125)
        Me.groupDesignParameters1.TabIndex = 6
        Me.groupDesignParameters1.TabStop = False
        Me.groupDesignParameters1.Text = "GroupBox2"
        Me.groupDesignParameters1.FlatStyle = FlatStyle.System
        '
        'SEListCtrl1
        '
        Me.SEListCtrl1.Enabled = True
        Me.SEListCtrl1.Location = New System.Drawing.Point(6, 19)
        Me.SEListCtrl1.Name = "SEListCtrl1"
        Me.SEListCtrl1.OcxState = CType(resources.GetObject("SEListCtrl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListCtrl1.Size = New System.Drawing.Size(296, 101)
        Me.SEListCtrl1.TabIndex = 6
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(656, 153)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnAdvanced)
        Me.TabPage2.Controls.Add(Me.groupCalculatedResults)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(672, 462)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnAdvanced
        '
        Me.btnAdvanced.Location = New System.Drawing.Point(561, 431)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(103, 25)
        Me.btnAdvanced.TabIndex = 14
        Me.btnAdvanced.Text = "btnAdvanced"
        '
        'groupCalculatedResults
        '
        Me.groupCalculatedResults.Controls.Add(Me.groupCalculatedResults2)
        Me.groupCalculatedResults.Controls.Add(Me.groupCalculatedResults4)
        Me.groupCalculatedResults.Controls.Add(Me.groupCalculatedResults3)
        Me.groupCalculatedResults.Controls.Add(Me.groupCalculatedResults1)
        Me.groupCalculatedResults.Location = New System.Drawing.Point(8, 3)
        Me.groupCalculatedResults.Name = "groupCalculatedResults"
        Me.groupCalculatedResults.Size = New System.Drawing.Size(656, 422)
        Me.groupCalculatedResults.TabIndex = 0
        Me.groupCalculatedResults.TabStop = False
        Me.groupCalculatedResults.FlatStyle = FlatStyle.System
        '
        'groupCalculatedResults2
        '
        Me.groupCalculatedResults2.Controls.Add(Me.SEListCtrl5)
        Me.groupCalculatedResults2.Location = New System.Drawing.Point(10, 236)
        Me.groupCalculatedResults2.Name = "groupCalculatedResults2"
        Me.groupCalculatedResults2.Size = New System.Drawing.Size(311, 180)
        Me.groupCalculatedResults2.TabIndex = 12
        Me.groupCalculatedResults2.TabStop = False
        Me.groupCalculatedResults2.Text = "GroupBox1"
        Me.groupCalculatedResults2.FlatStyle = FlatStyle.System
        '
        'SEListCtrl5
        '
        Me.SEListCtrl5.Enabled = True
        Me.SEListCtrl5.Location = New System.Drawing.Point(7, 24)
        Me.SEListCtrl5.Name = "SEListCtrl5"
        Me.SEListCtrl5.OcxState = CType(resources.GetObject("SEListCtrl5.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListCtrl5.Size = New System.Drawing.Size(298, 150)
        Me.SEListCtrl5.TabIndex = 12
        '
        'groupCalculatedResults4
        '
        Me.groupCalculatedResults4.Controls.Add(Me.SEListCtrl6)
        Me.groupCalculatedResults4.Location = New System.Drawing.Point(340, 236)
        Me.groupCalculatedResults4.Name = "groupCalculatedResults4"
        Me.groupCalculatedResults4.Size = New System.Drawing.Size(310, 180)
        Me.groupCalculatedResults4.TabIndex = 13
        Me.groupCalculatedResults4.TabStop = False
        Me.groupCalculatedResults4.Text = "GroupBox2"
        Me.groupCalculatedResults4.FlatStyle = FlatStyle.System
        '
        'SEListCtrl6
        '
        Me.SEListCtrl6.Enabled = True
        Me.SEListCtrl6.Location = New System.Drawing.Point(9, 24)
        Me.SEListCtrl6.Name = "SEListCtrl6"
        Me.SEListCtrl6.OcxState = CType(resources.GetObject("SEListCtrl6.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListCtrl6.Size = New System.Drawing.Size(295, 150)
        Me.SEListCtrl6.TabIndex = 13
        '
        'groupCalculatedResults3
        '
        Me.groupCalculatedResults3.Controls.Add(Me.SEListCtrl7)
        Me.groupCalculatedResults3.Controls.Add(Me.btnDisplayFailuerForm)
        Me.groupCalculatedResults3.Controls.Add(Me.txtStrengthCheck)
        Me.groupCalculatedResults3.Controls.Add(Me.lblStrengthCheck)
        Me.groupCalculatedResults3.Location = New System.Drawing.Point(340, 18)
        Me.groupCalculatedResults3.Name = "groupCalculatedResults3"
        Me.groupCalculatedResults3.Size = New System.Drawing.Size(310, 200)
        Me.groupCalculatedResults3.TabIndex = 13
        Me.groupCalculatedResults3.TabStop = False
        Me.groupCalculatedResults3.Text = "GroupBox2"
        Me.groupCalculatedResults3.FlatStyle = FlatStyle.System
        '
        'SEListCtrl7
        '
        Me.SEListCtrl7.Enabled = True
        Me.SEListCtrl7.Location = New System.Drawing.Point(9, 43)
        Me.SEListCtrl7.Name = "SEListCtrl7"
        Me.SEListCtrl7.OcxState = CType(resources.GetObject("SEListCtrl7.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListCtrl7.Size = New System.Drawing.Size(295, 149)
        Me.SEListCtrl7.TabIndex = 13
        '
        'btnDisplayFailuerForm
        '
        Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(267, 15)
        Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
        Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(30, 22)
        Me.btnDisplayFailuerForm.TabIndex = 12
        Me.btnDisplayFailuerForm.Text = "?"
        '
        'txtStrengthCheck
        '
        Me.txtStrengthCheck.AcceptsReturn = True
        Me.txtStrengthCheck.ForeColor = System.Drawing.Color.White
        Me.txtStrengthCheck.BackColor = System.Drawing.Color.White
        Me.txtStrengthCheck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStrengthCheck.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStrengthCheck.Location = New System.Drawing.Point(156, 16)
        Me.txtStrengthCheck.MaxLength = 0
        Me.txtStrengthCheck.Name = "txtStrengthCheck"
        Me.txtStrengthCheck.ReadOnly = True
        Me.txtStrengthCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStrengthCheck.Size = New System.Drawing.Size(105, 20)
        Me.txtStrengthCheck.TabIndex = 29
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
        Me.lblStrengthCheck.TabIndex = 28
        Me.lblStrengthCheck.Text = "Strength Check"
        '
        'groupCalculatedResults1
        '
        Me.groupCalculatedResults1.Controls.Add(Me.SEListCtrl4)
        Me.groupCalculatedResults1.Location = New System.Drawing.Point(8, 19)
        Me.groupCalculatedResults1.Name = "groupCalculatedResults1"
        Me.groupCalculatedResults1.Size = New System.Drawing.Size(313, 200)
        Me.groupCalculatedResults1.TabIndex = 11
        Me.groupCalculatedResults1.TabStop = False
        Me.groupCalculatedResults1.Text = "GroupBox1"
        Me.groupCalculatedResults1.FlatStyle = FlatStyle.System
        '
        'SEListCtrl4
        '
        Me.SEListCtrl4.Enabled = True
        Me.SEListCtrl4.Location = New System.Drawing.Point(9, 19)
        Me.SEListCtrl4.Name = "SEListCtrl4"
        Me.SEListCtrl4.OcxState = CType(resources.GetObject("SEListCtrl4.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListCtrl4.Size = New System.Drawing.Size(298, 170)
        Me.SEListCtrl4.TabIndex = 11
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.groupCalculatedDimensions)
        Me.TabPage3.Controls.Add(Me.PictureBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(672, 462)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'groupCalculatedDimensions
        '
        Me.groupCalculatedDimensions.Controls.Add(Me.SEListCtrl8)
        Me.groupCalculatedDimensions.Location = New System.Drawing.Point(9, 167)
        Me.groupCalculatedDimensions.Name = "groupCalculatedDimensions"
        Me.groupCalculatedDimensions.Size = New System.Drawing.Size(656, 271)
        Me.groupCalculatedDimensions.TabIndex = 15
        Me.groupCalculatedDimensions.TabStop = False
        Me.groupCalculatedDimensions.Text = "GroupBox1"
        Me.groupCalculatedDimensions.FlatStyle = FlatStyle.System
        '
        'SEListCtrl8
        '
        Me.SEListCtrl8.Enabled = True
        Me.SEListCtrl8.Location = New System.Drawing.Point(6, 15)
        Me.SEListCtrl8.Name = "SEListCtrl8"
        Me.SEListCtrl8.OcxState = CType(resources.GetObject("SEListCtrl8.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SEListCtrl8.Size = New System.Drawing.Size(644, 250)
        Me.SEListCtrl8.TabIndex = 15
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(656, 153)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 29
        Me.PictureBox2.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(606, 502)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(436, 502)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(351, 502)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(266, 502)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(521, 502)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmWormGear
        '
        Me.AcceptButton = Me.btnCalculate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 539)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWormGear"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmWormGear"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.groupDesignParameters.ResumeLayout(False)
        Me.groupDesignParameters3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDesignParameters2.ResumeLayout(False)
        CType(Me.SEListCtrl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDesignParameters1.ResumeLayout(False)
        CType(Me.SEListCtrl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.groupCalculatedResults.ResumeLayout(False)
        Me.groupCalculatedResults2.ResumeLayout(False)
        CType(Me.SEListCtrl5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupCalculatedResults4.ResumeLayout(False)
        CType(Me.SEListCtrl6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupCalculatedResults3.ResumeLayout(False)
        Me.groupCalculatedResults3.PerformLayout()
        CType(Me.SEListCtrl7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupCalculatedResults1.ResumeLayout(False)
        CType(Me.SEListCtrl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.groupCalculatedDimensions.ResumeLayout(False)
        CType(Me.SEListCtrl8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
End Namespace
