''' <summary>
''' Clipboard text for the variable browser's copy and paste items:
''' setting goes through ThreadWrapperUtils' STA thread; reading gives "" when the clipboard holds
''' no text.
''' </summary>
Friend Module ClipboardUtility

    Public Sub SetClipboardTextThreadSafe(ByVal text As String)
        GardeFen.VisualBasic.Utility.ThreadWrapperUtils.CopyToClipboard_ThreadSafe(text, TextDataFormat.UnicodeText)
    End Sub

    Public Function GetClipboardText() As String
        If Not Clipboard.ContainsText() Then Return ""
        Return Clipboard.GetText()
    End Function

End Module
