Namespace Shaft
Partial Class frmShaft
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShaft))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnSetMaterial = New System.Windows.Forms.Button
        Me.lblZ = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.groupLoadParameters = New System.Windows.Forms.GroupBox
        Me.SELLoads = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnRemoveLoad = New System.Windows.Forms.Button
        Me.btnAddLoad = New System.Windows.Forms.Button
        Me.groupSupportParameters = New System.Windows.Forms.GroupBox
        Me.SELSupports = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnRemoveSupport = New System.Windows.Forms.Button
        Me.btnAddSupport = New System.Windows.Forms.Button
        Me.groupShaftParameters = New System.Windows.Forms.GroupBox
        Me.SELShaftParameters = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnAddAfter = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnAddBefore = New System.Windows.Forms.Button
        Me.optFeatureRight = New System.Windows.Forms.RadioButton
        Me.optFeatureLeft = New System.Windows.Forms.RadioButton
        Me.cboSection = New System.Windows.Forms.ComboBox
        Me.lblSection = New System.Windows.Forms.Label
        Me.picShaft = New System.Windows.Forms.PictureBox
        Me.imageSectionType = New System.Windows.Forms.PictureBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lblZZ = New System.Windows.Forms.Label
        Me.lblYY = New System.Windows.Forms.Label
        Me.lblXX = New System.Windows.Forms.Label
        Me.groupXZPlane = New System.Windows.Forms.GroupBox
        Me.SELResultsXZPlane = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.groupXYPlane = New System.Windows.Forms.GroupBox
        Me.SELResultsXYPlane = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.groupGraphOptions = New System.Windows.Forms.GroupBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.optSum = New System.Windows.Forms.RadioButton
        Me.optXZPlane = New System.Windows.Forms.RadioButton
        Me.optXYPlane = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optTension = New System.Windows.Forms.RadioButton
        Me.optTorsion = New System.Windows.Forms.RadioButton
        Me.optShear = New System.Windows.Forms.RadioButton
        Me.optBend = New System.Windows.Forms.RadioButton
        Me.optDeflection = New System.Windows.Forms.RadioButton
        Me.optRotation = New System.Windows.Forms.RadioButton
        Me.optMoment = New System.Windows.Forms.RadioButton
        Me.optForce = New System.Windows.Forms.RadioButton
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.txtXCoordinate = New System.Windows.Forms.TextBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.lblXCoordinate = New System.Windows.Forms.Label
        Me.pictCalRes = New System.Windows.Forms.PictureBox
        Me.btnCalculate = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.lbl = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnSaveAs = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.groupLoadParameters.SuspendLayout()
        CType(Me.SELLoads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupSupportParameters.SuspendLayout()
        CType(Me.SELSupports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupShaftParameters.SuspendLayout()
        CType(Me.SELShaftParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picShaft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imageSectionType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.groupXZPlane.SuspendLayout()
        CType(Me.SELResultsXZPlane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupXYPlane.SuspendLayout()
        CType(Me.SELResultsXYPlane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupGraphOptions.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pictCalRes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(746, 486)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnSetMaterial)
        Me.TabPage1.Controls.Add(Me.lblZ)
        Me.TabPage1.Controls.Add(Me.lblY)
        Me.TabPage1.Controls.Add(Me.lblX)
        Me.TabPage1.Controls.Add(Me.groupLoadParameters)
        Me.TabPage1.Controls.Add(Me.groupSupportParameters)
        Me.TabPage1.Controls.Add(Me.groupShaftParameters)
        Me.TabPage1.Controls.Add(Me.picShaft)
        Me.TabPage1.Controls.Add(Me.imageSectionType)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(738, 460)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "design parameters"
        '
        'btnSetMaterial
        '
        Me.btnSetMaterial.Location = New System.Drawing.Point(630, 424)
        Me.btnSetMaterial.Name = "btnSetMaterial"
        Me.btnSetMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnSetMaterial.TabIndex = 18
        Me.btnSetMaterial.Text = "btnSetMaterial"
        Me.btnSetMaterial.UseVisualStyleBackColor = True
        '
        'lblZ
        '
        Me.lblZ.AutoSize = True
        Me.lblZ.BackColor = System.Drawing.Color.White
        Me.lblZ.Location = New System.Drawing.Point(72, 104)
        Me.lblZ.Name = "lblZ"
        Me.lblZ.Size = New System.Drawing.Size(12, 13)
        Me.lblZ.TabIndex = 8
        Me.lblZ.Text = "z"
        '
        'lblY
        '
        Me.lblY.AutoSize = True
        Me.lblY.BackColor = System.Drawing.Color.White
        Me.lblY.Location = New System.Drawing.Point(48, 104)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(12, 13)
        Me.lblY.TabIndex = 7
        Me.lblY.Text = "y"
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.BackColor = System.Drawing.Color.White
        Me.lblX.Location = New System.Drawing.Point(27, 103)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(12, 13)
        Me.lblX.TabIndex = 6
        Me.lblX.Text = "x"
        '
        'groupLoadParameters
        '
        Me.groupLoadParameters.Controls.Add(Me.SELLoads)
        Me.groupLoadParameters.Controls.Add(Me.btnRemoveLoad)
        Me.groupLoadParameters.Controls.Add(Me.btnAddLoad)
        Me.groupLoadParameters.Location = New System.Drawing.Point(512, 141)
        Me.groupLoadParameters.Name = "groupLoadParameters"
        Me.groupLoadParameters.Size = New System.Drawing.Size(221, 276)
        Me.groupLoadParameters.TabIndex = 14
        Me.groupLoadParameters.TabStop = False
        Me.groupLoadParameters.Text = "groupLoadParameters"
        Me.groupLoadParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELLoads
        '
        Me.SELLoads.Enabled = True
        Me.SELLoads.Location = New System.Drawing.Point(8, 62)
        Me.SELLoads.Name = "SELLoads"
        Me.SELLoads.OcxState = CType(resources.GetObject("SELLoads.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELLoads.Size = New System.Drawing.Size(203, 210)
        Me.SELLoads.TabIndex = 17
        '
        'btnRemoveLoad
        '
        Me.btnRemoveLoad.Location = New System.Drawing.Point(110, 22)
        Me.btnRemoveLoad.Name = "btnRemoveLoad"
        Me.btnRemoveLoad.Size = New System.Drawing.Size(96, 23)
        Me.btnRemoveLoad.TabIndex = 16
        Me.btnRemoveLoad.Text = "btnRemoveLoad"
        '
        'btnAddLoad
        '
        Me.btnAddLoad.Location = New System.Drawing.Point(8, 22)
        Me.btnAddLoad.Name = "btnAddLoad"
        Me.btnAddLoad.Size = New System.Drawing.Size(96, 23)
        Me.btnAddLoad.TabIndex = 15
        Me.btnAddLoad.Text = "btnAddLoad"
        '
        'groupSupportParameters
        '
        Me.groupSupportParameters.Controls.Add(Me.SELSupports)
        Me.groupSupportParameters.Controls.Add(Me.btnRemoveSupport)
        Me.groupSupportParameters.Controls.Add(Me.btnAddSupport)
        Me.groupSupportParameters.Location = New System.Drawing.Point(285, 141)
        Me.groupSupportParameters.Name = "groupSupportParameters"
        Me.groupSupportParameters.Size = New System.Drawing.Size(221, 276)
        Me.groupSupportParameters.TabIndex = 13
        Me.groupSupportParameters.TabStop = False
        Me.groupSupportParameters.Text = "groupSupportParameters"
        Me.groupSupportParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELSupports
        '
        Me.SELSupports.Enabled = True
        Me.SELSupports.Location = New System.Drawing.Point(8, 29)
        Me.SELSupports.Name = "SELSupports"
        Me.SELSupports.OcxState = CType(resources.GetObject("SELSupports.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELSupports.Size = New System.Drawing.Size(203, 233)
        Me.SELSupports.TabIndex = 13
        '
        'btnRemoveSupport
        '
        Me.btnRemoveSupport.Enabled = False
        Me.btnRemoveSupport.Location = New System.Drawing.Point(-10000, 16)
        Me.btnRemoveSupport.Name = "btnRemoveSupport"
        Me.btnRemoveSupport.Size = New System.Drawing.Size(127, 23)
        Me.btnRemoveSupport.TabIndex = 2
        Me.btnRemoveSupport.Text = "btnRemoveSupport"
        '
        'btnAddSupport
        '
        Me.btnAddSupport.Enabled = False
        Me.btnAddSupport.Location = New System.Drawing.Point(-10000, 16)
        Me.btnAddSupport.Name = "btnAddSupport"
        Me.btnAddSupport.Size = New System.Drawing.Size(127, 23)
        Me.btnAddSupport.TabIndex = 1
        Me.btnAddSupport.Text = "btnAddSupport"
        Me.btnAddSupport.Visible = False
        '
        'groupShaftParameters
        '
        Me.groupShaftParameters.Controls.Add(Me.SELShaftParameters)
        Me.groupShaftParameters.Controls.Add(Me.btnAddAfter)
        Me.groupShaftParameters.Controls.Add(Me.btnDelete)
        Me.groupShaftParameters.Controls.Add(Me.btnAddBefore)
        Me.groupShaftParameters.Controls.Add(Me.optFeatureRight)
        Me.groupShaftParameters.Controls.Add(Me.optFeatureLeft)
        Me.groupShaftParameters.Controls.Add(Me.cboSection)
        Me.groupShaftParameters.Controls.Add(Me.lblSection)
        Me.groupShaftParameters.Location = New System.Drawing.Point(10, 141)
        Me.groupShaftParameters.Name = "groupShaftParameters"
        Me.groupShaftParameters.Size = New System.Drawing.Size(271, 276)
        Me.groupShaftParameters.TabIndex = 3
        Me.groupShaftParameters.TabStop = False
        Me.groupShaftParameters.Text = "groupShaftParameters"
        Me.groupShaftParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELShaftParameters
        '
        Me.SELShaftParameters.Enabled = True
        Me.SELShaftParameters.Location = New System.Drawing.Point(9, 132)
        Me.SELShaftParameters.Name = "SELShaftParameters"
        Me.SELShaftParameters.OcxState = CType(resources.GetObject("SELShaftParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELShaftParameters.Size = New System.Drawing.Size(250, 150)
        Me.SELShaftParameters.TabIndex = 12
        '
        'btnAddAfter
        '
        Me.btnAddAfter.Location = New System.Drawing.Point(182, 78)
        Me.btnAddAfter.Name = "btnAddAfter"
        Me.btnAddAfter.Size = New System.Drawing.Size(76, 23)
        Me.btnAddAfter.TabIndex = 11
        Me.btnAddAfter.Text = "btnAddAfter"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(98, 78)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(76, 23)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "btnDelete"
        '
        'btnAddBefore
        '
        Me.btnAddBefore.Location = New System.Drawing.Point(10, 78)
        Me.btnAddBefore.Name = "btnAddBefore"
        Me.btnAddBefore.Size = New System.Drawing.Size(76, 23)
        Me.btnAddBefore.TabIndex = 9
        Me.btnAddBefore.Text = "btnAddBefore"
        '
        'optFeatureRight
        '
        Me.optFeatureRight.Location = New System.Drawing.Point(155, 45)
        Me.optFeatureRight.Name = "optFeatureRight"
        Me.optFeatureRight.Size = New System.Drawing.Size(104, 24)
        Me.optFeatureRight.TabIndex = 8
        Me.optFeatureRight.Tag = "2"
        Me.optFeatureRight.Text = "optFeatureRight"
        '
        'optFeatureLeft
        '
        Me.optFeatureLeft.Location = New System.Drawing.Point(155, 19)
        Me.optFeatureLeft.Name = "optFeatureLeft"
        Me.optFeatureLeft.Size = New System.Drawing.Size(104, 24)
        Me.optFeatureLeft.TabIndex = 7
        Me.optFeatureLeft.Tag = "1"
        Me.optFeatureLeft.Text = "optFeatureLeft"
        '
        'cboSection
        '
        Me.cboSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSection.Location = New System.Drawing.Point(64, 34)
        Me.cboSection.Name = "cboSection"
        Me.cboSection.Size = New System.Drawing.Size(79, 21)
        Me.cboSection.TabIndex = 6
        '
        'lblSection
        '
        Me.lblSection.AutoSize = True
        Me.lblSection.Location = New System.Drawing.Point(12, 37)
        Me.lblSection.Name = "lblSection"
        Me.lblSection.Size = New System.Drawing.Size(39, 13)
        Me.lblSection.TabIndex = 0
        Me.lblSection.Text = "Label1"
        '
        'picShaft
        '
        Me.picShaft.BackColor = System.Drawing.Color.White
        Me.picShaft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picShaft.Location = New System.Drawing.Point(10, 5)
        Me.picShaft.Name = "picShaft"
        Me.picShaft.Size = New System.Drawing.Size(494, 130)
        Me.picShaft.TabIndex = 2
        Me.picShaft.TabStop = False
        '
        'imageSectionType
        '
        Me.imageSectionType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.imageSectionType.Location = New System.Drawing.Point(510, 5)
        Me.imageSectionType.Name = "imageSectionType"
        Me.imageSectionType.Size = New System.Drawing.Size(219, 130)
        Me.imageSectionType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imageSectionType.TabIndex = 1
        Me.imageSectionType.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblZZ)
        Me.TabPage2.Controls.Add(Me.lblYY)
        Me.TabPage2.Controls.Add(Me.lblXX)
        Me.TabPage2.Controls.Add(Me.groupXZPlane)
        Me.TabPage2.Controls.Add(Me.groupXYPlane)
        Me.TabPage2.Controls.Add(Me.groupGraphOptions)
        Me.TabPage2.Controls.Add(Me.pictCalRes)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(738, 460)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "calculated results"
        '
        'lblZZ
        '
        Me.lblZZ.AutoSize = True
        Me.lblZZ.BackColor = System.Drawing.Color.White
        Me.lblZZ.Location = New System.Drawing.Point(64, 96)
        Me.lblZZ.Name = "lblZZ"
        Me.lblZZ.Size = New System.Drawing.Size(12, 13)
        Me.lblZZ.TabIndex = 6
        Me.lblZZ.Text = "z"
        '
        'lblYY
        '
        Me.lblYY.AutoSize = True
        Me.lblYY.BackColor = System.Drawing.Color.White
        Me.lblYY.Location = New System.Drawing.Point(48, 96)
        Me.lblYY.Name = "lblYY"
        Me.lblYY.Size = New System.Drawing.Size(12, 13)
        Me.lblYY.TabIndex = 5
        Me.lblYY.Text = "y"
        '
        'lblXX
        '
        Me.lblXX.AutoSize = True
        Me.lblXX.BackColor = System.Drawing.Color.White
        Me.lblXX.Location = New System.Drawing.Point(32, 96)
        Me.lblXX.Name = "lblXX"
        Me.lblXX.Size = New System.Drawing.Size(12, 13)
        Me.lblXX.TabIndex = 4
        Me.lblXX.Text = "x"
        '
        'groupXZPlane
        '
        Me.groupXZPlane.Controls.Add(Me.SELResultsXZPlane)
        Me.groupXZPlane.Location = New System.Drawing.Point(498, 168)
        Me.groupXZPlane.Name = "groupXZPlane"
        Me.groupXZPlane.Size = New System.Drawing.Size(233, 280)
        Me.groupXZPlane.TabIndex = 33
        Me.groupXZPlane.TabStop = False
        Me.groupXZPlane.Text = "groupXZPlane"
        Me.groupXZPlane.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELResultsXZPlane
        '
        Me.SELResultsXZPlane.Enabled = True
        Me.SELResultsXZPlane.Location = New System.Drawing.Point(10, 30)
        Me.SELResultsXZPlane.Name = "SELResultsXZPlane"
        Me.SELResultsXZPlane.OcxState = CType(resources.GetObject("SELResultsXZPlane.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELResultsXZPlane.Size = New System.Drawing.Size(216, 235)
        Me.SELResultsXZPlane.TabIndex = 33
        '
        'groupXYPlane
        '
        Me.groupXYPlane.Controls.Add(Me.SELResultsXYPlane)
        Me.groupXYPlane.Location = New System.Drawing.Point(258, 168)
        Me.groupXYPlane.Name = "groupXYPlane"
        Me.groupXYPlane.Size = New System.Drawing.Size(233, 280)
        Me.groupXYPlane.TabIndex = 32
        Me.groupXYPlane.TabStop = False
        Me.groupXYPlane.Text = "groupXYPlane"
        Me.groupXYPlane.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELResultsXYPlane
        '
        Me.SELResultsXYPlane.Enabled = True
        Me.SELResultsXYPlane.Location = New System.Drawing.Point(10, 30)
        Me.SELResultsXYPlane.Name = "SELResultsXYPlane"
        Me.SELResultsXYPlane.OcxState = CType(resources.GetObject("SELResultsXYPlane.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELResultsXYPlane.Size = New System.Drawing.Size(216, 235)
        Me.SELResultsXYPlane.TabIndex = 32
        '
        'groupGraphOptions
        '
        Me.groupGraphOptions.Controls.Add(Me.Panel2)
        Me.groupGraphOptions.Controls.Add(Me.Panel1)
        Me.groupGraphOptions.Controls.Add(Me.txtValue)
        Me.groupGraphOptions.Controls.Add(Me.txtXCoordinate)
        Me.groupGraphOptions.Controls.Add(Me.lblValue)
        Me.groupGraphOptions.Controls.Add(Me.lblXCoordinate)
        Me.groupGraphOptions.Location = New System.Drawing.Point(10, 168)
        Me.groupGraphOptions.Name = "groupGraphOptions"
        Me.groupGraphOptions.Size = New System.Drawing.Size(241, 280)
        Me.groupGraphOptions.TabIndex = 1
        Me.groupGraphOptions.TabStop = False
        Me.groupGraphOptions.Text = "groupGraphOptions"
        Me.groupGraphOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.optSum)
        Me.Panel2.Controls.Add(Me.optXZPlane)
        Me.Panel2.Controls.Add(Me.optXYPlane)
        Me.Panel2.Location = New System.Drawing.Point(131, 72)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(99, 88)
        Me.Panel2.TabIndex = 17
        '
        'optSum
        '
        Me.optSum.Location = New System.Drawing.Point(2, 56)
        Me.optSum.Name = "optSum"
        Me.optSum.Size = New System.Drawing.Size(94, 21)
        Me.optSum.TabIndex = 31
        Me.optSum.Tag = "2"
        Me.optSum.Text = "sum"
        '
        'optXZPlane
        '
        Me.optXZPlane.Location = New System.Drawing.Point(3, 28)
        Me.optXZPlane.Name = "optXZPlane"
        Me.optXZPlane.Size = New System.Drawing.Size(94, 27)
        Me.optXZPlane.TabIndex = 30
        Me.optXZPlane.Tag = "1"
        Me.optXZPlane.Text = "xz plane"
        '
        'optXYPlane
        '
        Me.optXYPlane.Location = New System.Drawing.Point(3, 8)
        Me.optXYPlane.Name = "optXYPlane"
        Me.optXYPlane.Size = New System.Drawing.Size(93, 19)
        Me.optXYPlane.TabIndex = 29
        Me.optXYPlane.Tag = "0"
        Me.optXYPlane.Text = "xy plane"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optTension)
        Me.Panel1.Controls.Add(Me.optTorsion)
        Me.Panel1.Controls.Add(Me.optShear)
        Me.Panel1.Controls.Add(Me.optBend)
        Me.Panel1.Controls.Add(Me.optDeflection)
        Me.Panel1.Controls.Add(Me.optRotation)
        Me.Panel1.Controls.Add(Me.optMoment)
        Me.Panel1.Controls.Add(Me.optForce)
        Me.Panel1.Location = New System.Drawing.Point(8, 72)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(120, 200)
        Me.Panel1.TabIndex = 16
        '
        'optTension
        '
        Me.optTension.Location = New System.Drawing.Point(4, 174)
        Me.optTension.Name = "optTension"
        Me.optTension.Size = New System.Drawing.Size(104, 24)
        Me.optTension.TabIndex = 28
        Me.optTension.Tag = "7"
        Me.optTension.Text = "tension"
        '
        'optTorsion
        '
        Me.optTorsion.Location = New System.Drawing.Point(4, 151)
        Me.optTorsion.Name = "optTorsion"
        Me.optTorsion.Size = New System.Drawing.Size(104, 24)
        Me.optTorsion.TabIndex = 27
        Me.optTorsion.Tag = "6"
        Me.optTorsion.Text = "torsion"
        '
        'optShear
        '
        Me.optShear.Location = New System.Drawing.Point(4, 127)
        Me.optShear.Name = "optShear"
        Me.optShear.Size = New System.Drawing.Size(104, 24)
        Me.optShear.TabIndex = 26
        Me.optShear.Tag = "5"
        Me.optShear.Text = "shear"
        '
        'optBend
        '
        Me.optBend.Location = New System.Drawing.Point(4, 103)
        Me.optBend.Name = "optBend"
        Me.optBend.Size = New System.Drawing.Size(104, 24)
        Me.optBend.TabIndex = 25
        Me.optBend.Tag = "4"
        Me.optBend.Text = "bend"
        '
        'optDeflection
        '
        Me.optDeflection.Location = New System.Drawing.Point(4, 78)
        Me.optDeflection.Name = "optDeflection"
        Me.optDeflection.Size = New System.Drawing.Size(104, 24)
        Me.optDeflection.TabIndex = 24
        Me.optDeflection.Tag = "3"
        Me.optDeflection.Text = "deflection"
        '
        'optRotation
        '
        Me.optRotation.Location = New System.Drawing.Point(4, 53)
        Me.optRotation.Name = "optRotation"
        Me.optRotation.Size = New System.Drawing.Size(104, 24)
        Me.optRotation.TabIndex = 23
        Me.optRotation.Tag = "2"
        Me.optRotation.Text = "rotation"
        '
        'optMoment
        '
        Me.optMoment.Location = New System.Drawing.Point(4, 28)
        Me.optMoment.Name = "optMoment"
        Me.optMoment.Size = New System.Drawing.Size(104, 24)
        Me.optMoment.TabIndex = 22
        Me.optMoment.Tag = "1"
        Me.optMoment.Text = "moment"
        '
        'optForce
        '
        Me.optForce.Location = New System.Drawing.Point(4, 5)
        Me.optForce.Name = "optForce"
        Me.optForce.Size = New System.Drawing.Size(104, 24)
        Me.optForce.TabIndex = 21
        Me.optForce.Tag = "0"
        Me.optForce.Text = "force"
        '
        'txtValue
        '
        Me.txtValue.BackColor = System.Drawing.Color.White
        Me.txtValue.Location = New System.Drawing.Point(106, 47)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.ReadOnly = True
        Me.txtValue.Size = New System.Drawing.Size(100, 20)
        Me.txtValue.TabIndex = 20
        Me.txtValue.TabStop = False
        Me.txtValue.Text = "0"
        '
        'txtXCoordinate
        '
        Me.txtXCoordinate.BackColor = System.Drawing.Color.White
        Me.txtXCoordinate.Location = New System.Drawing.Point(106, 21)
        Me.txtXCoordinate.Name = "txtXCoordinate"
        Me.txtXCoordinate.ReadOnly = True
        Me.txtXCoordinate.Size = New System.Drawing.Size(100, 20)
        Me.txtXCoordinate.TabIndex = 19
        Me.txtXCoordinate.TabStop = False
        Me.txtXCoordinate.Text = "0"
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(16, 48)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(44, 13)
        Me.lblValue.TabIndex = 1
        Me.lblValue.Text = "lblValue"
        '
        'lblXCoordinate
        '
        Me.lblXCoordinate.AutoSize = True
        Me.lblXCoordinate.Location = New System.Drawing.Point(12, 24)
        Me.lblXCoordinate.Name = "lblXCoordinate"
        Me.lblXCoordinate.Size = New System.Drawing.Size(75, 13)
        Me.lblXCoordinate.TabIndex = 0
        Me.lblXCoordinate.Text = "lblXCoordinate"
        '
        'pictCalRes
        '
        Me.pictCalRes.BackColor = System.Drawing.Color.White
        Me.pictCalRes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictCalRes.Location = New System.Drawing.Point(10, 5)
        Me.pictCalRes.Name = "pictCalRes"
        Me.pictCalRes.Size = New System.Drawing.Size(718, 150)
        Me.pictCalRes.TabIndex = 1
        Me.pictCalRes.TabStop = False
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(335, 502)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(420, 502)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(505, 502)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(675, 502)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.Enabled = False
        Me.lbl.Location = New System.Drawing.Point(-10000, 504)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(17, 13)
        Me.lbl.TabIndex = 5
        Me.lbl.Text = "lbl"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(590, 502)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmShaft
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 538)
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
        Me.Name = "frmShaft"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmShaft"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.groupLoadParameters.ResumeLayout(False)
        CType(Me.SELLoads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupSupportParameters.ResumeLayout(False)
        CType(Me.SELSupports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupShaftParameters.ResumeLayout(False)
        Me.groupShaftParameters.PerformLayout()
        CType(Me.SELShaftParameters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picShaft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imageSectionType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.groupXZPlane.ResumeLayout(False)
        CType(Me.SELResultsXZPlane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupXYPlane.ResumeLayout(False)
        CType(Me.SELResultsXYPlane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupGraphOptions.ResumeLayout(False)
        Me.groupGraphOptions.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.pictCalRes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
