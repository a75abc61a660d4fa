' Builds the chain sprocket part files in Solid Edge, ties them into the active assembly, and
' writes a report of the chain design. CreatePart makes or reopens one part per sprocket and runs
' ModelABlock on each. It then reopens each saved part to store its properties, with
' CurrentSprocketNumber and AnotherEditFileName1/2 rotated so every part records its siblings. It
' finishes by publishing the full file names in PartFileNames. CreateAssemblyRelations reads
' PartFileNames, so it must run after CreatePart. The Save As button drives the report:
' StartReportWriting calls InitializeReportClass, which fills a header and the section and row
' arrays before SEERReportClass.CreateReport writes them.
Imports System.Math
Imports System.IO
Imports SEERCommon
Imports SEERModel
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Part.Interop
Imports SolidEdge.Assembly.Interop
Imports AxSELISTCTRLXLib
Imports SELISTCTRLXLib

Namespace Chain
    Partial Friend Class frmChains
        Inherits System.Windows.Forms.Form
#Region "Variable Declarations"

#End Region

#Region "ASSEMBLY CREATION"

        ''' <summary>
        ''' With On Error Resume Next, any failing Solid Edge call is skipped and execution carries
        ''' on with the next statement, so later steps can run against documents that were never
        ''' opened or saved.
        ''' </summary>
        Private Sub CreatePart()

            On Error Resume Next
            ' Used only to record the last command (Concat_Data, code 6) into each part after its
            ' properties are written.
            Dim x As New SEERIOProperties

            Dim oSEApp As SolidEdge.Framework.Interop.Application
            Dim partModelBase As PartDocument = Nothing
            Dim oChildDocument As PartDocument
            Dim AssemblyDocument, SyncAssemblyDocument As AssemblyDocument
            Dim objParent As Object
            Dim oSelectSet As SelectSet
            Dim oReference As Object
            Dim strParentFileName As String
            Dim errCode As Short
            Dim AssemblyDoc As Boolean
            ' Three slots, indices 0 to 2, one full path per sprocket; the array is handed to
            ' PartFileNames at the end and read by CreateAssemblyRelations.
            Dim arrayFileNames(2) As String
            Dim arrayIndex As Short
            Dim boolPart As Boolean

            'Check whether there is an active assembly document if so, get a reference to it
            oSEApp = GetObject(, "SolidEdge.Application")

            ' AssemblyDoc records whether an ordinary or synchronous assembly is active; later it
            ' decides whether the new parts are added as occurrences.
            If oSEApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Or oSEApp.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then
                AssemblyDoc = True

                If oSEApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Then
                    objParent = AssemblyDocument
                ElseIf oSEApp.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then
                    objParent = SyncAssemblyDocument
                End If

                ' Whatever the branch above, objParent ends up as the active document itself.
                objParent = oSEApp.ActiveDocument

                ' In edit mode the first selected occurrence gives the file of the part being
                ' edited, and the two stored sibling names are passed through
                ' FileUtils.GetEditFileName against it.
                If EditFlag = True Then
                    Dim strEditedPartFileName As String

                    'get a reference to the selected occurrence so as to be able to get the filename of the part being edited
                    oSelectSet = objParent.SelectSet
                    oReference = oSelectSet.Item(1)
                    strParentFileName = oReference.OccurrenceFileName

                    'check whether the part being edited is currently loaded?!
                    strEditedPartFileName = FileUtils.GetEditFileName(strParentFileName, AnotherEditFileName1)
                    AnotherEditFileName1 = strEditedPartFileName

                    strEditedPartFileName = FileUtils.GetEditFileName(strParentFileName, AnotherEditFileName2)
                    AnotherEditFileName2 = strEditedPartFileName
                End If
            Else
                AssemblyDoc = False
            End If

            'Create a new part document
            oSEApp = GetObject(, "SolidEdge.Application")
            ' One pass per sprocket, 0 to NumOfSprocketsInput - 1, so two or three parts.
            For arrayIndex = 0 To Chains.NumOfSprocketsInput - 1
                If EditFlag = False Then
                    ' A new design starts each part from the SEER_ChainSprocket.par template found
                    ' in the folder read from the registry.
                    Dim objseerregistry As New SEERCommon.SEERRegistryClass("DTSEERV19")
                    Dim strTemplate As String = objseerregistry.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.SEERIOTEMPLATES)
                    objseerregistry = Nothing

                    strTemplate += "\SEER_ChainSprocket.par"
                    oChildDocument = oSEApp.Documents.Add("solidEdge.partdocument", strTemplate)
                Else
                    ' In edit mode, index 0 reopens the selected occurrence's file and indexes 1
                    ' and 2 reopen the stored sibling files; the blank part added first is closed
                    ' unsaved once the edited file is open.
                    If arrayIndex = 0 Then
                        partModelBase = oSEApp.Documents.Add("solidEdge.partdocument")   'create a base part for model A
                        oChildDocument = oSEApp.Documents.Open(strParentFileName)
                        oChildDocument = oSEApp.ActiveDocument
                    ElseIf arrayIndex = 1 Then
                        partModelBase = oSEApp.Documents.Add("solidEdge.partdocument")   'create a base part for model B
                        oChildDocument = oSEApp.Documents.Open(AnotherEditFileName1)
                    ElseIf arrayIndex = 2 Then
                        partModelBase = oSEApp.Documents.Add("solidEdge.partdocument")  'Create a base part for model C
                        oChildDocument = oSEApp.Documents.Open(AnotherEditFileName2)
                    End If
                    partModelBase.Close(False)
                End If

                'Create the model in the part
                errCode = ModelABlock(arrayIndex + 1)

                ' Returning here skips the cleanup below and the assignment to PartFileNames.
                ' Parts saved earlier in this loop are deleted for a new design.
                If errCode <> 0 Then
                    MsgBox(errModelCreation, MsgBoxStyle.Information, Me.Text)
                    oChildDocument.Close(False)
                    If EditFlag = False Then
                        Dim savedIndex As Short
                        For savedIndex = 0 To arrayIndex - 1
                            Kill(arrayFileNames(savedIndex))
                        Next savedIndex
                    End If
                    Return
                End If

                'Save the new part with the new values 
                oSEApp.DisplayAlerts = True
                oChildDocument.Save()

                'Need to pause here to let the save complete
                System.Windows.Forms.Application.DoEvents()
                ' ThreadSuspendFlag is cleared after each save and set again only when the saved
                ' part reports no path.
                ThreadSuspendFlag = False

                'test that the path has been set for the part
                If oChildDocument.Path = "" Then

                    ThreadSuspendFlag = True
                    boolPart = False
                    Exit For
                End If

                'modifications for full file names in assembly manager
                System.Windows.Forms.Application.DoEvents()
                arrayFileNames(arrayIndex) = oChildDocument.FullName

                oChildDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()
                boolPart = True
            Next arrayIndex
            'Error trapping
            If arrayIndex = 0 Then
                If boolPart = False Then
                    oChildDocument.Close(False)
                    System.Windows.Forms.Application.DoEvents()
                    oReference = Nothing
                    oSelectSet = Nothing
                    Me.Close()
                End If
            End If
            If arrayIndex = 1 Then
                If boolPart = False Then
                    ' For a new design, part files already saved for earlier sprockets are deleted,
                    ' so a failed run does not leave a partial set on disk.
                    If EditFlag = False Then
                        Kill(arrayFileNames(0))
                    End If
                    oChildDocument.Close(False)
                    System.Windows.Forms.Application.DoEvents()
                    oReference = Nothing
                    oSelectSet = Nothing
                    Me.Close()
                End If
            End If
            If arrayIndex = 2 Then
                If boolPart = False Then
                    If EditFlag = False Then
                        Kill(arrayFileNames(0))
                        Kill(arrayFileNames(1))
                    End If
                    oChildDocument.Close(False)
                    System.Windows.Forms.Application.DoEvents()
                    oReference = Nothing
                    oSelectSet = Nothing
                    Me.Close()
                End If
            End If
            'Open ByRef these files so they can be used for assembly manager
            If boolPart = True Then
                System.Windows.Forms.Application.DoEvents()
                partModelBase = oSEApp.Documents.Add("solidEdge.partdocument")
                oChildDocument = oSEApp.Documents.Open(arrayFileNames(0))
                System.Windows.Forms.Application.DoEvents()


                'Temporary for part of edit in assembly
                If Chains.NumOfSprocketsInput = 2 Then
                    AnotherEditFileName1 = arrayFileNames(1)
                End If
                If Chains.NumOfSprocketsInput = 3 Then
                    AnotherEditFileName1 = arrayFileNames(1)
                    AnotherEditFileName2 = arrayFileNames(2)
                End If


                'Need to save the properties here as below
                'we close these files as the oChildDocument is referenced within the properties
                Let_SEProperties()
                x.Save_LastCommand(Concat_Data, 6)
                oChildDocument.Save()
                'Save and close file 1
                oChildDocument.Close(False)
                partModelBase.Close(False)

                'Open File 2
                partModelBase = oSEApp.Documents.Add("solidEdge.partdocument")
                oChildDocument = oSEApp.Documents.Open(arrayFileNames(1))

                ' The current sprocket number advances before file 2 is written: with two
                ' sprockets it toggles 1 to 2 or 2 to 1; with three it steps 1 to 2, 2 to 3, 3 to
                ' 1.
                If Chains.NumOfSprocketsInput = 2 Then
                    Select Case CurrentSprocketNumber
                        Case 1
                            CurrentSprocketNumber = 2
                        Case 2
                            CurrentSprocketNumber = 1
                    End Select
                    ' With two sprockets, file 2's only sibling is file 1.
                    AnotherEditFileName1 = arrayFileNames(0)

                End If
                If Chains.NumOfSprocketsInput = 3 Then
                    Select Case CurrentSprocketNumber
                        Case 1
                            CurrentSprocketNumber = 2
                        Case 2
                            CurrentSprocketNumber = 3
                        Case 3
                            CurrentSprocketNumber = 1
                    End Select

                    ' With three sprockets, file 2 sees file 3 as its first sibling and file 1 as
                    ' its second, keeping the same cyclic order as the sprocket number.
                    AnotherEditFileName1 = arrayFileNames(2)
                    AnotherEditFileName2 = arrayFileNames(0)
                End If

                'Need to save the properties here as below
                'file is closed as referenced by oChildDocument within properties
                Let_SEProperties()
                x.Save_LastCommand(Concat_Data, 6)
                oChildDocument.Save()
                'Save and close file 2
                oChildDocument.Close(False)
                partModelBase.Close(False)

                'Open file 3
                If Chains.NumOfSprocketsInput = 3 Then
                    partModelBase = oSEApp.Documents.Add("solidEdge.partdocument")
                    oChildDocument = oSEApp.Documents.Open(arrayFileNames(2))

                    Select Case CurrentSprocketNumber
                        Case 1
                            CurrentSprocketNumber = 2
                        Case 2
                            CurrentSprocketNumber = 3
                        Case 3
                            CurrentSprocketNumber = 1
                    End Select

                    ' File 3 lists file 1 then file 2 as siblings.
                    AnotherEditFileName1 = arrayFileNames(0)
                    AnotherEditFileName2 = arrayFileNames(1)


                    Let_SEProperties()
                    x.Save_LastCommand(Concat_Data, 6)
                    oChildDocument.Save()
                    'Save and close file 3
                    oChildDocument.Close(False)
                    partModelBase.Close(False)

                End If

                ' In edit mode the assembly holding the selected occurrence is updated after its
                ' part files were rewritten.
                If EditFlag = True Then
                    objParent.UpdateDocument()
                End If


                ' The assembly is made active again before occurrences are added, since the part
                ' documents were opened and closed in between.
                If AssemblyDoc = True Then

                    objParent.Activate()
                    System.Windows.Forms.Application.DoEvents()

                    If EditFlag = False Then
                        System.Windows.Forms.Application.DoEvents()
                        ' Only new designs add occurrences, each placed with all six transform
                        ' values zero; edited parts are already in the assembly.
                        objParent.Occurrences.AddWithTransform(arrayFileNames(0), 0, 0, 0, 0, 0, 0)
                        objParent.Occurrences.AddWithTransform(arrayFileNames(1), 0, 0, 0, 0, 0, 0)
                        If Chains.NumOfSprocketsInput = 3 Then
                            objParent.Occurrences.AddWithTransform(arrayFileNames(2), 0, 0, 0, 0, 0, 0)
                        End If

                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
                oReference = Nothing
                oSelectSet = Nothing
            End If

            oChildDocument = Nothing
            objParent = Nothing
            AssemblyDocument = Nothing
            SyncAssemblyDocument = Nothing


            oSEApp = Nothing

            ' Reached on every path except the early Return, so PartFileNames carries whatever
            ' names were recorded in the loop.
            PartFileNames = arrayFileNames


        End Sub

        ''' <summary>
        ''' Like CreatePart, errors are skipped by On Error Resume Next, so a failed relationship
        ''' call does not stop the method.
        ''' </summary>
        Private Sub CreateAssemblyRelations()

            On Error Resume Next

            Dim pSeerModel As New clsChainsModel


            Dim Sprocket1Teeth, Sprocket2Teeth, Sprocket3Teeth, CentreDistance1to2, CentreDistance1to3, CentreDistance2to3 As Double

            ' Tooth counts come from the calculated results for sprockets 1 and 2; sprocket 3 is
            ' read only in the three-sprocket case.
            Sprocket1Teeth = Chains(0).SprocketTeethResult
            Sprocket2Teeth = Chains(1).SprocketTeethResult
            If Chains.NumOfSprocketsInput = 2 Then

                'Deal with Corrected Center distance
                Select Case CorrectedCenterDistanceResultCol_1
                    Case actionDecision.Correct
                        CentreDistance1to2 = Chains.CorrectedCenterDistanceResult_1_2
                    Case rowDecision.AddButNoResult
                        CentreDistance1to2 = Chains.CenterDistanceInput_1_2
                    Case rowDecision.DoNotAdd
                        CentreDistance1to2 = Chains.CenterDistanceResult_1_2
                End Select

                ' New designs place relationships between the parts in PartFileNames; edit mode
                ' changes the existing ones with the same inputs.
                If EditFlag = False Then
                    pSeerModel.RSE_PlaceAssemblyRelationships_2Sprockets(PartFileNames, Sprocket1Teeth, Sprocket2Teeth, CentreDistance1to2)
                Else
                    pSeerModel.RSE_EditAssemblyRelationships_2Sprockets(PartFileNames, Sprocket1Teeth, Sprocket2Teeth, CentreDistance1to2)
                End If
            ElseIf Chains.NumOfSprocketsInput = 3 Then

                'Deal with Corrected Center distance 1-2
                Select Case CorrectedCenterDistanceResultCol_1
                    Case actionDecision.Correct
                        CentreDistance1to2 = Chains.CorrectedCenterDistanceResult_1_2
                    Case rowDecision.AddButNoResult
                        CentreDistance1to2 = Chains.CenterDistanceInput_1_2
                    Case rowDecision.DoNotAdd
                        CentreDistance1to2 = Chains.CenterDistanceResult_1_2
                End Select

                'Deal with Corrected Center distance 1-3
                Select Case CorrectedCenterDistanceResultCol_2
                    Case actionDecision.Correct
                        CentreDistance1to3 = Chains.CorrectedCenterDistanceResult_1_3
                    Case rowDecision.AddButNoResult
                        CentreDistance1to3 = Chains.CenterDistanceInput_1_3
                    Case rowDecision.DoNotAdd
                        CentreDistance1to3 = Chains.CenterDistanceResult_1_3
                End Select

                'Deal with Corrected Center distance 2-3
                Select Case CorrectedCenterDistanceResultCol_3
                    Case actionDecision.Correct
                        CentreDistance2to3 = Chains.CorrectedCenterDistanceResult_2_3
                    Case rowDecision.AddButNoResult
                        CentreDistance2to3 = Chains.CenterDistanceInput_2_3
                    Case rowDecision.DoNotAdd
                        CentreDistance2to3 = Chains.CenterDistanceResult_2_3
                End Select

                Sprocket3Teeth = Chains(2).SprocketTeethResult
                If EditFlag = False Then
                    pSeerModel.RSE_PlaceAssemblyRelationships_3Sprockets(PartFileNames, Sprocket1Teeth, Sprocket2Teeth, Sprocket3Teeth, CentreDistance1to2, CentreDistance1to3, CentreDistance2to3)
                Else
                    pSeerModel.RSE_EditAssemblyRelationships_3Sprockets(PartFileNames, Sprocket1Teeth, Sprocket2Teeth, Sprocket3Teeth, CentreDistance1to2, CentreDistance1to3, CentreDistance2to3)
                End If
            End If
            pSeerModel = Nothing

        End Sub
#End Region

        ''' <summary>
        ''' Opens the given topic of the compiled help file with this form as owner.
        ''' </summary>
        Private Sub ShowHtmlHelp(ChmHelpFileName As String, HtmlTopicFileName As String)

            SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)

        End Sub

