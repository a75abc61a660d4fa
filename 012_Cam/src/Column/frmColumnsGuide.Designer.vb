Namespace Column
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColumnsGuide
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents optDesignCriteria2 As System.Windows.Forms.RadioButton
    Friend WithEvents optDesignCriteria1 As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optDesignCriteria2 = New System.Windows.Forms.RadioButton()
        Me.optDesignCriteria1 = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optDesignCriteria2)
        Me.GroupBox1.Controls.Add(Me.optDesignCriteria1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(389, 104)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "groupDesignCriteria"
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'optDesignCriteria2
        '
        Me.optDesignCriteria2.Location = New System.Drawing.Point(16, 63)
        Me.optDesignCriteria2.Name = "optDesignCriteria2"
        Me.optDesignCriteria2.Size = New System.Drawing.Size(265, 30)
        Me.optDesignCriteria2.TabIndex = 1
        Me.optDesignCriteria2.Tag = "2"
        Me.optDesignCriteria2.Text = "optDesignCriteria2"
        '
        'optDesignCriteria1
        '
        Me.optDesignCriteria1.Location = New System.Drawing.Point(16, 26)
        Me.optDesignCriteria1.Name = "optDesignCriteria1"
        Me.optDesignCriteria1.Size = New System.Drawing.Size(265, 30)
        Me.optDesignCriteria1.TabIndex = 0
        Me.optDesignCriteria1.Tag = "1"
        Me.optDesignCriteria1.Text = "optDesignCriteria1"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(238, 128)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "btnOK"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(323, 128)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "btnHelp"
        '
        'frmColumnsGuide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 158)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColumnsGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmColumnsGuide"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
