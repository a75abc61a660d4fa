Partial Class ucFunctions
    Inherits System.Windows.Forms.UserControl

    'ucFunctions overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        DisposeAll()
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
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
        Me.LvFuncs = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.LvFuncs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LvFuncs
        '
        Me.LvFuncs.ColumnInfo = "0,0,0,0,0,115,Columns:"
        Me.LvFuncs.ContextMenuStrip = Me.ContextMenuStrip1
        Me.LvFuncs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvFuncs.Location = New System.Drawing.Point(0, 0)
        Me.LvFuncs.Name = "LvFuncs"
        Me.LvFuncs.Rows.Count = 1
        Me.LvFuncs.Rows.DefaultSize = 23
        Me.LvFuncs.Size = New System.Drawing.Size(644, 305)
        Me.LvFuncs.TabIndex = 0
        Me.LvFuncs.UseCompatibleTextRendering = True
        Me.LvFuncs.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.System
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(135, 28)
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.ShortcutKeyDisplayString = "F1"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 1000
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'Timer1
        '
        Me.Timer1.Interval = 2000
        '
        'ucFunctions
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.LvFuncs)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucFunctions"
        Me.Size = New System.Drawing.Size(644, 305)
        CType(Me.LvFuncs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LvFuncs As C1.Win.C1FlexGrid.C1FlexGrid

End Class
