' Starting clears a shared edit flag before start-up; updating stores the standard, sets the flag,
' then shows the shaft form modally.
Namespace Shaft
Public Class clsShaft
    Public Sub StartShaft(ByVal StandardChoosen As Short)
        EditFlag = False
        StartUpProc(StandardChoosen)
    End Sub
    Public Sub UpdateShaft(ByVal StandardChoosen As Short)
        stdChoosen = StandardChoosen
        EditFlag = True
        Dim Shaft As New frmShaft()
        Shaft.ShowDialog()
    End Sub
End Class

End Namespace
