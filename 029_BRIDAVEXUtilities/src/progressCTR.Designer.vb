Partial Class progressCTR
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMain As Windows.Forms.Label
    Friend WithEvents lblSub As Windows.Forms.Label
    Friend WithEvents prgSub As BRIDAVEX.Controls.ctrProgressBarFlat
    Friend WithEvents prgMain As BRIDAVEX.Controls.ctrProgressBarFlat

    'NOTE: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.lblMain = New System.Windows.Forms.Label()
        Me.prgSub = New BRIDAVEX.Controls.ctrProgressBarFlat()
        Me.prgMain = New BRIDAVEX.Controls.ctrProgressBarFlat()
        Me.SuspendLayout
        '
        'lblSub
        '
        Me.lblSub.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblSub.Location = New System.Drawing.Point(16, 104)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(504, 36)
        Me.lblSub.TabIndex = 1
        '
        'lblMain
        '
        Me.lblMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblMain.Location = New System.Drawing.Point(16, 20)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(504, 40)
        Me.lblMain.TabIndex = 0
        '
        'prgSub
        '
        Me.prgSub.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.prgSub.CounterColor = BRIDAVEX.Controls.ctrProgressBarFlat.CounterColors.Black
        Me.prgSub.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
        Me.prgSub.Location = New System.Drawing.Point(16, 148)
        Me.prgSub.Maximum = 0
        Me.prgSub.Minimum = 0
        Me.prgSub.Name = "prgSub"
        Me.prgSub.ProgressColor = BRIDAVEX.Controls.ctrProgressBarFlat.ProgressColors.DarkGreen
        Me.prgSub.ProgressValue = 0
        Me.prgSub.ShowBorder = true
        Me.prgSub.ShowBorderOfCounter = true
        Me.prgSub.ShowCounter = true
        Me.prgSub.Size = New System.Drawing.Size(504, 20)
        Me.prgSub.TabIndex = 3
        Me.prgSub.Value = 0
        '
        'prgMain
        '
        Me.prgMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.prgMain.CounterColor = BRIDAVEX.Controls.ctrProgressBarFlat.CounterColors.Black
        Me.prgMain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
        Me.prgMain.Location = New System.Drawing.Point(16, 68)
        Me.prgMain.Maximum = 0
        Me.prgMain.Minimum = 0
        Me.prgMain.Name = "prgMain"
        Me.prgMain.ProgressColor = BRIDAVEX.Controls.ctrProgressBarFlat.ProgressColors.DarkGreen
        Me.prgMain.ProgressValue = 0
        Me.prgMain.ShowBorder = true
        Me.prgMain.ShowBorderOfCounter = true
        Me.prgMain.ShowCounter = true
        Me.prgMain.Size = New System.Drawing.Size(504, 20)
        Me.prgMain.TabIndex = 4
        Me.prgMain.Value = 0
        '
        'progressCTR
        '
        Me.Controls.Add(Me.prgMain)
        Me.Controls.Add(Me.prgSub)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.lblMain)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
        Me.Name = "progressCTR"
        Me.Size = New System.Drawing.Size(536, 192)
        Me.ResumeLayout(false)

End Sub

End Class
