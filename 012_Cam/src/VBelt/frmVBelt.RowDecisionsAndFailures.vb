' Decides which input and result rows the V-belt form adds, and turns the accumulated
' failure-reason codes into text for display and reporting. LetAddRowValues reads the guide's
' design criteria, design method, pulley count and load calculation and sets each row flag to Add
' or DoNotAdd; these flags are form fields shared with the rest of the partial class.
' OpenDisplayFailReasonsForm splits the "##"-separated FailureReasonNumbers string and removes
' repeated codes through SortFailureStringsNumber. It then maps each code to its text in
' ArrayFailReasons, optionally shows the list, and keeps a copy in FailReasonStringsForReport.
Imports SEERCommon

Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets each row flag from the current guide settings. The four criteria/method blocks are
    ''' separate If statements, but each tests a different pair of single values, so at most one of
    ''' them runs. If none matches, or the pulley count is neither 2 nor 3, the pitch diameter,
    ''' ratio, center distance and result flags keep the values they had before the call.
    ''' </summary>
    Private Sub LetAddRowValues()

        ' With center-distance criteria and pulley diameters given, the pitch diameter of every
        ' pulley in use and every center distance between them are entered. No ratio or belt
        ' length is entered, and the corrected center distance and standard belt pitch length are
        ' added as results.
        If VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnCenterDistance And VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnPulleyDiameters Then 'AT DATA ENTRY
            If VBelt.NumberOfPullys = 2 Then

                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.Add
                PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd

                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add

            ElseIf VBelt.NumberOfPullys = 3 Then


                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.Add
                PitchDiameterFlag3 = AddAsPerGuide.Add

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.Add

                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.Add

                ' With three pulleys, AdjustCenterDistance picks the single corrected center
                ' distance that is shown: 0 gives the 1-3 row and any other value gives the 2-3
                ' row, so the 1-2 row is not shown in this case.
                If VBelt.AdjustCenterDistance = 0 Then
                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                Else
                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add
                End If

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add

            End If
        End If

        ' With ratios given instead of diameters, only the pitch diameter of pulley 1 is entered.
        ' The other pulleys are set through the transmission ratio rows: 1-2, plus 1-3 when there
        ' are three pulleys.
        If VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnCenterDistance And VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnTransmissionRatio Then 'AT DATA ENTRY
            If VBelt.NumberOfPullys = 2 Then


                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.DoNotAdd
                PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd

                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add

            ElseIf VBelt.NumberOfPullys = 3 Then


                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.DoNotAdd
                PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.Add

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.Add

                BeltPitchLengthFlag = AddAsPerGuide.DoNotAdd
                AdjustCenterDistanceFlag = AddAsPerGuide.Add

                ' Same choice as in the diameter-based branch: 0 shows the 1-3 corrected distance
                ' and any other value shows the 2-3 one.
                If VBelt.AdjustCenterDistance = 0 Then
                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd
                Else
                    CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                    CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add
                End If

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.Add

            End If
        End If

        ' With belt pitch length as the criterion, the belt length is entered and no corrected
        ' center distance or standard length result is added. AdjustCenterDistanceFlag is cleared
        ' before the pulley check, so it is DoNotAdd even when the pulley count is neither 2 nor
        ' 3.
        If VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnBeltPitchLength And VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnPulleyDiameters Then 'AT DATA ENTRY
            AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd
            If VBelt.NumberOfPullys = 2 Then

                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.Add
                PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.Add

                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd

            ElseIf VBelt.NumberOfPullys = 3 Then


                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.Add
                PitchDiameterFlag3 = AddAsPerGuide.Add

                TransmissionRatioFlag_1_2 = AddAsPerGuide.DoNotAdd
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                ' With three pulleys, only the 1-2 and 1-3 center distances are entered; the 2-3
                ' row stays out under this criterion.
                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.Add

                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd

            End If
        End If

        ' Ratio-based counterpart of the block above: pitch diameter 1 plus the ratio rows take
        ' the place of the other diameters.
        If VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnBeltPitchLength And VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnTransmissionRatio Then 'AT DATA ENTRY
            AdjustCenterDistanceFlag = AddAsPerGuide.DoNotAdd
            If VBelt.NumberOfPullys = 2 Then

                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.DoNotAdd
                PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.DoNotAdd

                CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.Add

                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd

            ElseIf VBelt.NumberOfPullys = 3 Then

                PitchDiameterFlag1 = AddAsPerGuide.Add
                PitchDiameterFlag2 = AddAsPerGuide.DoNotAdd
                PitchDiameterFlag3 = AddAsPerGuide.DoNotAdd

                TransmissionRatioFlag_1_2 = AddAsPerGuide.Add
                TransmissionRatioFlag_1_3 = AddAsPerGuide.Add

                CenterDistanceFlag_1_2 = AddAsPerGuide.Add
                CenterDistanceFlag_1_3 = AddAsPerGuide.Add
                CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd

                BeltPitchLengthFlag = AddAsPerGuide.Add

                CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.DoNotAdd
                CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.DoNotAdd

                StandardBeltPitchLengthResultFlag = AddAsPerGuide.DoNotAdd

            End If
        End If

        ' Whichever quantity is being calculated is left out as an input, and the other two of
        ' power, torque and speed are added. Any other LoadCalculation value leaves all three
        ' flags unchanged.
        If VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculatePower Then 'AT DATA ENTRY
            PowerFlag = AddAsPerGuide.DoNotAdd
            TorqueFlag = AddAsPerGuide.Add
            SpeedFlag = AddAsPerGuide.Add
        ElseIf VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateTorque Then 'AT DATA ENTRY
            PowerFlag = AddAsPerGuide.Add
            TorqueFlag = AddAsPerGuide.DoNotAdd
            SpeedFlag = AddAsPerGuide.Add
        ElseIf VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateSpeed Then 'AT DATA ENTRY
            PowerFlag = AddAsPerGuide.Add
            TorqueFlag = AddAsPerGuide.Add
            SpeedFlag = AddAsPerGuide.DoNotAdd
        End If
    End Sub


    ''' <summary>
    ''' Builds the failure text list from FailureReasonNumbers. ShowForm = False skips the dialog
    ''' but still fills FailReasonStringsForReport. Any exception in the steps below shows
    ''' errGeneric and leaves FailReasonStringsForReport as it was.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)
        Dim DisplayForm As SEERDisplayForms
        Dim arrFailNumbers() As String
        Dim sortedArray() As String
        Dim intFailReasons() As String
        Dim sepchar As String
        Dim j As Integer

        DisplayForm = New SEERCommon.SEERDisplayForms("DTSEERV19")

        Try
            sepchar = "##"
            ' A leading "##" is stripped so that Split does not yield an empty first item. A
            ' string of two characters or fewer that is not numeric, such as "##" alone, is
            ' replaced with 0, which becomes the single code "0".
            If FailureReasonNumbers.Length > 2 Then
                If String.Compare(FailureReasonNumbers.Substring(0, 2), sepchar) = 0 Then FailureReasonNumbers = FailureReasonNumbers.Substring(2)
            ElseIf Not IsNumeric(FailureReasonNumbers) Then
                FailureReasonNumbers = 0
            End If

            ' Example: "##3##5##3" is trimmed to "3##5##3" and splits into {"3","5","3"}; after
            ' duplicates are removed the list is {"3","5"}.
            arrFailNumbers = Split(FailureReasonNumbers, sepchar)

            SortFailureStringsNumber(arrFailNumbers, sortedArray)

            'get fail reason
            ReDim intFailReasons(UBound(sortedArray))
            For j = 0 To UBound(sortedArray)
                ' Each code string is converted to an index into ArrayFailReasons. A non-numeric
                ' code, or one outside the array's bounds, throws and ends in the Catch below.
                intFailReasons(j) = ArrayFailReasons(sortedArray(j))
            Next

            'open form
            If ShowForm Then DisplayForm.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, intFailReasons, ButtonClose)
            DisplayForm = Nothing


            ' The report copy is resized to the length of the list, so it holds exactly the texts
            ' that were looked up.
            ReDim FailReasonStringsForReport(UBound(intFailReasons))
            Array.Copy(intFailReasons, FailReasonStringsForReport, intFailReasons.Length)

        Catch
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the source order and only drops repeats, copying the first occurrence of each string
    ''' into sortedArray. SourceArray must have at least one element, because index 0 is read
    ''' without a check.
    ''' </summary>
    Private Sub SortFailureStringsNumber(ByVal SourceArray() As String, ByRef sortedArray() As String)
        Dim i, j As Integer
        Dim k As Short

        ' The output is first sized to the input, which is the largest it can become, and is
        ' trimmed at the end to the k entries actually filled.
        ReDim sortedArray(UBound(SourceArray))
        sortedArray(0) = SourceArray(0)

        k = 1
        For i = 1 To UBound(SourceArray)
            ' When this loop runs to the end without Exit For, j is left at UBound + 1. The check
            ' below uses that value to mean the string is not yet in sortedArray.
            For j = 0 To UBound(sortedArray)
                'if strings are same then skip addition
                If SourceArray(i) = sortedArray(j) Then
                    Exit For
                End If
            Next
            'if strings are different then add to array
            If j = UBound(sortedArray) + 1 Then
                ' k is the next free slot and also the count of distinct strings kept so far.
                sortedArray(k) = SourceArray(i)
                k = k + 1
            End If
        Next

        ' Trace for {"3","5","3","7"}: "3" is copied first with k = 1, "5" is new so k = 2, and
        ' the second "3" hits Exit For at j = 0 and is skipped. "7" makes k = 3, and this line
        ' trims the array to indexes 0 to 2.
        ReDim Preserve sortedArray(k - 1)

    End Sub

End Class
End Namespace
