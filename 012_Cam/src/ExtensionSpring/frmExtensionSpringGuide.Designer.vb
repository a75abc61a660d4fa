Namespace ExtensionSpring
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmExtensionSpringGuide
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.frmSpringCondition = New System.Windows.Forms.GroupBox()
        Me.optionSpringCondition_1 = New System.Windows.Forms.RadioButton()
        Me.optionSpringCondition_0 = New System.Windows.Forms.RadioButton()
        Me.frmSpringDimensions = New System.Windows.Forms.GroupBox()
        Me.optionSpringDimensions_1 = New System.Windows.Forms.RadioButton()
        Me.optionSpringDimensions_0 = New System.Windows.Forms.RadioButton()
        Me.frmDesignCriteria = New System.Windows.Forms.GroupBox()
        Me.optionDesignCriteria_2 = New System.Windows.Forms.RadioButton()
        Me.optionDesignCriteria_1 = New System.Windows.Forms.RadioButton()
        Me.optionDesignCriteria_0 = New System.Windows.Forms.RadioButton()
        Me.frmDiameter = New System.Windows.Forms.GroupBox()
        Me.optionDiameter_2 = New System.Windows.Forms.RadioButton()
        Me.optionDiameter_1 = New System.Windows.Forms.RadioButton()
        Me.optionDiameter_0 = New System.Windows.Forms.RadioButton()
        Me.frmOutParameters = New System.Windows.Forms.GroupBox()
        Me.optionOutParameters_2 = New System.Windows.Forms.RadioButton()
        Me.optionOutParameters_1 = New System.Windows.Forms.RadioButton()
        Me.optionOutParameters_0 = New System.Windows.Forms.RadioButton()
        Me.frmDesignMethod = New System.Windows.Forms.GroupBox()
        Me.optionDesignMethod_4 = New System.Windows.Forms.RadioButton()
        Me.optionDesignMethod_3 = New System.Windows.Forms.RadioButton()
        Me.optionDesignMethod_2 = New System.Windows.Forms.RadioButton()
        Me.optionDesignMethod_1 = New System.Windows.Forms.RadioButton()
        Me.optionDesignMethod_0 = New System.Windows.Forms.RadioButton()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.frmSpringCondition.SuspendLayout()
        Me.frmSpringDimensions.SuspendLayout()
        Me.frmDesignCriteria.SuspendLayout()
        Me.frmDiameter.SuspendLayout()
        Me.frmOutParameters.SuspendLayout()
        Me.frmDesignMethod.SuspendLayout()
        Me.SuspendLayout()
        '
        'frmSpringCondition
        '
        Me.frmSpringCondition.Controls.Add(Me.optionSpringCondition_1)
        Me.frmSpringCondition.Controls.Add(Me.optionSpringCondition_0)
        Me.frmSpringCondition.Location = New System.Drawing.Point(5, 5)
        Me.frmSpringCondition.Name = "frmSpringCondition"
        Me.frmSpringCondition.Size = New System.Drawing.Size(263, 92)
        Me.frmSpringCondition.TabIndex = 0
        Me.frmSpringCondition.TabStop = False
        Me.frmSpringCondition.Text = "frmSpringCondition"
        Me.frmSpringCondition.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionSpringCondition_1
        '
        Me.optionSpringCondition_1.Location = New System.Drawing.Point(11, 50)
        Me.optionSpringCondition_1.Name = "optionSpringCondition_1"
        Me.optionSpringCondition_1.Size = New System.Drawing.Size(248, 30)
        Me.optionSpringCondition_1.TabIndex = 1
        Me.optionSpringCondition_1.TabStop = True
        Me.optionSpringCondition_1.Text = "RadioButton1 "
        '
        'optionSpringCondition_0
        '
        Me.optionSpringCondition_0.Location = New System.Drawing.Point(11, 20)
        Me.optionSpringCondition_0.Name = "optionSpringCondition_0"
        Me.optionSpringCondition_0.Size = New System.Drawing.Size(248, 30)
        Me.optionSpringCondition_0.TabIndex = 0
        Me.optionSpringCondition_0.TabStop = True
        Me.optionSpringCondition_0.Text = "RadioButton1 "
        '
        'frmSpringDimensions
        '
        Me.frmSpringDimensions.Controls.Add(Me.optionSpringDimensions_1)
        Me.frmSpringDimensions.Controls.Add(Me.optionSpringDimensions_0)
        Me.frmSpringDimensions.Location = New System.Drawing.Point(272, 5)
        Me.frmSpringDimensions.Name = "frmSpringDimensions"
        Me.frmSpringDimensions.Size = New System.Drawing.Size(385, 92)
        Me.frmSpringDimensions.TabIndex = 4
        Me.frmSpringDimensions.TabStop = False
        Me.frmSpringDimensions.Text = "frmSpringDimensions"
        Me.frmSpringDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionSpringDimensions_1
        '
        Me.optionSpringDimensions_1.Location = New System.Drawing.Point(11, 51)
        Me.optionSpringDimensions_1.Name = "optionSpringDimensions_1"
        Me.optionSpringDimensions_1.Size = New System.Drawing.Size(369, 37)
        Me.optionSpringDimensions_1.TabIndex = 12
        Me.optionSpringDimensions_1.TabStop = True
        Me.optionSpringDimensions_1.Text = "RadioButton1 "
        '
        'optionSpringDimensions_0
        '
        Me.optionSpringDimensions_0.Location = New System.Drawing.Point(11, 19)
        Me.optionSpringDimensions_0.Name = "optionSpringDimensions_0"
        Me.optionSpringDimensions_0.Size = New System.Drawing.Size(369, 30)
        Me.optionSpringDimensions_0.TabIndex = 11
        Me.optionSpringDimensions_0.TabStop = True
        Me.optionSpringDimensions_0.Text = "RadioButton1 "
        '
        'frmDesignCriteria
        '
        Me.frmDesignCriteria.Controls.Add(Me.optionDesignCriteria_2)
        Me.frmDesignCriteria.Controls.Add(Me.optionDesignCriteria_1)
        Me.frmDesignCriteria.Controls.Add(Me.optionDesignCriteria_0)
        Me.frmDesignCriteria.Location = New System.Drawing.Point(5, 99)
        Me.frmDesignCriteria.Name = "frmDesignCriteria"
        Me.frmDesignCriteria.Size = New System.Drawing.Size(263, 118)
        Me.frmDesignCriteria.TabIndex = 1
        Me.frmDesignCriteria.TabStop = False
        Me.frmDesignCriteria.Text = "frmDesignCriteria"
        Me.frmDesignCriteria.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionDesignCriteria_2
        '
        Me.optionDesignCriteria_2.Location = New System.Drawing.Point(11, 80)
        Me.optionDesignCriteria_2.Name = "optionDesignCriteria_2"
        Me.optionDesignCriteria_2.Size = New System.Drawing.Size(248, 30)
        Me.optionDesignCriteria_2.TabIndex = 4
        Me.optionDesignCriteria_2.TabStop = True
        Me.optionDesignCriteria_2.Text = "RadioButton1 "
        '
        'optionDesignCriteria_1
        '
        Me.optionDesignCriteria_1.Location = New System.Drawing.Point(11, 50)
        Me.optionDesignCriteria_1.Name = "optionDesignCriteria_1"
        Me.optionDesignCriteria_1.Size = New System.Drawing.Size(248, 30)
        Me.optionDesignCriteria_1.TabIndex = 3
        Me.optionDesignCriteria_1.TabStop = True
        Me.optionDesignCriteria_1.Text = "RadioButton1 "
        '
        'optionDesignCriteria_0
        '
        Me.optionDesignCriteria_0.Location = New System.Drawing.Point(11, 20)
        Me.optionDesignCriteria_0.Name = "optionDesignCriteria_0"
        Me.optionDesignCriteria_0.Size = New System.Drawing.Size(248, 30)
        Me.optionDesignCriteria_0.TabIndex = 2
        Me.optionDesignCriteria_0.TabStop = True
        Me.optionDesignCriteria_0.Text = "RadioButton1 "
        '
        'frmDiameter
        '
        Me.frmDiameter.Controls.Add(Me.optionDiameter_2)
        Me.frmDiameter.Controls.Add(Me.optionDiameter_1)
        Me.frmDiameter.Controls.Add(Me.optionDiameter_0)
        Me.frmDiameter.Location = New System.Drawing.Point(5, 219)
        Me.frmDiameter.Name = "frmDiameter"
        Me.frmDiameter.Size = New System.Drawing.Size(263, 118)
        Me.frmDiameter.TabIndex = 2
        Me.frmDiameter.TabStop = False
        Me.frmDiameter.Text = "frmDiameter"
        Me.frmDiameter.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionDiameter_2
        '
        Me.optionDiameter_2.Location = New System.Drawing.Point(11, 80)
        Me.optionDiameter_2.Name = "optionDiameter_2"
        Me.optionDiameter_2.Size = New System.Drawing.Size(248, 30)
        Me.optionDiameter_2.TabIndex = 7
        Me.optionDiameter_2.TabStop = True
        Me.optionDiameter_2.Text = "RadioButton1 "
        '
        'optionDiameter_1
        '
        Me.optionDiameter_1.Location = New System.Drawing.Point(11, 50)
        Me.optionDiameter_1.Name = "optionDiameter_1"
        Me.optionDiameter_1.Size = New System.Drawing.Size(248, 30)
        Me.optionDiameter_1.TabIndex = 6
        Me.optionDiameter_1.TabStop = True
        Me.optionDiameter_1.Text = "RadioButton1 "
        '
        'optionDiameter_0
        '
        Me.optionDiameter_0.Location = New System.Drawing.Point(11, 20)
        Me.optionDiameter_0.Name = "optionDiameter_0"
        Me.optionDiameter_0.Size = New System.Drawing.Size(248, 30)
        Me.optionDiameter_0.TabIndex = 5
        Me.optionDiameter_0.TabStop = True
        Me.optionDiameter_0.Text = "RadioButton1 "
        '
        'frmOutParameters
        '
        Me.frmOutParameters.Controls.Add(Me.optionOutParameters_2)
        Me.frmOutParameters.Controls.Add(Me.optionOutParameters_1)
        Me.frmOutParameters.Controls.Add(Me.optionOutParameters_0)
        Me.frmOutParameters.Location = New System.Drawing.Point(5, 339)
        Me.frmOutParameters.Name = "frmOutParameters"
        Me.frmOutParameters.Size = New System.Drawing.Size(263, 118)
        Me.frmOutParameters.TabIndex = 3
        Me.frmOutParameters.TabStop = False
        Me.frmOutParameters.Text = "frmOutParameters"
        Me.frmOutParameters.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionOutParameters_2
        '
        Me.optionOutParameters_2.Location = New System.Drawing.Point(11, 80)
        Me.optionOutParameters_2.Name = "optionOutParameters_2"
        Me.optionOutParameters_2.Size = New System.Drawing.Size(248, 30)
        Me.optionOutParameters_2.TabIndex = 10
        Me.optionOutParameters_2.TabStop = True
        Me.optionOutParameters_2.Text = "RadioButton1 "
        '
        'optionOutParameters_1
        '
        Me.optionOutParameters_1.Location = New System.Drawing.Point(11, 50)
        Me.optionOutParameters_1.Name = "optionOutParameters_1"
        Me.optionOutParameters_1.Size = New System.Drawing.Size(248, 30)
        Me.optionOutParameters_1.TabIndex = 9
        Me.optionOutParameters_1.TabStop = True
        Me.optionOutParameters_1.Text = "RadioButton1 "
        '
        'optionOutParameters_0
        '
        Me.optionOutParameters_0.Location = New System.Drawing.Point(11, 20)
        Me.optionOutParameters_0.Name = "optionOutParameters_0"
        Me.optionOutParameters_0.Size = New System.Drawing.Size(248, 30)
        Me.optionOutParameters_0.TabIndex = 8
        Me.optionOutParameters_0.TabStop = True
        Me.optionOutParameters_0.Text = "RadioButton1 "
        '
        'frmDesignMethod
        '
        Me.frmDesignMethod.Controls.Add(Me.optionDesignMethod_4)
        Me.frmDesignMethod.Controls.Add(Me.optionDesignMethod_3)
        Me.frmDesignMethod.Controls.Add(Me.optionDesignMethod_2)
        Me.frmDesignMethod.Controls.Add(Me.optionDesignMethod_1)
        Me.frmDesignMethod.Controls.Add(Me.optionDesignMethod_0)
        Me.frmDesignMethod.Location = New System.Drawing.Point(274, 99)
        Me.frmDesignMethod.Name = "frmDesignMethod"
        Me.frmDesignMethod.Size = New System.Drawing.Size(385, 187)
        Me.frmDesignMethod.TabIndex = 5
        Me.frmDesignMethod.TabStop = False
        Me.frmDesignMethod.Text = "GroupBox1"
        Me.frmDesignMethod.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionDesignMethod_4
        '
        Me.optionDesignMethod_4.Location = New System.Drawing.Point(11, 143)
        Me.optionDesignMethod_4.Name = "optionDesignMethod_4"
        Me.optionDesignMethod_4.Size = New System.Drawing.Size(369, 38)
        Me.optionDesignMethod_4.TabIndex = 17
        Me.optionDesignMethod_4.TabStop = True
        Me.optionDesignMethod_4.Text = "RadioButton1"
        '
        'optionDesignMethod_3
        '
        Me.optionDesignMethod_3.Location = New System.Drawing.Point(11, 110)
        Me.optionDesignMethod_3.Name = "optionDesignMethod_3"
        Me.optionDesignMethod_3.Size = New System.Drawing.Size(369, 30)
        Me.optionDesignMethod_3.TabIndex = 16
        Me.optionDesignMethod_3.TabStop = True
        Me.optionDesignMethod_3.Text = "RadioButton 1"
        '
        'optionDesignMethod_2
        '
        Me.optionDesignMethod_2.Location = New System.Drawing.Point(11, 80)
        Me.optionDesignMethod_2.Name = "optionDesignMethod_2"
        Me.optionDesignMethod_2.Size = New System.Drawing.Size(369, 30)
        Me.optionDesignMethod_2.TabIndex = 15
        Me.optionDesignMethod_2.TabStop = True
        Me.optionDesignMethod_2.Text = "RadioButton1 "
        '
        'optionDesignMethod_1
        '
        Me.optionDesignMethod_1.Location = New System.Drawing.Point(11, 50)
        Me.optionDesignMethod_1.Name = "optionDesignMethod_1"
        Me.optionDesignMethod_1.Size = New System.Drawing.Size(369, 30)
        Me.optionDesignMethod_1.TabIndex = 14
        Me.optionDesignMethod_1.TabStop = True
        Me.optionDesignMethod_1.Text = "RadioButton1 "
        '
        'optionDesignMethod_0
        '
        Me.optionDesignMethod_0.Location = New System.Drawing.Point(11, 20)
        Me.optionDesignMethod_0.Name = "optionDesignMethod_0"
        Me.optionDesignMethod_0.Size = New System.Drawing.Size(369, 30)
        Me.optionDesignMethod_0.TabIndex = 13
        Me.optionDesignMethod_0.TabStop = True
        Me.optionDesignMethod_0.Text = "RadioButton1 "
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(578, 432)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 19
        Me.btnHelp.Text = "btnHelp"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(493, 432)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 18
        Me.btnOk.Text = "btnOk "
        '
        'frmExtensionSpringGuide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 460)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.frmDesignMethod)
        Me.Controls.Add(Me.frmOutParameters)
        Me.Controls.Add(Me.frmDiameter)
        Me.Controls.Add(Me.frmDesignCriteria)
        Me.Controls.Add(Me.frmSpringDimensions)
        Me.Controls.Add(Me.frmSpringCondition)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExtensionSpringGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmExtensionSpringGuide"
        Me.frmSpringCondition.ResumeLayout(False)
        Me.frmSpringDimensions.ResumeLayout(False)
        Me.frmDesignCriteria.ResumeLayout(False)
        Me.frmDiameter.ResumeLayout(False)
        Me.frmOutParameters.ResumeLayout(False)
        Me.frmDesignMethod.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
	Friend WithEvents frmSpringCondition As System.Windows.Forms.GroupBox
	Friend WithEvents optionSpringCondition_0 As System.Windows.Forms.RadioButton
	Friend WithEvents optionSpringCondition_1 As System.Windows.Forms.RadioButton
	Friend WithEvents frmSpringDimensions As System.Windows.Forms.GroupBox
	Friend WithEvents optionSpringDimensions_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optionSpringDimensions_0 As System.Windows.Forms.RadioButton
	Friend WithEvents frmDesignCriteria As System.Windows.Forms.GroupBox
	Friend WithEvents optionDesignCriteria_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDesignCriteria_0 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDesignCriteria_2 As System.Windows.Forms.RadioButton
	Friend WithEvents frmDiameter As System.Windows.Forms.GroupBox
	Friend WithEvents optionDiameter_2 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDiameter_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDiameter_0 As System.Windows.Forms.RadioButton
	Friend WithEvents frmOutParameters As System.Windows.Forms.GroupBox
	Friend WithEvents optionOutParameters_2 As System.Windows.Forms.RadioButton
	Friend WithEvents optionOutParameters_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optionOutParameters_0 As System.Windows.Forms.RadioButton
	Friend WithEvents frmDesignMethod As System.Windows.Forms.GroupBox
	Friend WithEvents optionDesignMethod_4 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDesignMethod_3 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDesignMethod_2 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDesignMethod_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optionDesignMethod_0 As System.Windows.Forms.RadioButton
	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents btnOk As System.Windows.Forms.Button
#End Region
End Class
End Namespace
