' Clears modIOVariables.EditFlag, copies the chosen standard into the module-level StdChoosen,
' then shows the column form modally and disposes it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Column
Module modStartUpStub

	Public StdChoosen As Short
    Public Sub StartUpProc(ByRef StandardChoosen As Short)
        Dim frm As New frmColumns
        modIOVariables.EditFlag = False
        StdChoosen = StandardChoosen
        frm.ShowDialog()
        frm.Dispose()
	End Sub
End Module
End Namespace
