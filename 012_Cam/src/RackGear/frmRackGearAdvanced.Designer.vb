Namespace RackGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRackGearAdvanced
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnGearPara = New System.Windows.Forms.Button
        Me.frameAdditionalLoad = New System.Windows.Forms.GroupBox
        Me.txtDynaFactorP = New System.Windows.Forms.TextBox
        Me.txtFaceLoadFactP = New System.Windows.Forms.TextBox
        Me.txtFaceLoadFactR = New System.Windows.Forms.TextBox
        Me.txtTransverseLoadFactP = New System.Windows.Forms.TextBox
        Me.txtTransverseLoadFactR = New System.Windows.Forms.TextBox
        Me.txtDynaFactorR = New System.Windows.Forms.TextBox
        Me.lblDynaFactor = New System.Windows.Forms.Label
        Me.lblFaceLoadFact = New System.Windows.Forms.Label
        Me.lblTransverseLoadFact = New System.Windows.Forms.Label
        Me.lblPinion = New System.Windows.Forms.Label
        Me.lblRack = New System.Windows.Forms.Label
        Me.frameContact = New System.Windows.Forms.GroupBox
        Me.txtlLifeFactCR = New System.Windows.Forms.TextBox
        Me.txtElasticityFact = New System.Windows.Forms.TextBox
        Me.txtZoneFact = New System.Windows.Forms.TextBox
        Me.txtContactRatioFactC = New System.Windows.Forms.TextBox
        Me.txtlLifeFactCP = New System.Windows.Forms.TextBox
        Me.txtLubricantFact = New System.Windows.Forms.TextBox
        Me.txtVelocityFact = New System.Windows.Forms.TextBox
        Me.txtHelixAngleFactC = New System.Windows.Forms.TextBox
        Me.txtWorkHardenFact = New System.Windows.Forms.TextBox
        Me.lblElasticityFact = New System.Windows.Forms.Label
        Me.lblZoneFact = New System.Windows.Forms.Label
        Me.lblContactRatioFactC = New System.Windows.Forms.Label
        Me.lblLifeFactC = New System.Windows.Forms.Label
        Me.lblLubricantFact = New System.Windows.Forms.Label
        Me.lblVelocityFact = New System.Windows.Forms.Label
        Me.lblHelixAngleFactC = New System.Windows.Forms.Label
        Me.lblWorkHardenFact = New System.Windows.Forms.Label
        Me.frameBending = New System.Windows.Forms.GroupBox
        Me.txtStressCorrectFactR = New System.Windows.Forms.TextBox
        Me.txtlFormFactP = New System.Windows.Forms.TextBox
        Me.txtStressCorrectFactP = New System.Windows.Forms.TextBox
        Me.txtHelixAngleFactB = New System.Windows.Forms.TextBox
        Me.txtlFormFactR = New System.Windows.Forms.TextBox
        Me.txtContactRatioFactB = New System.Windows.Forms.TextBox
        Me.txtLifeFactBP = New System.Windows.Forms.TextBox
        Me.txtNotchFactP = New System.Windows.Forms.TextBox
        Me.txtNotchFactR = New System.Windows.Forms.TextBox
        Me.txtLifeFactBR = New System.Windows.Forms.TextBox
        Me.lblFormFact = New System.Windows.Forms.Label
        Me.lblStressCorrectFact = New System.Windows.Forms.Label
        Me.lblHelixAngleFactB = New System.Windows.Forms.Label
        Me.lblContactRatioFactB = New System.Windows.Forms.Label
        Me.lblLifeFactB = New System.Windows.Forms.Label
        Me.lblNotchFact = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.frameAdditionalLoad.SuspendLayout()
        Me.frameContact.SuspendLayout()
        Me.frameBending.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGearPara
        '
        Me.btnGearPara.BackColor = System.Drawing.SystemColors.Control
        Me.btnGearPara.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnGearPara.Location = New System.Drawing.Point(9, 570)
        Me.btnGearPara.Name = "btnGearPara"
        Me.btnGearPara.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnGearPara.Size = New System.Drawing.Size(143, 25)
        Me.btnGearPara.TabIndex = 0
        Me.btnGearPara.Text = "a"
        Me.btnGearPara.UseVisualStyleBackColor = True
        '
        'frameAdditionalLoad
        '
        Me.frameAdditionalLoad.Controls.Add(Me.txtDynaFactorP)
        Me.frameAdditionalLoad.Controls.Add(Me.txtFaceLoadFactP)
        Me.frameAdditionalLoad.Controls.Add(Me.txtFaceLoadFactR)
        Me.frameAdditionalLoad.Controls.Add(Me.txtTransverseLoadFactP)
        Me.frameAdditionalLoad.Controls.Add(Me.txtTransverseLoadFactR)
        Me.frameAdditionalLoad.Controls.Add(Me.txtDynaFactorR)
        Me.frameAdditionalLoad.Controls.Add(Me.lblDynaFactor)
        Me.frameAdditionalLoad.Controls.Add(Me.lblFaceLoadFact)
        Me.frameAdditionalLoad.Controls.Add(Me.lblTransverseLoadFact)
        Me.frameAdditionalLoad.Controls.Add(Me.lblPinion)
        Me.frameAdditionalLoad.Controls.Add(Me.lblRack)
        Me.frameAdditionalLoad.Location = New System.Drawing.Point(8, 8)
        Me.frameAdditionalLoad.Name = "frameAdditionalLoad"
        Me.frameAdditionalLoad.Size = New System.Drawing.Size(421, 123)
        Me.frameAdditionalLoad.TabIndex = 3
        Me.frameAdditionalLoad.TabStop = False
        Me.frameAdditionalLoad.Text = "Factors of Additional Load"
        Me.frameAdditionalLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtDynaFactorP
        '
        Me.txtDynaFactorP.AcceptsReturn = True
        Me.txtDynaFactorP.BackColor = System.Drawing.SystemColors.Control
        Me.txtDynaFactorP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDynaFactorP.Location = New System.Drawing.Point(223, 40)
        Me.txtDynaFactorP.MaxLength = 0
        Me.txtDynaFactorP.Name = "txtDynaFactorP"
        Me.txtDynaFactorP.ReadOnly = True
        Me.txtDynaFactorP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDynaFactorP.Size = New System.Drawing.Size(67, 20)
        Me.txtDynaFactorP.TabIndex = 3
        Me.txtDynaFactorP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFaceLoadFactP
        '
        Me.txtFaceLoadFactP.AcceptsReturn = True
        Me.txtFaceLoadFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtFaceLoadFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFaceLoadFactP.Location = New System.Drawing.Point(223, 67)
        Me.txtFaceLoadFactP.MaxLength = 0
        Me.txtFaceLoadFactP.Name = "txtFaceLoadFactP"
        Me.txtFaceLoadFactP.ReadOnly = True
        Me.txtFaceLoadFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFaceLoadFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtFaceLoadFactP.TabIndex = 5
        Me.txtFaceLoadFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFaceLoadFactR
        '
        Me.txtFaceLoadFactR.AcceptsReturn = True
        Me.txtFaceLoadFactR.BackColor = System.Drawing.SystemColors.Control
        Me.txtFaceLoadFactR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFaceLoadFactR.Location = New System.Drawing.Point(302, 67)
        Me.txtFaceLoadFactR.MaxLength = 0
        Me.txtFaceLoadFactR.Name = "txtFaceLoadFactR"
        Me.txtFaceLoadFactR.ReadOnly = True
        Me.txtFaceLoadFactR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFaceLoadFactR.Size = New System.Drawing.Size(67, 20)
        Me.txtFaceLoadFactR.TabIndex = 6
        Me.txtFaceLoadFactR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTransverseLoadFactP
        '
        Me.txtTransverseLoadFactP.AcceptsReturn = True
        Me.txtTransverseLoadFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtTransverseLoadFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTransverseLoadFactP.Location = New System.Drawing.Point(223, 94)
        Me.txtTransverseLoadFactP.MaxLength = 0
        Me.txtTransverseLoadFactP.Name = "txtTransverseLoadFactP"
        Me.txtTransverseLoadFactP.ReadOnly = True
        Me.txtTransverseLoadFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTransverseLoadFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtTransverseLoadFactP.TabIndex = 7
        Me.txtTransverseLoadFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTransverseLoadFactR
        '
        Me.txtTransverseLoadFactR.AcceptsReturn = True
        Me.txtTransverseLoadFactR.BackColor = System.Drawing.SystemColors.Control
        Me.txtTransverseLoadFactR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTransverseLoadFactR.Location = New System.Drawing.Point(302, 94)
        Me.txtTransverseLoadFactR.MaxLength = 0
        Me.txtTransverseLoadFactR.Name = "txtTransverseLoadFactR"
        Me.txtTransverseLoadFactR.ReadOnly = True
        Me.txtTransverseLoadFactR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTransverseLoadFactR.Size = New System.Drawing.Size(67, 20)
        Me.txtTransverseLoadFactR.TabIndex = 8
        Me.txtTransverseLoadFactR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDynaFactorR
        '
        Me.txtDynaFactorR.AcceptsReturn = True
        Me.txtDynaFactorR.BackColor = System.Drawing.SystemColors.Control
        Me.txtDynaFactorR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDynaFactorR.Location = New System.Drawing.Point(302, 40)
        Me.txtDynaFactorR.MaxLength = 0
        Me.txtDynaFactorR.Name = "txtDynaFactorR"
        Me.txtDynaFactorR.ReadOnly = True
        Me.txtDynaFactorR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDynaFactorR.Size = New System.Drawing.Size(67, 20)
        Me.txtDynaFactorR.TabIndex = 4
        Me.txtDynaFactorR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDynaFactor
        '
        Me.lblDynaFactor.AutoSize = True
        Me.lblDynaFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblDynaFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDynaFactor.Location = New System.Drawing.Point(10, 40)
        Me.lblDynaFactor.Name = "lblDynaFactor"
        Me.lblDynaFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDynaFactor.Size = New System.Drawing.Size(81, 13)
        Me.lblDynaFactor.TabIndex = 48
        Me.lblDynaFactor.Text = "Dynamic Factor"
        '
        'lblFaceLoadFact
        '
        Me.lblFaceLoadFact.AutoSize = True
        Me.lblFaceLoadFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblFaceLoadFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFaceLoadFact.Location = New System.Drawing.Point(10, 71)
        Me.lblFaceLoadFact.Name = "lblFaceLoadFact"
        Me.lblFaceLoadFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFaceLoadFact.Size = New System.Drawing.Size(91, 13)
        Me.lblFaceLoadFact.TabIndex = 47
        Me.lblFaceLoadFact.Text = "Face Load Factor"
        '
        'lblTransverseLoadFact
        '
        Me.lblTransverseLoadFact.AutoSize = True
        Me.lblTransverseLoadFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblTransverseLoadFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTransverseLoadFact.Location = New System.Drawing.Point(10, 98)
        Me.lblTransverseLoadFact.Name = "lblTransverseLoadFact"
        Me.lblTransverseLoadFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTransverseLoadFact.Size = New System.Drawing.Size(120, 13)
        Me.lblTransverseLoadFact.TabIndex = 46
        Me.lblTransverseLoadFact.Text = "Transverse Load Factor"
        '
        'lblPinion
        '
        Me.lblPinion.AutoSize = True
        Me.lblPinion.BackColor = System.Drawing.SystemColors.Control
        Me.lblPinion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPinion.Location = New System.Drawing.Point(240, 16)
        Me.lblPinion.Name = "lblPinion"
        Me.lblPinion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPinion.Size = New System.Drawing.Size(36, 13)
        Me.lblPinion.TabIndex = 45
        Me.lblPinion.Text = "Pinion"
        '
        'lblRack
        '
        Me.lblRack.AutoSize = True
        Me.lblRack.BackColor = System.Drawing.SystemColors.Control
        Me.lblRack.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRack.Location = New System.Drawing.Point(320, 16)
        Me.lblRack.Name = "lblRack"
        Me.lblRack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRack.Size = New System.Drawing.Size(43, 13)
        Me.lblRack.TabIndex = 44
        Me.lblRack.Text = "lblRack"
        '
        'frameContact
        '
        Me.frameContact.Controls.Add(Me.txtlLifeFactCR)
        Me.frameContact.Controls.Add(Me.txtElasticityFact)
        Me.frameContact.Controls.Add(Me.txtZoneFact)
        Me.frameContact.Controls.Add(Me.txtContactRatioFactC)
        Me.frameContact.Controls.Add(Me.txtlLifeFactCP)
        Me.frameContact.Controls.Add(Me.txtLubricantFact)
        Me.frameContact.Controls.Add(Me.txtVelocityFact)
        Me.frameContact.Controls.Add(Me.txtHelixAngleFactC)
        Me.frameContact.Controls.Add(Me.txtWorkHardenFact)
        Me.frameContact.Controls.Add(Me.lblElasticityFact)
        Me.frameContact.Controls.Add(Me.lblZoneFact)
        Me.frameContact.Controls.Add(Me.lblContactRatioFactC)
        Me.frameContact.Controls.Add(Me.lblLifeFactC)
        Me.frameContact.Controls.Add(Me.lblLubricantFact)
        Me.frameContact.Controls.Add(Me.lblVelocityFact)
        Me.frameContact.Controls.Add(Me.lblHelixAngleFactC)
        Me.frameContact.Controls.Add(Me.lblWorkHardenFact)
        Me.frameContact.Location = New System.Drawing.Point(8, 137)
        Me.frameContact.Name = "frameContact"
        Me.frameContact.Size = New System.Drawing.Size(421, 232)
        Me.frameContact.TabIndex = 9
        Me.frameContact.TabStop = False
        Me.frameContact.Text = "Factor for Contact"
        Me.frameContact.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtlLifeFactCR
        '
        Me.txtlLifeFactCR.AcceptsReturn = True
        Me.txtlLifeFactCR.BackColor = System.Drawing.SystemColors.Control
        Me.txtlLifeFactCR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlLifeFactCR.Location = New System.Drawing.Point(302, 202)
        Me.txtlLifeFactCR.MaxLength = 0
        Me.txtlLifeFactCR.Name = "txtlLifeFactCR"
        Me.txtlLifeFactCR.ReadOnly = True
        Me.txtlLifeFactCR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlLifeFactCR.Size = New System.Drawing.Size(67, 20)
        Me.txtlLifeFactCR.TabIndex = 17
        Me.txtlLifeFactCR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtElasticityFact
        '
        Me.txtElasticityFact.AcceptsReturn = True
        Me.txtElasticityFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtElasticityFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtElasticityFact.Location = New System.Drawing.Point(223, 20)
        Me.txtElasticityFact.MaxLength = 0
        Me.txtElasticityFact.Name = "txtElasticityFact"
        Me.txtElasticityFact.ReadOnly = True
        Me.txtElasticityFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtElasticityFact.Size = New System.Drawing.Size(67, 20)
        Me.txtElasticityFact.TabIndex = 9
        Me.txtElasticityFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtZoneFact
        '
        Me.txtZoneFact.AcceptsReturn = True
        Me.txtZoneFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtZoneFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtZoneFact.Location = New System.Drawing.Point(223, 46)
        Me.txtZoneFact.MaxLength = 0
        Me.txtZoneFact.Name = "txtZoneFact"
        Me.txtZoneFact.ReadOnly = True
        Me.txtZoneFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtZoneFact.Size = New System.Drawing.Size(67, 20)
        Me.txtZoneFact.TabIndex = 10
        Me.txtZoneFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtContactRatioFactC
        '
        Me.txtContactRatioFactC.AcceptsReturn = True
        Me.txtContactRatioFactC.BackColor = System.Drawing.SystemColors.Control
        Me.txtContactRatioFactC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContactRatioFactC.Location = New System.Drawing.Point(223, 72)
        Me.txtContactRatioFactC.MaxLength = 0
        Me.txtContactRatioFactC.Name = "txtContactRatioFactC"
        Me.txtContactRatioFactC.ReadOnly = True
        Me.txtContactRatioFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContactRatioFactC.Size = New System.Drawing.Size(67, 20)
        Me.txtContactRatioFactC.TabIndex = 11
        Me.txtContactRatioFactC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtlLifeFactCP
        '
        Me.txtlLifeFactCP.AcceptsReturn = True
        Me.txtlLifeFactCP.BackColor = System.Drawing.SystemColors.Control
        Me.txtlLifeFactCP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlLifeFactCP.Location = New System.Drawing.Point(223, 202)
        Me.txtlLifeFactCP.MaxLength = 0
        Me.txtlLifeFactCP.Name = "txtlLifeFactCP"
        Me.txtlLifeFactCP.ReadOnly = True
        Me.txtlLifeFactCP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlLifeFactCP.Size = New System.Drawing.Size(67, 20)
        Me.txtlLifeFactCP.TabIndex = 16
        Me.txtlLifeFactCP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLubricantFact
        '
        Me.txtLubricantFact.AcceptsReturn = True
        Me.txtLubricantFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtLubricantFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLubricantFact.Location = New System.Drawing.Point(223, 98)
        Me.txtLubricantFact.MaxLength = 0
        Me.txtLubricantFact.Name = "txtLubricantFact"
        Me.txtLubricantFact.ReadOnly = True
        Me.txtLubricantFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLubricantFact.Size = New System.Drawing.Size(67, 20)
        Me.txtLubricantFact.TabIndex = 12
        Me.txtLubricantFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtVelocityFact
        '
        Me.txtVelocityFact.AcceptsReturn = True
        Me.txtVelocityFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtVelocityFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVelocityFact.Location = New System.Drawing.Point(223, 124)
        Me.txtVelocityFact.MaxLength = 0
        Me.txtVelocityFact.Name = "txtVelocityFact"
        Me.txtVelocityFact.ReadOnly = True
        Me.txtVelocityFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVelocityFact.Size = New System.Drawing.Size(67, 20)
        Me.txtVelocityFact.TabIndex = 13
        Me.txtVelocityFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtHelixAngleFactC
        '
        Me.txtHelixAngleFactC.AcceptsReturn = True
        Me.txtHelixAngleFactC.BackColor = System.Drawing.SystemColors.Control
        Me.txtHelixAngleFactC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHelixAngleFactC.Location = New System.Drawing.Point(223, 150)
        Me.txtHelixAngleFactC.MaxLength = 0
        Me.txtHelixAngleFactC.Name = "txtHelixAngleFactC"
        Me.txtHelixAngleFactC.ReadOnly = True
        Me.txtHelixAngleFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHelixAngleFactC.Size = New System.Drawing.Size(67, 20)
        Me.txtHelixAngleFactC.TabIndex = 14
        Me.txtHelixAngleFactC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtWorkHardenFact
        '
        Me.txtWorkHardenFact.AcceptsReturn = True
        Me.txtWorkHardenFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtWorkHardenFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWorkHardenFact.Location = New System.Drawing.Point(223, 176)
        Me.txtWorkHardenFact.MaxLength = 0
        Me.txtWorkHardenFact.Name = "txtWorkHardenFact"
        Me.txtWorkHardenFact.ReadOnly = True
        Me.txtWorkHardenFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWorkHardenFact.Size = New System.Drawing.Size(67, 20)
        Me.txtWorkHardenFact.TabIndex = 15
        Me.txtWorkHardenFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblElasticityFact
        '
        Me.lblElasticityFact.AutoSize = True
        Me.lblElasticityFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblElasticityFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblElasticityFact.Location = New System.Drawing.Point(10, 24)
        Me.lblElasticityFact.Name = "lblElasticityFact"
        Me.lblElasticityFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblElasticityFact.Size = New System.Drawing.Size(81, 13)
        Me.lblElasticityFact.TabIndex = 36
        Me.lblElasticityFact.Text = "Elasticity Factor"
        '
        'lblZoneFact
        '
        Me.lblZoneFact.AutoSize = True
        Me.lblZoneFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblZoneFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblZoneFact.Location = New System.Drawing.Point(10, 50)
        Me.lblZoneFact.Name = "lblZoneFact"
        Me.lblZoneFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblZoneFact.Size = New System.Drawing.Size(65, 13)
        Me.lblZoneFact.TabIndex = 35
        Me.lblZoneFact.Text = "Zone Factor"
        '
        'lblContactRatioFactC
        '
        Me.lblContactRatioFactC.AutoSize = True
        Me.lblContactRatioFactC.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactRatioFactC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactRatioFactC.Location = New System.Drawing.Point(10, 76)
        Me.lblContactRatioFactC.Name = "lblContactRatioFactC"
        Me.lblContactRatioFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactRatioFactC.Size = New System.Drawing.Size(105, 13)
        Me.lblContactRatioFactC.TabIndex = 34
        Me.lblContactRatioFactC.Text = "Contact Ratio Factor"
        '
        'lblLifeFactC
        '
        Me.lblLifeFactC.AutoSize = True
        Me.lblLifeFactC.BackColor = System.Drawing.SystemColors.Control
        Me.lblLifeFactC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLifeFactC.Location = New System.Drawing.Point(10, 206)
        Me.lblLifeFactC.Name = "lblLifeFactC"
        Me.lblLifeFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLifeFactC.Size = New System.Drawing.Size(60, 13)
        Me.lblLifeFactC.TabIndex = 33
        Me.lblLifeFactC.Text = "Life  Factor"
        '
        'lblLubricantFact
        '
        Me.lblLubricantFact.AutoSize = True
        Me.lblLubricantFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblLubricantFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLubricantFact.Location = New System.Drawing.Point(10, 102)
        Me.lblLubricantFact.Name = "lblLubricantFact"
        Me.lblLubricantFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLubricantFact.Size = New System.Drawing.Size(84, 13)
        Me.lblLubricantFact.TabIndex = 32
        Me.lblLubricantFact.Text = "Lubricant Factor"
        '
        'lblVelocityFact
        '
        Me.lblVelocityFact.AutoSize = True
        Me.lblVelocityFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblVelocityFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVelocityFact.Location = New System.Drawing.Point(10, 128)
        Me.lblVelocityFact.Name = "lblVelocityFact"
        Me.lblVelocityFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVelocityFact.Size = New System.Drawing.Size(80, 13)
        Me.lblVelocityFact.TabIndex = 31
        Me.lblVelocityFact.Text = "Velocity  Factor"
        '
        'lblHelixAngleFactC
        '
        Me.lblHelixAngleFactC.AutoSize = True
        Me.lblHelixAngleFactC.BackColor = System.Drawing.SystemColors.Control
        Me.lblHelixAngleFactC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHelixAngleFactC.Location = New System.Drawing.Point(10, 154)
        Me.lblHelixAngleFactC.Name = "lblHelixAngleFactC"
        Me.lblHelixAngleFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHelixAngleFactC.Size = New System.Drawing.Size(96, 13)
        Me.lblHelixAngleFactC.TabIndex = 30
        Me.lblHelixAngleFactC.Text = "Helix Angle  Factor"
        '
        'lblWorkHardenFact
        '
        Me.lblWorkHardenFact.AutoSize = True
        Me.lblWorkHardenFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblWorkHardenFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWorkHardenFact.Location = New System.Drawing.Point(10, 180)
        Me.lblWorkHardenFact.Name = "lblWorkHardenFact"
        Me.lblWorkHardenFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWorkHardenFact.Size = New System.Drawing.Size(121, 13)
        Me.lblWorkHardenFact.TabIndex = 29
        Me.lblWorkHardenFact.Text = "Work Hardening  Factor"
        '
        'frameBending
        '
        Me.frameBending.Controls.Add(Me.txtStressCorrectFactR)
        Me.frameBending.Controls.Add(Me.txtlFormFactP)
        Me.frameBending.Controls.Add(Me.txtStressCorrectFactP)
        Me.frameBending.Controls.Add(Me.txtHelixAngleFactB)
        Me.frameBending.Controls.Add(Me.txtlFormFactR)
        Me.frameBending.Controls.Add(Me.txtContactRatioFactB)
        Me.frameBending.Controls.Add(Me.txtLifeFactBP)
        Me.frameBending.Controls.Add(Me.txtNotchFactP)
        Me.frameBending.Controls.Add(Me.txtNotchFactR)
        Me.frameBending.Controls.Add(Me.txtLifeFactBR)
        Me.frameBending.Controls.Add(Me.lblFormFact)
        Me.frameBending.Controls.Add(Me.lblStressCorrectFact)
        Me.frameBending.Controls.Add(Me.lblHelixAngleFactB)
        Me.frameBending.Controls.Add(Me.lblContactRatioFactB)
        Me.frameBending.Controls.Add(Me.lblLifeFactB)
        Me.frameBending.Controls.Add(Me.lblNotchFact)
        Me.frameBending.Location = New System.Drawing.Point(8, 375)
        Me.frameBending.Name = "frameBending"
        Me.frameBending.Size = New System.Drawing.Size(421, 189)
        Me.frameBending.TabIndex = 18
        Me.frameBending.TabStop = False
        Me.frameBending.Text = "Factor for Bending"
        Me.frameBending.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtStressCorrectFactR
        '
        Me.txtStressCorrectFactR.AcceptsReturn = True
        Me.txtStressCorrectFactR.BackColor = System.Drawing.SystemColors.Control
        Me.txtStressCorrectFactR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStressCorrectFactR.Location = New System.Drawing.Point(302, 48)
        Me.txtStressCorrectFactR.MaxLength = 0
        Me.txtStressCorrectFactR.Name = "txtStressCorrectFactR"
        Me.txtStressCorrectFactR.ReadOnly = True
        Me.txtStressCorrectFactR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStressCorrectFactR.Size = New System.Drawing.Size(67, 20)
        Me.txtStressCorrectFactR.TabIndex = 21
        Me.txtStressCorrectFactR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtlFormFactP
        '
        Me.txtlFormFactP.AcceptsReturn = True
        Me.txtlFormFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtlFormFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlFormFactP.Location = New System.Drawing.Point(223, 21)
        Me.txtlFormFactP.MaxLength = 0
        Me.txtlFormFactP.Name = "txtlFormFactP"
        Me.txtlFormFactP.ReadOnly = True
        Me.txtlFormFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlFormFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtlFormFactP.TabIndex = 18
        Me.txtlFormFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStressCorrectFactP
        '
        Me.txtStressCorrectFactP.AcceptsReturn = True
        Me.txtStressCorrectFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtStressCorrectFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStressCorrectFactP.Location = New System.Drawing.Point(223, 48)
        Me.txtStressCorrectFactP.MaxLength = 0
        Me.txtStressCorrectFactP.Name = "txtStressCorrectFactP"
        Me.txtStressCorrectFactP.ReadOnly = True
        Me.txtStressCorrectFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStressCorrectFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtStressCorrectFactP.TabIndex = 20
        Me.txtStressCorrectFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtHelixAngleFactB
        '
        Me.txtHelixAngleFactB.AcceptsReturn = True
        Me.txtHelixAngleFactB.BackColor = System.Drawing.SystemColors.Control
        Me.txtHelixAngleFactB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHelixAngleFactB.Location = New System.Drawing.Point(223, 75)
        Me.txtHelixAngleFactB.MaxLength = 0
        Me.txtHelixAngleFactB.Name = "txtHelixAngleFactB"
        Me.txtHelixAngleFactB.ReadOnly = True
        Me.txtHelixAngleFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHelixAngleFactB.Size = New System.Drawing.Size(67, 20)
        Me.txtHelixAngleFactB.TabIndex = 22
        Me.txtHelixAngleFactB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtlFormFactR
        '
        Me.txtlFormFactR.AcceptsReturn = True
        Me.txtlFormFactR.BackColor = System.Drawing.SystemColors.Control
        Me.txtlFormFactR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlFormFactR.Location = New System.Drawing.Point(302, 21)
        Me.txtlFormFactR.MaxLength = 0
        Me.txtlFormFactR.Name = "txtlFormFactR"
        Me.txtlFormFactR.ReadOnly = True
        Me.txtlFormFactR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlFormFactR.Size = New System.Drawing.Size(67, 20)
        Me.txtlFormFactR.TabIndex = 19
        Me.txtlFormFactR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtContactRatioFactB
        '
        Me.txtContactRatioFactB.AcceptsReturn = True
        Me.txtContactRatioFactB.BackColor = System.Drawing.SystemColors.Control
        Me.txtContactRatioFactB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContactRatioFactB.Location = New System.Drawing.Point(223, 102)
        Me.txtContactRatioFactB.MaxLength = 0
        Me.txtContactRatioFactB.Name = "txtContactRatioFactB"
        Me.txtContactRatioFactB.ReadOnly = True
        Me.txtContactRatioFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContactRatioFactB.Size = New System.Drawing.Size(67, 20)
        Me.txtContactRatioFactB.TabIndex = 23
        Me.txtContactRatioFactB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLifeFactBP
        '
        Me.txtLifeFactBP.AcceptsReturn = True
        Me.txtLifeFactBP.BackColor = System.Drawing.SystemColors.Control
        Me.txtLifeFactBP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLifeFactBP.Location = New System.Drawing.Point(223, 129)
        Me.txtLifeFactBP.MaxLength = 0
        Me.txtLifeFactBP.Name = "txtLifeFactBP"
        Me.txtLifeFactBP.ReadOnly = True
        Me.txtLifeFactBP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLifeFactBP.Size = New System.Drawing.Size(67, 20)
        Me.txtLifeFactBP.TabIndex = 24
        Me.txtLifeFactBP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNotchFactP
        '
        Me.txtNotchFactP.AcceptsReturn = True
        Me.txtNotchFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtNotchFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNotchFactP.Location = New System.Drawing.Point(223, 156)
        Me.txtNotchFactP.MaxLength = 0
        Me.txtNotchFactP.Name = "txtNotchFactP"
        Me.txtNotchFactP.ReadOnly = True
        Me.txtNotchFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNotchFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtNotchFactP.TabIndex = 26
        Me.txtNotchFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNotchFactR
        '
        Me.txtNotchFactR.AcceptsReturn = True
        Me.txtNotchFactR.BackColor = System.Drawing.SystemColors.Control
        Me.txtNotchFactR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNotchFactR.Location = New System.Drawing.Point(302, 156)
        Me.txtNotchFactR.MaxLength = 0
        Me.txtNotchFactR.Name = "txtNotchFactR"
        Me.txtNotchFactR.ReadOnly = True
        Me.txtNotchFactR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNotchFactR.Size = New System.Drawing.Size(67, 20)
        Me.txtNotchFactR.TabIndex = 27
        Me.txtNotchFactR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLifeFactBR
        '
        Me.txtLifeFactBR.AcceptsReturn = True
        Me.txtLifeFactBR.BackColor = System.Drawing.SystemColors.Control
        Me.txtLifeFactBR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLifeFactBR.Location = New System.Drawing.Point(302, 129)
        Me.txtLifeFactBR.MaxLength = 0
        Me.txtLifeFactBR.Name = "txtLifeFactBR"
        Me.txtLifeFactBR.ReadOnly = True
        Me.txtLifeFactBR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLifeFactBR.Size = New System.Drawing.Size(67, 20)
        Me.txtLifeFactBR.TabIndex = 25
        Me.txtLifeFactBR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblFormFact
        '
        Me.lblFormFact.AutoSize = True
        Me.lblFormFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFormFact.Location = New System.Drawing.Point(10, 25)
        Me.lblFormFact.Name = "lblFormFact"
        Me.lblFormFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFormFact.Size = New System.Drawing.Size(63, 13)
        Me.lblFormFact.TabIndex = 18
        Me.lblFormFact.Text = "Form Factor"
        '
        'lblStressCorrectFact
        '
        Me.lblStressCorrectFact.AutoSize = True
        Me.lblStressCorrectFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblStressCorrectFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStressCorrectFact.Location = New System.Drawing.Point(10, 52)
        Me.lblStressCorrectFact.Name = "lblStressCorrectFact"
        Me.lblStressCorrectFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStressCorrectFact.Size = New System.Drawing.Size(120, 13)
        Me.lblStressCorrectFact.TabIndex = 17
        Me.lblStressCorrectFact.Text = "Stress Correction Factor"
        '
        'lblHelixAngleFactB
        '
        Me.lblHelixAngleFactB.AutoSize = True
        Me.lblHelixAngleFactB.BackColor = System.Drawing.SystemColors.Control
        Me.lblHelixAngleFactB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHelixAngleFactB.Location = New System.Drawing.Point(10, 79)
        Me.lblHelixAngleFactB.Name = "lblHelixAngleFactB"
        Me.lblHelixAngleFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHelixAngleFactB.Size = New System.Drawing.Size(93, 13)
        Me.lblHelixAngleFactB.TabIndex = 16
        Me.lblHelixAngleFactB.Text = "Helix Angle Factor"
        '
        'lblContactRatioFactB
        '
        Me.lblContactRatioFactB.AutoSize = True
        Me.lblContactRatioFactB.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactRatioFactB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactRatioFactB.Location = New System.Drawing.Point(10, 106)
        Me.lblContactRatioFactB.Name = "lblContactRatioFactB"
        Me.lblContactRatioFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactRatioFactB.Size = New System.Drawing.Size(108, 13)
        Me.lblContactRatioFactB.TabIndex = 15
        Me.lblContactRatioFactB.Text = "Contact Ratio  Factor"
        '
        'lblLifeFactB
        '
        Me.lblLifeFactB.AutoSize = True
        Me.lblLifeFactB.BackColor = System.Drawing.SystemColors.Control
        Me.lblLifeFactB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLifeFactB.Location = New System.Drawing.Point(10, 133)
        Me.lblLifeFactB.Name = "lblLifeFactB"
        Me.lblLifeFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLifeFactB.Size = New System.Drawing.Size(57, 13)
        Me.lblLifeFactB.TabIndex = 14
        Me.lblLifeFactB.Text = "Life Factor"
        '
        'lblNotchFact
        '
        Me.lblNotchFact.AutoSize = True
        Me.lblNotchFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblNotchFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNotchFact.Location = New System.Drawing.Point(10, 160)
        Me.lblNotchFact.Name = "lblNotchFact"
        Me.lblNotchFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNotchFact.Size = New System.Drawing.Size(119, 13)
        Me.lblNotchFact.TabIndex = 13
        Me.lblNotchFact.Text = "Notch Sensitivity Factor"
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnHelp.Location = New System.Drawing.Point(351, 570)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "H"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Location = New System.Drawing.Point(265, 570)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "O"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmRackGearAdvanced
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 605)
        Me.Controls.Add(Me.btnGearPara)
        Me.Controls.Add(Me.frameAdditionalLoad)
        Me.Controls.Add(Me.frameContact)
        Me.Controls.Add(Me.frameBending)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRackGearAdvanced"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calculated Results - Strength Check According to Advanced"
        Me.frameAdditionalLoad.ResumeLayout(False)
        Me.frameAdditionalLoad.PerformLayout()
        Me.frameContact.ResumeLayout(False)
        Me.frameContact.PerformLayout()
        Me.frameBending.ResumeLayout(False)
        Me.frameBending.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnGearPara As System.Windows.Forms.Button
    Public WithEvents txtDynaFactorP As System.Windows.Forms.TextBox
    Public WithEvents txtFaceLoadFactP As System.Windows.Forms.TextBox
    Public WithEvents txtFaceLoadFactR As System.Windows.Forms.TextBox
    Public WithEvents txtTransverseLoadFactP As System.Windows.Forms.TextBox
    Public WithEvents txtTransverseLoadFactR As System.Windows.Forms.TextBox
    Public WithEvents txtDynaFactorR As System.Windows.Forms.TextBox
    Public WithEvents lblDynaFactor As System.Windows.Forms.Label
    Public WithEvents lblFaceLoadFact As System.Windows.Forms.Label
    Public WithEvents lblTransverseLoadFact As System.Windows.Forms.Label
    Public WithEvents lblPinion As System.Windows.Forms.Label
    Public WithEvents lblRack As System.Windows.Forms.Label
    Public WithEvents frameAdditionalLoad As System.Windows.Forms.GroupBox
    Public WithEvents txtlLifeFactCR As System.Windows.Forms.TextBox
    Public WithEvents txtElasticityFact As System.Windows.Forms.TextBox
    Public WithEvents txtZoneFact As System.Windows.Forms.TextBox
    Public WithEvents txtContactRatioFactC As System.Windows.Forms.TextBox
    Public WithEvents txtlLifeFactCP As System.Windows.Forms.TextBox
    Public WithEvents txtLubricantFact As System.Windows.Forms.TextBox
    Public WithEvents txtVelocityFact As System.Windows.Forms.TextBox
    Public WithEvents txtHelixAngleFactC As System.Windows.Forms.TextBox
    Public WithEvents txtWorkHardenFact As System.Windows.Forms.TextBox
    Public WithEvents lblElasticityFact As System.Windows.Forms.Label
    Public WithEvents lblZoneFact As System.Windows.Forms.Label
    Public WithEvents lblContactRatioFactC As System.Windows.Forms.Label
    Public WithEvents lblLifeFactC As System.Windows.Forms.Label
    Public WithEvents lblLubricantFact As System.Windows.Forms.Label
    Public WithEvents lblVelocityFact As System.Windows.Forms.Label
    Public WithEvents lblHelixAngleFactC As System.Windows.Forms.Label
    Public WithEvents lblWorkHardenFact As System.Windows.Forms.Label
    Public WithEvents frameContact As System.Windows.Forms.GroupBox
    Public WithEvents txtStressCorrectFactR As System.Windows.Forms.TextBox
    Public WithEvents txtlFormFactP As System.Windows.Forms.TextBox
    Public WithEvents txtStressCorrectFactP As System.Windows.Forms.TextBox
    Public WithEvents txtHelixAngleFactB As System.Windows.Forms.TextBox
    Public WithEvents txtlFormFactR As System.Windows.Forms.TextBox
    Public WithEvents txtContactRatioFactB As System.Windows.Forms.TextBox
    Public WithEvents txtLifeFactBP As System.Windows.Forms.TextBox
    Public WithEvents txtNotchFactP As System.Windows.Forms.TextBox
    Public WithEvents txtNotchFactR As System.Windows.Forms.TextBox
    Public WithEvents txtLifeFactBR As System.Windows.Forms.TextBox
    Public WithEvents lblFormFact As System.Windows.Forms.Label
    Public WithEvents lblStressCorrectFact As System.Windows.Forms.Label
    Public WithEvents lblHelixAngleFactB As System.Windows.Forms.Label
    Public WithEvents lblContactRatioFactB As System.Windows.Forms.Label
    Public WithEvents lblLifeFactB As System.Windows.Forms.Label
    Public WithEvents lblNotchFact As System.Windows.Forms.Label
    Public WithEvents frameBending As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
#End Region 
End Class
End Namespace
