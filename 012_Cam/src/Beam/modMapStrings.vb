' Loads every caption, heading, grid label, unit and error string the beam component's forms
' display into public module variables, along with the font settings, the section type names and
' the material names. MapStrings opens the resource object for "Beams.drx" and reads each entry by
' a fixed numeric index into its matching variable. The index decides which text lands in which
' variable, so inserting or reordering resource entries shifts the text of every later variable.
' MapStrings must run before any form reads these variables. If it fails, the variables keep
' whatever they held before, which is Nothing on a first call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports SEERCommon

Namespace Beam
Module modMapStrings
	
	'KEYWORD: SEER_Port_Variables
	Public ComponentTitle As String

	''' <summary>
	''' Read from resource entry 1. An empty value aborts the whole load before any other string is
	''' read.
	''' </summary>
	Public Font_Name As String
	''' <summary>
	''' Always holds a whole number after MapStrings succeeds, because the loaded or default size is
	''' rounded.
	''' </summary>
	Public Font_Size As Single
	''' <summary>
	''' Holds nine section type names at indices 0 to 8, filled in order from resource entries 14 to
	''' 22.
	''' </summary>
	Public SectionTypes(8) As Object

	' Common Strings
	Public strDesignParameters As String 'Component heading In red
	Public strCalculatedResults As String 'Results heading In red
	Public strCalculate As String 'Results heading In red
	Public strCancel As String
	Public strCreate As String
	Public CaptionUpdate As String 'OK button at bottom of form
	Public strOK As String
	''' <summary>
	''' Loaded twice: first from entry 9, then replaced by entry 112 in the material form block, so
	''' entry 112 is the text that remains.
	''' </summary>
	Public strHelp As String
	''' <summary>
	''' Holds twelve material names at indices 0 to 11, filled from resource entries 113 to 124.
	''' </summary>
	Public ArrayMaterials(11) As String
	''' <summary>
	''' MapStrings never sets this, so it stays at 0 unless other code changes it.
	''' </summary>
	Public MaterialIndex As Short = 0
	''' <summary>
	''' Loaded from entry 10 and then overwritten by entry 105, so only entry 105's text survives a
	''' successful load.
	''' </summary>
	Public strMaterial As String


	'Beam parameters
	Public strBeamParameters As String 'Heading for the beam parameters frame
	Public SELBeamParameters_Heading1 As String 'Heading for the beam parameters grid
	Public SELBeamParameters_Heading2 As String
	Public SELBeamParameters_Row1 As String
	Public SELBeamParameters_Row2 As String
	Public SELBeamParameters_Hole As String
	Public SELBeamParameters_SectionArea As String
	''' <summary>
	''' Set from entry 48 and later overwritten by entry 144 near the end of MapStrings.
	''' </summary>
	Public SELBeamParameters_MomentOfInertiaXX As String
	Public SELBeamParameters_MomentOfInertiaYY As String
	''' <summary>
	''' Set from entry 50 and later overwritten by entry 145.
	''' </summary>
	Public SELBeamParameters_CentreOfGravityXX As String
	Public SELBeamParameters_CentreOfGravityYY As String
	''' <summary>
	''' Set from entry 52 and later overwritten by entry 146.
	''' </summary>
	Public SELBeamParameters_BendingSectionModulusXX As String
	Public SELBeamParameters_BendingSectionModulusYY As String
	Public SELBeamParameters_TorsionalRigidityModulus As String
	Public SELBeamParameters_TorsionalSectionalModulus As String


	Public SELCircular_Row1 As String
	Public SELCircular_Row2 As String
	Public SELHexagonal_Row1 As String
	Public SELSquare_Row1 As String
	Public SELSquare_Row2 As String
	Public SELRectangular_Row1 As String
	Public SELRectangular_Row2 As String
	Public SELRectangular_Row3 As String
	Public SELRectangular_Row4 As String
	Public SELTriangular_Row1 As String
	Public SELTriangular_Row2 As String
	Public SELTrapezoidal_Row1 As String
	Public SELTrapezoidal_Row2 As String
	Public SELTrapezoidal_Row3 As String
	Public SEL_ILCBeam_Row1 As String
	Public SEL_ILCBeam_Row2 As String
	Public SEL_ILCBeam_Row3 As String
	Public SEL_ILCBeam_Row4 As String
	Public SEL_ILCBeam_Row5 As String
	Public strTopFlangeWidth As String
	' Support details
	Public strSupports As String 'Heading for the Supports frame
	Public strAddSupport As String 'label of button for adding a support
	Public strRemoveSupport As String 'label of button for removing a support
	Public SELSupports_Heading1 As String 'Supports grid column headings
	Public SELSupports_Heading2 As String
	Public SELSupports_Row1 As String
	Public SELSupports_Row2 As String
	Public SELSupports_Row3 As String
	Public SELSupports_Row4 As String

	' Load details
	Public strLoads As String 'Heading for the Loads frame
	Public strAddLoad As String 'label of button for adding a Load
	Public strRemoveLoad As String 'label of button for removing a Load
	Public SELLoads_Heading1 As String 'Loads grid column headings
	Public SELLoads_Heading2 As String
	Public SELLoads_Row1 As String
	Public SELLoads_Row2 As String
	Public SELLoads_Row3 As String
	Public SELLoads_Row4 As String
	Public SELLoads_Row5 As String
	Public SELLoads_Row6 As String
	Public SELLoads_Row7 As String
	Public SELLoads_Row8 As String

	'groupbox results frame
	Public strX As String
	Public strY As String
	Public strZ As String
	Public strGraphOptions As String 'Graph option radio   button captions
	'option box for graph
	Public strXCoordinate As String 'Graph option radio   button captions
	Public strValue As String 'Graph option radio   button captions
	Public strForce As String 'Graph option radio   button captions
	Public strMoment As String 'Graph option radio   button captions
	Public strRotation As String 'Graph option radio   button captions
	Public strDeflection As String 'Graph option radio   button captions
	Public strBend As String 'Graph option radio   button captions
	Public strShear As String 'Graph option radio   button captions
	Public strTorsion As String 'Graph option radio   button captions
	Public strTension As String 'Graph option radio   button captions

	'option box for graph plane
	Public strXYPlane As String 'Graph Plane optionbox captions
	Public strXZPlane As String 'Graph Plane option box captions
	Public strSumPlane As String 'Graph Plane option box   captions

	Public SELResultsXYPlane_Heading1 As String
	Public SELResultsXYPlane_Heading2 As String


	Const SELResultsXZPlane_Width1 As Short = 130
	Const SELResultsXZPlane_Width2 As Short = 75
	Public SELResultsXZPlane_Heading1 As String
	Public SELResultsXZPlane_Heading2 As String

	Public strReactionAtSupport As String
	Public strMomentAtSuport As String
	Public strRotationAtSupport As String
	Public strDeflectionArLoad As String
	Public strBeamWeight As String
	Public strUnitMomentOfInertia As String
	Public strUnitBendingSectionModulus As String
	Public strUnitTorsionRigidityModulus As String
	Public strUnitTorsionSectionModulus As String
	Public strUnitNewtonMetre As String

	'Material Section Strings
	Public strErrorGeneral As String
	Public strMaterialFormCaption As String
	Public strModulusOfElasticity As String
	Public strModulusOfRigidity As String
	Public strSpecificMass As String
	Public strUnitMPa As String
	Public strUnitKgPerM3 As String
	Public strErrorDistanceValidation As String
	Public strErrorSupportsCannotBeResolved As String
	Public strErrorTorque As String
	Public strErrorDatabase As String
	Public strErrorInModelCreation As String
	Public strErrorAssemblyNotSaved As String
	Public ComponentName As String
	Public DensityCaption As String
	Public strBtnSaveas As String
	Public FailReasonStringsForReport(0) As String
	''' <summary>
	''' Two entries: index 0 comes from resource entry 141 and index 1 from entry 142.
	''' </summary>
	Public strYesNo(1) As String
	Public StrReport As String

	''' <summary>
	''' Returns True only when every load completes. Any exception sets loadStatus to 2 and leaves
	''' the return value at its default of False, so callers can check either one. Loading stops at
	''' the first failure, so the variables after that point are not refreshed.
	''' </summary>
	Function MapStrings() As Boolean
		Dim Frm As New frmBeams
		Dim KeyID As Long
		Dim i As Short
		' Open Resource file
		Dim SEERResourceObj As SEERResourceClass = New SEERResourceClass("DTSEERV19", "Beams.drx")

		Try
			If IsNothing(SEERResourceObj) Then
				Throw New Exception
			End If
			' KeyID is passed here and then to every LoadResourceString call that follows, so this
			' call must come before the first load.
			SEERResourceObj.ReadResourceString(KeyID)
			' Load common strings
			i = 1

			' An empty font name is treated as a failed resource file. Throwing jumps straight to
			' the Catch block, and nothing further is loaded.
			Font_Name = SEERResourceObj.LoadResourceString(KeyID, i)
			If Font_Name = "" Then
				Throw New Exception
			End If
			i = i + 1
			' The second entry is read once for the IsNumeric test and again for the conversion.
			' The conversion goes through regionalObj's localised decimal conversion before
			' ToSingle, so the number is parsed with the local decimal separator.
			If IsNumeric(SEERResourceObj.LoadResourceString(KeyID, i)) Then
				Font_Size = System.Convert.ToSingle(regionalObj.Convert_DecimalNumToLocalisedDecimalNum(SEERResourceObj.LoadResourceString(KeyID, i)))
			Else
				' A missing or non-numeric size falls back to 8.25, which the rounding below
				' reduces to 8.
				Font_Size = 8.25
			End If
			' Math.Round rounds halves to the nearest even number. So 8.25 becomes 8, 8.5 becomes
			' 8, and 9.5 becomes 10.
			Font_Size = System.Math.Round(Font_Size)

			' From here on, each load sets i explicitly instead of incrementing it. Moving or
			' deleting one line therefore does not shift the indices of the others.
			i = 3
			ComponentTitle = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 4
			strDesignParameters = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 5
			strCalculatedResults = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 6
			strCalculate = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 7
			strCancel = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 8
			strCreate = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 9
			strHelp = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 10
			strMaterial = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 11
			CaptionUpdate = SEERResourceObj.LoadResourceString(KeyID, i)

			'Program specific strings
			i = 12
			strBeamParameters = SEERResourceObj.LoadResourceString(KeyID, i)
			' Entry 13 is never read. Section type names start at 14, right after the beam
			' parameters heading at 12.
			i = 14
			SectionTypes(0) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 15
			SectionTypes(1) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 16
			SectionTypes(2) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 17
			SectionTypes(3) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 18
			SectionTypes(4) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 19
			SectionTypes(5) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 20
			SectionTypes(6) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 21
			SectionTypes(7) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 22
			SectionTypes(8) = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 23
			SELBeamParameters_Heading1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 24
			SELBeamParameters_Heading2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 25
			SELBeamParameters_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 26
			SELBeamParameters_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 27
			' Entries 27 to 45 hold the per-shape grid row labels: circular, hexagonal, square,
			' rectangular, triangular, trapezoidal and ILC beam, in that order.
			SELCircular_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 28
			SELCircular_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 29
			SELHexagonal_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 30
			SELSquare_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 31
			SELSquare_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 32
			SELRectangular_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 33
			SELRectangular_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 34
			SELRectangular_Row3 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 35
			SELRectangular_Row4 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 36
			SELTriangular_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 37
			SELTriangular_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 38
			SELTrapezoidal_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 39
			SELTrapezoidal_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 40
			SELTrapezoidal_Row3 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 41
			SEL_ILCBeam_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 42
			SEL_ILCBeam_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 43
			SEL_ILCBeam_Row3 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 44
			SEL_ILCBeam_Row4 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 45
			SEL_ILCBeam_Row5 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 46
			' The hole label comes after the ILC beam rows at 46, even though it is declared with
			' the other beam parameter labels.
			SELBeamParameters_Hole = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 47
			' Entries 47 to 55 hold the computed section property labels: area, the XX/YY pairs of
			' inertia, centre of gravity and bending modulus, then the two torsional moduli.
			SELBeamParameters_SectionArea = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 48
			SELBeamParameters_MomentOfInertiaXX = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 49
			SELBeamParameters_MomentOfInertiaYY = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 50
			SELBeamParameters_CentreOfGravityXX = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 51
			SELBeamParameters_CentreOfGravityYY = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 52
			SELBeamParameters_BendingSectionModulusXX = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 53
			SELBeamParameters_BendingSectionModulusYY = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 54
			SELBeamParameters_TorsionalRigidityModulus = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 55
			SELBeamParameters_TorsionalSectionalModulus = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 56
			' Entries 56 to 64 cover the supports frame: heading, add and remove button labels,
			' two column headings and four row labels.
			strSupports = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 57
			strAddSupport = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 58
			strRemoveSupport = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 59
			SELSupports_Heading1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 60
			SELSupports_Heading2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 61
			SELSupports_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 62
			SELSupports_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 63
			SELSupports_Row3 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 64
			SELSupports_Row4 = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 65
			' Entries 65 to 77 cover the loads frame in the same pattern, with eight row labels.
			strLoads = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 66
			strAddLoad = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 67
			strRemoveLoad = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 68
			SELLoads_Heading1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 69
			SELLoads_Heading2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 70
			SELLoads_Row1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 71
			SELLoads_Row2 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 72
			SELLoads_Row3 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 73
			SELLoads_Row4 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 74
			SELLoads_Row5 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 75
			SELLoads_Row6 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 76
			SELLoads_Row7 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 77
			SELLoads_Row8 = SEERResourceObj.LoadResourceString(KeyID, i)

			'groupbox results frame
			i = 78
			' Entries 78 to 103 hold the results frame text: axis names, graph option captions,
			' plane captions, result grid headings and the reaction, moment, rotation, deflection
			' and weight labels.
			strX = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 79
			strY = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 80
			strZ = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 81
			strGraphOptions = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 82
			strXCoordinate = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 83
			strValue = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 84
			strForce = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 85
			strMoment = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 86
			strRotation = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 87
			strDeflection = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 88
			strBend = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 89
			strShear = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 90
			strTorsion = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 91
			strTension = SEERResourceObj.LoadResourceString(KeyID, i)

			'option box for graph plane
			i = 92
			strXYPlane = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 93
			strXZPlane = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 94
			strSumPlane = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 95
			SELResultsXYPlane_Heading1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 96
			SELResultsXYPlane_Heading2 = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 97
			SELResultsXZPlane_Heading1 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 98
			SELResultsXZPlane_Heading2 = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 99
			strReactionAtSupport = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 100
			strMomentAtSuport = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 101
			strRotationAtSupport = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 102
			strDeflectionArLoad = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 103
			strBeamWeight = SEERResourceObj.LoadResourceString(KeyID, i)

			' ** Material Selection Form **
			i = 104
			' The material selection form block, entries 104 to 112, reloads strMaterial and
			' strHelp with their own entries.
			strMaterialFormCaption = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 105
			strMaterial = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 106
			strModulusOfElasticity = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 107
			strModulusOfRigidity = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 108
			strSpecificMass = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 109
			strUnitMPa = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 110
			strUnitKgPerM3 = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 111
			' strOK is assigned only here, at entry 111, even though it is declared with the
			' common strings.
			strOK = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 112
			strHelp = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 113
			' The twelve material names are loaded in array order. The order in the resource file
			' therefore fixes which index each material gets.
			ArrayMaterials(0) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 114
			ArrayMaterials(1) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 115
			ArrayMaterials(2) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 116
			ArrayMaterials(3) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 117
			ArrayMaterials(4) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 118
			ArrayMaterials(5) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 119
			ArrayMaterials(6) = SEERResourceObj.LoadResourceString(KeyID, i) 'Stainless Steel
			i = 120
			ArrayMaterials(7) = SEERResourceObj.LoadResourceString(KeyID, i) 'Galvanized Steel
			i = 121
			ArrayMaterials(8) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 122
			ArrayMaterials(9) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 123
			ArrayMaterials(10) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 124
			ArrayMaterials(11) = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 125
			' Entries 125 to 129 are unit labels for the section properties and for newton metres.
			strUnitMomentOfInertia = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 126
			strUnitBendingSectionModulus = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 127
			strUnitTorsionRigidityModulus = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 128
			strUnitTorsionSectionModulus = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 129
			strUnitNewtonMetre = SEERResourceObj.LoadResourceString(KeyID, i)

			i = 130
			' Entries 130 to 136 are the error message texts, kept in a fixed order.
			strErrorGeneral = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 131
			strErrorDistanceValidation = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 132
			strErrorSupportsCannotBeResolved = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 133
			strErrorTorque = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 134
			strErrorDatabase = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 135
			strErrorInModelCreation = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 136
			strErrorAssemblyNotSaved = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 137
			strTopFlangeWidth = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 138
			ComponentName = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 139
			strBtnSaveas = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 140
			DensityCaption = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 141
			' The two entries, 141 and 142, are stored in order at indices 0 and 1.
			strYesNo(0) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 142
			strYesNo(1) = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 143
			StrReport = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 144
			' Entries 144 to 146 replace the XX inertia, centre of gravity and bending modulus
			' labels already loaded from 48, 50 and 52. These later entries are the ones the forms
			' see.
			SELBeamParameters_MomentOfInertiaXX = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 145
			SELBeamParameters_CentreOfGravityXX = SEERResourceObj.LoadResourceString(KeyID, i)
			i = 146
			SELBeamParameters_BendingSectionModulusXX = SEERResourceObj.LoadResourceString(KeyID, i)
			' Reached only when no load threw, so True means every assignment above ran.
			MapStrings = True

		Catch ex As Exception
			' The exception itself is discarded. Callers learn of the failure only through
			' loadStatus and the False return value.
			loadStatus = 2
		End Try

	End Function
End Module
End Namespace
