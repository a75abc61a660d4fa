Namespace CompressionSpring
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompressionSpringGuide
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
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
    Public WithEvents btnHelp As System.Windows.Forms.Button
    Public WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents frmLoading As System.Windows.Forms.GroupBox
    Public WithEvents chkBuckleCheck As System.Windows.Forms.CheckBox
    Public WithEvents optionLoading_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionLoading_0 As System.Windows.Forms.RadioButton
    Friend WithEvents frmDesignCriteria As System.Windows.Forms.GroupBox
    Public WithEvents optionDesignCriteria_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionDesignCriteria_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionDesignCriteria_2 As System.Windows.Forms.RadioButton
    Friend WithEvents frmDiameter As System.Windows.Forms.GroupBox
    Public WithEvents optionDiameter_2 As System.Windows.Forms.RadioButton
    Public WithEvents optionDiameter_1 As System.Windows.Forms.RadioButton
    Friend WithEvents frmSpringConstraints As System.Windows.Forms.GroupBox
    Friend WithEvents frmSpringDimensions As System.Windows.Forms.GroupBox
    Public WithEvents optionSpringConstraint_2 As System.Windows.Forms.RadioButton
    Public WithEvents optionSpringConstraint_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionSpringConstraint_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionSpringDimensions_1 As System.Windows.Forms.RadioButton
    Public WithEvents optionSpringDimensions_0 As System.Windows.Forms.RadioButton
    Public WithEvents optionDiameter_0 As System.Windows.Forms.RadioButton
