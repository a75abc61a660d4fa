' Opens the beam dialog modally in new-entry mode, after clearing the global edit flag and storing
' the chosen standard.
Option Explicit On
Namespace Beam
Module modStartUpStub
    Public StdChoosen As Short
    Public Sub StartUpProc(ByRef StandardChoosen As Short)
        Dim frm As New Beam.frmBeams
        Beam.modGlobal.EditFlag = False
        StdChoosen = StandardChoosen
        frm.ShowDialog()
    End Sub

End Module
End Namespace
