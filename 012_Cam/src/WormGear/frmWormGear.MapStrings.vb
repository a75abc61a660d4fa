' Loads the localised captions, labels, list texts and messages for the worm gear form and its
' helper dialogs from one resource string table, then stores them in controls and form-level
' fields. MapStrings opens the table and reads one entry (StringID), then pulls its items one at a
' time by position, so what each item means is fixed only by the order of the calls. The first two
' items set the form font, and every later item becomes a piece of text. Most positions come from
' a counter bumped before each read, and the last few are set to fixed numbers. Any exception
' stops the mapping where it happened and sets loadStatus to 2; strings already assigned keep
' their values.
#Region "Imports"
Imports SEERCommon
Imports SEERModel
Imports PriteRa
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports SEERCommon.StringTableManager
#End Region
Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

#Region "Data Members"

    'i.e no failure message or missing Part file (SQL query failure), = 2 , form not loaded, Datbase access failure 

#End Region '*********************************************************** DATA MEMBERS '************************************************************

    ''' <summary>
    ''' Reads every localised string in a fixed positional order. It must run before anything shows
    ''' the fields it fills, and it reports failure only through loadStatus, never by throwing.
    ''' </summary>
    Private Sub MapStrings()

        ' Resource reader built from an assembly name and the relative path of the worm gear
        ' string file; every string below comes through this one instance.
        Dim objStringTableClass As SEERCommon.SEERResourceClass
        ' Entry identifier passed unchanged to ReadResourceString and to every LoadResourceString
        ' call, so all items come from the same entry and differ only by position.
        Dim StringID As Int64
        ' Running item position inside the entry. The sequential block advances it by one before
        ' each read, so removing or inserting a read shifts every later position.
        Dim intCurrentStringIndex As Integer

        ' Font size text after conversion to the local decimal format; it is used only to work out
        ' Font_Size.
        Dim FontInfoString As String


        '-- Using this variable we can control our mapping from the
        '-- string file.

        objStringTableClass = New SEERResourceClass("DTSEERV19", "WormGear.drx") ' assembly name and path name

        '~~~~~~~~~~ get localised font to use on forms and messages ~~~~~~~~~~~

        Try
            ' Throwing here, like every other failure inside the Try, goes to the Catch below,
            ' which sets loadStatus to 2 instead of letting the exception escape the form.
            If IsNothing(objStringTableClass) Then Throw New System.Exception

            ' Called once, before the first LoadResourceString, with the same StringID that all
            ' later reads use.
            objStringTableClass.ReadResourceString(StringID)

            ' Positions start at 1: item 1 is the font family name and item 2 the font size.
            intCurrentStringIndex = 1

            ' Font_Name and Font_Size are fields, so the font chosen here is still available after
            ' this method returns.
            Font_Name = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)
            ' An empty font name aborts the whole mapping. No caption below is set, the form keeps
            ' its designer text, and loadStatus becomes 2.
            If Font_Name = "" Then Throw New System.Exception

            ' Item 2 is read up to three times: for the numeric check, for the conversion and
            ' inside the branch. IsNumeric tests the raw string before any regional conversion.
            intCurrentStringIndex = intCurrentStringIndex + 1
            ' A non-numeric size does not abort the mapping; it falls back to 8 points, and
            ' loading goes on with the captions.
            If IsNumeric(objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)) = True Then
                ' format for localisation
                FontInfoString = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex))
                ' The localised size text goes to Get_ValidLocalValue with the form's current size
                ' in points as the first argument. The string it returns is turned into a Double,
                ' back into a String and then into a Single.
                Font_Size = CSng(CStr(CDbl(regionalObj.Get_ValidLocalValue(CStr(Me.Font.SizeInPoints), FontInfoString, ""))))
            Else
                ' error most likely
                Font_Size = CSng(8)
            End If
            ' added so unlocalised values always the same:
            Font_Size = CType(Math.Round(Font_Size), Single)
            ' Font_Size was rounded with Math.Round, which rounds halves to even: 8.5 gives 8, 9.5
            ' gives 10 and 8.6 gives 9. The Font constructor rejects a size of zero or less, so a
            ' size item of 0.4 rounds to 0, throws here and ends in loadStatus 2 before any
            ' caption is set.
            Dim temp_font As New Font(Font_Name, Font_Size)
            ' In Windows Forms, setting the form's Font also changes every child control that has
            ' not set its own font, so all captions below use the localised font.
            Me.Font = temp_font


            ' The three tab pages are given the form's back colour explicitly. This runs only when
            ' the font step above succeeded.
            TabPage1.BackColor = Me.BackColor
            TabPage2.BackColor = Me.BackColor
            TabPage3.BackColor = Me.BackColor


            '~~~~~~~~~~~~~~~~~~~ Worm gear ~~~~~~~~~~~~~~~~~~~~~

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 3 is the window title. Counting on from here, TabPage1 to TabPage3 take
            ' positions 4 to 6 and btnCalculate takes 7.
            Me.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            TabPage1.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            TabPage2.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            TabPage3.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            btnCalculate.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 8 is the Create button caption.
            btnCreate.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 9 is the Cancel caption.
            btnCancel.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)
            ' The caption is copied from the control into the ButtonCancel field, so the field
            ' holds exactly the text loaded at position 9.
            ButtonCancel = btnCancel.Text

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 10 is the Help caption, copied into ButtonHelp in the same way.
            btnHelp.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)
            ButtonHelp = btnHelp.Text

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Positions 11 to 13 are the Options, Material and Advanced buttons.
            btnOptions.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            btnMaterial.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            btnAdvanced.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Positions 14 and 15 (ButtonOK and ButtonClose) go only into fields; no control on
            ' this form is given these texts here.
            ButtonOK = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ButtonClose = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 16 is CaptionUpdate.
            CaptionUpdate = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            'Strength check Labels
            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Positions 17 and 18 fill ArrayStrengthCheck. The array must already exist with at
            ' least two elements; otherwise the index throws and the Catch sets loadStatus 2,
            ' leaving every later string unset.
            ArrayStrengthCheck(0) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayStrengthCheck(1) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Positions 19 to 21 are the three design parameter group titles.
            groupDesignParameters1.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            groupDesignParameters2.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            groupDesignParameters3.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Positions 22 and 23 are the first two calculated results group titles.
            groupCalculatedResults1.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            groupCalculatedResults2.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' groupCalculatedResults4 takes position 24, before group 3, so the titles are not in
            ' control-number order and must stay in this order to match the table.
            groupCalculatedResults4.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 25 is passed over without a read and group 3's title is set to empty.
            ' Advancing the counter keeps every later read on the same position.
            groupCalculatedResults3.Text = ""

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 26 is the calculated dimensions group title.
            groupCalculatedDimensions.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 8's second and third column headers take positions 27 and 28, ahead of the
            ' headers shared by the other lists.
            SEListControl8_header2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_header3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            '~~~~~~~~~ Worm gear model form~~~~~~~~

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 29 is the first column header. The same text goes to lists 1, 2, 4, 5, 6, 7
            ' and 8; list 3 gets none here.
            SEListControl1_header1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)
            SEListControl2_header1 = SEListControl1_header1
            SEListControl4_header1 = SEListControl1_header1
            SEListControl5_header1 = SEListControl1_header1
            SEListControl6_header1 = SEListControl1_header1
            SEListControl7_header1 = SEListControl1_header1
            SEListControl8_header1 = SEListControl1_header1

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 30 is the second column header, shared by lists 1, 2, 4, 5, 6 and 7. List 8
            ' is left out because its second header was already loaded from position 27.
            SEListControl1_header2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)
            SEListControl2_header2 = SEListControl1_header2
            SEListControl4_header2 = SEListControl1_header2
            SEListControl5_header2 = SEListControl1_header2
            SEListControl6_header2 = SEListControl1_header2
            SEListControl7_header2 = SEListControl1_header2


            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Positions 31 to 37 are the error message texts, from AssemblyBeginErr through
            ' errUserPath.
            AssemblyBeginErr = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            PartFileErr = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            errModelCreation = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            errGeneric = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            errDatabase = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            errParFile = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            errUserPath = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 1's row labels take positions 38 to 50. Each unit string sits right after the
            ' row it belongs to: row3_unit is 41, row7_unit 46 and row8_unit 48.
            SEListControl1_row1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row3_unit = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row5 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row6 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row7 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row7_unit = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row8 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row8_unit = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row9 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl1_row10 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' ArrayRunningPeriodInput takes positions 51 and 52 and needs at least two elements.
            ArrayRunningPeriodInput(0) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayRunningPeriodInput(1) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 2's six row labels take positions 53 to 58.
            SEListControl2_row1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl2_row2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl2_row3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl2_row4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl2_row5 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl2_row6 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' ArrayToothFormOfWorm takes positions 59 and 60.
            ArrayToothFormOfWorm(0) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayToothFormOfWorm(1) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' ArrayLeadAngleDirection takes positions 61 and 62.
            ArrayLeadAngleDirection(0) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayLeadAngleDirection(1) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 63 is the only string list 3 gets here, its millimetre column unit.
            SEListControl3_ColumnUnitMM = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 4's rows take positions 64 to 72, with row5_unit at 69 between rows 5 and 6.
            SEListControl4_row1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row5 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row5_unit = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)


            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row6 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row7 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl4_row8 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 5's six rows take positions 73 to 78.
            SEListControl5_row1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl5_row2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl5_row3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl5_row4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl5_row5 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl5_row6 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 6's five rows take positions 79 to 83.
            SEListControl6_row1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl6_row2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl6_row3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl6_row4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl6_row5 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 7 takes positions 84 to 96: eleven rows plus row2_unit at 86 and row5_unit at
            ' 90.
            SEListControl7_row1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row2_unit = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row5 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row5_unit = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row6 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row7 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row8 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row9 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row10 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl7_row11 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 97 is the strength check label caption, set straight on the control.
            lblStrengthCheck.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' List 8's rows 1 to 14 take positions 98 to 111. Its rows 15 to 20 are read later
            ' from fixed positions.
            SEListControl8_row1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row5 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row6 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row7 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row8 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row9 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row10 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row11 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row12 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row13 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            SEListControl8_row14 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            'Guide Form 
            intCurrentStringIndex = intCurrentStringIndex + 1
            ' The guide form captions take positions 112 to 130, ending with the two lubrication
            ' radio captions at 129 and 130.
            guideFormCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            Guideframe1Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioFindModuleCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioFindCentDistCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            Guideframe2Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioDiametralQuotienCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioTransmissionRatioCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            Guideframe3Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioFindPowerCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioFindTorqueCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioFindSpeedCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            Guideframe4Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioWormCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioWormWheelCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            Guideframe5Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            CheckWithFanCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            CheckOilCoolingCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioSplashLubricationCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            RadioOilLubricationCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            'Application factor Form 

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' The application factor form texts take positions 131 to 138.
            AppFactorFormCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            AppFactorLabel = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            AppFactorLabelDrivingMachine = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            AppFactorLabelDrivenMachine = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            AppFactorOption1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            AppFactorOption2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            AppFactorOption3 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            AppFactorOption4 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)


            'Factor Form      
            intCurrentStringIndex = intCurrentStringIndex + 1
            ' The factor form texts take positions 139 to 160, ending with the life factor label.
            FactorFormCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorFormGroupBox1 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorFormGroupBox2 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_Worm = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_WormGear = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblSpdFact = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblSpdFactStrength = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblZoneFact = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblTempSafetyFact = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblCoefOfFriction = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblBendStressFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblGeometryFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblMaterialFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblRoughnessFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblLubricantFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblVelocityFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblContStressFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblOilFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblContRatioFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblFormFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblHelixAngleFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            FactorForm_lblLifeFactor = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)


            'Material Form      
            intCurrentStringIndex = intCurrentStringIndex + 1
            ' The material form captions take positions 161 to 171.
            materialFormCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialFrame1Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialMaterialW = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialBendingStressW = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialContactStressW = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialFrame2Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialMaterialWG = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialBendingStressWG = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialContactStressWG = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            materialTensileStrengthWG = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' ArrayMaterial takes positions 172 to 180, so it must already have at least nine
            ' elements.
            ArrayMaterial(0) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(1) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(2) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(3) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(4) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(5) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(6) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(7) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayMaterial(8) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)


            'Failure Dialogues
            intCurrentStringIndex = intCurrentStringIndex + 1
            ' Position 181 is the failure dialogue caption and 182 the list heading.
            DisplayFailureFormCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            DisplayFailureFormListBoxHeading = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            ArrayFailReasons(0) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' The remaining failure reasons take one position each, up to position 188.
            ArrayFailReasons(1) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayFailReasons(2) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayFailReasons(3) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayFailReasons(4) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayFailReasons(5) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ArrayFailReasons(6) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = intCurrentStringIndex + 1
            ' The tooltip is the last counter-driven read and lands on position 189.
            SEListControl3_ToolTip = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            ' From here on, positions are set directly instead of counted. The sequential block
            ' must still end at 189. One added sequential read would move the tooltip to 190, the
            ' position row 18 reads below, and nothing would report the clash.
            intCurrentStringIndex = 198
            ' With fixed positions, only the number decides which text is loaded; the order of
            ' these reads does not matter.
            Guideframe6Caption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 193
            ' List 8's rows 15 to 20 map to positions 193, 194, 197, 190, 191 and 192, not in
            ' rising order. A change must keep each row paired with its own number.
            SEListControl8_row15 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 194
            SEListControl8_row16 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 197
            SEListControl8_row17 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 190
            SEListControl8_row18 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 191
            SEListControl8_row19 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 192
            SEListControl8_row20 = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            'Save as form
            intCurrentStringIndex = 199
            ' Position 199 is loaded once and used twice: it is kept in strReport and also set as
            ' the Save As button caption.
            strReport = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)
            btnSaveAs.Text = strReport
            'End of resource literals

            intCurrentStringIndex = 200

            'Defines Material and name fields for the worm Form Load Event
            intCurrentStringIndex = 201
            ' Positions 201 to 203 are the component name, density and worm captions.
            ComponentName = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 202
            DensityCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 203
            WormCaption = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 204
            ' strYesNo takes positions 204 and 205 and needs at least two elements.
            strYesNo(0) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 205
            strYesNo(1) = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

            intCurrentStringIndex = 206
            ' Position 206 is the not-applicable text.
            strNotApplicable = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)
            intCurrentStringIndex = 207
            ' Position 207 is the highest position read. If this read fails, every string above is
            ' already assigned and only this caption keeps its designer text.
            chkUser.Text = objStringTableClass.LoadResourceString(StringID, intCurrentStringIndex)

        Catch ex As System.Exception

            '-- If there is no resource file then it will not be localized.

            loadStatus = 2

        End Try

    End Sub

End Class
End Namespace
