<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSEERStartUp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
                components = Nothing
            End If
            ListView1.Dispose()
            cboStandard.Dispose()
            lblInput.Dispose()
            ImageList1.Dispose()
            ListView1 = Nothing
            cboStandard = Nothing
            lblInput = Nothing
            ImageList1 = Nothing
            pEdgeBarPageHandle = Nothing
            pDocument = Nothing
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents ListView1 As System.Windows.Forms.ListView
    Public WithEvents lblInput As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSEERStartUp))
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.lblInput = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cboStandard = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.SystemColors.Window
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListView1.Location = New System.Drawing.Point(3, 40)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(268, 526)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'lblInput
        '
        Me.lblInput.AutoSize = True
        Me.lblInput.BackColor = System.Drawing.SystemColors.Control
        Me.lblInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInput.Location = New System.Drawing.Point(12, 12)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInput.Size = New System.Drawing.Size(87, 14)
        Me.lblInput.TabIndex = 2
        Me.lblInput.Text = "Design Standard"
        '
        'ImageList1
        '
        ' The images are bitmaps embedded under their key names ("SEERStartUp.Shaft.bmp" ...).
        For Each lKey As String In New String() {"Shaft.bmp", "Cam.bmp", "SpurGear.bmp", "BGear.bmp", "WormGear.bmp", "Rack.bmp", "Sprockets.bmp", "CompSpring.bmp", "ExtensionSpring.bmp", "SyncPulleys.bmp", "Pulleys.bmp", "Beams.bmp", "Columns.bmp"}
            Me.ImageList1.Images.Add(lKey, New System.Drawing.Bitmap(GetType(frmSEERStartUp).Assembly.GetManifestResourceStream("SEERStartUp." & lKey)))
        Next
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "Shaft.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Cam.bmp")
        Me.ImageList1.Images.SetKeyName(2, "SpurGear.bmp")
        Me.ImageList1.Images.SetKeyName(3, "BGear.bmp")
        Me.ImageList1.Images.SetKeyName(4, "WormGear.bmp")
        Me.ImageList1.Images.SetKeyName(5, "Rack.bmp")
        Me.ImageList1.Images.SetKeyName(6, "Sprockets.bmp")
        Me.ImageList1.Images.SetKeyName(7, "CompSpring.bmp")
        Me.ImageList1.Images.SetKeyName(8, "ExtensionSpring.bmp")
        Me.ImageList1.Images.SetKeyName(9, "SyncPulleys.bmp")
        Me.ImageList1.Images.SetKeyName(10, "Pulleys.bmp")
        Me.ImageList1.Images.SetKeyName(11, "Beams.bmp")
        Me.ImageList1.Images.SetKeyName(12, "Columns.bmp")
        '
        'cboStandard
        '
        Me.cboStandard.BackColor = System.Drawing.SystemColors.Window
        Me.cboStandard.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStandard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStandard.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStandard.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStandard.Location = New System.Drawing.Point(141, 9)
        Me.cboStandard.Name = "cboStandard"
        Me.cboStandard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStandard.Size = New System.Drawing.Size(80, 22)
        Me.cboStandard.TabIndex = 1
        '
        'frmSEERStartUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(277, 578)
        Me.ControlBox = False
        Me.Controls.Add(Me.cboStandard)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.lblInput)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSEERStartUp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents cboStandard As System.Windows.Forms.ComboBox
End Class
