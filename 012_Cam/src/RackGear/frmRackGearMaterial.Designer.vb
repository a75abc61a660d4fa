Namespace RackGear
Partial Class frmRackGearMaterial
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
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
	Public WithEvents txtBendingStress2 As System.Windows.Forms.TextBox
	Public WithEvents txtContactStress2 As System.Windows.Forms.TextBox
	Public WithEvents comboSelectMaterial2 As System.Windows.Forms.ComboBox
	Public WithEvents lblBendingStressG As System.Windows.Forms.Label
	Public WithEvents lblContactStressG As System.Windows.Forms.Label
	Public WithEvents lblMaterialG As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtBendingStress1 As System.Windows.Forms.TextBox
	Public WithEvents txtContactStress1 As System.Windows.Forms.TextBox
	Public WithEvents comboSelectMaterial As System.Windows.Forms.ComboBox
	Public WithEvents lblMaterial As System.Windows.Forms.Label
	Public WithEvents lblContactStress As System.Windows.Forms.Label
	Public WithEvents lblBendingStress As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents btnHelp As System.Windows.Forms.Button
	Public WithEvents lblMPaBSG As System.Windows.Forms.Label
	Public WithEvents lblMPaCSG As System.Windows.Forms.Label
	Public WithEvents lblMPaBSP As System.Windows.Forms.Label
	Public WithEvents lblMPaCSP As System.Windows.Forms.Label
	Public WithEvents btnOk As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.lblMPaBSG = New System.Windows.Forms.Label
		Me.lblMPaCSG = New System.Windows.Forms.Label
		Me.txtBendingStress2 = New System.Windows.Forms.TextBox
		Me.txtContactStress2 = New System.Windows.Forms.TextBox
		Me.comboSelectMaterial2 = New System.Windows.Forms.ComboBox
		Me.lblBendingStressG = New System.Windows.Forms.Label
		Me.lblContactStressG = New System.Windows.Forms.Label
		Me.lblMaterialG = New System.Windows.Forms.Label
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.lblMPaBSP = New System.Windows.Forms.Label
		Me.lblMPaCSP = New System.Windows.Forms.Label
		Me.txtBendingStress1 = New System.Windows.Forms.TextBox
		Me.txtContactStress1 = New System.Windows.Forms.TextBox
		Me.comboSelectMaterial = New System.Windows.Forms.ComboBox
		Me.lblMaterial = New System.Windows.Forms.Label
		Me.lblContactStress = New System.Windows.Forms.Label
		Me.lblBendingStress = New System.Windows.Forms.Label
		Me.btnHelp = New System.Windows.Forms.Button
		Me.btnOk = New System.Windows.Forms.Button
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame2
		'
		Me.Frame2.Controls.Add(lblMPaBSG)
		Me.Frame2.Controls.Add(lblMPaCSG)
		Me.Frame2.Controls.Add(txtBendingStress2)
		Me.Frame2.Controls.Add(txtContactStress2)
		Me.Frame2.Controls.Add(comboSelectMaterial2)
		Me.Frame2.Controls.Add(lblBendingStressG)
		Me.Frame2.Controls.Add(lblContactStressG)
		Me.Frame2.Controls.Add(lblMaterialG)
		Me.Frame2.Location = New System.Drawing.Point(8, 134)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Size = New System.Drawing.Size(361, 120)
		Me.Frame2.TabIndex = 3
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Gear"
		Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'lblMPaBSG
		'
		Me.lblMPaBSG.AutoSize = True
		Me.lblMPaBSG.BackColor = System.Drawing.SystemColors.Control
		Me.lblMPaBSG.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMPaBSG.Location = New System.Drawing.Point(310, 89)
		Me.lblMPaBSG.Name = "lblMPaBSG"
		Me.lblMPaBSG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMPaBSG.Size = New System.Drawing.Size(27, 13)
		Me.lblMPaBSG.TabIndex = 14
		Me.lblMPaBSG.Text = "mpa"
		'
		'lblMPaCSG
		'
		Me.lblMPaCSG.AutoSize = True
		Me.lblMPaCSG.BackColor = System.Drawing.SystemColors.Control
		Me.lblMPaCSG.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMPaCSG.Location = New System.Drawing.Point(310, 58)
		Me.lblMPaCSG.Name = "lblMPaCSG"
		Me.lblMPaCSG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMPaCSG.Size = New System.Drawing.Size(27, 13)
		Me.lblMPaCSG.TabIndex = 13
		Me.lblMPaCSG.Text = "mpa"
		'
		'txtBendingStress2
		'
		Me.txtBendingStress2.AcceptsReturn = True
		Me.txtBendingStress2.BackColor = System.Drawing.SystemColors.Window
		Me.txtBendingStress2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBendingStress2.Location = New System.Drawing.Point(224, 85)
		Me.txtBendingStress2.MaxLength = 0
		Me.txtBendingStress2.Name = "txtBendingStress2"
		Me.txtBendingStress2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBendingStress2.Size = New System.Drawing.Size(80, 20)
		Me.txtBendingStress2.TabIndex = 5
		Me.txtBendingStress2.Text = "390"
		Me.txtBendingStress2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtContactStress2
		'
		Me.txtContactStress2.AcceptsReturn = True
		Me.txtContactStress2.BackColor = System.Drawing.SystemColors.Window
		Me.txtContactStress2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtContactStress2.Location = New System.Drawing.Point(224, 55)
		Me.txtContactStress2.MaxLength = 0
		Me.txtContactStress2.Name = "txtContactStress2"
		Me.txtContactStress2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtContactStress2.Size = New System.Drawing.Size(80, 20)
		Me.txtContactStress2.TabIndex = 4
		Me.txtContactStress2.Text = "1140"
		Me.txtContactStress2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'comboSelectMaterial2
		'
		Me.comboSelectMaterial2.BackColor = System.Drawing.SystemColors.Window
		Me.comboSelectMaterial2.Cursor = System.Windows.Forms.Cursors.Default
		Me.comboSelectMaterial2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboSelectMaterial2.Location = New System.Drawing.Point(128, 20)
		Me.comboSelectMaterial2.Name = "comboSelectMaterial2"
		Me.comboSelectMaterial2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comboSelectMaterial2.Size = New System.Drawing.Size(209, 21)
		Me.comboSelectMaterial2.TabIndex = 3
		'
		'lblBendingStressG
		'
		Me.lblBendingStressG.AutoSize = True
		Me.lblBendingStressG.BackColor = System.Drawing.SystemColors.Control
		Me.lblBendingStressG.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblBendingStressG.Location = New System.Drawing.Point(10, 89)
		Me.lblBendingStressG.Name = "lblBendingStressG"
		Me.lblBendingStressG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblBendingStressG.Size = New System.Drawing.Size(78, 13)
		Me.lblBendingStressG.TabIndex = 12
		Me.lblBendingStressG.Text = "Bending Stress"
		'
		'lblContactStressG
		'
		Me.lblContactStressG.AutoSize = True
		Me.lblContactStressG.BackColor = System.Drawing.SystemColors.Control
		Me.lblContactStressG.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblContactStressG.Location = New System.Drawing.Point(10, 58)
		Me.lblContactStressG.Name = "lblContactStressG"
		Me.lblContactStressG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblContactStressG.Size = New System.Drawing.Size(76, 13)
		Me.lblContactStressG.TabIndex = 11
		Me.lblContactStressG.Text = "Contact Stress"
		'
		'lblMaterialG
		'
		Me.lblMaterialG.AutoSize = True
		Me.lblMaterialG.BackColor = System.Drawing.SystemColors.Control
		Me.lblMaterialG.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMaterialG.Location = New System.Drawing.Point(10, 24)
		Me.lblMaterialG.Name = "lblMaterialG"
		Me.lblMaterialG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMaterialG.Size = New System.Drawing.Size(44, 13)
		Me.lblMaterialG.TabIndex = 10
		Me.lblMaterialG.Text = "Material"
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(lblMPaBSP)
		Me.Frame1.Controls.Add(lblMPaCSP)
		Me.Frame1.Controls.Add(txtBendingStress1)
		Me.Frame1.Controls.Add(txtContactStress1)
		Me.Frame1.Controls.Add(comboSelectMaterial)
		Me.Frame1.Controls.Add(lblMaterial)
		Me.Frame1.Controls.Add(lblContactStress)
		Me.Frame1.Controls.Add(lblBendingStress)
		Me.Frame1.Location = New System.Drawing.Point(8, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(361, 120)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Pinion"
		Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
		'
		'lblMPaBSP
		'
		Me.lblMPaBSP.AutoSize = True
		Me.lblMPaBSP.BackColor = System.Drawing.SystemColors.Control
		Me.lblMPaBSP.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMPaBSP.Location = New System.Drawing.Point(310, 88)
		Me.lblMPaBSP.Name = "lblMPaBSP"
		Me.lblMPaBSP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMPaBSP.Size = New System.Drawing.Size(27, 13)
		Me.lblMPaBSP.TabIndex = 8
		Me.lblMPaBSP.Text = "mpa"
		'
		'lblMPaCSP
		'
		Me.lblMPaCSP.AutoSize = True
		Me.lblMPaCSP.BackColor = System.Drawing.SystemColors.Control
		Me.lblMPaCSP.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMPaCSP.Location = New System.Drawing.Point(310, 59)
		Me.lblMPaCSP.Name = "lblMPaCSP"
		Me.lblMPaCSP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMPaCSP.Size = New System.Drawing.Size(29, 13)
		Me.lblMPaCSP.TabIndex = 7
		Me.lblMPaCSP.Text = "MPa"
		'
		'txtBendingStress1
		'
		Me.txtBendingStress1.AcceptsReturn = True
		Me.txtBendingStress1.BackColor = System.Drawing.SystemColors.Window
		Me.txtBendingStress1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBendingStress1.Location = New System.Drawing.Point(224, 85)
		Me.txtBendingStress1.MaxLength = 0
		Me.txtBendingStress1.Name = "txtBendingStress1"
		Me.txtBendingStress1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBendingStress1.Size = New System.Drawing.Size(80, 20)
		Me.txtBendingStress1.TabIndex = 2
		Me.txtBendingStress1.Text = "605"
		Me.txtBendingStress1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtContactStress1
		'
		Me.txtContactStress1.AcceptsReturn = True
		Me.txtContactStress1.BackColor = System.Drawing.SystemColors.Window
		Me.txtContactStress1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtContactStress1.Location = New System.Drawing.Point(224, 55)
		Me.txtContactStress1.MaxLength = 0
		Me.txtContactStress1.Name = "txtContactStress1"
		Me.txtContactStress1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtContactStress1.Size = New System.Drawing.Size(80, 20)
		Me.txtContactStress1.TabIndex = 1
		Me.txtContactStress1.Text = "1140"
		Me.txtContactStress1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'comboSelectMaterial
		'
		Me.comboSelectMaterial.BackColor = System.Drawing.SystemColors.Window
		Me.comboSelectMaterial.Cursor = System.Windows.Forms.Cursors.Default
		Me.comboSelectMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboSelectMaterial.Location = New System.Drawing.Point(128, 20)
		Me.comboSelectMaterial.Name = "comboSelectMaterial"
		Me.comboSelectMaterial.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comboSelectMaterial.Size = New System.Drawing.Size(209, 21)
		Me.comboSelectMaterial.TabIndex = 0
		'
		'lblMaterial
		'
		Me.lblMaterial.AutoSize = True
		Me.lblMaterial.BackColor = System.Drawing.SystemColors.Control
		Me.lblMaterial.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMaterial.Location = New System.Drawing.Point(10, 24)
		Me.lblMaterial.Name = "lblMaterial"
		Me.lblMaterial.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMaterial.Size = New System.Drawing.Size(44, 13)
		Me.lblMaterial.TabIndex = 6
		Me.lblMaterial.Text = "Material"
		'
		'lblContactStress
		'
		Me.lblContactStress.AutoSize = True
		Me.lblContactStress.BackColor = System.Drawing.SystemColors.Control
		Me.lblContactStress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblContactStress.Location = New System.Drawing.Point(10, 59)
		Me.lblContactStress.Name = "lblContactStress"
		Me.lblContactStress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblContactStress.Size = New System.Drawing.Size(76, 13)
		Me.lblContactStress.TabIndex = 5
		Me.lblContactStress.Text = "Contact Stress"
		'
		'lblBendingStress
		'
		Me.lblBendingStress.AutoSize = True
		Me.lblBendingStress.BackColor = System.Drawing.SystemColors.Control
		Me.lblBendingStress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblBendingStress.Location = New System.Drawing.Point(10, 88)
		Me.lblBendingStress.Name = "lblBendingStress"
		Me.lblBendingStress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblBendingStress.Size = New System.Drawing.Size(78, 13)
		Me.lblBendingStress.TabIndex = 4
		Me.lblBendingStress.Text = "Bending Stress"
		'
		'btnHelp
		'
		Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
		Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnHelp.Location = New System.Drawing.Point(291, 272)
		Me.btnHelp.Name = "btnHelp"
		Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnHelp.Size = New System.Drawing.Size(79, 25)
		Me.btnHelp.TabIndex = 7
		Me.btnHelp.Text = "h"
		Me.btnHelp.UseVisualStyleBackColor = True
		'
		'btnOk
		'
		Me.btnOk.BackColor = System.Drawing.SystemColors.Control
		Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnOk.Location = New System.Drawing.Point(201, 272)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnOk.Size = New System.Drawing.Size(79, 25)
		Me.btnOk.TabIndex = 6
		Me.btnOk.Text = "o"
		Me.btnOk.UseVisualStyleBackColor = True
		'
		'frmRackGearMaterial
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(374, 309)
		Me.Controls.Add(Frame2)
		Me.Controls.Add(Frame1)
		Me.Controls.Add(btnHelp)
		Me.Controls.Add(btnOk)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmRackGearMaterial"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
