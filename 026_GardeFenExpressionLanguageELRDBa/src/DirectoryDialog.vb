''' <summary>
''' Folder picker used by UIGetFolder: BrowseFor chooses whether files are shown too, Title is the
''' prompt, Selected the chosen path after ShowDialog returns OK.
''' </summary>
Public Class DirectoryDialog
    Public Enum BrowseForTypes As Integer
        BIF_RETURNONLYFSDIRS = &H1
        BIF_BROWSEINCLUDEFILES = &H4000
    End Enum

    Public Property BrowseFor As BrowseForTypes = BrowseForTypes.BIF_RETURNONLYFSDIRS
    Public Property Title As String = ""
    Public Property Selected As String = ""

    Public Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        If BrowseFor = BrowseForTypes.BIF_BROWSEINCLUDEFILES Then
            Using dlg As New OpenFileDialog
                dlg.Title = Title
                dlg.CheckFileExists = False
                dlg.ValidateNames = False
                dlg.FileName = "*"
                Dim r As DialogResult = dlg.ShowDialog(owner)
                If r = DialogResult.OK Then Selected = dlg.FileName
                Return r
            End Using
        End If
        Using dlg As New FolderBrowserDialog
            dlg.Description = Title
            Dim r As DialogResult = dlg.ShowDialog(owner)
            If r = DialogResult.OK Then Selected = dlg.SelectedPath
            Return r
        End Using
    End Function
End Class
