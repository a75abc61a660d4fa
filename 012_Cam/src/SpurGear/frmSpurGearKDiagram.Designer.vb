Namespace SpurGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpurGearKDiagram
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpurGearKDiagram))
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtMediumShaftDiaG = New System.Windows.Forms.TextBox()
        Me.txtMediumShaftDiaP = New System.Windows.Forms.TextBox()
        Me.txtMoveFromShaftCenterG = New System.Windows.Forms.TextBox()
        Me.txtMoveFromShaftCenterP = New System.Windows.Forms.TextBox()
        Me.txtPitchOfBearingG = New System.Windows.Forms.TextBox()
        Me.txtPitchOfBearingP = New System.Windows.Forms.TextBox()
        Me.lblGear = New System.Windows.Forms.Label()
        Me.lblPinion = New System.Windows.Forms.Label()
        Me.lblMediumShaftDia = New System.Windows.Forms.Label()
        Me.lblMoveFromShaftCenter = New System.Windows.Forms.Label()
        Me.lblPitchOfBearing = New System.Windows.Forms.Label()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Frame1.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnHelp.Location = New System.Drawing.Point(357, 44)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Location = New System.Drawing.Point(357, 12)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtMediumShaftDiaG)
        Me.Frame1.Controls.Add(Me.txtMediumShaftDiaP)
        Me.Frame1.Controls.Add(Me.txtMoveFromShaftCenterG)
        Me.Frame1.Controls.Add(Me.txtMoveFromShaftCenterP)
        Me.Frame1.Controls.Add(Me.txtPitchOfBearingG)
        Me.Frame1.Controls.Add(Me.txtPitchOfBearingP)
        Me.Frame1.Controls.Add(Me.lblGear)
        Me.Frame1.Controls.Add(Me.lblPinion)
        Me.Frame1.Controls.Add(Me.lblMediumShaftDia)
        Me.Frame1.Controls.Add(Me.lblMoveFromShaftCenter)
        Me.Frame1.Controls.Add(Me.lblPitchOfBearing)
        Me.Frame1.Location = New System.Drawing.Point(8, 275)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(433, 125)
        Me.Frame1.TabIndex = 16
        Me.Frame1.TabStop = False
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'txtMediumShaftDiaG
        '
        Me.txtMediumShaftDiaG.AcceptsReturn = True
        Me.txtMediumShaftDiaG.BackColor = System.Drawing.SystemColors.Window
        Me.txtMediumShaftDiaG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMediumShaftDiaG.Location = New System.Drawing.Point(312, 95)
        Me.txtMediumShaftDiaG.MaxLength = 0
        Me.txtMediumShaftDiaG.Name = "txtMediumShaftDiaG"
        Me.txtMediumShaftDiaG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMediumShaftDiaG.Size = New System.Drawing.Size(89, 20)
        Me.txtMediumShaftDiaG.TabIndex = 6
        '
        'txtMediumShaftDiaP
        '
        Me.txtMediumShaftDiaP.AcceptsReturn = True
        Me.txtMediumShaftDiaP.BackColor = System.Drawing.SystemColors.Window
        Me.txtMediumShaftDiaP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMediumShaftDiaP.Location = New System.Drawing.Point(208, 95)
        Me.txtMediumShaftDiaP.MaxLength = 0
        Me.txtMediumShaftDiaP.Name = "txtMediumShaftDiaP"
        Me.txtMediumShaftDiaP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMediumShaftDiaP.Size = New System.Drawing.Size(89, 20)
        Me.txtMediumShaftDiaP.TabIndex = 5
        '
        'txtMoveFromShaftCenterG
        '
        Me.txtMoveFromShaftCenterG.AcceptsReturn = True
        Me.txtMoveFromShaftCenterG.BackColor = System.Drawing.SystemColors.Window
        Me.txtMoveFromShaftCenterG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMoveFromShaftCenterG.Location = New System.Drawing.Point(312, 65)
        Me.txtMoveFromShaftCenterG.MaxLength = 0
        Me.txtMoveFromShaftCenterG.Name = "txtMoveFromShaftCenterG"
        Me.txtMoveFromShaftCenterG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMoveFromShaftCenterG.Size = New System.Drawing.Size(89, 20)
        Me.txtMoveFromShaftCenterG.TabIndex = 4
        '
        'txtMoveFromShaftCenterP
        '
        Me.txtMoveFromShaftCenterP.AcceptsReturn = True
        Me.txtMoveFromShaftCenterP.BackColor = System.Drawing.SystemColors.Window
        Me.txtMoveFromShaftCenterP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMoveFromShaftCenterP.Location = New System.Drawing.Point(208, 65)
        Me.txtMoveFromShaftCenterP.MaxLength = 0
        Me.txtMoveFromShaftCenterP.Name = "txtMoveFromShaftCenterP"
        Me.txtMoveFromShaftCenterP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMoveFromShaftCenterP.Size = New System.Drawing.Size(89, 20)
        Me.txtMoveFromShaftCenterP.TabIndex = 3
        '
        'txtPitchOfBearingG
        '
        Me.txtPitchOfBearingG.AcceptsReturn = True
        Me.txtPitchOfBearingG.BackColor = System.Drawing.SystemColors.Window
        Me.txtPitchOfBearingG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPitchOfBearingG.Location = New System.Drawing.Point(312, 35)
        Me.txtPitchOfBearingG.MaxLength = 0
        Me.txtPitchOfBearingG.Name = "txtPitchOfBearingG"
        Me.txtPitchOfBearingG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPitchOfBearingG.Size = New System.Drawing.Size(89, 20)
        Me.txtPitchOfBearingG.TabIndex = 2
        '
        'txtPitchOfBearingP
        '
        Me.txtPitchOfBearingP.AcceptsReturn = True
        Me.txtPitchOfBearingP.BackColor = System.Drawing.SystemColors.Window
        Me.txtPitchOfBearingP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPitchOfBearingP.Location = New System.Drawing.Point(208, 35)
        Me.txtPitchOfBearingP.MaxLength = 0
        Me.txtPitchOfBearingP.Name = "txtPitchOfBearingP"
        Me.txtPitchOfBearingP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPitchOfBearingP.Size = New System.Drawing.Size(89, 20)
        Me.txtPitchOfBearingP.TabIndex = 1
        '
        'lblGear
        '
        Me.lblGear.AutoSize = True
        Me.lblGear.BackColor = System.Drawing.SystemColors.Control
        Me.lblGear.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGear.Location = New System.Drawing.Point(344, 16)
        Me.lblGear.Name = "lblGear"
        Me.lblGear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGear.Size = New System.Drawing.Size(30, 13)
        Me.lblGear.TabIndex = 6
        Me.lblGear.Text = "Gear"
        '
        'lblPinion
        '
        Me.lblPinion.AutoSize = True
        Me.lblPinion.BackColor = System.Drawing.SystemColors.Control
        Me.lblPinion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPinion.Location = New System.Drawing.Point(232, 16)
        Me.lblPinion.Name = "lblPinion"
        Me.lblPinion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPinion.Size = New System.Drawing.Size(36, 13)
        Me.lblPinion.TabIndex = 5
        Me.lblPinion.Text = "Pinion"
        '
        'lblMediumShaftDia
        '
        Me.lblMediumShaftDia.AutoSize = True
        Me.lblMediumShaftDia.BackColor = System.Drawing.SystemColors.Control
        Me.lblMediumShaftDia.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMediumShaftDia.Location = New System.Drawing.Point(10, 99)
        Me.lblMediumShaftDia.Name = "lblMediumShaftDia"
        Me.lblMediumShaftDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMediumShaftDia.Size = New System.Drawing.Size(113, 13)
        Me.lblMediumShaftDia.TabIndex = 4
        Me.lblMediumShaftDia.Text = "Medium shaft diameter"
        '
        'lblMoveFromShaftCenter
        '
        Me.lblMoveFromShaftCenter.AutoSize = True
        Me.lblMoveFromShaftCenter.BackColor = System.Drawing.SystemColors.Control
        Me.lblMoveFromShaftCenter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMoveFromShaftCenter.Location = New System.Drawing.Point(10, 69)
        Me.lblMoveFromShaftCenter.Name = "lblMoveFromShaftCenter"
        Me.lblMoveFromShaftCenter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMoveFromShaftCenter.Size = New System.Drawing.Size(116, 13)
        Me.lblMoveFromShaftCenter.TabIndex = 3
        Me.lblMoveFromShaftCenter.Text = "Move from shaft center"
        '
        'lblPitchOfBearing
        '
        Me.lblPitchOfBearing.AutoSize = True
        Me.lblPitchOfBearing.BackColor = System.Drawing.SystemColors.Control
        Me.lblPitchOfBearing.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPitchOfBearing.Location = New System.Drawing.Point(10, 39)
        Me.lblPitchOfBearing.Name = "lblPitchOfBearing"
        Me.lblPitchOfBearing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPitchOfBearing.Size = New System.Drawing.Size(81, 13)
        Me.lblPitchOfBearing.TabIndex = 2
        Me.lblPitchOfBearing.Text = "Pitch of bearing"
        '
        'Image1
        '
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Location = New System.Drawing.Point(16, 12)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(259, 256)
        Me.Image1.TabIndex = 19
        Me.Image1.TabStop = False
        '
        'TrackBar1
        '
        Me.TrackBar1.AutoSize = False
        Me.TrackBar1.LargeChange = 1
        Me.TrackBar1.Location = New System.Drawing.Point(281, 1)
        Me.TrackBar1.Maximum = 4
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TrackBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TrackBar1.Size = New System.Drawing.Size(45, 275)
        Me.TrackBar1.TabIndex = 0
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.TrackBar1.Value = 4
        '
        'ImageList1
        '
        ' Mono reads no ImageList stream from a .resx: the five figures are resource entries of their own.
        Me.ImageList1.Images.AddRange(New System.Drawing.Image() {resources.GetObject("fig_e.bmp"), resources.GetObject("fig_d.bmp"), resources.GetObject("fig_c.bmp"), resources.GetObject("fig_b.bmp"), resources.GetObject("fig_a.bmp")})
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "fig_e.bmp")
        Me.ImageList1.Images.SetKeyName(1, "fig_d.bmp")
        Me.ImageList1.Images.SetKeyName(2, "fig_c.bmp")
        Me.ImageList1.Images.SetKeyName(3, "fig_b.bmp")
        Me.ImageList1.Images.SetKeyName(4, "fig_a.bmp")
        '
        'frmSpurGearKDiagram
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(448, 412)
        Me.Controls.Add(Me.TrackBar1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Image1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpurGearKDiagram"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSpurGearKDiagram"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents btnHelp As System.Windows.Forms.Button
    Public WithEvents btnOk As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtMediumShaftDiaG As System.Windows.Forms.TextBox
    Public WithEvents txtMediumShaftDiaP As System.Windows.Forms.TextBox
    Public WithEvents txtMoveFromShaftCenterG As System.Windows.Forms.TextBox
    Public WithEvents txtMoveFromShaftCenterP As System.Windows.Forms.TextBox
    Public WithEvents txtPitchOfBearingG As System.Windows.Forms.TextBox
    Public WithEvents txtPitchOfBearingP As System.Windows.Forms.TextBox
    Public WithEvents lblGear As System.Windows.Forms.Label
    Public WithEvents lblPinion As System.Windows.Forms.Label
    Public WithEvents lblMediumShaftDia As System.Windows.Forms.Label
    Public WithEvents lblMoveFromShaftCenter As System.Windows.Forms.Label
    Public WithEvents lblPitchOfBearing As System.Windows.Forms.Label
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
End Namespace
