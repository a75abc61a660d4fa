Namespace WormGear
''' <summary>
''' Opens the worm gear dialog modally. StdChoosen and EditFlag are set first, so they are in place
''' while the dialog runs.
''' </summary>
Public Class clsWormGear

	''' <summary>
	''' To Start Worm Gear Design
	''' </summary>
	''' <param name="StandardChoosen">Accepts DIN and ANSI</param>
	''' 
	Public Sub StartWormGear(ByVal StandardChoosen As Short)

		Dim F_WormGear As New frmWormGear
		StdChoosen = StandardChoosen
		EditFlag = False
		F_WormGear.ShowDialog()
		F_WormGear.Dispose()

	End Sub

	''' <summary>
	''' To Update or Modify Worm Gear Design
	''' </summary>
	''' <param name="StandardChoosen">Accepts DIN and ANSI</param>
	''' 
	Public Sub UpdateWormGear(ByVal StandardChoosen As Short)

		Dim F_WormGear As New frmWormGear
		StdChoosen = StandardChoosen
		' True here marks editing an existing design.
		EditFlag = True
		F_WormGear.ShowDialog()
		F_WormGear.Dispose()

	End Sub

End Class
End Namespace
