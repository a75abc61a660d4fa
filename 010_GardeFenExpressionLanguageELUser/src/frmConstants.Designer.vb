Partial Class frmConstants
  Inherits System.Windows.Forms.Form

  'Ovverride di Dispose allo scopo di pulire l'elenco dei componenti.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Richiesto da Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTA: la procedura che segue è richiesta da Windows Form Designer
  'Può essere modificata con l'utilizzo del Windows Form Designer. 
  'Non modificarla nell'editor del codice.
  Friend WithEvents OptStructure As System.Windows.Forms.RadioButton
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents OptNumList As System.Windows.Forms.RadioButton
  Friend WithEvents OptStrList As System.Windows.Forms.RadioButton
  Friend WithEvents Opt3DVec As System.Windows.Forms.RadioButton
  Friend WithEvents Opt4Mx As System.Windows.Forms.RadioButton
  Friend WithEvents OptNumTab As System.Windows.Forms.RadioButton
  Friend WithEvents OptStrTab As System.Windows.Forms.RadioButton
  Friend WithEvents OptEmpty As System.Windows.Forms.RadioButton
  Friend WithEvents lblPreview As System.Windows.Forms.Label
  Friend WithEvents txtPreview As System.Windows.Forms.RichTextBox
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConstants))
    Me.OptNumList = New System.Windows.Forms.RadioButton
    Me.OptStrList = New System.Windows.Forms.RadioButton
    Me.Opt3DVec = New System.Windows.Forms.RadioButton
    Me.Opt4Mx = New System.Windows.Forms.RadioButton
    Me.OptNumTab = New System.Windows.Forms.RadioButton
    Me.OptStrTab = New System.Windows.Forms.RadioButton
    Me.OptEmpty = New System.Windows.Forms.RadioButton
    Me.OptStructure = New System.Windows.Forms.RadioButton
    Me.btnOK = New System.Windows.Forms.Button
    Me.lblPreview = New System.Windows.Forms.Label
    Me.txtPreview = New System.Windows.Forms.RichTextBox
    Me.SuspendLayout()
    '
    'OptNumList
    '
    Me.OptNumList.Location = New System.Drawing.Point(17, 16)
    Me.OptNumList.Name = "OptNumList"
    Me.OptNumList.Size = New System.Drawing.Size(130, 19)
    Me.OptNumList.TabIndex = 0
    Me.OptNumList.Text = "List of numbers"
    '
    'OptStrList
    '
    Me.OptStrList.Location = New System.Drawing.Point(17, 41)
    Me.OptStrList.Name = "OptStrList"
    Me.OptStrList.Size = New System.Drawing.Size(130, 19)
    Me.OptStrList.TabIndex = 1
    Me.OptStrList.Text = "List of strings"
    '
    'Opt3DVec
    '
    Me.Opt3DVec.Location = New System.Drawing.Point(17, 66)
    Me.Opt3DVec.Name = "Opt3DVec"
    Me.Opt3DVec.Size = New System.Drawing.Size(130, 19)
    Me.Opt3DVec.TabIndex = 2
    Me.Opt3DVec.Text = "3D Vector"
    '
    'Opt4Mx
    '
    Me.Opt4Mx.Location = New System.Drawing.Point(17, 91)
    Me.Opt4Mx.Name = "Opt4Mx"
    Me.Opt4Mx.Size = New System.Drawing.Size(130, 19)
    Me.Opt4Mx.TabIndex = 3
    Me.Opt4Mx.Text = "4x4 Matrix"
    '
    'OptNumTab
    '
    Me.OptNumTab.Location = New System.Drawing.Point(17, 116)
    Me.OptNumTab.Name = "OptNumTab"
    Me.OptNumTab.Size = New System.Drawing.Size(130, 19)
    Me.OptNumTab.TabIndex = 4
    Me.OptNumTab.Text = "Table of numbers"
    '
    'OptStrTab
    '
    Me.OptStrTab.Location = New System.Drawing.Point(17, 141)
    Me.OptStrTab.Name = "OptStrTab"
    Me.OptStrTab.Size = New System.Drawing.Size(130, 19)
    Me.OptStrTab.TabIndex = 5
    Me.OptStrTab.Text = "Table of strings"
    '
    'OptEmpty
    '
    Me.OptEmpty.Location = New System.Drawing.Point(17, 166)
    Me.OptEmpty.Name = "OptEmpty"
    Me.OptEmpty.Size = New System.Drawing.Size(130, 19)
    Me.OptEmpty.TabIndex = 6
    Me.OptEmpty.Text = "Clear list / structure"
    '
    'OptStructure
    '
    Me.OptStructure.Location = New System.Drawing.Point(17, 191)
    Me.OptStructure.Name = "OptStructure"
    Me.OptStructure.Size = New System.Drawing.Size(130, 19)
    Me.OptStructure.TabIndex = 7
    Me.OptStructure.Text = "Initialized Structure"
    '
    'btnOK
    '
    Me.btnOK.BackColor = System.Drawing.SystemColors.Control
    Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnOK.Location = New System.Drawing.Point(178, 182)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(130, 36)
    Me.btnOK.TabIndex = 8
    Me.btnOK.Text = "&OK"
    Me.btnOK.UseVisualStyleBackColor = False
    '
    'lblPreview
    '
    Me.lblPreview.Location = New System.Drawing.Point(178, 8)
    Me.lblPreview.Name = "lblPreview"
    Me.lblPreview.Size = New System.Drawing.Size(127, 15)
    Me.lblPreview.TabIndex = 10
    Me.lblPreview.Text = "Format preview"
    '
    'txtPreview
    '
    Me.txtPreview.BackColor = System.Drawing.Color.Gainsboro
    Me.txtPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtPreview.Cursor = System.Windows.Forms.Cursors.Arrow
    Me.txtPreview.Location = New System.Drawing.Point(178, 26)
    Me.txtPreview.Name = "txtPreview"
    Me.txtPreview.Size = New System.Drawing.Size(130, 151)
    Me.txtPreview.TabIndex = 11
    Me.txtPreview.Text = ""
    '
    'frmConstants
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(323, 229)
    Me.Controls.Add(Me.lblPreview)
    Me.Controls.Add(Me.txtPreview)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.OptStructure)
    Me.Controls.Add(Me.OptEmpty)
    Me.Controls.Add(Me.OptStrTab)
    Me.Controls.Add(Me.OptNumTab)
    Me.Controls.Add(Me.Opt4Mx)
    Me.Controls.Add(Me.Opt3DVec)
    Me.Controls.Add(Me.OptStrList)
    Me.Controls.Add(Me.OptNumList)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmConstants"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Constants"
    Me.ResumeLayout(False)

  End Sub
End Class