#Region "report writing"

#End Region


        ''' <summary>
        ''' The Save As button produces the design report.
        ''' </summary>
        Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click

            StartReportWriting()
        End Sub

#Region "Report Writing Calls"
        ''' <summary>
        ''' An error while building or writing the report is shown, and no report is produced.
        ''' </summary>
        Private Sub StartReportWriting()
            Dim objseerdata As New SEERCommon.SEERReportClass("DTSEERV19")
            Dim arrSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
            Dim arrRow(0) As SEERCommon.SEERReportClass.RowStructure

            Dim lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

            Try
                ' InitializeReportClass fills the header and arrays in place; CreateReport is
                ' reached only if none of its builders threw.
                InitializeReportClass(lReportHeader, arrSubSection, arrRow)

                objseerdata.CreateReport(lReportHeader, arrSubSection, arrRow)

                ' The stored failure reasons are cleared to a single slot only after a report was
                ' created, so after an error they remain for the next attempt.
                ReDim FailReasonStringsForReport(0)


            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Me.Text)
            End Try
        End Sub

        Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)
            ' Starting at -1, the first builder is handed section index 0.
            Dim intSectionCount As Integer = -1
            Dim arrSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
            Dim arrRow(0) As SEERCommon.SEERReportClass.RowStructure

            Dim lNewReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

            Try
                ' The section builders run in a fixed order, each given intSectionCount + 1 and
                ' the counter itself.
                InitializeReportFor_Header(lNewReportHeader)

                InitializeReportFor_Inputs(arrSubSection, arrRow, intSectionCount + 1, intSectionCount)

                InitializeReportFor_MaterialDT(arrSubSection, arrRow, intSectionCount + 1, intSectionCount)

                InitializeReportFor_MaterialSE(arrSubSection, arrRow, intSectionCount + 1, intSectionCount)

                InitializeReportFor_Guide(arrSubSection, arrRow, intSectionCount + 1, intSectionCount)

                InitializeReportFor_Results(arrSubSection, arrRow, intSectionCount + 1, intSectionCount)

                InitializeReportFor_FailureReasons(arrSubSection, arrRow, intSectionCount + 1, intSectionCount)

                ' The last slot of each working array is dropped. For example, UBound 5 (six
                ' slots) resizes the output to five slots, 0 to 4, and copies the first five
                ' entries. A UBound of 0 yields an empty array.
                ReDim lSubSection(UBound(arrSubSection) - 1)
                ReDim lRows(UBound(arrRow) - 1)

                Array.Copy(arrSubSection, lSubSection, UBound(arrSubSection))
                Array.Copy(arrRow, lRows, UBound(arrRow))

                ' The caller's header and arrays are assigned only after all builders succeed. An
                ' exception is rethrown to StartReportWriting, which shows it.
                lReportHeader = lNewReportHeader

            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Fills the report header from the form and, in edit mode, from the summary information of
        ''' the part being edited. Any exception is swallowed, so the report goes ahead with
        ''' whatever fields were set before the failure.
        ''' </summary>
        Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
            Dim SEApp As SolidEdge.Framework.Interop.Application
            Dim objSummaryInfo As SummaryInfo

            Try
                lReportHeader.StrengthValidation = txtStrengthCheck.Text
                lReportHeader.DateCreated = Now()
                lReportHeader.GeneratedBy = System.Environment.UserName
                lReportHeader.ComponentName = ComponentName
                lReportHeader.Standard = StdChoosen

                ' Edit mode expects an assembly to be active, with the edited occurrence first in
                ' its selection set.
                If EditFlag = True Then

                    'check whether we are able to get an instance of SE - should already be open
                    SEApp = GetObject(, "SolidEdge.Application")

                    Dim oSEApp As SolidEdge.Framework.Interop.Application = SEApp
                    Dim oAssemDoc As AssemblyDocument = oSEApp.ActiveDocument
                    Dim oSelectSet As SelectSet = oAssemDoc.SelectSet
                    Dim oReference As SolidEdge.Assembly.Interop.Occurrence = oSelectSet.Item(1)
                    Dim strEditedPartFileName As String = oReference.OccurrenceFileName

                    ' The part is opened only to read its summary information, then closed unsaved
                    ' and the assembly is activated again.
                    Dim ModelDoc As SolidEdge.Part.Interop.PartDocument = oSEApp.Documents.Open(strEditedPartFileName)

                    objSummaryInfo = ModelDoc.SummaryInfo

                    lReportHeader.FileName = strEditedPartFileName
                    lReportHeader.Author = objSummaryInfo.Author
                    lReportHeader.Title = objSummaryInfo.Title
                    lReportHeader.DocumentNumber = objSummaryInfo.DocumentNumber
                    lReportHeader.RevisionNumber = objSummaryInfo.RevisionNumber
                    lReportHeader.ProjectName = objSummaryInfo.ProjectName


                    Me.Focus()
                    ModelDoc.Close(False)
                    oAssemDoc.Activate()
                Else
                    'File related fields
                    lReportHeader.Author = ""
                    lReportHeader.FileName = ""
                    lReportHeader.Title = ""
                    lReportHeader.DocumentNumber = ""
                    lReportHeader.RevisionNumber = ""
                    lReportHeader.ProjectName = ""

                End If

            Catch ex As Exception
            Finally
                objSummaryInfo = Nothing
                SEApp = Nothing
            End Try
        End Sub
#End Region

    End Class
End Namespace
