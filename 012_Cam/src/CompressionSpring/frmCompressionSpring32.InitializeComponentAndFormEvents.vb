' Builds the two-tab compression spring dialog, with a design-input tab and a calculated-results
' tab, and handles its load, close, help and option-change events. Load creates the spring,
' regional and database objects. It then restores values, either from the edited document or from
' the last command, opens the database connection, fills the lists, runs a first calculation,
' checks the active Solid Edge assembly, and rescales the list controls for DPI. The shared
' loadStatus field starts at 0. A value of 2 after the restore step makes Load dispose the form
' and exit, and 1 marks a completed load. Closing the form releases the connection and the helper
' objects.
Option Strict Off
Option Explicit On

Imports SEERCommon
Imports SolidEdge.Framework.Interop
Imports System.Diagnostics

Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompressionSpring32))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnMaterial = New System.Windows.Forms.Button()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.frmGeneralParameters = New System.Windows.Forms.GroupBox()
        Me.SELGeneralParameters = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.frmDefelctionConstraints = New System.Windows.Forms.GroupBox()
        Me.optionDeflection_1 = New System.Windows.Forms.RadioButton()
        Me.optionDeflection_0 = New System.Windows.Forms.RadioButton()
        Me.frmdiameterConstraints = New System.Windows.Forms.GroupBox()
        Me.optionSpringDiameter_1 = New System.Windows.Forms.RadioButton()
        Me.optionSpringDiameter_0 = New System.Windows.Forms.RadioButton()
        Me.frmInput1 = New System.Windows.Forms.GroupBox()
        Me.SELInputs = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.ImageDesignParameters = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.frmOutput1 = New System.Windows.Forms.GroupBox()
        Me.SELStrengths = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.btnDisplayFailuerForm = New System.Windows.Forms.Button()
        Me.txtStrengthCheck = New System.Windows.Forms.TextBox()
        Me.lblStrengthCheck = New System.Windows.Forms.Label()
        Me.frameResultDimensions = New System.Windows.Forms.GroupBox()
        Me.SELResultDimensions = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.lblDimensions = New System.Windows.Forms.Label()
        Me.ImageCalculatedResult = New System.Windows.Forms.PictureBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.frmGeneralParameters.SuspendLayout()
        CType(Me.SELGeneralParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmDefelctionConstraints.SuspendLayout()
        Me.frmdiameterConstraints.SuspendLayout()
        Me.frmInput1.SuspendLayout()
        CType(Me.SELInputs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageDesignParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.frmOutput1.SuspendLayout()
        CType(Me.SELStrengths, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameResultDimensions.SuspendLayout()
        CType(Me.SELResultDimensions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCalculatedResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(9, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 471)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.btnMaterial)
        Me.TabPage1.Controls.Add(Me.btnOptions)
        Me.TabPage1.Controls.Add(Me.Frame1)
        Me.TabPage1.Controls.Add(Me.ImageDesignParameters)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(672, 445)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "DesignParameters"
        '
        'btnMaterial
        '
        Me.btnMaterial.Location = New System.Drawing.Point(561, 414)
        Me.btnMaterial.Name = "btnMaterial"
        Me.btnMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnMaterial.TabIndex = 13
        Me.btnMaterial.Text = "btnMaterial"
        '
        'btnOptions
        '
        Me.btnOptions.Location = New System.Drawing.Point(452, 414)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(103, 25)
        Me.btnOptions.TabIndex = 12
        Me.btnOptions.Text = "btnOption"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.frmGeneralParameters)
        Me.Frame1.Controls.Add(Me.frmDefelctionConstraints)
        Me.Frame1.Controls.Add(Me.frmdiameterConstraints)
        Me.Frame1.Controls.Add(Me.frmInput1)
        Me.Frame1.Location = New System.Drawing.Point(9, 168)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(656, 241)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.FlatStyle = FlatStyle.System
        '
        'frmGeneralParameters
        '
        Me.frmGeneralParameters.Controls.Add(Me.SELGeneralParameters)
        Me.frmGeneralParameters.Location = New System.Drawing.Point(296, 93)
        Me.frmGeneralParameters.Name = "frmGeneralParameters"
        Me.frmGeneralParameters.Size = New System.Drawing.Size(354, 137)
        Me.frmGeneralParameters.TabIndex = 11
        Me.frmGeneralParameters.TabStop = False
        Me.frmGeneralParameters.FlatStyle = FlatStyle.System
        '
        'SELGeneralParameters
        '
        Me.SELGeneralParameters.Enabled = True
        Me.SELGeneralParameters.Location = New System.Drawing.Point(8, 22)
        Me.SELGeneralParameters.Name = "SELGeneralParameters"
        Me.SELGeneralParameters.OcxState = CType(resources.GetObject("SELGeneralParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELGeneralParameters.Size = New System.Drawing.Size(338, 107)
        Me.SELGeneralParameters.TabIndex = 11
        '
        'frmDefelctionConstraints
        '
        Me.frmDefelctionConstraints.Controls.Add(Me.optionDeflection_1)
        Me.frmDefelctionConstraints.Controls.Add(Me.optionDeflection_0)
        Me.frmDefelctionConstraints.Location = New System.Drawing.Point(478, 10)
        Me.frmDefelctionConstraints.Name = "frmDefelctionConstraints"
        Me.frmDefelctionConstraints.Size = New System.Drawing.Size(173, 80)
        Me.frmDefelctionConstraints.TabIndex = 9
        Me.frmDefelctionConstraints.TabStop = False
        Me.frmDefelctionConstraints.FlatStyle = FlatStyle.System
        '
        'optionDeflection_1
        '
        Me.optionDeflection_1.Location = New System.Drawing.Point(8, 45)
        Me.optionDeflection_1.Name = "optionDeflection_1"
        Me.optionDeflection_1.Size = New System.Drawing.Size(160, 30)
        Me.optionDeflection_1.TabIndex = 10
        Me.optionDeflection_1.Text = "RadioButton2"
        '
        'optionDeflection_0
        '
        Me.optionDeflection_0.Location = New System.Drawing.Point(8, 20)
        Me.optionDeflection_0.Name = "optionDeflection_0"
        Me.optionDeflection_0.Size = New System.Drawing.Size(160, 30)
        Me.optionDeflection_0.TabIndex = 9
        Me.optionDeflection_0.Text = "RadioButton1"
        '
        'frmdiameterConstraints
        '
        Me.frmdiameterConstraints.Controls.Add(Me.optionSpringDiameter_1)
        Me.frmdiameterConstraints.Controls.Add(Me.optionSpringDiameter_0)
        Me.frmdiameterConstraints.Location = New System.Drawing.Point(296, 10)
        Me.frmdiameterConstraints.Name = "frmdiameterConstraints"
        Me.frmdiameterConstraints.Size = New System.Drawing.Size(178, 80)
        Me.frmdiameterConstraints.TabIndex = 7
        Me.frmdiameterConstraints.TabStop = False
        Me.frmdiameterConstraints.FlatStyle = FlatStyle.System
        '
        'optionSpringDiameter_1
        '
        Me.optionSpringDiameter_1.Location = New System.Drawing.Point(8, 45)
        Me.optionSpringDiameter_1.Name = "optionSpringDiameter_1"
        Me.optionSpringDiameter_1.Size = New System.Drawing.Size(165, 30)
        Me.optionSpringDiameter_1.TabIndex = 8
        Me.optionSpringDiameter_1.Text = "RadioButton2"
        '
        'optionSpringDiameter_0
        '
        Me.optionSpringDiameter_0.Location = New System.Drawing.Point(8, 20)
        Me.optionSpringDiameter_0.Name = "optionSpringDiameter_0"
        Me.optionSpringDiameter_0.Size = New System.Drawing.Size(165, 30)
        Me.optionSpringDiameter_0.TabIndex = 7
        Me.optionSpringDiameter_0.Text = "RadioButton1"
        '
        'frmInput1
        '
        Me.frmInput1.Controls.Add(Me.SELInputs)
        Me.frmInput1.Location = New System.Drawing.Point(7, 10)
        Me.frmInput1.Name = "frmInput1"
        Me.frmInput1.Size = New System.Drawing.Size(284, 220)
        Me.frmInput1.TabIndex = 6
        Me.frmInput1.TabStop = False
        Me.frmInput1.FlatStyle = FlatStyle.System
        '
        'SELInputs
        '
        Me.SELInputs.Enabled = True
        Me.SELInputs.Location = New System.Drawing.Point(6, 19)
        Me.SELInputs.Name = "SELInputs"
        Me.SELInputs.OcxState = CType(resources.GetObject("SELInputs.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELInputs.Size = New System.Drawing.Size(272, 194)
        Me.SELInputs.TabIndex = 12
        '
        'ImageDesignParameters
        '
        Me.ImageDesignParameters.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImageDesignParameters.Image = CType(resources.GetObject("ImageDesignParameters.Image"), System.Drawing.Image)
        Me.ImageDesignParameters.Location = New System.Drawing.Point(8, 8)
        Me.ImageDesignParameters.Name = "ImageDesignParameters"
        Me.ImageDesignParameters.Size = New System.Drawing.Size(656, 153)
        Me.ImageDesignParameters.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImageDesignParameters.TabIndex = 0
        Me.ImageDesignParameters.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.Frame2)
        Me.TabPage2.Controls.Add(Me.ImageCalculatedResult)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(672, 445)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "CalculatedResults"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.frmOutput1)
        Me.Frame2.Controls.Add(Me.frameResultDimensions)
        Me.Frame2.Location = New System.Drawing.Point(8, 162)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(656, 268)
        Me.Frame2.TabIndex = 2
        Me.Frame2.TabStop = False
        Me.Frame2.FlatStyle = FlatStyle.System
        '
        'frmOutput1
        '
        Me.frmOutput1.Controls.Add(Me.SELStrengths)
        Me.frmOutput1.Controls.Add(Me.btnDisplayFailuerForm)
        Me.frmOutput1.Controls.Add(Me.txtStrengthCheck)
        Me.frmOutput1.Controls.Add(Me.lblStrengthCheck)
        Me.frmOutput1.Location = New System.Drawing.Point(338, 13)
        Me.frmOutput1.Name = "frmOutput1"
        Me.frmOutput1.Size = New System.Drawing.Size(309, 242)
        Me.frmOutput1.TabIndex = 15
        Me.frmOutput1.TabStop = False
        Me.frmOutput1.FlatStyle = FlatStyle.System
        '
        'SELStrengths
        '
        Me.SELStrengths.Enabled = True
        Me.SELStrengths.Location = New System.Drawing.Point(8, 40)
        Me.SELStrengths.Name = "SELStrengths"
        Me.SELStrengths.OcxState = CType(resources.GetObject("SELStrengths.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELStrengths.Size = New System.Drawing.Size(295, 191)
        Me.SELStrengths.TabIndex = 16
        '
        'btnDisplayFailuerForm
        '
        Me.btnDisplayFailuerForm.Location = New System.Drawing.Point(256, 10)
        Me.btnDisplayFailuerForm.Name = "btnDisplayFailuerForm"
        Me.btnDisplayFailuerForm.Size = New System.Drawing.Size(40, 24)
        Me.btnDisplayFailuerForm.TabIndex = 15
        Me.btnDisplayFailuerForm.Text = "?"
        '
        'txtStrengthCheck
        '
        Me.txtStrengthCheck.ForeColor = System.Drawing.Color.White
        Me.txtStrengthCheck.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtStrengthCheck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStrengthCheck.Location = New System.Drawing.Point(148, 12)
        Me.txtStrengthCheck.Name = "txtStrengthCheck"
        Me.txtStrengthCheck.ReadOnly = True
        Me.txtStrengthCheck.Size = New System.Drawing.Size(105, 20)
        Me.txtStrengthCheck.TabIndex = 2
        Me.txtStrengthCheck.TabStop = False
        Me.txtStrengthCheck.Text = "T"
        Me.txtStrengthCheck.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStrengthCheck
        '
        Me.lblStrengthCheck.AutoSize = True
        Me.lblStrengthCheck.Location = New System.Drawing.Point(6, 16)
        Me.lblStrengthCheck.Name = "lblStrengthCheck"
        Me.lblStrengthCheck.Size = New System.Drawing.Size(88, 13)
        Me.lblStrengthCheck.TabIndex = 1
        Me.lblStrengthCheck.Text = "lblStrengthCheck"
        '
        'frameResultDimensions
        '
        Me.frameResultDimensions.Controls.Add(Me.SELResultDimensions)
        Me.frameResultDimensions.Controls.Add(Me.lblDimensions)
        Me.frameResultDimensions.Location = New System.Drawing.Point(12, 13)
        Me.frameResultDimensions.Name = "frameResultDimensions"
        Me.frameResultDimensions.Size = New System.Drawing.Size(309, 242)
        Me.frameResultDimensions.TabIndex = 14
        Me.frameResultDimensions.TabStop = False
        Me.frameResultDimensions.FlatStyle = FlatStyle.System
        '
        'SELResultDimensions
        '
        Me.SELResultDimensions.Enabled = True
        Me.SELResultDimensions.Location = New System.Drawing.Point(8, 40)
        Me.SELResultDimensions.Name = "SELResultDimensions"
        Me.SELResultDimensions.OcxState = CType(resources.GetObject("SELResultDimensions.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELResultDimensions.Size = New System.Drawing.Size(288, 191)
        Me.SELResultDimensions.TabIndex = 14
        '
        'lblDimensions
        '
        Me.lblDimensions.AutoSize = True
        Me.lblDimensions.Location = New System.Drawing.Point(6, 16)
        Me.lblDimensions.Name = "lblDimensions"
        Me.lblDimensions.Size = New System.Drawing.Size(61, 13)
        Me.lblDimensions.TabIndex = 0
        Me.lblDimensions.Text = "Dimensions"
        '
        'ImageCalculatedResult
        '
        Me.ImageCalculatedResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImageCalculatedResult.Image = CType(resources.GetObject("ImageCalculatedResult.Image"), System.Drawing.Image)
        Me.ImageCalculatedResult.Location = New System.Drawing.Point(8, 8)
        Me.ImageCalculatedResult.Name = "ImageCalculatedResult"
        Me.ImageCalculatedResult.Size = New System.Drawing.Size(656, 153)
        Me.ImageCalculatedResult.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImageCalculatedResult.TabIndex = 1
        Me.ImageCalculatedResult.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(605, 487)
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
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(521, 487)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'frmCompressionSpring32
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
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
        Me.Name = "frmCompressionSpring32"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCompressionSpring32"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.frmGeneralParameters.ResumeLayout(False)
        CType(Me.SELGeneralParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmDefelctionConstraints.ResumeLayout(False)
        Me.frmdiameterConstraints.ResumeLayout(False)
        Me.frmInput1.ResumeLayout(False)
        CType(Me.SELInputs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageDesignParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.frmOutput1.ResumeLayout(False)
        Me.frmOutput1.PerformLayout()
        CType(Me.SELStrengths, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameResultDimensions.ResumeLayout(False)
        Me.frameResultDimensions.PerformLayout()
        CType(Me.SELResultDimensions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCalculatedResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#Region "****** EVENT HANDLERS ******"

    Private Sub frmCompressionSpring32_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

        ' Only a connection that is still open is closed and disposed here; a Nothing or
        ' already-closed connection skips straight to CloseConnection1.
        If Not IsNothing(Dbconnection) Then
            If Dbconnection.State = ConnectionState.Open Then
                Dbconnection.Close()
                Dbconnection.Dispose()
            End If
        End If

        ' Any failure in CloseConnection1 is swallowed so the references below still get cleared,
        ' but Dbconnection then keeps its old value.
        Try
            'Close the DB connection
            dbObj.CloseConnection1()
            Dbconnection = Nothing
        Catch ex As Exception

        End Try

        'Set the database object to nothing
        dbObj = Nothing

        'Set the regional object to nothing
        regionalObj = Nothing

        'Set the oSpring object to nothing
        CompressionSpring = Nothing
        Dispose(True)
    End Sub

    ''' <summary>
    ''' The order matters: the spring object must exist before values are restored into it, and the
    ''' database must be open before the lists that read from it are filled.
    ''' </summary>
    Private Sub frmCompressionSpring32_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oApp As Application
        Dim oDoc As SolidEdgeDocument

        Try

            'Initialize Load status
            loadStatus = 0

            'Create the spring object
            CompressionSpring = New SEERCompressionSpring

            'Create the regional object
            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")

            'Create the database object
            dbObj = New SEERDataBaseClass("DTSEERV19")

            'Map the strings
            Mapstrings()


            '============================================================================
            'Check the Edit mode status

            If EditFlag = True Then
                ' In edit mode, values come from the document's properties instead of the
                ' last-command history.
                Get_SEProperties()
                Mapstrings()
                ' Relabels the Create button with CaptionUpdate, so it reads as an update of the
                ' existing spring.
                btnCreate.Text = CaptionUpdate
            Else
                ' changes are done to set default spring deflection , spring diameter values to the first option stated by client
                optionDeflection_0.Checked = True
                ' Setting Checked here raises the CheckedChanged handlers below, so
                ' LetAddRowValues and buildSELGeneralParameters already run once before the
                ' database connection is opened.
                optionSpringDiameter_0.Checked = True

                ' The flag starts True, and Get_LastCommand can clear it; only a still-True flag
                ' lets tempData be split into fields.
                Dim bGetLastCommandSuccess As Boolean = True

                ' Get Properties for sele file
                Dim ioProperty = New SEERIOProperties

                ' Get Last command values
                ioProperty.Get_LastCommand(tempData, 7, bGetLastCommandSuccess)

                If bGetLastCommandSuccess Then
                    ' Seperate the string values from pipe data
                    Seperate_Data(tempData)
                End If
            End If

            'Check the Load status, if Form is loaded abruptly
            'If it is found as 2 then get out of Form load
            If loadStatus = 2 Then
                ' This exits before any database connection is opened.
                Dispose(True)
                Exit Sub
            End If
            '============================================================================

            'Open the database connection
            Dbconnection = dbObj.OpenConnection(stdChoosen)

            'Check the open connection status
            If IsNothing(Dbconnection) Then
                ' A Nothing connection means the chosen standard could not be opened; the form
                ' reports it and closes.
                MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
                Dispose(True)
                Exit Sub
            End If

            'Fill the Safty factor
            FillArraySafty()
            ' Runs after the restore steps, so it receives whatever Material the spring holds at
            ' this point.
            fillWireDia(CompressionSpring.Material)

            'Get the current UOM status and update the Strings
            CompressionSpring.UOM.GetActiveDocumentUOM()


            'Add Row values in General parameters, Defelction and Diameter constratints:
            'Update the minimum indexing of SEGeneralParamaters List control
            LetAddRowValues()

            'Build the SEInput control
            buildSELInputs()

            'General parameters
            buildSELGeneralParameters()

            'Initial calculations
            Calculate()

            'Get the running Solid Edge application and its active document
            oApp = GetObject(, "SolidEdge.Application")
            ' GetObject with no path attaches to a running Solid Edge instance. If none is running
            ' it throws, and the Catch shows the generic message because oApp is still Nothing.
            oDoc = oApp.ActiveDocument

            'Verify that an active assembly document is saved

            'Set the Active document type
            If loadStatus = 0 Then
                ' Runs only while loadStatus is still 0, recording the starting document type and
                ' document count.
                MyStartDocType = oApp.ActiveDocumentType
                MyStartDocCount = oApp.Documents.Count
                If oApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Or oApp.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then
                    ' An empty Path means the assembly has never been saved; the form refuses to
                    ' continue in that case.
                    If oDoc.Path = "" Then

                        MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical, Me.Text)

                        Dispose(True)
                        oDoc = Nothing
                        oApp = Nothing
                        Exit Sub
                    End If

                End If
            End If


            ' Set the load staus as 1
            loadStatus = 1

            'Set the default button to Calculate
            Me.AcceptButton = btnCalculate
            ' Enter triggers Calculate and Esc triggers Cancel.
            Me.CancelButton = btnCancel

            'Set the first tab selected
            TabControl1.SelectTab(0)

            'Set the calculate button in focus
            btnCalculate.Select()

            'Changed the controls location and its height to adjust DPI settings
            SELInputs.Width = frmInput1.Width - (SEDPIHelperScalePixelsX(2) * SELInputs.Left)
            ' Width removes the left margin on both sides, so at unscaled pixels 284 - 2*6 = 272.
            ' The height keeps the designer ratio 191/220, so 220 * 0.868 = 191.
            SELInputs.Height = frmInput1.Height * (((SEDPIHelperScalePixelsX(191) * SEDPIHelperScalePixelsX(100))) / (SEDPIHelperScalePixelsX(220))) / SEDPIHelperScalePixelsX(100)

            'SELGeneralParameters location and width
            SELGeneralParameters.Width = frmGeneralParameters.Width - (SEDPIHelperScalePixelsX(2) * SELGeneralParameters.Left)
            ' Same scheme: unscaled width 354 - 2*8 = 338, and height 137 * (107/137) = 107.
            SELGeneralParameters.Height = frmGeneralParameters.Height * (((SEDPIHelperScalePixelsX(107) * SEDPIHelperScalePixelsX(100))) / (SEDPIHelperScalePixelsX(137))) / SEDPIHelperScalePixelsX(100)

            'SELResultDimensions
            SELResultDimensions.Width = frameResultDimensions.Width - (SEDPIHelperScalePixelsX(2) * SELResultDimensions.Left)
            ' Height keeps the ratio 191/242 of the group box, so 242 gives 191.
            SELResultDimensions.Height = frameResultDimensions.Height * (((SEDPIHelperScalePixelsX(191) * SEDPIHelperScalePixelsX(100))) / (SEDPIHelperScalePixelsX(242))) / SEDPIHelperScalePixelsX(100)

            'SELStrengths
            SELStrengths.Width = frmOutput1.Width - (SEDPIHelperScalePixelsX(2) * SELStrengths.Left)
            SELStrengths.Height = frmOutput1.Height * (((SEDPIHelperScalePixelsX(191) * SEDPIHelperScalePixelsX(100))) / (SEDPIHelperScalePixelsX(242))) / SEDPIHelperScalePixelsX(100)

            'Seetting the Top
            SELInputs.Top = SEDPIHelperScalePixelsX(15)

            SELGeneralParameters.Top = SEDPIHelperScalePixelsX(15)

            ' Both result grids sit just below the strength-check text box; unscaled that is 7 +
            ' 12 + 20 = 39, matching in both group boxes.
            SELResultDimensions.Top = (SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height)
            SELStrengths.Top = (SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height)

            ' Runs last so that every button and text box already exists.
            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception
            ' OrElse keeps DisplayAlerts from being read on a Nothing reference; the message is
            ' shown when Solid Edge was never reached or when its alerts are on.
            If oApp Is Nothing OrElse oApp.DisplayAlerts = True Then MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            ' Runs on every path, including each Exit Sub above, releasing the Solid Edge
            ' references.
            oDoc = Nothing
            oApp = Nothing
        End Try

    End Sub

    Private Sub frmCompressionSpring32_HelpRequested(ByVal sender As Object, ByVal hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Try
            ' The help topic follows the active tab; any other index shows nothing.
            Select Case TabControl1.SelectedIndex
                Case 0 ' first tab is selected
                    ShowHtmlHelp("SEER_Help.chm", "CSpring_design.htm")
                Case 1 ' second tab is selected
                    ShowHtmlHelp("SEER_Help.chm", "CSpring_calculate.htm")
            End Select
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text())
        End Try

    End Sub

    ''' <summary>
    ''' Each switch fires this twice, once for the button that is cleared and once for the one that
    ''' is set, so the rebuild also runs twice.
    ''' </summary>
    Private Sub optionSpringDiameter_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optionSpringDiameter_0.CheckedChanged, optionSpringDiameter_1.CheckedChanged
        Try
            'Update the minimum indexing of SEGeneralParamaters List control
            LetAddRowValues()

            'General parameters
            buildSELGeneralParameters()
            ' Create stays disabled after a constraint change, so a new geometry cannot be created
            ' from results computed under the old constraints.
            btnCreate.Enabled = False
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text())
        End Try

    End Sub

    Private Sub optionDeflection_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optionDeflection_1.CheckedChanged, optionDeflection_0.CheckedChanged
        Try
            'Update the minimum indexing of SEGeneralParamaters List control
            LetAddRowValues()

            'General parameters
            buildSELGeneralParameters()
            ' Same rule as the diameter options: any change to the deflection choice disables
            ' Create.
            btnCreate.Enabled = False
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text())
        End Try

    End Sub

#End Region

End Class
End Namespace
