<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorrectionMethods
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GRB3 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtOpt3_X2 = New System.Windows.Forms.TextBox()
        Me.txtOpt3_X1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GRB4 = New System.Windows.Forms.GroupBox()
        Me.txtPercentage = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtOpt4_X1 = New System.Windows.Forms.TextBox()
        Me.txtOpt4_X2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTotalCor = New System.Windows.Forms.TextBox()
        Me.cboCorrMethods = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GRB1 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtOpt1_X2 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtOpt1_X1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GRB2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtOpt2_X1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtOpt2_X2 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btn_Apply = New System.Windows.Forms.Button()
        Me.chkBacklash = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GRB3.SuspendLayout()
        Me.GRB4.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB1.SuspendLayout()
        Me.GRB2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GRB3
        '
        Me.GRB3.Controls.Add(Me.Label17)
        Me.GRB3.Controls.Add(Me.Label16)
        Me.GRB3.Controls.Add(Me.Label3)
        Me.GRB3.Controls.Add(Me.txtOpt3_X2)
        Me.GRB3.Controls.Add(Me.txtOpt3_X1)
        Me.GRB3.Controls.Add(Me.Label2)
        Me.GRB3.Location = New System.Drawing.Point(6, 456)
        Me.GRB3.Name = "GRB3"
        Me.GRB3.Size = New System.Drawing.Size(351, 138)
        Me.GRB3.TabIndex = 0
        Me.GRB3.TabStop = False
        Me.GRB3.Text = "Set X1"
        Me.GRB3.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(289, 70)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(26, 13)
        Me.Label17.TabIndex = 17
        Me.Label17.Text = "Unit"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(289, 44)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(26, 13)
        Me.Label16.TabIndex = 18
        Me.Label16.Text = "Unit"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "X2"
        '
        'txtOpt3_X2
        '
        Me.txtOpt3_X2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpt3_X2.Location = New System.Drawing.Point(222, 68)
        Me.txtOpt3_X2.Name = "txtOpt3_X2"
        Me.txtOpt3_X2.ReadOnly = True
        Me.txtOpt3_X2.Size = New System.Drawing.Size(61, 13)
        Me.txtOpt3_X2.TabIndex = 6
        Me.txtOpt3_X2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOpt3_X1
        '
        Me.txtOpt3_X1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOpt3_X1.Location = New System.Drawing.Point(222, 42)
        Me.txtOpt3_X1.Name = "txtOpt3_X1"
        Me.txtOpt3_X1.Size = New System.Drawing.Size(61, 20)
        Me.txtOpt3_X1.TabIndex = 5
        Me.txtOpt3_X1.Text = "0"
        Me.txtOpt3_X1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "X1"
        '
        'GRB4
        '
        Me.GRB4.Controls.Add(Me.txtPercentage)
        Me.GRB4.Controls.Add(Me.Label19)
        Me.GRB4.Controls.Add(Me.Label18)
        Me.GRB4.Controls.Add(Me.Label4)
        Me.GRB4.Controls.Add(Me.txtOpt4_X1)
        Me.GRB4.Controls.Add(Me.txtOpt4_X2)
        Me.GRB4.Controls.Add(Me.Label5)
        Me.GRB4.Controls.Add(Me.TrackBar1)
        Me.GRB4.Location = New System.Drawing.Point(12, 628)
        Me.GRB4.Name = "GRB4"
        Me.GRB4.Size = New System.Drawing.Size(345, 138)
        Me.GRB4.TabIndex = 1
        Me.GRB4.TabStop = False
        Me.GRB4.Text = "Percentage"
        Me.GRB4.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtPercentage
        '
        Me.txtPercentage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPercentage.Location = New System.Drawing.Point(226, 0)
        Me.txtPercentage.Name = "txtPercentage"
        Me.txtPercentage.Size = New System.Drawing.Size(51, 20)
        Me.txtPercentage.TabIndex = 12
        Me.txtPercentage.Text = "0"
        Me.txtPercentage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(283, 97)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(26, 13)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Unit"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(283, 69)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(26, 13)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "Unit"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(31, 101)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(20, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "X2"
        '
        'txtOpt4_X1
        '
        Me.txtOpt4_X1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpt4_X1.Location = New System.Drawing.Point(216, 67)
        Me.txtOpt4_X1.Name = "txtOpt4_X1"
        Me.txtOpt4_X1.ReadOnly = True
        Me.txtOpt4_X1.Size = New System.Drawing.Size(61, 13)
        Me.txtOpt4_X1.TabIndex = 10
        Me.txtOpt4_X1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOpt4_X2
        '
        Me.txtOpt4_X2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpt4_X2.Location = New System.Drawing.Point(216, 97)
        Me.txtOpt4_X2.Name = "txtOpt4_X2"
        Me.txtOpt4_X2.ReadOnly = True
        Me.txtOpt4_X2.Size = New System.Drawing.Size(61, 13)
        Me.txtOpt4_X2.TabIndex = 9
        Me.txtOpt4_X2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(31, 69)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(20, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "X1"
        '
        'TrackBar1
        '
        Me.TrackBar1.LargeChange = 0
        Me.TrackBar1.Location = New System.Drawing.Point(4, 23)
        Me.TrackBar1.Maximum = 1000000
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(200, 45)
        Me.TrackBar1.TabIndex = 0
        Me.TrackBar1.TickFrequency = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Total Correction"
        '
        'txtTotalCor
        '
        Me.txtTotalCor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtTotalCor.Location = New System.Drawing.Point(252, 42)
        Me.txtTotalCor.Name = "txtTotalCor"
        Me.txtTotalCor.ReadOnly = True
        Me.txtTotalCor.Size = New System.Drawing.Size(61, 13)
        Me.txtTotalCor.TabIndex = 3
        Me.txtTotalCor.Text = "0"
        Me.txtTotalCor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboCorrMethods
        '
        Me.cboCorrMethods.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCorrMethods.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboCorrMethods.FormattingEnabled = True
        Me.cboCorrMethods.Location = New System.Drawing.Point(187, 9)
        Me.cboCorrMethods.Name = "cboCorrMethods"
        Me.cboCorrMethods.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cboCorrMethods.Size = New System.Drawing.Size(170, 21)
        Me.cboCorrMethods.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(1, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(182, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Correction Methods"
        '
        'GRB1
        '
        Me.GRB1.Controls.Add(Me.Label12)
        Me.GRB1.Controls.Add(Me.Label7)
        Me.GRB1.Controls.Add(Me.txtOpt1_X2)
        Me.GRB1.Controls.Add(Me.Label13)
        Me.GRB1.Controls.Add(Me.txtOpt1_X1)
        Me.GRB1.Controls.Add(Me.Label8)
        Me.GRB1.Location = New System.Drawing.Point(6, 73)
        Me.GRB1.Name = "GRB1"
        Me.GRB1.Size = New System.Drawing.Size(351, 138)
        Me.GRB1.TabIndex = 6
        Me.GRB1.TabStop = False
        Me.GRB1.Text = "X1 = 0"
        Me.GRB1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(289, 44)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Unit"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(29, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(20, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "X2"
        '
        'txtOpt1_X2
        '
        Me.txtOpt1_X2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpt1_X2.Location = New System.Drawing.Point(222, 70)
        Me.txtOpt1_X2.Name = "txtOpt1_X2"
        Me.txtOpt1_X2.ReadOnly = True
        Me.txtOpt1_X2.Size = New System.Drawing.Size(61, 13)
        Me.txtOpt1_X2.TabIndex = 6
        Me.txtOpt1_X2.Text = "0"
        Me.txtOpt1_X2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(289, 70)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(26, 13)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "Unit"
        '
        'txtOpt1_X1
        '
        Me.txtOpt1_X1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpt1_X1.Location = New System.Drawing.Point(222, 42)
        Me.txtOpt1_X1.Name = "txtOpt1_X1"
        Me.txtOpt1_X1.ReadOnly = True
        Me.txtOpt1_X1.Size = New System.Drawing.Size(61, 13)
        Me.txtOpt1_X1.TabIndex = 5
        Me.txtOpt1_X1.Text = "0"
        Me.txtOpt1_X1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(29, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(20, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "X1"
        '
        'GRB2
        '
        Me.GRB2.Controls.Add(Me.Label9)
        Me.GRB2.Controls.Add(Me.Label15)
        Me.GRB2.Controls.Add(Me.txtOpt2_X1)
        Me.GRB2.Controls.Add(Me.Label14)
        Me.GRB2.Controls.Add(Me.txtOpt2_X2)
        Me.GRB2.Controls.Add(Me.Label10)
        Me.GRB2.Location = New System.Drawing.Point(0, 300)
        Me.GRB2.Name = "GRB2"
        Me.GRB2.Size = New System.Drawing.Size(357, 138)
        Me.GRB2.TabIndex = 7
        Me.GRB2.TabStop = False
        Me.GRB2.Text = "Proportionate with Sizes"
        Me.GRB2.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(29, 70)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(20, 13)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "X2"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(295, 70)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(26, 13)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "Unit"
        '
        'txtOpt2_X1
        '
        Me.txtOpt2_X1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpt2_X1.Location = New System.Drawing.Point(228, 42)
        Me.txtOpt2_X1.Name = "txtOpt2_X1"
        Me.txtOpt2_X1.ReadOnly = True
        Me.txtOpt2_X1.Size = New System.Drawing.Size(61, 13)
        Me.txtOpt2_X1.TabIndex = 6
        Me.txtOpt2_X1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(295, 44)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(26, 13)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = "Unit"
        '
        'txtOpt2_X2
        '
        Me.txtOpt2_X2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpt2_X2.Location = New System.Drawing.Point(228, 68)
        Me.txtOpt2_X2.Name = "txtOpt2_X2"
        Me.txtOpt2_X2.ReadOnly = True
        Me.txtOpt2_X2.Size = New System.Drawing.Size(61, 13)
        Me.txtOpt2_X2.TabIndex = 5
        Me.txtOpt2_X2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(29, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(20, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "X1"
        '
        'btn_Apply
        '
        Me.btn_Apply.Location = New System.Drawing.Point(252, 217)
        Me.btn_Apply.Name = "btn_Apply"
        Me.btn_Apply.Size = New System.Drawing.Size(105, 23)
        Me.btn_Apply.TabIndex = 8
        Me.btn_Apply.Text = "btn_Apply"
        Me.btn_Apply.UseVisualStyleBackColor = True
        '
        'chkBacklash
        '
        Me.chkBacklash.Location = New System.Drawing.Point(8, 225)
        Me.chkBacklash.Name = "chkBacklash"
        Me.chkBacklash.Size = New System.Drawing.Size(182, 17)
        Me.chkBacklash.TabIndex = 9
        Me.chkBacklash.Text = "Backlash Calculations"
        Me.chkBacklash.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(327, 42)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Unit"
        '
        'frmCorrectionMethods
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(368, 256)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.chkBacklash)
        Me.Controls.Add(Me.btn_Apply)
        Me.Controls.Add(Me.GRB2)
        Me.Controls.Add(Me.GRB1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboCorrMethods)
        Me.Controls.Add(Me.GRB3)
        Me.Controls.Add(Me.txtTotalCor)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GRB4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCorrectionMethods"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Correction Methods"
        Me.GRB3.ResumeLayout(False)
        Me.GRB3.PerformLayout()
        Me.GRB4.ResumeLayout(False)
        Me.GRB4.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB1.ResumeLayout(False)
        Me.GRB1.PerformLayout()
        Me.GRB2.ResumeLayout(False)
        Me.GRB2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GRB3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOpt3_X2 As System.Windows.Forms.TextBox
    Friend WithEvents txtOpt3_X1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GRB4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTotalCor As System.Windows.Forms.TextBox
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtOpt4_X1 As System.Windows.Forms.TextBox
    Friend WithEvents txtOpt4_X2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPercentage As System.Windows.Forms.TextBox
    Friend WithEvents cboCorrMethods As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GRB1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtOpt1_X2 As System.Windows.Forms.TextBox
    Friend WithEvents txtOpt1_X1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GRB2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtOpt2_X2 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btn_Apply As System.Windows.Forms.Button
    Friend WithEvents txtOpt2_X1 As System.Windows.Forms.TextBox
    Friend WithEvents chkBacklash As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
End Class
