' Loads the rack gear form's localised text from a resource file and handles the Calculate button.
' MapStrings opens the resource through SEERCommon.SEERResourceClass and reads its entries one
' after another using a running position counter. Those entries set the form font, the control
' captions, and many strings and arrays declared outside this method. Each entry is identified
' only by its position, so the reads must follow exactly the order the resource stores them. Any
' failure stops the reading and sets loadStatus to 2. The Calculate handler runs Calculate_Results
' and shows the results tab, or reports errGeneric, a string MapStrings loads, if anything throws.
Imports System.Math
Imports System.Windows.Forms
Imports SEERCommon
Imports SEERModel
Imports PriteRa

Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    ' Declare context variables

    Private Function MapStrings()
        ' Unstructured error handling: a runtime error or an explicit Throw anywhere below jumps
        ' to ErrHandler, so no exception leaves this method. Strings read before the failure keep
        ' their new values, and the rest keep whatever they held before.
        On Error GoTo ErrHandler
        Dim ApplicationObject As SEERCommon.SEERResourceClass
        ' ResourceID holds the Long default of 0 unless ReadResourceString assigns it. Every later
        ' read wraps it in extra parentheses, which in VB passes a copy, so those reads cannot
        ' change it.
        Dim ResourceID As Long
        ' RCount is the position of the next entry to read. It starts at 1 for the font name and
        ' rises by one before each later read, reaching 237 at UnitMPa.
        Dim RCount As Integer
        ' Opens the resource by the two names given; an exception from the constructor is routed
        ' to ErrHandler by the On Error statement above.
        ApplicationObject = New SEERCommon.SEERResourceClass("DTSEERV19", "RackGear.drx")
        If IsNothing(ApplicationObject) Then Throw New System.Exception
        ' Passed without the extra parentheses used by every later read, so if this parameter is
        ' ByRef, this is the only call in the method that can set ResourceID.
        ApplicationObject.ReadResourceString(ResourceID)
        ' Set the forms font
        RCount = 1
        ' Entry 1 is the font name. An empty name is treated as a broken resource, and the Throw
        ' below sends control to ErrHandler before any caption is touched.
        Font_Name = ApplicationObject.LoadResourceString((ResourceID), RCount)
        If Font_Name = "" Then Throw New System.Exception
        RCount = RCount + 1
        ' Entry 2 is the font size. The raw text is tested with IsNumeric and then read again at
        ' the same position for conversion, so RCount must not advance between the two reads.
        If IsNumeric(ApplicationObject.LoadResourceString((ResourceID), RCount)) Then
            ' The text passes through regionalObj's decimal conversion before Convert.ToSingle,
            ' which parses using the current culture's number format.
            Font_Size = Convert.ToSingle(regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ApplicationObject.LoadResourceString((ResourceID), RCount)))
        Else
            ' Fallback when entry 2 is not numeric; after rounding below it becomes 8 points.
            Font_Size = 8.25
        End If
        ' Math.Round without a mode sends midpoints to the even neighbour: 8.25 gives 8, 8.5 gives
        ' 8 and 9.5 gives 10, so the font always gets a whole-number size.
        Font_Size = Math.Round(Font_Size)
        ' Child controls that do not set their own Font inherit this one from the form through
        ' WinForms ambient properties.
        Dim newFont As New Font(Font_Name, Font_Size)
        Me.Font = newFont


        'set tabcontrol colour to form's backcolour property
        TabPage1.BackColor = Me.BackColor
        ' Matching the tab pages to the form's back colour is visual only; it reads no entry and
        ' leaves RCount unchanged.
        TabPage2.BackColor = Me.BackColor
        TabPage3.BackColor = Me.BackColor



        'Define the frame captions of tab1
        RCount = RCount + 1
        ' Entry 3 is the window title, which the Calculate handler also uses as its message box
        ' title.
        Me.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' Entries 4, 5 and 6 caption the three tab pages in order.
        TabPage1.Text = ApplicationObject.LoadResourceString((ResourceID), RCount) 'Tab1 text
        RCount = RCount + 1
        TabPage2.Text = ApplicationObject.LoadResourceString((ResourceID), RCount) 'Tab2 text
        RCount = RCount + 1
        TabPage3.Text = ApplicationObject.LoadResourceString((ResourceID), RCount) 'Tab3 text

        'button captions
        RCount = RCount + 1
        ' Entries 7 to 11 are the five main button captions: Calculate, Cancel, Create, Help and
        ' Options.
        Me.btnCalculate.Text = ApplicationObject.LoadResourceString((ResourceID), RCount) 'Caption for the Calculate button
        RCount = RCount + 1
        Me.btnCancel.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        ' ButtonCancel copies the caption just assigned, and ButtonHelp does the same below. Each
        ' copy must stay after the line that sets its button's text, or it would pick up the old
        ' caption.
        ButtonCancel = Me.btnCancel.Text
        RCount = RCount + 1
        Me.btnCreate.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        Me.btnHelp.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        ButtonHelp = Me.btnHelp.Text
        RCount = RCount + 1
        Me.btnOptions.Text = ApplicationObject.LoadResourceString((ResourceID), RCount) 'the options button
        'the report form buttons
        RCount = RCount + 1
        ' Entries 12 to 14 are kept only as strings here; no control on this form is captioned
        ' with them.
        ButtonOK = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ButtonClose = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        CaptionUpdate = ApplicationObject.LoadResourceString((ResourceID), RCount)


        RCount = RCount + 1
        ' Entry 15 captions the Reports button, and strReport copies it straight after, so the two
        ' always match.
        Me.btnReports.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        strReport = Me.btnReports.Text

        RCount = RCount + 1
        ' Entry 16 is ComponentName.
        ComponentName = ApplicationObject.LoadResourceString((ResourceID), RCount)
        ' This increment follows ComponentName instead of preceding the next read, so
        ' ArrayYesNo(0) receives entry 17 and ArrayYesNo(1) entry 18. The sequence still advances
        ' one step per read.
        RCount = RCount + 1

        ' set the strings for the yesno array
        ArrayYesNo(0) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayYesNo(1) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' Entry 19 is DensityCaption. Entries 20 to 23 caption four group boxes, 24 is the
        ' strength validation label, and 25 and 26 caption the Forces and Basic Dimensions groups.
        DensityCaption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        Me.groupGearingParameters.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)

        RCount = RCount + 1
        Me.groupCalculationParameters.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        Me.groupGeneralResults.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        Me.groupCalculatedLoadParameters.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        lblStrengthValidation.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        Me.GroupForces.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        Me.GroupBasicDimensions.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        'Get Labels for tab 3
        RCount = RCount + 1
        ' The SEL strings fill entries 27 to 99 in blocks, each with its headers first and then
        ' its rows. Gearing parameters take 27 to 35: two headers and seven rows.
        SELGearingParameters_header1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_header2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_row1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_row2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_row3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_row4 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_row5 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_row6 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGearingParameters_row7 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' Calculation parameters take entries 36 to 48: three headers and ten rows.
        SELCalculationParameters_header1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_header2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_header3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row4 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row5 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row6 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row7 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row8 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row9 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculationParameters_row10 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' StrSpeed sits alone between two blocks at entry 49. Moving this read would shift every
        ' later position by one and misassign all remaining strings.
        StrSpeed = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' General results take entries 50 to 59: two headers and eight rows.
        SELGeneralResults_header1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_header2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row4 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row5 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row6 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row7 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELGeneralResults_row8 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' Calculated load parameters take 60 to 68. The unit string for row 3 is read after row 6,
        ' at entry 69, not beside row 3.
        SELCalculatedLoadParameters_header1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_header2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_header3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_row1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_row2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_row3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_row4 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_row5 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_row6 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELCalculatedLoadParameters_row3_Unit = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' Strength validation takes entries 70 to 76: three headers and four rows.
        SELStrengthValidation_header1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELStrengthValidation_header2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELStrengthValidation_header3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELStrengthValidation_row1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELStrengthValidation_row2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELStrengthValidation_row3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELStrengthValidation_row4 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' Forces take entries 77 to 83: two headers and five rows.
        SELForces_header1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELForces_header2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELForces_row1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELForces_row2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELForces_row3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELForces_row4 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELForces_row5 = ApplicationObject.LoadResourceString((ResourceID), RCount)

        RCount = RCount + 1
        ' Basic dimensions take entries 84 to 99: three headers and thirteen rows.
        SELBasicDimensions_header1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_header2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_header3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row4 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row5 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row6 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row7 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row8 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row9 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row10 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row11 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row12 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        SELBasicDimensions_row13 = ApplicationObject.LoadResourceString((ResourceID), RCount)

        RCount = RCount + 1
        ' Entries 100 and 101 fill ArrayStrengthValidation at indexes 0 and 1.
        ArrayStrengthValidation(0) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayStrengthValidation(1) = ApplicationObject.LoadResourceString((ResourceID), RCount)

        'Get strings for the Guidance form
        RCount = RCount + 1
        ' Guidance strings run from 102 to 120. Each group caption is read just before its radio
        ' captions, so 103 is the rack type group and 104 to 106 are its three choices; 107 to 110
        ' follow the same pattern.
        GuideFormCaption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideGroupTypeOfRack = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioTypeOfRack_1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioTypeOfRack_2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioTypeOfRack_3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideGroupRackSpanCalculation = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioRackSpanCalculation_1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioRackSpanCalculation_2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioRackSpanCalculation_3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideGroupUnitCorrection = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioUnitCorrection_1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioUnitCorrection_2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideGroupFaceWidth = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioFaceWidth_1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideRadioFaceWidth_2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideOutputGeometricalParameters = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideOutputGeometricalParameters_1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideOutputGeometricalParameters_2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GuideChkAssemblyRelation = ApplicationObject.LoadResourceString((ResourceID), RCount)

        'Get form strings for the Application Factor Form.
        RCount = RCount + 1
        ' Entries 121 to 128 give the caption, the label, the driving and driven machine headings,
        ' and four options.
        ApplicationFactFormCaption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ApplicationFactLabel = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ApplicationFactDrivingMachine = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ApplicationFactDrivenMachine = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ApplicationFactorOption1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ApplicationFactorOption2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ApplicationFactorOption3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ApplicationFactorOption4 = ApplicationObject.LoadResourceString((ResourceID), RCount)

        'Get strings for the Advanced Form
        RCount = RCount + 1
        ' Entry 129 captions btnAdvanced directly. The strings that follow run to entry 153,
        ' ending with the gear parameter button text.
        btnAdvanced.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedFormCaption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedFrame1Caption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedFrame2Caption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedFrame3Caption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedPinion = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedRack = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedDynaFactor = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedFaceLoadFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedTransverseLoadFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedElasticityFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedZoneFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' HelixAngle, ContactRatio and Life each have separate C and B entries at different
        ' positions (144 and 149, 141 and 150, 146 and 151), so the two variants can carry
        ' different text.
        AdvancedContactRatioFactC = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedLubricantFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedVelocityFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedHelixAngleFactC = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedWorkHardenFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedLifeFactC = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedFormFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedStressCorrectFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedHelixAngleFactB = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedContactRatioFactB = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedLifeFactB = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedNotchFact = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        AdvancedBtnGearParam = ApplicationObject.LoadResourceString((ResourceID), RCount)

        'Get strings for the pinion Form
        RCount = RCount + 1
        ' Gear parameter strings occupy entries 154 to 163 in the order shown.
        GearParamFormCaption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamFrame1Caption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamFrame1Label1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamFrame1Label2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamFrame1Label3 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamFrame2Caption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamPinion = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamRack = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamFrame2Label2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        GearParamFrame2Label3 = ApplicationObject.LoadResourceString((ResourceID), RCount)

        'Get strings for the Material Form
        RCount = RCount + 1
        ' Entry 164 captions the Material button. MaterialCaption copies it on the next line, so
        ' the copy must stay after this assignment.
        btnMaterial.Text = ApplicationObject.LoadResourceString((ResourceID), RCount)
        MaterialCaption = btnMaterial.Text
        RCount = RCount + 1
        MaterialFormCaption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        MaterialLabel = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        MaterialContactStress = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        MaterialBendingStress = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        MaterialFrame1 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        MaterialFrame2 = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' ArrayMaterial indexes 0 to 46 take 47 consecutive entries, 171 to 217. If the array has
        ' fewer slots, the first out-of-range write jumps to ErrHandler and leaves the material
        ' list only partly filled.
        ArrayMaterial(0) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(1) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(2) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(3) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(4) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(5) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(6) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(7) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(8) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(9) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(10) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(11) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(12) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(13) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(14) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(15) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(16) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(17) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(18) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(19) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(20) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(21) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(22) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(23) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(24) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(25) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(26) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(27) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(28) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(29) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(30) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(31) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(32) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(33) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(34) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(35) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(36) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(37) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(38) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(39) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(40) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(41) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(42) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(43) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(44) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(45) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayMaterial(46) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        'Get Error strings

        RCount = RCount + 1
        ' Error messages occupy entries 218 to 222. errGeneric, the last of them, is used again by
        ' the Calculate handler and copied into ArrayFailReasons(13).
        AssemblyBeginErr = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        errDatabase = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        errParFile = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        errModelCreation = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        errGeneric = ApplicationObject.LoadResourceString((ResourceID), RCount)


        'Setting string values for Failure Reasons (Display Failure form)
        RCount = RCount + 1
        ' Entries 223 and 224 caption the failure display form and its list heading.
        DisplayFailureFormCaption = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        DisplayFailureFormListBoxHeading = ApplicationObject.LoadResourceString((ResourceID), RCount)
        ' Slot 0 of ArrayFailReasons is set in code rather than from the resource, so the
        ' resource's failure reasons land at indexes 1 to 12, which are entries 225 to 236.
        ArrayFailReasons(0) = ""

        RCount = RCount + 1
        ArrayFailReasons(1) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(2) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(3) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(4) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(5) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(6) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(7) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(8) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(9) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(10) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(11) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ArrayFailReasons(12) = ApplicationObject.LoadResourceString((ResourceID), RCount)
        RCount = RCount + 1
        ' UnitMPa is entry 237, the final read. An entry added to the resource after it must be
        ' read after this point to keep every position aligned.
        UnitMPa = ApplicationObject.LoadResourceString((ResourceID), RCount)
        ' Index 13 reuses the generic error text rather than reading an entry, so it depends on
        ' errGeneric having been read above. If loading stopped earlier, this assignment is never
        ' reached.
        ArrayFailReasons(13) = errGeneric
        ' Normal completion leaves loadStatus untouched. Exit Function keeps execution from
        ' falling through into the handler below.
        Exit Function
ErrHandler:
        ' Marks the load as failed. Control arrives here from any error or Throw above, for
        ' example an empty font name at entry 1 or a resource that cannot be opened. Strings
        ' already read are not reset.
        loadStatus = 2
        Exit Function
    End Function

    ''' <summary>
    ''' Runs the calculation when Calculate is clicked and then moves the user to the results tab.
    ''' </summary>
    Private Sub btnCalculate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCalculate.Click
        ' If Calculate_Results throws, the tab switch below is skipped, so the user stays on the
        ' current page and sees the message instead.
        Try
            'First function to call if calculate button pressed
            Calculate_Results()
            'Display the results page
            TabControl1.SelectedTab = TabPage2
        Catch ex As Exception
            ' Shows errGeneric (entry 222 from MapStrings) under the window caption (entry 3) with
            ' the information icon. The exception's own message is not shown.
            MsgBox(errGeneric, vbInformation, Me.Text)
        End Try
    End Sub

End Class
End Namespace
