Partial Class frmProgress
    Inherits System.Windows.Forms.Form

    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lrProgress As CADTeam.Common.LangRes
    Friend WithEvents ProgressCTR1 As progressCTR
    Friend WithEvents btnAbort As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress))
        Me.ProgressCTR1 = New progressCTR()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.lrProgress = New CADTeam.Common.LangRes(Me.components)
        CType(Me.lrProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProgressCTR1
        '
        Me.ProgressCTR1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressCTR1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ProgressCTR1.Location = New System.Drawing.Point(8, 8)
        Me.lrProgress.SetLRSable(Me.ProgressCTR1, CADTeam.Common.LRSOption.Enabled)
        Me.ProgressCTR1.Name = "ProgressCTR1"
        Me.ProgressCTR1.Size = New System.Drawing.Size(682, 182)
        Me.ProgressCTR1.TabIndex = 0
        '
        'btnAbort
        '
        Me.btnAbort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbort.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnAbort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAbort.Location = New System.Drawing.Point(504, 200)
        Me.lrProgress.SetLRSable(Me.btnAbort, CADTeam.Common.LRSOption.Enabled)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(152, 28)
        Me.btnAbort.TabIndex = 1
        Me.btnAbort.Text = "Abort"
        '
        'lrProgress
        '
        Me.lrProgress.ControlClass = "frmProgress"
        Me.lrProgress.Namespace = "BRIDAVEX.Utilities"
        Me.lrProgress.Parent = Me
        '
        'frmProgress
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(694, 240)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.ProgressCTR1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.lrProgress.SetLRSable(Me, CADTeam.Common.LRSOption.Enabled)
        Me.Name = "frmProgress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progress"
        CType(Me.lrProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
