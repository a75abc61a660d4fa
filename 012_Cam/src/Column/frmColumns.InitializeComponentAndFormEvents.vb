Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports PriteRa
Imports SEERCommon
Imports PriteRa.SEERConstants
Imports PriteRa.SEEREnumerations

Namespace Column
Partial Friend Class frmColumns
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColumns))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnOptions = New System.Windows.Forms.Button
        Me.btnMaterial = New System.Windows.Forms.Button
        Me.groupLoads = New System.Windows.Forms.GroupBox
        Me.SELLoads = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.groupColumnParameters = New System.Windows.Forms.GroupBox
        Me.SELColumnParameters = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.groupStrengthValidation = New System.Windows.Forms.GroupBox
        Me.SELStrengthValidation = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnDisplayFailureReasons = New System.Windows.Forms.Button
        Me.txtStrengthValidation = New System.Windows.Forms.TextBox
        Me.lblStrengthValidation = New System.Windows.Forms.Label
        Me.groupSectionalProperties = New System.Windows.Forms.GroupBox
        Me.SELSectionalProperties = New AxSELISTCTRLXLib.AxSEListCtrlX
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button
        Me.btnCalculate = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnSaveAs = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.groupLoads.SuspendLayout()
        CType(Me.SELLoads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupColumnParameters.SuspendLayout()
        CType(Me.SELColumnParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.groupStrengthValidation.SuspendLayout()
        CType(Me.SELStrengthValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupSectionalProperties.SuspendLayout()
        CType(Me.SELSectionalProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(676, 472)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnOptions)
        Me.TabPage1.Controls.Add(Me.btnMaterial)
        Me.TabPage1.Controls.Add(Me.groupLoads)
        Me.TabPage1.Controls.Add(Me.groupColumnParameters)
        Me.TabPage1.Controls.Add(Me.PictureBox2)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(668, 446)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Design Parameters"
        '
        'btnOptions
        '
        Me.btnOptions.Location = New System.Drawing.Point(446, 416)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(103, 25)
        Me.btnOptions.TabIndex = 8
        Me.btnOptions.Text = "btnOptions"
        '
        'btnMaterial
        '
        Me.btnMaterial.Location = New System.Drawing.Point(555, 416)
        Me.btnMaterial.Name = "btnMaterial"
        Me.btnMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnMaterial.TabIndex = 9
        Me.btnMaterial.Text = "btnMaterial"
        '
        'groupLoads
        '
        Me.groupLoads.Controls.Add(Me.SELLoads)
        Me.groupLoads.Location = New System.Drawing.Point(424, 164)
        Me.groupLoads.Name = "groupLoads"
        Me.groupLoads.Size = New System.Drawing.Size(234, 244)
        Me.groupLoads.TabIndex = 7
        Me.groupLoads.TabStop = False
        Me.groupLoads.Text = "groupLoads"
        Me.groupLoads.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELLoads
        '
        Me.SELLoads.Enabled = True
        Me.SELLoads.Location = New System.Drawing.Point(8, 24)
        Me.SELLoads.Name = "SELLoads"
        Me.SELLoads.OcxState = CType(resources.GetObject("SELLoads.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELLoads.Size = New System.Drawing.Size(214, 208)
        Me.SELLoads.TabIndex = 7
        '
        'groupColumnParameters
        '
        Me.groupColumnParameters.Controls.Add(Me.SELColumnParameters)
        Me.groupColumnParameters.Location = New System.Drawing.Point(7, 164)
        Me.groupColumnParameters.Name = "groupColumnParameters"
        Me.groupColumnParameters.Size = New System.Drawing.Size(411, 244)
        Me.groupColumnParameters.TabIndex = 6
        Me.groupColumnParameters.TabStop = False
        Me.groupColumnParameters.Text = "groupColumnParameters"
        Me.groupColumnParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELColumnParameters
        '
        Me.SELColumnParameters.Enabled = True
        Me.SELColumnParameters.Location = New System.Drawing.Point(6, 19)
        Me.SELColumnParameters.Name = "SELColumnParameters"
        Me.SELColumnParameters.OcxState = CType(resources.GetObject("SELColumnParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELColumnParameters.Size = New System.Drawing.Size(399, 219)
        Me.SELColumnParameters.TabIndex = 0
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Location = New System.Drawing.Point(450, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(208, 144)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(436, 144)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.groupStrengthValidation)
        Me.TabPage2.Controls.Add(Me.groupSectionalProperties)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(668, 446)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Calculated Results"
        '
        'groupStrengthValidation
        '
        Me.groupStrengthValidation.Controls.Add(Me.SELStrengthValidation)
        Me.groupStrengthValidation.Controls.Add(Me.btnDisplayFailureReasons)
        Me.groupStrengthValidation.Controls.Add(Me.txtStrengthValidation)
        Me.groupStrengthValidation.Controls.Add(Me.lblStrengthValidation)
        Me.groupStrengthValidation.Location = New System.Drawing.Point(8, 11)
        Me.groupStrengthValidation.Name = "groupStrengthValidation"
        Me.groupStrengthValidation.Size = New System.Drawing.Size(645, 223)
        Me.groupStrengthValidation.TabIndex = 12
        Me.groupStrengthValidation.TabStop = False
        Me.groupStrengthValidation.Text = "groupStrengthValidation"
        Me.groupStrengthValidation.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELStrengthValidation
        '
        Me.SELStrengthValidation.Enabled = True
        Me.SELStrengthValidation.Location = New System.Drawing.Point(8, 56)
        Me.SELStrengthValidation.Name = "SELStrengthValidation"
        Me.SELStrengthValidation.OcxState = CType(resources.GetObject("SELStrengthValidation.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELStrengthValidation.Size = New System.Drawing.Size(625, 149)
        Me.SELStrengthValidation.TabIndex = 5
        '
        'btnDisplayFailureReasons
        '
        Me.btnDisplayFailureReasons.Location = New System.Drawing.Point(593, 18)
        Me.btnDisplayFailureReasons.Name = "btnDisplayFailureReasons"
        Me.btnDisplayFailureReasons.Size = New System.Drawing.Size(40, 24)
        Me.btnDisplayFailureReasons.TabIndex = 7
        Me.btnDisplayFailureReasons.Text = "?"
        '
        'txtStrengthValidation
        '
        Me.txtStrengthValidation.BackColor = System.Drawing.Color.White
        Me.txtStrengthValidation.ForeColor = System.Drawing.Color.White
        Me.txtStrengthValidation.Location = New System.Drawing.Point(478, 19)
        Me.txtStrengthValidation.Name = "txtStrengthValidation"
        Me.txtStrengthValidation.ReadOnly = True
        Me.txtStrengthValidation.Size = New System.Drawing.Size(100, 20)
        Me.txtStrengthValidation.TabIndex = 10
        Me.txtStrengthValidation.TabStop = False
        Me.txtStrengthValidation.Text = "txtStrengthValidation"
        Me.txtStrengthValidation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStrengthValidation
        '
        Me.lblStrengthValidation.AutoSize = True
        Me.lblStrengthValidation.Location = New System.Drawing.Point(328, 23)
        Me.lblStrengthValidation.Name = "lblStrengthValidation"
        Me.lblStrengthValidation.Size = New System.Drawing.Size(103, 13)
        Me.lblStrengthValidation.TabIndex = 11
        Me.lblStrengthValidation.Text = "lblStrengthValidation"
        '
        'groupSectionalProperties
        '
        Me.groupSectionalProperties.Controls.Add(Me.SELSectionalProperties)
        Me.groupSectionalProperties.Location = New System.Drawing.Point(8, 250)
        Me.groupSectionalProperties.Name = "groupSectionalProperties"
        Me.groupSectionalProperties.Size = New System.Drawing.Size(645, 182)
        Me.groupSectionalProperties.TabIndex = 13
        Me.groupSectionalProperties.TabStop = False
        Me.groupSectionalProperties.Text = "groupSectionalProperties"
        Me.groupSectionalProperties.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELSectionalProperties
        '
        Me.SELSectionalProperties.Enabled = True
        Me.SELSectionalProperties.Location = New System.Drawing.Point(8, 24)
        Me.SELSectionalProperties.Name = "SELSectionalProperties"
        Me.SELSectionalProperties.OcxState = CType(resources.GetObject("SELSectionalProperties.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELSectionalProperties.Size = New System.Drawing.Size(625, 149)
        Me.SELSectionalProperties.TabIndex = 6
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(603, 488)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(433, 488)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(348, 488)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(263, 488)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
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
        Me.ImageList1.Images.SetKeyName(5, "RectagularWithHole.bmp")
        Me.ImageList1.Images.SetKeyName(6, "RectagularWithoutHole.bmp")
        Me.ImageList1.Images.SetKeyName(7, "Triagular.bmp")
        Me.ImageList1.Images.SetKeyName(8, "Trapezoidal.bmp")
        Me.ImageList1.Images.SetKeyName(9, "I_Beam.bmp")
        Me.ImageList1.Images.SetKeyName(10, "Angle.bmp")
        Me.ImageList1.Images.SetKeyName(11, "Channel.bmp")
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(518, 488)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Tag = "3"
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmColumns
        '
        Me.AcceptButton = Me.btnCalculate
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
        Me.Name = "frmColumns"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmColumns"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.groupLoads.ResumeLayout(False)
        CType(Me.SELLoads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupColumnParameters.ResumeLayout(False)
        CType(Me.SELColumnParameters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.groupStrengthValidation.ResumeLayout(False)
        Me.groupStrengthValidation.PerformLayout()
        CType(Me.SELStrengthValidation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupSectionalProperties.ResumeLayout(False)
        CType(Me.SELSectionalProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
    ''' <summary>
    ''' Runs the column design dialog. The designer code lays out a Design Parameters tab, with two
    ''' lists, two pictures and material and options buttons, and a Calculated Results tab with
    ''' strength-validation and sectional-property lists. On load the form resets the shared column
    ''' object to default material values and sets the control captions. It then reads the edited
    ''' part's properties or restores this command's last inputs, opens the database, builds the
    ''' lists and runs a first calculation. loadStatus passes progress between these steps: 2 stops
    ''' loading and 1 marks success. Closing releases the connection and clears the column object,
    ''' and Calculate reruns the calculation.
    ''' </summary>
    Friend Property Columns() As SEERColumns
        Get
            Return mColumns
        End Get
        Set(ByVal Value As SEERColumns)
            mColumns = Value
        End Set
    End Property
    'Document Type
    'Document Count
    'Temp Data
    Private Sub frmColumns_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Checks whether the add-in is loaded succesfully or not
        'If not display a MsgBox and closes the add-in
        Dim swApp As SolidEdge.Framework.Interop.Application
        ' Both COM references are declared outside the Try so that the Finally block can clear
        ' them.
        Dim swAssemDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            'Sets the status of the Add-in as in progress
            loadStatus = 0
            ' A fresh object on each load, so no values survive from a previous dialog.
            mColumns = New SEERColumns()
            ' Both helper objects are built with the same key string and are released in
            ' frmColumns_FormClosed.
            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")

            ' MaterialIndex goes back to 0 on each load, together with the default material values
            ' below.
            MaterialIndex = 0

            'Sets the property YieldStrength and ModulesOfElasticity
            'Before materials are selected from the material dialog
            mColumns.MaterialSelected = "0"
            mColumns.YieldStrength = 222.0
            mColumns.ModulusOfElasticity = 206000.0
            mColumns.PoissonRatio = 0.3
            mColumns.SpecificMass = 7850.0
            ' The two elasticity properties start with the same default value.
            mColumns.MaterialModulusOfElasticity = 206000.0

            MapStrings()
            ' MapStrings signals failure by setting loadStatus to 2. The form is then disposed
            ' before any control text is set.
            If loadStatus = 2 Then Me.Dispose(True) : Exit Sub
            SetControlStrings()

            If EditFlag Then
                'Gets the Strings from Part Properties and assigns to the win form controls
                Get_SEProperties()

                ' In edit mode the Create button is relabelled with CaptionUpdate.
                btnCreate.Text = CaptionUpdate
                ' Get_SEProperties can also set loadStatus to 2, so the check repeats after
                ' reading the part's properties.
                If loadStatus = 2 Then Me.Dispose(True) : Exit Sub
            Else
                ' When not editing a part, restores the inputs last used with this command.
                ' Separate_Data runs only if reading them succeeded.
                Dim propObj As New SEERCommon.SEERIOProperties()
                Dim retVal As Boolean = True
                ' This command id selects which command's stored inputs are read back.
                Dim swTypeCommand As Integer = enumCommands.SEERFiveBarLink_Columns
                ' retVal starts as True and is tested after the call. tempData is what
                ' Separate_Data then receives.
                propObj.Get_LastCommand(tempData, swTypeCommand, retVal)
                If retVal = True Then
                    Separate_Data(tempData)
                End If
            End If

            ' Opens the connection for the standard held in StdChoosen, after the inputs have been
            ' set up.
            Dbconnection = dbObj.OpenConnection(StdChoosen)

            ' Without a database connection the dialog closes before any list is built or
            ' calculated.
            If IsNothing(Dbconnection) Then
                MsgBox(strErrorDatabase, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
                Me.Dispose(True)
                Exit Sub
            End If

            ' These steps run only after the connection check has passed, so Dbconnection is
            ' always set while they run.
            InitilialiseArrays()
            buildSELColumnParameters()
            buildSELLoads()
            ColumnsCalculation()

            ' In design-strength mode the material cannot be changed.
            If Columns.DesignCriteria = enumDesignCriteria.DesignStrength Then
                btnMaterial.Enabled = False
            End If

            ' The running-application check is skipped once any earlier step has moved loadStatus
            ' away from 0.
            If loadStatus = 0 Then
                ' GetObject with no path attaches to an already running instance. It raises an
                ' error when none is running, which the Catch below reports.
                swApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
                ' The active document is used only for its Path in the unsaved-assembly check
                ' below.
                swAssemDoc = CType(swApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
                'Gets the Active Document Type and the Number of available Document
                MyStartDocType = swApp.ActiveDocumentType
                ' The starting document type and count are stored in fields so that other code can
                ' use them later.
                MyStartDocCount = swApp.Documents.Count
                'If the Document Type is an assembly document and has not been
                'saved display a error message and quit. 
                If (swApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument _
            Or swApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) AndAlso swAssemDoc.Path = "" Then
                    MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
                    ' This early exit releases the connection itself before it disposes the form.
                    Dbconnection.Close()
                    Dbconnection.Dispose()
                    Dbconnection = Nothing
                    Me.Dispose(True)
                    swAssemDoc = Nothing
                    swApp = Nothing
                    Exit Sub
                End If
            End If

            ' Reassigns the buttons the designer already set. Enter runs Calculate, and Esc
            ' triggers Cancel, whose DialogResult of Cancel closes a modal dialog.
            Me.AcceptButton = btnCalculate
            Me.CancelButton = btnCancel

            ' The dialog always opens on the first tab with the focus on Calculate.
            TabControl1.SelectTab(0)
            btnCalculate.Select()
            ' loadStatus 1 marks that loading completed. It is set before the lists are resized.
            loadStatus = 1
            ' The designer positions are replaced by values scaled for the display DPI.
            SELColumnParameters.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            ' Leaves a margin equal to the list's Left offset on both sides of the group.
            SELColumnParameters.Width = (groupColumnParameters.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELColumnParameters.Left)
            ' Keeps the designer's list-to-group height ratio of 208:244. If the scaling helper
            ' returns its argument, a 244 high group gives 244 * (20800 / 244) / 100 = 208. The
            ' "/" here is floating division, and the result is rounded when stored in Height.
            SELColumnParameters.Height = (groupColumnParameters.Height * ((FileUtils.SEDPIHelperScalePixelsX(208) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(244))) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELLoads.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            ' If the helper returns its argument, a 234 wide group with the list at Left 8 gives
            ' 234 - 2 * 8 = 218.
            SELLoads.Width = (groupLoads.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELLoads.Left)
            ' Uses the same 208:244 height ratio as the parameter list.
            SELLoads.Height = (groupLoads.Height * ((FileUtils.SEDPIHelperScalePixelsX(208) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(244))) / FileUtils.SEDPIHelperScalePixelsX(100)

            ' Places the list below the result text box with a gap of 7 + 5 scaled pixels.
            SELStrengthValidation.Top = (FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthValidation.Top + txtStrengthValidation.Height + FileUtils.SEDPIHelperScalePixelsX(5))
            ' For example, 645 - 2 * 8 = 629 when the helper returns its argument.
            SELStrengthValidation.Width = (groupStrengthValidation.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELStrengthValidation.Left)
            ' Keeps the designer's ratio of 149:223, so a 223 high group gives a 149 high list.
            SELStrengthValidation.Height = (groupStrengthValidation.Height * ((FileUtils.SEDPIHelperScalePixelsX(149) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(223))) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELSectionalProperties.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELSectionalProperties.Width = (groupSectionalProperties.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELSectionalProperties.Left)
            ' Uses a ratio of 149:182, so a 182 high group gives a 149 high list.
            SELSectionalProperties.Height = (groupSectionalProperties.Height * ((FileUtils.SEDPIHelperScalePixelsX(149) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(182))) / FileUtils.SEDPIHelperScalePixelsX(100)
            ' Styling is applied last, once every control exists and has been resized.
            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)
        Catch ex As System.Exception
            ' An exception only shows a message. The form is not disposed here, and loadStatus
            ' keeps whatever value it had reached.
            MsgBox(strErrorGeneral, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, ComponentTitle)
        Finally
            ' Finally also runs on every Exit Sub inside the Try, so the COM references are always
            ' dropped and the cursor restored.
            swAssemDoc = Nothing
            swApp = Nothing
            Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

	''' <summary>
	''' Releases the database objects and the shared column object when the dialog closes.
	''' </summary>
	Private Sub frmColumns_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Try
			' The connection may be Nothing if the load ended before the connection was opened.
			If Not IsNothing(Dbconnection) Then
                ' Close and Dispose run only on an open connection. CloseConnection1 below runs in
                ' every case, and its errors are ignored.
                If Dbconnection.State = ConnectionState.Open Then
                    Dbconnection.Close()
                    Dbconnection.Dispose()
                End If
            End If
			Try
                ' Runs inside its own Try so that a failure here does not stop the references
                ' below from being cleared.
                dbObj.CloseConnection1()
                Dbconnection = Nothing
            Catch ex As Exception
			End Try
            dbObj = Nothing
            regObj = Nothing
            regionalObj = Nothing

            ' Clears the shared object so the next dialog starts from the defaults again.
            mColumns = Nothing
            ' Disposes the form once it has closed, so each use of the dialog starts from a new
            ' load.
            Me.Dispose(True)
		Catch ex As System.Exception
			MsgBox(strErrorGeneral, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
		End Try
    End Sub
	''' <summary>
	''' F1 help opens a topic chosen by the name of the selected tab. If neither tab name matches,
	''' nothing is shown.
	''' </summary>
	Private Sub frmColumns_HelpRequested(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		Dim strCurTabName As String
		Try
			'Get Current Selected Tab
			strCurTabName = TabControl1.SelectedTab.Name
			'Check For Current Tab
			Select Case strCurTabName
				Case TabPage1.Name
					ShowHtmlHelp("SEER_Help.chm", "Columns_DesignTab.htm")
				Case TabPage2.Name
					ShowHtmlHelp("SEER_Help.chm", "Columns_CalcResults.htm")
			End Select
		Catch ex As Exception
			MsgBox(strErrorGeneral, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, ComponentTitle)
		End Try
    End Sub
	''' <summary>
	''' Because btnCalculate is also the AcceptButton, pressing Enter runs this handler as well.
	''' </summary>
	Private Sub btnCalculate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCalculate.Click
        Try

			' The wait cursor lasts for the calculation, and the Finally block restores it even if
			' the calculation fails.
			Cursor = System.Windows.Forms.Cursors.WaitCursor

			'Calls the ColumnsCalculation Sub to perform calculations.
			ColumnsCalculation()

		Catch ex As System.Exception
			MsgBox(strErrorGeneral, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
		Finally
			Cursor = System.Windows.Forms.Cursors.Default
		End Try
	End Sub
End Class
End Namespace
