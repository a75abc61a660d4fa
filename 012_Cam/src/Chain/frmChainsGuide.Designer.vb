Namespace Chain
Partial Friend Class frmChainsGuide
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents groupDesignCriteria As System.Windows.Forms.GroupBox
	Friend WithEvents groupDesignMethod As System.Windows.Forms.GroupBox
	Friend WithEvents radioBasedOnTransRatio As System.Windows.Forms.RadioButton
	Friend WithEvents radioBasedOnSprocketTeeth As System.Windows.Forms.RadioButton
	Friend WithEvents radioCalculatePower As System.Windows.Forms.RadioButton
	Friend WithEvents radioCalculateTorque As System.Windows.Forms.RadioButton
	Friend WithEvents groupLoadCalculation As System.Windows.Forms.GroupBox
	Friend WithEvents radioCalculateSpeed As System.Windows.Forms.RadioButton
	Friend WithEvents groupNumberOfChainLinks As System.Windows.Forms.GroupBox
	Friend WithEvents radioEven As System.Windows.Forms.RadioButton
	Friend WithEvents radioOddEven As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents radioBasedOnNumChainLinks As System.Windows.Forms.RadioButton
	Friend WithEvents chkAssemblyRelation As System.Windows.Forms.CheckBox
	Friend WithEvents radioBasedOnCenDist As System.Windows.Forms.RadioButton
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.groupDesignCriteria = New System.Windows.Forms.GroupBox()
        Me.radioBasedOnNumChainLinks = New System.Windows.Forms.RadioButton()
        Me.radioBasedOnCenDist = New System.Windows.Forms.RadioButton()
        Me.groupDesignMethod = New System.Windows.Forms.GroupBox()
        Me.radioBasedOnTransRatio = New System.Windows.Forms.RadioButton()
        Me.radioBasedOnSprocketTeeth = New System.Windows.Forms.RadioButton()
        Me.groupLoadCalculation = New System.Windows.Forms.GroupBox()
        Me.radioCalculateSpeed = New System.Windows.Forms.RadioButton()
        Me.radioCalculatePower = New System.Windows.Forms.RadioButton()
        Me.radioCalculateTorque = New System.Windows.Forms.RadioButton()
        Me.groupNumberOfChainLinks = New System.Windows.Forms.GroupBox()
        Me.radioEven = New System.Windows.Forms.RadioButton()
        Me.radioOddEven = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.chkAssemblyRelation = New System.Windows.Forms.CheckBox()
        Me.groupDesignCriteria.SuspendLayout()
        Me.groupDesignMethod.SuspendLayout()
        Me.groupLoadCalculation.SuspendLayout()
        Me.groupNumberOfChainLinks.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupDesignCriteria
        '
        Me.groupDesignCriteria.Controls.Add(Me.radioBasedOnNumChainLinks)
        Me.groupDesignCriteria.Controls.Add(Me.radioBasedOnCenDist)
        Me.groupDesignCriteria.Location = New System.Drawing.Point(8, 8)
        Me.groupDesignCriteria.Name = "groupDesignCriteria"
        Me.groupDesignCriteria.Size = New System.Drawing.Size(307, 96)
        Me.groupDesignCriteria.TabIndex = 0
        Me.groupDesignCriteria.TabStop = False
        Me.groupDesignCriteria.Text = "Design Criteria ***"
        Me.groupDesignCriteria.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioBasedOnNumChainLinks
        '
        Me.radioBasedOnNumChainLinks.Location = New System.Drawing.Point(10, 57)
        Me.radioBasedOnNumChainLinks.Name = "radioBasedOnNumChainLinks"
        Me.radioBasedOnNumChainLinks.Size = New System.Drawing.Size(291, 25)
        Me.radioBasedOnNumChainLinks.TabIndex = 1
        Me.radioBasedOnNumChainLinks.Text = "RadioBasedOnNumChainLinks"
        '
        'radioBasedOnCenDist
        '
        Me.radioBasedOnCenDist.Location = New System.Drawing.Point(10, 21)
        Me.radioBasedOnCenDist.Name = "radioBasedOnCenDist"
        Me.radioBasedOnCenDist.Size = New System.Drawing.Size(291, 25)
        Me.radioBasedOnCenDist.TabIndex = 0
        Me.radioBasedOnCenDist.Text = "RadioBasedOnCenDist"
        '
        'groupDesignMethod
        '
        Me.groupDesignMethod.Controls.Add(Me.radioBasedOnTransRatio)
        Me.groupDesignMethod.Controls.Add(Me.radioBasedOnSprocketTeeth)
        Me.groupDesignMethod.Location = New System.Drawing.Point(321, 8)
        Me.groupDesignMethod.Name = "groupDesignMethod"
        Me.groupDesignMethod.Size = New System.Drawing.Size(278, 96)
        Me.groupDesignMethod.TabIndex = 5
        Me.groupDesignMethod.TabStop = False
        Me.groupDesignMethod.Text = "Design Method ***"
        Me.groupDesignMethod.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioBasedOnTransRatio
        '
        Me.radioBasedOnTransRatio.Location = New System.Drawing.Point(10, 57)
        Me.radioBasedOnTransRatio.Name = "radioBasedOnTransRatio"
        Me.radioBasedOnTransRatio.Size = New System.Drawing.Size(262, 25)
        Me.radioBasedOnTransRatio.TabIndex = 6
        Me.radioBasedOnTransRatio.Text = "radioBasedOnTransRatio"
        '
        'radioBasedOnSprocketTeeth
        '
        Me.radioBasedOnSprocketTeeth.Location = New System.Drawing.Point(10, 21)
        Me.radioBasedOnSprocketTeeth.Name = "radioBasedOnSprocketTeeth"
        Me.radioBasedOnSprocketTeeth.Size = New System.Drawing.Size(262, 25)
        Me.radioBasedOnSprocketTeeth.TabIndex = 5
        Me.radioBasedOnSprocketTeeth.Text = "radioBasedOnSprocketTeeth"
        '
        'groupLoadCalculation
        '
        Me.groupLoadCalculation.Controls.Add(Me.radioCalculateSpeed)
        Me.groupLoadCalculation.Controls.Add(Me.radioCalculatePower)
        Me.groupLoadCalculation.Controls.Add(Me.radioCalculateTorque)
        Me.groupLoadCalculation.Location = New System.Drawing.Point(8, 112)
        Me.groupLoadCalculation.Name = "groupLoadCalculation"
        Me.groupLoadCalculation.Size = New System.Drawing.Size(307, 136)
        Me.groupLoadCalculation.TabIndex = 2
        Me.groupLoadCalculation.TabStop = False
        Me.groupLoadCalculation.Text = "Load Calculation ***"
        Me.groupLoadCalculation.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioCalculateSpeed
        '
        Me.radioCalculateSpeed.Location = New System.Drawing.Point(10, 93)
        Me.radioCalculateSpeed.Name = "radioCalculateSpeed"
        Me.radioCalculateSpeed.Size = New System.Drawing.Size(291, 25)
        Me.radioCalculateSpeed.TabIndex = 4
        Me.radioCalculateSpeed.Text = "radioCalculateSpeed"
        '
        'radioCalculatePower
        '
        Me.radioCalculatePower.Location = New System.Drawing.Point(10, 57)
        Me.radioCalculatePower.Name = "radioCalculatePower"
        Me.radioCalculatePower.Size = New System.Drawing.Size(291, 25)
        Me.radioCalculatePower.TabIndex = 3
        Me.radioCalculatePower.Text = "radioCalculatePower"
        '
        'radioCalculateTorque
        '
        Me.radioCalculateTorque.Location = New System.Drawing.Point(10, 21)
        Me.radioCalculateTorque.Name = "radioCalculateTorque"
        Me.radioCalculateTorque.Size = New System.Drawing.Size(291, 25)
        Me.radioCalculateTorque.TabIndex = 2
        Me.radioCalculateTorque.Text = "radioCalculateTorque"
        '
        'groupNumberOfChainLinks
        '
        Me.groupNumberOfChainLinks.Controls.Add(Me.radioEven)
        Me.groupNumberOfChainLinks.Controls.Add(Me.radioOddEven)
        Me.groupNumberOfChainLinks.Location = New System.Drawing.Point(321, 112)
        Me.groupNumberOfChainLinks.Name = "groupNumberOfChainLinks"
        Me.groupNumberOfChainLinks.Size = New System.Drawing.Size(278, 136)
        Me.groupNumberOfChainLinks.TabIndex = 7
        Me.groupNumberOfChainLinks.TabStop = False
        Me.groupNumberOfChainLinks.Text = "Number of Chain Links ***"
        Me.groupNumberOfChainLinks.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'radioEven
        '
        Me.radioEven.Location = New System.Drawing.Point(10, 57)
        Me.radioEven.Name = "radioEven"
        Me.radioEven.Size = New System.Drawing.Size(262, 25)
        Me.radioEven.TabIndex = 8
        Me.radioEven.Text = "radioOnly Even"
        '
        'radioOddEven
        '
        Me.radioOddEven.Location = New System.Drawing.Point(10, 21)
        Me.radioOddEven.Name = "radioOddEven"
        Me.radioOddEven.Size = New System.Drawing.Size(262, 25)
        Me.radioOddEven.TabIndex = 7
        Me.radioOddEven.Text = "radioOddOrEven"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(429, 266)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 25)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "btnOK"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(517, 266)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = "btnHelp"
        '
        'chkAssemblyRelation
        '
        Me.chkAssemblyRelation.Location = New System.Drawing.Point(12, 254)
        Me.chkAssemblyRelation.Name = "chkAssemblyRelation"
        Me.chkAssemblyRelation.Size = New System.Drawing.Size(411, 50)
        Me.chkAssemblyRelation.TabIndex = 9
        Me.chkAssemblyRelation.Text = "CheckBox1"
        Me.chkAssemblyRelation.UseVisualStyleBackColor = True
        '
        'frmChainsGuide
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 308)
        Me.Controls.Add(Me.chkAssemblyRelation)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.groupNumberOfChainLinks)
        Me.Controls.Add(Me.groupLoadCalculation)
        Me.Controls.Add(Me.groupDesignMethod)
        Me.Controls.Add(Me.groupDesignCriteria)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChainsGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmChainsGuide"
        Me.groupDesignCriteria.ResumeLayout(False)
        Me.groupDesignMethod.ResumeLayout(False)
        Me.groupLoadCalculation.ResumeLayout(False)
        Me.groupNumberOfChainLinks.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
