Imports C1.Win.C1FlexGrid

Partial Class ucVars
        Inherits System.Windows.Forms.UserControl

        'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Richiesto da Progettazione Windows Form
        Private components As System.ComponentModel.IContainer

        Friend WithEvents LvVars As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents LvValues As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
Friend WithEvents tTip As System.Windows.Forms.ToolTip
Friend WithEvents ctxMenu As System.Windows.Forms.ContextMenuStrip
Friend WithEvents mnuCtxChangeValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewValueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxRootHere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxCollapse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtxExpand As System.Windows.Forms.ToolStripMenuItem

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucVars))
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ctxMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCtxChangeValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewValueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxViewValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxInspectBytes = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveValueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxSaveToFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxSaveToSnapshot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxSaveToClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadValueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxLoadFromFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxLoadFromSnapshot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxLoadFromClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxArrayViewLimit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCtxRootHere = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCtxCollapse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCtxExpand = New System.Windows.Forms.ToolStripMenuItem()
        Me.LvVars = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LvValues = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ctxMenu.SuspendLayout()
        CType(Me.LvVars, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(509, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 286)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'tTip
        '
        Me.tTip.AutomaticDelay = 1000
        Me.tTip.AutoPopDelay = 5000
        Me.tTip.InitialDelay = 2000
        Me.tTip.ReshowDelay = 1000
        '
        'ctxMenu
        '
        Me.ctxMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ctxMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCtxChangeValue, Me.ToolStripMenuItem3, Me.ViewValueToolStripMenuItem, Me.SaveValueToolStripMenuItem, Me.LoadValueToolStripMenuItem, Me.mnuCtxArrayViewLimit, Me.ToolStripMenuItem2, Me.mnuCtxRootHere, Me.ToolStripMenuItem1, Me.mnuCtxCollapse, Me.mnuCtxExpand})
        Me.ctxMenu.Name = "ctxMenu"
        Me.ctxMenu.Size = New System.Drawing.Size(191, 230)
        '
        'mnuCtxChangeValue
        '
        Me.mnuCtxChangeValue.Image = CType(resources.GetObject("mnuCtxChangeValue.Image"), System.Drawing.Image)
        Me.mnuCtxChangeValue.Name = "mnuCtxChangeValue"
        Me.mnuCtxChangeValue.Size = New System.Drawing.Size(190, 26)
        Me.mnuCtxChangeValue.Text = "Edit Value"
        Me.mnuCtxChangeValue.ToolTipText = "Use SHIFT to edit using notepad"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(187, 6)
        '
        'ViewValueToolStripMenuItem
        '
        Me.ViewValueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCtxViewValue, Me.mnuCtxInspectBytes})
        Me.ViewValueToolStripMenuItem.Image = CType(resources.GetObject("ViewValueToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ViewValueToolStripMenuItem.Name = "ViewValueToolStripMenuItem"
        Me.ViewValueToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.ViewValueToolStripMenuItem.Text = "View Value"
        '
        'mnuCtxViewValue
        '
        Me.mnuCtxViewValue.Image = CType(resources.GetObject("mnuCtxViewValue.Image"), System.Drawing.Image)
        Me.mnuCtxViewValue.Name = "mnuCtxViewValue"
        Me.mnuCtxViewValue.Size = New System.Drawing.Size(178, 26)
        Me.mnuCtxViewValue.Text = "Inspect Text"
        Me.mnuCtxViewValue.ToolTipText = "Press SHIFT for open with notepad"
        '
        'mnuCtxInspectBytes
        '
        Me.mnuCtxInspectBytes.Image = CType(resources.GetObject("mnuCtxInspectBytes.Image"), System.Drawing.Image)
        Me.mnuCtxInspectBytes.Name = "mnuCtxInspectBytes"
        Me.mnuCtxInspectBytes.Size = New System.Drawing.Size(178, 26)
        Me.mnuCtxInspectBytes.Text = "Inspect Bytes"
        '
        'SaveValueToolStripMenuItem
        '
        Me.SaveValueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCtxSaveToFile, Me.mnuCtxSaveToSnapshot, Me.mnuCtxSaveToClipboard})
        Me.SaveValueToolStripMenuItem.Image = CType(resources.GetObject("SaveValueToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveValueToolStripMenuItem.Name = "SaveValueToolStripMenuItem"
        Me.SaveValueToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.SaveValueToolStripMenuItem.Text = "Save Value"
        '
        'mnuCtxSaveToFile
        '
        Me.mnuCtxSaveToFile.Image = CType(resources.GetObject("mnuCtxSaveToFile.Image"), System.Drawing.Image)
        Me.mnuCtxSaveToFile.Name = "mnuCtxSaveToFile"
        Me.mnuCtxSaveToFile.Size = New System.Drawing.Size(178, 26)
        Me.mnuCtxSaveToFile.Text = "To File"
        '
        'mnuCtxSaveToSnapshot
        '
        Me.mnuCtxSaveToSnapshot.Image = CType(resources.GetObject("mnuCtxSaveToSnapshot.Image"), System.Drawing.Image)
        Me.mnuCtxSaveToSnapshot.Name = "mnuCtxSaveToSnapshot"
        Me.mnuCtxSaveToSnapshot.Size = New System.Drawing.Size(178, 26)
        Me.mnuCtxSaveToSnapshot.Text = "To Snapshot"
        '
        'mnuCtxSaveToClipboard
        '
        Me.mnuCtxSaveToClipboard.Image = CType(resources.GetObject("mnuCtxSaveToClipboard.Image"), System.Drawing.Image)
        Me.mnuCtxSaveToClipboard.Name = "mnuCtxSaveToClipboard"
        Me.mnuCtxSaveToClipboard.Size = New System.Drawing.Size(178, 26)
        Me.mnuCtxSaveToClipboard.Text = "To Clipboard"
        '
        'LoadValueToolStripMenuItem
        '
        Me.LoadValueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCtxLoadFromFile, Me.mnuCtxLoadFromSnapshot, Me.mnuCtxLoadFromClipboard})
        Me.LoadValueToolStripMenuItem.Image = CType(resources.GetObject("LoadValueToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LoadValueToolStripMenuItem.Name = "LoadValueToolStripMenuItem"
        Me.LoadValueToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.LoadValueToolStripMenuItem.Text = "Load Value"
        '
        'mnuCtxLoadFromFile
        '
        Me.mnuCtxLoadFromFile.Image = CType(resources.GetObject("mnuCtxLoadFromFile.Image"), System.Drawing.Image)
        Me.mnuCtxLoadFromFile.Name = "mnuCtxLoadFromFile"
        Me.mnuCtxLoadFromFile.Size = New System.Drawing.Size(196, 26)
        Me.mnuCtxLoadFromFile.Text = "From File"
        '
        'mnuCtxLoadFromSnapshot
        '
        Me.mnuCtxLoadFromSnapshot.Image = CType(resources.GetObject("mnuCtxLoadFromSnapshot.Image"), System.Drawing.Image)
        Me.mnuCtxLoadFromSnapshot.Name = "mnuCtxLoadFromSnapshot"
        Me.mnuCtxLoadFromSnapshot.Size = New System.Drawing.Size(196, 26)
        Me.mnuCtxLoadFromSnapshot.Text = "From Snapshot"
        '
        'mnuCtxLoadFromClipboard
        '
        Me.mnuCtxLoadFromClipboard.Image = CType(resources.GetObject("mnuCtxLoadFromClipboard.Image"), System.Drawing.Image)
        Me.mnuCtxLoadFromClipboard.Name = "mnuCtxLoadFromClipboard"
        Me.mnuCtxLoadFromClipboard.Size = New System.Drawing.Size(196, 26)
        Me.mnuCtxLoadFromClipboard.Text = "From Clipboard"
        '
        'mnuCtxArrayViewLimit
        '
        Me.mnuCtxArrayViewLimit.Image = CType(resources.GetObject("mnuCtxArrayViewLimit.Image"), System.Drawing.Image)
        Me.mnuCtxArrayViewLimit.Name = "mnuCtxArrayViewLimit"
        Me.mnuCtxArrayViewLimit.Size = New System.Drawing.Size(190, 26)
        Me.mnuCtxArrayViewLimit.Text = "Array View Limit"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(187, 6)
        '
        'mnuCtxRootHere
        '
        Me.mnuCtxRootHere.Image = CType(resources.GetObject("mnuCtxRootHere.Image"), System.Drawing.Image)
        Me.mnuCtxRootHere.Name = "mnuCtxRootHere"
        Me.mnuCtxRootHere.Size = New System.Drawing.Size(190, 26)
        Me.mnuCtxRootHere.Text = "Root Here"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(187, 6)
        '
        'mnuCtxCollapse
        '
        Me.mnuCtxCollapse.Image = My.Resources.Resources.Collapse
        Me.mnuCtxCollapse.Name = "mnuCtxCollapse"
        Me.mnuCtxCollapse.Size = New System.Drawing.Size(190, 26)
        Me.mnuCtxCollapse.Text = "Collapse"
        '
        'mnuCtxExpand
        '
        Me.mnuCtxExpand.Image = My.Resources.Resources.Expand
        Me.mnuCtxExpand.Name = "mnuCtxExpand"
        Me.mnuCtxExpand.Size = New System.Drawing.Size(190, 26)
        Me.mnuCtxExpand.Text = "Expand"
        '
        'LvVars
        '
        Me.LvVars.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.LvVars.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvVars.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LvVars.Location = New System.Drawing.Point(0, 0)
        Me.LvVars.Name = "LvVars"
        Me.LvVars.Rows.Count = 1
        Me.LvVars.Rows.DefaultSize = 19
        Me.LvVars.Size = New System.Drawing.Size(512, 286)
        Me.LvVars.TabIndex = 0
        Me.LvVars.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.System
        '
        'LvValues
        '
        Me.LvValues.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.LvValues.Dock = System.Windows.Forms.DockStyle.Right
        Me.LvValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LvValues.Location = New System.Drawing.Point(512, 0)
        Me.LvValues.Name = "LvValues"
        Me.LvValues.Rows.Count = 1
        Me.LvValues.Rows.DefaultSize = 19
        Me.LvValues.Size = New System.Drawing.Size(319, 286)
        Me.LvValues.TabIndex = 2
        Me.LvValues.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.System
        '
        'ucVars
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.LvVars)
        Me.Controls.Add(Me.LvValues)
        Me.Name = "ucVars"
        Me.Size = New System.Drawing.Size(831, 286)
        Me.ctxMenu.ResumeLayout(False)
        CType(Me.LvVars, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents SaveValueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuCtxSaveToFile As ToolStripMenuItem
    Friend WithEvents mnuCtxSaveToSnapshot As ToolStripMenuItem
    Friend WithEvents mnuCtxViewValue As ToolStripMenuItem
    Friend WithEvents mnuCtxInspectBytes As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents mnuCtxArrayViewLimit As ToolStripMenuItem
    Friend WithEvents mnuCtxSaveToClipboard As ToolStripMenuItem
    Friend WithEvents LoadValueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuCtxLoadFromFile As ToolStripMenuItem
    Friend WithEvents mnuCtxLoadFromSnapshot As ToolStripMenuItem
    Friend WithEvents mnuCtxLoadFromClipboard As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
End Class
