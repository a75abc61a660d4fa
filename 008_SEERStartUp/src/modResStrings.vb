' MapStrings opens two resource files and copies their strings, looked up by numeric ID, into
' module-level public variables. SEERResourceClass.ReadResourceString turns each file name into a
' full path from a registry key and loads it as a data library, which gives a handle. Each
' LoadResourceString call then reads one ID through that handle, keeping up to 256 characters and
' cutting at the first null. ReadResourceString must run before any LoadResourceString call on the
' same reader, because the handle comes from it. The function returns 1 only if every step
' completes, and 0 after any exception.
Option Strict On
Option Explicit On

Imports SEERCommon

Module modResStrings
	Public stdChoosen As Short
	Public Font_Name As String
	Public Font_Size As Single
	Public ProductTitle As String
	''' <summary>
	''' Holds 26 slots (0 to 25); MapStrings fills slots 0 to 24 from IDs 2 to 25 and 88.
	''' </summary>
	Public ResCompString(25) As String
	''' <summary>
	''' Holds 11 slots; MapStrings fills only slots 0 to 3, from IDs 31 to 34.
	''' </summary>
	Public ErrStrings(10) As String
	Public SplashStrings(4) As String
	Public Edit_ShaftDesigner1 As String
	Public Edit_ShaftDesigner2 As String
	Public Edit_ShaftDesigner3 As String
	Public Edit_ShaftDesigner4 As String
	Public Edit_CamDesigner1 As String
	Public Edit_CamDesigner2 As String
	Public Edit_CamDesigner3 As String
	Public Edit_CamDesigner4 As String
	Public Edit_SpurGearDesigner1 As String
	Public Edit_SpurGearDesigner2 As String
	Public Edit_SpurGearDesigner3 As String
	Public Edit_SpurGearDesigner4 As String
	Public Edit_BevelGearDesigner1 As String
	Public Edit_BevelGearDesigner2 As String
	Public Edit_BevelGearDesigner3 As String
	Public Edit_BevelGearDesigner4 As String
	Public Edit_CompSpringDesigner1 As String
	Public Edit_CompSpringDesigner2 As String
	Public Edit_CompSpringDesigner3 As String
	Public Edit_CompSpringDesigner4 As String
	Public Edit_ExtenSpringDesigner1 As String
	Public Edit_ExtenSpringDesigner2 As String
	Public Edit_ExtenSpringDesigner3 As String
	Public Edit_ExtenSpringDesigner4 As String
	Public Edit_SynchPulley1 As String
	Public Edit_SynchPulley2 As String
	Public Edit_SynchPulley3 As String
	Public Edit_SynchPulley4 As String
	Public Edit_VPulley1 As String
	Public Edit_VPulley2 As String
	Public Edit_VPulley3 As String
	Public Edit_VPulley4 As String
	Public Edit_Chains1 As String
	Public Edit_Chains2 As String
	Public Edit_Chains3 As String
	Public Edit_Chains4 As String
	Public Edit_WormGear1 As String
	Public Edit_WormGear2 As String
	Public Edit_WormGear3 As String
	Public Edit_WormGear4 As String
	Public Edit_Beam1 As String
	Public Edit_Beam2 As String
	Public Edit_Beam3 As String
	Public Edit_Beam4 As String
	Public Edit_Column1 As String
	Public Edit_Column2 As String
	Public Edit_Column3 As String
	Public Edit_Column4 As String
    Public Edit_Rackgear1 As String
    Public Edit_Rackgear2 As String
    Public Edit_Rackgear3 As String
    Public Edit_Rackgear4 As String
	Public Edit_ER As String
	Public Edit_Assembly As String
    Public Edit_Part As String
    Public strStandard As String
	Public strStandard1 As String
	Public strStandard2 As String
	Public strStandard3 As String
	Public strStandard4 As String
	Public strStandardType As String
	Public ResString(10) As String
	Public ReadOnlyErrString As String
	''' <summary>
	''' Set from the handle that ReadResourceString returns for the main file; 0 means that file
	''' could not be opened, and it keeps its value after MapStrings returns.
	''' </summary>
	Public ResourceHandle As Long
	''' <summary>
	''' Receives the full path that ReadResourceString builds from the registry directory and the
	''' file name, or an empty string on failure.
	''' </summary>
	Public ResourceFile As String

	Private Declare Function api_LoadString Lib "User32"  Alias "LoadStringA"(ByVal hInstance As Long, ByVal wID As Integer, ByVal lpBuffer As String, ByVal nBufferMax As Integer) As Long
	Private Declare Function api_LoadLibrary Lib "kernel32"  Alias "LoadLibraryA"(ByVal lpLibFileName As String) As Long
	''' <summary>
	''' Passed to each SEERCommon constructor, which compares it with its own constant; on a
	''' mismatch the reader is unauthorised and its ReadResourceString throws
	''' UnauthorizedAccessException.
	''' </summary>
	Private Const SEER_Password As String = "DTSEERV19"

	Public Function MapStrings() As Integer
        ' Two separate readers, one per resource file, each keeping its own file name; the bevel
        ' gear reader is used for a single string, ID 282.
        Dim SeerResource As New SEERCommon.SEERResourceClass(SEER_Password, "SEERStartUp.drx")
		Dim SeerReginal As New SEERCommon.SEERReginalSetttingsClass(SEER_Password)
        Dim SeerBGResource As New SEERCommon.SEERResourceClass(SEER_Password, "BevelGear.drx")
		Dim iIndex As Integer              ' Index variable which holds the ID of resource to be read from the resource file
		Dim lBGResourceHandle As Long = 0
		'************************************************************************
		Dim lResourceHandle As Long       ' Instance variable is used to hold handle to the resource
		'************************************************************************
		Try
            If IsNothing(SeerResource) Then
                Throw New System.Exception
            End If
            If IsNothing(SeerBGResource) Then
                Throw New System.Exception
            End If
			' The handle comes back through the ByRef argument; on an empty registry path or a
			' failed library load it stays 0 and the returned path is empty.
			ResourceFile = SeerResource.ReadResourceString(lResourceHandle)
			ResourceHandle = lResourceHandle
			' Without a handle no string can be read, so the method stops here and returns 0.
			If ResourceHandle = 0 Then
				Throw New System.Exception
			End If
			' Only the handle matters for the second file; the path it returns is discarded.
			SeerBGResource.ReadResourceString(lBGResourceHandle)
			If lBGResourceHandle = 0 Then
				Throw New System.Exception
			End If

			'Load Strings for forms
			iIndex = 62
			' Font name is the only string whose emptiness is treated as fatal; because it is read
			' first, a missing ID 62 stops the method before any other variable is set.
			Font_Name = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			If Font_Name = "" Then
				Throw New System.Exception
			End If

			iIndex = 63
			' ID 63 is read twice, once for the test and once for the value, and is converted to
			' the local decimal format before Convert.ToSingle. If LoadString finds no string, the
			' count is 0, Substring(0, 0) gives "", IsNumeric fails and the size falls back to 8.
			If IsNumeric(SeerResource.LoadResourceString(lResourceHandle, iIndex)) Then
				Font_Size = Convert.ToSingle(SeerReginal.Convert_DecimalNumToLocalisedDecimalNum(SeerResource.LoadResourceString(lResourceHandle, iIndex)))
			Else
				Font_Size = 8
			End If

			' Apart from the font name, each string is taken as returned, so a missing ID leaves
			' its variable as an empty string rather than raising an error.
			iIndex = 1
			ProductTitle = SeerResource.LoadResourceString(lResourceHandle, iIndex)

			' For this run of IDs, each slot is the ID minus 2, so ID 2 goes to slot 0 and ID 25
			' to slot 23.
			iIndex = 2
			ResCompString(0) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 3
			ResCompString(1) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 4
			ResCompString(2) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 5
			ResCompString(3) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 6
			ResCompString(4) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 7
            ResCompString(5) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 8
            ResCompString(6) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 9
            ResCompString(7) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 10
            ResCompString(8) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 11
            ResCompString(9) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 12
            ResCompString(10) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 13
            ResCompString(11) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 14
            ResCompString(12) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 15
            ResCompString(13) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 16
            ResCompString(14) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 17
            ResCompString(15) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 18
            ResCompString(16) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 19
            ResCompString(17) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 20
            ResCompString(18) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 21
            ResCompString(19) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 22
            ResCompString(20) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 23
            ResCompString(21) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 24
            ResCompString(22) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 25
            ResCompString(23) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			' IDs 26 to 30 fill the five standard strings in order.
			iIndex = 26
			strStandard = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 27
			strStandard1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 28
			strStandard2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 29
			strStandard3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 30
			strStandard4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			' IDs 31 to 34 map to ErrStrings slots 0 to 3, so each slot is the ID minus 31.
			iIndex = 31
			ErrStrings(0) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 32
			ErrStrings(1) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 33
			ErrStrings(2) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 34
			ErrStrings(3) = SeerResource.LoadResourceString(lResourceHandle, iIndex)


			' IDs 35 to 52 come in groups of three per designer, numbered 1 to 3, in the order
			' shaft, cam, spur gear, bevel gear, compression spring, extension spring.
			iIndex = 35
			Edit_ShaftDesigner1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 36
			Edit_ShaftDesigner2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 37
			Edit_ShaftDesigner3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 38
			Edit_CamDesigner1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 39
			Edit_CamDesigner2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 40
			Edit_CamDesigner3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 41
			Edit_SpurGearDesigner1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 42
			Edit_SpurGearDesigner2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 43
			Edit_SpurGearDesigner3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 44
			Edit_BevelGearDesigner1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 45
			Edit_BevelGearDesigner2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 46
			Edit_BevelGearDesigner3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 47
			Edit_CompSpringDesigner1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 48
			Edit_CompSpringDesigner2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 49
			Edit_CompSpringDesigner3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 50
			Edit_ExtenSpringDesigner1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 51
			Edit_ExtenSpringDesigner2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 52
			Edit_ExtenSpringDesigner3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 53
			' IDs 53 to 55 are single strings that sit between the designer groups.
			Edit_ER = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 54
			Edit_Assembly = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 55
			Edit_Part = SeerResource.LoadResourceString(lResourceHandle, iIndex)

			' IDs 56 to 61 give the fourth string for the same six designers, in the same order as
			' their groups of three.
			iIndex = 56
			Edit_ShaftDesigner4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 57
			Edit_CamDesigner4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 58
			Edit_SpurGearDesigner4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 59
			Edit_BevelGearDesigner4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 60
			Edit_CompSpringDesigner4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 61
			Edit_ExtenSpringDesigner4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			' IDs 62 and 63 were already used for the font, so numbering resumes at 64. IDs 64 to
			' 81 give groups of three for pulleys, chains, worm gear, beam and column, and IDs 82
			' to 87 give their fourth strings.
			iIndex = 64
			Edit_SynchPulley1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 65
			Edit_SynchPulley2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 66
			Edit_SynchPulley3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 67
			Edit_VPulley1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 68
			Edit_VPulley2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 69
			Edit_VPulley3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 70
			Edit_Chains1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 71
			Edit_Chains2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 72
			Edit_Chains3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 73
			Edit_WormGear1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 74
			Edit_WormGear2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 75
			Edit_WormGear3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 76
			Edit_Beam1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 77
			Edit_Beam2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 78
			Edit_Beam3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 79
			Edit_Column1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 80
			Edit_Column2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 81
			Edit_Column3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 82
			Edit_SynchPulley4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 83
			Edit_VPulley4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 84
			Edit_Chains4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 85
			Edit_WormGear4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 86
			Edit_Beam4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 87
			Edit_Column4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
			iIndex = 88
            ' ID 88 fills the last slot that is loaded in ResCompString, slot 24, which breaks the
            ' minus-2 pattern used for IDs 2 to 25.
            ResCompString(24) = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 89
            ' IDs 89 to 92 fill the four rack gear strings in sequence.
            Edit_Rackgear1 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 90
            Edit_Rackgear2 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 91
            Edit_Rackgear3 = SeerResource.LoadResourceString(lResourceHandle, iIndex)
            iIndex = 92
            Edit_Rackgear4 = SeerResource.LoadResourceString(lResourceHandle, iIndex)

			iIndex = 282
			' This ID is read through the bevel gear file's own handle, not the main one, so it
			' must be an ID of that file.
			ReadOnlyErrString = SeerBGResource.LoadResourceString(lBGResourceHandle, iIndex)

			' Reached only when no step above threw.
			MapStrings = 1
		Catch ex As Exception
			' Any exception ends up here, including the explicit throws and an unauthorised
			' reader's UnauthorizedAccessException. Variables assigned before the failure keep the
			' values they already received.
			MapStrings = 0
		Finally
            ' Only the local references are cleared here; the library handles stay loaded, and the
            ' main handle remains available through ResourceHandle.
            SeerResource = Nothing
            SeerBGResource = Nothing
		End Try

	End Function
End Module
