Namespace Cam
Partial Friend Class frmCams32
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCams32))
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnSetMaterial = New System.Windows.Forms.Button()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.groupDesignParameters = New System.Windows.Forms.GroupBox()
        Me.frmCamParameter = New System.Windows.Forms.GroupBox()
        Me.SELCamParameters = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.frmCamLoads = New System.Windows.Forms.GroupBox()
        Me.SELCamLoads = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblStartAngle = New System.Windows.Forms.Label()
        Me.lblAngle1 = New System.Windows.Forms.Label()
        Me.testPBox = New System.Windows.Forms.PictureBox()
        Me.picCamProfileDisplay = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.frmSegmentSettings = New System.Windows.Forms.GroupBox()
        Me.SELSegmentSettings = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.frmMaxValResults = New System.Windows.Forms.GroupBox()
        Me.SELMaxValResults = New AxSELISTCTRLXLib.AxSEListCtrlX()
        Me.frmGraphOptions = New System.Windows.Forms.GroupBox()
        Me.chkJerk = New System.Windows.Forms.CheckBox()
        Me.chkVelocity = New System.Windows.Forms.CheckBox()
        Me.chkAcceleration = New System.Windows.Forms.CheckBox()
        Me.chkDisplacement = New System.Windows.Forms.CheckBox()
        Me.Line2 = New System.Windows.Forms.Label()
        Me.Line3 = New System.Windows.Forms.Label()
        Me.Line4 = New System.Windows.Forms.Label()
        Me.Line1 = New System.Windows.Forms.Label()
        Me.cboSegment = New System.Windows.Forms.ComboBox()
        Me.lblSegment = New System.Windows.Forms.Label()
        Me.picGraphDisplay = New System.Windows.Forms.PictureBox()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDesignParameters.SuspendLayout()
        Me.frmCamParameter.SuspendLayout()
        CType(Me.SELCamParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmCamLoads.SuspendLayout()
        CType(Me.SELCamLoads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.testPBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCamProfileDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.frmSegmentSettings.SuspendLayout()
        CType(Me.SELSegmentSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmMaxValResults.SuspendLayout()
        CType(Me.SELMaxValResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmGraphOptions.SuspendLayout()
        CType(Me.picGraphDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(606, 498)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "btnHelp"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(436, 498)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "btnCancel"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(351, 498)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(79, 25)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "btnCreate"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(9, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 482)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnSetMaterial)
        Me.TabPage1.Controls.Add(Me.Image1)
        Me.TabPage1.Controls.Add(Me.groupDesignParameters)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(672, 456)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Design Parameters"
        '
        'btnSetMaterial
        '
        Me.btnSetMaterial.Location = New System.Drawing.Point(561, 425)
        Me.btnSetMaterial.Name = "btnSetMaterial"
        Me.btnSetMaterial.Size = New System.Drawing.Size(103, 25)
        Me.btnSetMaterial.TabIndex = 8
        Me.btnSetMaterial.Text = "Button1"
        Me.btnSetMaterial.UseVisualStyleBackColor = True
        '
        'Image1
        '
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(8, 8)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(656, 153)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 23
        Me.Image1.TabStop = False
        '
        'groupDesignParameters
        '
        Me.groupDesignParameters.Controls.Add(Me.frmCamParameter)
        Me.groupDesignParameters.Controls.Add(Me.frmCamLoads)
        Me.groupDesignParameters.Location = New System.Drawing.Point(9, 168)
        Me.groupDesignParameters.Name = "groupDesignParameters"
        Me.groupDesignParameters.Size = New System.Drawing.Size(656, 251)
        Me.groupDesignParameters.TabIndex = 4
        Me.groupDesignParameters.TabStop = False
        Me.groupDesignParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'frmCamParameter
        '
        Me.frmCamParameter.Controls.Add(Me.SELCamParameters)
        Me.frmCamParameter.Location = New System.Drawing.Point(8, 19)
        Me.frmCamParameter.Name = "frmCamParameter"
        Me.frmCamParameter.Size = New System.Drawing.Size(309, 225)
        Me.frmCamParameter.TabIndex = 6
        Me.frmCamParameter.TabStop = False
        Me.frmCamParameter.Text = "Frame1"
        Me.frmCamParameter.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELCamParameters
        '
        Me.SELCamParameters.Enabled = True
        Me.SELCamParameters.Location = New System.Drawing.Point(8, 18)
        Me.SELCamParameters.Name = "SELCamParameters"
        Me.SELCamParameters.OcxState = CType(resources.GetObject("SELCamParameters.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELCamParameters.Size = New System.Drawing.Size(295, 193)
        Me.SELCamParameters.TabIndex = 6
        '
        'frmCamLoads
        '
        Me.frmCamLoads.Controls.Add(Me.SELCamLoads)
        Me.frmCamLoads.Location = New System.Drawing.Point(338, 19)
        Me.frmCamLoads.Name = "frmCamLoads"
        Me.frmCamLoads.Size = New System.Drawing.Size(309, 225)
        Me.frmCamLoads.TabIndex = 7
        Me.frmCamLoads.TabStop = False
        Me.frmCamLoads.Text = "Frame1"
        Me.frmCamLoads.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELCamLoads
        '
        Me.SELCamLoads.Enabled = True
        Me.SELCamLoads.Location = New System.Drawing.Point(8, 18)
        Me.SELCamLoads.Name = "SELCamLoads"
        Me.SELCamLoads.OcxState = CType(resources.GetObject("SELCamLoads.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELCamLoads.Size = New System.Drawing.Size(295, 193)
        Me.SELCamLoads.TabIndex = 7
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblStartAngle)
        Me.TabPage2.Controls.Add(Me.lblAngle1)
        Me.TabPage2.Controls.Add(Me.testPBox)
        Me.TabPage2.Controls.Add(Me.picCamProfileDisplay)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.picGraphDisplay)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(672, 456)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Calculation Results"
        Me.TabPage2.Visible = False
        '
        'lblStartAngle
        '
        Me.lblStartAngle.AutoSize = True
        Me.lblStartAngle.BackColor = System.Drawing.Color.White
        Me.lblStartAngle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartAngle.Location = New System.Drawing.Point(560, 9)
        Me.lblStartAngle.Name = "lblStartAngle"
        Me.lblStartAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartAngle.Size = New System.Drawing.Size(13, 13)
        Me.lblStartAngle.TabIndex = 43
        Me.lblStartAngle.Text = "0"
        '
        'lblAngle1
        '
        Me.lblAngle1.BackColor = System.Drawing.Color.White
        Me.lblAngle1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAngle1.Location = New System.Drawing.Point(504, 75)
        Me.lblAngle1.Name = "lblAngle1"
        Me.lblAngle1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAngle1.Size = New System.Drawing.Size(19, 13)
        Me.lblAngle1.TabIndex = 42
        Me.lblAngle1.Text = "90"
        '
        'testPBox
        '
        Me.testPBox.BackColor = System.Drawing.Color.White
        Me.testPBox.Location = New System.Drawing.Point(11, 135)
        Me.testPBox.Name = "testPBox"
        Me.testPBox.Size = New System.Drawing.Size(478, 17)
        Me.testPBox.TabIndex = 40
        Me.testPBox.TabStop = False
        '
        'picCamProfileDisplay
        '
        Me.picCamProfileDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCamProfileDisplay.Location = New System.Drawing.Point(498, 7)
        Me.picCamProfileDisplay.Name = "picCamProfileDisplay"
        Me.picCamProfileDisplay.Size = New System.Drawing.Size(162, 145)
        Me.picCamProfileDisplay.TabIndex = 38
        Me.picCamProfileDisplay.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.frmSegmentSettings)
        Me.GroupBox1.Controls.Add(Me.frmMaxValResults)
        Me.GroupBox1.Controls.Add(Me.frmGraphOptions)
        Me.GroupBox1.Controls.Add(Me.cboSegment)
        Me.GroupBox1.Controls.Add(Me.lblSegment)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 168)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(656, 272)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'frmSegmentSettings
        '
        Me.frmSegmentSettings.Controls.Add(Me.SELSegmentSettings)
        Me.frmSegmentSettings.Location = New System.Drawing.Point(172, 14)
        Me.frmSegmentSettings.Name = "frmSegmentSettings"
        Me.frmSegmentSettings.Size = New System.Drawing.Size(236, 252)
        Me.frmSegmentSettings.TabIndex = 14
        Me.frmSegmentSettings.TabStop = False
        Me.frmSegmentSettings.Text = "Frame2"
        Me.frmSegmentSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELSegmentSettings
        '
        Me.SELSegmentSettings.Enabled = True
        Me.SELSegmentSettings.Location = New System.Drawing.Point(8, 18)
        Me.SELSegmentSettings.Name = "SELSegmentSettings"
        Me.SELSegmentSettings.OcxState = CType(resources.GetObject("SELSegmentSettings.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELSegmentSettings.Size = New System.Drawing.Size(222, 230)
        Me.SELSegmentSettings.TabIndex = 14
        '
        'frmMaxValResults
        '
        Me.frmMaxValResults.Controls.Add(Me.SELMaxValResults)
        Me.frmMaxValResults.Location = New System.Drawing.Point(414, 14)
        Me.frmMaxValResults.Name = "frmMaxValResults"
        Me.frmMaxValResults.Size = New System.Drawing.Size(236, 252)
        Me.frmMaxValResults.TabIndex = 15
        Me.frmMaxValResults.TabStop = False
        Me.frmMaxValResults.Text = "Frame2"
        Me.frmMaxValResults.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'SELMaxValResults
        '
        Me.SELMaxValResults.Enabled = True
        Me.SELMaxValResults.Location = New System.Drawing.Point(8, 18)
        Me.SELMaxValResults.Name = "SELMaxValResults"
        Me.SELMaxValResults.OcxState = CType(resources.GetObject("SELMaxValResults.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SELMaxValResults.Size = New System.Drawing.Size(222, 230)
        Me.SELMaxValResults.TabIndex = 15
        '
        'frmGraphOptions
        '
        Me.frmGraphOptions.Controls.Add(Me.chkJerk)
        Me.frmGraphOptions.Controls.Add(Me.chkVelocity)
        Me.frmGraphOptions.Controls.Add(Me.chkAcceleration)
        Me.frmGraphOptions.Controls.Add(Me.chkDisplacement)
        Me.frmGraphOptions.Controls.Add(Me.Line2)
        Me.frmGraphOptions.Controls.Add(Me.Line3)
        Me.frmGraphOptions.Controls.Add(Me.Line4)
        Me.frmGraphOptions.Controls.Add(Me.Line1)
        Me.frmGraphOptions.Location = New System.Drawing.Point(8, 54)
        Me.frmGraphOptions.Name = "frmGraphOptions"
        Me.frmGraphOptions.Size = New System.Drawing.Size(158, 208)
        Me.frmGraphOptions.TabIndex = 9
        Me.frmGraphOptions.TabStop = False
        Me.frmGraphOptions.Text = "Frame2"
        Me.frmGraphOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'chkJerk
        '
        Me.chkJerk.BackColor = System.Drawing.SystemColors.Control
        Me.chkJerk.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkJerk.Location = New System.Drawing.Point(12, 144)
        Me.chkJerk.Name = "chkJerk"
        Me.chkJerk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkJerk.Size = New System.Drawing.Size(140, 23)
        Me.chkJerk.TabIndex = 13
        Me.chkJerk.Text = "Check1"
        Me.chkJerk.UseVisualStyleBackColor = False
        '
        'chkVelocity
        '
        Me.chkVelocity.BackColor = System.Drawing.SystemColors.Control
        Me.chkVelocity.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVelocity.Location = New System.Drawing.Point(12, 64)
        Me.chkVelocity.Name = "chkVelocity"
        Me.chkVelocity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVelocity.Size = New System.Drawing.Size(140, 23)
        Me.chkVelocity.TabIndex = 11
        Me.chkVelocity.Text = "Check1"
        Me.chkVelocity.UseVisualStyleBackColor = False
        '
        'chkAcceleration
        '
        Me.chkAcceleration.BackColor = System.Drawing.SystemColors.Control
        Me.chkAcceleration.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAcceleration.Location = New System.Drawing.Point(12, 104)
        Me.chkAcceleration.Name = "chkAcceleration"
        Me.chkAcceleration.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAcceleration.Size = New System.Drawing.Size(140, 23)
        Me.chkAcceleration.TabIndex = 12
        Me.chkAcceleration.Text = "Check1"
        Me.chkAcceleration.UseVisualStyleBackColor = False
        '
        'chkDisplacement
        '
        Me.chkDisplacement.Location = New System.Drawing.Point(12, 24)
        Me.chkDisplacement.Name = "chkDisplacement"
        Me.chkDisplacement.Size = New System.Drawing.Size(140, 23)
        Me.chkDisplacement.TabIndex = 10
        Me.chkDisplacement.Text = "CheckBox2"
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Line2.Location = New System.Drawing.Point(12, 130)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(60, 1)
        Me.Line2.TabIndex = 0
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Line3.Location = New System.Drawing.Point(12, 90)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(60, 1)
        Me.Line3.TabIndex = 1
        '
        'Line4
        '
        Me.Line4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Line4.Location = New System.Drawing.Point(12, 170)
        Me.Line4.Name = "Line4"
        Me.Line4.Size = New System.Drawing.Size(60, 1)
        Me.Line4.TabIndex = 2
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.Color.Blue
        Me.Line1.Location = New System.Drawing.Point(12, 50)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(60, 1)
        Me.Line1.TabIndex = 3
        '
        'cboSegment
        '
        Me.cboSegment.BackColor = System.Drawing.SystemColors.Window
        Me.cboSegment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSegment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSegment.Location = New System.Drawing.Point(88, 16)
        Me.cboSegment.Name = "cboSegment"
        Me.cboSegment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSegment.Size = New System.Drawing.Size(73, 21)
        Me.cboSegment.TabIndex = 9
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.BackColor = System.Drawing.SystemColors.Control
        Me.lblSegment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSegment.Location = New System.Drawing.Point(8, 20)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSegment.Size = New System.Drawing.Size(39, 13)
        Me.lblSegment.TabIndex = 25
        Me.lblSegment.Text = "Label1"
        '
        'picGraphDisplay
        '
        Me.picGraphDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picGraphDisplay.Location = New System.Drawing.Point(8, 8)
        Me.picGraphDisplay.Name = "picGraphDisplay"
        Me.picGraphDisplay.Size = New System.Drawing.Size(484, 145)
        Me.picGraphDisplay.TabIndex = 39
        Me.picGraphDisplay.TabStop = False
        '
        'btnCalculate
        '
        Me.btnCalculate.Location = New System.Drawing.Point(266, 498)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(79, 25)
        Me.btnCalculate.TabIndex = 0
        Me.btnCalculate.Text = "btnCalculate"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(521, 498)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(79, 25)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "btnSaveAs"
        '
        'frmCams32
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 535)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCams32"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCams32"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDesignParameters.ResumeLayout(False)
        Me.frmCamParameter.ResumeLayout(False)
        CType(Me.SELCamParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmCamLoads.ResumeLayout(False)
        CType(Me.SELCamLoads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.testPBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCamProfileDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.frmSegmentSettings.ResumeLayout(False)
        CType(Me.SELSegmentSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmMaxValResults.ResumeLayout(False)
        CType(Me.SELMaxValResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmGraphOptions.ResumeLayout(False)
        CType(Me.picGraphDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
    ''' <summary>
    ''' Sits inside picCamProfileDisplay's bounds, at (504, 75) within its 498–660 by 7–152 area,
    ''' and shows the fixed text 90.
    ''' </summary>
    Public WithEvents lblAngle1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Releases the shared database handles on close. Any later reader of Cam, dbObj or regionalObj
    ''' sees Nothing.
    ''' </summary>
    Private Sub frmCams32_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Pending window messages are processed before teardown begins.
        Application.DoEvents()

        ' rado is disposed only while Open. A closed connection object is left for
        ' CloseConnection1 and the Nothing assignment below.
        If Not IsNothing(rado) Then
            If rado.State = ConnectionState.Open Then
                rado.Dispose()
            End If
        Else
        End If

        ' Errors from CloseConnection1 are swallowed so the remaining references are still
        ' cleared. When it throws, rado keeps its reference.
        Try
            ' If dbObj is already Nothing, this call raises a NullReferenceException and also goes
            ' to the Catch, so rado is not cleared.
            Call dbObj.CloseConnection1()
            rado = Nothing
        Catch ex As Exception
        End Try
        dbObj = Nothing
        regionalObj = Nothing
        Cam = Nothing
        ' Disposes the form and its child controls, including the four AxSEListCtrlX hosts, from
        ' inside the form's own FormClosed handler.
        Dispose(True)

    End Sub
End Class
End Namespace
