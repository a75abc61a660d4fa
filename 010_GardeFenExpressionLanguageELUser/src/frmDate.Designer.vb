Partial Class frmDate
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
  Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDate))
    Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar
    Me.SuspendLayout()
    '
    'MonthCalendar1
    '
    Me.MonthCalendar1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MonthCalendar1.Location = New System.Drawing.Point(0, 0)
    Me.MonthCalendar1.Name = "MonthCalendar1"
    Me.MonthCalendar1.TabIndex = 0
    '
    'frmDate
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSize = True
    Me.ClientSize = New System.Drawing.Size(192, 158)
    Me.Controls.Add(Me.MonthCalendar1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmDate"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Date"
    Me.ResumeLayout(False)

  End Sub
End Class
