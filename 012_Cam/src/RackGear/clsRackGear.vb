' Opens a fresh modal frmRackGear after storing the chosen standard in StdChoosen and setting
' EditFlag, False for StartRackGear and True for UpdateRackGear.
Namespace RackGear
Public Class clsRackGear
    Public Sub StartRackGear(ByRef StandardChoosen As Short)
        Dim frmRackGear_drt As New frmRackGear
        StdChoosen = StandardChoosen
        EditFlag = False
        frmRackGear_drt.ShowDialog()
    End Sub
    Public Sub UpdateRackGear(ByRef StandardChoosen As Short)
        Dim frmRackGear_drt As New frmRackGear
        StdChoosen = StandardChoosen
        EditFlag = True
        frmRackGear_drt.ShowDialog()
    End Sub
End Class
End Namespace
