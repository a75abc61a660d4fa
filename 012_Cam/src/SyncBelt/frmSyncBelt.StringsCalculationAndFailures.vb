' Loads every caption and message for the belt form from one resource table, runs the belt
' calculation through clsSyncBeltsC.A_CALCULATE, and turns its failure codes into readable
' reasons. MapStrings must run first, because it fills ArrayStrengthCheck, ArrayFailReasons,
' ButtonClose, errGeneric and the font fields that the other methods read. Calculate_Results
' converts the SyncBelt model's inputs into the units A_CALCULATE takes and copies the outputs
' back in model units. It also sets the pass/fail display and stores any failure codes in
' FailureReasonNumbers. OpenDisplayFailReasonsForm then parses those codes, drops repeats through
' SortFailureStringsnumber, shows the matching texts and keeps them for the report.
Imports SEERCommon
Imports PriteRa
Imports System.Drawing.Printing
Imports SEERModel
Imports System.IO

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads strings by consecutive position under a single resource id, so every StringCount
    ''' increment claims the next entry. The order of the assignments below is therefore the
    ''' contract with SyncBelt.drx: adding, removing or moving one read shifts every later string
    ''' onto the wrong member. Counting through the code, the font name is entry 1, btnCalculate is
    ''' entry 7, the first failure reason is entry 134 and strReport is the last, entry 160.
    ''' </summary>
    Private Sub MapStrings()

        Const cProcName As String = "MapStrings"
        Dim MyString As SEERCommon.SEERResourceClass
        ' The same ResourceId is passed to ReadResourceString and to every LoadResourceString call
        ' below; only StringCount changes from one read to the next.
        Dim ResourceId As Long
        Dim StringCount As Integer

        ' Created outside the Try, so an exception raised by this constructor is not caught below
        ' and loadStatus is not set to 2.
        MyString = New SEERCommon.SEERResourceClass("DTSEERV19", "SyncBelt.drx")

        Try
            ' 10005

            If IsNothing(MyString) Then
                ' Routes into the Catch so the failure is reported through loadStatus rather than
                ' escaping the method.
                Throw New Exception
            End If

            MyString.ReadResourceString(ResourceId)

            StringCount = 1
            ' Entry 1 is the font name. An empty value aborts the whole mapping and leaves every
            ' later member without its resource text.
            Font_Name = MyString.LoadResourceString(ResourceId, StringCount)

            If Font_Name = "" Then
                Throw New Exception
            End If

            StringCount = StringCount + 1
            ' Entry 2 is the font size. IsNumeric tests the raw resource text, and only a numeric
            ' value goes through regionalObj's conversion.
            If IsNumeric(MyString.LoadResourceString(ResourceId, StringCount)) Then
                Font_Size = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(MyString.LoadResourceString(ResourceId, StringCount))
            Else
                ' Fallback when entry 2 is not numeric; the rounding below turns it into 8.
                Font_Size = 8.25
            End If
            ' Math.Round sends halves to the even neighbour, so 10.6 gives 11, 8.25 gives 8 and
            ' 8.5 also gives 8.
            Font_Size = Math.Round(Font_Size)

            Dim TestFont As Font
            ' The font is built from the two values above and assigned to the form, so child
            ' controls that do not set their own font pick it up.
            TestFont = New Font(Font_Name, Font_Size)
            Font = TestFont
            TabPage1.BackColor = BackColor
            TabPage2.BackColor = BackColor
            TabPage3.BackColor = BackColor

            ' Entry 3 is the form caption; OpenDisplayFailReasonsForm also uses it as the title of
            ' its error box.
            StringCount = StringCount + 1
            ' Windows Form Text
            Text = MyString.LoadResourceString(ResourceId, StringCount)

            ' Tab Pages Caption

            StringCount = StringCount + 1
            TabPage1.Text = MyString.LoadResourceString(ResourceId, StringCount)   'Caption_Tab1

            StringCount = StringCount + 1
            TabPage2.Text = MyString.LoadResourceString(ResourceId, StringCount)   'Caption_Tab2

            StringCount = StringCount + 1
            TabPage3.Text = MyString.LoadResourceString(ResourceId, StringCount)   'Caption_Tab3


            ' Buttons 

            StringCount = StringCount + 1
            btnCalculate.Text = MyString.LoadResourceString(ResourceId, StringCount)      'Text_ButtonCalculate

            StringCount = StringCount + 1
            ButtonCancel = MyString.LoadResourceString(ResourceId, StringCount) 'Text_ButtonCancel
            btnCancel.Text = ButtonCancel

            StringCount = StringCount + 1
            btnCreate.Text = MyString.LoadResourceString(ResourceId, StringCount) 'Text_ButtonCreate

            StringCount = StringCount + 1
            ButtonHelp = MyString.LoadResourceString(ResourceId, StringCount)  'Text_ButtonHelp
            btnHelp.Text = ButtonHelp

            StringCount = StringCount + 1
            btnOpion.Text = MyString.LoadResourceString(ResourceId, StringCount)  'Text_ButtonOption

            StringCount = StringCount + 1
            ' ButtonOK and the three values after it go only into fields, not onto controls.
            ' ButtonClose is the close-button text passed to the failure-reasons dialog.
            ButtonOK = MyString.LoadResourceString(ResourceId, StringCount)     'Text_ButtonOK

            StringCount = StringCount + 1
            ButtonClose = MyString.LoadResourceString(ResourceId, StringCount)  'Text_ButtonClose

            StringCount = StringCount + 1
            CaptionUpdate = MyString.LoadResourceString(ResourceId, StringCount) 'Text_Update

            ' Group Frames

            StringCount = StringCount + 1
            groupCalculationParameters.Text = MyString.LoadResourceString(ResourceId, StringCount)           'Caption_CalculationParameter

            StringCount = StringCount + 1
            groupPulleyDimensions1.Text = MyString.LoadResourceString(ResourceId, StringCount)         'Caption_PulleyDimensions


            StringCount = StringCount + 1
            ' Entry 17 sets lbl. Its text is reused later as the second header of both
            ' second-pulley grids without reading another entry.
            lbl.Text = MyString.LoadResourceString(ResourceId, StringCount)     'Caption_PoweruntillNow

            StringCount = StringCount + 1
            groupPullyParameters.Text = MyString.LoadResourceString(ResourceId, StringCount)      'Caption_BeltParameters

            StringCount = StringCount + 1
            groupGeneralResults.Text = MyString.LoadResourceString(ResourceId, StringCount)       'Caption_Results

            StringCount = StringCount + 1
            groupFactors.Text = MyString.LoadResourceString(ResourceId, StringCount)                    'Caption_Factor

            StringCount = StringCount + 1
            groupBeltDimensions.Text = MyString.LoadResourceString(ResourceId, StringCount)           'Caption_BeltDimensions

            StringCount = StringCount + 1
            groupGrooveDimensions.Text = MyString.LoadResourceString(ResourceId, StringCount)              'Caption_PulleyDimensions

            StringCount = StringCount + 1
            lblStrengthValidation.Text = MyString.LoadResourceString(ResourceId, StringCount)         'Caption_ValidationOfStrenght

            ' SEERCalculationParameterscontrol

            StringCount = StringCount + 1
            ' Entries 24 to 36 feed the calculation-parameters grid: two headers, rows 1 to 10,
            ' then the unit for row 6.
            SELCalculationParameters_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row4 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row5 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row6 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row7 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row8 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row9 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row10 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELCalculationParameters_row6_Unit = MyString.LoadResourceString(ResourceId, StringCount)

            'SEERPulleyDimensions1 control

            StringCount = StringCount + 1
            SELPulleyDimensions1_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPulleyDimensions1_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPulleyDimensions1_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPulleyDimensions1_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            'SEERPulleyDimensions2 control

            StringCount = StringCount + 1
            SELPulleyDimensions2_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            ' No increment here: this header copies lbl.Text, so the next read, entry 42, goes to
            ' row1.
            SELPulleyDimensions2_header2 = lbl.Text

            StringCount = StringCount + 1
            SELPulleyDimensions2_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPulleyDimensions2_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPulleyDimensions2_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            'SEERPullyParameters1 control

            StringCount = StringCount + 1
            SELPullyParameters1_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_row4 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_row5 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_row6 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters1_row7 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ' The unit text for row 1 comes last in this block, at entry 54.
            SELPullyParameters1_row1_Unit = MyString.LoadResourceString(ResourceId, StringCount)

            'SEERPullyParameters2 control

            StringCount = StringCount + 1
            SELPullyParameters2_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            ' Same reuse of lbl.Text as above; the next read is entry 56.
            SELPullyParameters2_header2 = lbl.Text

            StringCount = StringCount + 1
            SELPullyParameters2_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters2_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELPullyParameters2_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            'SELGeneralResults control

            StringCount = StringCount + 1
            SELGeneralResults_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_row4 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_row5 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_row6 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGeneralResults_row7 = MyString.LoadResourceString(ResourceId, StringCount)

            'SELStrengthValidation control

            StringCount = StringCount + 1
            SELStrengthValidation_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELStrengthValidation_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELStrengthValidation_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELStrengthValidation_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELStrengthValidation_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELStrengthValidation_row4 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELStrengthValidation_row5 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELStrengthValidation_row6 = MyString.LoadResourceString(ResourceId, StringCount)

            'SELFactors control

            StringCount = StringCount + 1
            SELFactors_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELFactors_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELFactors_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELFactors_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELFactors_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELFactors_row4 = MyString.LoadResourceString(ResourceId, StringCount)

            'SELBeltDimensions control

            StringCount = StringCount + 1
            SELBeltDimensions_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_row4 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_row5 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_row6 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELBeltDimensions_row7 = MyString.LoadResourceString(ResourceId, StringCount)

            'GrooveDimensions control

            StringCount = StringCount + 1
            SELGrooveDimensions_header1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_header2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row4 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row5 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row6 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row7 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            SELGrooveDimensions_row8 = MyString.LoadResourceString(ResourceId, StringCount)


            'Strength  check
            StringCount = StringCount + 1
            ' Entry 101 is the pass text and entry 102 the fail text that Calculate_Results shows
            ' in txtStrengthCheck.
            ArrayStrengthCheck(0) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayStrengthCheck(1) = MyString.LoadResourceString(ResourceId, StringCount)


            'adjustcenterdistance Combo

            StringCount = StringCount + 1
            ArrayAdjustCenterDistance(0) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayAdjustCenterDistance(1) = MyString.LoadResourceString(ResourceId, StringCount)


            'Help Guide strings

            StringCount = StringCount + 1
            GuideFormCaption = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ' Entries 105 to 115 hold the guide form's caption, its three group titles and their
            ' option texts.
            GuideGroupDesignMethod = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideOptionDesignMethod_1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideOptionDesignMethod_2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideGroupLoadCalculation = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideOptionLoadCalculation_1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideOptionLoadCalculation_2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideOptionLoadCalculation_3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideGroupDesignCriteria = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideOptionDesignCriteria_1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            GuideOptionDesignCriteria_2 = MyString.LoadResourceString(ResourceId, StringCount)

            'Service factor view strings

            StringCount = StringCount + 1
            ' Entries 116 to 123 hold the texts for the service-factor form.
            ServiceFactFormCaption = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ServiceFactLabel = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ServiceFactDrivingMachine = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ServiceFactDrivenMachine = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ServiceFactorOption1 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ServiceFactorOption2 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ServiceFactorOption3 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ServiceFactorOption4 = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            AssemblyBeginErr = MyString.LoadResourceString(ResourceId, StringCount)  '64300

            StringCount = StringCount + 1
            PartFileErr1 = MyString.LoadResourceString(ResourceId, StringCount) '64301

            StringCount = StringCount + 1
            errModelCreation = MyString.LoadResourceString(ResourceId, StringCount)   '64100

            StringCount = StringCount + 1
            ' errGeneric, entry 127, is the message OpenDisplayFailReasonsForm shows when parsing
            ' or looking up failure codes throws.
            errGeneric = MyString.LoadResourceString(ResourceId, StringCount)  '64302 --> 10000

            StringCount = StringCount + 1
            errDatabase = MyString.LoadResourceString(ResourceId, StringCount)  '64102  --> 10001

            StringCount = StringCount + 1
            errParFile = MyString.LoadResourceString(ResourceId, StringCount)  '64105 --> 10002

            StringCount = StringCount + 1
            errUserPath = MyString.LoadResourceString(ResourceId, StringCount)  '64107 --> 10003

            StringCount = StringCount + 1
            ' SELFactors_row5 is read here at entry 131, after the error texts, not together with
            ' rows 1 to 4 of the factors grid.
            SELFactors_row5 = MyString.LoadResourceString(ResourceId, StringCount) '-->64115

            'DisplayFailreasons form
            StringCount = StringCount + 1
            ' Title and list heading for the failure-reasons dialog that
            ' OpenDisplayFailReasonsForm opens.
            DisplayFailureFormCaption = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            DisplayFailureFormListBoxHeading = MyString.LoadResourceString(ResourceId, StringCount)

            ' Failure reasons

            ArrayFailReasons(0) = ""

            StringCount = StringCount + 1
            ' Slots 1 to 16 come from entries 134 to 149, so failure code n maps to entry 133 + n;
            ' for example, code 6 is entry 139. A code above 16 falls outside the array.
            ArrayFailReasons(1) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(2) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(3) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(4) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(5) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(6) = MyString.LoadResourceString(ResourceId, StringCount)  ' diameters too hi or too small.

            StringCount = StringCount + 1
            ArrayFailReasons(7) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(8) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(9) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(10) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(11) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(12) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(13) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(14) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(15) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayFailReasons(16) = MyString.LoadResourceString(ResourceId, StringCount)

            'msg box before file saved
            StringCount = StringCount + 1
            ' Entry 150 is read after the failure reasons, although it belongs with the
            ' strength-validation rows.
            SELStrengthValidation_row7 = MyString.LoadResourceString(ResourceId, StringCount) '64318

            StringCount = StringCount + 1
            groupPulleyDimensions2.Text = MyString.LoadResourceString(ResourceId, StringCount)         'Caption_PulleyDimensions2

            StringCount = StringCount + 1
            groupPullyParameters2.Text = MyString.LoadResourceString(ResourceId, StringCount)      'Caption_PulleyParameter2

            StringCount = StringCount + 1
            ComponentName = MyString.LoadResourceString(ResourceId, StringCount)                        'File Component - text label !

            ' Entries 154 and 155 are skipped: the counter advances without a read so that every
            ' later string stays aligned.
            StringCount = StringCount + 1 '10004

            StringCount = StringCount + 1 ' language specific string

            StringCount = StringCount + 1
            GuideChkAssemblyRelation = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayYesNo(0) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ArrayYesNo(1) = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            DensityCaption = MyString.LoadResourceString(ResourceId, StringCount)

            StringCount = StringCount + 1
            ' Entry 160, the last one read, also captions btnSaveAs.
            strReport = MyString.LoadResourceString(ResourceId, StringCount)
            btnSaveAs.Text = strReport

        Catch excep As Exception

            ' Any failure during mapping lands here and sets loadStatus to 2. Members assigned
            ' before the failing read keep their new text, and the rest keep whatever they held
            ' before.
            loadStatus = 2

        Finally
            ' Runs on success and on failure alike, dropping the reference to the resource reader.
            MyString = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Power goes to A_CALCULATE scaled by 10^-3, speed scaled by 30/π and lengths scaled by 1000.
    ''' Outputs come back in millimetres, degrees and revolutions per minute and are converted
    ''' before they are stored on SyncBelt and its three pulley entries. The strength and geometry
    ''' results decide which buttons are usable, and the seven grids are rebuilt only after the
    ''' model holds the new values.
    ''' </summary>
    Private Sub Calculate_Results()
        ''''''''''''''''''''''''''''''''''''''''''''
        '' To calculate the Results, given the Inputs
        '' Invokes the DLL to calculate the Results
        '''''''''''''''''''''''''''''''''''''''''''

        Dim SyncBeltfom As clsSyncBeltsC
        SyncBeltfom = New clsSyncBeltsC

        '---------------------------------------------'
        '  Invoke the DLL to do the calculations 
        '----------------------------------------------'
        Dim ResultsSyncBelts As clsSyncBeltsC.Struct_SyncBeltsOutputs
        ' For AdjustCenterDistance 0 or 1, exactly one of these flags is 1; any other value leaves
        ' both at their default of 0.
        Dim PowerAdjustLocation, TorqueAdjustLocation As Integer

        If SyncBelt.AdjustCenterDistance = 0 Then
            PowerAdjustLocation = 1
            TorqueAdjustLocation = 0
        ElseIf SyncBelt.AdjustCenterDistance = 1 Then
            PowerAdjustLocation = 0
            TorqueAdjustLocation = 1
        End If

        ' Cleared before each run so that a flag from an earlier calculation does not carry over.
        InfinityResultPresent = False

        ' Speed is multiplied by 30/π (9.5493...), which turns 100 rad/s into about 954.93 rpm.
        ' Every length is multiplied by 1000, so a 0.25 center distance is sent as 250. Pulley
        ' entries 0, 1 and 2 are always passed, whatever NumberOfPullys says.
        ResultsSyncBelts = SyncBeltfom.A_CALCULATE(SyncBelt.Guide.DesignCriteria, SyncBelt.Guide.DesignMethod, SyncBelt.Guide.LoadCalculation,
                                                      SyncBelt.Power * 10 ^ -3, SyncBelt.Torque, 9.549296585513721 * SyncBelt.Speed, SyncBelt.Efficiency,
                                                      SyncBelt.ServiceFactor, SyncBelt.Section,
                                                      SyncBelt.TransmissionRatio_1_2, SyncBelt.TransmissionRatio_1_3,
                                                      SyncBelt(0).NumberOfTeeth, SyncBelt(1).NumberOfTeeth, SyncBelt(2).NumberOfTeeth,
                                                      SyncBelt.CenterDistance_1_2 * 1000, SyncBelt.CenterDistance_1_3 * 1000, SyncBelt.CenterDistance_2_3 * 1000,
                                                      SyncBelt.NumberOfPullys, StdChoosen, PowerAdjustLocation, TorqueAdjustLocation, SyncBelt.BeltDesignation,
                                                      SyncBelt(0).MountingHoleDia * 1000, SyncBelt(1).MountingHoleDia * 1000, SyncBelt(2).MountingHoleDia * 1000)

        ' 63932  Strength Validation
        '63933	OK
        '63934	Fail

        If ResultsSyncBelts.Struct_FailureString = "" Then
            ' An empty failure string means the strength check passed: the green pass text from
            ' MapStrings is shown, the failure button is turned off and Create is turned on.
            txtStrengthCheck.Text = ArrayStrengthCheck(0)  '63933
            txtStrengthCheck.BackColor = System.Drawing.Color.Green
            btnDisplayFailuerForm.Enabled = False
            btnCreate.Enabled = True

        Else
            ' Any non-empty string counts as a failure, and its code list is kept in
            ' FailureReasonNumbers for OpenDisplayFailReasonsForm to parse.
            txtStrengthCheck.Text = ArrayStrengthCheck(1)   '63934
            txtStrengthCheck.BackColor = System.Drawing.Color.Red
            FailureReasonNumbers = ResultsSyncBelts.Struct_FailureString
            btnDisplayFailuerForm.Enabled = True
            btnCreate.Enabled = False

        End If

        ' Now transfer the Results to the relevant classes in the object --> SyncBelt  

        SyncBelt(0).NumberOfTeethResult = CInt(ResultsSyncBelts.Struct_NoOfTeeth_P1)
        SyncBelt(1).NumberOfTeethResult = CInt(ResultsSyncBelts.Struct_NoOfTeeth_P2)
        SyncBelt(2).NumberOfTeethResult = CInt(ResultsSyncBelts.Struct_NoOfTeeth_P3)

        ' π/30 turns the DLL's revolutions per minute into rad/s; for example, 1500 becomes about
        ' 157.08.
        SyncBelt(0).SpeedResult = 0.10471975511965977 * ResultsSyncBelts.Struct_Speed_P1 'Convert into Rad/sec
        SyncBelt(1).SpeedResult = 0.10471975511965977 * ResultsSyncBelts.Struct_Speed_P2 'Convert into Rad/sec
        SyncBelt(2).SpeedResult = 0.10471975511965977 * ResultsSyncBelts.Struct_Speed_P3 'Convert into Rad/sec

        SyncBelt(0).TorqueResult = ResultsSyncBelts.Struct_Torque_P1
        SyncBelt(1).TorqueResult = ResultsSyncBelts.Struct_Torque_P2
        SyncBelt(2).TorqueResult = ResultsSyncBelts.Struct_Torque_P3
        ' π/180 converts degrees to radians, so a 180° arc is stored as π.
        SyncBelt(0).AngleOfContactResult = ResultsSyncBelts.Struct_ArcOfContact_P1 * 0.017453292519943295 'Convert into Rad
        SyncBelt(1).AngleOfContactResult = ResultsSyncBelts.Struct_ArcOfContact_P2 * 0.017453292519943295 'Convert into Rad
        SyncBelt(2).AngleOfContactResult = ResultsSyncBelts.Struct_ArcOfContact_P3 * 0.017453292519943295 'Convert into Rad

        ' Diameters come back in millimetres and are divided by 1000 for the model, so 63.66
        ' becomes 0.06366.
        SyncBelt(0).PitchDiameterResult = ResultsSyncBelts.Struct_PitchDiameter_P1 / 1000
        SyncBelt(1).PitchDiameterResult = ResultsSyncBelts.Struct_PitchDiameter_P2 / 1000
        SyncBelt(2).PitchDiameterResult = ResultsSyncBelts.Struct_PitchDiameter_P3 / 1000

        SyncBelt(0).OutsideDiameterResult = ResultsSyncBelts.Struct_OutsideDiameter_P1 / 1000
        SyncBelt(1).OutsideDiameterResult = ResultsSyncBelts.Struct_OutsideDiameter_P2 / 1000
        SyncBelt(2).OutsideDiameterResult = ResultsSyncBelts.Struct_OutsideDiameter_P3 / 1000

        ' Both the plain and the corrected center distances are divided by 1000, mirroring the
        ' multiplication by 1000 applied on input.
        SyncBelt.CenterDistanceResult_1_2 = ResultsSyncBelts.Struct_CenterDistance_12 / 1000
        SyncBelt.CenterDistanceResult_1_3 = ResultsSyncBelts.Struct_CenterDistance_13 / 1000
        SyncBelt.CenterDistanceResult_2_3 = ResultsSyncBelts.Struct_CenterDistance_23 / 1000

        SyncBelt.CorrectedCenterDistanceResult_1_2 = ResultsSyncBelts.Struct_CD12Corrected / 1000
        SyncBelt.CorrectedCenterDistanceResult_1_3 = ResultsSyncBelts.Struct_CD13Corrected / 1000
        SyncBelt.CorrectedCenterDistanceResult_2_3 = ResultsSyncBelts.Struct_CD23Corrected / 1000

        SyncBelt.ToothAngleResult = ResultsSyncBelts.Struct_BTAngle * 0.017453292519943295 'Convert into Rad
        SyncBelt.ToothTopWidthResult = ResultsSyncBelts.Struct_BTTopWidth / 1000
        SyncBelt.ToothRootFilletRadiusResult = ResultsSyncBelts.Struct_BTRootFilletRadius / 1000
        SyncBelt.ToothHeightResult = ResultsSyncBelts.Struct_BTHeight / 1000
        SyncBelt.TotalBeltHeightResult = ResultsSyncBelts.Struct_BTotalHeight / 1000
        SyncBelt.ToothTopFilletRadiusResult = ResultsSyncBelts.Struct_BTTopFilletRadius / 1000
        SyncBelt.BeltPitchResult = ResultsSyncBelts.Struct_BeltPitch / 1000
        SyncBelt.CalculatedBeltPitchLengthResult = ResultsSyncBelts.Struct_BeltPitchLength / 1000
        SyncBelt.StandardBeltPitchLengthResult = ResultsSyncBelts.Struct_StdBeltPitchLength / 1000
        ' The designation is copied as returned, with no unit conversion.
        SyncBelt.StandardBeltLengthDesignationResult = ResultsSyncBelts.Struct_BeltDesignation
        SyncBelt.NoOfTeethOnBeltResult = CInt(ResultsSyncBelts.Struct_NOfBeltTeeth)

        SyncBelt.TeethInMeshFactorResult = ResultsSyncBelts.Struct_TeethInMeshFactor
        SyncBelt.WidthFactorResult = ResultsSyncBelts.Struct_WidthFactor
        SyncBelt.TeethInMeshResult = ResultsSyncBelts.Struct_TeethInMesh

        SyncBelt.GrooveBottomWidthResult = ResultsSyncBelts.Struct_PTGrooveBottomWidth / 1000
        SyncBelt.GrooveDepthResult = ResultsSyncBelts.Struct_PTGrooveDepth / 1000
        SyncBelt.GrooveAngleResult = ResultsSyncBelts.Struct_PTGrooveAngle * 0.017453292519943295 'Convert into Rad
        SyncBelt.MaxInsideRootFilletRadiusResult = ResultsSyncBelts.Struct_PTInsideRootRadius / 1000
        SyncBelt.MaxOutsideRootFilletRadiusResult = ResultsSyncBelts.Struct_PTOutsideRoothRadius / 1000
        SyncBelt.NominalPulleyWidthResult = ResultsSyncBelts.Struct_PNomWidth / 1000
        SyncBelt.FlangedPulleyWidthResult = ResultsSyncBelts.Struct_PFlangedWidth / 1000
        SyncBelt.UnflangedPulleyWidthResult = ResultsSyncBelts.Struct_PUnFlangedWidth / 1000

        SyncBelt.TransmissionRatioResult_1_2 = ResultsSyncBelts.Struct_TrRatio_12
        SyncBelt.TransmissionRatioResult_1_3 = ResultsSyncBelts.Struct_TrRatio_13

        ' Power values are multiplied by 1000, undoing the 10^-3 applied on input. Forces,
        ' velocity and loads are copied as returned.
        SyncBelt.PowerToBeTransmitedResult = ResultsSyncBelts.Struct_InputPower * 1000
        SyncBelt.DesignPowerResult = ResultsSyncBelts.Struct_DesignPower * 1000
        SyncBelt.TangentialForceResult = ResultsSyncBelts.Struct_TangentialForce
        SyncBelt.CentrifugalForceResult = ResultsSyncBelts.Struct_CentrifugalForce
        SyncBelt.TotalTensileForceResult = ResultsSyncBelts.Struct_TotalTensileForce
        SyncBelt.CicumferentialValocityResult = ResultsSyncBelts.Struct_circumferetialVelocity
        SyncBelt.CalculatedLoadResult = ResultsSyncBelts.Struct_CalculatedLoad
        SyncBelt.AllowableLoadResult = ResultsSyncBelts.Struct_AllowableLoad
        SyncBelt.TableLoadResult = ResultsSyncBelts.Struct_TableLoad
        SyncBelt.PowerRatingOfBeltResult = ResultsSyncBelts.Struct_PowerRating * 1000

        ' Runs after the strength block, so the geometry flag alone fixes btnCreate's final state:
        ' a strength failure with passing geometry still ends with Create enabled.
        If (ResultsSyncBelts.Struct_IsGeometryFail) Then
            btnCreate.Enabled = False
        Else : btnCreate.Enabled = True
        End If

        ResultsSyncBelts = Nothing
        ' The grids are rebuilt from the updated model, so these calls must stay after the copying
        ' above.
        BuildSELPulleyParameters1()
        BuildSELPulleyParameters2()
        BuildSELGeneralResults()
        BuildSELStrengthValidation()
        BuildSELFactors()
        BuildSELBeltDimensions()
        BuildSELGrooveDimensions()

    End Sub


    ''' <summary>
    ''' FailureReasonNumbers holds codes joined by "##", for example "##3##6##3". That string is
    ''' stripped to "3##6##3", split into 3, 6, 3, reduced to 3 and 6, and looked up in
    ''' ArrayFailReasons. With ShowForm False the dialog is skipped, but FailReasonStringsForReport
    ''' is still filled.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)

        Dim StringList1(), SortedList() As String
        Dim SameSeperator As String
        Dim Result() As String
        Dim j As Integer
        Dim objDisplayFailReasons As SEERDisplayForms

        objDisplayFailReasons = New SEERDisplayForms("DTSEERV19")

        Try

            SameSeperator = "##" 'Str_sfail

            ' The leading separator is removed only when the string is longer than two characters.
            ' If FailureReasonNumbers is Nothing, .Length throws and the Catch shows errGeneric.
            If FailureReasonNumbers.Length > 2 Then
                If String.Compare(FailureReasonNumbers.Substring(0, 2), SameSeperator) = 0 Then
                    FailureReasonNumbers = FailureReasonNumbers.Substring(2)
                End If
            Else
                ' Strings of up to two characters that are not numeric, such as "" or "##", become
                ' "0", which maps to the empty slot 0 of ArrayFailReasons.
                If IsNumeric(FailureReasonNumbers) = False Then
                    FailureReasonNumbers = 0
                End If
            End If

            ' Split always yields at least one element, which SortFailureStringsnumber relies on.
            StringList1 = Split(FailureReasonNumbers, SameSeperator)
            Call SortFailureStringsnumber(StringList1, SortedList)

            ReDim Result(UBound(SortedList))

            For j = 0 To UBound(SortedList)
                ' Each code string is converted implicitly to an index. A non-numeric code, or one
                ' above 16, throws; because the report array is assigned only afterwards, it then
                ' keeps its previous contents.
                Result(j) = ArrayFailReasons(SortedList(j))
            Next j

            ' Font_Name, Font_Size and the caption texts come from MapStrings, so MapStrings must
            ' have run first.
            If ShowForm Then
                objDisplayFailReasons.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, Result, ButtonClose)
            End If

            objDisplayFailReasons = Nothing

            'Fail reason
            ReDim FailReasonStringsForReport(UBound(Result))
            ' The report copy is sized exactly to Result, one line per distinct code.
            Array.Copy(Result, FailReasonStringsForReport, Result.Length)
        Catch
            MsgBox(errGeneric, vbInformation, Me.Text)

        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this does not reorder anything: it keeps each distinct string once, in
    ''' order of first appearance, so 3, 6, 3, 1 becomes 3, 6, 1.
    ''' </summary>
    Private Sub SortFailureStringsnumber(ByVal SourceArray() As String, ByRef sortedArray() As String)
        Dim i, j As Integer
        Dim InsertItem As Short

        ' Sized for the worst case of no repeats. Unfilled slots are Nothing, and VB string
        ' comparison treats Nothing as equal to "", so an empty entry after the first position is
        ' dropped as a duplicate.
        ReDim sortedArray(UBound(SourceArray))
        ' The first element is always kept; SourceArray must hold at least one element or this
        ' index fails.
        sortedArray(0) = SourceArray(0)
        InsertItem = 1

        For i = 1 To UBound(SourceArray)

            For j = 0 To UBound(sortedArray)
                If SourceArray(i) = sortedArray(j) Then
                    Exit For
                End If
            Next j

            ' j ends at UBound + 1 only when the scan finished without Exit For, meaning no match
            ' was found.
            If j = UBound(sortedArray) + 1 Then
                sortedArray(InsertItem) = SourceArray(i)
                InsertItem = InsertItem + 1
            End If
        Next i

        ' Trims the unused tail so the caller sees only the distinct entries.
        ReDim Preserve sortedArray(InsertItem - 1)

    End Sub

    ''' <summary>
    ''' Passes this form as the owner, together with the help file and topic names, to SEERHelp.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)

        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)

    End Sub

End Class

End Namespace
