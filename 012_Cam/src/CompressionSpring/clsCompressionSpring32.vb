' Shows the compression spring form modally in either new or edit mode. Both methods copy the
' chosen standard into modIOVariables.stdChoosen. They differ only in the EditFlag value, False to
' start and True to update, and in whether the flag or the standard is set first.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Namespace CompressionSpring
Public Class clsCompressionSpring32

    Public Sub StartCompressionSpring(ByRef StandardChoosen As Short)
        Dim frmCompressionSpring As New frmCompressionSpring32
        modIOVariables.EditFlag = False
        modIOVariables.stdChoosen = StandardChoosen
        frmCompressionSpring.ShowDialog()
    End Sub

    Public Sub UpdateCompressionSpring(ByRef StandardChoosen As Short)
        Dim frmCompressionSpring As New frmCompressionSpring32
        modIOVariables.stdChoosen = StandardChoosen
        modIOVariables.EditFlag = True
        frmCompressionSpring.ShowDialog()
    End Sub
End Class
End Namespace
