Namespace BevelGear
Partial Class frmBevelGearAdvanced
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Public WithEvents btnGearPara As System.Windows.Forms.Button
    Public WithEvents txtDynaFactorG As System.Windows.Forms.TextBox
    Public WithEvents txtDynaFactorP As System.Windows.Forms.TextBox
    Public WithEvents txtLoadSharingFactor As System.Windows.Forms.TextBox
    Public WithEvents txtMidZoneFactorG As System.Windows.Forms.TextBox
    Public WithEvents txtMidZoneFactorP As System.Windows.Forms.TextBox
    Public WithEvents txtFaceLoadFactP As System.Windows.Forms.TextBox
    Public WithEvents txtFaceLoadFactG As System.Windows.Forms.TextBox
    Public WithEvents txtTransverseLoadFactP As System.Windows.Forms.TextBox
    Public WithEvents txtTransverseLoadFactG As System.Windows.Forms.TextBox
    Public WithEvents lblDynaFactor As System.Windows.Forms.Label
    Public WithEvents lblLoadSharingFactor As System.Windows.Forms.Label
    Public WithEvents lblMidZoneFactorP As System.Windows.Forms.Label
    Public WithEvents lblFaceLoadFact As System.Windows.Forms.Label
    Public WithEvents lblTransverseLoadFact As System.Windows.Forms.Label
    Public WithEvents lblPinion As System.Windows.Forms.Label
    Public WithEvents lblGear As System.Windows.Forms.Label
    Public WithEvents frameAdditionalLoad As System.Windows.Forms.GroupBox
    Public WithEvents txtRoughnessFactor As System.Windows.Forms.TextBox
    Public WithEvents txtlLifeFactCG As System.Windows.Forms.TextBox
    Public WithEvents txtElasticityFact As System.Windows.Forms.TextBox
    Public WithEvents txtZoneFact As System.Windows.Forms.TextBox
    Public WithEvents txtBevelGearFactC As System.Windows.Forms.TextBox
    Public WithEvents txtlLifeFactCP As System.Windows.Forms.TextBox
    Public WithEvents txtLubricantFact As System.Windows.Forms.TextBox
    Public WithEvents txtVelocityFact As System.Windows.Forms.TextBox
    Public WithEvents txtSpiralAngleFactC As System.Windows.Forms.TextBox
    Public WithEvents txtWorkHardenFact As System.Windows.Forms.TextBox
    Public WithEvents lblRoughnessFactor As System.Windows.Forms.Label
    Public WithEvents lblElasticityFact As System.Windows.Forms.Label
    Public WithEvents lblZoneFact As System.Windows.Forms.Label
    Public WithEvents lblBevelGearFactC As System.Windows.Forms.Label
    Public WithEvents lblLifeFactC As System.Windows.Forms.Label
    Public WithEvents lblLubricantFact As System.Windows.Forms.Label
    Public WithEvents lblVelocityFact As System.Windows.Forms.Label
    Public WithEvents lblSpiralAngleFactC As System.Windows.Forms.Label
    Public WithEvents lblWorkHardenFact As System.Windows.Forms.Label
    Public WithEvents frameContact As System.Windows.Forms.GroupBox
    Public WithEvents txtSizeFactorG As System.Windows.Forms.TextBox
    Public WithEvents txtSizeFactorP As System.Windows.Forms.TextBox
    Public WithEvents txtStressCorrectFactG As System.Windows.Forms.TextBox
    Public WithEvents txtlFormFactP As System.Windows.Forms.TextBox
    Public WithEvents txtStressCorrectFactP As System.Windows.Forms.TextBox
    Public WithEvents txtSpiralAngleFactB As System.Windows.Forms.TextBox
    Public WithEvents txtlFormFactG As System.Windows.Forms.TextBox
    Public WithEvents txtContactRatioFactB As System.Windows.Forms.TextBox
    Public WithEvents txtLifeFactBP As System.Windows.Forms.TextBox
    Public WithEvents txtNotchFactP As System.Windows.Forms.TextBox
    Public WithEvents txtNotchFactG As System.Windows.Forms.TextBox
    Public WithEvents txtLifeFactBG As System.Windows.Forms.TextBox
    Public WithEvents lblSizeFactor As System.Windows.Forms.Label
    Public WithEvents lblFormFact As System.Windows.Forms.Label
    Public WithEvents lblStressCorrectFact As System.Windows.Forms.Label
    Public WithEvents lblSpiralAngleFactB As System.Windows.Forms.Label
    Public WithEvents lblContactRatioFactB As System.Windows.Forms.Label
    Public WithEvents lblLifeFactB As System.Windows.Forms.Label
    Public WithEvents lblNotchFact As System.Windows.Forms.Label
    Public WithEvents frameBending As System.Windows.Forms.GroupBox
    Public WithEvents btnHelp As System.Windows.Forms.Button
    Public WithEvents btnOk As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnGearPara = New System.Windows.Forms.Button
        Me.frameAdditionalLoad = New System.Windows.Forms.GroupBox
        Me.txtDynaFactorG = New System.Windows.Forms.TextBox
        Me.txtDynaFactorP = New System.Windows.Forms.TextBox
        Me.txtLoadSharingFactor = New System.Windows.Forms.TextBox
        Me.txtMidZoneFactorG = New System.Windows.Forms.TextBox
        Me.txtMidZoneFactorP = New System.Windows.Forms.TextBox
        Me.txtFaceLoadFactP = New System.Windows.Forms.TextBox
        Me.txtFaceLoadFactG = New System.Windows.Forms.TextBox
        Me.txtTransverseLoadFactP = New System.Windows.Forms.TextBox
        Me.txtTransverseLoadFactG = New System.Windows.Forms.TextBox
        Me.lblDynaFactor = New System.Windows.Forms.Label
        Me.lblLoadSharingFactor = New System.Windows.Forms.Label
        Me.lblMidZoneFactorP = New System.Windows.Forms.Label
        Me.lblFaceLoadFact = New System.Windows.Forms.Label
        Me.lblTransverseLoadFact = New System.Windows.Forms.Label
        Me.lblPinion = New System.Windows.Forms.Label
        Me.lblGear = New System.Windows.Forms.Label
        Me.frameContact = New System.Windows.Forms.GroupBox
        Me.txtRoughnessFactor = New System.Windows.Forms.TextBox
        Me.txtlLifeFactCG = New System.Windows.Forms.TextBox
        Me.txtElasticityFact = New System.Windows.Forms.TextBox
        Me.txtZoneFact = New System.Windows.Forms.TextBox
        Me.txtBevelGearFactC = New System.Windows.Forms.TextBox
        Me.txtlLifeFactCP = New System.Windows.Forms.TextBox
        Me.txtLubricantFact = New System.Windows.Forms.TextBox
        Me.txtVelocityFact = New System.Windows.Forms.TextBox
        Me.txtSpiralAngleFactC = New System.Windows.Forms.TextBox
        Me.txtWorkHardenFact = New System.Windows.Forms.TextBox
        Me.lblRoughnessFactor = New System.Windows.Forms.Label
        Me.lblElasticityFact = New System.Windows.Forms.Label
        Me.lblZoneFact = New System.Windows.Forms.Label
        Me.lblBevelGearFactC = New System.Windows.Forms.Label
        Me.lblLifeFactC = New System.Windows.Forms.Label
        Me.lblLubricantFact = New System.Windows.Forms.Label
        Me.lblVelocityFact = New System.Windows.Forms.Label
        Me.lblSpiralAngleFactC = New System.Windows.Forms.Label
        Me.lblWorkHardenFact = New System.Windows.Forms.Label
        Me.frameBending = New System.Windows.Forms.GroupBox
        Me.txtSizeFactorG = New System.Windows.Forms.TextBox
        Me.txtSizeFactorP = New System.Windows.Forms.TextBox
        Me.txtStressCorrectFactG = New System.Windows.Forms.TextBox
        Me.txtlFormFactP = New System.Windows.Forms.TextBox
        Me.txtStressCorrectFactP = New System.Windows.Forms.TextBox
        Me.txtSpiralAngleFactB = New System.Windows.Forms.TextBox
        Me.txtlFormFactG = New System.Windows.Forms.TextBox
        Me.txtContactRatioFactB = New System.Windows.Forms.TextBox
        Me.txtLifeFactBP = New System.Windows.Forms.TextBox
        Me.txtNotchFactP = New System.Windows.Forms.TextBox
        Me.txtNotchFactG = New System.Windows.Forms.TextBox
        Me.txtLifeFactBG = New System.Windows.Forms.TextBox
        Me.lblSizeFactor = New System.Windows.Forms.Label
        Me.lblFormFact = New System.Windows.Forms.Label
        Me.lblStressCorrectFact = New System.Windows.Forms.Label
        Me.lblSpiralAngleFactB = New System.Windows.Forms.Label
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
        Me.btnGearPara.Location = New System.Drawing.Point(8, 658)
        Me.btnGearPara.Name = "btnGearPara"
        Me.btnGearPara.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnGearPara.Size = New System.Drawing.Size(143, 25)
        Me.btnGearPara.TabIndex = 0
        Me.btnGearPara.Text = "GP"
        Me.btnGearPara.UseVisualStyleBackColor = True
        '
        'frameAdditionalLoad
        '
        Me.frameAdditionalLoad.Controls.Add(Me.txtDynaFactorG)
        Me.frameAdditionalLoad.Controls.Add(Me.txtDynaFactorP)
        Me.frameAdditionalLoad.Controls.Add(Me.txtLoadSharingFactor)
        Me.frameAdditionalLoad.Controls.Add(Me.txtMidZoneFactorG)
        Me.frameAdditionalLoad.Controls.Add(Me.txtMidZoneFactorP)
        Me.frameAdditionalLoad.Controls.Add(Me.txtFaceLoadFactP)
        Me.frameAdditionalLoad.Controls.Add(Me.txtFaceLoadFactG)
        Me.frameAdditionalLoad.Controls.Add(Me.txtTransverseLoadFactP)
        Me.frameAdditionalLoad.Controls.Add(Me.txtTransverseLoadFactG)
        Me.frameAdditionalLoad.Controls.Add(Me.lblDynaFactor)
        Me.frameAdditionalLoad.Controls.Add(Me.lblLoadSharingFactor)
        Me.frameAdditionalLoad.Controls.Add(Me.lblMidZoneFactorP)
        Me.frameAdditionalLoad.Controls.Add(Me.lblFaceLoadFact)
        Me.frameAdditionalLoad.Controls.Add(Me.lblTransverseLoadFact)
        Me.frameAdditionalLoad.Controls.Add(Me.lblPinion)
        Me.frameAdditionalLoad.Controls.Add(Me.lblGear)
        Me.frameAdditionalLoad.Location = New System.Drawing.Point(8, 8)
        Me.frameAdditionalLoad.Name = "frameAdditionalLoad"
        Me.frameAdditionalLoad.Size = New System.Drawing.Size(421, 165)
        Me.frameAdditionalLoad.TabIndex = 3
        Me.frameAdditionalLoad.TabStop = False
        Me.frameAdditionalLoad.Text = "Factors of Additional Load"
        Me.frameAdditionalLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtDynaFactorG
        '
        Me.txtDynaFactorG.AcceptsReturn = True
        Me.txtDynaFactorG.BackColor = System.Drawing.SystemColors.Control
        Me.txtDynaFactorG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDynaFactorG.Location = New System.Drawing.Point(302, 30)
        Me.txtDynaFactorG.MaxLength = 0
        Me.txtDynaFactorG.Name = "txtDynaFactorG"
        Me.txtDynaFactorG.ReadOnly = True
        Me.txtDynaFactorG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDynaFactorG.Size = New System.Drawing.Size(67, 20)
        Me.txtDynaFactorG.TabIndex = 4
        Me.txtDynaFactorG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDynaFactorP
        '
        Me.txtDynaFactorP.AcceptsReturn = True
        Me.txtDynaFactorP.BackColor = System.Drawing.SystemColors.Control
        Me.txtDynaFactorP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDynaFactorP.Location = New System.Drawing.Point(223, 30)
        Me.txtDynaFactorP.MaxLength = 0
        Me.txtDynaFactorP.Name = "txtDynaFactorP"
        Me.txtDynaFactorP.ReadOnly = True
        Me.txtDynaFactorP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDynaFactorP.Size = New System.Drawing.Size(67, 20)
        Me.txtDynaFactorP.TabIndex = 3
        Me.txtDynaFactorP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLoadSharingFactor
        '
        Me.txtLoadSharingFactor.AcceptsReturn = True
        Me.txtLoadSharingFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtLoadSharingFactor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoadSharingFactor.Location = New System.Drawing.Point(223, 138)
        Me.txtLoadSharingFactor.MaxLength = 0
        Me.txtLoadSharingFactor.Name = "txtLoadSharingFactor"
        Me.txtLoadSharingFactor.ReadOnly = True
        Me.txtLoadSharingFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoadSharingFactor.Size = New System.Drawing.Size(67, 20)
        Me.txtLoadSharingFactor.TabIndex = 11
        Me.txtLoadSharingFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMidZoneFactorG
        '
        Me.txtMidZoneFactorG.AcceptsReturn = True
        Me.txtMidZoneFactorG.BackColor = System.Drawing.SystemColors.Control
        Me.txtMidZoneFactorG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMidZoneFactorG.Location = New System.Drawing.Point(302, 111)
        Me.txtMidZoneFactorG.MaxLength = 0
        Me.txtMidZoneFactorG.Name = "txtMidZoneFactorG"
        Me.txtMidZoneFactorG.ReadOnly = True
        Me.txtMidZoneFactorG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMidZoneFactorG.Size = New System.Drawing.Size(67, 20)
        Me.txtMidZoneFactorG.TabIndex = 10
        Me.txtMidZoneFactorG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMidZoneFactorP
        '
        Me.txtMidZoneFactorP.AcceptsReturn = True
        Me.txtMidZoneFactorP.BackColor = System.Drawing.SystemColors.Control
        Me.txtMidZoneFactorP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMidZoneFactorP.Location = New System.Drawing.Point(223, 111)
        Me.txtMidZoneFactorP.MaxLength = 0
        Me.txtMidZoneFactorP.Name = "txtMidZoneFactorP"
        Me.txtMidZoneFactorP.ReadOnly = True
        Me.txtMidZoneFactorP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMidZoneFactorP.Size = New System.Drawing.Size(67, 20)
        Me.txtMidZoneFactorP.TabIndex = 9
        Me.txtMidZoneFactorP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFaceLoadFactP
        '
        Me.txtFaceLoadFactP.AcceptsReturn = True
        Me.txtFaceLoadFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtFaceLoadFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFaceLoadFactP.Location = New System.Drawing.Point(223, 57)
        Me.txtFaceLoadFactP.MaxLength = 0
        Me.txtFaceLoadFactP.Name = "txtFaceLoadFactP"
        Me.txtFaceLoadFactP.ReadOnly = True
        Me.txtFaceLoadFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFaceLoadFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtFaceLoadFactP.TabIndex = 5
        Me.txtFaceLoadFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFaceLoadFactG
        '
        Me.txtFaceLoadFactG.AcceptsReturn = True
        Me.txtFaceLoadFactG.BackColor = System.Drawing.SystemColors.Control
        Me.txtFaceLoadFactG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFaceLoadFactG.Location = New System.Drawing.Point(302, 57)
        Me.txtFaceLoadFactG.MaxLength = 0
        Me.txtFaceLoadFactG.Name = "txtFaceLoadFactG"
        Me.txtFaceLoadFactG.ReadOnly = True
        Me.txtFaceLoadFactG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFaceLoadFactG.Size = New System.Drawing.Size(67, 20)
        Me.txtFaceLoadFactG.TabIndex = 6
        Me.txtFaceLoadFactG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTransverseLoadFactP
        '
        Me.txtTransverseLoadFactP.AcceptsReturn = True
        Me.txtTransverseLoadFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtTransverseLoadFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTransverseLoadFactP.Location = New System.Drawing.Point(223, 84)
        Me.txtTransverseLoadFactP.MaxLength = 0
        Me.txtTransverseLoadFactP.Name = "txtTransverseLoadFactP"
        Me.txtTransverseLoadFactP.ReadOnly = True
        Me.txtTransverseLoadFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTransverseLoadFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtTransverseLoadFactP.TabIndex = 7
        Me.txtTransverseLoadFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTransverseLoadFactG
        '
        Me.txtTransverseLoadFactG.AcceptsReturn = True
        Me.txtTransverseLoadFactG.BackColor = System.Drawing.SystemColors.Control
        Me.txtTransverseLoadFactG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTransverseLoadFactG.Location = New System.Drawing.Point(302, 84)
        Me.txtTransverseLoadFactG.MaxLength = 0
        Me.txtTransverseLoadFactG.Name = "txtTransverseLoadFactG"
        Me.txtTransverseLoadFactG.ReadOnly = True
        Me.txtTransverseLoadFactG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTransverseLoadFactG.Size = New System.Drawing.Size(67, 20)
        Me.txtTransverseLoadFactG.TabIndex = 8
        Me.txtTransverseLoadFactG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDynaFactor
        '
        Me.lblDynaFactor.AutoSize = True
        Me.lblDynaFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblDynaFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDynaFactor.Location = New System.Drawing.Point(10, 34)
        Me.lblDynaFactor.Name = "lblDynaFactor"
        Me.lblDynaFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDynaFactor.Size = New System.Drawing.Size(81, 13)
        Me.lblDynaFactor.TabIndex = 59
        Me.lblDynaFactor.Text = "Dynamic Factor"
        '
        'lblLoadSharingFactor
        '
        Me.lblLoadSharingFactor.AutoSize = True
        Me.lblLoadSharingFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblLoadSharingFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLoadSharingFactor.Location = New System.Drawing.Point(11, 142)
        Me.lblLoadSharingFactor.Name = "lblLoadSharingFactor"
        Me.lblLoadSharingFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLoadSharingFactor.Size = New System.Drawing.Size(103, 13)
        Me.lblLoadSharingFactor.TabIndex = 51
        Me.lblLoadSharingFactor.Text = "Load Sharing Factor"
        '
        'lblMidZoneFactorP
        '
        Me.lblMidZoneFactorP.AutoSize = True
        Me.lblMidZoneFactorP.BackColor = System.Drawing.SystemColors.Control
        Me.lblMidZoneFactorP.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMidZoneFactorP.Location = New System.Drawing.Point(10, 115)
        Me.lblMidZoneFactorP.Name = "lblMidZoneFactorP"
        Me.lblMidZoneFactorP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMidZoneFactorP.Size = New System.Drawing.Size(85, 13)
        Me.lblMidZoneFactorP.TabIndex = 49
        Me.lblMidZoneFactorP.Text = "Mid Zone Factor"
        '
        'lblFaceLoadFact
        '
        Me.lblFaceLoadFact.AutoSize = True
        Me.lblFaceLoadFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblFaceLoadFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFaceLoadFact.Location = New System.Drawing.Point(10, 61)
        Me.lblFaceLoadFact.Name = "lblFaceLoadFact"
        Me.lblFaceLoadFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFaceLoadFact.Size = New System.Drawing.Size(91, 13)
        Me.lblFaceLoadFact.TabIndex = 45
        Me.lblFaceLoadFact.Text = "Face Load Factor"
        '
        'lblTransverseLoadFact
        '
        Me.lblTransverseLoadFact.AutoSize = True
        Me.lblTransverseLoadFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblTransverseLoadFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTransverseLoadFact.Location = New System.Drawing.Point(10, 88)
        Me.lblTransverseLoadFact.Name = "lblTransverseLoadFact"
        Me.lblTransverseLoadFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTransverseLoadFact.Size = New System.Drawing.Size(120, 13)
        Me.lblTransverseLoadFact.TabIndex = 44
        Me.lblTransverseLoadFact.Text = "Transverse Load Factor"
        '
        'lblPinion
        '
        Me.lblPinion.AutoSize = True
        Me.lblPinion.BackColor = System.Drawing.SystemColors.Control
        Me.lblPinion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPinion.Location = New System.Drawing.Point(238, 12)
        Me.lblPinion.Name = "lblPinion"
        Me.lblPinion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPinion.Size = New System.Drawing.Size(36, 13)
        Me.lblPinion.TabIndex = 43
        Me.lblPinion.Text = "Pinion"
        '
        'lblGear
        '
        Me.lblGear.AutoSize = True
        Me.lblGear.BackColor = System.Drawing.SystemColors.Control
        Me.lblGear.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGear.Location = New System.Drawing.Point(318, 12)
        Me.lblGear.Name = "lblGear"
        Me.lblGear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGear.Size = New System.Drawing.Size(30, 13)
        Me.lblGear.TabIndex = 42
        Me.lblGear.Text = "Gear"
        '
        'frameContact
        '
        Me.frameContact.Controls.Add(Me.txtRoughnessFactor)
        Me.frameContact.Controls.Add(Me.txtlLifeFactCG)
        Me.frameContact.Controls.Add(Me.txtElasticityFact)
        Me.frameContact.Controls.Add(Me.txtZoneFact)
        Me.frameContact.Controls.Add(Me.txtBevelGearFactC)
        Me.frameContact.Controls.Add(Me.txtlLifeFactCP)
        Me.frameContact.Controls.Add(Me.txtLubricantFact)
        Me.frameContact.Controls.Add(Me.txtVelocityFact)
        Me.frameContact.Controls.Add(Me.txtSpiralAngleFactC)
        Me.frameContact.Controls.Add(Me.txtWorkHardenFact)
        Me.frameContact.Controls.Add(Me.lblRoughnessFactor)
        Me.frameContact.Controls.Add(Me.lblElasticityFact)
        Me.frameContact.Controls.Add(Me.lblZoneFact)
        Me.frameContact.Controls.Add(Me.lblBevelGearFactC)
        Me.frameContact.Controls.Add(Me.lblLifeFactC)
        Me.frameContact.Controls.Add(Me.lblLubricantFact)
        Me.frameContact.Controls.Add(Me.lblVelocityFact)
        Me.frameContact.Controls.Add(Me.lblSpiralAngleFactC)
        Me.frameContact.Controls.Add(Me.lblWorkHardenFact)
        Me.frameContact.Location = New System.Drawing.Point(8, 179)
        Me.frameContact.Name = "frameContact"
        Me.frameContact.Size = New System.Drawing.Size(421, 266)
        Me.frameContact.TabIndex = 12
        Me.frameContact.TabStop = False
        Me.frameContact.Text = "Factor for Contact"
        Me.frameContact.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtRoughnessFactor
        '
        Me.txtRoughnessFactor.AcceptsReturn = True
        Me.txtRoughnessFactor.BackColor = System.Drawing.SystemColors.Control
        Me.txtRoughnessFactor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRoughnessFactor.Location = New System.Drawing.Point(223, 96)
        Me.txtRoughnessFactor.MaxLength = 0
        Me.txtRoughnessFactor.Name = "txtRoughnessFactor"
        Me.txtRoughnessFactor.ReadOnly = True
        Me.txtRoughnessFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRoughnessFactor.Size = New System.Drawing.Size(67, 20)
        Me.txtRoughnessFactor.TabIndex = 15
        Me.txtRoughnessFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtlLifeFactCG
        '
        Me.txtlLifeFactCG.AcceptsReturn = True
        Me.txtlLifeFactCG.BackColor = System.Drawing.SystemColors.Control
        Me.txtlLifeFactCG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlLifeFactCG.Location = New System.Drawing.Point(302, 236)
        Me.txtlLifeFactCG.MaxLength = 0
        Me.txtlLifeFactCG.Name = "txtlLifeFactCG"
        Me.txtlLifeFactCG.ReadOnly = True
        Me.txtlLifeFactCG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlLifeFactCG.Size = New System.Drawing.Size(67, 20)
        Me.txtlLifeFactCG.TabIndex = 21
        Me.txtlLifeFactCG.Text = "1"
        Me.txtlLifeFactCG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtElasticityFact
        '
        Me.txtElasticityFact.AcceptsReturn = True
        Me.txtElasticityFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtElasticityFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtElasticityFact.Location = New System.Drawing.Point(223, 13)
        Me.txtElasticityFact.MaxLength = 0
        Me.txtElasticityFact.Name = "txtElasticityFact"
        Me.txtElasticityFact.ReadOnly = True
        Me.txtElasticityFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtElasticityFact.Size = New System.Drawing.Size(67, 20)
        Me.txtElasticityFact.TabIndex = 12
        Me.txtElasticityFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtZoneFact
        '
        Me.txtZoneFact.AcceptsReturn = True
        Me.txtZoneFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtZoneFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtZoneFact.Location = New System.Drawing.Point(223, 40)
        Me.txtZoneFact.MaxLength = 0
        Me.txtZoneFact.Name = "txtZoneFact"
        Me.txtZoneFact.ReadOnly = True
        Me.txtZoneFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtZoneFact.Size = New System.Drawing.Size(67, 20)
        Me.txtZoneFact.TabIndex = 13
        Me.txtZoneFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBevelGearFactC
        '
        Me.txtBevelGearFactC.AcceptsReturn = True
        Me.txtBevelGearFactC.BackColor = System.Drawing.SystemColors.Control
        Me.txtBevelGearFactC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBevelGearFactC.Location = New System.Drawing.Point(223, 68)
        Me.txtBevelGearFactC.MaxLength = 0
        Me.txtBevelGearFactC.Name = "txtBevelGearFactC"
        Me.txtBevelGearFactC.ReadOnly = True
        Me.txtBevelGearFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBevelGearFactC.Size = New System.Drawing.Size(67, 20)
        Me.txtBevelGearFactC.TabIndex = 14
        Me.txtBevelGearFactC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtlLifeFactCP
        '
        Me.txtlLifeFactCP.AcceptsReturn = True
        Me.txtlLifeFactCP.BackColor = System.Drawing.SystemColors.Control
        Me.txtlLifeFactCP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlLifeFactCP.Location = New System.Drawing.Point(223, 236)
        Me.txtlLifeFactCP.MaxLength = 0
        Me.txtlLifeFactCP.Name = "txtlLifeFactCP"
        Me.txtlLifeFactCP.ReadOnly = True
        Me.txtlLifeFactCP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlLifeFactCP.Size = New System.Drawing.Size(67, 20)
        Me.txtlLifeFactCP.TabIndex = 20
        Me.txtlLifeFactCP.Text = "1"
        Me.txtlLifeFactCP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLubricantFact
        '
        Me.txtLubricantFact.AcceptsReturn = True
        Me.txtLubricantFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtLubricantFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLubricantFact.Location = New System.Drawing.Point(223, 124)
        Me.txtLubricantFact.MaxLength = 0
        Me.txtLubricantFact.Name = "txtLubricantFact"
        Me.txtLubricantFact.ReadOnly = True
        Me.txtLubricantFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLubricantFact.Size = New System.Drawing.Size(67, 20)
        Me.txtLubricantFact.TabIndex = 16
        Me.txtLubricantFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtVelocityFact
        '
        Me.txtVelocityFact.AcceptsReturn = True
        Me.txtVelocityFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtVelocityFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVelocityFact.Location = New System.Drawing.Point(223, 152)
        Me.txtVelocityFact.MaxLength = 0
        Me.txtVelocityFact.Name = "txtVelocityFact"
        Me.txtVelocityFact.ReadOnly = True
        Me.txtVelocityFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVelocityFact.Size = New System.Drawing.Size(67, 20)
        Me.txtVelocityFact.TabIndex = 17
        Me.txtVelocityFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSpiralAngleFactC
        '
        Me.txtSpiralAngleFactC.AcceptsReturn = True
        Me.txtSpiralAngleFactC.BackColor = System.Drawing.SystemColors.Control
        Me.txtSpiralAngleFactC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSpiralAngleFactC.Location = New System.Drawing.Point(223, 180)
        Me.txtSpiralAngleFactC.MaxLength = 0
        Me.txtSpiralAngleFactC.Name = "txtSpiralAngleFactC"
        Me.txtSpiralAngleFactC.ReadOnly = True
        Me.txtSpiralAngleFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSpiralAngleFactC.Size = New System.Drawing.Size(67, 20)
        Me.txtSpiralAngleFactC.TabIndex = 18
        Me.txtSpiralAngleFactC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtWorkHardenFact
        '
        Me.txtWorkHardenFact.AcceptsReturn = True
        Me.txtWorkHardenFact.BackColor = System.Drawing.SystemColors.Control
        Me.txtWorkHardenFact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWorkHardenFact.Location = New System.Drawing.Point(223, 208)
        Me.txtWorkHardenFact.MaxLength = 0
        Me.txtWorkHardenFact.Name = "txtWorkHardenFact"
        Me.txtWorkHardenFact.ReadOnly = True
        Me.txtWorkHardenFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWorkHardenFact.Size = New System.Drawing.Size(67, 20)
        Me.txtWorkHardenFact.TabIndex = 19
        Me.txtWorkHardenFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRoughnessFactor
        '
        Me.lblRoughnessFactor.AutoSize = True
        Me.lblRoughnessFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoughnessFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoughnessFactor.Location = New System.Drawing.Point(11, 99)
        Me.lblRoughnessFactor.Name = "lblRoughnessFactor"
        Me.lblRoughnessFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoughnessFactor.Size = New System.Drawing.Size(94, 13)
        Me.lblRoughnessFactor.TabIndex = 53
        Me.lblRoughnessFactor.Text = "Roughness Factor"
        '
        'lblElasticityFact
        '
        Me.lblElasticityFact.AutoSize = True
        Me.lblElasticityFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblElasticityFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblElasticityFact.Location = New System.Drawing.Point(11, 20)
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
        Me.lblZoneFact.Location = New System.Drawing.Point(11, 43)
        Me.lblZoneFact.Name = "lblZoneFact"
        Me.lblZoneFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblZoneFact.Size = New System.Drawing.Size(65, 13)
        Me.lblZoneFact.TabIndex = 35
        Me.lblZoneFact.Text = "Zone Factor"
        '
        'lblBevelGearFactC
        '
        Me.lblBevelGearFactC.AutoSize = True
        Me.lblBevelGearFactC.BackColor = System.Drawing.SystemColors.Control
        Me.lblBevelGearFactC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBevelGearFactC.Location = New System.Drawing.Point(11, 71)
        Me.lblBevelGearFactC.Name = "lblBevelGearFactC"
        Me.lblBevelGearFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBevelGearFactC.Size = New System.Drawing.Size(93, 13)
        Me.lblBevelGearFactC.TabIndex = 34
        Me.lblBevelGearFactC.Text = "Bevel Gear Factor"
        '
        'lblLifeFactC
        '
        Me.lblLifeFactC.AutoSize = True
        Me.lblLifeFactC.BackColor = System.Drawing.SystemColors.Control
        Me.lblLifeFactC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLifeFactC.Location = New System.Drawing.Point(11, 240)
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
        Me.lblLubricantFact.Location = New System.Drawing.Point(11, 127)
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
        Me.lblVelocityFact.Location = New System.Drawing.Point(11, 155)
        Me.lblVelocityFact.Name = "lblVelocityFact"
        Me.lblVelocityFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVelocityFact.Size = New System.Drawing.Size(80, 13)
        Me.lblVelocityFact.TabIndex = 31
        Me.lblVelocityFact.Text = "Velocity  Factor"
        '
        'lblSpiralAngleFactC
        '
        Me.lblSpiralAngleFactC.AutoSize = True
        Me.lblSpiralAngleFactC.BackColor = System.Drawing.SystemColors.Control
        Me.lblSpiralAngleFactC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSpiralAngleFactC.Location = New System.Drawing.Point(11, 183)
        Me.lblSpiralAngleFactC.Name = "lblSpiralAngleFactC"
        Me.lblSpiralAngleFactC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSpiralAngleFactC.Size = New System.Drawing.Size(96, 13)
        Me.lblSpiralAngleFactC.TabIndex = 30
        Me.lblSpiralAngleFactC.Text = "Helix Angle  Factor"
        '
        'lblWorkHardenFact
        '
        Me.lblWorkHardenFact.AutoSize = True
        Me.lblWorkHardenFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblWorkHardenFact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWorkHardenFact.Location = New System.Drawing.Point(11, 211)
        Me.lblWorkHardenFact.Name = "lblWorkHardenFact"
        Me.lblWorkHardenFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWorkHardenFact.Size = New System.Drawing.Size(121, 13)
        Me.lblWorkHardenFact.TabIndex = 29
        Me.lblWorkHardenFact.Text = "Work Hardening  Factor"
        '
        'frameBending
        '
        Me.frameBending.Controls.Add(Me.txtSizeFactorG)
        Me.frameBending.Controls.Add(Me.txtSizeFactorP)
        Me.frameBending.Controls.Add(Me.txtStressCorrectFactG)
        Me.frameBending.Controls.Add(Me.txtlFormFactP)
        Me.frameBending.Controls.Add(Me.txtStressCorrectFactP)
        Me.frameBending.Controls.Add(Me.txtSpiralAngleFactB)
        Me.frameBending.Controls.Add(Me.txtlFormFactG)
        Me.frameBending.Controls.Add(Me.txtContactRatioFactB)
        Me.frameBending.Controls.Add(Me.txtLifeFactBP)
        Me.frameBending.Controls.Add(Me.txtNotchFactP)
        Me.frameBending.Controls.Add(Me.txtNotchFactG)
        Me.frameBending.Controls.Add(Me.txtLifeFactBG)
        Me.frameBending.Controls.Add(Me.lblSizeFactor)
        Me.frameBending.Controls.Add(Me.lblFormFact)
        Me.frameBending.Controls.Add(Me.lblStressCorrectFact)
        Me.frameBending.Controls.Add(Me.lblSpiralAngleFactB)
        Me.frameBending.Controls.Add(Me.lblContactRatioFactB)
        Me.frameBending.Controls.Add(Me.lblLifeFactB)
        Me.frameBending.Controls.Add(Me.lblNotchFact)
        Me.frameBending.Location = New System.Drawing.Point(8, 451)
        Me.frameBending.Name = "frameBending"
        Me.frameBending.Size = New System.Drawing.Size(421, 201)
        Me.frameBending.TabIndex = 22
        Me.frameBending.TabStop = False
        Me.frameBending.Text = "Factor for Bending"
        Me.frameBending.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtSizeFactorG
        '
        Me.txtSizeFactorG.AcceptsReturn = True
        Me.txtSizeFactorG.BackColor = System.Drawing.SystemColors.Control
        Me.txtSizeFactorG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSizeFactorG.Location = New System.Drawing.Point(302, 171)
        Me.txtSizeFactorG.MaxLength = 0
        Me.txtSizeFactorG.Name = "txtSizeFactorG"
        Me.txtSizeFactorG.ReadOnly = True
        Me.txtSizeFactorG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSizeFactorG.Size = New System.Drawing.Size(67, 20)
        Me.txtSizeFactorG.TabIndex = 32
        Me.txtSizeFactorG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSizeFactorP
        '
        Me.txtSizeFactorP.AcceptsReturn = True
        Me.txtSizeFactorP.BackColor = System.Drawing.SystemColors.Control
        Me.txtSizeFactorP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSizeFactorP.Location = New System.Drawing.Point(223, 171)
        Me.txtSizeFactorP.MaxLength = 0
        Me.txtSizeFactorP.Name = "txtSizeFactorP"
        Me.txtSizeFactorP.ReadOnly = True
        Me.txtSizeFactorP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSizeFactorP.Size = New System.Drawing.Size(67, 20)
        Me.txtSizeFactorP.TabIndex = 31
        Me.txtSizeFactorP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStressCorrectFactG
        '
        Me.txtStressCorrectFactG.AcceptsReturn = True
        Me.txtStressCorrectFactG.BackColor = System.Drawing.SystemColors.Control
        Me.txtStressCorrectFactG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStressCorrectFactG.Location = New System.Drawing.Point(302, 51)
        Me.txtStressCorrectFactG.MaxLength = 0
        Me.txtStressCorrectFactG.Name = "txtStressCorrectFactG"
        Me.txtStressCorrectFactG.ReadOnly = True
        Me.txtStressCorrectFactG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStressCorrectFactG.Size = New System.Drawing.Size(67, 20)
        Me.txtStressCorrectFactG.TabIndex = 25
        Me.txtStressCorrectFactG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
        Me.txtlFormFactP.TabIndex = 22
        Me.txtlFormFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStressCorrectFactP
        '
        Me.txtStressCorrectFactP.AcceptsReturn = True
        Me.txtStressCorrectFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtStressCorrectFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStressCorrectFactP.Location = New System.Drawing.Point(223, 51)
        Me.txtStressCorrectFactP.MaxLength = 0
        Me.txtStressCorrectFactP.Name = "txtStressCorrectFactP"
        Me.txtStressCorrectFactP.ReadOnly = True
        Me.txtStressCorrectFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStressCorrectFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtStressCorrectFactP.TabIndex = 24
        Me.txtStressCorrectFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSpiralAngleFactB
        '
        Me.txtSpiralAngleFactB.AcceptsReturn = True
        Me.txtSpiralAngleFactB.BackColor = System.Drawing.SystemColors.Control
        Me.txtSpiralAngleFactB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSpiralAngleFactB.Location = New System.Drawing.Point(223, 206)
        Me.txtSpiralAngleFactB.MaxLength = 0
        Me.txtSpiralAngleFactB.Name = "txtSpiralAngleFactB"
        Me.txtSpiralAngleFactB.ReadOnly = True
        Me.txtSpiralAngleFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSpiralAngleFactB.Size = New System.Drawing.Size(67, 20)
        Me.txtSpiralAngleFactB.TabIndex = 9
        Me.txtSpiralAngleFactB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSpiralAngleFactB.Visible = False
        '
        'txtlFormFactG
        '
        Me.txtlFormFactG.AcceptsReturn = True
        Me.txtlFormFactG.BackColor = System.Drawing.SystemColors.Control
        Me.txtlFormFactG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlFormFactG.Location = New System.Drawing.Point(302, 21)
        Me.txtlFormFactG.MaxLength = 0
        Me.txtlFormFactG.Name = "txtlFormFactG"
        Me.txtlFormFactG.ReadOnly = True
        Me.txtlFormFactG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlFormFactG.Size = New System.Drawing.Size(67, 20)
        Me.txtlFormFactG.TabIndex = 23
        Me.txtlFormFactG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtContactRatioFactB
        '
        Me.txtContactRatioFactB.AcceptsReturn = True
        Me.txtContactRatioFactB.BackColor = System.Drawing.SystemColors.Control
        Me.txtContactRatioFactB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContactRatioFactB.Location = New System.Drawing.Point(223, 81)
        Me.txtContactRatioFactB.MaxLength = 0
        Me.txtContactRatioFactB.Name = "txtContactRatioFactB"
        Me.txtContactRatioFactB.ReadOnly = True
        Me.txtContactRatioFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContactRatioFactB.Size = New System.Drawing.Size(67, 20)
        Me.txtContactRatioFactB.TabIndex = 26
        Me.txtContactRatioFactB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLifeFactBP
        '
        Me.txtLifeFactBP.AcceptsReturn = True
        Me.txtLifeFactBP.BackColor = System.Drawing.SystemColors.Control
        Me.txtLifeFactBP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLifeFactBP.Location = New System.Drawing.Point(223, 111)
        Me.txtLifeFactBP.MaxLength = 0
        Me.txtLifeFactBP.Name = "txtLifeFactBP"
        Me.txtLifeFactBP.ReadOnly = True
        Me.txtLifeFactBP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLifeFactBP.Size = New System.Drawing.Size(67, 20)
        Me.txtLifeFactBP.TabIndex = 27
        Me.txtLifeFactBP.Text = "1"
        Me.txtLifeFactBP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNotchFactP
        '
        Me.txtNotchFactP.AcceptsReturn = True
        Me.txtNotchFactP.BackColor = System.Drawing.SystemColors.Control
        Me.txtNotchFactP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNotchFactP.Location = New System.Drawing.Point(223, 141)
        Me.txtNotchFactP.MaxLength = 0
        Me.txtNotchFactP.Name = "txtNotchFactP"
        Me.txtNotchFactP.ReadOnly = True
        Me.txtNotchFactP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNotchFactP.Size = New System.Drawing.Size(67, 20)
        Me.txtNotchFactP.TabIndex = 29
        Me.txtNotchFactP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNotchFactG
        '
        Me.txtNotchFactG.AcceptsReturn = True
        Me.txtNotchFactG.BackColor = System.Drawing.SystemColors.Control
        Me.txtNotchFactG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNotchFactG.Location = New System.Drawing.Point(302, 141)
        Me.txtNotchFactG.MaxLength = 0
        Me.txtNotchFactG.Name = "txtNotchFactG"
        Me.txtNotchFactG.ReadOnly = True
        Me.txtNotchFactG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNotchFactG.Size = New System.Drawing.Size(67, 20)
        Me.txtNotchFactG.TabIndex = 30
        Me.txtNotchFactG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLifeFactBG
        '
        Me.txtLifeFactBG.AcceptsReturn = True
        Me.txtLifeFactBG.BackColor = System.Drawing.SystemColors.Control
        Me.txtLifeFactBG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLifeFactBG.Location = New System.Drawing.Point(302, 111)
        Me.txtLifeFactBG.MaxLength = 0
        Me.txtLifeFactBG.Name = "txtLifeFactBG"
        Me.txtLifeFactBG.ReadOnly = True
        Me.txtLifeFactBG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLifeFactBG.Size = New System.Drawing.Size(67, 20)
        Me.txtLifeFactBG.TabIndex = 28
        Me.txtLifeFactBG.Text = "1"
        Me.txtLifeFactBG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSizeFactor
        '
        Me.lblSizeFactor.AutoSize = True
        Me.lblSizeFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblSizeFactor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSizeFactor.Location = New System.Drawing.Point(10, 175)
        Me.lblSizeFactor.Name = "lblSizeFactor"
        Me.lblSizeFactor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSizeFactor.Size = New System.Drawing.Size(60, 13)
        Me.lblSizeFactor.TabIndex = 56
        Me.lblSizeFactor.Text = "Size Factor"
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
        Me.lblStressCorrectFact.Location = New System.Drawing.Point(10, 55)
        Me.lblStressCorrectFact.Name = "lblStressCorrectFact"
        Me.lblStressCorrectFact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStressCorrectFact.Size = New System.Drawing.Size(120, 13)
        Me.lblStressCorrectFact.TabIndex = 17
        Me.lblStressCorrectFact.Text = "Stress Correction Factor"
        '
        'lblSpiralAngleFactB
        '
        Me.lblSpiralAngleFactB.AutoSize = True
        Me.lblSpiralAngleFactB.BackColor = System.Drawing.SystemColors.Control
        Me.lblSpiralAngleFactB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSpiralAngleFactB.Location = New System.Drawing.Point(11, 210)
        Me.lblSpiralAngleFactB.Name = "lblSpiralAngleFactB"
        Me.lblSpiralAngleFactB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSpiralAngleFactB.Size = New System.Drawing.Size(93, 13)
        Me.lblSpiralAngleFactB.TabIndex = 16
        Me.lblSpiralAngleFactB.Text = "Helix Angle Factor"
        Me.lblSpiralAngleFactB.Visible = False
        '
        'lblContactRatioFactB
        '
        Me.lblContactRatioFactB.AutoSize = True
        Me.lblContactRatioFactB.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactRatioFactB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactRatioFactB.Location = New System.Drawing.Point(10, 85)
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
        Me.lblLifeFactB.Location = New System.Drawing.Point(10, 115)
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
        Me.lblNotchFact.Location = New System.Drawing.Point(10, 145)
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
        Me.btnHelp.Location = New System.Drawing.Point(350, 658)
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
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(262, 658)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "O"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmBevelGearAdvanced
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 689)
        Me.Controls.Add(Me.btnGearPara)
        Me.Controls.Add(Me.frameAdditionalLoad)
        Me.Controls.Add(Me.frameContact)
        Me.Controls.Add(Me.frameBending)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBevelGearAdvanced"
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
End Class
End Namespace
