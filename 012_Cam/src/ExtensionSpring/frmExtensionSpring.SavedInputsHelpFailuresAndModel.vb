' Saves and restores the extension spring inputs as one delimited string, lists the calculation's
' failure reasons, opens help for the current tab, and builds the Solid Edge model. Concat_Data
' writes a header and then 38 values in a fixed order, and Seperate_Data reads them back by
' position, so the two must change together. A failed or mismatched load sets loadStatus to 2. The
' failure list comes from FailureReasonNumbers. Duplicates are removed, each number is mapped to
' text through ArrayFailReasons, and the text is kept in FailReasonStringsForReport for the report
' even when the list is not shown.
Imports SEERModel
Imports PriteRa
Imports SEERCommon

Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form

#Region "Save Restore Functions"
    ''' <summary>
    ''' Builds the saved-input string that Seperate_Data parses. Numeric values go through the
    ''' regional converter so that the stored text does not depend on the user's decimal separator.
    ''' </summary>
    Private Function Concat_Data() As String
        'Input Data Concatenated Fields:
        Dim sHeader As String
        Dim sSeperater As String
        Dim ConcatenatedString As String
        Dim SEERRegionalSettings As SEERReginalSetttingsClass

        ' The header carries stdChoosen, so Seperate_Data rejects a string saved while a different
        ' value was chosen.
        sHeader = "SEERES" & stdChoosen
        sSeperater = "#ER#"
        ' Layout is header, then values 1–32 from ExtensionSpring and its Guide, 33–34 the two
        ' constraint check states, and 35–38 the four option buttons. CInt turns a Boolean into -1
        ' for True and 0 for False. Indexes here must match the dataPart indexes in Seperate_Data.
        SEERRegionalSettings = New SEERReginalSetttingsClass("DTSEERV19")

        '================================================================
        ConcatenatedString = sHeader & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.WireDia) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Freelength) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.SpringIndex) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.OutsideDiameter) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.MeanDiameter) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.InsideDiameter) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.LengthAtAppliedLoad) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.LengthAtPreload) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.WorkingDeflection) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.MinimumForce) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.MaximumForce) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.TotalCoils) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.MinInsideDiameter) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.MaxOutsideDiameter) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.SelectAssemblyDimensionsInputs) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.MinimumDeflection) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.MaximumDeflection) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.SaftyFactor) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.CoilDirection) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.CoilingProcess) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.HookType) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.HookHeight) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Material) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.ModulusOfElasticity) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Density) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.AllowableTorsionalStress) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Guide.ExtensionSpringCondition) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Guide.ExtensionDesignCriteria) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Guide.ExtensionDesignMethod) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Guide.ExtensionSpringDimensions) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Guide.ExtensionDiameterInputs) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(ExtensionSpring.Guide.ExtensionOutParameters) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(chkDiamterCostraints.CheckState) & sSeperater _
                & SEERRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(chkDeflectionConstraints.CheckState) & sSeperater _
                & CInt(optionSpringDiameter_0.Checked) & sSeperater _
                & CInt(optionSpringDiameter_1.Checked) & sSeperater _
                & CInt(optionDeflection_0.Checked) & sSeperater _
                & CInt(optionDeflection_1.Checked)

        Concat_Data = ConcatenatedString
        '================================================================
    End Function
    ''' <summary>
    ''' Restores the fields and controls from a string made by Concat_Data and then refreshes the
    ''' dependent controls. It signals failure only through loadStatus = 2.
    ''' </summary>
    Private Sub Seperate_Data(ByRef originalData As String)
        Dim sHeader As String
        Dim sSeperater As String
        Dim dataPart() As String
        'check for different header names - this form is common to several SEER models.
        Try
            sHeader = "SEERES"
            sSeperater = "#ER#"

            ' A complete string has 38 separators, so Split gives 39 parts: index 0 is the header
            ' and indexes 1–38 are the values.
            dataPart = Split(originalData, sSeperater)
            ' Text without any separator returns here with nothing changed and loadStatus left as
            ' it was.
            If UBound(dataPart) = 0 Then Exit Sub

            Dim SEERRegionalSettings As New SEERReginalSetttingsClass("DTSEERV19")

            ' The header is rebuilt with the current stdChoosen and must match part 0 exactly,
            ' because StrComp returns 0 only on equality.
            sHeader = sHeader & stdChoosen
            If StrComp(dataPart(0), sHeader) = 0 Then
                ' The values are assigned in order. If an exception occurs partway through, for
                ' example because a short string runs out of parts, the fields already assigned
                ' keep their new values.
                With ExtensionSpring
                    .WireDia = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(1))
                    .Freelength = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(2))
                    .SpringIndex = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(3))
                    .OutsideDiameter = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(4))
                    .MeanDiameter = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(5))
                    .InsideDiameter = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(6))
                    .LengthAtAppliedLoad = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(7))
                    .LengthAtPreload = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(8))
                    .WorkingDeflection = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(9))
                    .MinimumForce = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(10))
                    .MaximumForce = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(11))
                    .TotalCoils = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(12))
                    .MinInsideDiameter = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(13))
                    .MaxOutsideDiameter = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(14))
                    .SelectAssemblyDimensionsInputs = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(15))
                    .MinimumDeflection = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(16))
                    .MaximumDeflection = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(17))
                    .SaftyFactor = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(18))
                    .CoilDirection = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(19))
                    .CoilingProcess = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(20))
                    .HookType = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(21))
                    .HookHeight = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(22))
                    ' Parts 23–26 are assigned as stored, without the regional conversion applied
                    ' to the other values.
                    .Material = dataPart(23)
                    .ModulusOfElasticity = dataPart(24)
                    .Density = dataPart(25)
                    .AllowableTorsionalStress = dataPart(26)
                    .Guide.ExtensionSpringCondition = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(27))
                    .Guide.ExtensionDesignCriteria = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(28))
                    .Guide.ExtensionDesignMethod = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(29))
                    .Guide.ExtensionSpringDimensions = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(30))
                    .Guide.ExtensionDiameterInputs = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(31))
                    .Guide.ExtensionOutParameters = SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(32))
                End With
                ' The stored check state number is converted to Short before being assigned to
                ' CheckState.
                chkDiamterCostraints.CheckState = CShort(SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(33)))
                chkDeflectionConstraints.CheckState = CShort(SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(34)))
                ' The option values are stored as -1 or 0, which CBool reads as True or False.
                optionSpringDiameter_0.Checked = CBool(dataPart(35))
                optionSpringDiameter_1.Checked = CBool(dataPart(36))
                optionDeflection_0.Checked = CBool(SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(37)))
                optionDeflection_1.Checked = CBool(SEERRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(dataPart(38)))
                'MUST UPDATE CONTROLS TO SHOW CORRECT LABELS AND UNITS
                chkDiamterCostraints_CheckedChanged(chkDiamterCostraints, New System.EventArgs())
                ' The handlers run only after both check states and all four options are set, so
                ' the labels and units reflect the restored values rather than the previous ones.
                chkDeflectionConstraints_CheckedChanged(chkDeflectionConstraints, New System.EventArgs())
            Else
                ' A header mismatch leaves every field unchanged and only flags the load as
                ' failed.
                loadStatus = 2
            End If

        Catch ex As Exception
            ' Any exception, such as too few parts or an unconvertible value, is reported through
            ' loadStatus instead of being raised.
            loadStatus = 2
        End Try

    End Sub

