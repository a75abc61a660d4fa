Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region "******************************************  DECLARATION  ********************************************"
    'Compression Spring Object

    'Variables to display String
    'SEL Inputs Data Variables List

    'Variables to display String
    'SEL General Parameters Data Variables List

    'Variables to display String 
    'SEL Strengths Data Variables List

    'Variables to display String
    'SEL Result Dimensions Data Variables List

    'Dynamic Arrays

    'Static Arrays

    'Variables to test Resource file loading

#End Region

#Region "*******************************************  MAP STRING FUNC  *************************************************"
    ''' <summary>
    ''' Loads every caption and message from CompressionSpring.drx by numeric id. Each id is implied
    ''' by its position in this sequence, which starts at 1 and goes up by one per string.
    ''' Inserting, removing or reordering a single read therefore shifts every later id until the
    ''' next fixed reset at 128, 211 or 212. On any exception loadStatus becomes 2 and the sub
    ''' returns. Strings read before the failure keep their new values, and the ones after it keep
    ''' whatever they held before.
    ''' </summary>
    Private Sub Mapstrings()

        Dim SEERResource As New SEERCommon.SEERResourceClass("DTSEERV19", "CompressionSpring.drx")

        Dim lcid As Integer
        Dim hresxs As Long

        Try
            If IsNothing(SEERResource) Then
                Throw New Exception
            End If

            ' The same hresxs passed here is passed to every LoadResourceString call that follows.
            SEERResource.ReadResourceString(hresxs)

            lcid = 1
            Font_Name = SEERResource.LoadResourceString(hresxs, lcid)


            ' An empty font name counts as a failed load. It ends the sub before any caption is
            ' set, and loadStatus becomes 2.
            If Font_Name = "" Then
                Throw New Exception
            End If

            lcid += 1

            ' If the second string is not numeric, the size falls back to 8. A numeric string is
            ' converted through regionalObj before Convert.ToSingle.
            If IsNumeric(SEERResource.LoadResourceString(hresxs, lcid)) Then
                Font_Size = Convert.ToSingle(regionalObj.Convert_DecimalNumToLocalisedDecimalNum(SEERResource.LoadResourceString(hresxs, lcid)))
            Else
                Font_Size = 8
            End If

            ' CLng rounds to the nearest whole number and sends exact halves to the even
            ' neighbour. For example, 9.4 gives 9, 8.5 gives 8 and 9.5 gives 10.
            Font_Size = CLng(Font_Size)

            'Set font and back ground color  for the form
            Dim NewFormfont As Font = New Font(Font_Name, Font_Size)
            ' Child controls that keep their default font take it from the form. Setting it here,
            ' before the captions below, makes the localized text use this font.
            Font = NewFormfont


            ' The tab pages are given the form's back color so both pages show the same color as
            ' the form.
            TabPage1.BackColor = Me.BackColor
            TabPage2.BackColor = Me.BackColor

            lcid += 1

            'Set the form caption
            Me.Text = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1

            'Set the tab page captions
            TabPage1.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1

            TabPage2.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            'Set the caption of command buttons
            btnCalculate.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            btnCreate.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            btnCancel.Text = SEERResource.LoadResourceString(hresxs, lcid)
            ' Cancel and Help captions are read twice from the same id. The second copy goes into
            ' a variable that other dialogs read, so it matches this button's text.
            ButtonCancel = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            btnHelp.Text = SEERResource.LoadResourceString(hresxs, lcid)
            ButtonHelp = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            btnOptions.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            ButtonOK = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            btnMaterial.Text = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Inputs form captions
            lcid += 1 'Frame
            frmInput1.Text = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1  'Header
            Me.SELInputs_header1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_header2 = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1  'Rows 
            Me.SELInputs_row1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row3 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row4 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row5 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row6 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row7 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row8 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row9 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row10 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row11 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELInputs_row12 = SEERResource.LoadResourceString(hresxs, lcid)

            'read diameter constraints
            lcid += 1
            Me.frmdiameterConstraints.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.optionSpringDiameter_0.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.optionSpringDiameter_1.Text = SEERResource.LoadResourceString(hresxs, lcid)

            'read deflection constraints
            lcid += 1
            Me.frmDefelctionConstraints.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.optionDeflection_0.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.optionDeflection_1.Text = SEERResource.LoadResourceString(hresxs, lcid)

            'Read General Parameters Caption
            lcid += 1 'Frame
            Me.frmGeneralParameters.Text = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1 'Table Header1
            Me.SELGeneralParameters_header1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1 'Table Header2
            Me.SELGeneralParameters_header2 = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            Me.SELGeneralParameters_row1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row3 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row4 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row5 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row6 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row7 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row8 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row9 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELGeneralParameters_row10 = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Assembly Dimensions Array
            lcid += 1
            ' The array fields read here must already be allocated before Mapstrings runs. They
            ' need 3 elements for assembly dimensions and 2 each for the other lists up to
            ' ArrayBuckleCheckGuide. Indexing an unallocated array throws, and the whole load then
            ' ends with loadStatus 2.
            Me.ArrayAssemblyDimensionsInput(0) = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.ArrayAssemblyDimensionsInput(1) = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.ArrayAssemblyDimensionsInput(2) = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Fatigue Array
            lcid += 1
            Me.ArrayFatigue(0) = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.ArrayFatigue(1) = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Coil Direction Array
            lcid += 1
            ' Element 1 is read before element 0 here, so the first of the two resource strings
            ' lands in index 1. Swapping these lines swaps which entry each index holds.
            Me.ArrayCoilDirection(1) = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.ArrayCoilDirection(0) = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Coiling Process Array
            lcid += 1
            Me.ArrayCoilingProcess(0) = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            Me.ArrayCoilingProcess(1) = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Spring Ends Array
            lcid += 1
            Me.ArraySpringEnds(0) = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.ArraySpringEnds(1) = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Arrays for Design Check,Buckle Check Guide,Fail Reasons
            'Arrays are popluated with blank string, as Values are selected by
            'the First Option element. string chks are performed with blank string value.
            lcid += 1
            Me.ArrayDesignCheck(0) = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.ArrayDesignCheck(1) = SEERResource.LoadResourceString(hresxs, lcid)


            lcid += 1
            ' As with the coil direction list, element 1 takes the earlier id and element 0 takes
            ' the later one.
            Me.ArrayBuckleCheckGuide(1) = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.ArrayBuckleCheckGuide(0) = SEERResource.LoadResourceString(hresxs, lcid)

            'Read RESULT DIMESIONS LABEL & TABLE CAPTIONS
            lcid += 1
            lblDimensions.Text = SEERResource.LoadResourceString(hresxs, lcid)


            lcid += 1
            Me.SELResultDimensions_header1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_header2 = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            Me.SELResultDimensions_row1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row3 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row4 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row5 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row6 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row7 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row8 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row9 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row10 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row11 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row12 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row13 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row14 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELResultDimensions_row15 = SEERResource.LoadResourceString(hresxs, lcid)

            'Read STRENGTH CHECK LABLE , TABLE CAPTION

            lcid += 1
            lblStrengthCheck.Text = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            Me.SELStrengths_header1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_header2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row3 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row4 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row5 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row6 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row7 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row8 = SEERResource.LoadResourceString(hresxs, lcid)
            ' This reads the same id as SELStrengths_row8, so the tensile strength caption always
            ' matches that row's caption.
            MaterialTensileStrength = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row9 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row10 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row11 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row12 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            Me.SELStrengths_row13 = SEERResource.LoadResourceString(hresxs, lcid)


            '*****************************  GUIDE FORM STRINGS ********************************************************

            'Read Common String for Guide Form
            lcid += 1
            GuideformCaption = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            GuideChkBuckleCheck = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Coil working type option buttons captions
            lcid += 1
            GuideOptionLoading_1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionLoading_2 = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Buckle Design criteria Frame and option Button captions
            lcid += 1
            GuideFrameDesignCriteria = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionDesignCriteria_1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionDesignCriteria_2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionDesignCriteria_3 = SEERResource.LoadResourceString(hresxs, lcid)


            'Read Spring Constraint Frame and Option button caption

            lcid += 1
            GuideFrameSpringCostraint = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionSpringCostraint_1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionSpringCostraint_2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionSpringCostraint_3 = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Dimesions Frame and Option Button captions
            lcid += 1
            GuideFrameSpringDimensions = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionSpringDimensions_1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionSpringDimensions_2 = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Diameter inputs Frame and Option Button captions
            lcid += 1
            GuideFrameDiameterInputs = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionDiameter_1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionDiameter_2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            GuideOptionDiameter_3 = SEERResource.LoadResourceString(hresxs, lcid)


            '************************  MATERIAL FORM STRINGS ********************************************
            'Read Common String for Material Form
            lcid += 1
            MaterialformCaption = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            MateriallblMaterial = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            MaterialModulusOfElasticity = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            MaterialDensity = SEERResource.LoadResourceString(hresxs, lcid)

            '************************ END OF  STRINGS ********************************************

            '************************  CREATE MODEL FORM STRINGS ********************************************
            'Read Common String for Create Model Form
            lcid += 1
            CreateModelformCaption = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            CreateModelFrameModeler = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            CreateModelOptionView1 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            CreateModelOptionView2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            CreateModelbtnGenerate = SEERResource.LoadResourceString(hresxs, lcid)


            '************************ END OF  STRINGS ********************************************
            'Load Unit Labels

            'Strength Check Units
            
            lcid += 1
            ' One id supplies the modulus unit, all four strength unit labels and the tensile
            ' strength unit. The next increment is at 512, so these assignments all read the same
            ' string.
            MaterialModofElasticityUnit = SEERResource.LoadResourceString(hresxs, lcid)
            SELStrengths_row6_Unit = SEERResource.LoadResourceString(hresxs, lcid)
            SELStrengths_row7_Unit = SEERResource.LoadResourceString(hresxs, lcid)
            SELStrengths_row8_Unit = SEERResource.LoadResourceString(hresxs, lcid)
            SELStrengths_row9_Unit = SEERResource.LoadResourceString(hresxs, lcid)

            MaterialTensileStrengthUnit = SEERResource.LoadResourceString(hresxs, lcid)

            'Spring Diameter Units
            lcid += 1
            ' One id supplies both diameter units and both section length units. Giving them
            ' separate strings would need extra ids, which would shift everything up to the reset
            ' at 543.
            SELInputs_row11_Unit = SEERResource.LoadResourceString(hresxs, lcid)
            SELInputs_row12_Unit = SEERResource.LoadResourceString(hresxs, lcid)
            'Section5 Length :Butt-Ends
            SELResultDimensions_row14_Unit = SEERResource.LoadResourceString(hresxs, lcid)
            'Section6 Length :Butt-Ends
            SELResultDimensions_row15_Unit = SEERResource.LoadResourceString(hresxs, lcid)

            'Material Density units
            lcid += 1
            MaterialDensityUnit = SEERResource.LoadResourceString(hresxs, lcid)

            'AssemblyBegin Method Error
            lcid += 1
            AssemblyBeginErr = SEERResource.LoadResourceString(hresxs, lcid)

            'PartFile Property Error 1
            lcid += 1
            PartFileErr1 = SEERResource.LoadResourceString(hresxs, lcid)


            'Load Material Array
            'Check for StandardChoosen ,get appropriate material list

            Dim wCounter As Short = 0
            Dim arrIndex As Short = 1


            Select Case stdChoosen
                Case 1 'BSEN
                    ArrayMaterial = New String(15) {}
                    ' By this point the counted sequence has ended exactly at id 128
                    ' (PartFileErr1), so each material list begins at 129. If reads above are
                    ' added or removed, this reset and the one at 577 stop lining up with them.
                    lcid = 128
                    ' wCounter only counts the iterations and always equals lcid inside the loop.
                    ' Filling starts at index 1 because index 0 is reserved for the id 211 entry.
                    ' For BSEN, New String(15) gives slots 0 to 15, and ids 129 to 143 are 15
                    ' reads that fill slots 1 to 15.
                    For wCounter = 129 To 143
                        lcid += 1
                        ArrayMaterial(arrIndex) = SEERResource.LoadResourceString(hresxs, lcid)
                        arrIndex += 1
                    Next wCounter

                Case 2 'DIN
                    ArrayMaterial = New String(20) {}
                    lcid = 143
                    ' DIN has 20 ids, 144 to 163, which fill slots 1 to 20 of New String(20).
                    For wCounter = 144 To 163
                        lcid += 1
                        ArrayMaterial(arrIndex) = SEERResource.LoadResourceString(hresxs, lcid)
                        arrIndex += 1
                    Next wCounter

                Case 3 'ISO
                    ArrayMaterial = New String(14) {}
                    lcid = 163
                    ' ISO has 14 ids, 164 to 177, which fill slots 1 to 14 of New String(14).
                    For wCounter = 164 To 177
                        lcid += 1
                        ArrayMaterial(arrIndex) = SEERResource.LoadResourceString(hresxs, lcid)
                        arrIndex += 1
                    Next wCounter
                Case 4 'JIS
                    ArrayMaterial = New String(33) {}
                    lcid = 177
                    ' JIS has 33 ids, 178 to 210, which fill slots 1 to 33 of New String(33).
                    For wCounter = 178 To 210
                        lcid += 1
                        ArrayMaterial(arrIndex) = SEERResource.LoadResourceString(hresxs, lcid)
                        arrIndex += 1
                    Next wCounter
            End Select

            ' Id 211 is read whichever standard was chosen, and it always goes to slot 0, ahead of
            ' the standard's own materials.
            lcid = 211
            ArrayMaterial(0) = SEERResource.LoadResourceString(hresxs, lcid)

            'Frame Loading option button caption
            lcid = 212
            ' The numbering restarts at 212 after the material lists. The error strings run from
            ' 213 to 222, and the failure dialog strings follow from 223.
            GuideFrameLoading = SEERResource.LoadResourceString(hresxs, lcid)

            '*************************************  STRINGS FOR ERRORS  *********************************************
            'errDatabase, errParFile, errUserPath, PartFileErr1, PartFileErr2

            lcid += 1
            errDatabase = SEERResource.LoadResourceString(hresxs, lcid)  'database error
            lcid += 1
            errParFile = SEERResource.LoadResourceString(hresxs, lcid)  'partfile path not specified error
            lcid += 1
            errUserPath = SEERResource.LoadResourceString(hresxs, lcid)  'user path not specified error
            lcid += 1
            errCalculation_1 = SEERResource.LoadResourceString(hresxs, lcid)  'calculation error
            lcid += 1
            errCalculation_2 = SEERResource.LoadResourceString(hresxs, lcid)  'calculation error
            lcid += 1
            errCalculation_3 = SEERResource.LoadResourceString(hresxs, lcid)  'calculation error
            lcid += 1
            errCalculation_4 = SEERResource.LoadResourceString(hresxs, lcid)  'calculation error

            lcid += 1
            PartFileErr2 = SEERResource.LoadResourceString(hresxs, lcid)
            lcid += 1
            errGeneric = SEERResource.LoadResourceString(hresxs, lcid)  'Generic error
            lcid += 1
            CaptionUpdate = SEERResource.LoadResourceString(hresxs, lcid)  ' Update

            '************************************* FAILURE MESSAGE FORM STRINGS *************************************

            lcid += 1
            DisplayFailureFormCaption = SEERResource.LoadResourceString(hresxs, lcid)  'Validation Failure
            lcid += 1
            DisplayFailureFormListBoxHeading = SEERResource.LoadResourceString(hresxs, lcid) 'Results cannot be created until the following validation issues have been resolved
            lcid += 1
            ' Index 0 is set directly rather than read from the file, so no id is used here.
            ' Reasons 1 to 17 take ids 225 to 241. ArrayFailReasons must have at least 18 elements
            ' before this runs.
            ArrayFailReasons(0) = "" ' used to indicate top elment on each option button fromed
            ArrayFailReasons(1) = SEERResource.LoadResourceString(hresxs, lcid) 'Compression Spring is NOT feasible. Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(2) = SEERResource.LoadResourceString(hresxs, lcid) 'Deflection cannot be less than Required solid deflection.Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(3) = SEERResource.LoadResourceString(hresxs, lcid) 'Shear Stress at Solid height exceeds static yield strength.Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(4) = SEERResource.LoadResourceString(hresxs, lcid) 'Allowable load cannot be less than or equal to the Maximum working load. Please modify input parameters.
            lcid += 1
            ArrayFailReasons(5) = SEERResource.LoadResourceString(hresxs, lcid) 'Actual Load cannot be less than or equal to the Allowable Maximum working load.Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(6) = SEERResource.LoadResourceString(hresxs, lcid) 'End deflection plus allowance for set removal cannot be greater than solid deflection.Please modify input parameters 
            lcid += 1
            ArrayFailReasons(7) = SEERResource.LoadResourceString(hresxs, lcid) 'Minimum load is greater than spring load at solid height.Please modify input parameters.
            lcid += 1
            ArrayFailReasons(8) = SEERResource.LoadResourceString(hresxs, lcid) 'Minimum load is less than Maximum working load. Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(9) = SEERResource.LoadResourceString(hresxs, lcid) 'Working load is greater than allowable maximum load. Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(10) = SEERResource.LoadResourceString(hresxs, lcid) 'Angle of pitch is less than minimum allowable pitch angle. Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(11) = SEERResource.LoadResourceString(hresxs, lcid) 'Compressed coil length plus allowance for set removal, preset and roughness is not less than compressed coil length. Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(12) = SEERResource.LoadResourceString(hresxs, lcid) 'Deviation of compressed coil exceeds that of preset coil. Please modify the input parameters
            lcid += 1
            ArrayFailReasons(13) = SEERResource.LoadResourceString(hresxs, lcid) 'Plain ends should have number of totoal coils greater than 1.5.Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(14) = SEERResource.LoadResourceString(hresxs, lcid) 'Spring Buckle. For even buckle, end constraint which is less than 1 is Guide or Vice-versa. Please modify the input paramters.
            lcid += 1
            ArrayFailReasons(15) = SEERResource.LoadResourceString(hresxs, lcid) 'Spring can Buckle even with the loading and design constraint combinations given. Please review and enter new values for input parameters.
            lcid += 1
            ArrayFailReasons(16) = SEERResource.LoadResourceString(hresxs, lcid) 'Stress due to Allowable Load is not less than or equal to shear strength. Please modify the input parameters.
            lcid += 1
            ArrayFailReasons(17) = SEERResource.LoadResourceString(hresxs, lcid) 'Stress due to Actual Load is greater than shear strength. Please modify the input parameters.

            'read close button caption
            lcid += 1
            ButtonClose = SEERResource.LoadResourceString(hresxs, lcid)

            lcid += 1
            ' This is id 243. It is stored in a private field and read only by code outside this
            ' sub.
            ComponentName = SEERResource.LoadResourceString(hresxs, lcid)

            ' This skips id 244 without reading it. Removing the increment would shift
            ' NotApplicable, DensityCaption and the report caption one id earlier.
            lcid += 1

            'NotApplicable
            lcid += 1
            strNotApplicable = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Density Caption
            lcid += 1
            DensityCaption = SEERResource.LoadResourceString(hresxs, lcid)

            'Read Saveas Caption
            lcid += 1
            ' This is id 247, the last one read. The same string is used as the Save As button
            ' text.
            strReport = SEERResource.LoadResourceString(hresxs, lcid)
            btnSaveAs.Text = strReport

            Exit Sub
        Catch ex As Exception
            ' This is the only place that writes loadStatus. A successful load leaves whatever
            ' value it held before the call.
            loadStatus = 2
            Exit Sub
        Finally
            ' Finally runs on both the Exit Sub after a successful load and the one in Catch, so
            ' the local reference is always cleared.
            SEERResource = Nothing
        End Try
    End Sub
#End Region

End Class
End Namespace
