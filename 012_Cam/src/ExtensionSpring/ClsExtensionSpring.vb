' Opens the extension spring form as a modal dialog. It first sets EditFlag to False for a start
' or True for an update, and copies the chosen standard into stdChoosen.
Option Strict Off
Option Explicit On
Namespace ExtensionSpring
Public Class ClsExtensionSpring

    Public Sub StartExtensionSpring(ByRef StandardChoosen As Short)
        Dim frm1 As New frmExtensionSpring()
        EditFlag = False
        stdChoosen = StandardChoosen
        frm1.ShowDialog()
    End Sub

    Public Sub UpdateExtensionSpring(ByRef StandardChoosen As Short)
        Dim frm1 As New frmExtensionSpring
        stdChoosen = StandardChoosen
        EditFlag = True
        frm1.ShowDialog()
    End Sub
End Class
End Namespace
