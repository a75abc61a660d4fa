' Loads every localized caption, label, list option and message for the extension-spring form and
' its companion forms from a resource file, reading each entry by its position. A counter walks
' the entries from 1 to 259. Each value goes onto a control of this form or into shared variables
' in modIOVariables, modFillCombo or this class's SEL fields, where other code reads it later.
' Entries 134 to 215 hold four material lists, and only the one picked by
' modIOVariables.stdChoosen is loaded. Any exception inside the Try stops the mapping where it is
' and sets loadStatus to 2, and the resource object is released whatever the outcome.
Option Strict Off
Option Explicit On
Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
	Inherits System.Windows.Forms.Form
	'Input Dimensions output string in SEL

	'General Parameters output string in SEL

	'Strengths output string in SEL

	'Result Dimensions output string in SEL

	'Variables

	Private Sub Mapstrings()
		' Position of the resource entry being read; each step increments it by one, and the
		' trailing numbers on the assignments record the value it holds at that point.
		Dim i As Integer
		' Passed first to ReadResourceString and then to every LoadResourceString call; this
		' method never assigns it directly.
		Dim offset As Long
		' Loop guard for the material blocks; after each pass it equals i + 1, so a loop ends
		' right after reading its block's last entry.
		Dim MatchDRXAgainstRawIdx As Short
		' Slot in ArrayMaterial that the next material name goes into; it starts at 1 because slot
		' 0 is filled separately from entry 216.
		Dim DRXRawIndex As Short

		' Created before the Try, so an exception from this constructor reaches the caller instead
		' of setting loadStatus.
		Dim ExtensionSpringDRX As New SEERCommon.SEERResourceClass("DTSEERV19", "ExtensionSpring.drx")

		Try 'To check availability of dll library
			' Throwing here routes to the Catch, so the failure is reported through loadStatus
			' rather than to the caller.
			If IsNothing(ExtensionSpringDRX) Then
				Throw New Exception
			End If

			'Read the common strings
			ExtensionSpringDRX.ReadResourceString(offset)

			' Entries are numbered from 1, and each read advances i by one until the material
			' block, so inserting or removing an entry shifts every later assignment.
			i = 1 '1

			modIOVariables.Font_Name = ExtensionSpringDRX.LoadResourceString(offset, i)
			' An empty font name counts as a failed load: the Catch sets loadStatus to 2 and no
			' caption after this point is assigned.
			If modIOVariables.Font_Name = "" Then
				Throw New Exception
			End If

			'Load and interpret the font size
			i = i + 1 '2
			' Entry 2 is read twice, once to test it and once to convert it; a non-numeric value
			' falls back to 8.
			If IsNumeric(ExtensionSpringDRX.LoadResourceString(offset, i)) = True Then
				' The text passes through regionalObj.Convert_DecimalNumToLocalisedDecimalNum
				' before Convert.ToSingle, which parses using the current culture's number format.
				modIOVariables.Font_Size = Convert.ToSingle(modIOVariables.regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ExtensionSpringDRX.LoadResourceString(offset, i)))
			Else
				modIOVariables.Font_Size = 8.0#
			End If

			' Math.Round rounds halves to the even neighbour by default, so a stored 8.5 gives 8
			' and 9.5 gives 10.
			modIOVariables.Font_Size = CSng(Math.Round(modIOVariables.Font_Size))
			Dim Fonts As New System.Drawing.Font(modIOVariables.Font_Name, modIOVariables.Font_Size)
			' Child controls with no font of their own take the form's Font, so the whole form
			' picks up the resource font.
			Me.Font = Fonts

			i = i + 1 '3
			Me.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			'TabPage index starts from 0. But the resource file use index start from 1
			'Load and assign form caption and tab title
			i = i + 1 '4
			Me.TabPage1.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '5
			Me.TabPage2.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign Calculate caption
			i = i + 1 '6
			Me.btnCalculate.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign Create caption
			i = i + 1 '7
			Me.btnCreate.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign Cancel caption
			i = i + 1 '8
			Me.btnCancel.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			' The same entry 8 is also kept in modIOVariables, where code outside this form can
			' read it.
			modIOVariables.ButtonCancel = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign Help caption
			i = i + 1 '9
			Me.btnHelp.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			modIOVariables.ButtonHelp = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign Options caption
			i = i + 1 '10
			Me.btnOptions.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign OK caption
			i = i + 1 '11
			' Entry 11 has no button on this form; it is only stored in modIOVariables.
			modIOVariables.ButtonOK = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign button Material caption
			i = i + 1 '12
			Me.btnMaterial.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			'Load and assign Generate caption in create form
			i = i + 1 '13
			modIOVariables.ButtonGenerate = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign caption of frmInputDimensions
			'and all controls inside
			i = i + 1 '14
			Me.frmInputDimensions.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '15
			' Entries 15 to 28 are two headers and twelve rows for the input-dimensions SEL table;
			' this method only stores them.
			SELInputDimensions_header1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '16
			SELInputDimensions_header2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '17
			SELInputDimensions_row1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '18
			SELInputDimensions_row2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '19
			SELInputDimensions_row3 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '20
			SELInputDimensions_row4 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '21
			SELInputDimensions_row5 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '22
			SELInputDimensions_row6 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '23
			SELInputDimensions_row7 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '24
			SELInputDimensions_row8 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '25
			SELInputDimensions_row9 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '26
			SELInputDimensions_row10 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '27
			SELInputDimensions_row11 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '28
			SELInputDimensions_row12 = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '29
			' Entries 29 to 34 label the diameter and deflection constraint check boxes and the
			' two option buttons under each.
			Me.chkDiamterCostraints.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '30
			Me.optionSpringDiameter_0.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '31
			Me.optionSpringDiameter_1.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '32
			Me.chkDeflectionConstraints.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '33
			Me.optionDeflection_0.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '34
			Me.optionDeflection_1.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign caption of frmGeneralParameters
			'and all controls inside
			i = i + 1 '35
			Me.frmGeneralParameters.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '36
			' Entries 36 to 48 are the headers and eleven rows of the general-parameters SEL
			' table; row 9 is reused later for the result table.
			SELGeneralParameters_header1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '37
			SELGeneralParameters_header2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '38
			SELGeneralParameters_row1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '39
			SELGeneralParameters_row2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '40
			SELGeneralParameters_row3 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '41
			SELGeneralParameters_row4 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '42
			SELGeneralParameters_row5 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '43
			SELGeneralParameters_row6 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '44
			SELGeneralParameters_row7 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '45
			SELGeneralParameters_row8 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '46
			SELGeneralParameters_row9 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '47
			SELGeneralParameters_row10 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '48
			SELGeneralParameters_row11 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load options in ArrayAssemblyDimensionsInput
			i = i + 1 '49
			' Each option array is filled from consecutive entries starting at slot 0, so slot k
			' holds entry 49 + k here, 52 + k for coil direction and 54 + k for strength check.
			ArrayAssemblyDimensionsInput(0) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '50
			ArrayAssemblyDimensionsInput(1) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '51
			ArrayAssemblyDimensionsInput(2) = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load options in ArrayCoilDirection
			i = i + 1 '52
			ArrayCoilDirection(0) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '53
			ArrayCoilDirection(1) = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load options in ArrayStrengthCheck
			i = i + 1 '54
			ArrayStrengthCheck(0) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '55
			ArrayStrengthCheck(1) = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load options in ArrayHookType
			i = i + 1 '56
			' Hook types go into modFillCombo's array rather than this form's: entries 56 to 61
			' into slots 0 to 5.
			modFillCombo.ArrayHookType(0) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '57
			modFillCombo.ArrayHookType(1) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '58
			modFillCombo.ArrayHookType(2) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '59
			modFillCombo.ArrayHookType(3) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '60
			modFillCombo.ArrayHookType(4) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '61
			modFillCombo.ArrayHookType(5) = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load the 'Spring Dimensions' label caption which is
			'located in TabPage2
			i = i + 1 '62
			Me.lblDimensions.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '63
			' Entries 63 to 78 give the headers and fourteen rows of the result-dimensions table.
			SELResultDimensions_header1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '64
			SELResultDimensions_header2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '65
			SELResultDimensions_row1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '66
			SELResultDimensions_row2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '67
			SELResultDimensions_row3 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '68
			SELResultDimensions_row4 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '69
			SELResultDimensions_row5 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '70
			SELResultDimensions_row6 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '71
			SELResultDimensions_row7 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '72
			SELResultDimensions_row8 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '73
			SELResultDimensions_row9 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '74
			SELResultDimensions_row10 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '75
			SELResultDimensions_row11 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '76
			SELResultDimensions_row12 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '77
			SELResultDimensions_row13 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '78
			SELResultDimensions_row14 = ExtensionSpringDRX.LoadResourceString(offset, i)
			' Row 15 is not read from the resource; it copies general-parameters row 9 (entry 46),
			' so it depends on that assignment having run first.
			SELResultDimensions_row15 = SELGeneralParameters_row9

			'Load and assign Strength Check caption in frmResult
			i = i + 1 '79
			Me.lblStrengthCheck.Text = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '80
			' Entries 80 to 92 are the headers and eleven rows of the strengths table.
			SELStrengths_header1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '81
			SELStrengths_header2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '82
			SELStrengths_row1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '83
			SELStrengths_row2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '84
			SELStrengths_row3 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '85
			SELStrengths_row4 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '86
			SELStrengths_row5 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '87
			SELStrengths_row6 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '88
			SELStrengths_row7 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '89
			SELStrengths_row8 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '90
			SELStrengths_row9 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '91
			SELStrengths_row10 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '92
			SELStrengths_row11 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load the 'Guides' menu caption
			i = i + 1 '93
			' Entries 93 to 117 are captions for the Guides form, grouped by frame, with each
			' frame caption followed by its option captions; they are only stored in
			' modIOVariables.
			modIOVariables.GuideformCaption = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign 'Spring Condition' caption
			'in the 'Guides' menu
			i = i + 1 '94
			modIOVariables.GuideFrameSpringCondition = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '95
			modIOVariables.GuideOptionSpringCondition_1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '96
			modIOVariables.GuideOptionSpringCondition_2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			'Load and assign 'Design Criteria' caption
			'in the 'Guides' menu
			i = i + 1 '97
			modIOVariables.GuideFrameDesignCriteria = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '98
			modIOVariables.GuideOptionDesignCriteria_1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '99
			modIOVariables.GuideOptionDesignCriteria_2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '100
			modIOVariables.GuideOptionDesignCriteria_3 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign 'Design Method' caption
			'in the 'Guides' menu
			i = i + 1 '101
			modIOVariables.GuideFrameDesignMethod = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '102
			modIOVariables.GuideOptionDesignMethod_1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '103
			modIOVariables.GuideOptionDesignMethod_2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '104
			modIOVariables.GuideOptionDesignMethod_3 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '105
			modIOVariables.GuideOptionDesignMethod_4 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '106
			modIOVariables.GuideOptionDesignMethod_5 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign 'Spring Dimensions' caption
			'in the 'Guides' menu
			i = i + 1 '107
			modIOVariables.GuideFrameSpringDimensions = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '108
			modIOVariables.GuideOptionSpringDimensions_1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '109
			modIOVariables.GuideOptionSpringDimensions_2 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign 'Diameter Inputs' caption
			'in the 'Guides' menu
			i = i + 1 '110
			modIOVariables.GuideFrameDiameterInputs = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '111
			modIOVariables.GuideOptionDiameter_1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '112
			modIOVariables.GuideOptionDiameter_2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '113
			modIOVariables.GuideOptionDiameter_3 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign 'Out Parameters' caption
			'in the 'Guides' menu
			i = i + 1 '114
			modIOVariables.GuideFrameOutParameters = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '115
			modIOVariables.GuideOptionOutParameters_1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '116
			modIOVariables.GuideOptionOutParameters_2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '117
			modIOVariables.GuideOptionOutParameters_3 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load Material Form caption
			i = i + 1 '118
			' Entries 118 to 121 and 128 feed the material form, 122 and 123 the hook-type form,
			' and 124 to 127 the create-model form.
			modIOVariables.MaterialformCaption = ExtensionSpringDRX.LoadResourceString(offset, i)
			'Load Material label
			i = i + 1 '119
			modIOVariables.MateriallblMaterial = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '120
			modIOVariables.MaterialModulusOfElasticity = ExtensionSpringDRX.LoadResourceString(offset, i)


			'Load Density caption in Material Form
			i = i + 1 '121
			modIOVariables.MaterialDensity = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load Hook Type Form caption 
			i = i + 1 '122
			modIOVariables.HookTypeFormCaption = ExtensionSpringDRX.LoadResourceString(offset, i)
			'Load Hook Type Form label
			i = i + 1 '123
			modIOVariables.HookTypelblCaption = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign 'Create Model' form caption
			i = i + 1 '124
			modIOVariables.CreateModelformCaption = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load and assign 'Frame Modeler caption
			i = i + 1 '125
			modIOVariables.CreateModelFrameModeler = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '126
			modIOVariables.CreateModelOptionView1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '127
			modIOVariables.CreateModelOptionView2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '128
			modIOVariables.MaterialAllowTortionalStress = ExtensionSpringDRX.LoadResourceString(offset, i)

			'string for SEL result page
			i = i + 1 '129
			' One entry, 129, supplies the unit text for four different rows, so changing it
			' changes all four.
			SELInputDimensions_row10_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)
			SELInputDimensions_row11_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)
			SELResultDimensions_row10_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)
			SELResultDimensions_row11_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '130
			' Entry 130 likewise supplies seven unit fields: strengths rows 6 to 10 and the
			' torsional stress and modulus units of the material form.
			SELStrengths_row6_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)
			SELStrengths_row7_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)
			SELStrengths_row8_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)
			SELStrengths_row9_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)
			SELStrengths_row10_Unit = ExtensionSpringDRX.LoadResourceString(offset, i)

			modIOVariables.MaterialAllowTortionalStressUnit = ExtensionSpringDRX.LoadResourceString(offset, i)

			modIOVariables.MaterialModOFElasticityUnit = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '131
			modIOVariables.MaterialDensityUnit = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '132
			' Entries 132 and 133 end the fixed block; the material lists start at 134.
			modIOVariables.AssemblyBeginErr = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '133
			modIOVariables.PartFileErr1 = ExtensionSpringDRX.LoadResourceString(offset, i)

			DRXRawIndex = 1

			' Only one material list is loaded, chosen by stdChoosen. Each branch re-dimensions
			' ArrayMaterial without Preserve, dropping earlier contents, to its list size plus
			' slot 0. For any other value no branch runs, and ArrayMaterial keeps its previous
			' bounds and contents.
			Select Case modIOVariables.stdChoosen

				Case 1
					' Worked case: i starts at 133 and the guard at 134. The first pass reads
					' entry 134 into slot 1 and sets the guard to 135. The last pass reads entry
					' 148 into slot 15 and sets the guard to 149, ending the loop after 15 reads
					' that exactly fill slots 1 to 15.
					ReDim ArrayMaterial(15)
					i = 133
					MatchDRXAgainstRawIdx = 134
					' Loop Until tests after the body, so each branch reads at least one entry.
					Do
						i = i + 1
						ArrayMaterial(DRXRawIndex) = ExtensionSpringDRX.LoadResourceString(offset, i)
						DRXRawIndex = DRXRawIndex + 1
						MatchDRXAgainstRawIdx = MatchDRXAgainstRawIdx + 1
					Loop Until MatchDRXAgainstRawIdx > 148

				Case 2
					' Entries 149 to 168: twenty names into slots 1 to 20.
					ReDim ArrayMaterial(20)
					i = 148
					MatchDRXAgainstRawIdx = 149
					Do
						i = i + 1
						ArrayMaterial(DRXRawIndex) = ExtensionSpringDRX.LoadResourceString(offset, i)
						DRXRawIndex = DRXRawIndex + 1
						MatchDRXAgainstRawIdx = MatchDRXAgainstRawIdx + 1
					Loop Until MatchDRXAgainstRawIdx > 168

				Case 3
					' Entries 169 to 182: fourteen names into slots 1 to 14.
					ReDim ArrayMaterial(14)
					i = 168
					MatchDRXAgainstRawIdx = 169
					Do
						i = i + 1
						ArrayMaterial(DRXRawIndex) = ExtensionSpringDRX.LoadResourceString(offset, i)
						DRXRawIndex = DRXRawIndex + 1
						MatchDRXAgainstRawIdx = MatchDRXAgainstRawIdx + 1
					Loop Until MatchDRXAgainstRawIdx > 182

				Case 4
					' Entries 183 to 215: thirty-three names into slots 1 to 33.
					ReDim ArrayMaterial(33)
					i = 182
					MatchDRXAgainstRawIdx = 183
					Do
						i = i + 1
						ArrayMaterial(DRXRawIndex) = ExtensionSpringDRX.LoadResourceString(offset, i)
						DRXRawIndex = DRXRawIndex + 1
						MatchDRXAgainstRawIdx = MatchDRXAgainstRawIdx + 1
					Loop Until MatchDRXAgainstRawIdx > 215

			End Select

			' i is set outright here, not incremented, so the entries from 216 on are read the
			' same whichever branch ran; entry 216 goes into slot 0 of every list.
			i = 216 '216
			ArrayMaterial(0) = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load the 'explanation' of the generalparameter
			i = 217 '217
			' Entry 217 is the explanatory text for the general parameters.
			modIOVariables.GeneralParametersTooltip1 = ExtensionSpringDRX.LoadResourceString(offset, i)

			'Load options in ArrayCoilingProcess
			i = i + 1 '218
			' Coiling process options: entries 218 and 219 into slots 0 and 1.
			ArrayCoilingProcess(0) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '219
			ArrayCoilingProcess(1) = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '220
			' Entries 220 to 228 are messages stored in modIOVariables; this method does not
			' display them.
			modIOVariables.errDatabase = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '221
			modIOVariables.errParFile = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '222
			modIOVariables.errUserPath = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '223
			modIOVariables.errCalculation_1 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '224
			modIOVariables.errCalculation_2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '225
			modIOVariables.errCalculation_3 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '226
			modIOVariables.errCalculation_4 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '227
			modIOVariables.PartFileErr2 = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '228
			modIOVariables.errGeneric = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '229
			modIOVariables.CaptionUpdate = ExtensionSpringDRX.LoadResourceString(offset, i)

			'load Failure form
			i = i + 1 '230
			modIOVariables.DisplayFailureFormCaption = ExtensionSpringDRX.LoadResourceString(offset, i)

			'load Failure form listbox heading
			i = i + 1 '231
			modIOVariables.DisplayFailureFormListBoxHeading = ExtensionSpringDRX.LoadResourceString(offset, i)

			'load Failure form button close
			i = i + 1 '232
			modIOVariables.ButtonClose = ExtensionSpringDRX.LoadResourceString(offset, i)

			'load Failure form listbox elements
			i = i + 1 '233
			' Slot 0 is set to an empty string instead of a resource entry, so failure reason k,
			' for k from 1 to 20, comes from entry 232 + k.
			ArrayFailReasons(0) = ""
			ArrayFailReasons(1) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '234
			ArrayFailReasons(2) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '235
			ArrayFailReasons(3) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '236
			ArrayFailReasons(4) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '237
			ArrayFailReasons(5) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '238
			ArrayFailReasons(6) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '239
			ArrayFailReasons(7) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '240
			ArrayFailReasons(8) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '241
			ArrayFailReasons(9) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '242
			ArrayFailReasons(10) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '243
			ArrayFailReasons(11) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '244
			ArrayFailReasons(12) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '245
			ArrayFailReasons(13) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '246
			ArrayFailReasons(14) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '247
			ArrayFailReasons(15) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '248
			ArrayFailReasons(16) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '249
			ArrayFailReasons(17) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '250
			ArrayFailReasons(18) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '251
			ArrayFailReasons(19) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '252
			ArrayFailReasons(20) = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '253
			ComponentName = ExtensionSpringDRX.LoadResourceString(offset, i)

			'load button create spring assembly
			i = i + 1 '254
			' This caption is replaced by entry 259 at the end, so entry 254 stays on btnSaveAs
			' only if loading stops between the two assignments.
			Me.btnSaveAs.Text = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '255
			strNotApplicable = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '256
			' Entries 256 and 257 fill the yes/no list at slots 0 and 1.
			ArrayYesNo(0) = ExtensionSpringDRX.LoadResourceString(offset, i)
			i = i + 1 '257
			ArrayYesNo(1) = ExtensionSpringDRX.LoadResourceString(offset, i)

			'load the density caption for the weight parameter
			i = i + 1 '258
			DensityCaption = ExtensionSpringDRX.LoadResourceString(offset, i)

			i = i + 1 '259
			strReport = ExtensionSpringDRX.LoadResourceString(offset, i)
			' strReport keeps entry 259 for later use and also becomes the final btnSaveAs
			' caption.
			Me.btnSaveAs.Text = strReport

		Catch excep As Exception
			' Any failure in the Try lands here. Assignments already made remain, later ones keep
			' their previous values, and loadStatus 2 is the only signal to the caller.
			loadStatus = 2
		Finally
			' Runs on success and failure alike, dropping this method's reference to the resource
			' object.
			ExtensionSpringDRX = Nothing
		End Try

	End Sub
End Class
End Namespace