#End Region

#Region "Help Functions"
    ''' <summary>
    ''' Opens a topic in a help file, with this form passed as the owner.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    ''' <summary>
    ''' After the list is shown, the first tab is selected and focus moves to the Calculate button.
    ''' </summary>
    Private Sub btnDisplayFailuerForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayFailuerForm.Click
        OpenDisplayFailReasonsForm()
        Me.TabControl1.SelectedTab = Me.TabPage1
        Me.btnCalculate.Focus()
    End Sub

    ''' <summary>
    ''' Turns the "##"-joined failure numbers into text. The text is shown only when ShowForm is
    ''' True, but the report copy is filled in every case.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)
        Dim FailReasons() As String
        Dim SortedFailReasons() As String

        Dim Seperator As String
        Dim FailReasonsToBeDisplayed() As String
        Dim displayFormClass As SEERDisplayForms

        displayFormClass = New SEERDisplayForms("DTSEERV19")

        Try
            Seperator = "##"
            ' A leading "##" is removed from values longer than two characters, so "##3##5##3"
            ' becomes "3##5##3".
            If FailureReasonNumbers.Length > 2 Then
                If String.Compare(FailureReasonNumbers.Substring(0, 2), Seperator) = 0 Then
                    FailureReasonNumbers = FailureReasonNumbers.Substring(2)
                End If
            Else
                ' A value of two characters or fewer that is not numeric, including "" or a bare
                ' "##", is replaced by 0, so failure text 0 is listed.
                If Not IsNumeric(FailureReasonNumbers) Then FailureReasonNumbers = 0
            End If
            ' Continuing the example, "3##5##3" splits into "3", "5", "3".
            FailReasons = Split(FailureReasonNumbers, Seperator)

            ' Duplicates are removed, keeping the first-occurrence order, so the example becomes
            ' "3", "5".
            SortFailureStringsnumber(FailReasons, SortedFailReasons)

            ReDim FailReasonsToBeDisplayed(UBound(SortedFailReasons))
            For index As Integer = 0 To UBound(SortedFailReasons)
                ' Each number string is used as an index into ArrayFailReasons. A number outside
                ' that array raises an exception, which is caught below.
                FailReasonsToBeDisplayed(index) = ArrayFailReasons(SortedFailReasons(index))
            Next

            'IF the error form is ON display the reasons
            If ShowForm Then
                ' The display class is given the font, caption, heading and close-button text
                ' together with the reason strings.
                displayFormClass.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, FailReasonsToBeDisplayed, ButtonClose)
            End If

            displayFormClass = Nothing
            '-----------------------------------------------------------------------------------
            'copy the fail reason text into the string used for the report. This is not done via a list box control directly, because
            'we need to run SE during the report. List box needs to be on screen.

            ReDim FailReasonStringsForReport(UBound(FailReasonsToBeDisplayed))
            ' The report array is resized to the exact count before copying, so stale entries from
            ' an earlier run do not remain.
            Array.Copy(FailReasonsToBeDisplayed, FailReasonStringsForReport, FailReasonsToBeDisplayed.Length)
        Catch ex As Exception
            ' A failure anywhere in this method is shown in a message box and leaves the report
            ' array unchanged.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this does not sort. It copies SourceArray into sortedArray without
    ''' duplicates, in first-seen order, and shrinks sortedArray to the number kept. SourceArray
    ''' must have at least one element, which Split guarantees.
    ''' </summary>
    Private Sub SortFailureStringsnumber(ByVal SourceArray() As String, ByRef sortedArray() As String)

        Dim index, index1 As Integer
        Dim SortedArrayIndex As Short

        ReDim sortedArray(UBound(SourceArray))
        'copy in the first value
        sortedArray(0) = SourceArray(0)
        'set the  array counter to past the value just copied
        SortedArrayIndex = 1
        ' Each value is compared with every slot, including unfilled ones. VB treats an unfilled
        ' slot as equal to "", so an empty entry after the first is always dropped.
        For index = 1 To UBound(SourceArray)
            'scan the destination array
            For index1 = 0 To UBound(sortedArray)
                'stop when the value is already in the destination array to avoid duplication of the text
                If SourceArray(index) = sortedArray(index1) Then Exit For
            Next
            'if the number was not found, then add it to the error list
            If index1 = UBound(sortedArray) + 1 Then
                ' The inner loop ran to UBound + 1 only if no Exit For happened, which means the
                ' value is new and takes the next free slot.
                sortedArray(SortedArrayIndex) = SourceArray(index)
                SortedArrayIndex = SortedArrayIndex + 1
            End If
        Next

        'Redimension the destination array so that it only holds the number of errors.
        ReDim Preserve sortedArray(SortedArrayIndex - 1)

    End Sub
#End Region

    ''' <summary>
    ''' F1 opens the design topic on the first tab and the calculate topic on the second. Other tabs
    ''' open nothing, and a failure shows the generic error text.
    ''' </summary>
    Private Sub frmExtensionSpring_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try
            Select Case Me.TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "tSpring_design.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "tSpring_calculate.htm")
            End Select
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the form, attaches to an already running Solid Edge, and calls CreatePart. When the
    ''' active document is an assembly or synchronous assembly, the new part is also placed into it.
    ''' </summary>
    Private Sub CreateModel()

        ' A failing Solid Edge call below is passed on to the caller, which shows the message.

        '----------------------------------------------
        ' SEER doesn't need to use the form now that it
        ' is has been converted to EXE
        Me.Hide()

        '----------------------------------------------
        Dim MySolidEdge As SolidEdge.Framework.Interop.Application
        Dim MyAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim MySyncAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim MyObject As Object
        Dim PartialPathPart As String

        ' GetObject with no path attaches to a running instance and does not start one.
        MySolidEdge = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        If MySolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            MyObject = MyAssemblyDocument
        ElseIf MySolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            MyObject = MySyncAssemblyDocument
        End If

        ' Only the two assembly document types get an occurrence. For any other active document,
        ' the part is only created.
        If MySolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or _
            MySolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then


            ' The active document is used late-bound through Object, so Occurrences works for both
            ' assembly types.
            MyObject = MySolidEdge.ActiveDocument
            PartialPathPart = CreatePart()

            ' An empty path means no part was produced. The method returns before touching the
            ' assembly, leaving the form hidden.
            If PartialPathPart = "" Then Exit Sub

            ' Lets pending window messages be processed before the assembly is changed.
            System.Windows.Forms.Application.DoEvents()
            'If applying an edit to the model then there is no requirement to add another part - just update the existing one.
            If Not EditFlag Then
                ' In edit mode, the existing part is updated in place, so adding it again would
                ' give a second occurrence. A new part is added with all six transform values at
                ' zero.
                MyObject.Occurrences.AddWithTransform(PartialPathPart, 0, 0, 0, 0, 0, 0)
            End If

        Else
            PartialPathPart = CreatePart()
        End If


        ' Releases the Solid Edge object references held by this method.
        MyObject = Nothing
        MyAssemblyDocument = Nothing
        MySyncAssemblyDocument = Nothing
        MySolidEdge = Nothing


    End Sub

End Class
End Namespace
