Imports System.Windows


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConstantTags
   Inherits System.Windows.Forms.UserControl

   'UserControl overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Me.lvTags = New System.Windows.Forms.ListView()
      Me.chTag = New System.Windows.Forms.ColumnHeader()
      Me.chDescription = New System.Windows.Forms.ColumnHeader()
      Me.SuspendLayout()
      '
      'lvTags
      '
      Me.lvTags.CheckBoxes = True
      Me.lvTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTag, Me.chDescription})
      Me.lvTags.Dock = System.Windows.Forms.DockStyle.Fill
      Me.lvTags.HideSelection = False
      Me.lvTags.Location = New System.Drawing.Point(0, 0)
      Me.lvTags.MultiSelect = False
      Me.lvTags.Name = "lvTags"
      Me.lvTags.Size = New System.Drawing.Size(579, 297)
      Me.lvTags.TabIndex = 0
      Me.lvTags.UseCompatibleStateImageBehavior = False
      Me.lvTags.View = System.Windows.Forms.View.Details
      '
      'chTag
      '
      Me.chTag.Text = "Tag"
      Me.chTag.Width = 190
      '
      'chDescription
      '
      Me.chDescription.Text = "Description"
      Me.chDescription.Width = 423
      '
      'ucConstantTags
      '
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
      Me.Controls.Add(Me.lvTags)
      Me.Name = "ucConstantTags"
      Me.Size = New System.Drawing.Size(579, 297)
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents lvTags As System.Windows.Forms.ListView
   Friend WithEvents chTag As System.Windows.Forms.ColumnHeader
   Friend WithEvents chDescription As System.Windows.Forms.ColumnHeader
End Class
