<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFinalizeResult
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
        Me.btn_Apply = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Cmb_TeethType = New System.Windows.Forms.ComboBox()
        Me.lblUniModule = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblUniPreAng = New System.Windows.Forms.Label()
        Me.txt_CD = New System.Windows.Forms.TextBox()
        Me.lblUnitCD = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblUniHexAng = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_PressureAngle = New System.Windows.Forms.TextBox()
        Me.txt_HelixAngle = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_Mn = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_Z2 = New System.Windows.Forms.TextBox()
        Me.txt_Z1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Apply
        '
        Me.btn_Apply.Location = New System.Drawing.Point(282, 240)
        Me.btn_Apply.Name = "btn_Apply"
        Me.btn_Apply.Size = New System.Drawing.Size(105, 23)
        Me.btn_Apply.TabIndex = 7
        Me.btn_Apply.Text = "btn_Apply"
        Me.btn_Apply.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Cmb_TeethType)
        Me.GroupBox1.Controls.Add(Me.lblUniModule)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.lblUniPreAng)
        Me.GroupBox1.Controls.Add(Me.txt_CD)
        Me.GroupBox1.Controls.Add(Me.lblUnitCD)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lblUniHexAng)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txt_PressureAngle)
        Me.GroupBox1.Controls.Add(Me.txt_HelixAngle)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txt_Mn)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.txt_Z2)
        Me.GroupBox1.Controls.Add(Me.txt_Z1)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(380, 231)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Append Output Parameters"
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'Cmb_TeethType
        '
        Me.Cmb_TeethType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_TeethType.FormattingEnabled = True
        Me.Cmb_TeethType.Location = New System.Drawing.Point(155, 194)
        Me.Cmb_TeethType.Name = "Cmb_TeethType"
        Me.Cmb_TeethType.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Cmb_TeethType.Size = New System.Drawing.Size(140, 21)
        Me.Cmb_TeethType.TabIndex = 6
        '
        'lblUniModule
        '
        Me.lblUniModule.AutoSize = True
        Me.lblUniModule.Location = New System.Drawing.Point(316, 89)
        Me.lblUniModule.Name = "lblUniModule"
        Me.lblUniModule.Size = New System.Drawing.Size(26, 13)
        Me.lblUniModule.TabIndex = 18
        Me.lblUniModule.Text = "Unit"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(14, 159)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 13)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "Center Distance"
        '
        'lblUniPreAng
        '
        Me.lblUniPreAng.AutoSize = True
        Me.lblUniPreAng.Location = New System.Drawing.Point(316, 140)
        Me.lblUniPreAng.Name = "lblUniPreAng"
        Me.lblUniPreAng.Size = New System.Drawing.Size(26, 13)
        Me.lblUniPreAng.TabIndex = 17
        Me.lblUniPreAng.Text = "Unit"
        '
        'txt_CD
        '
        Me.txt_CD.BackColor = System.Drawing.Color.AntiqueWhite
        Me.txt_CD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_CD.Location = New System.Drawing.Point(234, 158)
        Me.txt_CD.Name = "txt_CD"
        Me.txt_CD.Size = New System.Drawing.Size(61, 20)
        Me.txt_CD.TabIndex = 5
        Me.txt_CD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblUnitCD
        '
        Me.lblUnitCD.AutoSize = True
        Me.lblUnitCD.Location = New System.Drawing.Point(316, 166)
        Me.lblUnitCD.Name = "lblUnitCD"
        Me.lblUnitCD.Size = New System.Drawing.Size(26, 13)
        Me.lblUnitCD.TabIndex = 16
        Me.lblUnitCD.Text = "Unit"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 194)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Teeth Type"
        '
        'lblUniHexAng
        '
        Me.lblUniHexAng.AutoSize = True
        Me.lblUniHexAng.Location = New System.Drawing.Point(316, 115)
        Me.lblUniHexAng.Name = "lblUniHexAng"
        Me.lblUniHexAng.Size = New System.Drawing.Size(26, 13)
        Me.lblUniHexAng.TabIndex = 17
        Me.lblUniHexAng.Text = "Unit"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 133)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Pressure Angle"
        '
        'txt_PressureAngle
        '
        Me.txt_PressureAngle.BackColor = System.Drawing.Color.White
        Me.txt_PressureAngle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_PressureAngle.Location = New System.Drawing.Point(234, 132)
        Me.txt_PressureAngle.Name = "txt_PressureAngle"
        Me.txt_PressureAngle.Size = New System.Drawing.Size(61, 20)
        Me.txt_PressureAngle.TabIndex = 4
        Me.txt_PressureAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_HelixAngle
        '
        Me.txt_HelixAngle.BackColor = System.Drawing.SystemColors.Window
        Me.txt_HelixAngle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_HelixAngle.Location = New System.Drawing.Point(234, 106)
        Me.txt_HelixAngle.Name = "txt_HelixAngle"
        Me.txt_HelixAngle.Size = New System.Drawing.Size(61, 20)
        Me.txt_HelixAngle.TabIndex = 3
        Me.txt_HelixAngle.Text = "0"
        Me.txt_HelixAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(14, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Helix Angle"
        '
        'txt_Mn
        '
        Me.txt_Mn.BackColor = System.Drawing.Color.White
        Me.txt_Mn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Mn.Location = New System.Drawing.Point(234, 80)
        Me.txt_Mn.Name = "txt_Mn"
        Me.txt_Mn.Size = New System.Drawing.Size(61, 20)
        Me.txt_Mn.TabIndex = 2
        Me.txt_Mn.Text = "0"
        Me.txt_Mn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(14, 82)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(42, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Module"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(14, 55)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(107, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "No Of Teeth on Gear"
        '
        'txt_Z2
        '
        Me.txt_Z2.BackColor = System.Drawing.Color.White
        Me.txt_Z2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Z2.Location = New System.Drawing.Point(234, 54)
        Me.txt_Z2.Name = "txt_Z2"
        Me.txt_Z2.Size = New System.Drawing.Size(61, 20)
        Me.txt_Z2.TabIndex = 1
        Me.txt_Z2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_Z1
        '
        Me.txt_Z1.BackColor = System.Drawing.Color.White
        Me.txt_Z1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Z1.Location = New System.Drawing.Point(234, 28)
        Me.txt_Z1.Name = "txt_Z1"
        Me.txt_Z1.Size = New System.Drawing.Size(61, 20)
        Me.txt_Z1.TabIndex = 0
        Me.txt_Z1.Text = "0"
        Me.txt_Z1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(14, 28)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(172, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "No Of Teeth on Pinion"
        '
        'frmFinalizeResult
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(402, 269)
        Me.Controls.Add(Me.btn_Apply)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFinalizeResult"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Finalize Output Results"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_Apply As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Cmb_TeethType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_PressureAngle As System.Windows.Forms.TextBox
    Friend WithEvents txt_HelixAngle As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_CD As System.Windows.Forms.TextBox
    Friend WithEvents txt_Mn As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txt_Z2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_Z1 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblUniPreAng As System.Windows.Forms.Label
    Friend WithEvents lblUniHexAng As System.Windows.Forms.Label
    Friend WithEvents lblUnitCD As System.Windows.Forms.Label
    Friend WithEvents lblUniModule As System.Windows.Forms.Label
End Class
