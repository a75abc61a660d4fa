' Handles edits made in the segment settings grid of the cam form, and loads the form's localized
' text. CollectSegmentSettings reads the edited cell and uses the row's interaction type to pick
' which property of segment mSegmentIndex in the Cam array changes. It keeps neighbouring segments
' consistent: they share lift and angle boundaries, and at most one segment is a dwell. It then
' writes the accepted or previous value back through the active Solid Edge document's unit
' formatting, and finally calls buildSegSettings. MapStrings reads numbered resource entries in a
' fixed order into captions, grid label fields, profile and material name arrays and error
' messages, and flags a failure through loadStatus. The profileStr names it loads are the list the
' profile cell shows when CollectSegmentSettings rewrites it.
Option Strict Off
Option Explicit On

Imports AxSELISTCTRLXLib
Imports SELISTCTRLXLib

Namespace Cam
Partial Friend Class frmCams32
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' Applies one edited cell of SELSegmentSettings to segment mSegmentIndex (the cases handle
    ''' indices 1 to 3). The row's interaction type picks the case: 1 profile, 2 starting angle, 3
    ''' ending angle, 4 initial lift, 5 final lift, 6 radius, 7 step. Each case writes back the
    ''' value now held in Cam, so a refused entry simply reappears as the old value.
    ''' buildSegSettings runs for the segment whichever case applied.
    ''' </summary>
    Private Sub CollectSegmentSettings(ByVal hItem As Object, ByVal hColumn As Object, ByVal mSegmentIndex As Short)

        ' regionalValue receives the cell's typed text, which cases 2 to 6 parse. localValue
        ' receives the chosen list value, which case 1 compares with CamProfileTypes.
        ' interactionType receives the row tag that selects the case.
        Dim regionalValue As Object, localValue As Object, localRegionalValue As Object, interactionType As Object
        ' LValue stays 0 unless a case-1 rule refuses the new profile; 1 means the old profile is
        ' kept.
        Dim LValue As Short

' From here every runtime error is skipped and execution continues with the next statement, so
' nothing is raised to the caller and buildSegSettings is still reached.
On Error Resume Next
        ' Holds the six step choices that case 7 fills and passes as the list of the step cell.
        Dim InputArray(5) As Object
        Dim iStepIndex As Integer
        ' Holds the segment's profile from before the edit, so case 1 can react to the profile
        ' being left.
        Dim ProfileVerifiy As Object = New Object
        ' Loop counter for case 7; it ends at 6 when no choice matches.
        Dim temp As Short
        Dim app As SolidEdge.Framework.Interop.Application
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        app = GetObject(, "SolidEdge.Application")        'Get the Solid Edge application object
        ' The active document supplies UnitsOfMeasure, which converts between the text shown in
        ' the grid and the stored values.
        objDoc = app.ActiveDocument
        SELSegmentSettings.SingleRowSelection = True
        SELSegmentSettings.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, localRegionalValue, , regionalValue, , interactionType, , , , , , localValue)
        ' The row tag arrives as an Object and is turned into an integer through its string form.
        ' Each SetItem below stores its own case number as the last argument, so later edits of
        ' that row are routed back to the same case.
        Select Case Convert.ToInt32(Convert.ToString(interactionType))
            Case 1
                ProfileVerifiy = Cam(mSegmentIndex).Profiles
                ' A change away from profile 11 on segment 3 is never accepted.
                If mSegmentIndex = 3 And ProfileVerifiy = 11 Then
                    LValue = 1
                End If
                ' Only one segment may be a dwell, so a dwell is refused when one of the other two
                ' segments already is one.
                If localValue = CamSegments.CamProfileTypes.camtDwell Then
                    Select Case mSegmentIndex
                        Case 1
                            If Cam(2).Profiles = CamSegments.CamProfileTypes.camtDwell Or Cam(3).Profiles = CamSegments.CamProfileTypes.camtDwell Then LValue = 1
                        Case 2
                            If Cam(1).Profiles = CamSegments.CamProfileTypes.camtDwell Or Cam(3).Profiles = CamSegments.CamProfileTypes.camtDwell Then LValue = 1
                        Case 3
                            If Cam(1).Profiles = CamSegments.CamProfileTypes.camtDwell Or Cam(2).Profiles = CamSegments.CamProfileTypes.camtDwell Then LValue = 1
                            ' Segment 3 also cannot become a dwell while segment 2 ends at a lift
                            ' other than zero and neither earlier segment dwells.
                            If Cam(1).Profiles <> CamSegments.CamProfileTypes.camtDwell And Cam(2).Profiles <> CamSegments.CamProfileTypes.camtDwell Then
                                If Cam(2).FinalLift <> 0 Then LValue = 1
                            End If
                    End Select
                End If
                If LValue = 0 Then
                    Cam(mSegmentIndex).Profiles = localValue
                    ' A dwell keeps its lift constant, so its final lift copies the initial lift
                    ' and is handed on as the next segment's start.
                    If localValue = CamSegments.CamProfileTypes.camtDwell Then
                        Cam(mSegmentIndex).FinalLift = Cam(mSegmentIndex).InitialLift
                        Cam(mSegmentIndex + 1).InitialLift = Cam(mSegmentIndex).FinalLift
                    ElseIf ProfileVerifiy = 11 Then
                        If mSegmentIndex <> 3 Then
                            Cam(mSegmentIndex).FinalLift = Cam(CShort(mSegmentIndex + 1)).FinalLift / 2
                            Cam(mSegmentIndex + 1).InitialLift = Cam(mSegmentIndex).FinalLift
                        End If
                    End If
                End If
                ' Rewrites the profile cell as a list of profileStr names with the current profile
                ' selected; that is the old profile if LValue refused the change.
                hColumn = CType(4100, SELISTCTRLXLib.SELVItemMask)
                SELSegmentSettings.SetItem(hItem, 1, hColumn, , , profileStr, , , "", 0, 0, , CInt(Cam(mSegmentIndex).Profiles), 1)

            Case 2
                ' The starting angle is accepted as typed. Unit type 2 is paired with the angle
                ' precision here, and type 1 with the length precision in the lift and radius
                ' cases.
                Cam(mSegmentIndex).StartingAngle = objDoc.UnitsOfMeasure.ParseUnit(2, Convert.ToString(regionalValue))
                SELSegmentSettings.SetItem(hItem, 1, 5, , , objDoc.UnitsOfMeasure.FormatUnit(2, Cam(mSegmentIndex).StartingAngle, Cam.UOM.AnglePrecision), , , "", 0, 0, , 0, 2)
            Case 3
                ' Segment 3's end has no later segment to bound it.
                If mSegmentIndex = 3 Then
                    Cam(mSegmentIndex).EndingAngle = objDoc.UnitsOfMeasure.ParseUnit(2, Convert.ToString(regionalValue))
                Else
                    ' Other segments may end only at or before the next segment's end, and the
                    ' next segment then starts where this one ends. In parsed units: with
                    ' Cam(2).EndingAngle at 240, typing 200 for segment 1 sets both
                    ' Cam(1).EndingAngle and Cam(2).StartingAngle to 200, while 260 is ignored and
                    ' the old value is shown again.
                    If Cam(mSegmentIndex + 1).EndingAngle >= objDoc.UnitsOfMeasure.ParseUnit(2, Convert.ToString(regionalValue)) Then
                        Cam(mSegmentIndex).EndingAngle = objDoc.UnitsOfMeasure.ParseUnit(2, Convert.ToString(regionalValue))
                        Cam(mSegmentIndex + 1).StartingAngle = Cam(mSegmentIndex).EndingAngle
                    End If
                End If
                SELSegmentSettings.SetItem(hItem, 1, 5, , , objDoc.UnitsOfMeasure.FormatUnit(2, Cam(mSegmentIndex).EndingAngle, Cam.UOM.AnglePrecision), , , "", 0, 0, , 0, 3)
            Case 4

                ' The initial lift is stored as typed, with no range check and no change to the
                ' previous segment's final lift.
                Cam(mSegmentIndex).InitialLift = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue))
                SELSegmentSettings.SetItem(hItem, 1, 5, , , objDoc.UnitsOfMeasure.FormatUnit(1, Cam(mSegmentIndex).InitialLift, Cam.UOM.LengthPrecision), , , "", 0, 0, , 0, 4)


            Case 5
                ' Values below 0 or above the segment's radius from case 6 change nothing; the
                ' empty branch lets the old final lift be written back.
                If objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue)) < 0 Or objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue)) > Cam(mSegmentIndex).MaxRequiredLiftInput Then
                ElseIf Cam(mSegmentIndex).Profiles = CamSegments.CamProfileTypes.camtDwell Then
                    ' A dwell ignores the typed value and keeps its final lift equal to its
                    ' initial lift.
                    Cam(mSegmentIndex).FinalLift = Cam(mSegmentIndex).InitialLift
                ElseIf mSegmentIndex = 3 Then
                    ' Segment 3 has no following segment, so its value is stored without being
                    ' passed on.
                    Cam(mSegmentIndex).FinalLift = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue))
                ElseIf objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue)) <> Cam(mSegmentIndex).InitialLift Then
                    'This makes seer always follower dwell at last segment, if final lift of that segment = initial lift of that segment itself (problem encountered in case of decreasing / inceasing profile)
                    If mSegmentIndex + 1 = 3 Then
                        ' This branch handles segment 2. Cam(3).InitialLift is tested before it is
                        ' overwritten, so segment 3 is switched to simple harmonic only when it
                        ' was starting from zero lift.
                        Cam(mSegmentIndex).FinalLift = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue))
                        If Cam(mSegmentIndex + 1).InitialLift = 0 Then Cam(mSegmentIndex + 1).Profiles = CamSegments.CamProfileTypes.camtSimpleHormonic

                        Cam(mSegmentIndex + 1).InitialLift = Cam(mSegmentIndex).FinalLift
                    Else
                        ' This branch handles segment 1: the new final lift becomes segment 2's
                        ' start, and segment 2's profile follows. Example with Cam(1).InitialLift
                        ' = 0, Cam(2).FinalLift = 20 and Cam(2) a dwell: typing 15 makes Cam(2)
                        ' run from 15 to 20 and turns it simple harmonic, while typing 20 makes
                        ' Cam(2) a dwell from 20 to 20.
                        Cam(mSegmentIndex).FinalLift = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue))
                        Cam(mSegmentIndex + 1).InitialLift = Cam(mSegmentIndex).FinalLift
                        If Cam(mSegmentIndex + 1).InitialLift = Cam(mSegmentIndex + 1).FinalLift Then
                            Cam(mSegmentIndex + 1).Profiles = CamSegments.CamProfileTypes.camtDwell
                        ElseIf Cam(mSegmentIndex + 1).Profiles = CamSegments.CamProfileTypes.camtDwell Then
                            Cam(mSegmentIndex + 1).Profiles = CamSegments.CamProfileTypes.camtSimpleHormonic
                        End If
                    End If
                End If
                ' Applies after any branch: whenever segment 2 ends at zero lift, segment 3 is
                ' forced to a dwell.
                If mSegmentIndex = 2 And Cam(2).FinalLift = 0 Then
                    Cam(3).Profiles = CamSegments.CamProfileTypes.camtDwell
                End If
                SELSegmentSettings.SetItem(hItem, 1, 5, , , objDoc.UnitsOfMeasure.FormatUnit(1, Cam(mSegmentIndex).FinalLift, Cam.UOM.LengthPrecision), , , "", 0, 0, , 0, 5)

            ' The radius is accepted only if it is not below the final lift of segments 1 and 2,
            ' so the upper bound used by case 5 never falls under an existing lift. With final
            ' lifts of 15 and 20, typing 18 is refused and 25 is kept.
            Case 6
                'Radius
                If Cam(1).FinalLift <= objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue)) And Cam(2).FinalLift <= objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue)) Then
                    Cam(mSegmentIndex).MaxRequiredLiftInput = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(regionalValue))
                    ' A radius entered on segment 1 is copied to segments 2 and 3; a radius
                    ' entered on another segment stays local to it.
                    If mSegmentIndex = 1 Then
                        Cam(2).MaxRequiredLiftInput = Cam(1).MaxRequiredLiftInput
                        Cam(3).MaxRequiredLiftInput = Cam(1).MaxRequiredLiftInput
                    End If
                End If
                SELSegmentSettings.SetItem(hItem, 1, 5, , , objDoc.UnitsOfMeasure.FormatUnit(1, Cam(mSegmentIndex).MaxRequiredLiftInput, Cam.UOM.LengthPrecision), , , "", 0, 0, , 0, 6)


            Case 7
                ' The validated step replaces the stored one; Get_ValidLocalValue receives the
                ' current step as text along with the typed entry.
                Cam(mSegmentIndex).Step_Renamed = CShort(regionalObj.Get_ValidLocalValue(CStr(Cam(mSegmentIndex).Step_Renamed), Convert.ToString(regionalValue(localValue)), ""))
                iStepIndex = 0


                iStepIndex = Cam(mSegmentIndex).Step_Renamed
                InputArray(0) = 72
                InputArray(1) = 120
                InputArray(2) = 180
                InputArray(3) = 360
                InputArray(4) = 540
                InputArray(5) = 720

                ' Finds the step's position among the six choices, so 180 gives index 2. A step
                ' not in the list leaves temp at 6, and the next line falls back to index 0, the
                ' 72 choice.
                For temp = 0 To 5
                    If Cam(mSegmentIndex).Step_Renamed = InputArray(temp) Then
                        iStepIndex = temp
                        Exit For
                    End If
                Next temp
                If temp > 5 Then iStepIndex = 0
                ' Runs the validation again with the step now stored. When it returns that same
                ' step, the cell is not rewritten and control goes straight to buildSegSettings.
                If regionalObj.Get_ValidLocalValue(CStr(Cam(mSegmentIndex).Step_Renamed), Convert.ToString(regionalValue(localValue)), "") = Cam(mSegmentIndex).Step_Renamed Then Exit Select
                ' Otherwise the step cell is rebuilt as a list of InputArray with iStepIndex
                ' selected.
                hColumn = CType(6149, SELISTCTRLXLib.SELVItemMask)
                SELSegmentSettings.SetItem(hItem, 1, hColumn, , , InputArray, , , "", 0, 0, 3, iStepIndex, 7)
        End Select
        ' Reached for every interaction type, including values that match no case, after Cam has
        ' been updated.
        buildSegSettings(mSegmentIndex)
        ' Releases the late-bound cell values and the Solid Edge references held for this call.
        regionalValue = Nothing
        localValue = Nothing
        localRegionalValue = Nothing
        interactionType = Nothing
        app = Nothing
        objDoc = Nothing
    End Sub


    ' Name: MapStrings
    ' Description:
    '    Map the string used in our program to a specific language by
    '    reading from a resource file or settings in the database.
    '****************************************************************************
    Private Sub MapStrings()
        ' count is the 1-based number of the entry read next, and every assignment below depends
        ' on its position. Adding or removing one entry in Cams.drx therefore shifts every later
        ' field. For instance, Me.Text is entry 3, profileStr(0) to (11) are entries 58 to 69, and
        ' DensityCaption is entry 112.
        Dim count As Integer
        ' Handle passed to ReadResourceString and then to each LoadResourceString call.
        Dim HResource As Long
        ' Opens the Cams.drx resource of DTSEERV19 through the SEER resource class.
        Dim localregional As SEERCommon.SEERResourceClass = New SEERCommon.SEERResourceClass("DTSEERV19", "Cams.drx")
        Try
            ' A missing resource object, or an empty font name in entry 1, is turned into an
            ' exception so the Catch below reports a failed load.
            If IsNothing(localregional) Then
                Throw New System.Exception
            End If
            localregional.ReadResourceString(HResource)
            count = 1
            Font_Name = localregional.LoadResourceString(HResource, count)
            If Font_Name = "" Then
                Throw New System.Exception
            End If
            count = count + 1
            ' Entry 2 is the font size. A numeric entry is converted to the local decimal form
            ' before Convert.ToSingle; anything else gives 8.
            If IsNumeric(localregional.LoadResourceString(HResource, count)) Then
                Font_Size = Convert.ToSingle(regionalObj.Convert_DecimalNumToLocalisedDecimalNum(localregional.LoadResourceString(HResource, count)))
            Else
                Font_Size = 8.0!
            End If
            ' Sizes are rounded to whole points with Math.Round's default rounding to even, so 8.5
            ' gives 8 and 9.5 gives 10.
            Font_Size = Math.Round(Font_Size)
            Dim newFont As System.Drawing.Font = New System.Drawing.Font(Font_Name, Font_Size)
            ' Setting the form font also changes any control that doesn't set its own font.
            Me.Font = newFont
            count = count + 1
            Me.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            TabPage1.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            TabPage2.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            btnCalculate.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            btnCreate.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            btnCancel.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ' Entry 9 fills both btnHelpCaption and the help button's text.
            btnHelpCaption = localregional.LoadResourceString(HResource, count)
            btnHelp.Text = localregional.LoadResourceString(HResource, count)
            btnHelpCaption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            btnSetMaterial.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            frmCamParameter.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ' Grid headers and row labels are only stored in fields here; this method sets no grid
            ' cells.
            SELCamParameters_header1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_header2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_header3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row4 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row5 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row6 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row7 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            frmCamLoads.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_header1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_header2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_header3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_row1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_row2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_row3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            frmGraphOptions.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            chkDisplacement.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            chkVelocity.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            chkAcceleration.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            chkJerk.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            lblSegment.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            frmSegmentSettings.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_header1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_header2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_header3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_row1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_row2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_row3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_row4 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_row5 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_row6 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELSegSettings_row7 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            frmMaxValResults.Text = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_header1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_header2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_header3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row4 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row5 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row6 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row7 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row8 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ' Entries 58 to 69 give the twelve profile names, indexed 0 to 11, which case 1 of
            ' CollectSegmentSettings shows as the profile list.
            profileStr(0) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(1) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(2) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(3) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(4) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(5) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(6) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(7) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(8) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(9) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(10) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            profileStr(11) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row6_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row7_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_row1_unit = localregional.LoadResourceString(HResource, count)
            ' Two result units reuse the unit of loads row 1 instead of having entries of their
            ' own.
            SELMaxValResults_row6_unit = SELCamLoads_row1_unit
            SELMaxValResults_row7_unit = SELCamLoads_row1_unit
            count = count + 1
            SELCamLoads_row2_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamLoads_row3_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row2_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row3_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row4_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row8_unit = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ErrString1 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ErrString2 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ErrString3 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ErrString4 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row8 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELCamParameters_row9 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ' Material names 1 to 8 come from entries 85 to 92; name 0 comes later, from entry
            ' 102.
            ArrayMaterial(1) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ArrayMaterial(2) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ArrayMaterial(3) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ArrayMaterial(4) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ArrayMaterial(5) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ArrayMaterial(6) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ArrayMaterial(7) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ArrayMaterial(8) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            materialFormCaption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            allowedSPecificPressureCaption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            frame1Caption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            lblMaterial1Caption = localregional.LoadResourceString(HResource, count)
            ' Entry 96 fills both material labels; the two elasticity labels and the two Poisson
            ' ratio labels likewise share one entry per pair.
            lblMaterial2Caption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            lblModOfElasticity1Caption = localregional.LoadResourceString(HResource, count)
            lblModOfElasticity2Caption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            lblPoisRatio1Caption = localregional.LoadResourceString(HResource, count)
            lblPoisRatio2Caption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            frame2Caption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            btnOkCaption = localregional.LoadResourceString(HResource, count)
            count = count + 1
            ' count advances twice here, so entry 101 is not read by this method.
            count = count + 1
            ArrayMaterial(0) = localregional.LoadResourceString(HResource, count)
            count = count + 1
            errDatabase = localregional.LoadResourceString(HResource, count)
            count = count + 1
            errParFile = localregional.LoadResourceString(HResource, count)
            count = count + 1
            errUserPath = localregional.LoadResourceString(HResource, count)
            count = count + 1
            errCheckInput = localregional.LoadResourceString(HResource, count)
            count = count + 1
            CaptionUpdate = localregional.LoadResourceString(HResource, count)
            count = count + 1
            SELMaxValResults_row9 = localregional.LoadResourceString(HResource, count)
            count = count + 1
            strReport = localregional.LoadResourceString(HResource, count)
            ' The report string also becomes the Save As button caption.
            btnSaveAs.Text = strReport
            count = count + 1
            ' Another double step: entry 110 is skipped and ComponentName is read from entry 111.
            count = count + 1
            ComponentName = localregional.LoadResourceString(HResource, count)
            count = count + 1
            DensityCaption = localregional.LoadResourceString(HResource, count)
            ' Exit Sub inside Try still runs Finally, which clears the resource object again.
            localregional = Nothing
            Exit Sub
        Catch ex As System.Exception
            ' Any exception, including the ones thrown above for a missing resource object or an
            ' empty font name, ends the load with loadStatus 2. Fields after the failing entry
            ' keep their previous values.
            loadStatus = 2
            Exit Sub
        Finally
            localregional = Nothing
        End Try
    End Sub

#End Region

End Class
End Namespace
