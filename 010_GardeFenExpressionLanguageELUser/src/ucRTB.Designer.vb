Partial Class ucRTB
    Inherits GardeFen.Widgets.CSControls.Controls.AdvRichTextBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Me.TimerTextFormat.Stop()
            Me.oList.Dispose()
            Me.oList = Nothing
            Me.m_ELErrorManager = Nothing
            Me.m_EditorContext = Nothing
            Me.undoList.Clear()
            Me.undoList = Nothing
            If Me.ContextMenuStrip IsNot Nothing Then
                Me.ContextMenuStrip.Dispose()
            End If
            Me.ContextMenuStrip = Nothing
            Me.ctxMenu = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ctxMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCtxCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxDefinition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxEncrypt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerTextFormat As System.Windows.Forms.Timer
    Friend WithEvents mnuCtxEval As System.Windows.Forms.ToolStripMenuItem

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ucRTB
        '
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResumeLayout(False)

    End Sub
End Class
