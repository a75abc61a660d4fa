' Loads a fixed, ordered run of localized strings from a SEERCommon.SEERResourceClass object and
' spreads them over this form's font, caption, tab pages, buttons and group boxes. The rest go
' into report-label fields and shared fields in modIOVariables that this form does not show. Each
' string is found by its position in the run. The counter hDllInst advances by one per read and is
' reset to fixed values twice, so the order of the statements is part of the resource contract.
' Any failure ends the run early and sets loadStatus to 2. Controls not yet reached keep their
' designer text.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form

    '------------string declaration for Results Report 1 Variables
    'Calculartion parameters

    'Pulley dimension


    'Pully parameters

    'Strength validation
    ' General results
    'Forces in lbf
    'Dimensions


    Private Sub MapStrings()

        ' Running string index passed to every LoadResourceString call. Its value after each
        ' increment must match the string order in the resource, so adding, removing or reordering
        ' a read shifts every later string by one until the next absolute reset to 105 or 130.
        Dim hDllInst As Integer
        Dim retStr As String
        ' Never assigned in this method, so it starts as 0. It is handed to ReadResourceString
        ' first and then to every load, unchanged here.
        Dim rsrcIndex As Long
        Dim Rsrc As SEERCommon.SEERResourceClass

        ' Created before the Try, so an exception thrown by this constructor is not caught below
        ' and does not set loadStatus.
        Rsrc = New SEERCommon.SEERResourceClass("DTSEERV19", "VBelt.drx")


        Try

            ' Sends a missing resource object into the same Catch as every other failure, so
            ' callers see loadStatus = 2 in each case.
            If IsNothing(Rsrc) Then
                Throw New Exception()
            End If

            ' Called once, before any string is loaded. Each LoadResourceString call below reuses
            ' the same rsrcIndex.
            Rsrc.ReadResourceString(rsrcIndex)
            'Get Font Name
            hDllInst = 1
            ' Index 1 holds the font name used for the whole form.
            retStr = Rsrc.LoadResourceString(rsrcIndex, hDllInst)
            modIOVariables.Font_Name = retStr
            ' The VB = operator treats Nothing and "" as equal for strings, so a null or empty
            ' font name both abort the load. Nothing after this point is applied, including
            ' captions and error texts.
            If modIOVariables.Font_Name = vbNullString Then
                Throw New Exception()
            End If

            'Get Font Size
            hDllInst = hDllInst + 1
            ' Index 2 is the font size. It is read twice, once to test it and once to convert it.
            ' A non-numeric entry, such as an empty string, falls through to the default below.
            If (IsNumeric(Rsrc.LoadResourceString(rsrcIndex, hDllInst)) = True) Then
                modIOVariables.Font_Size = modIOVariables.regionalObj.Convert_DecimalNumToLocalisedDecimalNum(Rsrc.LoadResourceString(rsrcIndex, hDllInst))
            Else
                ' Default used only when index 2 is not numeric. It still goes through the
                ' rounding on the next step.
                modIOVariables.Font_Size = 8.25
            End If
            ' Rounds to a whole point size with .NET's default to-even rule for midpoints. The
            ' default 8.25 becomes 8, 8.5 becomes 8 and 9.5 becomes 10. Any fractional size in the
            ' resource is therefore lost.
            modIOVariables.Font_Size = System.Math.Round(modIOVariables.Font_Size)

            ' Font is an ambient WinForms property, so child controls that do not set their own
            ' font pick up this name and size.
            Me.Font = New System.Drawing.Font(modIOVariables.Font_Name, modIOVariables.Font_Size)

            ' The three tab pages are given the form's own back color so they match the form
            ' surface.
            Me.TabPage1.BackColor = Me.BackColor
            Me.TabPage2.BackColor = Me.BackColor
            Me.TabPage3.BackColor = Me.BackColor


            hDllInst = hDllInst + 1
            ' From here each read takes the next index. Form caption is 3 and the three tab texts
            ' are 4 to 6. The calculate, cancel and create buttons follow at 7, 8 and 9.
            Me.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.TabPage1.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.TabPage2.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.TabPage3.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.btnCalculate.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.btnCancel.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)
            ' The same index 8 text is also kept in modIOVariables.ButtonCancel, so code outside
            ' this form can reuse the cancel caption without reading the resource again.
            modIOVariables.ButtonCancel = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.btnCreate.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' Index 10 is stored in the shared field first, and the button then copies it from
            ' there. Both always hold the same text.
            modIOVariables.ButtonHelp = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            Me.btnHelp.Text = modIOVariables.ButtonHelp

            hDllInst = hDllInst + 1
            Me.btnOpion.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' Indexes 12 to 14 (ButtonOK, ButtonClose, CaptionUpdate) go only into modIOVariables.
            ' No control on this form receives them.
            modIOVariables.ButtonOK = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ButtonClose = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.CaptionUpdate = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' Indexes 15 to 22 caption the group boxes, the label lbl (17) and
            ' lblStrengthValidation (22).
            Me.groupCalculationParameters.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.groupPulleyDimensions1.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.lbl.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.groupPullyParameters1.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.groupGeneralResults.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.groupForces.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.groupDimensions.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.lblStrengthValidation.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' Index 23 starts the SEL report strings. The calculation-parameter block runs 23 to
            ' 38: two headers, rows 1 to 12 at 25 to 36, then the row 6 and row 7 units at 37 and
            ' 38.
            SELCalculationParameters_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_header2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)


            hDllInst = hDllInst + 1
            SELCalculationParameters_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row4 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row5 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row6 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row7 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row8 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row9 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row10 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)


            hDllInst = hDllInst + 1
            SELCalculationParameters_row11 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row12 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row6_Unit = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELCalculationParameters_row7_Unit = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The first pulley-dimension block takes 39 to 42, and the second block's header1
            ' takes 43.
            SELPulleyDimensions1_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPulleyDimensions1_header2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPulleyDimensions1_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPulleyDimensions1_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPulleyDimensions2_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            ' Reuses the text already loaded into lbl from index 17 and does not advance hDllInst.
            ' The second block's rows therefore take 44 and 45.
            SELPulleyDimensions2_header2 = Me.lbl.Text

            hDllInst = hDllInst + 1
            SELPulleyDimensions2_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPulleyDimensions2_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The first pulley-parameter block takes 46 to 56: headers at 46 and 47, rows 1 to 7
            ' at 48 to 54, and the two unit strings at 55 and 56.
            SELPullyParameters1_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_header2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)


            hDllInst = hDllInst + 1
            SELPullyParameters1_row3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row4 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row5 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row6 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row7 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row1_Unit = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters1_row2_Unit = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters2_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            ' Same reuse of lbl's text as the other header2 above, again with no index consumed.
            ' Header1 here is 57 and rows 1 to 3 are 58 to 60.
            SELPullyParameters2_header2 = Me.lbl.Text

            hDllInst = hDllInst + 1
            SELPullyParameters2_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters2_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELPullyParameters2_row3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' Strength validation takes 61 to 67, and general results take 68 to 74, each as two
            ' headers and five rows.
            SELStrengthValidation_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELStrengthValidation_header2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELStrengthValidation_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELStrengthValidation_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELStrengthValidation_row3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELStrengthValidation_row4 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)


            hDllInst = hDllInst + 1
            SELStrengthValidation_row5 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELGeneralResults_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELGeneralResults_header2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELGeneralResults_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELGeneralResults_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELGeneralResults_row3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELGeneralResults_row4 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELGeneralResults_row5 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The forces block takes 75 to 84, with seven rows and one unit string. The dimensions
            ' block then takes 85 to 96 with ten rows.
            SELForces_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_header2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row4 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row5 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row6 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row7 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELForces_row7_unit = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_header1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_header2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row4 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row5 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row6 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row7 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row8 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row9 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            SELDimensions_row10 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The two groove-profile entries come from indexes 97 and 98, the last ones in the
            ' counted run.
            ArrayGrooveProfile(0) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayGrooveProfile(1) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            ' Absolute reset: indexes 99 to 104 are not read by this method. strSection comes from
            ' 105 whatever happens to the counted run above.
            hDllInst = 105
            modIOVariables.strSection = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            ' Second absolute reset, skipping 106 to 129. Counting resumes here, so
            ' ArrayStrengthCheck uses 130 and 131, and ArrayAdjustCenterDistance uses 132 and 133.
            hDllInst = 130
            ArrayStrengthCheck(0) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayStrengthCheck(1) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayAdjustCenterDistance(0) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayAdjustCenterDistance(1) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)


            hDllInst = hDllInst + 1
            ' The Guide strings take 134 to 144: a caption, then three groups each followed by
            ' their options (two at 136 and 137, three at 139 to 141, two at 143 and 144).
            modIOVariables.GuideFormCaption = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideGroupDesignMethod = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideOptionDesignMethod_1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideOptionDesignMethod_2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideGroupLoadCalculation = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideOptionLoadCalculation_1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideOptionLoadCalculation_2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideOptionLoadCalculation_3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideGroupDesignCriteria = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideOptionDesignCriteria_1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.GuideOptionDesignCriteria_2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The service-factor texts take 145 to 152: caption, label, driving and driven
            ' machine, then four options.
            modIOVariables.ServiceFactFormCaption = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ServiceFactLabel = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ServiceFactDrivingMachine = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ServiceFactDrivenMachine = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ServiceFactorOption1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ServiceFactorOption2 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ServiceFactorOption3 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.ServiceFactorOption4 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The error message texts take 153 to 159. They are among the last strings loaded, so
            ' an early failure leaves them at whatever value modIOVariables already held.
            modIOVariables.AssemblyBeginErr = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.PartFileErr1 = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.errModelCreation = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.errGeneric = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.errDatabase = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.errParFile = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.errUserPath = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The failure-display caption and list heading come from 160 and 161.
            modIOVariables.DisplayFailureFormCaption = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            modIOVariables.DisplayFailureFormListBoxHeading = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            ' Slot 0 is filled with a single space instead of a resource string and uses no index.
            ' Resource text occupies slots 1 to 18 only.
            ArrayFailReasons(0) = " "

            hDllInst = hDllInst + 1
            ' Fail reasons 1 to 18 come from indexes 162 to 179 in order. ArrayFailReasons must
            ' therefore allow at least index 18.
            ArrayFailReasons(1) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(2) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(3) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(4) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(5) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(6) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(7) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(8) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(9) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(10) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(11) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(12) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(13) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(14) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(15) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(16) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(17) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayFailReasons(18) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The second pulley-dimension and pulley-parameter group boxes are captioned from 180
            ' and 181, well after their first counterparts.
            Me.groupPulleyDimensions2.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            Me.groupPullyParameters2.Text = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            'reading component name from resource file
            hDllInst = hDllInst + 1
            ' ComponentName takes index 182.
            ComponentName = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' Two increments in a row skip index 183, so GuideChkAssemblyRelation reads 184.
            ' Removing either line would shift this and every later string.
            hDllInst = hDllInst + 1
            modIOVariables.GuideChkAssemblyRelation = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The yes and no texts take 185 and 186, and DensityCaption takes 187.
            ArrayYesNo(0) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ArrayYesNo(1) = Rsrc.LoadResourceString(rsrcIndex, hDllInst)
            '--------------------------------------------------------

            hDllInst = hDllInst + 1
            DensityCaption = Rsrc.LoadResourceString(rsrcIndex, hDllInst)

            hDllInst = hDllInst + 1
            ' The last string, index 188, is kept in strReport and also used as the Save As button
            ' caption.
            strReport = Rsrc.LoadResourceString(rsrcIndex, hDllInst)
            Me.btnSaveAs.Text = strReport

        Catch excp As Exception
                ' Reached for a missing resource object, an empty font name, or any exception
                ' raised by a load or control assignment. Assignments already made stay in place,
                ' and the rest are skipped.
                loadStatus = 2
        Finally
            ' Clears only this method's local reference to the resource object, whether the load
            ' succeeded or failed.
            Rsrc = Nothing
        End Try

    End Sub

End Class
End Namespace
