' Shows a worm-gear results form whose Help button and F1 key both open the same topic in a
' compiled HTML help file, and which applies a shared font and control styling when it loads.
Imports SEERCommon


Namespace WormGear
Friend Class frmFactorsDIN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes every help request through one call that passes this form as the owner window.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, _
        ByVal HtmlTopicFileName As String)

        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnHelp.Click

        ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcResults.htm")

    End Sub

    Private Sub frmFactorsDIN_HelpRequested(ByVal sender As Object, _
        ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested

        ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcResults.htm")

    End Sub


    Private Sub frmFactorsDIN_Load(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                            Handles MyBase.Load

        ' The form font is set before styling the buttons and text boxes.
        Dim font1 As New System.Drawing.Font(Font_Name, Font_Size)
        Me.Font = font1

        Call SetFlatStyleForAllButtons(Me)
        Call SetBackColorForAllTextBoxes(Me)

    End Sub

End Class
End Namespace
