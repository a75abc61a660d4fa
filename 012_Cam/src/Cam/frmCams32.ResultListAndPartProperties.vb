' Fills the maximum-value results grid for one cam segment, resets the form's shared calculation
' state, and saves and restores the cam's input parameters as a custom Solid Edge document
' property. buildMaxValResults attaches to the running Solid Edge session and formats each value
' with the active document's units or the regional helper. clearAllVariables zeroes the shared
' arrays, points and counters that a new calculation fills. concat_Data packs the cam, segment and
' material inputs into one "#ER#"-delimited string, and Let_SEProperties stores it under
' "SEER_Parameters". Get_SEProperties reads that property back from the single selected part and
' passes it to seperate_Data, setting loadStatus to 2 whenever it cannot.
Option Strict Off
Option Explicit On
Namespace Cam
	Partial Friend Class frmCams32
		Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Rebuilds the grid from nothing on every call: three columns (row label, positive value,
        ''' negative value), then one row per quantity for Cam(mSegmentIndex). Each InsertItem
        ''' returns a row handle in iSub_index, and the SetItem calls right after it fill cells 1
        ''' and 2 of that row.
        ''' </summary>
        Private Sub buildMaxValResults(ByRef mSegmentIndex As Short)
            Dim iSub_index As Object = New Object
            Dim iFont_type As Integer
            Dim iSel_state As Object = New Object
            Dim SP_Flag As Short
            Dim SolidEdgeApplication As SolidEdge.Framework.Interop.Application
            Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument
            Try

                ' GetObject with an empty path attaches to an already running Solid Edge instance.
                ' If none is running the call throws and the Catch is entered with
                ' SolidEdgeApplication still Nothing, so no message appears.
                SolidEdgeApplication = GetObject(, "SolidEdge.Application")
                doc = SolidEdgeApplication.ActiveDocument

                ' Columns and items are both deleted first, so calling this again for another
                ' segment replaces the grid rather than appending to it.
                SELMaxValResults.DeleteAllColumns()

                'Insert column headers
                iFont_type = 8
                ' Columns 1 and 2 share the second header text, told apart by a " + " or " - "
                ' prefix, and use the same width.
                SELMaxValResults.InsertColumn(0, SELSegSettings_header1, 8198, MaxValueResultsHeader1width, 0, 0, 0, iFont_type, iSel_state)

                iFont_type = 8
                SELMaxValResults.InsertColumn(1, " + " & SELSegSettings_header2, 8198, MaxValueResultsHeader2width, 0, 0, 0, iFont_type, iSel_state)

                iFont_type = 8
                SELMaxValResults.InsertColumn(2, " - " & SELSegSettings_header2, 8198, MaxValueResultsHeader2width, 0, 0, 0, iFont_type, iSel_state)

                SELMaxValResults.DeleteAllItems()
                ' The row label comes from the SELMaxValResults_rowN field, and the cells get
                ' their text from SetItem on the returned handle.
                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' Velocity, pressure angle, forces, torque and specific pressure go through the
                ' document's UnitsOfMeasure.FormatUnit, so they follow the open document's unit
                ' settings. Acceleration and pulse are formatted by regionalObj and have a fixed
                ' unit string appended.
                SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(37, Cam(mSegmentIndex).MaxVelocity)), 0, 0, "", 0, 0, 0, 0, 2) 'Max Velocity (+)
                SELMaxValResults.SetItem(iSub_index, 2, 5, 0, 0, Convert.ToString(doc.UnitsOfMeasure.FormatUnit(37, Cam(mSegmentIndex).MaxVelocityN)), 0, 0, "", 0, 0, 0, 0, 2) 'Max Velocity (-)

                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, regionalObj.FormatNumber(Cam(mSegmentIndex).MaxAcceleration, "") & " " & SELMaxValResults_row3_unit, 0, 0, "", 0, 0, 0, 0, 3) 'Max Acceleration (+)
                ' Only the negative-column numbers pass through
                ' Convert_LocalisedNegativeSignToMinus after FormatNumber, so a regional negative
                ' sign is shown as a plain minus.
                SELMaxValResults.SetItem(iSub_index, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Cam(mSegmentIndex).MaxAccelerationN, "")) & " " & SELMaxValResults_row3_unit, 0, 0, "", 0, 0, 0, 0, 3) 'Max Acceleration (-)

                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, regionalObj.FormatNumber(Cam(mSegmentIndex).MaxPulse, "") & " " & SELMaxValResults_row4_unit, 0, 0, "", 0, 0, 0, 0, 4) 'Max Pulse (+)
                SELMaxValResults.SetItem(iSub_index, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Cam(mSegmentIndex).MaxPulseN, "")) & " " & SELMaxValResults_row4_unit, 0, 0, "", 0, 0, 0, 0, 4) 'Max Pulse (-)

                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' Pressure angle and torque pass an explicit precision from Cam.UOM, while the
                ' other FormatUnit calls use the call's default precision.
                SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(2, Cam(mSegmentIndex).MaxPressureAngle, Cam.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 5) 'Max Pressure Angle (+)
                SELMaxValResults.SetItem(iSub_index, 2, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(2, Cam(mSegmentIndex).MaxPressureAngleN, Cam.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 5) 'Max Pressure Angle (-)

                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' The follower force, normal force, torque and specific pressure rows fill only
                ' column 1, and their negative cell stays empty.
                SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(26, Cam(mSegmentIndex).MaxFollowerForce), 0, 0, "", 0, 0, 0, 0, 6) 'Max Follower Force

                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(26, Cam(mSegmentIndex).MaxNormalForce), 0, 0, "", 0, 0, 0, 0, 7) 'Max Normal Force

                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(59, Cam(mSegmentIndex).MaxTorque, Cam.UOM.TorquePrecision), 0, 0, "", 0, 0, 0, 0, 8) 'Max Torque

                ' The flag follows the segment chosen in cboSegment, not mSegmentIndex. Val reads
                ' leading digits, so "1" gives SP_Flag1 and "2" gives SP_Flag2, while any other
                ' text, including an empty box (Val gives 0), falls to SP_Flag3.
                If Val(cboSegment.Text) = 1 Then
                    SP_Flag = SP_Flag1
                ElseIf Val(cboSegment.Text) = 2 Then
                    SP_Flag = SP_Flag2
                Else
                    SP_Flag = SP_Flag3
                End If

                iSub_index = SELMaxValResults.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELMaxValResults_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' Only in this row does formatting depend on a flag. When it equals 1, the
                ' specific-pressure cell is written with style 517 and a red colour, RGB(255,0,0),
                ' instead of style 5 and no colour.
                If SP_Flag = 1 Then
                    SELMaxValResults.SetItem(iSub_index, 1, 517, 0, 0, doc.UnitsOfMeasure.FormatUnit(27, Cam(mSegmentIndex).MaxSpecificPressure), 0, 0, "", RGB(255, 0, 0), 0, 0, 0, 9) 'Max Specific Pressure 
                Else
                    SELMaxValResults.SetItem(iSub_index, 1, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(27, Cam(mSegmentIndex).MaxSpecificPressure), 0, 0, "", 0, 0, 0, 0, 9) 'Max Specific Pressure
                End If

            Catch ex As Exception
                ' A failure at any step leaves the rows written so far in place. The message
                ' appears only when Solid Edge alerts are on and InfinityResultPresent is False.
                ' Setting the flag to True means repeated failures show it once for as long as the
                ' flag stays set.
                If SolidEdgeApplication IsNot Nothing AndAlso SolidEdgeApplication.DisplayAlerts Then
                    If InfinityResultPresent = False Then
                        MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
                        InfinityResultPresent = True
                    End If
                End If

            Finally
                ' The Finally block runs after success and failure alike, so the grid is still
                ' column-fitted and set to single-row selection even when it is only partly
                ' filled. The COM references are released here.
                SELMaxValResults.BestFitAllColumns()
                SELMaxValResults.SingleRowSelection = True
                SELSegmentSettings.SetDirtyCellFontType(1)
                doc = Nothing
                SolidEdgeApplication = Nothing
                iSub_index = Nothing
                iSel_state = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Resets every shared array, point, factor and counter to zero before a new calculation.
        ''' The first loop runs to gArray's upper bound for ten arrays, so each of the others must
        ''' be at least as long as gArray, or the loop throws.
        ''' </summary>
        Private Sub clearAllVariables()
            Dim k As Short

            For k = 0 To UBound(gArray)
                gArray(k) = 0
                ANArray(k) = 0
                ACarray(k) = 0
                DSArray(k) = 0
                JRArray(k) = 0
                DispCoefficient(k) = 0
                VelocityCoefficient(k) = 0
                AccCoefficient(k) = 0
                TorqueCoefficient(k) = 0
                LoadMixCoefficient(k) = 0
            Next

            tempAngle1 = 0
            tempAngle2 = 0
            tempAngle3 = 0
            segmentPoint = 0
            formatedSegmentPoint1 = 0
            formatedSegmentPoint2 = 0

            segmentLength = 0
            displacementFactor = 0
            actualDisplacement = 0
            actualVelocity = 0
            Actualacceleration = 0
            actualJerk = 0

            segmentCamLift = 0
            segmentRadius = 0
            segmentStartRadius = 0
            segmentAngle = 0
            angleCounter = 0

            xPoint11 = 0
            yPoint11 = 0

            counter1 = 0
            displacementCounter = 0
            counter2 = 0
            velocityCounter = 0
            counter3 = 0
            accelerationCounter = 0
            counter4 = 0
            jerkCounter = 0

            displacementCounter1 = 0
            velocitycounter1 = 0
            accelerationCounter1 = 0
            jerkCounter1 = 0

            cycleTime = 0
            xPoint1 = 0
            yPoint1 = 0
            xPoint2 = 0
            yPoint2 = 0
            modelCounter = 0
            xPoint111 = 0
            yPoint111 = 0
            BufferSize = 0
            AngleDifference = 0
            J = 0

            For k = 0 To UBound(DArray)
                DArray(k) = 0
                Aarray(k) = 0
                VArray(k) = 0
                JArray(k) = 0
            Next k

            For k = 0 To UBound(CamShapeArray)
                CamShapeArray(k) = 0
            Next k

            origin1 = 0
            origin2 = 0
            Picsegdisplacementfactor = 0
            Picdisplacementfactor1 = 0

            ' DoEvents lets the form process pending messages partway through the reset. Any
            ' handler that runs here sees the scalars already cleared but the point arrays not yet
            ' cleared.
            System.Windows.Forms.Application.DoEvents()

            For k = 0 To UBound(ArrayDisplacement)
                ArrayDisplacement(k).X_Coordinate = 0
                ArrayDisplacement(k).Y_Coordinate = 0
            Next k

            For k = 0 To UBound(ArrayAcceleration)
                ArrayAcceleration(k).X_Coordinate = 0
                ArrayAcceleration(k).Y_Coordinate = 0
            Next

            For k = 0 To UBound(ArrayVelocity)
                ArrayVelocity(k).X_Coordinate = 0
                ArrayVelocity(k).Y_Coordinate = 0
            Next

            For k = 0 To UBound(ArrayJerk)
                ArrayJerk(k).X_Coordinate = 0
                ArrayJerk(k).Y_Coordinate = 0
            Next k

            ' Only the used entries of pointArray, indices 0 to pointArrayCounter-1, are cleared,
            ' so this loop must run before the counter is reset below. With a counter of 0 the
            ' range 0 To -1 is empty and nothing is touched.
            For k = 0 To pointArrayCounter - 1
                pointArray(k).X_Coordinate = 0
                pointArray(k).Y_Coordinate = 0
            Next k

            ' The counters are zeroed after their arrays, so the next calculation starts filling
            ' each array at index 0.
            ArrayDisplacementCounter = 0
            ArrayAccelerationCounter = 0
            ArrayVelocityCounter = 0
            ArrayJerkCounter = 0
            pointArrayCounter = 0
            LastX = 0
        End Sub

        ''' <summary>
        ''' Writes the concat_Data string under the name "SEER_Parameters" into the property set at
        ''' index 4 of the active document. It has no error handling, so a missing session or
        ''' document throws to the caller.
        ''' </summary>
        Private Sub Let_SEProperties()
            CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument.Properties.Item(4).Add("SEER_Parameters", concat_Data)
        End Sub

        ''' <summary>
        ''' Restores the saved parameters from the part occurrence selected in the active document.
        ''' Every failure path leaves loadStatus at 2 and returns without calling seperate_Data.
        ''' </summary>
        Private Sub Get_SEProperties()
            Dim strData As Object = New Object
            Dim mSEModel As Object = New Object
            Dim mDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
            Dim mSE_Application As SolidEdge.Framework.Interop.Application
            Dim mSelectSet As SolidEdge.Framework.Interop.SelectSet

            Try

                mSE_Application = GetObject(, "SolidEdge.Application")
                mDocument = mSE_Application.ActiveDocument
                mSelectSet = mSE_Application.ActiveDocument.SelectSet

                ' Exactly one selected object of type igPart is required. Any other selection
                ' count or type sets loadStatus to 2 before the property is read.
                If (mSelectSet.Count <> 1) Or (mSelectSet.Item(1).Type <> SolidEdge.Framework.Interop.ObjectType.igPart) Then
                    loadStatus = 2 'return to base form
                    Exit Sub
                End If

                ' The value is read from the Custom property set of the occurrence's own document,
                ' which is a different document from the active one that Let_SEProperties writes
                ' to. If the property is absent the lookup fails and the Catch sets loadStatus to
                ' 2.
                strData = mSelectSet.Item(1).OccurrenceDocument.Properties("Custom")("SEER_Parameters").Value

                ' seperate_Data receives the raw stored string and must split it in the same field
                ' order that concat_Data writes.
                seperate_Data(strData)

            Catch ex As Exception
                loadStatus = 2 'return to base form

            Finally
                mSelectSet = Nothing
                strData = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Builds the stored parameter string: the header "SEERCM" followed by StdChoosen, then 41
        ''' fields, each preceded by "#ER#". The fields are 12 cam-wide values, 7 values for each of
        ''' segments 1 to 3, 6 material values, the specific pressure and the profile name. For
        ''' example, with StdChoosen 1 and a pitch radius of 5, the string starts
        ''' "SEERCM1#ER#5#ER#...".
        ''' </summary>
        Private Function concat_Data() As String
            Dim sCamData As String
            Dim row_delimeter As String
            Dim i As Short
            ' Each number is turned into text with CStr, which follows the current culture, and
            ' then passed through Convert_LocalisedDecimalNumToDecimalNum before being joined.
            Dim seerRegion As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

            ' Assigning to the function name sets its return value. The header is copied into
            ' sCamData here and replaced by the full string at the end.
            concat_Data = "SEERCM" & CStr(StdChoosen)
            row_delimeter = "#ER#"

            sCamData = concat_Data

            'pitch radius  5
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.PitchRadius))
            'face width  10
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.CamWidth))
            'follower radius  9.65
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.FollowerRadius))
            'follower width  0
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.RollerWidth))
            'eccentricity  0
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Eccentricity))
            'cycle time  1
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.cycleTime))
            'Speed  9
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.CycleSpeed))
            'shaft Dia  10
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.ShaftDiameter))
            'shaft width  4
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.ShaftWidth))
            'load  0
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.ForceOnRoller))
            'weightAcc  0
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.WeightOfAccElement))
            'StiffnessRate  0
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.SpringRating))

            ' Segments are written in order 1, 2, 3 with seven values each (profile, start angle,
            ' end angle, initial lift, final lift, max required lift, step), giving 21 fields in a
            ' fixed position for the reader.
            For i = 1 To 3
                'segment profile 1
                sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Segment(i).Profiles))
                'starting angle  1
                sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Segment(i).StartingAngle))
                'ending angle  361
                sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Segment(i).EndingAngle))
                'initial lift
                sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Segment(i).InitialLift))
                'final lift  0
                sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Segment(i).FinalLift))
                'Max required lift 
                sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Segment(i).MaxRequiredLiftInput))
                'step of step motion  
                sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.Segment(i).Step_Renamed))
            Next

            'bMatID 
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.MatID1))
            'bModofelasticity  
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.ModOfElasticity1))
            'bPoissonsRatio 
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.PoissonsRatio1))
            'fMatID 
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.MatID2))
            'fModofelasticity 
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.ModOfElasticity2))
            'fPoissonsRatio 
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.PoissonsRatio2))
            'SpecficPressure
            sCamData = sCamData & row_delimeter & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Cam.AllSpecficPressure))
            'CamProfile Name
            sCamData = sCamData & row_delimeter & EditCamProfileName

            'Return all the concate data
            concat_Data = sCamData
            ' Setting seerRegion to Nothing only drops this local reference, so the settings
            ' object is released when the function returns.
            seerRegion = Nothing
        End Function

    End Class
End Namespace
