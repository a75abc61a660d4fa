' Both methods set StdChoosen to the given standard and set EditFlag (False to start, True to
' update) before showing frmCams32 modally.
Namespace Cam
Public Class clsCams
	
	Public Sub StartCams(ByVal StandardChoosen As Short)
		Dim frmCams As New frmCams32
		
		StdChoosen = StandardChoosen
		EditFlag = False
		frmCams.ShowDialog()
	End Sub
	
	Public Sub UpdateCams(ByVal StandardChoosen As Short)
		Dim frmCams As New frmCams32
		
		StdChoosen = StandardChoosen
		EditFlag = True
		frmCams.ShowDialog()
	End Sub
End Class
End Namespace
