' Hook-type selection dialog for extension spring design: the caller sets SelectedHookType before
' showing it, and on load that value preselects a list item by index. Load also applies the
' language strings, font and shared button and text box styling. OK closes with an OK result,
' while F1 and the Help button open the same help topic.
Namespace ExtensionSpring
Friend Class frmExtensionSelectHookForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read on load as a zero-based item index into ListView1, so it must be set before the form
    ''' loads and lie within the item count.
    ''' </summary>
    Public SelectedHookType As Short

    Private Sub frmExtensionSelectHookForm_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try
            ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    Private Sub frmExtensionSelectHookForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        Me.Cursor = Cursors.WaitCursor

        Mapstrings()
        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)

        ListView1.Items.Item(SelectedHookType).Selected = True

        Me.Cursor = Cursors.Default
        Exit Sub
' Any failure, such as an index beyond the list, lands here, and the cursor is reset so it does
' not stay as a wait cursor.
ErrorHandler:
        Me.Cursor = Cursors.Default
        MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
    End Sub
    Private Sub Mapstrings()

        Dim SpringWindowsFont As System.Drawing.Font
        SpringWindowsFont = New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = SpringWindowsFont

        ' reading some text from the language file
        Me.Text = HookTypeFormCaption
        lblHookType.Text = HookTypelblCaption

        ' setting the button strings from the language file
        btnHelp.Text = ButtonHelp
        btnOk.Text = ButtonOK

    End Sub
    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        ' Setting DialogResult lets a ShowDialog caller see OK, while closing by the window frame
        ' gives a non-OK result.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ListView1.SelectedItems.Item(0).BackColor = System.Drawing.Color.Transparent
    End Sub
    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        Try
            ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

End Class
End Namespace
