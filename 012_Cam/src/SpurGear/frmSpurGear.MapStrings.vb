' Fills the spur gear form's own captions and a large set of shared caption, unit, message and
' list texts from a language resource file. MapStrings opens the file through SEERResourceClass,
' initializes it with ReadResourceString, and then pulls strings one at a time with
' LoadResourceString, using a running 1-based index, lCount. The order of the assignments is the
' only link between each variable and its text. Most reads advance the index by one, but some
' indices are shared by several variables and some are skipped, and two absolute resets pin the
' index. Any exception inside the Try stops the mapping and sets loadStatus to 2.
Imports SEERCommon

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

#Region "........Methods for Initializing language dependent contents..........."


    ''' <summary>
    ''' Maps each resource index to a form control or variable, so the resource file must list its
    ''' strings in exactly this order. Inserting or removing an entry in the file, or a read here,
    ''' shifts every later assignment by one. The shift runs until the next place where lCount is
    ''' set to an absolute value, which realigns the reads that follow. The index positions given in
    ''' the comments below are traced from lCount starting at 1.
    ''' </summary>
    Private Sub MapStrings()
        'Variable Declaration:
        Dim X As SEERCommon.SEERResourceClass
        ' Index of the next string to read; its value at each LoadResourceString call is what
        ' decides which text a variable receives.
        Dim lCount As Integer
        ' Set to 0 and never reassigned in this method; it is passed to the initializing call and
        ' to every read.
        Dim lHandle As Long
        ' Holds the localized font size text between conversion and use; it is cleared once the
        ' font is set and again in Finally.
        Dim iCode As Object
        ' Loop counter for the material list; Short easily covers the range 1 to 46.
        Dim iLoop As Short
        Dim newFont As System.Drawing.Font

        lHandle = 0

        ' Created before the Try block, so an exception thrown by the constructor is not handled
        ' by the Catch below and does not set loadStatus.
        X = New SEERCommon.SEERResourceClass("DTSEERV19", "SpurGear.drx")

        Try
            'Error handling
            If IsNothing(X) Then Throw New Exception()

            ' Must run before the first LoadResourceString call, because every read below uses the
            ' state this call sets up.
            X.ReadResourceString(lHandle) 'Initializes the resource
            lCount = 1

            ' Index 1 is the font name. An empty name throws straight to the Catch, so no caption
            ' below is set and loadStatus becomes 2.
            Font_Name = X.LoadResourceString(lHandle, lCount)

            If Font_Name = "" Then Throw New Exception
            lCount = lCount + 1
            'Assign font size, convert to point so that the font will be displayed in correct size

            If IsNumeric(X.LoadResourceString(lHandle, lCount)) = True Then

                ' Index 2 is the font size and is used only when it is numeric. The text goes
                ' through the regional helper into local decimal notation. Get_ValidLocalValue
                ' then receives it together with the form's current point size, and its result is
                ' stored in Font_Size through CDbl and CStr.
                iCode = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(X.LoadResourceString(lHandle, lCount))

                Font_Size = CStr(CDbl(regionalObj.Get_ValidLocalValue(CStr(Me.Font.SizeInPoints), CStr(iCode), "")))

            Else

                ' A non-numeric size entry falls back to 8 points.
                Font_Size = 8.0

            End If

            ' Keeps whole points only; Math.Round rounds halves to even, so 9.5 becomes 10 and
            ' 10.5 also becomes 10.
            Font_Size = Math.Round(Font_Size)

            ' Font(name, size) measures the size in points, matching the point value computed
            ' above. Child controls that do not set their own font pick up the form's font through
            ' the Font property.
            newFont = New Font(Font_Name, Font_Size)
            Me.Font = newFont


            ' Gives all three tab pages the form's background color so the pages blend with the
            ' form after the font change.
            Me.TabPage1.BackColor = Me.BackColor
            Me.TabPage2.BackColor = Me.BackColor
            Me.TabPage3.BackColor = Me.BackColor

            ' From index 3 on, the reads are the form caption (3), the first two tab captions (4,
            ' 5) and the Calculate, Create, Cancel and Help buttons (6 to 9).
            lCount = lCount + 1

            Me.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.TabPage1.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.TabPage2.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.btnCalculate.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.btnCreate.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.btnCancel.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Index 9 feeds btnHelp and, because lCount is not advanced until after the last one,
            ' the seven dialog help captions below as well. All eight show the same text.
            Me.btnHelp.Text = X.LoadResourceString(lHandle, lCount)

            GuideBtnHelp = X.LoadResourceString(lHandle, lCount)
            AdvancedBtnHelp = X.LoadResourceString(lHandle, lCount)
            AppFactorBtnHelp = X.LoadResourceString(lHandle, lCount)
            DurabilityBtnHelp = X.LoadResourceString(lHandle, lCount)
            GearParamBtnHelp = X.LoadResourceString(lHandle, lCount)
            MaterialBtnHelp = X.LoadResourceString(lHandle, lCount)
            PMCBtnHelp = X.LoadResourceString(lHandle, lCount)

            ' These two increments skip index 10, so the first group box caption comes from index
            ' 11.
            lCount = lCount + 1
            lCount = lCount + 1

            Me.groupBoxDesignPara1.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Column headers of the first design list are at 12 and 13.
            SEList1_header1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_header2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' This extra increment skips index 14, so SEList1 rows 1 to 13 read indices 15 through
            ' 27; row 14 is read much later at 126.
            lCount = lCount + 1

            SEList1_row1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row4 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row5 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row6 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row7 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row8 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row9 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row10 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row11 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row12 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row13 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            'Frame2

            Me.groupBoxDesignPara2.Text = X.LoadResourceString(lHandle, lCount)
            ' The second group box caption took index 28; its three headers follow at 29 to 31 and
            ' its rows 1 to 7 at 32 to 38.
            lCount = lCount + 1

            SEList2_header1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_header2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_header3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row4 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row5 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row6 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row7 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' General results block: caption at 39, headers at 40 to 42, and rows 1 to 19 at 43 to
            ' 61. Row 20 is read later at 293.
            frmGeneralResults.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_header1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_header2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_header3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row4 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row5 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row6 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row7 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row8 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELGeneralResults_row9 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row10 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row11 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row12 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row13 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row14 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row15 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row16 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row17 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row18 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELGeneralResults_row19 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Strength check block: label at 62, headers at 63 to 65, rows 1 to 4 at 66 to 69.
            ' Rows 5 and 6 come from later indices.
            Me.lblStrengthCheck.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELStrengthCheck_header1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELStrengthCheck_header2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELStrengthCheck_header3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELStrengthCheck_row1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELStrengthCheck_row2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELStrengthCheck_row3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELStrengthCheck_row4 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Basic dimensions block: group caption at 70, headers at 71 to 73, rows 1 to 7 at 74
            ' to 80. Rows 8 and 9 are read later at 199 and 200.
            Me.GroupBoxBasicDimensions.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_header1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_header2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_header3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_row1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_row2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_row3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_row4 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_row5 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_row6 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELBasicDimensions_row7 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1


            ' Direction texts come from 81 and 82 and strength check texts from 83 and 84, written
            ' to fixed slots 0 and 1. Each array must already allow index 1; otherwise the
            ' out-of-range exception ends loading through the Catch.
            arrayDirection(0) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            arrayDirection(1) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ArrayStrengthCheck(0) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ArrayStrengthCheck(1) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Guide dialog texts run from 85 (its caption) to 112. Each frame caption is followed
            ' directly by its option labels: for example, the type frame is at 86 and its options
            ' at 87 and 88, and the face width frame is at 110 and its options at 111 and 112.
            GuideformCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameTypeGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionTypeGear_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionTypeGear_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameGeometryParam = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionGeometryParam_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionGeometryParam_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionGeometryParam_3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameStrengthCal = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionStrengthCal_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionStrengthCal_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameReachCenterDistance = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionReachCenterDistance_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionReachCenterDistance_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameLoadCal = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionLoadCal_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionLoadCal_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionLoadCal_3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameDistributionCorrection = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionDistributionCorrection_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionDistributionCorrection_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionDistributionCorrection_3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameStrengthCal2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionStrengthCal2_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionStrengthCal2_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideFrameFacewidthValues = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionFacewidthValues_1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GuideOptionFacewidthValues_2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Index 113 is shared by the guide OK caption and the six other OK captions below,
            ' because lCount stays put until after the last of them.
            GuideBtnOk = X.LoadResourceString(lHandle, lCount)

            AdvancedBtnOk = X.LoadResourceString(lHandle, lCount)
            AppFactorBtnOk = X.LoadResourceString(lHandle, lCount)
            DurabilityBtnOk = X.LoadResourceString(lHandle, lCount)
            GearParamBtnOk = X.LoadResourceString(lHandle, lCount)
            MaterialBtnOk = X.LoadResourceString(lHandle, lCount)
            PMCBtnOk = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Force result headers are at 114 and 115 and rows 1 to 6 at 116 to 121, with the
            ' forces group box caption after them at 122.
            SELForces_header1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELForces_header2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELForces_row1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELForces_row2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELForces_row3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELForces_row4 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELForces_row5 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SELForces_row6 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GroupBoxForces.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Index 123 captions the third tab page, 124 and 125 the Options and Advanced buttons.
            ' SEList1 row 14 (126) and SEList2 rows 8 and 9 (127, 128) are read here, away from
            ' the rest of their lists.
            Me.TabPage3.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.btnOptions.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.btnAdvanced.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList1_row14 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row8 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            SEList2_row9 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' The advanced dialog texts occupy 129 through 152: the caption, three frame captions,
            ' the pinion and gear column names, seventeen factor labels, and finally its gear
            ' parameter button caption at 152.
            AdvancedFormCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedFrame1Caption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedFrame2Caption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedFrame3Caption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedPinion = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedDynaFactor = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedFaceLoadFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedTransverseLoadFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedElasticityFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedZoneFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedContactRatioFactC = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedLubricantFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedVelocityFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedHelixAngleFactC = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedWorkHardenFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedLifeFactC = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedFormFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedStressCorrectFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedHelixAngleFactB = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedContactRatioFactB = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedLifeFactB = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedNotchFact = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AdvancedBtnGearParam = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' The gear parameter dialog takes 153 to 163, two frames each followed by their
            ' labels. Index 164 then captions the form's Material button.
            GearParamFormCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame1Caption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame1Label1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame1Label2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame1Label3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame2Caption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamPinion = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame2Label1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame2Label2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            GearParamFrame2Label3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            Me.btnMaterial.Text = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' Material dialog texts take 165 to 168, application factor texts 169 to 176 (four
            ' options at 173 to 176), and PMC dialog texts 177 to 182.
            MaterialFormCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            MaterialLabel = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            MaterialContactStress = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            MaterialBendingStress = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorFormCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorLabel = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorLabelDrivingMachine = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorLabelDrivenMachine = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorOption1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorOption2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorOption3 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            AppFactorOption4 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            PMCFormCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            PMCPinion = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            PMCGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            PMCPitchOfBearing = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            PMCMoveFromShaftCenter = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            PMCMediumShaftDia = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            ' The durability dialog caption is at 183 and its label at 184, and the seven list
            ' entries fill DurabilityListArray slots 0 to 6 from 185 to 191.
            DurabilityFormCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityLabel = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityListArray(0) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityListArray(1) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityListArray(2) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityListArray(3) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityListArray(4) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityListArray(5) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1

            DurabilityListArray(6) = X.LoadResourceString(lHandle, lCount)
            ' lCount already equals 191 at this point, so the reset changes nothing now. It pins
            ' the following reads to 192 onward even if entries above it are added or removed.
            lCount = 191
            lCount = lCount + 1

            ' Unit texts for SEList2 rows 4, 5 and 6 are at 192, 193 and 194.
            SEList2_row4_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            lCount = lCount + 1

            SEList2_row5_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            lCount = lCount + 1

            SEList2_row6_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            lCount = lCount + 1

            ' Index 195 is read three times without advancing, so StressUnit and the strength
            ' check units for rows 1 and 3 share one text.
            StressUnit = X.LoadResourceString(lHandle, lCount) '29 aug 2014
            SELStrengthCheck_row1_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            SELStrengthCheck_row3_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            lCount = lCount + 1
            ' Index 196 serves the units of force rows 1 to 4; rows 5 and 6 then take 197 and 198.
            SELForces_row1_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            SELForces_row2_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            SELForces_row3_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            SELForces_row4_unit = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELForces_row5_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            lCount = lCount + 1
            SELForces_row6_unit = X.LoadResourceString(lHandle, lCount) '05Jun
            lCount = lCount + 1
            ' Basic dimension rows 8 and 9 take 199 and 200. The assembly and gear error messages
            ' follow at 201 to 203, and SEList2 row 10 at 204.
            SELBasicDimensions_row8 = X.LoadResourceString(lHandle, lCount) '05Jun
            lCount = lCount + 1
            SELBasicDimensions_row9 = X.LoadResourceString(lHandle, lCount) '23Jun2010

            lCount = lCount + 1
            AssemblyBeginErr = X.LoadResourceString(lHandle, lCount)

            lCount = lCount + 1
            GearErr1 = X.LoadResourceString(lHandle, lCount)

            lCount = lCount + 1
            GearErr2 = X.LoadResourceString(lHandle, lCount)

            lCount = lCount + 1
            SEList2_row10 = X.LoadResourceString(lHandle, lCount) '16 Nov 2012
            lCount = lCount + 1
            ' Material names: slot 0 reads 205 and the loop fills slots 1 to 46, so ArrayMaterial
            ' must allow index 46.
            ArrayMaterial(0) = X.LoadResourceString(lHandle, lCount) 'input from user 29 jan 2009

            ' Each pass increments before reading. Traced: iLoop = 1 reads 206, iLoop = 46 reads
            ' 251, leaving lCount at 251 after the loop.
            For iLoop = 1 To 46

                lCount = lCount + 1
                ArrayMaterial(iLoop) = X.LoadResourceString(lHandle, lCount)

            Next iLoop

            lCount = lCount + 1
            ' Strength check rows 5 and 6 are first read from 252 and 253, but both are assigned
            ' again a few reads later from 261 and 260, and those later values are the ones kept.
            SELStrengthCheck_row5 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELStrengthCheck_row6 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ' Error message texts for database, parameter file, user path, model creation and
            ' input check take 254 to 258.
            errDatabase = X.LoadResourceString(lHandle, lCount) '22-jul-08
            lCount = lCount + 1
            errParFile = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            errUserPath = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            errModelCreation = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            errCheckInput = X.LoadResourceString(lHandle, lCount)
            ' The input check message at 258 also fills failure reason slot 12. The run of failure
            ' reasons below covers only slots 0 to 11.
            ArrayFailReasons(12) = errCheckInput 'Resource 12 gear
            lCount = lCount + 1
            ' The update caption is at 259.
            CaptionUpdate = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ' Row 6 now reads 260 and row 5 reads 261, replacing the values taken from 252 and
            ' 253. Note the order: row 6 comes first here.
            SELStrengthCheck_row6 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            SELStrengthCheck_row5 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ' The second zone factor label is at 262. The display failure form caption and list
            ' heading follow at 263 and 264.
            AdvancedZoneFact2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1 'For Display Failure Reason form
            DisplayFailureFormCaption = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            DisplayFailureFormListBoxHeading = X.LoadResourceString(lHandle, lCount)
            ' Jumps to 272, so ButtonClose reads index 273 and indices 265 to 272 are never read.
            ' The reads that follow stay aligned even if the entries above shift.
            lCount = 272 'GSR-19, 19 Nov. 2008
            lCount = lCount + 1
            ButtonClose = X.LoadResourceString(lHandle, lCount)
            ' Slot 0 is set to empty text in code rather than read. Failure reasons 1 to 11 then
            ' come from 274 to 284.
            ArrayFailReasons(0) = "" '29 jan 2009
            lCount = lCount + 1
            ArrayFailReasons(1) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(2) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(3) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(4) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(5) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(6) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(7) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(8) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(9) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(10) = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ArrayFailReasons(11) = X.LoadResourceString(lHandle, lCount)
            ' The font size text is no longer needed once the font is set.
            iCode = Nothing
            lCount = lCount + 1
            ' Index 285 supplies both strReport and the Save As button caption.
            strReport = X.LoadResourceString(lHandle, lCount)
            btnSaveAs.Text = strReport
            ' Two increments skip index 286, so ComponentName reads 287.
            lCount = lCount + 1
            lCount = lCount + 1
            ComponentName = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            ' The assembly relation checkbox caption is at 288 and the yes and no pair at 289 and
            ' 290 (strYesNo slots 0 and 1). The density and material captions follow at 291 and
            ' 292.
            chkAssemblyRelationCaption = X.LoadResourceString(lHandle, lCount) '17 Nov 2012
            lCount = lCount + 1
            strYesNo(0) = X.LoadResourceString(lHandle, lCount) '17 Nov 2012
            lCount = lCount + 1
            strYesNo(1) = X.LoadResourceString(lHandle, lCount) '17 Nov 2012
            lCount = lCount + 1
            DensityCaption = X.LoadResourceString(lHandle, lCount) '29 jan 2009
            lCount = lCount + 1
            MaterialCaption = X.LoadResourceString(lHandle, lCount) '29 jan 2009


            lCount = lCount + 1
            ' General results row 20 is at 293, separate from rows 1 to 19.
            SELGeneralResults_row20 = X.LoadResourceString(lHandle, lCount)

            lCount = lCount + 1
            ' The advanced calculation labels occupy 294 through 339, one index per label in the
            ' order written. For example, module is at 299, backlash at 335 and the Apply caption
            ' at 339.
            lblAC_AdvancedCalculations = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_FinalizeOutputResults = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_AppendOutputParameters = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_NoOfTeethOnPinion = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_NoOfTeethOnGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Module = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_CenterDistance = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_HelixAngle = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_PressureAngle = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_TeethTypes = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_NA = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_StubbedGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_LongGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_CorrectionMethods = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_X1asinput = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_ProportionatewithSizes = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Percentage = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_TotalCorrection = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_X1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_X2 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_BacklashCalculations = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_SpanMeasurement = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_ChordalDimensions = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_SpanNoOfTeeth = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_NormalCircularToothThickness = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_TeethNoOfEquivalentSpurGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_HalfOfToothAngleOnPitchCircle = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_ChordalThickness = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_ChordalAddendum = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_UpperTolerance = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_LowerTolerance = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_CenterDistanceTolerance = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_ToothThicknessForPinion = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_ToothThicknessForGear = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Minimum = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Maximum = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Circular = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Normal = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Ref_Plane = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Input = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Output = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Backlash = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_GearCavity = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_X1Eqlto0 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_SetX1 = X.LoadResourceString(lHandle, lCount)
            lCount = lCount + 1
            lblAC_Apply = X.LoadResourceString(lHandle, lCount)

            lCount = lCount + 1
            ' The last entry read, at index 340.
            strErrRelatedPairMissing = X.LoadResourceString(lHandle, lCount)


        Catch exeption As Exception

            ' Reached for any exception after the reader is created, such as an empty font name, a
            ' failed read or an array index out of range. Variables assigned before the failure
            ' keep their new text, and the rest keep whatever they held before. This method sets
            ' loadStatus only here, never on success.
            loadStatus = 2
        Finally

            ' Runs on both success and failure, dropping the references to the font size value and
            ' the resource reader.
            iCode = Nothing
            X = Nothing
        End Try
    End Sub 'MapString

#End Region


End Class 'frmSpurGear
End Namespace
