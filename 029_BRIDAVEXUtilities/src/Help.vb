' Opens a compiled HTML help file from the installation folder at one fixed topic, parented to a
' given control. If opening throws, a localized message with the file path is shown instead. The
' constructor fixes the path once, and ShowHelp reuses it on every call.
Imports BRIDAVEX.Base
Imports CADTeam.Common

Public Class Help
	Public Enum PROJECT_ID As Integer
		Administrator_A
		Administrator_S
		Administrator_RT
		CustomEdgeBarAdmin
		CustomEdgeBar
		OrganizerAdmin
		Organizer_A
		Organizer_S
		PartFactory
		PartFinder_A
		PartFinder_S
		PartFinder_RT
		PartKeeper
		PFAdvanced
		Piping
		PlottingAdmin
		Plotting
		SMAPWizard
		ViewUpdaterAdmin
		ViewUpdater
		DocumentManager
		PartEditor
		Installation
		Upgrade4x_5
	End Enum

	Private sHelpPath As String
	Private Shared ProjNames() As String = {"PFAdvanced", "PartFinder", "PartFinderRT", "PFAdvanced", "PFAdvanced", _
											"PFAdvanced", "PFAdvanced", "Organizer", "PartFactory", "PartFinder", _
											"PartFinder", "PartFinderRT", "PartKeeper", "PFAdvanced", "Piping", _
											"Plotting", "Plotting", "PFAdvanced", "ViewUpdater", "ViewUpdater", _
											"PFAdvanced", "PFAdvanced", "", "", ""}
	Private Shared ProjNamesTitle() As String = {"Administrator", "Administrator", "Administrator", "CustomEdgeBar Administrator", "CustomEdgeBar", _
											"Organizer Administrator", "Organizer", "Organizer", "PartFactory", "PartFinder", _
											"PartFinder", "PartFinder", "PartKeeper", "PFAdvanced", "Piping", _
											"Plotting Administrator", "Plotting", "SMAPWizard", "ViewUpdater Administrator", "ViewUpdater", _
											"Document Manager", "PartEditor", "", "", ""}
	Public Sub New(ByVal id As PROJECT_ID)
		' The path comes from the install path plus fixed subfolders and file name; the id
		' argument does not affect it.
		Me.sHelpPath = FileServer.BuildPath(FileServer.GetSEInstallPath, "ResDLLs", "0009", "sesync.chm")
	End Sub
	'method for showing help
	Public Sub ShowHelp(ctrl As System.Windows.Forms.Control)
		Try
			' The topic id is a constant, so every caller opens the same topic whatever control is
			' passed.
			System.Windows.Forms.Help.ShowHelp(ctrl, Me.sHelpPath, System.Windows.Forms.HelpNavigator.TopicId, (100108).ToString())
		Catch NE As Exception
			' Any exception from ShowHelp is caught here, and the message names the path that
			' could not be opened.
			MsgBox(Singleton(Of LRS).Instance("strHelpIsNotAvailable", "#<strHelpIsNotAvailable>") & ControlChars.NewLine & _
				   Singleton(Of LRS).Instance("strCannotOpen", "#<strCannotOpen>") & " '" & sHelpPath & ".", MsgBoxStyle.Critical, LogMan.strApp)
		End Try

	End Sub
End Class
