' Saves and restores the worm gear design inputs as one "#ER#"-delimited text value kept in the
' Solid Edge custom property "SEER_Parameters", and holds smaller helpers for failure reasons,
' help and the list query. Concat_Data builds the string and Let_SEProperties writes it to the
' active document. Get_SEProperties reads it back from the single selected part occurrence, and
' Seperate_Data parses it into the WormGear fields and form state, setting loadStatus to 2 when
' the text cannot be used. The field order in Concat_Data and Seperate_Data must match exactly.
' OpenDisplayFailReasonsForm turns "##"-separated reason numbers into messages, uses
' SortFailureStringsnumber to drop repeats, and keeps a copy for the report.
Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the record as 46 fields, indexes 0 to 45: the key, 34 numeric inputs and guide
    ''' choices, the gear number, nine feature, pattern and file names, then the user check box
    ''' state. Seperate_Data reads the fields back by the same fixed indexes, so a field added,
    ''' removed or moved here must be changed there too.
    ''' </summary>
    Private Function Concat_Data() As String
        Dim sKeyName As String
        Dim sDelimiter As String
        Dim Concat_Config As String
        Dim regionalObj As SEERCommon.SEERReginalSetttingsClass

        ' The key carries the chosen standard, for example "SEERWG2" when StdChoosen is 2.
        ' Seperate_Data rejects a record whose key was built for a different standard.
        sKeyName = "SEERWG" & CStr(StdChoosen)
        sDelimiter = "#ER#"

        regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

        ' Each numeric value goes through Convert_LocalisedDecimalNumToDecimalNum, and
        ' Seperate_Data applies Convert_DecimalNumToLocalisedDecimalNum when reading. The two
        ' conversions stay paired field by field. The name fields are appended as they are, with
        ' no conversion.
        Concat_Config = sKeyName & sDelimiter _
                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.PowerInput)) & sDelimiter _
                        & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.SpeedInput)) & sDelimiter _
                            & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.TorqueInput)) & sDelimiter _
                                & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.EfficiencyInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.ServiceFactorInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.RunningPeriodInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.AverageRunningTimeInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.TotalRunningTimeInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.BearingSpan)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.PitchPointDistanceFromSupport)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.ToothFormOfWormInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.WormDiametralQuotientInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.TransmissionRatioInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.PressureAngleInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.LeadAngleDirectionInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.MountingHoleDiameterInput)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Col1Input)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Col2Input)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Col3Input)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Col4Input)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Col5Input)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.WormMaterial)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.WormGearMaterial)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.BendingStressFactorSB1)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.BendingStressFactorSB2)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.SurfaceStressFactorSC1)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.SurfaceStressFactorSC2)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Guide.GeometricalParameters)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Guide.DesignMethod)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Guide.Load)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Guide.Driver)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Guide.Lubrication)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Guide.WithFan)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.Guide.OilCooling)) & sDelimiter _
                                    & regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(CurrentGearNumber)) & sDelimiter _
                                    & EditToothFeatureName_Worm & sDelimiter _
                                    & EditToothPatternName_Worm & sDelimiter _
                                    & EditToothFeatureName_WormGear & sDelimiter _
                                    & EditToothPatternName_WormGear & sDelimiter _
                                    & AnotherEditFileName & sDelimiter _
                                    & EditSimplyCutFeatureName_Worm & sDelimiter _
                                    & EditSimplyProtFeatureName_Worm & sDelimiter _
                                    & EditSimplyCutFeatureName_WormGear & sDelimiter _
                                    & EditSimplyProtFeatureName_WormGear & sDelimiter _
                                    & CInt(regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(Me.chkUser.CheckState)))

        Return Concat_Config

    End Function

    ''' <summary>
    ''' Fills the design fields from a record built by Concat_Data. loadStatus is set to 2 when the
    ''' key does not match the current standard or when any step throws, for example a short record
    ''' that makes an index fall outside the array.
    ''' </summary>
    Private Sub Seperate_Data(ByRef originalData As String)
        Try

            Dim ArrSeparateData() As String
            Dim sKeyName As String
            Dim sDelimiter As String
            Dim regionalObj As SEERCommon.SEERReginalSetttingsClass
            sKeyName = "SEERWG"
            sDelimiter = "#ER#"

            'split original string into an array
            ArrSeparateData = Split(originalData, sDelimiter)

            ' With no "#ER#" in the text, Split returns a single element. The sub then leaves
            ' every field at its current value, and loadStatus is not changed.
            If UBound(ArrSeparateData) = 0 Then
                'there are no user values for this keyname so display the default values
                Exit Sub
            End If

            'Load varibles 
            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

            ' The key is rebuilt with the current StdChoosen and compared case-sensitively with
            ' field 0. A record saved under another standard is therefore not applied.
            sKeyName = "SEERWG" & CStr(StdChoosen)

            If StrComp(ArrSeparateData(0), sKeyName) = 0 Then
                ' Indexes 1 to 34 follow the exact order of Concat_Data. A failure partway through
                ' this block leaves the earlier fields already assigned.
                WormGear.PowerInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(1))
                WormGear.SpeedInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(2))
                WormGear.TorqueInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(3))
                WormGear.EfficiencyInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(4))
                WormGear.ServiceFactorInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(5))
                WormGear.RunningPeriodInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(6))
                WormGear.AverageRunningTimeInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(7))
                WormGear.TotalRunningTimeInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(8))
                WormGear.BearingSpan = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(9))
                WormGear.PitchPointDistanceFromSupport = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(10))
                WormGear.ToothFormOfWormInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(11))
                WormGear.WormDiametralQuotientInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(12))
                WormGear.TransmissionRatioInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(13))
                WormGear.PressureAngleInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(14))
                WormGear.LeadAngleDirectionInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(15))
                WormGear.MountingHoleDiameterInput = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(16))
                WormGear.Col1Input = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(17))
                WormGear.Col2Input = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(18))
                WormGear.Col3Input = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(19))
                WormGear.Col4Input = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(20))
                WormGear.Col5Input = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(21))
                WormGear.WormMaterial = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(22))
                WormGear.WormGearMaterial = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(23))
                WormGear.BendingStressFactorSB1 = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(24))
                WormGear.BendingStressFactorSB2 = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(25))
                WormGear.SurfaceStressFactorSC1 = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(26))
                WormGear.SurfaceStressFactorSC2 = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(27))
                WormGear.Guide.GeometricalParameters = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(28))
                WormGear.Guide.DesignMethod = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(29))
                WormGear.Guide.Load = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(30))
                WormGear.Guide.Driver = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(31))
                WormGear.Guide.Lubrication = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(32))
                WormGear.Guide.WithFan = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(33))
                WormGear.Guide.OilCooling = regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(34))
                ' The gear number is read with CInt directly and does not pass through the
                ' regional converter used for the neighbouring fields.
                CurrentGearNumber = CInt(ArrSeparateData(35))
                EditToothFeatureName_Worm = ArrSeparateData(36)
                EditToothPatternName_Worm = ArrSeparateData(37)
                EditToothFeatureName_WormGear = ArrSeparateData(38)
                EditToothPatternName_WormGear = ArrSeparateData(39)
                AnotherEditFileName = ArrSeparateData(40)
                EditSimplyCutFeatureName_Worm = ArrSeparateData(41)
                EditSimplyProtFeatureName_Worm = ArrSeparateData(42)
                EditSimplyCutFeatureName_WormGear = ArrSeparateData(43)
                EditSimplyProtFeatureName_WormGear = ArrSeparateData(44)
                ' The check box state is stored as a number and cast back to Short, so the numbers
                ' it can hold are the ones CheckState uses.
                Me.chkUser.CheckState = CShort(regionalObj.Convert_DecimalNumToLocalisedDecimalNum(ArrSeparateData(45)))
            Else
                loadStatus = 2
            End If

        Catch excep As Exception
            loadStatus = 2
        End Try
    End Sub

    ''' <summary>
    ''' Attaches to an already running Solid Edge through GetObject and reads the stored record from
    ''' the document behind the selected occurrence. Any exception sets loadStatus to 2, including
    ''' the case where no Solid Edge instance is running.
    ''' </summary>
    Sub Get_SEProperties()

        Try

            Dim DocObj As SolidEdge.Framework.Interop.SolidEdgeDocument
            Dim SEApp As SolidEdge.Framework.Interop.Application
            Dim parts As SolidEdge.Framework.Interop.SelectSet
            Dim seObj As Object


            SEApp = GetObject(, "SolidEdge.Application")
            DocObj = SEApp.ActiveDocument

            parts = DocObj.SelectSet

            ' The sub continues only when exactly one object is selected and that object is a
            ' part. Any other selection exits without touching loadStatus, so the form keeps its
            ' current values.
            If (parts.Count <> 1) OrElse _
                (parts.Item(1).Type <> SolidEdge.Constant.Interop.ObjectType.igPart) Then
                Exit Sub
            End If

            ' The record is taken from the occurrence's own document rather than the active
            ' document. Let_SEProperties writes to the active document, so the two calls look in
            ' different places.
            seObj = parts.Item(1).OccurrenceDocument.Properties("Custom")("SEER_Parameters").Value

            Dim s2 = CStr(seObj)
            ' Seperate_Data takes its argument ByRef. The local copy s2 is passed in, and its
            ' value is then assigned back to seObj.
            Seperate_Data(s2)
            seObj = s2

        Catch ex As Exception
            Me.loadStatus = 2
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Serialises the current inputs with Concat_Data and adds them as "SEER_Parameters" to the
    ''' active Solid Edge document. It needs Solid Edge to be running and a document to be active,
    ''' otherwise the call fails.
    ''' </summary>
    Sub Let_SEProperties()
        Dim sTemp As String
        Dim SEApp As SolidEdge.Framework.Interop.Application

        Try

            SEApp = GetObject(, "SolidEdge.Application")
            sTemp = Concat_Data()

            ' The property set is chosen by position 4 of the document's Properties collection,
            ' not by name.
            SEApp.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", CObj(sTemp))

        Catch ex As Exception
            ' The generic message appears when the Solid Edge object was never obtained, or when
            ' Solid Edge reports DisplayAlerts as on. Otherwise the failure is silent.
            If SEApp Is Nothing OrElse SEApp.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            SEApp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Turns FailureReasonNumbers into message texts taken from ArrayFailReasons and copies them
    ''' into FailReasonStringsForReport. Passing ShowForm as False fills the report array without
    ''' showing the dialog.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)

        Dim regionalObj As SEERCommon.SEERDisplayForms = New SEERCommon.SEERDisplayForms("DTSEERV19")
        Dim ArrStringNumber() As String
        Dim i2 As Integer
        Dim sortedArrStringNumber() As String

        Dim sKeyName As String

        Try

            sKeyName = "##"
            ' A leading "##" is stripped only when the text is longer than two characters. For
            ' example "##4##2" becomes "4##2". Text of two characters or fewer that is not numeric
            ' is replaced with "0", so at least reason 0 is looked up.
            If FailureReasonNumbers.Length > 2 Then
                If String.Compare(FailureReasonNumbers.Substring(0, 2), sKeyName) = 0 Then
                    FailureReasonNumbers = FailureReasonNumbers.Substring(2)
                End If
            ElseIf Not IsNumeric(FailureReasonNumbers) Then
                FailureReasonNumbers = CStr(0)
            End If

            ' Splitting on "##" gives one string per reason number. For example "4##2##4" gives
            ' "4", "2" and "4", and the next step reduces this to "4", "2".
            ArrStringNumber = Split(FailureReasonNumbers, sKeyName)
            SortFailureStringsnumber(ArrStringNumber, sortedArrStringNumber)

            Dim errorDisplayingfailureReason(UBound(sortedArrStringNumber)) As String
            For i2 = 0 To UBound(sortedArrStringNumber)
                ' Each number is used directly as an index into ArrayFailReasons. Every number in
                ' the text must therefore be an integer that falls inside that array.
                errorDisplayingfailureReason(i2) = ArrayFailReasons(CInt(sortedArrStringNumber(i2)))
            Next

            If ShowForm Then
                regionalObj.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, errorDisplayingfailureReason, ButtonClose)
            End If

            regionalObj = Nothing

            'Put the failure reasons message in the report
            ReDim FailReasonStringsForReport(UBound(errorDisplayingfailureReason))

            ' The report array is resized to the same upper bound first, so Array.Copy fills it
            ' completely with the messages in display order.
            Array.Copy(errorDisplayingfailureReason, FailReasonStringsForReport, errorDisplayingfailureReason.Length)

        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this removes duplicates rather than sorting. Each value is kept at its
    ''' first occurrence and the original order is preserved. For example "3","1","3","7" gives
    ''' "3","1","7". sortedArray is returned ByRef, and SourceArray must hold at least one element.
    ''' </summary>
    Private Sub SortFailureStringsnumber(ByVal SourceArray() As String, ByRef sortedArray() As String)

        ReDim sortedArray(UBound(SourceArray))
        sortedArray(0) = SourceArray(0)

        Dim i, j As Integer
        Dim k As Short

        k = 1

        For i = 1 To UBound(SourceArray)
            ' The inner loop scans the whole output array, including slots that are not yet
            ' filled. Reaching UBound + 1 means the loop finished without a match.
            For j = 0 To UBound(sortedArray)
                If SourceArray(i) = sortedArray(j) Then
                    Exit For
                End If
            Next
            ' Only values not already present are written at position k. k counts the filled
            ' slots, and it starts at 1 because element 0 is copied in before the loop.
            If j = UBound(sortedArray) + 1 Then
                sortedArray(k) = SourceArray(i)
                k = k + 1
            End If
        Next

        ' The array is trimmed to the k filled slots, so callers can use UBound on the result as
        ' the last index.
        ReDim Preserve sortedArray(k - 1)

    End Sub

    ''' <summary>
    ''' Opens a topic from a compiled help file, with this form passed as the owner.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    ''' <summary>
    ''' Sets QueryListControl3 from the geometrical-parameter and design-method choices. When no
    ''' pair of choices matches, the previous query stays in place. The value is converted with the
    ''' form-level regionalObj before it is concatenated into the WHERE clause.
    ''' </summary>
    Private Sub ChangeQueryForSEList3()

        Dim Querystring As String

        ' Under FindModule, the query returns centre distance CD alongside the other columns.
        ' Under FindCenterDistance, it returns module m instead.
        If WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindModule Then
            ' The diametral-ratio method filters WormGear_DiametralQuotient on q and returns i.
            ' The transmission-ratio method filters WormGear_TransmissionRatio on i and returns q.
            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnDiametralRatio Then
                Querystring = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.WormDiametralQuotientInput))
                QueryListControl3 = "Select CD,i,z1,z2,x from WormGear_DiametralQuotient where q = " & Querystring
            End If

            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnTransmissionRatio Then
                Querystring = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.TransmissionRatioInput))
                QueryListControl3 = "Select CD,q,z1,z2,x from WormGear_TransmissionRatio where i = " & Querystring
            End If
        End If

        If WormGear.Guide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindCenterDistance Then
            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnDiametralRatio Then
                Querystring = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.WormDiametralQuotientInput))
                QueryListControl3 = "Select m,i,z1,z2,x from WormGear_DiametralQuotient where q = " & Querystring
            End If

            If WormGear.Guide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnTransmissionRatio Then
                Querystring = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(CStr(WormGear.TransmissionRatioInput))
                QueryListControl3 = "Select m,q,z1,z2,x from WormGear_TransmissionRatio where i = " & Querystring
            End If
        End If

    End Sub

End Class
End Namespace
