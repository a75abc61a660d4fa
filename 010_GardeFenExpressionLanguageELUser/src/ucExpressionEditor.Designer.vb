<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucExpressionEditor
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.rtbExpression = New ucRTB()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlOperators = New System.Windows.Forms.FlowLayoutPanel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.tabLists = New System.Windows.Forms.TabControl()
        Me.tabVars = New System.Windows.Forms.TabPage()
        Me.ucVars1 = New ucVars()
        Me.tabFunctions = New System.Windows.Forms.TabPage()
        Me.ucFunctions1 = New ucFunctions()
        Me.txtFunctionFilter = New System.Windows.Forms.TextBox()
        Me.tabTags = New System.Windows.Forms.TabPage()
        Me.ucConstantTags1 = New ucConstantTags()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.pnlTop.SuspendLayout()
        Me.tabLists.SuspendLayout()
        Me.tabVars.SuspendLayout()
        Me.tabFunctions.SuspendLayout()
        Me.tabTags.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.rtbExpression)
        Me.pnlTop.Controls.Add(Me.lblStatus)
        Me.pnlTop.Controls.Add(Me.pnlOperators)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(600, 200)
        Me.pnlTop.TabIndex = 0
        '
        'rtbExpression
        '
        Me.rtbExpression.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbExpression.Name = "rtbExpression"
        Me.rtbExpression.TabIndex = 1
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(600, 20)
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlOperators
        '
        Me.pnlOperators.AutoSize = True
        Me.pnlOperators.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOperators.Name = "pnlOperators"
        Me.pnlOperators.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(600, 4)
        Me.Splitter1.TabStop = False
        '
        'tabLists
        '
        Me.tabLists.Controls.Add(Me.tabVars)
        Me.tabLists.Controls.Add(Me.tabFunctions)
        Me.tabLists.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabLists.Name = "tabLists"
        Me.tabLists.TabIndex = 2
        '
        'tabVars
        '
        Me.tabVars.Controls.Add(Me.ucVars1)
        Me.tabVars.Name = "tabVars"
        Me.tabVars.Text = "Variables"
        '
        'ucVars1
        '
        Me.ucVars1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucVars1.Name = "ucVars1"
        '
        'tabFunctions
        '
        Me.tabFunctions.Controls.Add(Me.ucFunctions1)
        Me.tabFunctions.Controls.Add(Me.txtFunctionFilter)
        Me.tabFunctions.Name = "tabFunctions"
        Me.tabFunctions.Text = "Functions"
        '
        'ucFunctions1
        '
        Me.ucFunctions1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucFunctions1.Name = "ucFunctions1"
        '
        'txtFunctionFilter
        '
        Me.txtFunctionFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtFunctionFilter.Name = "txtFunctionFilter"
        '
        'tabTags
        '
        Me.tabTags.Controls.Add(Me.ucConstantTags1)
        Me.tabTags.Name = "tabTags"
        Me.tabTags.Text = "Tags"
        '
        'ucConstantTags1
        '
        Me.ucConstantTags1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucConstantTags1.Name = "ucConstantTags1"
        '
        'pnlButtons
        '
        Me.pnlButtons.AutoSize = True
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Controls.Add(Me.btnCheck)
        Me.pnlButtons.Controls.Add(Me.btnHelp)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 26)
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 26)
        Me.btnOK.Text = "OK"
        '
        'btnCheck
        '
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.Size = New System.Drawing.Size(80, 26)
        Me.btnCheck.Text = "Check"
        '
        'btnHelp
        '
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(80, 26)
        Me.btnHelp.Text = "Help"
        '
        'ucExpressionEditor
        '
        Me.Controls.Add(Me.tabLists)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = "ucExpressionEditor"
        Me.Size = New System.Drawing.Size(600, 450)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.tabLists.ResumeLayout(False)
        Me.tabVars.ResumeLayout(False)
        Me.tabFunctions.ResumeLayout(False)
        Me.tabFunctions.PerformLayout()
        Me.tabTags.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents rtbExpression As ucRTB
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pnlOperators As System.Windows.Forms.FlowLayoutPanel
    Public WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tabLists As System.Windows.Forms.TabControl
    Friend WithEvents tabVars As System.Windows.Forms.TabPage
    Friend WithEvents ucVars1 As ucVars
    Friend WithEvents tabFunctions As System.Windows.Forms.TabPage
    Friend WithEvents ucFunctions1 As ucFunctions
    Friend WithEvents txtFunctionFilter As System.Windows.Forms.TextBox
    Friend WithEvents tabTags As System.Windows.Forms.TabPage
    Friend WithEvents ucConstantTags1 As ucConstantTags
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCheck As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
