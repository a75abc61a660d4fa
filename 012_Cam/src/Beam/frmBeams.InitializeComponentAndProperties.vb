Option Explicit On
Option Strict On

Imports SEERModel
Imports SEERCommon
Imports Bitmaps

Namespace Beam
Partial Friend Class frmBeams
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBeams))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblZ = New System.Windows.Forms.Label()
        Me.lblY = New System.Windows.Forms.Label()
        Me.lblX = New System.Windows.Forms.Label()
        Me.groupLoads = New System.Windows.Forms.GroupBox()
        Me.SELLoads = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.btnRemoveLoad = New System.Windows.Forms.Button()
        Me.btnAddLoad = New System.Windows.Forms.Button()
        Me.groupSupports = New System.Windows.Forms.GroupBox()
        Me.SELSupports = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.btnRemoveSupport = New System.Windows.Forms.Button()
        Me.btnAddSupport = New System.Windows.Forms.Button()
        Me.btnMaterial = New System.Windows.Forms.Button()
        Me.groupSections = New System.Windows.Forms.GroupBox()
        Me.SELBeamParameters = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.picSectionType = New System.Windows.Forms.PictureBox()
        Me.pictureBeam = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblZZ = New System.Windows.Forms.Label()
        Me.lblYY = New System.Windows.Forms.Label()
        Me.lblXX = New System.Windows.Forms.Label()
        Me.groupXZPlaneResults = New System.Windows.Forms.GroupBox()
        Me.SELResultXZPlane = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupXYPlaneResults = New System.Windows.Forms.GroupBox()
        Me.SELResultXYPlane = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.groupGraphOptions = New System.Windows.Forms.GroupBox()
        Me.lblXC = New System.Windows.Forms.Label()
        Me.panelPlanes = New System.Windows.Forms.Panel()
        Me.optSum = New System.Windows.Forms.RadioButton()
        Me.optXZPlane = New System.Windows.Forms.RadioButton()
        Me.optXYPlane = New System.Windows.Forms.RadioButton()
        Me.panelGraphOptions = New System.Windows.Forms.Panel()
        Me.optTension = New System.Windows.Forms.RadioButton()
        Me.optTorsion = New System.Windows.Forms.RadioButton()
        Me.optShear = New System.Windows.Forms.RadioButton()
        Me.optBend = New System.Windows.Forms.RadioButton()
        Me.optDeflection = New System.Windows.Forms.RadioButton()
        Me.optRotation = New System.Windows.Forms.RadioButton()
        Me.optMoment = New System.Windows.Forms.RadioButton()
        Me.optForce = New System.Windows.Forms.RadioButton()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.txtXCoordinate = New System.Windows.Forms.TextBox()
        Me.lblXCoordinate = New System.Windows.Forms.Label()
        Me.pictureGraph = New System.Windows.Forms.PictureBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.lbl = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.groupLoads.SuspendLayout()
        CType(Me.SELLoads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupSupports.SuspendLayout()
        CType(Me.SELSupports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupSections.SuspendLayout()
        CType(Me.SELBeamParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSectionType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureBeam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.groupXZPlaneResults.SuspendLayout()
        CType(Me.SELResultXZPlane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupXYPlaneResults.SuspendLayout()
        CType(Me.SELResultXYPlane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupGraphOptions.SuspendLayout()
        Me.panelPlanes.SuspendLayout()
        Me.panelGraphOptions.SuspendLayout()
        CType(Me.pictureGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(766, 483)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblZ)
        Me.TabPage1.Controls.Add(Me.lblY)
        Me.TabPage1.Controls.Add(Me.lblX)
        Me.TabPage1.Controls.Add(Me.groupLoads)
        Me.TabPage1.Controls.Add(Me.groupSupports)
        Me.TabPage1.Controls.Add(Me.btnMaterial)
        Me.TabPage1.Controls.Add(Me.groupSections)
        Me.TabPage1.Controls.Add(Me.picSectionType)
        Me.TabPage1.Controls.Add(Me.pictureBeam)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(758, 457)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Design Parameters"
        '
        'lblZ
        '
        Me.lblZ.AutoSize = True
        Me.lblZ.BackColor = System.Drawing.Color.White
        Me.lblZ.Location = New System.Drawing.Point(101, 124)
        Me.lblZ.Name = "lblZ"
        Me.lblZ.Size = New System.Drawing.Size(14, 13)
        Me.lblZ.TabIndex = 11
        Me.lblZ.Text = "Z"
        '
        'lblY
        '
        Me.lblY.AutoSize = True
        Me.lblY.BackColor = System.Drawing.Color.White
        Me.lblY.Location = New System.Drawing.Point(71, 124)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(14, 13)
        Me.lblY.TabIndex = 10
        Me.lblY.Text = "Y"
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.BackColor = System.Drawing.Color.White
        Me.lblX.Location = New System.Drawing.Point(40, 124)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(14, 13)
        Me.lblX.TabIndex = 9
        Me.lblX.Text = "X"
        '
        'groupLoads
        '
        Me.groupLoads.Controls.Add(Me.SELLoads)
        Me.groupLoads.Controls.Add(Me.btnRemoveLoad)
        Me.groupLoads.Controls.Add(Me.btnAddLoad)
        Me.groupLoads.Location = New System.Drawing.Point(521, 168)
        Me.groupLoads.Name = "groupLoads"
        Me.groupLoads.Size = New System.Drawing.Size(229, 244)
        Me.groupLoads.TabIndex = 8
        Me.groupLoads.TabStop = False
        Me.groupLoads.Text = "groupLoads"
        Me.groupLoads.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELLoads
        '
        Me.SELLoads.Enabled = True
        Me.SELLoads.Location = New System.Drawing.Point(8, 63)
        Me.SELLoads.Name = "SELLoads"
        Me.SELLoads.OcxState = CType(resources.GetObject("SELLoads.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELLoads.Size = New System.Drawing.Size(208, 169)
        Me.SELLoads.TabIndex = 10
        '
        'btnRemoveLoad
        '
        Me.btnRemoveLoad.Location = New System.Drawing.Point(96, 24)
        Me.btnRemoveLoad.Name = "btnRemoveLoad"
        Me.btnRemoveLoad.Size = New System.Drawing.Size(79, 25)
        Me.btnRemoveLoad.TabIndex = 9
        Me.btnRemoveLoad.Text = "btnRemoveLoad"
        '
        'btnAddLoad
        '
        Me.btnAddLoad.Location = New System.Drawing.Point(8, 24)
        Me.btnAddLoad.Name = "btnAddLoad"
        Me.btnAddLoad.Size = New System.Drawing.Size(79, 25)
        Me.btnAddLoad.TabIndex = 8
        Me.btnAddLoad.Text = "btnAddLoad"
        '
        'groupSupports
        '
        Me.groupSupports.Controls.Add(Me.SELSupports)
        Me.groupSupports.Controls.Add(Me.btnRemoveSupport)
        Me.groupSupports.Controls.Add(Me.btnAddSupport)
        Me.groupSupports.Location = New System.Drawing.Point(311, 168)
        Me.groupSupports.Name = "groupSupports"
        Me.groupSupports.Size = New System.Drawing.Size(203, 244)
        Me.groupSupports.TabIndex = 7
        Me.groupSupports.TabStop = False
        Me.groupSupports.Text = "groupSupports"
        Me.groupSupports.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELSupports
        '
        Me.SELSupports.Enabled = True
        Me.SELSupports.Location = New System.Drawing.Point(8, 63)
        Me.SELSupports.Name = "SELSupports"
        Me.SELSupports.OcxState = CType(resources.GetObject("SELSupports.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELSupports.Size = New System.Drawing.Size(184, 169)
        Me.SELSupports.TabIndex = 7
        '
        'btnRemoveSupport
        '
        Me.btnRemoveSupport.Location = New System.Drawing.Point(96, 24)
        Me.btnRemoveSupport.Name = "btnRemoveSupport"
        Me.btnRemoveSupport.Size = New System.Drawing.Size(79, 25)
        Me.btnRemoveSupport.TabIndex = 7
        Me.btnRemoveSupport.Text = "btnRemoveSupport"
        '
        'btnAddSupport
        '
        Me.btnAddSupport.Location = New System.Drawing.Point(8, 24)
        Me.btnAddSupport.Name = "btnAddSupport"
        Me.btnAddSupport.Size = New System.Drawing.Size(79, 25)
        Me.btnAddSupport.TabIndex = 6
        Me.btnAddSupport.Text = "btnAddSupport"
        '
        'btnMaterial
        '
        Me.btnMaterial.Location = New System.Drawing.Point(647, 418)
        Me.btnMaterial.Name = "btnMaterial"
        Me.btnMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnMaterial.TabIndex = 12
        Me.btnMaterial.Text = "btnMaterial"
        '
        'groupSections
        '
        Me.groupSections.Controls.Add(Me.SELBeamParameters)
        Me.groupSections.Location = New System.Drawing.Point(8, 168)
        Me.groupSections.Name = "groupSections"
        Me.groupSections.Size = New System.Drawing.Size(296, 244)
        Me.groupSections.TabIndex = 6
        Me.groupSections.TabStop = False
        Me.groupSections.Text = "groupSections"
        Me.groupSections.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELBeamParameters
        '
        Me.SELBeamParameters.Enabled = True
        Me.SELBeamParameters.Location = New System.Drawing.Point(8, 24)
        Me.SELBeamParameters.Name = "SELBeamParameters"
        Me.SELBeamParameters.OcxState = CType(resources.GetObject("SELBeamParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELBeamParameters.Size = New System.Drawing.Size(280, 208)
        Me.SELBeamParameters.TabIndex = 4
        '
        'picSectionType
        '
        Me.picSectionType.BackColor = System.Drawing.Color.White
        Me.picSectionType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picSectionType.Location = New System.Drawing.Point(568, 8)
        Me.picSectionType.Name = "picSectionType"
        Me.picSectionType.Size = New System.Drawing.Size(182, 152)
        Me.picSectionType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSectionType.TabIndex = 1
        Me.picSectionType.TabStop = False
        '
        'pictureBeam
        '
        Me.pictureBeam.BackColor = System.Drawing.Color.White
        Me.pictureBeam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictureBeam.Location = New System.Drawing.Point(8, 8)
        Me.pictureBeam.Name = "pictureBeam"
        Me.pictureBeam.Size = New System.Drawing.Size(552, 152)
        Me.pictureBeam.TabIndex = 0
        Me.pictureBeam.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblZZ)
        Me.TabPage2.Controls.Add(Me.lblYY)
        Me.TabPage2.Controls.Add(Me.lblXX)
        Me.TabPage2.Controls.Add(Me.groupXZPlaneResults)
        Me.TabPage2.Controls.Add(Me.groupXYPlaneResults)
        Me.TabPage2.Controls.Add(Me.groupGraphOptions)
        Me.TabPage2.Controls.Add(Me.pictureGraph)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(758, 457)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Calculated Results"
        '
        'lblZZ
        '
        Me.lblZZ.AutoSize = True
        Me.lblZZ.BackColor = System.Drawing.Color.White
        Me.lblZZ.Location = New System.Drawing.Point(145, 126)
        Me.lblZZ.Name = "lblZZ"
        Me.lblZZ.Size = New System.Drawing.Size(14, 13)
        Me.lblZZ.TabIndex = 8
        Me.lblZZ.Text = "Z"
        '
        'lblYY
        '
        Me.lblYY.AutoSize = True
        Me.lblYY.BackColor = System.Drawing.Color.White
        Me.lblYY.Location = New System.Drawing.Point(88, 126)
        Me.lblYY.Name = "lblYY"
        Me.lblYY.Size = New System.Drawing.Size(14, 13)
        Me.lblYY.TabIndex = 7
        Me.lblYY.Text = "Y"
        '
        'lblXX
        '
        Me.lblXX.AutoSize = True
        Me.lblXX.BackColor = System.Drawing.Color.White
        Me.lblXX.Location = New System.Drawing.Point(31, 126)
        Me.lblXX.Name = "lblXX"
        Me.lblXX.Size = New System.Drawing.Size(14, 13)
        Me.lblXX.TabIndex = 6
        Me.lblXX.Text = "X"
        '
        'groupXZPlaneResults
        '
        Me.groupXZPlaneResults.Controls.Add(Me.SELResultXZPlane)
        Me.groupXZPlaneResults.Location = New System.Drawing.Point(528, 160)
        Me.groupXZPlaneResults.Name = "groupXZPlaneResults"
        Me.groupXZPlaneResults.Size = New System.Drawing.Size(224, 294)
        Me.groupXZPlaneResults.TabIndex = 5
        Me.groupXZPlaneResults.TabStop = False
        Me.groupXZPlaneResults.Text = "groupXZPlaneResults"
        Me.groupXZPlaneResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELResultXZPlane
        '
        Me.SELResultXZPlane.Enabled = True
        Me.SELResultXZPlane.Location = New System.Drawing.Point(8, 24)
        Me.SELResultXZPlane.Name = "SELResultXZPlane"
        Me.SELResultXZPlane.OcxState = CType(resources.GetObject("SELResultXZPlane.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELResultXZPlane.Size = New System.Drawing.Size(208, 256)
        Me.SELResultXZPlane.TabIndex = 23
        '
        'groupXYPlaneResults
        '
        Me.groupXYPlaneResults.Controls.Add(Me.SELResultXYPlane)
        Me.groupXYPlaneResults.Location = New System.Drawing.Point(296, 160)
        Me.groupXYPlaneResults.Name = "groupXYPlaneResults"
        Me.groupXYPlaneResults.Size = New System.Drawing.Size(224, 292)
        Me.groupXYPlaneResults.TabIndex = 4
        Me.groupXYPlaneResults.TabStop = False
        Me.groupXYPlaneResults.Text = "groupXYPlaneResults"
        Me.groupXYPlaneResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELResultXYPlane
        '
        Me.SELResultXYPlane.Enabled = True
        Me.SELResultXYPlane.Location = New System.Drawing.Point(8, 24)
        Me.SELResultXYPlane.Name = "SELResultXYPlane"
        Me.SELResultXYPlane.OcxState = CType(resources.GetObject("SELResultXYPlane.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELResultXYPlane.Size = New System.Drawing.Size(208, 256)
        Me.SELResultXYPlane.TabIndex = 22
        '
        'groupGraphOptions
        '
        Me.groupGraphOptions.Controls.Add(Me.lblXC)
        Me.groupGraphOptions.Controls.Add(Me.panelPlanes)
        Me.groupGraphOptions.Controls.Add(Me.panelGraphOptions)
        Me.groupGraphOptions.Controls.Add(Me.txtValue)
        Me.groupGraphOptions.Controls.Add(Me.lblValue)
        Me.groupGraphOptions.Controls.Add(Me.txtXCoordinate)
        Me.groupGraphOptions.Controls.Add(Me.lblXCoordinate)
        Me.groupGraphOptions.Location = New System.Drawing.Point(8, 160)
        Me.groupGraphOptions.Name = "groupGraphOptions"
        Me.groupGraphOptions.Size = New System.Drawing.Size(280, 292)
        Me.groupGraphOptions.TabIndex = 2
        Me.groupGraphOptions.TabStop = False
        Me.groupGraphOptions.Text = "groupGraphOptions"
        Me.groupGraphOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'lblXC
        '
        Me.lblXC.AutoSize = True
        Me.lblXC.Location = New System.Drawing.Point(116, 23)
        Me.lblXC.Name = "lblXC"
        Me.lblXC.Size = New System.Drawing.Size(18, 13)
        Me.lblXC.TabIndex = 8
        Me.lblXC.Text = "x :"
        '
        'panelPlanes
        '
        Me.panelPlanes.Controls.Add(Me.optSum)
        Me.panelPlanes.Controls.Add(Me.optXZPlane)
        Me.panelPlanes.Controls.Add(Me.optXYPlane)
        Me.panelPlanes.Location = New System.Drawing.Point(140, 74)
        Me.panelPlanes.Name = "panelPlanes"
        Me.panelPlanes.Size = New System.Drawing.Size(132, 93)
        Me.panelPlanes.TabIndex = 7
        '
        'optSum
        '
        Me.optSum.Location = New System.Drawing.Point(11, 60)
        Me.optSum.Name = "optSum"
        Me.optSum.Size = New System.Drawing.Size(109, 24)
        Me.optSum.TabIndex = 21
        Me.optSum.Tag = "3"
        Me.optSum.Text = "RadioButton11"
        '
        'optXZPlane
        '
        Me.optXZPlane.Location = New System.Drawing.Point(11, 35)
        Me.optXZPlane.Name = "optXZPlane"
        Me.optXZPlane.Size = New System.Drawing.Size(109, 24)
        Me.optXZPlane.TabIndex = 20
        Me.optXZPlane.Tag = "2"
        Me.optXZPlane.Text = "RadioButton10"
        '
        'optXYPlane
        '
        Me.optXYPlane.Location = New System.Drawing.Point(11, 9)
        Me.optXYPlane.Name = "optXYPlane"
        Me.optXYPlane.Size = New System.Drawing.Size(109, 24)
        Me.optXYPlane.TabIndex = 19
        Me.optXYPlane.Tag = "1"
        Me.optXYPlane.Text = "RadioButton9"
        '
        'panelGraphOptions
        '
        Me.panelGraphOptions.Controls.Add(Me.optTension)
        Me.panelGraphOptions.Controls.Add(Me.optTorsion)
        Me.panelGraphOptions.Controls.Add(Me.optShear)
        Me.panelGraphOptions.Controls.Add(Me.optBend)
        Me.panelGraphOptions.Controls.Add(Me.optDeflection)
        Me.panelGraphOptions.Controls.Add(Me.optRotation)
        Me.panelGraphOptions.Controls.Add(Me.optMoment)
        Me.panelGraphOptions.Controls.Add(Me.optForce)
        Me.panelGraphOptions.Location = New System.Drawing.Point(7, 75)
        Me.panelGraphOptions.Name = "panelGraphOptions"
        Me.panelGraphOptions.Size = New System.Drawing.Size(115, 213)
        Me.panelGraphOptions.TabIndex = 6
        '
        'optTension
        '
        Me.optTension.Location = New System.Drawing.Point(11, 187)
        Me.optTension.Name = "optTension"
        Me.optTension.Size = New System.Drawing.Size(101, 24)
        Me.optTension.TabIndex = 18
        Me.optTension.Tag = "8"
        Me.optTension.Text = "RadioButton8"
        '
        'optTorsion
        '
        Me.optTorsion.Location = New System.Drawing.Point(11, 161)
        Me.optTorsion.Name = "optTorsion"
        Me.optTorsion.Size = New System.Drawing.Size(101, 24)
        Me.optTorsion.TabIndex = 17
        Me.optTorsion.Tag = "7"
        Me.optTorsion.Text = "RadioButton7"
        '
        'optShear
        '
        Me.optShear.Location = New System.Drawing.Point(11, 135)
        Me.optShear.Name = "optShear"
        Me.optShear.Size = New System.Drawing.Size(101, 24)
        Me.optShear.TabIndex = 16
        Me.optShear.Tag = "6"
        Me.optShear.Text = "RadioButton6"
        '
        'optBend
        '
        Me.optBend.Location = New System.Drawing.Point(11, 109)
        Me.optBend.Name = "optBend"
        Me.optBend.Size = New System.Drawing.Size(101, 24)
        Me.optBend.TabIndex = 15
        Me.optBend.Tag = "5"
        Me.optBend.Text = "RadioButton5"
        '
        'optDeflection
        '
        Me.optDeflection.Location = New System.Drawing.Point(11, 83)
        Me.optDeflection.Name = "optDeflection"
        Me.optDeflection.Size = New System.Drawing.Size(101, 24)
        Me.optDeflection.TabIndex = 14
        Me.optDeflection.Tag = "4"
        Me.optDeflection.Text = "RadioButton4"
        '
        'optRotation
        '
        Me.optRotation.Location = New System.Drawing.Point(11, 57)
        Me.optRotation.Name = "optRotation"
        Me.optRotation.Size = New System.Drawing.Size(101, 24)
        Me.optRotation.TabIndex = 13
        Me.optRotation.Tag = "3"
        Me.optRotation.Text = "RadioButton3"
        '
        'optMoment
        '
        Me.optMoment.Location = New System.Drawing.Point(11, 31)
        Me.optMoment.Name = "optMoment"
        Me.optMoment.Size = New System.Drawing.Size(101, 24)
        Me.optMoment.TabIndex = 12
        Me.optMoment.Tag = "2"
        Me.optMoment.Text = "RadioButton2"
        '
        'optForce
        '
        Me.optForce.Location = New System.Drawing.Point(11, 5)
        Me.optForce.Name = "optForce"
        Me.optForce.Size = New System.Drawing.Size(101, 24)
        Me.optForce.TabIndex = 11
        Me.optForce.Tag = "1"
        Me.optForce.Text = "RadioButton1"
        '
        'txtValue
        '
        Me.txtValue.BackColor = System.Drawing.Color.White
        Me.txtValue.Location = New System.Drawing.Point(140, 48)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.ReadOnly = True
        Me.txtValue.Size = New System.Drawing.Size(131, 20)
        Me.txtValue.TabIndex = 4
        Me.txtValue.TabStop = False
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(15, 51)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(44, 13)
        Me.lblValue.TabIndex = 3
        Me.lblValue.Text = "lblValue"
        '
        'txtXCoordinate
        '
        Me.txtXCoordinate.BackColor = System.Drawing.Color.White
        Me.txtXCoordinate.Location = New System.Drawing.Point(140, 20)
        Me.txtXCoordinate.Name = "txtXCoordinate"
        Me.txtXCoordinate.ReadOnly = True
        Me.txtXCoordinate.Size = New System.Drawing.Size(131, 20)
        Me.txtXCoordinate.TabIndex = 1
        Me.txtXCoordinate.TabStop = False
        '
        'lblXCoordinate
        '
        Me.lblXCoordinate.AutoSize = True
        Me.lblXCoordinate.Location = New System.Drawing.Point(16, 23)
        Me.lblXCoordinate.Name = "lblXCoordinate"
        Me.lblXCoordinate.Size = New System.Drawing.Size(75, 13)
        Me.lblXCoordinate.TabIndex = 0
        Me.lblXCoordinate.Text = "lblXCoordinate"
        '
        'pictureGraph
        '
        Me.pictureGraph.BackColor = System.Drawing.Color.White
        Me.pictureGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictureGraph.Location = New System.Drawing.Point(8, 8)
        Me.pictureGraph.Name = "pictureGraph"
        Me.pictureGraph.Size = New System.Drawing.Size(744, 144)
        Me.pictureGraph.TabIndex = 0
        Me.pictureGraph.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(693, 500)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(523, 500)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(438, 500)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(353, 500)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.Enabled = False
        Me.lbl.Location = New System.Drawing.Point(-10000, 512)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(17, 13)
        Me.lbl.TabIndex = 9
        Me.lbl.Text = "lbl"
        Me.lbl.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "RoundWithHole.bmp")
        Me.ImageList1.Images.SetKeyName(1, "RoundWithoutHole.bmp")
        Me.ImageList1.Images.SetKeyName(2, "Hexagonal.bmp")
        Me.ImageList1.Images.SetKeyName(3, "SquareWithHole.bmp")
        Me.ImageList1.Images.SetKeyName(4, "SquareWithoutHole.bmp")
        Me.ImageList1.Images.SetKeyName(5, "RecatgularWithHole.bmp")
        Me.ImageList1.Images.SetKeyName(6, "RecatgularWithoutHole.bmp")
        Me.ImageList1.Images.SetKeyName(7, "Triagular.bmp")
        Me.ImageList1.Images.SetKeyName(8, "Trapezoidal.bmp")
        Me.ImageList1.Images.SetKeyName(9, "I_Beam.bmp")
        Me.ImageList1.Images.SetKeyName(10, "Angle.bmp")
        Me.ImageList1.Images.SetKeyName(11, "Channel.bmp")
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(608, 500)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmBeams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 532)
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
        Me.Name = "frmBeams"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "frmBeams"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.groupLoads.ResumeLayout(False)
        CType(Me.SELLoads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupSupports.ResumeLayout(False)
        CType(Me.SELSupports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupSections.ResumeLayout(False)
        CType(Me.SELBeamParameters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSectionType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureBeam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.groupXZPlaneResults.ResumeLayout(False)
        CType(Me.SELResultXZPlane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupXYPlaneResults.ResumeLayout(False)
        CType(Me.SELResultXYPlane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupGraphOptions.ResumeLayout(False)
        Me.groupGraphOptions.PerformLayout()
        Me.panelPlanes.ResumeLayout(False)
        Me.panelGraphOptions.ResumeLayout(False)
        CType(Me.pictureGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

#Region " Public Interface "

    ''' <summary>
    ''' Exposes the beam collection through the mBeams field, which both the getter and the setter
    ''' use directly.
    ''' </summary>
    Public Property Beams() As SEERBeams
        Get
            ' Hands back whatever the setter last stored, so callers get Nothing if Nothing was
            ' assigned.
            Return mBeams
        End Get
        Set(ByVal Value As SEERBeams)
            ' Stores the given reference unchecked, so Nothing is accepted.
            mBeams = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers can read the unit of measure but never replace it.
    ''' </summary>
    Public ReadOnly Property UOM() As SEERUnitOfMeasureClass
        Get
            ' Returns the mUOM field directly, so only code inside this class can change which
            ' unit of measure is exposed.
            Return mUOM
        End Get
    End Property

#End Region
End Class
End Namespace
