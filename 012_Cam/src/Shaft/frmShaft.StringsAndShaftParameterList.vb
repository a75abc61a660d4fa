' Loads the form's localized captions, sizes the number lists for supports, loads and sections,
' and fills the shaft parameter grid for one section. MapStrings reads resource entries strictly
' in order by a running index and stores them in controls and in form-level strings.
' buildShaftParameters later uses several of those strings: the grid headers and row names,
' sectionTypeStr, errGeneric and ComponentTitle. So MapStrings has to run before it, or the grid
' and message boxes show whatever those fields held before. buildShaftParameters attaches to the
' running Solid Edge instance, rebuilds the grid's columns and three fixed rows, then hands off to
' a section-specific builder chosen by the section type.
Imports System.Math
Imports SEERCommon

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region


#Region " Procedures "

    ''' <summary>
    ''' Every caption is found only by its position: Index starts at 1 and goes up by one per entry,
    ''' so the resource file must list its entries in exactly this order. Adding or removing one
    ''' read here shifts every caption after it. Any exception sends control to the Catch, which
    ''' sets loadStatus to 2. Fields assigned before the failure keep their new text, and all later
    ''' fields are left as they were.
    ''' </summary>
    Private Sub MapStrings()

        ' cnt starts at 0 and is passed, unchanged by this method, to the reset call and to every
        ' load call.
        Dim cnt As Long 'Cntr for reading in Captions from .DRX file
        Dim Index As Short
        Dim myFont As Font
        Dim myResourceClass As SEERResourceClass
        cnt = 0

        ' The resource object is built from the two fixed names and released in the Finally block,
        ' whether loading succeeds or fails.
        myResourceClass = New SEERResourceClass("DTSEERV19", "Shaft.drx")
        Try

            If IsNothing(myResourceClass) Then Throw New Exception

            myResourceClass.ReadResourceString(cnt) 'This call resets internal counters, don't remove it

            ' Entry 1 is the font name, entry 2 the font size, entry 3 the form title, and entries
            ' 4 and 5 are the tab captions. The button captions therefore start at entry 6.
            Index = 1 'First element in ResX file
            'Form Font -
            Font_Name = myResourceClass.LoadResourceString(cnt, Index) 'Name from ResX file


            ' An empty font name goes straight to the Catch, so no caption after this point is
            ' loaded and the form keeps the font it already had.
            If Font_Name = "" Then Throw New Exception 'Error and exit
            'Check what ResX file returned by way of a Font size. Convert to Number if possible
            Index = Index + 1
            ' The size entry is read once to test it and again to convert it. A non-numeric entry,
            ' including an empty string, falls back to size 8.
            If IsNumeric(myResourceClass.LoadResourceString(cnt, Index)) Then
                Font_Size = regionalObj.Convert_DecimalNumToLocalisedDecimalNum((myResourceClass.LoadResourceString(cnt, Index)))
            Else
                Font_Size = 8
            End If
            ' Math.Round without a mode rounds halves to even, so a size of 8.5 becomes 8 and 9.5
            ' becomes 10.
            Font_Size = Round(Font_Size)
            'Try to create a font
            myFont = New Font(Font_Name, Font_Size)
            ' The font is applied before any caption is set. A failure to create it also ends in
            ' the Catch, with loadStatus set to 2.
            Me.Font = myFont


            Index = Index + 1
            'Form Title
            Me.Text = myResourceClass.LoadResourceString(cnt, Index)
            ' The title is kept in ComponentTitle because it is the caption for the message boxes
            ' in the other methods.
            ComponentTitle = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Tab Page 1
            TabPage1.Text = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Tab Page 2
            TabPage2.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Calculate Button
            btnCalculate.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Create Button
            btnCreate.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Close Button
            btnCancel.Text = myResourceClass.LoadResourceString(cnt, Index)
            ' The Cancel and Help captions are also copied into strings so they can be reused
            ' without reading the buttons.
            strCancel = btnCancel.Text


            Index = Index + 1
            'Help Button
            btnHelp.Text = myResourceClass.LoadResourceString(cnt, Index)
            strHelp = btnHelp.Text

            Index = Index + 1
            'Set Material Button
            btnSetMaterial.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Shaft Parameters Label
            groupShaftParameters.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Select Section Label
            lblSection.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Feature On Left radio Button
            optFeatureLeft.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Feature On Right radio button
            optFeatureRight.Text = myResourceClass.LoadResourceString(cnt, Index)

            ' lbl is used as a scratch holder: it first gets the "add before" text, which the
            ' before button takes with an arrow appended. It is then overwritten by the "add
            ' after" entry below, so lbl finally shows that text.
            Index = Index + 1
            'add section Label
            lbl.Text = myResourceClass.LoadResourceString(cnt, Index)

            'Add Section Before Label
            btnAddBefore.Text = lbl.Text & " <--"

            Index = Index + 1
            'Delete Section Label
            btnDelete.Text = myResourceClass.LoadResourceString(cnt, Index)

            ' This overwrites lbl, so the label's final text is the "after" caption, not the
            ' "before" caption set above.
            Index = Index + 1
            'Add Section Label after
            lbl.Text = myResourceClass.LoadResourceString(cnt, Index)


            'Add Section After Label
            btnAddAfter.Text = lbl.Text & " -->"
            Index = Index + 1
            'Shaft Parameters Header Value

            SELShaftParameters_Header1 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Shaft Parameters Header Value

            SELShaftParameters_Header2 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Shaft Parameters Header Value

            SELShaftParameters_Header3 = myResourceClass.LoadResourceString(cnt, Index)
            ' Five section type names go into slots 0 to 4. buildShaftParameters passes this array
            ' as the cell's list, together with the section's SectionType, so the order of these
            ' entries is tied to that type numbering.
            Index = Index + 1
            'Section type names
            sectionTypeStr(0) = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            sectionTypeStr(1) = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            sectionTypeStr(2) = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            sectionTypeStr(3) = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            sectionTypeStr(4) = myResourceClass.LoadResourceString(cnt, Index)


            ' These three rows are the fixed rows of the parameter grid: section type, diameter
            ' and length, in that order, as buildShaftParameters inserts them.
            Index = Index + 1
            'Shaft parameters row 1 Value
            SELShaftParameters_Row1 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Shaft parameters row 2 Value
            SELShaftParameters_Row2 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Shaft parameters row 3 Value
            SELShaftParameters_Row3 = myResourceClass.LoadResourceString(cnt, Index)

            ' The feature rows are read in a fixed order: four ring groove rows, four keyway rows,
            ' six locknut rows, then one cone row.
            Index = Index + 1
            'Ring groove rows
            SELRingGroove_Row1 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELRingGroove_Row2 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELRingGroove_Row3 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELRingGroove_Row4 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Keyway rows
            SELKeyway_Row1 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELKeyway_Row2 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELKeyway_Row3 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELKeyway_Row4 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Locknut rows
            SELLocknut_Row1 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELLocknut_Row2 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELLocknut_Row3 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELLocknut_Row4 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELLocknut_Row5 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            SELLocknut_Row6 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Cone row
            SELCone_Row1 = myResourceClass.LoadResourceString(cnt, Index)


            Index = Index + 1
            'Support Parameters
            groupSupportParameters.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Add Support Button
            btnAddSupport.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Remove Support Button
            btnRemoveSupport.Text = myResourceClass.LoadResourceString(cnt, Index)
            ' The supports grid takes three headers and four row names. The loads grid further
            ' down takes three headers and nine row names.
            Index = Index + 1
            'Support Name Header
            SELSupports_Header1 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            SELSupports_Header2 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            SELSupports_Header3 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Support Row Value
            SELSupports_Row1 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Support Row Value
            SELSupports_Row2 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Support Row Value
            SELSupports_Row3 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Support Row Value
            SELSupports_Row4 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Load  Parameters
            groupLoadParameters.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Add Load Button
            btnAddLoad.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Remove Load Button
            btnRemoveLoad.Text = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Name Header
            SELLoads_Header1 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            SELLoads_Header2 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            SELLoads_Header3 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Row Value
            SELLoads_Row1 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Row Value
            SELLoads_Row2 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Row Value
            SELLoads_Row3 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Row Value
            SELLoads_Row4 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Row Value
            SELLoads_Row5 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Row Value
            SELLoads_Row6 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Loads Row Value
            SELLoads_Row7 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            SELLoads_Row8 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            SELLoads_Row9 = myResourceClass.LoadResourceString(cnt, Index)
            ' The X entry goes only to the two X labels. The Y, Z and Sum entries are also stored
            ' in XYZArray slots 0, 1 and 2.
            Index = Index + 1

            'X -
            lblX.Text = myResourceClass.LoadResourceString(cnt, Index)
            lblXX.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1

            'Y -
            lblY.Text = myResourceClass.LoadResourceString(cnt, Index)
            lblYY.Text = myResourceClass.LoadResourceString(cnt, Index)
            ' XYZArray(0) holds the Y caption, not X, because the X entry above is never stored in
            ' the array.
            XYZArray(0) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Z -
            lblZ.Text = myResourceClass.LoadResourceString(cnt, Index)
            lblZZ.Text = myResourceClass.LoadResourceString(cnt, Index)
            XYZArray(1) = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Load Graph Options Name Header
            groupGraphOptions.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'force radio Button
            optForce.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'moment radio Button
            optMoment.Text = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Rotation radio Button
            optRotation.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Deflection radio Button
            optDeflection.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Bend radio Button
            optBend.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Shear radio Button
            optShear.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Torsion radio Button
            optTorsion.Text = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'Tension radio Button
            optTension.Text = myResourceClass.LoadResourceString(cnt, Index)

            ' One entry labels both the radio button and its matching group box. The XZ plane
            ' entry below is used the same way.
            Index = Index + 1
            'XY Plane radio Button
            optXYPlane.Text = myResourceClass.LoadResourceString(cnt, Index)
            'XY Plane Group Label
            groupXYPlane.Text = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'XZ Plane radio Button
            optXZPlane.Text = myResourceClass.LoadResourceString(cnt, Index)
            'XZ Plane Group Label
            groupXZPlane.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Sum radio Button
            optSum.Text = myResourceClass.LoadResourceString(cnt, Index)
            ' XYZArray(2) takes the Sum caption, which completes the three-slot array with Y, Z
            ' and Sum.
            XYZArray(2) = myResourceClass.LoadResourceString(cnt, Index)

            ' The second increment skips one entry that this method never reads. That entry must
            ' still stay in the file so that the later positions line up.
            Index = Index + 1
            Index = Index + 1

            'XPos
            lblXCoordinate.Text = myResourceClass.LoadResourceString(cnt, Index)

            'Value
            Index = Index + 1
            ' The label entries are followed by three result strings: reaction at support,
            ' rotation at support and deflection at load.
            lblValue.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1

            strReactionAtSupport = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            strRotationAtSupport = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            strDeflectionAtLoad = myResourceClass.LoadResourceString(cnt, Index)


            'Results Header Value
            Index = Index + 1
            ' The XY and XZ results grids share the same two header texts.
            SELResultsXYPlane_Header1 = myResourceClass.LoadResourceString(cnt, Index)
            SELResultsXZPlane_Header1 = myResourceClass.LoadResourceString(cnt, Index)

            'Results Header Value
            Index = Index + 1
            SELResultsXYPlane_Header2 = myResourceClass.LoadResourceString(cnt, Index)
            SELResultsXZPlane_Header2 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            ' SELLoads_Header3 was already set from an earlier entry. This later entry replaces
            ' it, so this is the text that remains.
            SELLoads_Header3 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            errorStringDistance = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            errorStringTorque = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            errorStringPartCreation = myResourceClass.LoadResourceString(cnt, Index)

            ' The unit captions are read in order: MPA, kg per m3, N, Nm and rad. Two more unit
            ' strings follow after the material captions.
            Index = Index + 1
            'Unit Caption
            strUnit_MPA = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Unit Caption
            strUnit_kgperm3 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            strUnit_N = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            strUnit_Nm = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            strUnit_rad = myResourceClass.LoadResourceString(cnt, Index)



            Index = Index + 1
            'User
            strUser = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Material
            strMaterial = myResourceClass.LoadResourceString(cnt, Index)


            Index = Index + 1
            'Select Material
            strSelectMaterial = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Modulus of Elasticity
            strModofElasticity = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Specific Mass
            strSpecificMass = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Modulus of Rigidity
            strModofRigidity = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'N/mm2
            strUnit_NPerm2 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'KG/m3
            strUnit_kgm3 = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'OK Button
            strOk = myResourceClass.LoadResourceString(cnt, Index)

            'Error Messages
            Index = Index + 1

            ' The four numbered error strings are read one after another. Their meaning depends on
            ' where the other code shows them.
            errStr1 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            errStr2 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            errStr3 = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            errStr4 = myResourceClass.LoadResourceString(cnt, Index)

            'Material Names
            arrMaterialNames(0) = strUser
            ' Slot 0 of arrMaterialNames reuses the User caption and does not use up an entry.
            ' Entries are read only for slots 1 to 11.
            Index = Index + 1

            arrMaterialNames(1) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(2) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(3) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(4) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(5) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(6) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(7) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(8) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(9) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(10) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Material Names
            arrMaterialNames(11) = myResourceClass.LoadResourceString(cnt, Index)

            ' The database, parameter file, user path, model failure and generic messages are read
            ' in that order. errGeneric is the text that initialiseArrays and buildShaftParameters
            ' show on failure.
            Index = Index + 1
            'Database error
            errDatabase = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'error message
            errParFile = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            'error msg
            errUserPath = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            errStrModelFailed = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            'Generic error message
            errGeneric = myResourceClass.LoadResourceString(cnt, Index)
            ' CaptionUpdate is only stored here. How it is compared depends on the code that reads
            ' it.
            Index = Index + 1
            'Caption to check for to ensure a title update is done
            CaptionUpdate = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1

            ' The four feature error texts are read in order: keyway, ring groove, left locknut,
            ' right locknut.
            errKeyway = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            errRingGroove = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            errLocknutLeft = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1

            errLocknutRight = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            'Component Name
            ComponentName = myResourceClass.LoadResourceString(cnt, Index)

            ' This Save As caption is replaced a few lines down by strReport, so this entry is
            ' read but its text does not stay on the button.
            Index = Index + 1
            'Save As Button
            btnSaveAs.Text = myResourceClass.LoadResourceString(cnt, Index)

            Index = Index + 1
            ' YES
            strYesNo(0) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            ' NO
            strYesNo(1) = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            DensityCaption = myResourceClass.LoadResourceString(cnt, Index)
            Index = Index + 1
            strReport = myResourceClass.LoadResourceString(cnt, Index)

            ' The final Save As caption is the report string, which overrides the caption read for
            ' the button itself.
            btnSaveAs.Text = strReport

        Catch e As Exception
            'This should return a string from the ResX file but it has failed
            loadStatus = 2
        Finally
            ' The Finally block drops the reference on both paths. Callers find out about a
            ' failure through loadStatus, not through an exception.
            myResourceClass = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds three string arrays holding "1" to "n" for supports, loads and sections, each sized
    ''' from the matching count on mShaft. For example, a SupportCount of 3 gives ReDim to upper
    ''' bound 2 and the values "1", "2", "3". A count of 0 gives ReDim to -1, which is an empty
    ''' array, and the loop does not run. Any exception shows errGeneric with ComponentTitle as the
    ''' caption, so MapStrings must have run first.
    ''' </summary>
    Private Sub initialiseArrays()

        Try

            ' counter is a Short, so a count of 32767 or more overflows when the loop steps past
            ' it and ends in the generic message.
            Dim counter As Short

            ' Each array is rebuilt from scratch, so calling this again after supports, loads or
            ' sections change replaces the old numbering.
            ReDim supportNumberArray(mShaft.SupportCount - 1)
            For counter = 1 To mShaft.SupportCount
                supportNumberArray(counter - 1) = CStr(counter)
            Next counter

            ReDim loadNumberArray(mShaft.LoadCount - 1)
            For counter = 1 To mShaft.LoadCount
                loadNumberArray(counter - 1) = CStr(counter)
            Next counter

            ' mShaft.Count is the number of sections, which gives the section numbers used
            ' elsewhere on the form.
            ReDim elementNumberArray(mShaft.Count - 1)
            For counter = 1 To mShaft.Count
                elementNumberArray(counter - 1) = CStr(counter)
            Next counter

        Catch e As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the whole parameter grid for the section mShaft(mSectionNumber). The columns and
    ''' items are deleted each time, so nothing from the previously shown section remains. The
    ''' diameter and length are formatted through the active Solid Edge document, so a running
    ''' instance with an active document is required. Feature-specific rows are added by the builder
    ''' chosen at the end.
    ''' </summary>
    Private Sub buildShaftParameters(ByVal mSectionNumber As Short)

        ' item receives the handle from each InsertItem and is passed straight to SetItem for the
        ' same row.
        Dim item, columnCount As Object
        Dim vAlign As Integer

        'Section Type
        Dim tempSectionType As Short
        Dim tempFormattedOuterDiameter As Object

        Dim SEApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim seDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            'Get the running Solid Edge application and its active document
            SEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            ' The active document is needed only for its UnitsOfMeasure, which turns the stored
            ' diameter and length into display text.
            seDoc = CType(SEApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)


            ' Best fit and single-row selection are applied here and again in the Finally, so the
            ' grid is refitted whether or not the build completes.
            SELShaftParameters.BestFitAllColumns()
            SELShaftParameters.SingleRowSelection = True
            '
            ''Feature side
            checkFeatureSide(mSectionNumber)
            ' The radios are set after checkFeatureSide has been called for this section.
            ' FeatureSide True selects the right-side option and False selects the left.
            If (mShaft(mSectionNumber).FeatureSide = True) Then
                optFeatureRight.Checked = True
            Else
                optFeatureLeft.Checked = True
            End If
            'Delete All columns from the Grid
            SELShaftParameters.DeleteAllColumns()


            ''Feature Names Column and Row Header
            vAlign = 8
            ' hCol(1) holds the row name column and hCol(2) the value column. Every SetItem below
            ' writes into hCol(2).
            hCol(1) = SELShaftParameters.InsertColumn(0, SELShaftParameters_Header1, 8198, ShaftParametersHeader1_Width, 0, 0, 0, vAlign, columnCount)

            vAlign = 0
            hCol(2) = SELShaftParameters.InsertColumn(1, SELShaftParameters_Header2, 8198, ShaftParametersHeader2_Width, 0, 0, 0, vAlign, columnCount)

            vAlign = 8


            ' All rows are cleared before the three fixed rows are added. Each row is inserted
            ' with the same position argument, in the order type, diameter, length.
            SELShaftParameters.DeleteAllItems()



            ' The section type is passed to the first row's SetItem along with sectionTypeStr, so
            ' the cell is tied to that list.
            tempSectionType = mShaft(mSectionNumber).SectionType


            'Set the section type value
            item = SELShaftParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELShaftParameters_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            vAlign = 6157
            ' The type row gets a different vAlign value and a different trailing argument from
            ' the two numeric rows below.
            SELShaftParameters.SetItem(item, hCol(2), vAlign, 0, 0, sectionTypeStr, 0, 0, "", 0, 0, 2, tempSectionType, 1)

            'Set the diameter value
            tempFormattedOuterDiameter = seDoc.UnitsOfMeasure.FormatUnit(1, mShaft.Item(mSectionNumber).Diameter, mShaft.UOM.LengthPrecision)

            ' The diameter is written as formatted text, using mShaft.UOM.LengthPrecision for the
            ' number of decimals.
            item = SELShaftParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELShaftParameters_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            vAlign = 2061
            SELShaftParameters.SetItem(item, hCol(2), vAlign, 0, 0, tempFormattedOuterDiameter, 0, 0, "", 0, 0, 1, 0, 2)


            'Set the length value
            tempFormattedOuterDiameter = seDoc.UnitsOfMeasure.FormatUnit(1, mShaft.Item(mSectionNumber).Length, mShaft.UOM.LengthPrecision)

            ' The same temporary variable is reused to hold the formatted length for the third
            ' row.
            item = SELShaftParameters.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELShaftParameters_Row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            vAlign = 2061
            SELShaftParameters.SetItem(item, hCol(2), vAlign, 0, 0, tempFormattedOuterDiameter, 0, 0, "", 0, 0, 1, 0, 3)

            ' Each feature section type adds its own rows through its builder. A simple section,
            ' or any type not listed, shows only the three fixed rows.
            Select Case mShaft(mSectionNumber).SectionType

                Case ShaftsSections.SectionTypes.shaftRingGroove

                    buildRingGrooveParameters(mSectionNumber)


                Case ShaftsSections.SectionTypes.shaftKeyway
                    buildKeywayParameters(mSectionNumber)

                Case ShaftsSections.SectionTypes.shaftLocknutGroove

                    buildLocknutParameters(mSectionNumber)

                Case ShaftsSections.SectionTypes.shaftcone

                    buildConeParameters(mSectionNumber)

                Case ShaftsSections.SectionTypes.shaftSimple
                    'No parameters so leave blank

            End Select

        Catch ex As Exception
            ' The generic message is shown only when the application's DisplayAlerts is True.
            ' Otherwise the failure is silent and the grid keeps whatever rows were built before
            ' the error.
            If SEApp.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            End If
        Finally


            ' Runs on both success and failure, so the columns are refitted even when the grid was
            ' only partly built.
            SELShaftParameters.BestFitAllColumns()
            SELShaftParameters.SingleRowSelection = True
            Me.SELShaftParameters.SetDirtyCellFontType(1)

            ' Only the application reference is cleared here; the grid's contents stay as built.
            SEApp = Nothing

        End Try

    End Sub

#End Region

End Class
End Namespace
