' Loads the column component's interface text from the Columns.drx resource file into public
' module-level variables, which forms and other code read afterwards. MapStrings opens the file
' through SEERCommon.SEERResourceClass and reads a handle. It then fetches each entry by a fixed
' resource number and stores it in one named variable or array slot. The mapping is purely
' positional: each number is written into the code, so inserting, removing or renumbering entries
' in the resource file shifts every later caption unless the numbers here change with it. Until
' MapStrings has run, the strings hold Nothing and Font_Size holds 0; a failure inside its Try
' block is reported only by setting loadStatus.
Option Strict Off
Option Explicit On
Namespace Column
Module modMapStrings
	' BRANCH:				DT_SEER_V19

	' FILENAME:			modMapStrings.bas

	' CONTAINS:			N/A


	' DESCRIPTION:

	' Map string values from the Columns resource file

	Public Font_Name As String
	''' <summary>
	''' After MapStrings this holds a whole number, because both the loaded size and the fallback
	''' size pass through Math.Round before they are stored.
	''' </summary>
	Public Font_Size As Single
	Public ComponentTitle As String
	Public strDesignParameters As String
	Public strCalculatedResults As String
	Public strCalculate As String
	Public strCancel As String
	Public strCreate As String
	Public strHelp As String
	Public strMaterial As String
	Public strOK As String
	Public strOptions As String
	Public CaptionUpdate As String
	Public strColumnParameters As String
	Public strLoads As String
	Public strSectionalParameters As String
	Public strStrengthValidation As String
	Public strTopFlangeWidth As String
	Public strStrengthResults As String
	Public SELColumnParameters_Heading1 As String
	Public SELColumnParameters_Heading2 As String
	Public SELColumnParameters_Row1 As String
	Public SELColumnParameters_Row2 As String
	Public SELColumnParameters_Hole As String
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
	Public SELColumnParameters_SectionArea As String
	Public SELColumnParameters_MomentOfInertiaXX As String
	Public SELColumnParameters_MomentOfInertiaYY As String
	Public SELColumnParameters_CentreOfGravityXX As String
	Public SELColumnParameters_CentreOfGravityYY As String
	Public SELColumnParameters_BendingSectionModulusXX As String
	Public SELColumnParameters_BendingSectionModulusYY As String
	Public SELColumnParameters_TorsionalRigidityModulus As String
	Public SELColumnParameters_TorsionalSectionalModulus As String
	Public strUnitMomentOfInertia As String
	Public strUnitBendingSectionModulus As String
	Public strUnitTorsionRigidityModulus As String
	Public strUnitTorsionSectionModulus As String
	Public strUnitNewtonMetre As String
	Public SELLoads_Heading1 As String
	Public SELLoads_Heading2 As String
	Public SELLoads_Row1 As String
	Public SELLoads_Row2 As String
	Public SELLoads_Row3 As String
	Public SELLoads_Row4 As String
	Public SELSectionalProperties_Heading1 As String
	Public SELSectionalProperties_Heading2 As String
	Public SELSectionalProperties_Row1 As String
	Public SELSectionalProperties_Row2 As String
	Public SELSectionalProperties_Row3 As String
	Public SELSectionalProperties_Row4 As String
	Public SELSectionalProperties_Row5 As String
	Public SELStrengthValidation_Heading1 As String
	Public SELStrengthValidation_Heading2 As String
	Public SELStrengthValidation_Row1 As String
	Public SELStrengthValidation_Row2 As String
	Public SELStrengthValidation_Row3 As String
	Public SELStrengthValidation_Row4 As String
	Public SELStrengthValidation_Row5 As String
	Public SELStrengthValidation_Row6 As String
	Public strPass As String
	Public strFail As String
	''' <summary>
	''' Declared alongside the pass and fail captions but not assigned by MapStrings, so it keeps
	''' whatever value other code gives it.
	''' </summary>
	Public FailureReasonNumbers As String
	Public strGuideFormTitle As String
	Public strDesignCriteria As String
	Public strCheckCalculation As String
	Public strMaterialDesign As String
	Public AssemblyBeginErr As String
	Public strErrorGeneral As String
	Public strErrorInModelCreation As String
	Public strErrorDatabase As String
	Public strMaterialFormCaption As String
	Public strYieldStrength As String
	Public strModulusOfElasticity As String
	Public strPoissonRatio As String
	Public strSpecificMass As String
	Public strUnitMPa As String
	Public strUnitKgPerM3 As String
	Public DisplayFailureFormCaption As String
	Public DisplayFailureFormListBoxHeading As String
	''' <summary>
	''' Loaded from resource 145, near the end of the list, while ComponentTitle comes from resource
	''' 3; the two are separate entries in the file.
	''' </summary>
	Public ComponentName As String
	Public strbtnSaveAs As String
	Public strReport As String
	Public DensityCaption As String
	''' <summary>
	''' Nine slots, indexes 0 to 8, holding the section type names. The type is Object rather than
	''' String, so code reading a slot gets a late-bound value under Option Strict Off.
	''' </summary>
	Public strSectionType(8) As Object
	''' <summary>
	''' Eight slots, indexes 0 to 7. MapStrings sets index 0 itself and loads 1 to 6 from the
	''' resource file, so failure texts are looked up by a one-based reason index.
	''' </summary>
	Public ArrayFailReasons(7) As String
	''' <summary>
	''' Thirty-one slots, indexes 0 to 30. Material names are found by their position, so reordering
	''' the material entries in the resource file reorders this list.
	''' </summary>
	Public arrMaterial(30) As String
	''' <summary>
	''' Two slots, indexes 0 and 1. MapStrings fills them in the reverse of resource order.
	''' </summary>
	Public strYesNo(1) As String

	''' <summary>
	''' Callers read the globals above only after this method has run. A second call builds a new
	''' resource object and reassigns every entry in the same order, overwriting the earlier values.
	''' </summary>
	Public Sub MapStrings()
		' Copy string values from the resource file into global variables.
		' The global variables are then used by forms and code allowing
		' multilingual functionality.

		Dim objResource As SEERCommon.SEERResourceClass
		' Starts at 0 and is handed to ReadResourceString. Whatever it holds after that call is
		' passed unchanged to every LoadResourceString lookup below.
		Dim lngResourceHandle As Long
		' Set to each entry's number just before its lookup, so during the loads it names the
		' entry currently being read.
		Dim intResourceNo As Integer

		' Created outside the Try block, so an exception thrown by this constructor goes straight
		' to the caller and does not set loadStatus.
		objResource = New SEERCommon.SEERResourceClass("DTSEERV19", "Columns.drx")

		Try
			' An exception thrown anywhere in this block stops the mapping at that step and sends
			' control to the Catch block.
			If IsNothing(objResource) Then Throw New Exception

			' Must come before every LoadResourceString call, because each lookup below uses
			' lngResourceHandle as it stands after this call.
			objResource.ReadResourceString(lngResourceHandle)

			' Numbers start at 1 and mostly rise by one per entry. The number given to each
			' lookup, not the order of these statements, decides which text a variable receives.
			intResourceNo = 1
			Font_Name = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			' The font name is the only entry checked for content. If it is empty, the load stops
			' before Font_Size or any later variable is set, and loadStatus becomes 2.
			If Font_Name = "" Then Throw New Exception
			intResourceNo = 2
			' Entry 2 is read twice. IsNumeric tests the raw text, while CSng parses the text
			' returned by regionalObj.Convert_DecimalNumToLocalisedDecimalNum. Non-numeric or
			' empty text falls back to 8.25.
			If IsNumeric(objResource.LoadResourceString(lngResourceHandle, intResourceNo)) = True Then
				Font_Size = CSng(regionalObj.Convert_DecimalNumToLocalisedDecimalNum((objResource.LoadResourceString(lngResourceHandle, intResourceNo))))
			Else
				Font_Size = 8.25F
			End If
			' Math.Round rounds halves to the nearest even number and returns a Double, which is
			' narrowed back to Single. So the fallback 8.25 becomes 8, 10.5 becomes 10 and 11.5
			' becomes 12.
			Font_Size = System.Math.Round(Font_Size)

			' Title Validation
			intResourceNo = 3
			' Entries 3 to 14 are general captions and button texts, loaded one per number.
			ComponentTitle = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 4
			strDesignParameters = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 5
			strCalculatedResults = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 6
			strCalculate = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 7
			strCancel = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 8
			strCreate = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 9
			strHelp = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 10
			strMaterial = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 11
			strOK = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 12
			CaptionUpdate = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 13
			strColumnParameters = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 14
			strLoads = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 15
			' Column parameter headings and rows use 15 to 18. The Hole row is loaded later, from
			' 29, after the section type names.
			SELColumnParameters_Heading1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 16
			SELColumnParameters_Heading2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 17
			SELColumnParameters_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 18
			SELColumnParameters_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			' Number 19 is not read. Section type names run from 20 to 28 and fill
			' strSectionType(0) to strSectionType(8), so index equals number minus 20; for
			' example, 24 goes to index 4.
			intResourceNo = 20
			strSectionType(0) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 21
			strSectionType(1) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 22
			strSectionType(2) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 23
			strSectionType(3) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 24
			strSectionType(4) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 25
			strSectionType(5) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 26
			strSectionType(6) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 27
			strSectionType(7) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 28
			strSectionType(8) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 29
			SELColumnParameters_Hole = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 30
			' Resources 30 to 38 hold the sectional property labels. Each XX and YY pair sits on
			' consecutive numbers, for example 31 and 32 for the two moment of inertia labels.
			SELColumnParameters_SectionArea = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 31
			SELColumnParameters_MomentOfInertiaXX = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 32
			SELColumnParameters_MomentOfInertiaYY = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 33
			SELColumnParameters_CentreOfGravityXX = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 34
			SELColumnParameters_CentreOfGravityYY = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 35
			SELColumnParameters_BendingSectionModulusXX = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 36
			SELColumnParameters_BendingSectionModulusYY = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 37
			SELColumnParameters_TorsionalRigidityModulus = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 38
			SELColumnParameters_TorsionalSectionalModulus = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 39
			' Shape row labels run in blocks per shape: circular 39 to 40, hexagonal 41, square 42
			' to 43, rectangular 44 to 47, triangular 48 to 49, trapezoidal 50 to 52 and
			' SEL_ILCBeam 53 to 57.
			SELCircular_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 40
			SELCircular_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 41
			SELHexagonal_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 42
			SELSquare_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 43
			SELSquare_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 44
			SELRectangular_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 45
			SELRectangular_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 46
			SELRectangular_Row3 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 47
			SELRectangular_Row4 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 48
			SELTriangular_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 49
			SELTriangular_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 50
			SELTrapezoidal_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 51
			SELTrapezoidal_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 52
			SELTrapezoidal_Row3 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 53
			SEL_ILCBeam_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 54
			SEL_ILCBeam_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 55
			SEL_ILCBeam_Row3 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 56
			SEL_ILCBeam_Row4 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 57
			SEL_ILCBeam_Row5 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 58
			' The loads grid uses 58 to 63, headings first and then four rows.
			SELLoads_Heading1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 59
			SELLoads_Heading2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 60
			SELLoads_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 61
			SELLoads_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 62
			SELLoads_Row3 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 63
			SELLoads_Row4 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 64
			' strOptions is declared among the general captions but loaded at 64. The field
			' declaration order therefore does not follow the resource numbers.
			strOptions = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 65
			strGuideFormTitle = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 66
			strDesignCriteria = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 67
			strCheckCalculation = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 68
			strMaterialDesign = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 69
			' strSectionalParameters (69) and strStrengthValidation (70) come from this later
			' block, not from the 3 to 14 caption range.
			strSectionalParameters = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 70
			strStrengthValidation = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 71
			' The pass and fail words use 71 and 72, directly after the strength validation
			' caption.
			strPass = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 72
			strFail = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 73
			' Sectional property grid texts take 73 to 79, and the strength validation grid that
			' follows takes 80 to 87, each as two headings and then the rows.
			SELSectionalProperties_Heading1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 74
			SELSectionalProperties_Heading2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 75
			SELSectionalProperties_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 76
			SELSectionalProperties_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 77
			SELSectionalProperties_Row3 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 78
			SELSectionalProperties_Row4 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 79
			SELSectionalProperties_Row5 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 80
			SELStrengthValidation_Heading1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 81
			SELStrengthValidation_Heading2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 82
			SELStrengthValidation_Row1 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 83
			SELStrengthValidation_Row2 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 84
			SELStrengthValidation_Row3 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 85
			SELStrengthValidation_Row4 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 86
			SELStrengthValidation_Row5 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 87
			SELStrengthValidation_Row6 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			' DisplayFailure Form
			intResourceNo = 88
			DisplayFailureFormCaption = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 89
			' Resources 88 and 89 are the only two entries for the failure display form.
			DisplayFailureFormListBoxHeading = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			' frmMaterial
			intResourceNo = 90
			strMaterialFormCaption = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 91
			' Overwrites the value loaded from resource 10 earlier in this method, so strMaterial
			' ends up holding the text from 91.
			strMaterial = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 92
			' Material property labels and their units use 92 to 97, just before the material
			' names.
			strYieldStrength = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 93
			strModulusOfElasticity = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 94
			strPoissonRatio = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 95
			strSpecificMass = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 96
			strUnitMPa = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 97
			strUnitKgPerM3 = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 98
			' Thirty material names use 98 to 127 in order. Element i comes from number i plus 98;
			' for example, arrMaterial(5) is 103 and arrMaterial(29) is 127.
			arrMaterial(0) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 99
			arrMaterial(1) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 100
			arrMaterial(2) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 101
			arrMaterial(3) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 102
			arrMaterial(4) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 103
			arrMaterial(5) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 104
			arrMaterial(6) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 105
			arrMaterial(7) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 106
			arrMaterial(8) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 107
			arrMaterial(9) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 108
			arrMaterial(10) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 109
			arrMaterial(11) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 110
			arrMaterial(12) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 111
			arrMaterial(13) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 112
			arrMaterial(14) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 113
			arrMaterial(15) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 114
			arrMaterial(16) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 115
			arrMaterial(17) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 116
			arrMaterial(18) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 117
			arrMaterial(19) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 118
			arrMaterial(20) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 119
			arrMaterial(21) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 120
			arrMaterial(22) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 121
			arrMaterial(23) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 122
			arrMaterial(24) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 123
			arrMaterial(25) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 124
			arrMaterial(26) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 125
			arrMaterial(27) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 126
			arrMaterial(28) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 127
			arrMaterial(29) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 128
			' Unit captions use 128 to 132. Like every entry except the font name, they are stored
			' as loaded, with no check on their content.
			strUnitMomentOfInertia = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 129
			strUnitBendingSectionModulus = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 130
			strUnitTorsionRigidityModulus = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 131
			strUnitTorsionSectionModulus = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 132
			strUnitNewtonMetre = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 133
			' General, model creation and database error texts, plus AssemblyBeginErr, use 133 to
			' 136.
			strErrorGeneral = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 134
			strErrorInModelCreation = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 135
			strErrorDatabase = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 136
			AssemblyBeginErr = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			' Index 0 is set directly rather than loaded, so the first failure text in the
			' resource file lands at index 1. The text for index i is resource 136 plus i; for
			' example, ArrayFailReasons(4) is 140.
			ArrayFailReasons(0) = ""
			intResourceNo = 137
			ArrayFailReasons(1) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 138
			ArrayFailReasons(2) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 139
			ArrayFailReasons(3) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 140
			ArrayFailReasons(4) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 141
			' Indexes 5 and 6 follow the same rule, taking 141 and 142.
			ArrayFailReasons(5) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 142
			ArrayFailReasons(6) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 143
			' Numbers 143 to 150 hold the remaining captions, each loaded once.
			strTopFlangeWidth = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 144
			strStrengthResults = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 145
			ComponentName = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 146
			strbtnSaveAs = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 147
			DensityCaption = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 148
			' Filled in reverse: resource 148 goes to strYesNo(1) and 149 goes to strYesNo(0).
			' Index and resource order therefore do not match for this pair.
			strYesNo(1) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)
			intResourceNo = 149
			strYesNo(0) = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

			intResourceNo = 150
			' Resource 150 is the last entry read. If this lookup succeeds, the Catch block is
			' skipped and loadStatus is not changed here.
			strReport = objResource.LoadResourceString(lngResourceHandle, intResourceNo)

		Catch ex As Exception
			' Reached through the explicit throws and through any failure in a lookup. Values
			' assigned before the failure stay set, while later variables keep their previous
			' contents. Setting loadStatus to 2 is the only signal the caller gets.
			loadStatus = 2
		End Try
	End Sub

End Module
End Namespace
