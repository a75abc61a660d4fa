' Both methods set StdChoosen and EditFlag before ShowDialog, which blocks until the form closes;
' StartVBelt clears EditFlag, UpdateVBelt sets it.
Namespace VBelt
Public Class clsVBelt
    Public Sub StartVBelt(ByRef StandardChoosen As Short)
        Dim VBeltUI As New frmVBelt
        EditFlag = False
        StdChoosen = StandardChoosen
        VBeltUI.ShowDialog()
    End Sub

    Public Sub UpdateVBelt(ByRef StandardChoosen As Short)
        Dim VBeltUI As New frmVBelt
        StdChoosen = StandardChoosen
        EditFlag = True
        VBeltUI.ShowDialog()
    End Sub
End Class
End Namespace