#End Region 


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.frmLoading = New System.Windows.Forms.GroupBox
        Me.chkBuckleCheck = New System.Windows.Forms.CheckBox
        Me.optionLoading_1 = New System.Windows.Forms.RadioButton
        Me.optionLoading_0 = New System.Windows.Forms.RadioButton
        Me.frmDesignCriteria = New System.Windows.Forms.GroupBox
        Me.optionDesignCriteria_0 = New System.Windows.Forms.RadioButton
        Me.optionDesignCriteria_1 = New System.Windows.Forms.RadioButton
        Me.optionDesignCriteria_2 = New System.Windows.Forms.RadioButton
        Me.frmDiameter = New System.Windows.Forms.GroupBox
        Me.optionDiameter_2 = New System.Windows.Forms.RadioButton
        Me.optionDiameter_1 = New System.Windows.Forms.RadioButton
        Me.optionDiameter_0 = New System.Windows.Forms.RadioButton
        Me.frmSpringConstraints = New System.Windows.Forms.GroupBox
        Me.optionSpringConstraint_2 = New System.Windows.Forms.RadioButton
        Me.optionSpringConstraint_1 = New System.Windows.Forms.RadioButton
        Me.optionSpringConstraint_0 = New System.Windows.Forms.RadioButton
        Me.frmSpringDimensions = New System.Windows.Forms.GroupBox
        Me.optionSpringDimensions_1 = New System.Windows.Forms.RadioButton
        Me.optionSpringDimensions_0 = New System.Windows.Forms.RadioButton
        Me.frmLoading.SuspendLayout()
        Me.frmDesignCriteria.SuspendLayout()
        Me.frmDiameter.SuspendLayout()
        Me.frmSpringConstraints.SuspendLayout()
        Me.frmSpringDimensions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(577, 355)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 15
        Me.btnHelp.Text = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(492, 355)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 14
        Me.btnOk.Text = "btnOk"
        '
        'frmLoading
        '
        Me.frmLoading.Controls.Add(Me.chkBuckleCheck)
        Me.frmLoading.Controls.Add(Me.optionLoading_1)
        Me.frmLoading.Controls.Add(Me.optionLoading_0)
        Me.frmLoading.Location = New System.Drawing.Point(5, 5)
        Me.frmLoading.Name = "frmLoading"
        Me.frmLoading.Size = New System.Drawing.Size(263, 123)
        Me.frmLoading.TabIndex = 0
        Me.frmLoading.TabStop = False
        Me.frmLoading.Text = "frmLoading"
        Me.frmLoading.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'chkBuckleCheck
        '
        Me.chkBuckleCheck.Location = New System.Drawing.Point(11, 79)
        Me.chkBuckleCheck.Name = "chkBuckleCheck"
        Me.chkBuckleCheck.Size = New System.Drawing.Size(250, 30)
        Me.chkBuckleCheck.TabIndex = 2
        Me.chkBuckleCheck.Text = "Buckle check for guided mounting"
        '
        'optionLoading_1
        '
        Me.optionLoading_1.Location = New System.Drawing.Point(11, 50)
        Me.optionLoading_1.Name = "optionLoading_1"
        Me.optionLoading_1.Size = New System.Drawing.Size(250, 30)
        Me.optionLoading_1.TabIndex = 1
        Me.optionLoading_1.TabStop = True
        Me.optionLoading_1.Text = "Fatigue loading"
        '
        'optionLoading_0
        '
        Me.optionLoading_0.Checked = True
        Me.optionLoading_0.Location = New System.Drawing.Point(11, 20)
        Me.optionLoading_0.Name = "optionLoading_0"
        Me.optionLoading_0.Size = New System.Drawing.Size(250, 30)
        Me.optionLoading_0.TabIndex = 0
        Me.optionLoading_0.TabStop = True
        Me.optionLoading_0.Text = "Static loading"
        '
        'frmDesignCriteria
        '
        Me.frmDesignCriteria.Controls.Add(Me.optionDesignCriteria_0)
        Me.frmDesignCriteria.Controls.Add(Me.optionDesignCriteria_1)
        Me.frmDesignCriteria.Controls.Add(Me.optionDesignCriteria_2)
        Me.frmDesignCriteria.Location = New System.Drawing.Point(274, 5)
        Me.frmDesignCriteria.Name = "frmDesignCriteria"
        Me.frmDesignCriteria.Size = New System.Drawing.Size(382, 123)
        Me.frmDesignCriteria.TabIndex = 3
        Me.frmDesignCriteria.TabStop = False
        Me.frmDesignCriteria.Text = "frmDesignCriteria"
        Me.frmDesignCriteria.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionDesignCriteria_0
        '
        Me.optionDesignCriteria_0.Checked = True
        Me.optionDesignCriteria_0.Location = New System.Drawing.Point(11, 20)
        Me.optionDesignCriteria_0.Name = "optionDesignCriteria_0"
        Me.optionDesignCriteria_0.Size = New System.Drawing.Size(365, 30)
        Me.optionDesignCriteria_0.TabIndex = 9
        Me.optionDesignCriteria_0.TabStop = True
        Me.optionDesignCriteria_0.Text = "New Design"
        '
        'optionDesignCriteria_1
        '
        Me.optionDesignCriteria_1.Location = New System.Drawing.Point(11, 50)
        Me.optionDesignCriteria_1.Name = "optionDesignCriteria_1"
        Me.optionDesignCriteria_1.Size = New System.Drawing.Size(365, 30)
        Me.optionDesignCriteria_1.TabIndex = 10
        Me.optionDesignCriteria_1.TabStop = True
        Me.optionDesignCriteria_1.Text = "Spring Testing"
        '
        'optionDesignCriteria_2
        '
        Me.optionDesignCriteria_2.Location = New System.Drawing.Point(11, 80)
        Me.optionDesignCriteria_2.Name = "optionDesignCriteria_2"
        Me.optionDesignCriteria_2.Size = New System.Drawing.Size(365, 30)
        Me.optionDesignCriteria_2.TabIndex = 11
        Me.optionDesignCriteria_2.TabStop = True
        Me.optionDesignCriteria_2.Text = "Force Analysis"
        '
        'frmDiameter
        '
        Me.frmDiameter.Controls.Add(Me.optionDiameter_2)
        Me.frmDiameter.Controls.Add(Me.optionDiameter_1)
        Me.frmDiameter.Controls.Add(Me.optionDiameter_0)
        Me.frmDiameter.Location = New System.Drawing.Point(5, 131)
        Me.frmDiameter.Name = "frmDiameter"
        Me.frmDiameter.Size = New System.Drawing.Size(263, 123)
        Me.frmDiameter.TabIndex = 1
        Me.frmDiameter.TabStop = False
        Me.frmDiameter.Text = "frmDiameter"
        Me.frmDiameter.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionDiameter_2
        '
        Me.optionDiameter_2.Location = New System.Drawing.Point(11, 86)
        Me.optionDiameter_2.Name = "optionDiameter_2"
        Me.optionDiameter_2.Size = New System.Drawing.Size(250, 30)
        Me.optionDiameter_2.TabIndex = 5
        Me.optionDiameter_2.TabStop = True
        Me.optionDiameter_2.Text = "Inside diameter given"
        '
        'optionDiameter_1
        '
        Me.optionDiameter_1.Location = New System.Drawing.Point(11, 50)
        Me.optionDiameter_1.Name = "optionDiameter_1"
        Me.optionDiameter_1.Size = New System.Drawing.Size(250, 30)
        Me.optionDiameter_1.TabIndex = 4
        Me.optionDiameter_1.TabStop = True
        Me.optionDiameter_1.Text = "Mean diameter given"
        '
        'optionDiameter_0
        '
        Me.optionDiameter_0.Checked = True
        Me.optionDiameter_0.Location = New System.Drawing.Point(11, 16)
        Me.optionDiameter_0.Name = "optionDiameter_0"
        Me.optionDiameter_0.Size = New System.Drawing.Size(250, 30)
        Me.optionDiameter_0.TabIndex = 3
        Me.optionDiameter_0.TabStop = True
        Me.optionDiameter_0.Text = "Outer diameter given"
        '
        'frmSpringConstraints
        '
        Me.frmSpringConstraints.Controls.Add(Me.optionSpringConstraint_2)
        Me.frmSpringConstraints.Controls.Add(Me.optionSpringConstraint_1)
        Me.frmSpringConstraints.Controls.Add(Me.optionSpringConstraint_0)
        Me.frmSpringConstraints.Location = New System.Drawing.Point(5, 257)
        Me.frmSpringConstraints.Name = "frmSpringConstraints"
        Me.frmSpringConstraints.Size = New System.Drawing.Size(263, 123)
        Me.frmSpringConstraints.TabIndex = 2
        Me.frmSpringConstraints.TabStop = False
        Me.frmSpringConstraints.Text = "frmSpringConstraints"
        Me.frmSpringConstraints.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionSpringConstraint_2
        '
        Me.optionSpringConstraint_2.Location = New System.Drawing.Point(11, 87)
        Me.optionSpringConstraint_2.Name = "optionSpringConstraint_2"
        Me.optionSpringConstraint_2.Size = New System.Drawing.Size(250, 30)
        Me.optionSpringConstraint_2.TabIndex = 8
        Me.optionSpringConstraint_2.Text = "Radio 1"
        '
        'optionSpringConstraint_1
        '
        Me.optionSpringConstraint_1.Location = New System.Drawing.Point(11, 55)
        Me.optionSpringConstraint_1.Name = "optionSpringConstraint_1"
        Me.optionSpringConstraint_1.Size = New System.Drawing.Size(250, 30)
        Me.optionSpringConstraint_1.TabIndex = 7
        Me.optionSpringConstraint_1.Text = "Radio 1"
        '
        'optionSpringConstraint_0
        '
        Me.optionSpringConstraint_0.Location = New System.Drawing.Point(11, 20)
        Me.optionSpringConstraint_0.Name = "optionSpringConstraint_0"
        Me.optionSpringConstraint_0.Size = New System.Drawing.Size(250, 30)
        Me.optionSpringConstraint_0.TabIndex = 6
        Me.optionSpringConstraint_0.Text = "Radio 1"
        '
        'frmSpringDimensions
        '
        Me.frmSpringDimensions.Controls.Add(Me.optionSpringDimensions_1)
        Me.frmSpringDimensions.Controls.Add(Me.optionSpringDimensions_0)
        Me.frmSpringDimensions.Location = New System.Drawing.Point(274, 131)
        Me.frmSpringDimensions.Name = "frmSpringDimensions"
        Me.frmSpringDimensions.Size = New System.Drawing.Size(382, 123)
        Me.frmSpringDimensions.TabIndex = 4
        Me.frmSpringDimensions.TabStop = False
        Me.frmSpringDimensions.Text = "frmSpringDimensions"
        Me.frmSpringDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionSpringDimensions_1
        '
        Me.optionSpringDimensions_1.Location = New System.Drawing.Point(11, 52)
        Me.optionSpringDimensions_1.Name = "optionSpringDimensions_1"
        Me.optionSpringDimensions_1.Size = New System.Drawing.Size(365, 35)
        Me.optionSpringDimensions_1.TabIndex = 13
        Me.optionSpringDimensions_1.TabStop = True
        Me.optionSpringDimensions_1.Text = "Mean diameter given"
        '
        'optionSpringDimensions_0
        '
        Me.optionSpringDimensions_0.Checked = True
        Me.optionSpringDimensions_0.Location = New System.Drawing.Point(11, 20)
        Me.optionSpringDimensions_0.Name = "optionSpringDimensions_0"
        Me.optionSpringDimensions_0.Size = New System.Drawing.Size(365, 30)
        Me.optionSpringDimensions_0.TabIndex = 12
        Me.optionSpringDimensions_0.TabStop = True
        Me.optionSpringDimensions_0.Text = "Outer diameter given"
        '
        'frmCompressionSpringGuide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(664, 386)
        Me.Controls.Add(Me.frmSpringDimensions)
        Me.Controls.Add(Me.frmSpringConstraints)
        Me.Controls.Add(Me.frmDiameter)
        Me.Controls.Add(Me.frmDesignCriteria)
        Me.Controls.Add(Me.frmLoading)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompressionSpringGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "guide"
        Me.frmLoading.ResumeLayout(False)
        Me.frmDesignCriteria.ResumeLayout(False)
        Me.frmDiameter.ResumeLayout(False)
        Me.frmSpringConstraints.ResumeLayout(False)
        Me.frmSpringDimensions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
