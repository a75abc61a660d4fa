' Shows the spur gear form as a modal dialog after storing the chosen standard and an edit flag in
' shared state; the two entry points differ only in that flag.
Namespace SpurGear
Public Class clsSpurGear

    Public Sub StartSpurGear(ByRef StandardChoosen As Short)
        Dim obj As New frmSpurGear
        stdChoosen = StandardChoosen
        EditFlag = False
        obj.ShowDialog()
    End Sub

    Public Sub UpdateSpurGear(ByRef StandardChoosen As Short)
        Dim obj As New frmSpurGear
        stdChoosen = StandardChoosen
        EditFlag = True
        obj.ShowDialog()
    End Sub


End Class
End Namespace
