' Shows one load in the Loads grid and applies a single edited cell of the shaft-parameter grid
' back to the shaft model. buildLoads clears SELLoads and rebuilds two columns and nine rows from
' mShaft.Loads. It shares hCol, lTagForLoad and the model's SelectedLoadIndex and LoadElementIndex
' with the rest of the form. LetShaftParameters reads the edited cell and uses the cell's image
' value to choose which property changed. It writes the parsed value into the section, clamps
' dependent sizes, passes feature cells to per-type handlers such as LetRingGrooveParameters, and
' always ends by redrawing the grid with buildShaftParameters. All of these attach to a running
' Solid Edge instance and use its active document's UnitsOfMeasure to turn model numbers into
' display text and back.
Imports SEERModel
Imports SEERModel.SEERShafts

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the Loads grid for one load, with mLoadNumber used both as the value to match in
    ''' loadNumberArray and as the index into mShaft.Loads. The rows are appended in a fixed order:
    ''' load number, element number, distance, two radial forces, two bending moments, axial force
    ''' and torque. The last SetItem argument numbers them 1 to 9, so reordering the calls changes
    ''' which row carries which tag.
    ''' </summary>
    Private Sub buildLoads(ByVal mLoadNumber As Short)

        Dim n As Short
        Dim hItem As Object
        Dim lngTextColor As Integer
        ' Set to Nothing at declaration so the Finally block can clear it even when attaching
        ' fails.
        Dim App As SolidEdge.Framework.Interop.Application = Nothing
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            Dim strCell As Object 'Cell text
            Dim SECellType As Integer
            Dim hImage As Object
            Dim lLoadIndex As Short
            ' GetObject with no path attaches to an already running Solid Edge; its active
            ' document supplies the unit formatting used by the value rows below.
            App = GetObject(, "SolidEdge.Application")
            objDoc = App.ActiveDocument

            'Setting the window
            SELLoads.BestFitAllColumns()
            SELLoads.SingleRowSelection = True      ' Single row selection enabled

            'Delete columns if there are any.  This will allow the customer to clear
            'all the orginal values if they want to.
            SELLoads.DeleteAllColumns()

            lngTextColor = 8

            ' hCol is kept at form level; every value below goes into hCol(2), while the row
            ' captions are passed to InsertItem.
            hCol(1) = SELLoads.InsertColumn(0, SELLoads_Header1, 8198, LoadsHeader1_Width, 0, 0, 0, lngTextColor, hImage)

            lngTextColor = 0
            'Insert the second column
            hCol(2) = SELLoads.InsertColumn(1, SELLoads_Header2, 8198, LoadsHeader2_Width, 0, 0, 0, lngTextColor, hImage)

            lngTextColor = 8

            'Delete Items if there are any.
            SELLoads.DeleteAllItems()
            ' lLoadIndex picks the entry shown as selected in row 1. When lTagForLoad is 1 the
            ' stored SelectedLoadIndex is reused; otherwise it is found by matching mLoadNumber in
            ' loadNumberArray and stored back. If nothing matches it stays 0, so the first entry
            ' is shown.
            lLoadIndex = 0
            If lTagForLoad = 1 Then
                lLoadIndex = mShaft.SelectedLoadIndex
            Else
                ' Example: loadNumberArray holds "1", "2", "3" and mLoadNumber is 2; Val("2")
                ' matches at n = 1, so SelectedLoadIndex becomes 1.
                For n = 0 To mShaft.LoadCount - 1
                    If mLoadNumber = Val(loadNumberArray(n)) Then
                        lLoadIndex = n
                        mShaft.SelectedLoadIndex = lLoadIndex
                        Exit For
                    End If
                Next
            End If

            ' Each row is appended last, so the order of these InsertItem calls is the row order
            ' on screen.
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            SECellType = 6157
            'Populate the first row.
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, loadNumberArray, 0, 0, "", 0, 0, 2, CInt(lLoadIndex), 1)


            'The element number for each load
            lLoadIndex = 0
            ' This is the same lookup for the element row. The lTagForLoad = 1 pass also moves the
            ' flag to 2, after both lookups have read it, so the load and element rows see the
            ' same flag and later calls fall through to searching.
            If lTagForLoad = 1 Then
                lLoadIndex = mShaft.LoadElementIndex
                lTagForLoad = 2

            Else
                ' Searches elementNumberArray for the load's ElementNumber up to mShaft.Count
                ' entries; with no match the index stays 0.
                For n = 0 To mShaft.Count - 1
                    If mShaft.Loads(mLoadNumber).ElementNumber = Convert.ToInt32(elementNumberArray(n)) Then
                        lLoadIndex = n
                        mShaft.LoadElementIndex = lLoadIndex
                        Exit For
                    End If
                Next
            End If
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            'Populate the second row.
            SECellType = 6157
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, elementNumberArray, 0, 0, "", 0, 0, 2, CInt(lLoadIndex), 2)


            ' Distance and torque pass the model's precision to FormatUnit, while the three force
            ' rows use FormatUnit's own default precision.
            strCell = objDoc.UnitsOfMeasure.FormatUnit(1, mShaft.Loads(mLoadNumber).loadDistance, mShaft.UOM.LengthPrecision)
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            'Populate the third row.
            SECellType = 2061

            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, strCell, 0, 0, "", 0, 0, 1, 0, 3)

            strCell = objDoc.UnitsOfMeasure.FormatUnit(26, mShaft.Loads(mLoadNumber).RadialForce_XYPlane)
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)


            'Populate the fourth row.
            SECellType = 2061
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, strCell, 0, 0, "", 0, 0, 1, 0, 4)
            strCell = objDoc.UnitsOfMeasure.FormatUnit(26, mShaft.Loads(mLoadNumber).RadialForce_XZPlane)

            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            'Populate the fifth row.
            SECellType = 2061
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, strCell, 0, 0, "", 0, 0, 1, 0, 5)

            ' Bending moments bypass UnitsOfMeasure: the number comes from
            ' GetStringForDecimalNumber plus the fixed strUnit_Nm suffix, so these rows do not
            ' follow the document's unit settings.
            strCell = GetStringForDecimalNumber(mShaft.Loads(mLoadNumber).BendingMoment_XYPlane) & " " & strUnit_Nm
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            'Populate the sixth row.
            SECellType = 2061
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, strCell, 0, 0, "", 0, 0, 1, 0, 6)


            strCell = GetStringForDecimalNumber(mShaft.Loads(mLoadNumber).BendingMoment_XZPlane) & " " & strUnit_Nm
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            'Populate the seventh row.
            SECellType = 2061
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, strCell, 0, 0, "", 0, 0, 1, 0, 7)


            strCell = objDoc.UnitsOfMeasure.FormatUnit(26, mShaft.Loads(mLoadNumber).AxialForce)
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            'Populate the eighth row.
            SECellType = 2061
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, strCell, 0, 0, "", 0, 0, 1, 0, 8)

            strCell = objDoc.UnitsOfMeasure.FormatUnit(59, mShaft.Loads(mLoadNumber).Torque, mShaft.UOM.TorquePrecision)
            hItem = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELLVI_LAST, 1, SELLoads_Row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            'Populate the ninth row.
            SECellType = 2061
            SELLoads.SetItem(hItem, hCol(2), SECellType, 0, 0, strCell, 0, 0, "", 0, 0, 1, 0, 9)

        Catch ex As Exception
            ' The generic message appears only when Solid Edge alerts are on; rows inserted before
            ' the failure are left in the grid.
            If App.DisplayAlerts = True Then MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        Finally
            'Setting the window
            SELLoads.BestFitAllColumns()
            SELLoads.SingleRowSelection = True      ' Single row selection enabled
            SELLoads.SetDirtyCellFontType(1)
            objDoc = Nothing
            App = Nothing
        End Try

    End Sub

    'Check and set if the Section Number is starting from Left or Right.
    Private Sub checkFeatureSide(ByVal mSectionNumber As Short)
        Dim eStyleType As ShaftsSections.SectionTypes
        Try
            ' Both side options are enabled first so that leaving a simple or cone section turns
            ' them back on; only those two types disable the side choice. Any exception is
            ' swallowed, which leaves both options enabled.
            optFeatureLeft.Enabled = True
            optFeatureRight.Enabled = True

            eStyleType = mShaft.Section(mSectionNumber).SectionType
            Select Case eStyleType

                Case ShaftsSections.SectionTypes.shaftSimple, ShaftsSections.SectionTypes.shaftcone
                    optFeatureLeft.Enabled = False
                    optFeatureRight.Enabled = False

            End Select
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Applies one edited SELShaftParameters cell to the section named in cboSection. The cell's
    ''' image value selects the property: 1 is section type, 2 is diameter, 3 is length, and any
    ''' other value goes to the handler for the current section type. Both the normal exit and
    ''' ErrHandler redraw the grid from the model.
    ''' </summary>
    Private Sub LetShaftParameters(ByVal hItem As Object, ByVal hColumn As Object)

        'Sub performes the following task:
        '1. Update the following Parameters based on the Cell value changed by the user and validate
        'Section Type
        'Diameter
        'Length
        'Section feature parameters

        'Setting the updated selected section number from the dropdown list.

        On Error GoTo ErrHandler

        Dim ls As Short

        ' These initializers run after On Error, so a failure to attach to Solid Edge also jumps
        ' to ErrHandler.
        Dim App As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = App.ActiveDocument


        Dim strCell As Object 'Cell text
        Dim SECellStyle As Object
        Dim hValue As Object
        Dim hImage As Object

        Dim sSection As Short

        ' Val reads the leading number of the combo text, so text that is not numeric gives
        ' section 0.
        sSection = CShort(Val(cboSection.Text))
        ' GetItem fills strCell with the cell text, hImage with the id that identifies the
        ' parameter, and hValue with the chosen value; all are returned through ByRef arguments.
        SELShaftParameters.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, SECellStyle, , strCell, , hImage, , , , , , hValue)

        Select Case Convert.ToInt32(Convert.ToString(hImage))
            Case 1

                ' Value 3 is the type whose failure messages are the locknut ones, and it needs a
                ' side check before CountLocknutFeatures decides.
                If Convert.ToInt32(hValue) = 3 Then

                    ' A negative count drops the section back to simple; 0 checks the left option
                    ' and any positive count checks the right one before the feature check runs.
                    ls = CountLeftRightLocknut(mShaft.Section(sSection).FeatureSide)

                    If ls < 0 Then
                        mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftSimple
                    Else
                        If ls = 0 Then
                            optFeatureLeft.Checked = True
                        Else
                            optFeatureRight.Checked = True
                        End If

                        If CountLocknutFeatures(CShort(Val(hValue)), mShaft.Section(sSection).FeatureSide) Then
                            mShaft.Section(sSection).SectionType = CInt(Val(hValue))
                        Else
                            mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftSimple
                        End If
                    End If
                Else
                    ' For the other types, CountFeatures decides whether the change is allowed. On
                    ' refusal a message is chosen by the requested value (none for 0), and the
                    ' section reverts to simple either way.
                    If CountFeatures(CShort(Val(hValue))) Then
                        mShaft.Section(sSection).SectionType = CInt(Val(hValue))
                    Else
                        Select Case Val(hValue)
                            Case 0
                            Case 1
                                MsgBox(errRingGroove, vbCritical, ComponentTitle)
                            Case 2
                                MsgBox(errKeyway, vbCritical, ComponentTitle)
                            Case 3
                                If optFeatureLeft.Checked Then
                                    MsgBox(errLocknutLeft, vbCritical, ComponentTitle)
                                Else
                                    MsgBox(errLocknutRight, vbCritical, ComponentTitle)
                                End If
                        End Select

                        mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftSimple
                    End If
                End If

                ' Call the setDefault values to populate the default value
                'based on the selection of the section
                Call setDefaultValuesForSections(sSection)

                Call displayFeatureImage(sSection)

            Case 2 ' DIAMETER
                'If we get this value , we need convert back to actual cell unit
                mShaft.Section(sSection).Diameter = CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                '------------------------------------------------------------------------------------------
                'If the type of the Section is keyway then validate the keyway depth and width with the diameter.


                If mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftKeyway Then
                    ' When the diameter changes, keyway sizes that fail validation reset to 30% of
                    ' it; for example, a diameter of 20 gives a depth and width of 6.
                    If Not validate_KeywayDepth(sSection, mShaft.Section(sSection).KeywayDepth) Then
                        mShaft.Section(sSection).KeywayDepth = mShaft.Section(sSection).Diameter * 0.3
                    End If
                    If Not validate_KeywayWidth(sSection, mShaft.Section(sSection).KeywayWidth) Then
                        mShaft.Section(sSection).KeywayWidth = mShaft.Section(sSection).Diameter * 0.3
                    End If
                End If

                'If the type of the Section is ring groove then validate the ring groove diameter with the diameter.

                If mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftRingGroove Then
                    ' The groove diameter must stay below the shaft diameter. Example: diameter 40
                    ' with groove 42 resets the groove to 36.
                    If mShaft.Section(sSection).GrooveDiameter >= mShaft.Section(sSection).Diameter Then
                        mShaft.Section(sSection).GrooveDiameter = mShaft.Section(sSection).Diameter * 0.9
                    End If
                End If

                'If the type of the Section is locknut then validate the groove width and groove depth.
                If mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove Then
                    ' Locknut groove depth and width are reset to 30% of the diameter only when
                    ' they exceed it; equal values are kept.
                    If mShaft.Section(sSection).GrooveDepth > mShaft.Section(sSection).Diameter Then
                        mShaft.Section(sSection).GrooveDepth = mShaft.Section(sSection).Diameter * 0.3
                    End If

                    If mShaft.Section(sSection).GrooveWidth > mShaft.Section(sSection).Diameter Then
                        mShaft.Section(sSection).GrooveWidth = mShaft.Section(sSection).Diameter * 0.3
                    End If
                End If

                '----------------------------------------------------------------------------------------

            Case 3  ' LENGTH
                mShaft.Section(sSection).Length = CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))

                'Validate the supports and loads location with the section length
                '----------------------------------------------------------------------------------
                Dim lSection As Short
                Dim lSectionNumber As Short
                ' Supports and loads are numbered from 1. Each one whose distance exceeds the
                ' length of its own element is clamped to that length and its grid rebuilt,
                ' whether or not that element is the edited section. The Loads grid therefore ends
                ' up showing the last clamped load.
                For lSection = 1 To mShaft.SupportCount

                    lSectionNumber = mShaft.Supports(lSection).ElementNumber
                    'Validate the support distance with the section length

                    If mShaft.Supports(lSection).SupportDistance > mShaft.Section(lSectionNumber).Length Then
                        mShaft.Supports(lSection).SupportDistance = mShaft.Section(lSectionNumber).Length
                        Call buildSupports(lSection)
                    End If

                Next
                For lSection = 1 To mShaft.LoadCount
                    lSectionNumber = mShaft.Loads(lSection).ElementNumber
                    'Validate the Load distance with the section length

                    If mShaft.Loads(lSection).loadDistance > mShaft.Section(lSectionNumber).Length Then
                        mShaft.Loads(lSection).loadDistance = mShaft.Section(lSectionNumber).Length
                        Call buildLoads(lSection)
                    End If

                Next

                '----------------------------------------------------------------------------------
                If mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftRingGroove Then
                    Dim lActiveLength As Double

                    'Calculating the Active length
                    lActiveLength = mShaft.Section(sSection).Length - (mShaft.Section(sSection).GrooveWidth + mShaft.Section(sSection).LengthN)
                    If lActiveLength > 0 Then
                        mShaft.Section(sSection).ActiveLength = lActiveLength
                    Else
                        'setting the default values for active length LengthN and groove width when OLD ACTIVE LENGTH is <= 0
                        mShaft.Section(sSection).LengthN = mShaft.Section(sSection).Length * 0.05
                        mShaft.Section(sSection).GrooveWidth = mShaft.Section(sSection).Length * 0.05
                        mShaft.Section(sSection).ActiveLength = mShaft.Section(sSection).Length - (mShaft.Section(sSection).GrooveWidth + mShaft.Section(sSection).LengthN)
                    End If
                End If
                'Validate the keyway parameters with the length
                '-----------------------------------------------------------------------------------
                If mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftKeyway Then


                    ' If the keyway no longer fits, its length becomes 50% of the section and its
                    ' edge distance 20%, and an invalid width becomes 90% of the new keyway
                    ' length. For a section of 100 that gives 50, 20 and 45.
                    If validate_KeywayLength(sSection, mShaft.Section(sSection).DistanceFromEdge, mShaft.Section(sSection).KeywayLength) = False Then
                        mShaft.Section(sSection).KeywayLength = mShaft.Section(sSection).Length * 0.5
                        mShaft.Section(sSection).DistanceFromEdge = mShaft.Section(sSection).Length * 0.2
                        If Not validate_KeywayWidthLength(sSection, mShaft.Section(sSection).KeywayWidth) Then
                            mShaft.Section(sSection).KeywayWidth = mShaft.Section(sSection).KeywayLength * 0.9
                        End If
                    End If

                End If
                'Validate Locknut properties with length
                If mShaft.Section(sSection).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove Then

                    ' Example: length 30 with active groove length 30 becomes 15, a thread length
                    ' of 20 is cut to 13.5, and the active length is then recomputed as 15. The
                    ' recomputation runs on every length edit.
                    If mShaft.Section(sSection).ActiveGrooveLength >= mShaft.Section(sSection).Length Then
                        mShaft.Section(sSection).ActiveGrooveLength = mShaft.Section(sSection).Length * 0.5
                        If mShaft.Section(sSection).ThreadLength > mShaft.Section(sSection).ActiveGrooveLength Then
                            mShaft.Section(sSection).ThreadLength = mShaft.Section(sSection).ActiveGrooveLength * 0.9

                        End If
                    End If
                    mShaft.Section(sSection).ActiveLength = mShaft.Section(sSection).Length - mShaft.Section(sSection).ActiveGrooveLength

                End If


                '-----------------------------------------
            Case Else
                ' Cells other than type, diameter and length go to the handler for the section's
                ' current type along with the cell id and text; simple sections have no such
                ' cells, so nothing changes.
                Select Case mShaft.Section(sSection).SectionType


                    Case ShaftsSections.SectionTypes.shaftSimple


                    Case ShaftsSections.SectionTypes.shaftRingGroove
                        Call LetRingGrooveParameters(sSection, hImage, strCell)

                    Case ShaftsSections.SectionTypes.shaftKeyway
                        Call LetKeywayParameters(sSection, hImage, strCell)
                    Case ShaftsSections.SectionTypes.shaftLocknutGroove
                        Call LetLocknutParameters(sSection, hImage, strCell)


                    Case ShaftsSections.SectionTypes.shaftcone

                        Call LetConeParameters(sSection, hImage, strCell)

                End Select
        End Select

        'Setting the shaft Parameters.
        objDoc = Nothing
        App = Nothing
        ' The grid is redrawn from the model after every edit, so rejected entries disappear from
        ' view.
        Call buildShaftParameters(sSection)
        Exit Sub
' Any runtime error after On Error lands here. Assignments made to mShaft before the failure stay
' in the model.
ErrHandler:
        MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        ' The grid shows the values kept, not the text that failed.
        Call buildShaftParameters(sSection)
    End Sub

    ''' <summary>
    ''' Applies a ring-groove cell (id 4 LengthN, 5 groove width, 6 groove diameter, 7 active
    ''' length) to the section. Entries for ids 4 and 5 are kept only when shorter than the section
    ''' and accepted by validate_MN; other entries are dropped with no message here, and the
    ''' caller's grid rebuild hides them.
    ''' </summary>
    Private Sub LetRingGrooveParameters(ByVal sectionNumber As Short, ByVal cellID As Object, ByVal strCell As Object)

        'Sub is update and validate the following Ring parameters for the section
        'Length of N
        'Groove Width
        'Groove Min Diameter
        'Active Length


        Dim App As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = App.ActiveDocument



        Select Case Convert.ToInt32(Convert.ToString(cellID))

            Case 4

                ' Example: for a section length of 50, an entry of 60 is ignored.
                If (mShaft.Section(sectionNumber).Length) > objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)) Then

                    If validate_MN(sectionNumber, mShaft.Section(sectionNumber).GrooveWidth, CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))) Then

                        mShaft.Section(sectionNumber).LengthN = CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))

                    End If
                End If
                'Let the user enter the groove width value
            Case 5
                If (mShaft.Section(sectionNumber).Length) > objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)) Then

                    ' validate_MN takes the groove width before LengthN, matching the order used
                    ' in case 4.
                    If validate_MN((sectionNumber), objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)), Convert.ToString(mShaft.Section(sectionNumber).LengthN)) Then

                        mShaft.Section(sectionNumber).GrooveWidth = CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))

                    End If
                End If

            Case 6
                'Groove Diameter
                ' Let the user enter the groove diameter value

                If validate_RingGrooveDiameter(sectionNumber, CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))) Then
                    mShaft.Section(sectionNumber).GrooveDiameter = CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))

                End If
            ' The active length is stored without the length comparison that cases 4 and 5 apply.
            Case 7
                ' Active length
                mShaft.Section(sectionNumber).ActiveLength = CDbl(objDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))

        End Select

        ' Runs for every cell id, including ids not matched above, using the values now in the
        ' model; its return value is not used.
        validate_RingGrooveParameters((sectionNumber), mShaft.Section(sectionNumber).LengthN, mShaft.Section(sectionNumber).GrooveWidth, mShaft.Section(sectionNumber).ActiveLength)

        ' Releases the COM references taken at the start.
        objDoc = Nothing
        App = Nothing

    End Sub

End Class
End Namespace
