' Sets clipboard text from a new STA thread, which the Windows Forms clipboard requires; the
' method returns after Start without waiting, so the copy completes later.
Imports System.Windows.Forms

Public Module ThreadWrapperUtils

    Public Sub CopyToClipboard_ThreadSafe(text As String, format As TextDataFormat)

        Dim threadFunc = Function() As Boolean

                             My.Computer.Clipboard.Clear()
                             My.Computer.Clipboard.SetText(text, format)

                             Return True

                         End Function

        Dim thread = New ThreadWrapperGeneric(Of Boolean)(threadFunc)

        thread.Start()

    End Sub

End Module
