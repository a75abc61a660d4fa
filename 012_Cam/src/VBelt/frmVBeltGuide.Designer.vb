Namespace VBelt
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVBeltGuide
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

    Friend WithEvents optionLoadCalculation3 As System.Windows.Forms.RadioButton
    Friend WithEvents optionLoadCalculation2 As System.Windows.Forms.RadioButton
    Friend WithEvents optionLoadCalculation1 As System.Windows.Forms.RadioButton
    Friend WithEvents groupLoadCalculation As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents groupDesignMethod As System.Windows.Forms.GroupBox
    Friend WithEvents optionDesignMethod1 As System.Windows.Forms.RadioButton
    Friend WithEvents optionDesignMethod2 As System.Windows.Forms.RadioButton
    Friend WithEvents optionDesignCriteria2 As System.Windows.Forms.RadioButton
    Friend WithEvents optionDesignCriteria1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkAssemblyRelation As CheckBox
    Friend WithEvents groupDesignCriteria As GroupBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupDesignMethod = New System.Windows.Forms.GroupBox()
        Me.optionDesignMethod2 = New System.Windows.Forms.RadioButton()
        Me.optionDesignMethod1 = New System.Windows.Forms.RadioButton()
        Me.groupLoadCalculation = New System.Windows.Forms.GroupBox()
        Me.optionLoadCalculation3 = New System.Windows.Forms.RadioButton()
        Me.optionLoadCalculation2 = New System.Windows.Forms.RadioButton()
        Me.optionLoadCalculation1 = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.optionDesignCriteria2 = New System.Windows.Forms.RadioButton()
        Me.optionDesignCriteria1 = New System.Windows.Forms.RadioButton()
        Me.groupDesignCriteria = New System.Windows.Forms.GroupBox()
        Me.chkAssemblyRelation = New System.Windows.Forms.CheckBox()
        Me.groupDesignMethod.SuspendLayout()
        Me.groupLoadCalculation.SuspendLayout()
        Me.groupDesignCriteria.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupDesignMethod
        '
        Me.groupDesignMethod.Controls.Add(Me.optionDesignMethod2)
        Me.groupDesignMethod.Controls.Add(Me.optionDesignMethod1)
        Me.groupDesignMethod.Location = New System.Drawing.Point(315, 9)
        Me.groupDesignMethod.Name = "groupDesignMethod"
        Me.groupDesignMethod.Size = New System.Drawing.Size(300, 94)
        Me.groupDesignMethod.TabIndex = 2
        Me.groupDesignMethod.TabStop = False
        Me.groupDesignMethod.Text = "groupDesignMethod"
        Me.groupDesignMethod.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionDesignMethod2
        '
        Me.optionDesignMethod2.Location = New System.Drawing.Point(10, 57)
        Me.optionDesignMethod2.Name = "optionDesignMethod2"
        Me.optionDesignMethod2.Size = New System.Drawing.Size(285, 30)
        Me.optionDesignMethod2.TabIndex = 6
        Me.optionDesignMethod2.Text = "RadioButton2"
        '
        'optionDesignMethod1
        '
        Me.optionDesignMethod1.Location = New System.Drawing.Point(10, 20)
        Me.optionDesignMethod1.Name = "optionDesignMethod1"
        Me.optionDesignMethod1.Size = New System.Drawing.Size(285, 30)
        Me.optionDesignMethod1.TabIndex = 5
        Me.optionDesignMethod1.Text = "RadioButton1"
        '
        'groupLoadCalculation
        '
        Me.groupLoadCalculation.Controls.Add(Me.optionLoadCalculation3)
        Me.groupLoadCalculation.Controls.Add(Me.optionLoadCalculation2)
        Me.groupLoadCalculation.Controls.Add(Me.optionLoadCalculation1)
        Me.groupLoadCalculation.Location = New System.Drawing.Point(8, 109)
        Me.groupLoadCalculation.Name = "groupLoadCalculation"
        Me.groupLoadCalculation.Size = New System.Drawing.Size(300, 120)
        Me.groupLoadCalculation.TabIndex = 1
        Me.groupLoadCalculation.TabStop = False
        Me.groupLoadCalculation.Text = "groupLoadCalculation"
        Me.groupLoadCalculation.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optionLoadCalculation3
        '
        Me.optionLoadCalculation3.Location = New System.Drawing.Point(11, 86)
        Me.optionLoadCalculation3.Name = "optionLoadCalculation3"
        Me.optionLoadCalculation3.Size = New System.Drawing.Size(285, 30)
        Me.optionLoadCalculation3.TabIndex = 4
        Me.optionLoadCalculation3.Text = "RadioButton3"
        '
        'optionLoadCalculation2
        '
        Me.optionLoadCalculation2.Location = New System.Drawing.Point(11, 54)
        Me.optionLoadCalculation2.Name = "optionLoadCalculation2"
        Me.optionLoadCalculation2.Size = New System.Drawing.Size(285, 30)
        Me.optionLoadCalculation2.TabIndex = 3
        Me.optionLoadCalculation2.Text = "RadioButton2"
        '
        'optionLoadCalculation1
        '
        Me.optionLoadCalculation1.Location = New System.Drawing.Point(11, 20)
        Me.optionLoadCalculation1.Name = "optionLoadCalculation1"
        Me.optionLoadCalculation1.Size = New System.Drawing.Size(285, 30)
        Me.optionLoadCalculation1.TabIndex = 2
        Me.optionLoadCalculation1.Text = "RadioButton1"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(451, 243)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 25)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "btnOK"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(536, 243)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 9
        Me.btnHelp.Text = "btnHelp"
        '
        'optionDesignCriteria2
        '
        Me.optionDesignCriteria2.Location = New System.Drawing.Point(11, 57)
        Me.optionDesignCriteria2.Name = "optionDesignCriteria2"
        Me.optionDesignCriteria2.Size = New System.Drawing.Size(285, 30)
        Me.optionDesignCriteria2.TabIndex = 1
        Me.optionDesignCriteria2.Text = "RadioButton2"
        '
        'optionDesignCriteria1
        '
        Me.optionDesignCriteria1.Location = New System.Drawing.Point(11, 20)
        Me.optionDesignCriteria1.Name = "optionDesignCriteria1"
        Me.optionDesignCriteria1.Size = New System.Drawing.Size(285, 30)
        Me.optionDesignCriteria1.TabIndex = 0
        Me.optionDesignCriteria1.Text = "RadioButton1"
        '
        'groupDesignCriteria
        '
        Me.groupDesignCriteria.Controls.Add(Me.optionDesignCriteria2)
        Me.groupDesignCriteria.Controls.Add(Me.optionDesignCriteria1)
        Me.groupDesignCriteria.Location = New System.Drawing.Point(8, 8)
        Me.groupDesignCriteria.Name = "groupDesignCriteria"
        Me.groupDesignCriteria.Size = New System.Drawing.Size(300, 95)
        Me.groupDesignCriteria.TabIndex = 0
        Me.groupDesignCriteria.TabStop = False
        Me.groupDesignCriteria.Text = "groupDesignCriteria"
        Me.groupDesignCriteria.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'chkAssemblyRelation
        '
        Me.chkAssemblyRelation.Location = New System.Drawing.Point(19, 231)
        Me.chkAssemblyRelation.Name = "chkAssemblyRelation"
        Me.chkAssemblyRelation.Size = New System.Drawing.Size(411, 50)
        Me.chkAssemblyRelation.TabIndex = 7
        Me.chkAssemblyRelation.Text = "CheckBox1"
        Me.chkAssemblyRelation.UseVisualStyleBackColor = True
        '
        'frmVBeltGuide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(622, 294)
        Me.Controls.Add(Me.chkAssemblyRelation)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.groupDesignMethod)
        Me.Controls.Add(Me.groupLoadCalculation)
        Me.Controls.Add(Me.groupDesignCriteria)
        Me.Controls.Add(Me.btnHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVBeltGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmVBeltGuide"
        Me.groupDesignMethod.ResumeLayout(False)
        Me.groupLoadCalculation.ResumeLayout(False)
        Me.groupDesignCriteria.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
