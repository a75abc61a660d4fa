' Saves the compression spring's design inputs as one "#ER#"-separated string and reads them back,
' lists the reasons a design failed, and builds a Solid Edge part from the design. Concat_Data
' writes a header ("SEERCS" joined to stdChoosen) followed by 36 fields in a fixed order, and
' Seperate_Data reads the same positions back, so the two methods must change together.
' OpenDisplayFailReasonsForm turns the "##"-separated index list in FailureReasonNumbers into text
' from ArrayFailReasons and keeps a copy in FailReasonStringsForReport. CreateModel calls
' CreatePart and adds the result to the active assembly. EditFlag chooses between adding a new
' occurrence and rewriting the selected one, and CreatePart stores Concat_Data's output before it
' saves the part.
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports SolidEdge.Framework.Interop
Imports System.Security.Permissions


Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
	Inherits System.Windows.Forms.Form

	'Compression Spring Class object variable
	'Used to save the fail reasons
	' This data member is to prevent (or enable) the event handlers to do the processing
	'Added for Report generator

    Private Function Concat_Data() As String
        ' Field positions are fixed: 0 is the header, 1–26 are spring values, 27–32 are the design
        ' guide's choices and 33–36 are option button states. Seperate_Data reads exactly these
        ' indices. Each value passes through Convert_LocalisedDecimalNumToDecimalNum, so the saved
        ' text does not depend on the regional decimal separator, and Seperate_Data applies the
        ' reverse conversion.
        Dim sConcatData As String
        Dim LocaliseObj As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        Dim sSeperator As String
        sSeperator = "#ER#"
        ' The header holds stdChoosen, so a string saved under another standard fails the header
        ' check on load. The result looks like "SEERCS<std>#ER#<wire>#ER#<index>…".
        sConcatData = "SEERCS" & stdChoosen
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.WireDia)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.SpringIndex)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.ActiveCoils)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.OutsideDiameter)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.MeanDiameter)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.InsideDiameter)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.UnloadedLength)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.LengthAtAppliedLoad)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.LengthAtPreload)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.RequiredCompression)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Preload)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.AppliedLoad)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.MinInsideDiameter)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.MaxOutsideDiameter)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.SelectAssemblyDimensionsInputs)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.MinimumDeflection)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.MaximumDeflection)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Fatigue)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.SaftyFactor)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.CoilDirection)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.CoilingProcess)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.SpringEnds)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Material)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.ModulusOfElasticity)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Density)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.MaterialTensileStrength)
        'The design guide's choices
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Guide.CompressionBuckleCheck)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Guide.CompressionLoading)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Guide.CompressionDesignCriteria)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Guide.CompressionSpringConstraint)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Guide.CompressionDiameterInputs)
        sConcatData = sConcatData & sSeperator & LocaliseObj.Convert_LocalisedDecimalNumToDecimalNum(CompressionSpring.Guide.CompressionSpringDimensions)
        ' CInt of a Boolean gives -1 for True and 0 for False, so each option field is stored as
        ' "-1" or "0".
        sConcatData = sConcatData & sSeperator & CInt(optionSpringDiameter_0.Checked)
        sConcatData = sConcatData & sSeperator & CInt(optionSpringDiameter_1.Checked)
        sConcatData = sConcatData & sSeperator & CInt(optionDeflection_0.Checked)
        sConcatData = sConcatData & sSeperator & CInt(optionDeflection_1.Checked)
        Concat_Data = sConcatData
    End Function
    ''' <summary>
    ''' Fills CompressionSpring and the option buttons from a string built by Concat_Data. A header
    ''' mismatch, too few fields (an out-of-range index) or a failed conversion sets loadStatus to
    ''' 2. Values assigned before an exception keep their new settings, because no step undoes them.
    ''' </summary>
    Private Sub Seperate_Data(ByRef originalData As String)
        Try
            Dim sSeperatedData() As String
            Dim sSeperator As String
            Dim sTempHeader As String
            sTempHeader = "SEERCS"
            sSeperator = "#ER#"

            sSeperatedData = Split(originalData, sSeperator)

            ' If the text contains no separator, Split returns a single element and the method
            ' returns without changing loadStatus or any value.
            If UBound(sSeperatedData) = 0 Then Exit Sub

            sTempHeader = sTempHeader & stdChoosen
            Dim FromNumToNum As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            ' The header must match exactly, including stdChoosen. Any other header marks the load
            ' as failed before any field is touched.
            If StrComp(sSeperatedData(0), sTempHeader) <> 0 Then
                loadStatus = 2
                Exit Sub
            End If
            CompressionSpring.WireDia = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(1))
            CompressionSpring.SpringIndex = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(2))
            CompressionSpring.ActiveCoils = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(3))
            CompressionSpring.OutsideDiameter = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(4))
            CompressionSpring.MeanDiameter = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(5))
            CompressionSpring.InsideDiameter = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(6))
            CompressionSpring.UnloadedLength = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(7))
            CompressionSpring.LengthAtAppliedLoad = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(8))
            CompressionSpring.LengthAtPreload = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(9))
            CompressionSpring.RequiredCompression = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(10))
            CompressionSpring.Preload = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(11))
            CompressionSpring.AppliedLoad = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(12))
            CompressionSpring.MinInsideDiameter = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(13))
            CompressionSpring.MaxOutsideDiameter = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(14))
            CompressionSpring.SelectAssemblyDimensionsInputs = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(15))
            CompressionSpring.MinimumDeflection = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(16))
            CompressionSpring.MaximumDeflection = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(17))
            CompressionSpring.Fatigue = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(18))
            CompressionSpring.SaftyFactor = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(19))
            CompressionSpring.CoilDirection = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(20))
            CompressionSpring.CoilingProcess = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(21))
            CompressionSpring.SpringEnds = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(22))
            CompressionSpring.Material = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(23))
            CompressionSpring.ModulusOfElasticity = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(24))
            CompressionSpring.Density = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(25))
            CompressionSpring.MaterialTensileStrength = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(26))
            CompressionSpring.Guide.CompressionBuckleCheck = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(27))
            CompressionSpring.Guide.CompressionLoading = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(28))
            CompressionSpring.Guide.CompressionDesignCriteria = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(29))
            CompressionSpring.Guide.CompressionSpringConstraint = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(30))
            CompressionSpring.Guide.CompressionDiameterInputs = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(31))
            CompressionSpring.Guide.CompressionSpringDimensions = FromNumToNum.Convert_DecimalNumToLocalisedDecimalNum(sSeperatedData(32))
            ' Assigning "-1" or "0" to Checked uses VB's string-to-Boolean conversion, so "-1"
            ' becomes True and "0" becomes False. This mirrors the CInt used when saving.
            optionSpringDiameter_0.Checked = sSeperatedData(33)
            optionSpringDiameter_1.Checked = sSeperatedData(34)
            optionDeflection_0.Checked = sSeperatedData(35)
            optionDeflection_1.Checked = sSeperatedData(36)
        Catch ex As Exception
            loadStatus = 2
            Exit Sub
        End Try
    End Sub
	'Shows Html help
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub
	'This sub is used to display the reasons for the failure
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)
        Dim ctr As Integer
        Dim FailureStrings() As String
        Dim sSeperator As String
        Dim sortedArray() As String
        Dim sourceArray() As String
        Dim DisplayFail As New SEERCommon.SEERDisplayForms("DTSEERV19")
        Try
            sSeperator = "##"
            ' Strings of two characters or fewer cannot carry the "##" prefix plus a number. A
            ' non-numeric short value, such as "" or "##", is replaced by "0", so entry 0 of
            ' ArrayFailReasons is shown.
            If FailureReasonNumbers.Length > 2 Then
                If (String.Compare(FailureReasonNumbers.Substring(0, 2), sSeperator) = 0) Then
                    FailureReasonNumbers = FailureReasonNumbers.Substring(2)
                End If
            Else
                If (Not IsNumeric(FailureReasonNumbers)) Then
                    FailureReasonNumbers = CStr(0)
                End If
            End If
            FailureStrings = Split(FailureReasonNumbers, sSeperator)
            SortFailureStringsNumber(FailureStrings, sortedArray)
            ' sourceArray has one slot per distinct reason number, in the order the numbers first
            ' appeared.
            ReDim sourceArray(UBound(sortedArray))
            For ctr = 0 To UBound(sortedArray)
                ' CInt throws on a non-numeric piece, and ArrayFailReasons throws on an index
                ' outside its bounds. Either case ends in the empty Catch, before the form is
                ' shown or the report array is updated.
                sourceArray(ctr) = ArrayFailReasons(CInt(sortedArray(ctr)))
            Next ctr
            'The failure form is shown only when ShowForm is True
            If ShowForm Then
                DisplayFail.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, sourceArray, ButtonClose)
            End If
            'Release
            DisplayFail = Nothing
            ' The report array is resized to match, then overwritten with the same strings in the
            ' same order that the form displayed.
            ReDim FailReasonStringsForReport(UBound(sourceArray))
            Array.Copy(sourceArray, FailReasonStringsForReport, sourceArray.Length)
        Catch ex As Exception
        End Try
    End Sub
	'This sub takes the failure reason strings and puts them in sorted array
	'and also removes the redundant failure strings
    Private Sub SortFailureStringsNumber(ByVal SourceArray() As String, ByRef sortedArray() As String)
        Dim ctr As Integer
        Dim ctr1 As Integer
        Dim index As Short
        ' sortedArray starts at the source's full size because, with no duplicates, every element
        ' is kept. The spare slots are trimmed at the end.
        ReDim sortedArray(UBound(SourceArray))
        sortedArray(0) = SourceArray(0)
        index = 1
        For ctr = 1 To UBound(SourceArray)
            ' Scans every slot of sortedArray, including slots not yet filled, looking for an
            ' equal string.
            For ctr1 = 0 To UBound(sortedArray)
                If SourceArray(ctr) = sortedArray(ctr1) Then
                    Exit For
                End If
            Next ctr1
            ' ctr1 only reaches UBound+1 when the For loop ran to completion without Exit For,
            ' which means no match was found. The value is then appended at the next free
            ' position.
            If ctr1 = UBound(sortedArray) + 1 Then
                sortedArray(index) = SourceArray(ctr)
                index = index + 1
            End If
        Next ctr
        ' index is one past the last filled slot. For input 3,1,3, index ends at 2 and the array
        ' shrinks to two elements.
        ReDim Preserve sortedArray(index - 1)
    End Sub
    Private Sub CreateModel()

        ' With On Error Resume Next, any failing Solid Edge call is skipped silently and execution
        ' continues on the next line.
        On Error Resume Next
        Me.Hide()
        Dim SEAppObj As SolidEdge.Framework.Interop.Application
        ' Attaches to an already running Solid Edge instance instead of starting a new one.
        SEAppObj = GetObject(, "SolidEdge.Application")
        Dim assemDocObject
        Dim asmDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim syncAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        If SEAppObj.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            assemDocObject = asmDoc
        ElseIf SEAppObj.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            assemDocObject = syncAsmDoc
        End If
        Dim asmNewPart As String
        ' The occurrence step runs only for ordinary or synchronous assemblies. For any other
        ' active document the part is created and saved, but not placed anywhere.
        If SEAppObj.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument _
            Or SEAppObj.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then

            assemDocObject = SEAppObj.ActiveDocument
            asmNewPart = CreatePart()
            ' An empty name means CreatePart rejected or did not save the part, so nothing is
            ' added.
            If asmNewPart = "" Then Exit Sub
            ' Pumps pending window messages after the part file is closed and before the assembly
            ' is changed.
            System.Windows.Forms.Application.DoEvents()
            'call addcomponent  & exit
            ' the number 0 is passed as an index number as it is very difficult to find out the index number of the newly added part
            ' when the user adds a part without using this model. So it is recommended that it kept as 0 so that the added part is
            ' always added at the end
            If Not EditFlag Then
                ' Adds the saved part file at zero offsets and zero angles. In edit mode the
                ' selected occurrence's own file was rewritten, so no new occurrence is added.
                assemDocObject.Occurrences.AddWithTransform(asmNewPart, 0, 0, 0, 0, 0, 0)
            End If
        Else
            asmNewPart = CreatePart()
        End If
        assemDocObject = Nothing
        asmDoc = Nothing
        syncAsmDoc = Nothing
        SEAppObj = Nothing
	End Sub
    ''' <summary>
    ''' Returns the full path of the saved part. It returns "" when the save gave the file no path,
    ''' and no value at all when ModelABlock rejects the file. A new part starts from a template in
    ''' the registry's data folder; in edit mode, the file of the first selected occurrence is
    ''' reopened and rewritten.
    ''' </summary>
    Public Function CreatePart() As String
        'On SEER Component
        On Error Resume Next
        Dim newPartFile As SolidEdge.Part.Interop.PartDocument = Nothing
        Dim tempFileName As String
        Dim TempSelected As SolidEdge.Framework.Interop.SelectSet
        Dim TempOccurence As Object
        Dim ModelABlockValue As Short
        Dim ClosePFs As Boolean
        Dim pathName As String
        Dim Registry As New SEERCommon.SEERRegistryClass("DTSEERV19")
        Dim mvarSEAppObj As SolidEdge.Framework.Interop.Application
        mvarSEAppObj = GetObject(, "SolidEdge.Application")
        Dim DocObject As Object
        Dim AsmSEAppObj As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim AsmSynSEAppObj As SolidEdge.Assembly.Interop.AssemblyDocument
        ' DocObject is only assigned a live document in the edit branch further down, where it
        ' becomes the active document.
        If mvarSEAppObj.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            DocObject = AsmSEAppObj
        ElseIf mvarSEAppObj.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            DocObject = AsmSynSEAppObj
        End If
        pathName = Registry.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.SEERAppDataPath)
        Registry = Nothing
        ' CoilDirection 0 picks the right-hand template and CoilDirectionLeft picks the left-hand
        ' one. Any other value leaves pathName as the bare folder.
        If (Me.CompressionSpring.CoilDirection = 0) Then
            pathName = pathName & "\SEER_CSpringRight.par"
        ElseIf Me.CompressionSpring.CoilDirection = SEERCompressionSpring.SpringCoilDirection.CoilDirectionLeft Then
            pathName = pathName & "\SEER_CSpringLeft.par"
        End If
        If Not EditFlag Then
            'To create ER on replace file.
            newPartFile = mvarSEAppObj.Documents.Add("solidedge.partdocument", pathName)
        Else
            DocObject = mvarSEAppObj.ActiveDocument
            'To get the selection for figuring out it is new doc
            TempSelected = DocObject.SelectSet
            ' The first item of the selection set must be an occurrence. Otherwise
            ' OccurrenceFileName fails, and under On Error Resume Next tempFileName stays unset.
            TempOccurence = TempSelected.Item(1) 'ocuurence will be on second place in selectset is other
            tempFileName = TempOccurence.OccurrenceFileName
            'Replace the current selected component with SEER Model.
            newPartFile = mvarSEAppObj.Documents.Open(tempFileName)
        End If
        ' ModelABlock returns 0 when the file may be modelled. 1 and 2 each show their own
        ' message, and every nonzero value ends by closing the file without saving.
        ModelABlockValue = ModelABlock(newPartFile.FullName)
        If ModelABlockValue <> 0 Then
            If ModelABlockValue = 1 Then
                MsgBox(PartFileErr1, MsgBoxStyle.Information, Me.Text)
            ElseIf ModelABlockValue = 2 Then
                ' For 2, control jumps to the second message and then falls into the close. For 1,
                ' the GoTo below skips the second message. Any other nonzero value reaches the
                ' GoTo directly and only closes the file.
                GoTo PreVersionFoundOnModeling
            End If
            GoTo SomeErrorOccured
PreVersionFoundOnModeling:
            MsgBox(PartFileErr2, MsgBoxStyle.Information, Me.Text)
SomeErrorOccured:
            newPartFile.Close(False)
        Else
            'Create the New Part
            Let_SEProperties()
            'Saved last cmd as far back as now it is important as we are saving asmbly in the file..
            Dim SEERProperty As New SEERCommon.SEERIOProperties
            ' The saved inputs are written before the part is saved, so they are stored with the
            ' file. Seperate_Data can later restore them from it.
            SEERProperty.Save_LastCommand(Concat_Data(), 7)
            mvarSEAppObj.DisplayAlerts = True
            newPartFile.Save()
            System.Windows.Forms.Application.DoEvents()
            ' An empty Path after Save means the document never got a file location. The part is
            ' then reported as not created.
            If newPartFile.Path = "" Then
                ClosePFs = False
            Else
                System.Windows.Forms.Application.DoEvents()
                ' The full name is read before Close, while the document object is still usable.
                tempFileName = newPartFile.FullName
                newPartFile.Close(False)
                System.Windows.Forms.Application.DoEvents()
                newPartFile = Nothing
                ClosePFs = True
            End If
            If ClosePFs = False Then
                CreatePart = ""
                newPartFile.Close(False)                'close active windows , if any
                System.Windows.Forms.Application.DoEvents()
                ' Every reference is released, so a file of another, not compatible version raises no failure message box.
                TempOccurence = Nothing
                TempSelected = Nothing
                DocObject = Nothing
                AsmSEAppObj = Nothing
                AsmSynSEAppObj = Nothing
                mvarSEAppObj = Nothing
                newPartFile = Nothing
            End If
        End If
        ' On success, the saved path is returned. In edit mode the active assembly is updated so
        ' the occurrence reflects the rewritten file.
        If ClosePFs = True Then
            CreatePart = tempFileName
            ' After the success branch above, newPartFile is already Nothing, so this second close
            ' is skipped.
            If Not newPartFile Is Nothing Then
                newPartFile.Close(False)
            End If
            If EditFlag Then DocObject.UpdateDocument()
            TempOccurence = Nothing
            TempSelected = Nothing
            DocObject = Nothing
            AsmSEAppObj = Nothing
            AsmSynSEAppObj = Nothing
            mvarSEAppObj = Nothing
            newPartFile = Nothing
        End If
    End Function
End Class
End Namespace
