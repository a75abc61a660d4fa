' Loads the localised text for the chains form from a resource library and spreads it over the
' form's controls and the class-level caption, header, row and message fields used elsewhere in
' the class. One resource object is built from two file-name constants and asked for a handle with
' ReadResourceString. LoadResourceString is then called with a running string number that rises by
' one per entry, so the order of the statements is the only link between a resource entry and its
' field. The first two entries set the form font, and the rest fill titles, list headers and rows,
' sub-form captions, factor choices and failure reasons, with a few entries chosen by StdChoosen
' and a few numbers passed over. Any exception stops the mapping at that point and sets loadStatus
' to 2.
Imports PriteRa.SEERChains
Imports PriteRa
Imports SEERCommon
Imports SEERModel
Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entries are read strictly in sequence, so adding, removing or reordering any read shifts
    ''' every later entry onto the wrong field. As traced from string 1, the form title is entry 3,
    ''' btnCalculate is 7 and the first chain-type entry is 53.
    ''' </summary>
    Private Sub MapStrings()
        ' The same handle is passed to ReadResourceString and then to every LoadResourceString
        ' call, so all entries come from the one library opened below.
        Dim ResourceLibHandle As Long
        Dim StringNumber As Integer
        ' Both names go to the SEERResourceClass constructor, which takes a primary and a
        ' secondary file name.
        Const PrimaryCADFileName As String = "DTSEERV19"
        Const SecondaryCADFileName As String = "Chains.drx"

        ' This object is created before the Try block, so an exception thrown by its constructor
        ' is not caught by this method's Catch and does not set loadStatus.
        Dim objSEERResource As SEERCommon.SEERResourceClass = New SEERCommon.SEERResourceClass(PrimaryCADFileName, SecondaryCADFileName)


        Try

            ' Throwing here sends control to the Catch block, which marks the load as failed
            ' instead of continuing with a missing object.
            If IsNothing(objSEERResource) Then
                Throw New Exception
            End If

            ' This call must come before any LoadResourceString call, because each of those reads
            ' uses the handle passed here.
            objSEERResource.ReadResourceString(ResourceLibHandle)

            ' Numbering starts at 1. Each later read is preceded by an increment, so entry n is
            ' read on the n-th call.
            StringNumber = 1
            '/*
            '* Map the font and font size strings from the resource file
            '*/
            Font_Name = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            ' An empty font name aborts the whole mapping, because a Font cannot be built from it.
            ' The Catch block then sets loadStatus to 2, and every later field keeps whatever
            ' value it held before.
            If Font_Name = "" Then Throw New Exception
            StringNumber += 1
            ' Entry 2 is read twice, once here for the IsNumeric test and once for the conversion.
            ' The conversion passes it through regionalObj.Convert_DecimalNumToLocalisedDecimalNum
            ' before Convert.ToSingle, which parses using the current culture.
            If (IsNumeric(objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber))) Then
                Font_Size = Convert.ToSingle(regionalObj.Convert_DecimalNumToLocalisedDecimalNum(objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)))
            Else
                ' A non-numeric or empty size entry falls back to this default instead of failing
                ' the load.
                Font_Size = 8.25
            End If
            ' Math.Round rounds half to even by default. The fallback 8.25 becomes 8, 10.5 becomes
            ' 10, and 11.5 becomes 12, so the font always ends up a whole point size.
            Font_Size = Math.Round(Font_Size)
            ' Setting Me.Font below causes child controls that have no font of their own to take
            ' this font through the Windows Forms ambient font rule.
            Dim fntnew As System.Drawing.Font = New System.Drawing.Font(Font_Name, Font_Size)
            '/*
            '* Once the font and font size strings have been mapped from the resource file, set the fonts for this form
            '*/
            Me.Font = fntnew

            ' Entries 3 to 11 are the form title, three tab captions and five button captions, in
            ' that order.
            StringNumber += 1
            Me.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            Me.TabPage1.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.TabPage2.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.TabPage3.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)


            StringNumber += 1
            Me.btnCalculate.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.btnCreate.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.btnCancel.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            ' Cancel and Help captions are copied into fields so they can be used after the
            ' buttons themselves. The OK and Close captions that follow go only into fields,
            ' because no button on this form receives them.
            ButtonCancel = Me.btnCancel.Text

            StringNumber += 1
            Me.btnHelp.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            ButtonHelp = Me.btnHelp.Text

            StringNumber += 1
            Me.btnOpion.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            ButtonOK = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            ButtonClose = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            CaptionUpdate = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupDesignParameters1.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupDesignParameters2.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupCalculatedResults1.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupCalculatedResults2.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupCalculatedResults3.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupDimensions1.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupDimensions2.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)


            ' These three group boxes are blanked before their own entries are reached. If the
            ' load stops before entries 175 and 176, groupDesignParameters3 and groupDimensions3
            ' show empty text. groupStrengthValidation is never given resource text here, so it
            ' always stays empty.
            Me.groupStrengthValidation.Text = ""
            Me.groupDesignParameters3.Text = ""
            Me.groupDimensions3.Text = ""

            StringNumber += 1
            SprocketCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            ' One resource entry supplies the same column header to list controls 2, 4 and 9. A
            ' translation change to entries 23 to 25 therefore appears in all three lists.
            SEListControl2_header2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl4_header2 = SEListControl2_header2
            SEListControl9_header2 = SEListControl2_header2
            StringNumber += 1
            SEListControl2_header3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl4_header3 = SEListControl2_header3
            SEListControl9_header3 = SEListControl2_header3
            StringNumber += 1
            SEListControl2_header4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl4_header4 = SEListControl2_header4
            SEListControl9_header4 = SEListControl2_header4

            StringNumber += 1
            ToCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl3_header2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl5_header2 = SEListControl3_header2

            StringNumber += 1
            SEListControl3_header3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl5_header3 = SEListControl3_header3

            StringNumber += 1
            SEListControl3_header4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl5_header4 = SEListControl3_header4

            ' Entry 30 is shared as the first header of all ten list controls. Entry 31, read
            ' next, is the second header for lists 1, 6, 7, 8 and 10, whereas lists 2, 4 and 9 and
            ' lists 3 and 5 get their second header from the earlier entries.
            StringNumber += 1
            SEListControl1_header1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl2_header1 = SEListControl1_header1
            SEListControl3_header1 = SEListControl1_header1
            SEListControl4_header1 = SEListControl1_header1
            SEListControl5_header1 = SEListControl1_header1
            SEListControl6_header1 = SEListControl1_header1
            SEListControl7_header1 = SEListControl1_header1
            SEListControl8_header1 = SEListControl1_header1
            SEListControl9_header1 = SEListControl1_header1
            SEListControl10_header1 = SEListControl1_header1


            StringNumber += 1
            SEListControl1_header2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            SEListControl6_header2 = SEListControl1_header2
            SEListControl7_header2 = SEListControl1_header2
            SEListControl8_header2 = SEListControl1_header2
            SEListControl10_header2 = SEListControl1_header2

            StringNumber += 1
            ' Entries 32 to 38 are message texts held in fields. None of them is shown by this
            ' method.
            AssemblyBeginErr = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            PartFileErr1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            errModelCreation = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            errGeneric = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            errDatabase = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            errParFile = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            errUserPath = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' List 1 has thirteen row labels, entries 39 to 52, plus a unit text at entry 45
            ' placed between rows 6 and 7.
            StringNumber += 1
            SEListControl1_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row5 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row6 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row6_Unit = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row7 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row8 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row9 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row10 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row11 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row12 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl1_row13 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' This increment runs for every StdChoosen value, so entry 53 is consumed even when
            ' the array is left alone and the following rows stay on their numbers.
            StringNumber += 1
            ' The array is created here only for StdChoosen 2 or 4. For any other value
            ' ArrayChianType is not touched, and the three chain-type entries are skipped without
            ' being read.
            If StdChoosen = 2 Or StdChoosen = 4 Then
                ReDim ArrayChianType(1)
                ArrayChianType(0) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            End If

            ' For StdChoosen 2 the array grows to upper bound 2 with Preserve, keeping index 0.
            ' Entries 53, 54 and 55 then fill indexes 0, 1 and 2.
            StringNumber += 1
            If StdChoosen = 2 Then
                ReDim Preserve ArrayChianType(2)
                ArrayChianType(1) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            End If
            StringNumber += 1
            ' Entry 55 is read into index 2 only when the array was grown above, so the upper
            ' bound of 2 exists.
            If StdChoosen = 2 Then
                ArrayChianType(2) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            End If
            ' For StdChoosen 4 the array keeps upper bound 1. Entry 54 is passed over and entry 55
            ' fills index 1, so the result is entries 53 and 55.
            If StdChoosen = 4 Then
                ArrayChianType(1) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            End If

            ' Row labels for lists 2 to 6 run from entry 56 to entry 76. The counts are 2, 3, 5, 3
            ' and 8 rows.
            StringNumber += 1
            SEListControl2_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl2_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl3_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl3_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl3_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl4_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl4_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl4_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl4_row4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl4_row5 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl5_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl5_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl5_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row5 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row6 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row7 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl6_row8 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' List 7 mixes rows and unit texts. Rows 5, 6 and 7 are each followed by their own
            ' unit entry, so its thirteen reads cover entries 77 to 89.
            StringNumber += 1
            SEListControl7_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row5 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row5_Unit = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row6 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row6_Unit = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row7 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row7_Unit = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row8 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row9 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl7_row10 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.lblStrengthValidation.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)


            ' Entries 91 and 92 hold the pass and fail captions kept for later display. They are
            ' read right after the strength-validation label at entry 90.
            StringNumber += 1
            PassCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            FailedCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl8_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row5 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row6 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row7 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row8 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl8_row9 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            ' This increment belongs to the lblDimensions read below, not to row 9 above. With it,
            ' the label takes entry 102.
            StringNumber += 1

            Me.lblDimensions.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.radioMax.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            Me.radioMin.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl9_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl9_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl9_row3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl9_row4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl9_row5 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' The double increment passes over entry 110, so row 6 of list 9 reads entry 111 and
            ' the numbering after it stays aligned.
            StringNumber += 1
            StringNumber += 1
            SEListControl9_row6 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl10_row1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl10_row2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' Rows 3 and 4 of list 10 are not read. The double increment passes over entry 114, so
            ' row 5 takes entry 115.
            StringNumber += 1
            StringNumber += 1
            SEListControl10_row5 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl10_row6 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            SEListControl10_row7 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)


            ' Entries 118 to 131 are captions held in fields, not applied to controls here. They
            ' cover a guide form, its groups and its radio choices.
            StringNumber += 1
            ChainsGuideFormCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            groupDesignCriteriaCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioBasedOnCenDistCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioBasedOnNumChainLinksCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            groupLoadCalculationCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioCalculateTorqueCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioCalculatePowerCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioCalculateSpeedCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            groupDesignMethodCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioBasedOnSprocketTeethCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioBasedOnTransRatioCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            groupNumberOfChainLinksCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioOddEvenCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            radioEvenCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            ' Entries 132 to 139 are the service-factor form caption and its seven label captions.
            ServiceFactorFormCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            lblServiceFactorCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            lblApplicationFactorCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            lbDrivingSprocketCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            lblDrivenSprocketCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            lblLubricationFactorCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            lblTemperatureFactorCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            lblServiceLifeFactorCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' The factor choice texts follow in fixed group sizes: four application factors, then
            ' three each for lubrication, temperature and service life. Together they fill entries
            ' 140 to 152.
            StringNumber += 1
            AppFactorStr1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            AppFactorStr2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            AppFactorStr3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            AppFactorStr4 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            LubriFactorStr1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            LubriFactorStr2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            LubriFactorStr3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            TempFactorStr1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            TempFactorStr2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            TempFactorStr3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            ServiceFactorStr1 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ServiceFactorStr2 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ServiceFactorStr3 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            DisplayFailureFormCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            DisplayFailureFormListBoxHeading = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' Index 0 is set to empty text and no entry is read for it, so reason k is entry 154 +
            ' k. For example, reason 1 is entry 155 and reason 20 is entry 174. The array must
            ' already allow index 20, or the assignment throws and the load is marked failed.
            ArrayFailReasons(0) = ""
            StringNumber += 1
            ArrayFailReasons(1) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(2) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(3) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(4) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(5) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(6) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(7) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(8) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(9) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(10) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(11) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(12) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(13) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(14) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(15) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(16) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(17) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(18) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(19) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            StringNumber += 1
            ArrayFailReasons(20) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            ' This trailing increment belongs to the next read, so groupDesignParameters3 takes
            ' entry 175. That replaces the empty text set earlier.
            StringNumber += 1

            Me.groupDesignParameters3.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            Me.groupDimensions3.Text = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            SEListControl10_row7 = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            ' The report caption at entry 178 is kept in strReport and also shown on btnSaveAs.
            strReport = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)
            btnSaveAs.Text = strReport

            ' The double increment passes over entry 179, so ComponentName takes entry 180.
            StringNumber += 1
            StringNumber += 1
            ComponentName = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            chkAssemblyRelationCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            ' Entries 182 and 183 fill the first two slots of strYesNo. The array must already
            ' hold at least two elements, or the load fails at this point.
            StringNumber += 1
            strYesNo(0) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            strYesNo(1) = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)

            StringNumber += 1
            ' Entry 184 is the last entry mapped. Any entries after it in the resource are not
            ' read by this method.
            DensityCaption = objSEERResource.LoadResourceString(ResourceLibHandle, StringNumber)


        Catch ex As Exception
            ' Every exception ends up here, including an out-of-range array index, a bad font or a
            ' failed conversion. The exception is not rethrown, so the failure is reported only
            ' through loadStatus set to 2. Fields assigned before the failing read keep their new
            ' values.
            loadStatus = 2
        Finally
            ' This runs whether or not mapping failed and drops the method's reference to the
            ' resource object. ResourceLibHandle is not passed to any release call here.
            objSEERResource = Nothing
        End Try
    End Sub

End Class
End Namespace
