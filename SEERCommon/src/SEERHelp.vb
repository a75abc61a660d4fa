Imports System.IO

''' <summary>
''' Help of the SEER calculators. A help file (e.g. "SEER_Help.chm") is looked for in the folder of
''' setting HelpDirectory (by default SEER\Help in the output folder); a topic is opened from the
''' folder of the same name beside it (SEER_Help\Beams_DesignTab.htm) when that is there, else the
''' help file itself. A missing file is reported to the user.
''' </summary>
Public NotInheritable Class SEERHelp

    Private Sub New()
    End Sub

    Public Shared Sub ShowHtmlHelp(ByVal Owner As Form, ByVal HelpFile As String, ByVal Topic As String)
        Dim lFolder As String = SEERRegistryClass.ReadSetting("HelpDirectory", "Help")
        Dim lHelpFile As String = Path.Combine(lFolder, FileUtils.LocalPath(HelpFile))
        Dim lTopicFile As String = ""
        If Topic IsNot Nothing AndAlso Topic <> "" Then
            lTopicFile = Path.Combine(Path.Combine(lFolder, Path.GetFileNameWithoutExtension(HelpFile)), FileUtils.LocalPath(Topic))
        End If
        Dim lOpen As String = ""
        If lTopicFile <> "" AndAlso File.Exists(lTopicFile) Then
            lOpen = lTopicFile
        ElseIf File.Exists(lHelpFile) Then
            lOpen = lHelpFile
        End If
        If lOpen = "" Then
            MessageBox.Show(Owner, "The help file is missing: " & lHelpFile, "Help", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Try
            Process.Start(New ProcessStartInfo(lOpen) With {.UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show(Owner, "The help file could not be opened: " & lOpen & vbCrLf & ex.Message, "Help", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
