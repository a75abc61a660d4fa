Namespace SpurGear
Partial Class frmSpurGearGuide
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
#End Region
    Public WithEvents btnOk As System.Windows.Forms.Button
    Public WithEvents frameGeometryParam As System.Windows.Forms.GroupBox
    Public WithEvents frameStrengthCal As System.Windows.Forms.GroupBox
    Public WithEvents frameTypeGear As System.Windows.Forms.GroupBox
    Public WithEvents frameLoadCal As System.Windows.Forms.GroupBox
    Public WithEvents btnHelp As System.Windows.Forms.Button
    Public WithEvents frameFacewidthValues As System.Windows.Forms.GroupBox
    Public WithEvents frameStrengthCal2 As System.Windows.Forms.GroupBox
    Public WithEvents optionGeometryParam_2 As System.Windows.Forms.RadioButton
    Public WithEvents optionGeometryParam_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionGeometryParam_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionStrengthCal_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionStrengthCal_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionTypeGear_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionTypeGear_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionLoadCal_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionLoadCal_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionLoadCal_2 As System.Windows.Forms.RadioButton
    Public WithEvents optionFacewidthValues_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionFacewidthValues_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionStrengthCal2_0 As System.Windows.Forms.RadioButton
    Friend WithEvents chkAssemblyRelation As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdvancedCalculations As System.Windows.Forms.CheckBox
    Public WithEvents optionStrengthCal2_1 As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.frameGeometryParam = New System.Windows.Forms.GroupBox()
        Me.optionGeometryParam_2 = New System.Windows.Forms.RadioButton()
        Me.optionGeometryParam_1 = New System.Windows.Forms.RadioButton()
        Me.optionGeometryParam_0 = New System.Windows.Forms.RadioButton()
        Me.frameStrengthCal = New System.Windows.Forms.GroupBox()
        Me.optionStrengthCal_1 = New System.Windows.Forms.RadioButton()
        Me.optionStrengthCal_0 = New System.Windows.Forms.RadioButton()
        Me.frameTypeGear = New System.Windows.Forms.GroupBox()
        Me.optionTypeGear_0 = New System.Windows.Forms.RadioButton()
        Me.optionTypeGear_1 = New System.Windows.Forms.RadioButton()
        Me.frameLoadCal = New System.Windows.Forms.GroupBox()
        Me.optionLoadCal_0 = New System.Windows.Forms.RadioButton()
        Me.optionLoadCal_1 = New System.Windows.Forms.RadioButton()
        Me.optionLoadCal_2 = New System.Windows.Forms.RadioButton()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.frameFacewidthValues = New System.Windows.Forms.GroupBox()
        Me.optionFacewidthValues_0 = New System.Windows.Forms.RadioButton()
        Me.optionFacewidthValues_1 = New System.Windows.Forms.RadioButton()
        Me.frameStrengthCal2 = New System.Windows.Forms.GroupBox()
        Me.optionStrengthCal2_0 = New System.Windows.Forms.RadioButton()
        Me.optionStrengthCal2_1 = New System.Windows.Forms.RadioButton()
        Me.chkAssemblyRelation = New System.Windows.Forms.CheckBox()
        Me.chkAdvancedCalculations = New System.Windows.Forms.CheckBox()
        Me.frameGeometryParam.SuspendLayout()
        Me.frameStrengthCal.SuspendLayout()
        Me.frameTypeGear.SuspendLayout()
        Me.frameLoadCal.SuspendLayout()
        Me.frameFacewidthValues.SuspendLayout()
        Me.frameStrengthCal2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Location = New System.Drawing.Point(530, 361)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 20
        Me.btnOk.Text = "0"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frameGeometryParam
        '
        Me.frameGeometryParam.Controls.Add(Me.optionGeometryParam_2)
        Me.frameGeometryParam.Controls.Add(Me.optionGeometryParam_1)
        Me.frameGeometryParam.Controls.Add(Me.optionGeometryParam_0)
        Me.frameGeometryParam.Location = New System.Drawing.Point(8, 102)
        Me.frameGeometryParam.Name = "frameGeometryParam"
        Me.frameGeometryParam.Size = New System.Drawing.Size(285, 120)
        Me.frameGeometryParam.TabIndex = 2
        Me.frameGeometryParam.TabStop = False
        Me.frameGeometryParam.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionGeometryParam_2
        '
        Me.optionGeometryParam_2.BackColor = System.Drawing.SystemColors.Control
        Me.optionGeometryParam_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionGeometryParam_2.Location = New System.Drawing.Point(16, 80)
        Me.optionGeometryParam_2.Name = "optionGeometryParam_2"
        Me.optionGeometryParam_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionGeometryParam_2.Size = New System.Drawing.Size(263, 25)
        Me.optionGeometryParam_2.TabIndex = 4
        Me.optionGeometryParam_2.TabStop = True
        Me.optionGeometryParam_2.Text = "Centre Distance"
        Me.optionGeometryParam_2.UseVisualStyleBackColor = False
        '
        'optionGeometryParam_1
        '
        Me.optionGeometryParam_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionGeometryParam_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionGeometryParam_1.Location = New System.Drawing.Point(16, 50)
        Me.optionGeometryParam_1.Name = "optionGeometryParam_1"
        Me.optionGeometryParam_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionGeometryParam_1.Size = New System.Drawing.Size(263, 25)
        Me.optionGeometryParam_1.TabIndex = 3
        Me.optionGeometryParam_1.TabStop = True
        Me.optionGeometryParam_1.Text = "Number of Teeth"
        Me.optionGeometryParam_1.UseVisualStyleBackColor = False
        '
        'optionGeometryParam_0
        '
        Me.optionGeometryParam_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionGeometryParam_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionGeometryParam_0.Location = New System.Drawing.Point(16, 20)
        Me.optionGeometryParam_0.Name = "optionGeometryParam_0"
        Me.optionGeometryParam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionGeometryParam_0.Size = New System.Drawing.Size(263, 25)
        Me.optionGeometryParam_0.TabIndex = 2
        Me.optionGeometryParam_0.TabStop = True
        Me.optionGeometryParam_0.Text = "Number of Teeth and Module"
        Me.optionGeometryParam_0.UseVisualStyleBackColor = False
        '
        'frameStrengthCal
        '
        Me.frameStrengthCal.Controls.Add(Me.optionStrengthCal_1)
        Me.frameStrengthCal.Controls.Add(Me.optionStrengthCal_0)
        Me.frameStrengthCal.Location = New System.Drawing.Point(8, 228)
        Me.frameStrengthCal.Name = "frameStrengthCal"
        Me.frameStrengthCal.Size = New System.Drawing.Size(285, 87)
        Me.frameStrengthCal.TabIndex = 5
        Me.frameStrengthCal.TabStop = False
        Me.frameStrengthCal.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionStrengthCal_1
        '
        Me.optionStrengthCal_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal_1.Location = New System.Drawing.Point(16, 50)
        Me.optionStrengthCal_1.Name = "optionStrengthCal_1"
        Me.optionStrengthCal_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal_1.Size = New System.Drawing.Size(263, 25)
        Me.optionStrengthCal_1.TabIndex = 6
        Me.optionStrengthCal_1.TabStop = True
        Me.optionStrengthCal_1.Text = "Advanced"
        Me.optionStrengthCal_1.UseVisualStyleBackColor = False
        '
        'optionStrengthCal_0
        '
        Me.optionStrengthCal_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal_0.Location = New System.Drawing.Point(16, 20)
        Me.optionStrengthCal_0.Name = "optionStrengthCal_0"
        Me.optionStrengthCal_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal_0.Size = New System.Drawing.Size(263, 25)
        Me.optionStrengthCal_0.TabIndex = 5
        Me.optionStrengthCal_0.TabStop = True
        Me.optionStrengthCal_0.Text = "Simple"
        Me.optionStrengthCal_0.UseVisualStyleBackColor = False
        '
        'frameTypeGear
        '
        Me.frameTypeGear.Controls.Add(Me.optionTypeGear_0)
        Me.frameTypeGear.Controls.Add(Me.optionTypeGear_1)
        Me.frameTypeGear.Location = New System.Drawing.Point(8, 8)
        Me.frameTypeGear.Name = "frameTypeGear"
        Me.frameTypeGear.Size = New System.Drawing.Size(285, 88)
        Me.frameTypeGear.TabIndex = 0
        Me.frameTypeGear.TabStop = False
        Me.frameTypeGear.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionTypeGear_0
        '
        Me.optionTypeGear_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionTypeGear_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionTypeGear_0.Location = New System.Drawing.Point(16, 20)
        Me.optionTypeGear_0.Name = "optionTypeGear_0"
        Me.optionTypeGear_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionTypeGear_0.Size = New System.Drawing.Size(263, 25)
        Me.optionTypeGear_0.TabIndex = 0
        Me.optionTypeGear_0.TabStop = True
        Me.optionTypeGear_0.Text = "External Gearing"
        Me.optionTypeGear_0.UseVisualStyleBackColor = False
        '
        'optionTypeGear_1
        '
        Me.optionTypeGear_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionTypeGear_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionTypeGear_1.Location = New System.Drawing.Point(16, 50)
        Me.optionTypeGear_1.Name = "optionTypeGear_1"
        Me.optionTypeGear_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionTypeGear_1.Size = New System.Drawing.Size(263, 19)
        Me.optionTypeGear_1.TabIndex = 1
        Me.optionTypeGear_1.TabStop = True
        Me.optionTypeGear_1.Text = "Internal Gearing"
        Me.optionTypeGear_1.UseVisualStyleBackColor = False
        '
        'frameLoadCal
        '
        Me.frameLoadCal.Controls.Add(Me.optionLoadCal_0)
        Me.frameLoadCal.Controls.Add(Me.optionLoadCal_1)
        Me.frameLoadCal.Controls.Add(Me.optionLoadCal_2)
        Me.frameLoadCal.Location = New System.Drawing.Point(311, 102)
        Me.frameLoadCal.Name = "frameLoadCal"
        Me.frameLoadCal.Size = New System.Drawing.Size(386, 120)
        Me.frameLoadCal.TabIndex = 9
        Me.frameLoadCal.TabStop = False
        Me.frameLoadCal.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionLoadCal_0
        '
        Me.optionLoadCal_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionLoadCal_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionLoadCal_0.Location = New System.Drawing.Point(16, 20)
        Me.optionLoadCal_0.Name = "optionLoadCal_0"
        Me.optionLoadCal_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionLoadCal_0.Size = New System.Drawing.Size(358, 25)
        Me.optionLoadCal_0.TabIndex = 9
        Me.optionLoadCal_0.TabStop = True
        Me.optionLoadCal_0.Text = "P1, n1 --> MK1"
        Me.optionLoadCal_0.UseVisualStyleBackColor = False
        '
        'optionLoadCal_1
        '
        Me.optionLoadCal_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionLoadCal_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionLoadCal_1.Location = New System.Drawing.Point(16, 50)
        Me.optionLoadCal_1.Name = "optionLoadCal_1"
        Me.optionLoadCal_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionLoadCal_1.Size = New System.Drawing.Size(358, 25)
        Me.optionLoadCal_1.TabIndex = 10
        Me.optionLoadCal_1.TabStop = True
        Me.optionLoadCal_1.Text = "MK1, n1 --> P1"
        Me.optionLoadCal_1.UseVisualStyleBackColor = False
        '
        'optionLoadCal_2
        '
        Me.optionLoadCal_2.BackColor = System.Drawing.SystemColors.Control
        Me.optionLoadCal_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionLoadCal_2.Location = New System.Drawing.Point(16, 80)
        Me.optionLoadCal_2.Name = "optionLoadCal_2"
        Me.optionLoadCal_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionLoadCal_2.Size = New System.Drawing.Size(358, 25)
        Me.optionLoadCal_2.TabIndex = 11
        Me.optionLoadCal_2.TabStop = True
        Me.optionLoadCal_2.Text = "P1, MK1 --> n1"
        Me.optionLoadCal_2.UseVisualStyleBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnHelp.Location = New System.Drawing.Point(618, 361)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 21
        Me.btnHelp.Text = "h"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frameFacewidthValues
        '
        Me.frameFacewidthValues.Controls.Add(Me.optionFacewidthValues_0)
        Me.frameFacewidthValues.Controls.Add(Me.optionFacewidthValues_1)
        Me.frameFacewidthValues.Location = New System.Drawing.Point(311, 228)
        Me.frameFacewidthValues.Name = "frameFacewidthValues"
        Me.frameFacewidthValues.Size = New System.Drawing.Size(386, 87)
        Me.frameFacewidthValues.TabIndex = 17
        Me.frameFacewidthValues.TabStop = False
        Me.frameFacewidthValues.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionFacewidthValues_0
        '
        Me.optionFacewidthValues_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionFacewidthValues_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionFacewidthValues_0.Location = New System.Drawing.Point(16, 20)
        Me.optionFacewidthValues_0.Name = "optionFacewidthValues_0"
        Me.optionFacewidthValues_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionFacewidthValues_0.Size = New System.Drawing.Size(358, 25)
        Me.optionFacewidthValues_0.TabIndex = 17
        Me.optionFacewidthValues_0.TabStop = True
        Me.optionFacewidthValues_0.Text = "User Values"
        Me.optionFacewidthValues_0.UseVisualStyleBackColor = False
        '
        'optionFacewidthValues_1
        '
        Me.optionFacewidthValues_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionFacewidthValues_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionFacewidthValues_1.Location = New System.Drawing.Point(16, 50)
        Me.optionFacewidthValues_1.Name = "optionFacewidthValues_1"
        Me.optionFacewidthValues_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionFacewidthValues_1.Size = New System.Drawing.Size(358, 25)
        Me.optionFacewidthValues_1.TabIndex = 18
        Me.optionFacewidthValues_1.TabStop = True
        Me.optionFacewidthValues_1.Text = "Designed"
        Me.optionFacewidthValues_1.UseVisualStyleBackColor = False
        '
        'frameStrengthCal2
        '
        Me.frameStrengthCal2.Controls.Add(Me.optionStrengthCal2_0)
        Me.frameStrengthCal2.Controls.Add(Me.optionStrengthCal2_1)
        Me.frameStrengthCal2.Location = New System.Drawing.Point(311, 8)
        Me.frameStrengthCal2.Name = "frameStrengthCal2"
        Me.frameStrengthCal2.Size = New System.Drawing.Size(386, 88)
        Me.frameStrengthCal2.TabIndex = 15
        Me.frameStrengthCal2.TabStop = False
        Me.frameStrengthCal2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionStrengthCal2_0
        '
        Me.optionStrengthCal2_0.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal2_0.Location = New System.Drawing.Point(16, 20)
        Me.optionStrengthCal2_0.Name = "optionStrengthCal2_0"
        Me.optionStrengthCal2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal2_0.Size = New System.Drawing.Size(358, 25)
        Me.optionStrengthCal2_0.TabIndex = 15
        Me.optionStrengthCal2_0.TabStop = True
        Me.optionStrengthCal2_0.Text = "Strength check calculation"
        Me.optionStrengthCal2_0.UseVisualStyleBackColor = False
        '
        'optionStrengthCal2_1
        '
        Me.optionStrengthCal2_1.BackColor = System.Drawing.SystemColors.Control
        Me.optionStrengthCal2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optionStrengthCal2_1.Location = New System.Drawing.Point(16, 50)
        Me.optionStrengthCal2_1.Name = "optionStrengthCal2_1"
        Me.optionStrengthCal2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optionStrengthCal2_1.Size = New System.Drawing.Size(358, 19)
        Me.optionStrengthCal2_1.TabIndex = 16
        Me.optionStrengthCal2_1.TabStop = True
        Me.optionStrengthCal2_1.Text = "Material values calculation"
        Me.optionStrengthCal2_1.UseVisualStyleBackColor = False
        '
        'chkAssemblyRelation
        '
        Me.chkAssemblyRelation.Location = New System.Drawing.Point(8, 358)
        Me.chkAssemblyRelation.Name = "chkAssemblyRelation"
        Me.chkAssemblyRelation.Size = New System.Drawing.Size(435, 33)
        Me.chkAssemblyRelation.TabIndex = 19
        Me.chkAssemblyRelation.Text = "CheckBox1"
        Me.chkAssemblyRelation.UseVisualStyleBackColor = True
        '
        'chkAdvancedCalculations
        '
        Me.chkAdvancedCalculations.Location = New System.Drawing.Point(8, 321)
        Me.chkAdvancedCalculations.Name = "chkAdvancedCalculations"
        Me.chkAdvancedCalculations.Size = New System.Drawing.Size(435, 33)
        Me.chkAdvancedCalculations.TabIndex = 22
        Me.chkAdvancedCalculations.Text = "Advanced Calculations"
        Me.chkAdvancedCalculations.UseVisualStyleBackColor = True
        '
        'frmSpurGearGuide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 403)
        Me.Controls.Add(Me.chkAdvancedCalculations)
        Me.Controls.Add(Me.chkAssemblyRelation)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.frameGeometryParam)
        Me.Controls.Add(Me.frameStrengthCal)
        Me.Controls.Add(Me.frameTypeGear)
        Me.Controls.Add(Me.frameLoadCal)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.frameFacewidthValues)
        Me.Controls.Add(Me.frameStrengthCal2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpurGearGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Design Parameters -Input Conditions"
        Me.frameGeometryParam.ResumeLayout(False)
        Me.frameStrengthCal.ResumeLayout(False)
        Me.frameTypeGear.ResumeLayout(False)
        Me.frameLoadCal.ResumeLayout(False)
        Me.frameFacewidthValues.ResumeLayout(False)
        Me.frameStrengthCal2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
