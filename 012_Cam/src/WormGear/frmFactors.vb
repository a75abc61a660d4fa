' Sets up help and appearance for a results form: the Help button and an F1 help request both open
' the same topic in the same compiled help file, and loading applies a common font, button style
' and text box color.
Imports SEERCommon

Namespace WormGear
Friend Class frmFactors


    ''' <summary>
    ''' Passes this form as the owner of the help window.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)

        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcResults.htm")

    End Sub

    Private Sub frmFactors_HelpRequested(ByVal sender As Object, _
      ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcResults.htm")

    End Sub

    Private Sub frmFactors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Replaces the designer font before the styling helpers run.
        Dim myFont As New Font(Font_Name, Font_Size)
        Me.Font = myFont

        SetFlatStyleForAllButtons(Me)
        SetBackColorForAllTextBoxes(Me)

    End Sub
End Class
End Namespace
