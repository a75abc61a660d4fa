' Guide form for worm gear input whose cooling option turns the lubrication choices on or off, and
' whose load step sets the cooling group from StdChoosen and applies the shared font and styling.
' The Help button and the F1 key both open the same help topic.
Namespace WormGear
Friend Class frmGuide

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CheckOilCooling_CheckedChanged(sender As Object, e As EventArgs) Handles CheckOilCooling.CheckedChanged
        Try
            ' Checking oil cooling enables the lubrication radios and selects splash lubrication
            ' by default. Unchecking disables them but leaves the last selection in place.
            If CheckOilCooling.Checked Then
                groupLubrication.Enabled = True
                RadioSplashLubrication.Enabled = True
                RadioOilLubrication.Enabled = True
                RadioSplashLubrication.Checked = True
            Else
                groupLubrication.Enabled = False
                RadioSplashLubrication.Enabled = False
                RadioOilLubrication.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowHtmlHelp(ChmHelpFileName As String, HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ShowHtmlHelp("SEER_Help.chm", "WormGear_DesignTab.htm")
    End Sub

    ''' <summary>
    ''' Handles the form's own HelpRequested event, so F1 opens the same topic as btnHelp.
    ''' </summary>
    Private Sub Material_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHtmlHelp("SEER_Help.chm", "WormGear_DesignTab.htm")
    End Sub

    Private Sub frmGuide_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only the value 1 disables the cooling group. Every other value of StdChoosen enables it.
        If StdChoosen = 1 Then
            groupCooling.Enabled = False
        Else
            groupCooling.Enabled = True
        End If

        Dim formFont As Font = New Font(Font_Name, Font_Size)
        Me.Font = formFont

        Globals.SetFlatStyleForAllButtons(Me)
        Globals.SetBackColorForAllTextBoxes(Me)
    End Sub

End Class
End Namespace
