Namespace RackGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRackGearGuide
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupTypeOfRack = New System.Windows.Forms.GroupBox()
        Me.radioTypeOfRack3 = New System.Windows.Forms.RadioButton()
        Me.radioTypeOfRack2 = New System.Windows.Forms.RadioButton()
        Me.radioTypeOfRack1 = New System.Windows.Forms.RadioButton()
        Me.groupUnitCorrection = New System.Windows.Forms.GroupBox()
        Me.radioUnitCorrection2 = New System.Windows.Forms.RadioButton()
        Me.radioUnitCorrection1 = New System.Windows.Forms.RadioButton()
        Me.groupFaceWidth = New System.Windows.Forms.GroupBox()
        Me.radioFaceWidth2 = New System.Windows.Forms.RadioButton()
        Me.radioFaceWidth1 = New System.Windows.Forms.RadioButton()
        Me.groupRackSpanCalculation = New System.Windows.Forms.GroupBox()
        Me.radioRackSpanCalculation3 = New System.Windows.Forms.RadioButton()
        Me.radioRackSpanCalculation2 = New System.Windows.Forms.RadioButton()
        Me.radioRackSpanCalculation1 = New System.Windows.Forms.RadioButton()
        Me.chkAssemblyRelation = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.groupOutputGeometricalParameters = New System.Windows.Forms.GroupBox()
        Me.radioOutputGeometricalParameters2 = New System.Windows.Forms.RadioButton()
        Me.radioOutputGeometricalParameters1 = New System.Windows.Forms.RadioButton()
        Me.groupTypeOfRack.SuspendLayout()
        Me.groupUnitCorrection.SuspendLayout()
        Me.groupFaceWidth.SuspendLayout()
        Me.groupRackSpanCalculation.SuspendLayout()
        Me.groupOutputGeometricalParameters.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupTypeOfRack
        '
        Me.groupTypeOfRack.Controls.Add(Me.radioTypeOfRack3)
        Me.groupTypeOfRack.Controls.Add(Me.radioTypeOfRack2)
        Me.groupTypeOfRack.Controls.Add(Me.radioTypeOfRack1)
        Me.groupTypeOfRack.Location = New System.Drawing.Point(12, 12)
        Me.groupTypeOfRack.Name = "groupTypeOfRack"
        Me.groupTypeOfRack.Size = New System.Drawing.Size(300, 120)
        Me.groupTypeOfRack.TabIndex = 0
        Me.groupTypeOfRack.TabStop = False
        Me.groupTypeOfRack.Text = "groupTypeOfRack"
        Me.groupTypeOfRack.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioTypeOfRack3
        '
        Me.radioTypeOfRack3.Location = New System.Drawing.Point(9, 85)
        Me.radioTypeOfRack3.Name = "radioTypeOfRack3"
        Me.radioTypeOfRack3.Size = New System.Drawing.Size(285, 30)
        Me.radioTypeOfRack3.TabIndex = 3
        Me.radioTypeOfRack3.Text = "RadioButton3"
        '
        'radioTypeOfRack2
        '
        Me.radioTypeOfRack2.Location = New System.Drawing.Point(9, 53)
        Me.radioTypeOfRack2.Name = "radioTypeOfRack2"
        Me.radioTypeOfRack2.Size = New System.Drawing.Size(285, 30)
        Me.radioTypeOfRack2.TabIndex = 2
        Me.radioTypeOfRack2.Text = "RadioButton2"
        '
        'radioTypeOfRack1
        '
        Me.radioTypeOfRack1.Location = New System.Drawing.Point(9, 19)
        Me.radioTypeOfRack1.Name = "radioTypeOfRack1"
        Me.radioTypeOfRack1.Size = New System.Drawing.Size(285, 30)
        Me.radioTypeOfRack1.TabIndex = 1
        Me.radioTypeOfRack1.Text = "RadioButton1"
        '
        'groupUnitCorrection
        '
        Me.groupUnitCorrection.Controls.Add(Me.radioUnitCorrection2)
        Me.groupUnitCorrection.Controls.Add(Me.radioUnitCorrection1)
        Me.groupUnitCorrection.Location = New System.Drawing.Point(318, 12)
        Me.groupUnitCorrection.Name = "groupUnitCorrection"
        Me.groupUnitCorrection.Size = New System.Drawing.Size(300, 120)
        Me.groupUnitCorrection.TabIndex = 11
        Me.groupUnitCorrection.TabStop = False
        Me.groupUnitCorrection.Text = "groupUnitCorrection"
        Me.groupUnitCorrection.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioUnitCorrection2
        '
        Me.radioUnitCorrection2.Location = New System.Drawing.Point(9, 56)
        Me.radioUnitCorrection2.Name = "radioUnitCorrection2"
        Me.radioUnitCorrection2.Size = New System.Drawing.Size(285, 30)
        Me.radioUnitCorrection2.TabIndex = 13
        Me.radioUnitCorrection2.Text = "RadioButton2"
        '
        'radioUnitCorrection1
        '
        Me.radioUnitCorrection1.Location = New System.Drawing.Point(9, 19)
        Me.radioUnitCorrection1.Name = "radioUnitCorrection1"
        Me.radioUnitCorrection1.Size = New System.Drawing.Size(285, 30)
        Me.radioUnitCorrection1.TabIndex = 12
        Me.radioUnitCorrection1.Text = "RadioButton1"
        '
        'groupFaceWidth
        '
        Me.groupFaceWidth.Controls.Add(Me.radioFaceWidth2)
        Me.groupFaceWidth.Controls.Add(Me.radioFaceWidth1)
        Me.groupFaceWidth.Location = New System.Drawing.Point(318, 138)
        Me.groupFaceWidth.Name = "groupFaceWidth"
        Me.groupFaceWidth.Size = New System.Drawing.Size(300, 120)
        Me.groupFaceWidth.TabIndex = 14
        Me.groupFaceWidth.TabStop = False
        Me.groupFaceWidth.Text = "groupFaceWidth"
        Me.groupFaceWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioFaceWidth2
        '
        Me.radioFaceWidth2.Location = New System.Drawing.Point(9, 56)
        Me.radioFaceWidth2.Name = "radioFaceWidth2"
        Me.radioFaceWidth2.Size = New System.Drawing.Size(285, 30)
        Me.radioFaceWidth2.TabIndex = 16
        Me.radioFaceWidth2.Text = "RadioButton2"
        '
        'radioFaceWidth1
        '
        Me.radioFaceWidth1.Location = New System.Drawing.Point(9, 19)
        Me.radioFaceWidth1.Name = "radioFaceWidth1"
        Me.radioFaceWidth1.Size = New System.Drawing.Size(285, 30)
        Me.radioFaceWidth1.TabIndex = 15
        Me.radioFaceWidth1.Text = "RadioButton1"
        '
        'groupRackSpanCalculation
        '
        Me.groupRackSpanCalculation.Controls.Add(Me.radioRackSpanCalculation3)
        Me.groupRackSpanCalculation.Controls.Add(Me.radioRackSpanCalculation2)
        Me.groupRackSpanCalculation.Controls.Add(Me.radioRackSpanCalculation1)
        Me.groupRackSpanCalculation.Location = New System.Drawing.Point(12, 138)
        Me.groupRackSpanCalculation.Name = "groupRackSpanCalculation"
        Me.groupRackSpanCalculation.Size = New System.Drawing.Size(300, 120)
        Me.groupRackSpanCalculation.TabIndex = 4
        Me.groupRackSpanCalculation.TabStop = False
        Me.groupRackSpanCalculation.Text = "groupRackSpanCalculation"
        Me.groupRackSpanCalculation.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioRackSpanCalculation3
        '
        Me.radioRackSpanCalculation3.Location = New System.Drawing.Point(9, 85)
        Me.radioRackSpanCalculation3.Name = "radioRackSpanCalculation3"
        Me.radioRackSpanCalculation3.Size = New System.Drawing.Size(285, 30)
        Me.radioRackSpanCalculation3.TabIndex = 7
        Me.radioRackSpanCalculation3.Text = "RadioButton3"
        '
        'radioRackSpanCalculation2
        '
        Me.radioRackSpanCalculation2.Location = New System.Drawing.Point(9, 53)
        Me.radioRackSpanCalculation2.Name = "radioRackSpanCalculation2"
        Me.radioRackSpanCalculation2.Size = New System.Drawing.Size(285, 30)
        Me.radioRackSpanCalculation2.TabIndex = 6
        Me.radioRackSpanCalculation2.Text = "RadioButton2"
        '
        'radioRackSpanCalculation1
        '
        Me.radioRackSpanCalculation1.Location = New System.Drawing.Point(9, 19)
        Me.radioRackSpanCalculation1.Name = "radioRackSpanCalculation1"
        Me.radioRackSpanCalculation1.Size = New System.Drawing.Size(285, 30)
        Me.radioRackSpanCalculation1.TabIndex = 5
        Me.radioRackSpanCalculation1.Text = "RadioButton1"
        '
        'chkAssemblyRelation
        '
        Me.chkAssemblyRelation.Location = New System.Drawing.Point(21, 369)
        Me.chkAssemblyRelation.Name = "chkAssemblyRelation"
        Me.chkAssemblyRelation.Size = New System.Drawing.Size(427, 50)
        Me.chkAssemblyRelation.TabIndex = 17
        Me.chkAssemblyRelation.Text = "CheckBox1"
        Me.chkAssemblyRelation.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(454, 381)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 25)
        Me.btnOK.TabIndex = 18
        Me.btnOK.Text = "btnOK"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(539, 381)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 19
        Me.btnHelp.Text = "btnHelp"
        '
        'groupOutputGeometricalParameters
        '
        Me.groupOutputGeometricalParameters.Controls.Add(Me.radioOutputGeometricalParameters2)
        Me.groupOutputGeometricalParameters.Controls.Add(Me.radioOutputGeometricalParameters1)
        Me.groupOutputGeometricalParameters.Location = New System.Drawing.Point(12, 264)
        Me.groupOutputGeometricalParameters.Name = "groupOutputGeometricalParameters"
        Me.groupOutputGeometricalParameters.Size = New System.Drawing.Size(300, 99)
        Me.groupOutputGeometricalParameters.TabIndex = 8
        Me.groupOutputGeometricalParameters.TabStop = False
        Me.groupOutputGeometricalParameters.Text = "groupOutputGeometricalParameters"
        Me.groupOutputGeometricalParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioOutputGeometricalParameters2
        '
        Me.radioOutputGeometricalParameters2.Location = New System.Drawing.Point(9, 53)
        Me.radioOutputGeometricalParameters2.Name = "radioOutputGeometricalParameters2"
        Me.radioOutputGeometricalParameters2.Size = New System.Drawing.Size(285, 30)
        Me.radioOutputGeometricalParameters2.TabIndex = 10
        Me.radioOutputGeometricalParameters2.Text = "RadioButton2"
        '
        'radioOutputGeometricalParameters1
        '
        Me.radioOutputGeometricalParameters1.Location = New System.Drawing.Point(9, 19)
        Me.radioOutputGeometricalParameters1.Name = "radioOutputGeometricalParameters1"
        Me.radioOutputGeometricalParameters1.Size = New System.Drawing.Size(285, 30)
        Me.radioOutputGeometricalParameters1.TabIndex = 9
        Me.radioOutputGeometricalParameters1.Text = "RadioButton1"
        '
        'frmRackGearGuide
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(627, 428)
        Me.Controls.Add(Me.groupOutputGeometricalParameters)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.chkAssemblyRelation)
        Me.Controls.Add(Me.groupFaceWidth)
        Me.Controls.Add(Me.groupUnitCorrection)
        Me.Controls.Add(Me.groupRackSpanCalculation)
        Me.Controls.Add(Me.groupTypeOfRack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRackGearGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmRackGearGuide"
        Me.groupTypeOfRack.ResumeLayout(False)
        Me.groupUnitCorrection.ResumeLayout(False)
        Me.groupFaceWidth.ResumeLayout(False)
        Me.groupRackSpanCalculation.ResumeLayout(False)
        Me.groupOutputGeometricalParameters.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents groupTypeOfRack As System.Windows.Forms.GroupBox
    Friend WithEvents groupUnitCorrection As System.Windows.Forms.GroupBox
    Friend WithEvents groupFaceWidth As System.Windows.Forms.GroupBox
    Friend WithEvents groupRackSpanCalculation As System.Windows.Forms.GroupBox
    Friend WithEvents radioTypeOfRack3 As System.Windows.Forms.RadioButton
    Friend WithEvents radioTypeOfRack2 As System.Windows.Forms.RadioButton
    Friend WithEvents radioTypeOfRack1 As System.Windows.Forms.RadioButton
    Friend WithEvents radioUnitCorrection2 As System.Windows.Forms.RadioButton
    Friend WithEvents radioUnitCorrection1 As System.Windows.Forms.RadioButton
    Friend WithEvents radioFaceWidth2 As System.Windows.Forms.RadioButton
    Friend WithEvents radioFaceWidth1 As System.Windows.Forms.RadioButton
    Friend WithEvents radioRackSpanCalculation3 As System.Windows.Forms.RadioButton
    Friend WithEvents radioRackSpanCalculation2 As System.Windows.Forms.RadioButton
    Friend WithEvents radioRackSpanCalculation1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkAssemblyRelation As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents groupOutputGeometricalParameters As System.Windows.Forms.GroupBox
    Friend WithEvents radioOutputGeometricalParameters2 As System.Windows.Forms.RadioButton
    Friend WithEvents radioOutputGeometricalParameters1 As System.Windows.Forms.RadioButton
End Class
End Namespace
