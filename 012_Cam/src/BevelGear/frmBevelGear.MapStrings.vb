' Loads the bevel-gear form's localised text from a resource and hands it to the form's font,
' title, tab pages, buttons and group boxes, and to many string fields that hold list headers, row
' captions, units, option captions, material names and messages. MapStrings walks the resource
' with a running one-based Index, so each read takes the entry after the one before. The order of
' assignments must therefore match the order of entries in the resource file. Three fixed jumps,
' to 176, 204 and 265, pin later blocks to absolute positions. An empty font name or any runtime
' error after the handler ends the walk early and sets loadStatus to 2.
Option Strict Off
Option Explicit On

Namespace BevelGear
Partial Friend Class frmBevelGear
	Inherits System.Windows.Forms.Form
	
	'A variable to store SEList1's header strings
	
	'A variable to store SEList1's row strings
	
	'A variable to store SEList2's header strings
	
	'A variable to store SEList2's row strings
	
	'A variable to store SEList2's unit caption
	
	'********************** Holds all string of SELStrengthCheck back

	'***************************************
	
	'********************** Holds all string of SELForces back

	'***************************************
	
	'********************** Holds all string of SELBasicDimensions back
	'***************************************

	'********************** Holds all string of SELGeneralResults
	'***************************************
	
	'Arrays holding globam angle option captions
	
	'The following variable holds the load status of the dll's string resource
	
    Private Sub MapStrings()
        ' Index is the one-based position of the next entry to read. resource_index goes to
        ' ReadResourceString first and then to every LoadResourceString call. code only drives the
        ' material loop, and localisedSize holds the font size rewritten in the local decimal
        ' format.
        Dim Index As Integer
        Dim resource_index As Long
        Dim localisedSize As String
        Dim code As Short

        Dim resource As SEERCommon.SEERResourceClass
        ' The error handler is installed after this line, so it covers the reads below but not
        ' this construction.
        resource = New SEERCommon.SEERResourceClass("DTSEERV19", "BevelGear.drx")
        ' From here any runtime error jumps to NoResourceLoad, including a failing read or an
        ' array index out of range. Fields assigned before the error keep their new text, and the
        ' rest keep whatever they held before.
        On Error GoTo NoResourceLoad
        If IsNothing(resource) Then GoTo NoResourceLoad

        ' ReadResourceString is called once before the walk. Every later LoadResourceString call
        ' pairs resource_index with the running Index.
        resource.ReadResourceString(resource_index)
        ' Entry 1 is the font name and entry 2 the font size; the captions start at entry 3.
        Index = 1

        'Load the Font_Name and Font_Size
        Font_Name = resource.LoadResourceString(resource_index, Index)
        ' An empty font name counts as a failed load. Nothing else is mapped, the form keeps its
        ' design-time font and text, and loadStatus becomes 2.
        If Font_Name = "" Then GoTo NoResourceLoad
        Index = Index + 1
        ' The size entry is checked with IsNumeric before conversion. A non-numeric entry falls
        ' back to 8 points instead of raising an error that would abort the whole mapping.
        If IsNumeric(resource.LoadResourceString(resource_index, Index)) Then
            localisedSize = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(resource.LoadResourceString(resource_index, Index))
            ' The stored number is first rewritten in the local decimal format. It is then passed
            ' to Get_ValidLocalValue together with the form's current point size, and the result
            ' is cast through Double and String to Single.
            Font_Size = CSng(CStr(CDbl(regionalObj.Get_ValidLocalValue(CStr(Me.Font.SizeInPoints), localisedSize, ""))))
        Else
            Font_Size = 8
        End If

        ' Math.Round uses banker's rounding by default, so 8.25 becomes 8, 8.5 becomes 8 and 9.5
        ' becomes 10. The font is always built with a whole point size.
        Font_Size = Math.Round(Font_Size)
        Dim refface As New System.Drawing.Font(Font_Name, Font_Size)
        ' Child controls that have no Font of their own inherit this one through the WinForms
        ' ambient font.
        Me.Font = refface

        Index = Index + 1
        Me.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        TabPage1.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        TabPage2.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        TabPage3.Text = resource.LoadResourceString(resource_index, Index)

        ' The three tab pages take the form's back colour rather than their own default
        ' background.
        TabPage1.BackColor = Me.BackColor
        TabPage2.BackColor = Me.BackColor
        TabPage3.BackColor = Me.BackColor

        ' CommandButtons
        Index = Index + 1
        btnCalculate.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        btnCreate.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        btnCancel.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        btnHelp.Text = resource.LoadResourceString(resource_index, Index)
        ' btnHelpCaption reads the same entry, 10, as btnHelp.Text, so Index is not advanced
        ' between the two.
        btnHelpCaption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        btnOkCaption = resource.LoadResourceString(resource_index, Index)

        'frmInput1caption on Tab Page One captions
        Index = Index + 1
        frmInput1.Text = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' The first input list takes two headers from entries 13 and 14 and eleven row captions
        ' from 15 to 25.
        SEList1_header1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_header2 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        SEList1_row1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row4 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row5 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row6 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row7 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row8 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row9 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row10 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList1_row11 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        frmInput2.Text = resource.LoadResourceString(resource_index, Index) 'Application Parameters

        Index = Index + 1
        ' The second input list has its frame text at 26, three headers at 27 to 29 and six rows
        ' at 30 to 35.
        SEList2_header1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_header2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_header3 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        SEList2_row1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row4 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row5 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row6 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        frmGeneralResults.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        ' General results use entry 36 for the frame text, 37 to 39 for headers and 40 to 56 for
        ' seventeen rows.
        SELGeneralResults_header1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_header2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_header3 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        SELGeneralResults_row1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row4 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row5 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row6 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row7 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row8 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row9 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row10 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row11 = resource.LoadResourceString(resource_index, Index)
        ' SEList2_row7 shares entry 50 with SELGeneralResults_row11. SELGeneralResults_row11 is
        ' read again from entry 263 further down, so only SEList2_row7 keeps this text.
        SEList2_row7 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        SELGeneralResults_row12 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row13 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row14 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row15 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row16 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELGeneralResults_row17 = resource.LoadResourceString(resource_index, Index)

        ' Strength Check
        Index = Index + 1
        ' The strength-check block runs from entry 57 to 64. Rows 5 and 6 of this list are filled
        ' much later, from 252 onward.
        lblStrengthCheck.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_header1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_header2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_header3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_row1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_row2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_row3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_row4 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' Forces take entry 65 for the group box, 66 and 67 for headers and 68 to 73 for the six
        ' rows.
        GroupBoxForces.Text = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        SELForces_header1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_header2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row4 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row5 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row6 = resource.LoadResourceString(resource_index, Index)

        ' General Dimensions
        Index = Index + 1
        ' Basic dimensions take entry 74 for the group box, 75 to 77 for headers and 78 to 87 for
        ' ten rows.
        GroupBoxBasicDimensions.Text = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        SELBasicDimensions_header1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_header2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_header3 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        SELBasicDimensions_row1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row4 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row5 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row6 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row7 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row8 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row9 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELBasicDimensions_row10 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' btnMaterial is entry 88 and the four material dialog strings are 89 to 92. The
        ' application-factor dialog follows at 93 to 100.
        btnMaterial.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        MaterialFormCaption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        MaterialLabel = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        MaterialContactStress = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        MaterialBendingStress = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        AppFactorFormCaption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AppFactorLabel = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AppFactorLabelDrivingMachine = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AppFactorLabelDrivenMachine = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AppFactorOption1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AppFactorOption2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AppFactorOption3 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AppFactorOption4 = resource.LoadResourceString(resource_index, Index)

        ' Nine entries, 101 to 109, are stepped over without being read so that btnAdvanced.Text
        ' lands on entry 110. Adding or removing one of these increments shifts every caption up
        ' to the jump to 176.
        Index = Index + 1
        Index = Index + 1
        Index = Index + 1
        Index = Index + 1
        Index = Index + 1
        Index = Index + 1
        Index = Index + 1
        Index = Index + 1
        Index = Index + 1

        '********************** Advanced Form Captions
        Index = Index + 1
        btnAdvanced.Text = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedFormCaption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedPinion = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedGear = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        AdvancedFrame1Caption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedDynaFactor = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedFaceLoadFactor = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedTransverseLoadFactor = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedMidZoneFactor = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedLoadSharingFactor = resource.LoadResourceString(resource_index, Index)

        'Advanced Frame 2 label captions
        Index = Index + 1
        AdvancedFrame2Caption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedElasticityFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedZoneFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedBevelGearFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        ' The roughness caption is entry 124. SEList1_row12 is later copied from this field, so
        ' the field must be read before that copy.
        AdvancedRoughnessFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedLubricantFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedVelocityFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedSpiralAngleFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedWorkHardenFactorC = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedLifeFactorC = resource.LoadResourceString(resource_index, Index)

        'Frame 3 Label Captions
        Index = Index + 1
        AdvancedFrame3Caption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedFormFactorB = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedStressCorrectFactorB = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedSpiralAngleFactorB = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedContactRatioFactorB = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedLifeFactorB = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedNotchFactorB = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        AdvancedSizeFactorB = resource.LoadResourceString(resource_index, Index)
        '********************** End Advanced Form Captions

        Index = Index + 1
        ' The gear-parameter button and dialog strings occupy entries 138 to 149: form caption
        ' 139, first frame 140 to 143, second frame 144 to 149.
        AdvancedBtnGearParam = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GearParamFormCaption = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GearParamFrame1Caption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamFrame1Label1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamFrame1Label2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamFrame1Label3 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GearParamFrame2Caption = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamPinion = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamGear = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamFrame2Label1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamFrame2Label2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearParamFrame2Label3 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' btnOptions is entry 150, and the guide form's caption, four frames and their options run
        ' from 151 to 165.
        btnOptions.Text = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideFormCaption = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideFrameStrengthCalculation = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideOptionStrengthCalculation_1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GuideOptionStrengthCalculation_2 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideFrameStrengthCalculation2 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideOptionStrengthCalculation2_1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GuideOptionStrengthCalculation2_2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GuideOptionStrengthCalculation2_3 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideFrameDistributionCorrection = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideOptionDistributionCorrection_1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GuideOptionDistributionCorrection_2 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideFrameLaodCalculation = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GuideOptionLaodCalculation_1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GuideOptionLaodCalculation_2 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GuideOptionLaodCalculation_3 = resource.LoadResourceString(resource_index, Index)

        '********************** Load ArrayDirection
        Index = Index + 1
        ' ArrayDirection and ArrayStrengthCheck each take two consecutive entries, 166 and 167
        ' then 168 and 169, into slots 0 and 1.
        ArrayDirection(0) = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        ArrayDirection(1) = resource.LoadResourceString(resource_index, Index)
        '****************************************

        '********************** Load ArrayStrengthCheck
        Index = Index + 1
        ArrayStrengthCheck(0) = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        ArrayStrengthCheck(1) = resource.LoadResourceString(resource_index, Index)
        '****************************************

        '********************** SEList2_row3_unit, SEList2_row4_unit,SEList2_row5_unit
        Index = Index + 1
        ' The three input-list units come from entries 170 to 172.
        SEList2_row3_unit = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row4_unit = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row5_unit = resource.LoadResourceString(resource_index, Index)
        '******************************************

        '********************** StressUnit, SELStrengthCheck_row1_unit
        Index = Index + 1
        ' One entry, 173, feeds three fields: the stress unit and the units of strength-check rows
        ' 1 and 3 all get the same text.
        StressUnit = resource.LoadResourceString(resource_index, Index)
        SELStrengthCheck_row1_unit = resource.LoadResourceString(resource_index, Index)
        SELStrengthCheck_row3_unit = resource.LoadResourceString(resource_index, Index)
        '***************************************

        '********************** SELForces_row1_unit, SELForces_row2_unit,SELForces_row3_unit,SELForces_row4_unit,SELForces_row5_unit,SELForces_row6_unit
        Index = Index + 1

        ' Entry 174 serves as the unit for force rows 1 to 4. Rows 5 and 6 take their own entries,
        ' 175 and 176.
        SELForces_row1_unit = resource.LoadResourceString(resource_index, Index)
        SELForces_row2_unit = resource.LoadResourceString(resource_index, Index)
        SELForces_row3_unit = resource.LoadResourceString(resource_index, Index)
        SELForces_row4_unit = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row5_unit = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELForces_row6_unit = resource.LoadResourceString(resource_index, Index)
        '************************************************
        SEList1_row12 = AdvancedRoughnessFactorC

        'Error messages
        Index = 176

        ' The sequential walk ends on entry 176, so setting Index to 176 just above changes
        ' nothing for the current layout. It still anchors the three messages at 177, 178 and 179
        ' if earlier blocks gain or lose entries. SEList1_row12 is copied from the roughness
        ' caption rather than read, so it uses no entry.
        Index = Index + 1

        AssemblyBeginErr = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        GearErr1 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        GearErr2 = resource.LoadResourceString(resource_index, Index)

        '************************** ArrayMaterial and Stress RAtio *********
        Index = 204
        ' Index jumps from 179 to 204, leaving entries 180 to 204 unread, so the first material
        ' name comes from entry 205.
        Index = Index + 1
        ArrayMaterial(0) = resource.LoadResourceString(resource_index, Index)
        ' The loop fills ArrayMaterial(1) to ArrayMaterial(46) from entries 206 to 251, so the
        ' array must accept index 46. A smaller array raises an error that sends control to
        ' NoResourceLoad with everything after it unmapped.
        For code = 1 To 46
            Index = Index + 1
            ArrayMaterial(code) = resource.LoadResourceString(resource_index, Index)
        Next code
        '********************************

        Index = Index + 1
        ' After the material loop Index is 251, so these reads continue at 252 and 253 with
        ' strength-check rows 5 and 6. SEList2_row8 follows at 254 and the error texts at 255 to
        ' 259.
        SELStrengthCheck_row5 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_row6 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SEList2_row8 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        errDatabase = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        errParFile = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        errUserPath = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        errModelCreation = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        errCheckInput = resource.LoadResourceString(resource_index, Index)
        ' Failure reason 9 reuses the input-check message from entry 259. Reasons 1 to 8 are
        ' filled by the failure block further down.
        ArrayFailReasons(9) = errCheckInput

        Index = Index + 1
        CaptionUpdate = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' Rows 6 and 5 are read again, from 261 and 262, in swapped order. These later values
        ' replace the ones read at 252 and 253.
        SELStrengthCheck_row6 = resource.LoadResourceString(resource_index, Index)
        Index = Index + 1
        SELStrengthCheck_row5 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' Entry 263 replaces the text SELGeneralResults_row11 received from entry 50, while
        ' SEList2_row7 keeps the earlier one.
        SELGeneralResults_row11 = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        AdvancedGeometryFactor = resource.LoadResourceString(resource_index, Index)
        '******************** Load Failure Responses
        Index = 265
        ' The walk above ends at 264, so the fixed 265 matches the next entry. It anchors the
        ' failure form's caption, list heading and close button at 265 to 267.
        DisplayFailureFormCaption = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        DisplayFailureFormListBoxHeading = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ButtonClose = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' ArrayFailReasons(1) to ArrayFailReasons(8) come from entries 268 to 275. Slot 9 was
        ' already set from errCheckInput, and slot 0 is not assigned here.
        ArrayFailReasons(1) = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ArrayFailReasons(2) = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ArrayFailReasons(3) = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ArrayFailReasons(4) = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ArrayFailReasons(5) = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ArrayFailReasons(6) = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ArrayFailReasons(7) = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ArrayFailReasons(8) = resource.LoadResourceString(resource_index, Index)
        '***********************************

        Index = Index + 1
        ' The report text from entry 276 is kept in strReport and also shown on btnSaveAs.
        strReport = resource.LoadResourceString(resource_index, Index)
        btnSaveAs.Text = strReport

        ' Entry 277 is stepped over, so the component name is read from 278.
        Index = Index + 1
        Index = Index + 1
        'Name caption
        ComponentName = resource.LoadResourceString(resource_index, Index)

        'Density caption
        Index = Index + 1
        ' The density caption is entry 279 and the material caption 280.
        DensityCaption = resource.LoadResourceString(resource_index, Index)

        'material caption
        Index = Index + 1
        MaterialCaption = resource.LoadResourceString(resource_index, Index)

        Index = Index + 1
        ' Entry 281 is the last one read; anything placed after it in the resource is not mapped
        ' here.
        strErrRelatedPairMissing = resource.LoadResourceString(resource_index, Index)

        ' The success path leaves here without touching loadStatus, so only the label below sets
        ' it.
        Exit Sub

NoResourceLoad:
        ' This point is reached either from the empty-font check or from any runtime error after
        ' the handler was installed. Here loadStatus is set to 2.
        loadStatus = 2

    End Sub
End Class
End Namespace
