' Opens the chains form as a modal dialog after setting StdChoosen and EditFlag: EditFlag is False
' to start a new entry and True to update one.
Option Strict Off
Option Explicit On
Namespace Chain
Public Class clsChains
	Public Sub StartChains(ByVal StandardChoosen As Short)
		
		Dim frmChains As New frmChains
		StdChoosen = StandardChoosen
		EditFlag = False
		
		frmChains.ShowDialog()
	End Sub
	Public Sub UpdateChains(ByVal StandardChoosen As Short)
		
		Dim frmChains As New frmChains
		StdChoosen = StandardChoosen
		EditFlag = True
		
		frmChains.ShowDialog()
	End Sub
End Class
End Namespace
