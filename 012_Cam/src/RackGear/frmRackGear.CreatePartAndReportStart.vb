' Builds the two Solid Edge part files of a rack-and-pinion pair and prepares the data for its
' calculation report. CreatePart either creates the parts from template files found through the
' registry, or reopens the selected part and its partner for editing. It then models each part
' through ModelABlock, saves it, and writes properties into both files that point at each other.
' When an assembly is active, new parts are added to it as occurrences. StartReportWriting calls
' InitializeReportClass, which runs the section builders in a fixed order and passes one shared
' row index from each builder to the next, then hands the trimmed arrays to the report class.
' Form-level state such as EditFlag and the edit file names and gear numbers is read and rewritten
' along the way.
Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    '    *************************************************************
    '    Create 2 Part Files
    '    *************************************************************
    Private Sub CreatePart()
        ' Open a new application session.

        On Error Resume Next
        ' With On Error Resume Next in force, a failing Solid Edge call does not stop the sub:
        ' execution moves on to the next statement. The later checks on the modelling result and
        ' the saved path are what decide whether the run is abandoned.
        Dim MyApp As SolidEdge.Framework.Interop.Application
        Dim MyDoc As SolidEdge.Part.Interop.PartDocument
        Dim NewDoc As SolidEdge.Part.Interop.PartDocument
        Dim AssemDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim SyncAssemDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim SetWindow As Object
        Dim SolidEdgeVolume As Single
        Dim FirstPartDefinition As ModelType
        Dim SecondPartDefinition As ModelType

        ' Full names of the two saved parts: index 0 for the part modelled on the first pass and 1
        ' for the second. They are published as PartFileNames only when both parts were saved.
        Dim PartFiles(1) As String
        Dim FileObj As Object
        Dim InnerSet As SolidEdge.Framework.Interop.SelectSet
        Dim SelectedFileName As String
        Dim RackGearFile As String
        Dim iPartCounter As Short
        Dim PartSaved As Boolean
        Dim IsAssemblyActive As Boolean
        Dim RackGearPartFileName As String

        Dim IOProperties As New SEERCommon.SEERIOProperties

        ' Attaches to the running Solid Edge instance. When the active document is an assembly of
        ' either kind, that document is kept in SetWindow so the finished parts can be added to it
        ' and focus returned to it later.
        MyApp = GetObject(, "SolidEdge.Application")
        If MyApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or MyApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            IsAssemblyActive = True
            If MyApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                SetWindow = AssemDoc
            ElseIf MyApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                SetWindow = SyncAssemDoc
            End If
            SetWindow = MyApp.ActiveDocument
        Else
            IsAssemblyActive = False
        End If

        MyApp = GetObject(, "SolidEdge.Application")

        ' Two passes. Pass 0 builds the first part, which for new parts is the external pinion,
        ' and pass 1 builds the second. For new parts the template path comes from the registry's
        ' template directory, and the second template and model type follow the guide's rack type.
        For iPartCounter = 0 To 1

            If EditFlag = False Then
                Dim RegistryObj As New SEERCommon.SEERRegistryClass("DTSEERV19")

                If iPartCounter = 0 Then
                    RackGearPartFileName = RegistryObj.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.TemplateFilesDirectory) _
                                        & "\" & "SEER_RackExtPinion.par"
                    FirstPartDefinition = ModelType.ExternalPinion
                ElseIf iPartCounter = 1 Then
                    Select Case Me.RackGear.Guide.TypeOfRack
                        Case SEERRackGuide.RackType.RectangularRack
                            RackGearPartFileName = RegistryObj.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.TemplateFilesDirectory) _
                                                & "\" & "SEER_RackRectangularGear.par"
                            SecondPartDefinition = ModelType.RectangularRack
                        Case SEERRackGuide.RackType.CircularRackExternal
                            RackGearPartFileName = RegistryObj.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.TemplateFilesDirectory) _
                                                & "\" & "SEER_RackExtGear.par"
                            SecondPartDefinition = ModelType.ExternalRack
                        Case SEERRackGuide.RackType.CircularRackInternal
                            RackGearPartFileName = RegistryObj.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.TemplateFilesDirectory) _
                                                & "\" & "SEER_RackIntGear.par"
                            SecondPartDefinition = ModelType.InternalRack
                    End Select
                End If
                RegistryObj = Nothing

                MyDoc = MyApp.Documents.Add("solidedge.partdocument", RackGearPartFileName)
            ElseIf EditFlag = True Then

                ' In edit mode, the first selected occurrence in the active document gives the
                ' part to edit, and GetEditFileName supplies the partner file, kept in
                ' AnotherEditFileName for pass 1. Each pass adds a blank part document before
                ' opening the file and closes it afterwards. The model types come from the stored
                ' CurrentGearNumber and AnotherEditGearNumber.
                If iPartCounter = 0 Then
                    SetWindow = MyApp.ActiveDocument

                    InnerSet = SetWindow.SelectSet
                    FileObj = InnerSet.Item(1)
                    SelectedFileName = FileObj.OccurrenceFileName
                    AnotherEditFileName = SEERCommon.FileUtils.GetEditFileName(SelectedFileName, AnotherEditFileName)

                    NewDoc = MyApp.Documents.Add("solidedge.partdocument")
                    MyDoc = MyApp.Documents.Open(SelectedFileName)
                    MyDoc = MyApp.ActiveDocument
                    FirstPartDefinition = CurrentGearNumber
                ElseIf iPartCounter = 1 Then
                    NewDoc = MyApp.Documents.Add("solidedge.partdocument")
                    MyDoc = MyApp.Documents.Open(AnotherEditFileName)
                    SecondPartDefinition = AnotherEditGearNumber
                End If
                NewDoc.Close()
            End If

            ' ModelABlock builds the geometry for the given model type in the open document; any
            ' nonzero return is treated as a failure.
            If iPartCounter = 0 Then
                'Modelled Part the First Time
                SolidEdgeVolume = ModelABlock(FirstPartDefinition)
            ElseIf iPartCounter = 1 Then
                'Modelled Part the Second Time
                SolidEdgeVolume = ModelABlock(SecondPartDefinition)
            End If

            ' On failure the open part is closed. For new parts that fail on pass 1, the already
            ' saved first part file is deleted, so only part of the pair is not left on disk.
            If SolidEdgeVolume <> 0 Then
                MsgBox(errModelCreation, MsgBoxStyle.Information, Me.Text)
                MyDoc.Close()
                If iPartCounter = 1 And Not EditFlag Then
                    Kill(PartFiles(0))
                End If
                Exit Sub
            End If

            ' After saving, an empty Path is taken to mean the part was not written to a file. In
            ' that case ThreadSuspendFlag is raised, the assembly relation is reset to No and the
            ' loop stops early.
            MyApp.DisplayAlerts = True
            MyDoc.Save()
            Application.DoEvents()
            ThreadSuspendFlag = False
            If MyDoc.Path = "" Then
                ThreadSuspendFlag = True
                PartSaved = False
                Me.RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.No
                Exit For
            End If
            Application.DoEvents()
            ' The saved full name is recorded for this pass before the document is closed and
            ' released.
            RackGearFile = MyDoc.FullName
            PartFiles(iPartCounter) = RackGearFile
            MyDoc.Close()
            Application.DoEvents()
            MyDoc = Nothing
            PartSaved = True
        Next iPartCounter


        ' The loop counter shows how the loop ended. After both passes it is 2, so these branches
        ' run only after Exit For, which has also left PartSaved False. Stopping on pass 1 deletes
        ' the first part's file as well.
        If iPartCounter = 0 Then
            If PartSaved = False Then
                MyDoc.Close()
                Application.DoEvents()
                MyDoc = Nothing
                FileObj = Nothing
                SetWindow = Nothing
                AssemDoc = Nothing
                SyncAssemDoc = Nothing
                MyApp = Nothing
            End If
        End If
        If iPartCounter = 1 Then
            If PartSaved = False Then
                Kill(PartFiles(0))
            End If
            MyDoc.Close()
            Application.DoEvents()
            FileObj = Nothing
            SetWindow = Nothing
            AssemDoc = Nothing
            SyncAssemDoc = Nothing
            InnerSet = Nothing
            MyDoc = Nothing
            MyApp = Nothing
        End If

        ' PartSaved is True here only when both passes completed. Each part is reopened and given
        ' its own model type plus the other part's file name and type before Let_SEProperties
        ' runs, and the values are swapped for the second file, so the two files refer to each
        ' other.
        If PartSaved = True Then
            NewDoc = MyApp.Documents.Add("solidedge.partdocument")
            MyDoc = MyApp.Documents.Open(PartFiles(0))

            CurrentGearNumber = FirstPartDefinition
            AnotherEditFileName = PartFiles(1)
            AnotherEditGearNumber = SecondPartDefinition
            Let_SEProperties()
            MyDoc.Save()
            MyDoc.Close()
            NewDoc.Close()

            NewDoc = MyApp.Documents.Add("solidedge.partdocument")
            MyDoc = MyApp.Documents.Open(PartFiles(1))

            CurrentGearNumber = SecondPartDefinition
            AnotherEditFileName = PartFiles(0)
            AnotherEditGearNumber = FirstPartDefinition
            Let_SEProperties()
            ' The last-command data is saved once, while the second part is open.
            IOProperties.Save_LastCommand(Concat_Data(), 5)
            MyDoc.Save()
            MyDoc.Close()
            NewDoc.Close()

            ' New parts are inserted into the active assembly at the origin with no rotation. In
            ' edit mode only the focus is returned to the assembly.
            If IsAssemblyActive = True Then
                Application.DoEvents()
                If Not EditFlag Then

                    SetWindow.Activate() 'Puts the focus on the SetWindow
                    SetWindow.Occurrences.AddWithTransform(PartFiles(0), 0, 0, 0, 0, 0, 0)
                    SetWindow.Occurrences.AddWithTransform(PartFiles(1), 0, 0, 0, 0, 0, 0)
                    Application.DoEvents()

                    Select Case Me.RackGear.Guide.AssemblyRelation
                        Case SEERRackGuide.RackAssemblyRelation.Mate

                        Case SEERRackGuide.RackAssemblyRelation.Collinear
                    End Select
                End If
                SetWindow.Activate() 'Puts the focus on the SetWindow
                Application.DoEvents()
            End If

            ' Releases the Solid Edge references before both file names are published through
            ' PartFileNames.
            FileObj = Nothing
            SetWindow = Nothing
            AssemDoc = Nothing
            SyncAssemDoc = Nothing
            InnerSet = Nothing
            MyDoc = Nothing
            SetWindow = Nothing
            MyApp = Nothing
            '*************************************************************
            'Part File Location
            '*************************************************************
            PartFileNames = PartFiles
            '*************************************************************
        End If

    End Sub


    ''' <summary>
    ''' Builds the report data and passes it to the report class. Any exception from building or
    ''' creating the report is shown to the user instead of propagating.
    ''' </summary>
    Private Sub StartReportWriting()
        Dim ReportRackGearObj As SEERCommon.SEERReportClass
        Dim SubSectionsUserInfo() As SEERCommon.SEERReportClass.SubSectionStructure
        Dim RowsUserInfo() As SEERCommon.SEERReportClass.RowStructure
        Dim ReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

        ReportRackGearObj = New SEERCommon.SEERReportClass("DTSEERV19")
        ReportHeader = New SEERCommon.SEERReportClass.ReportHeaderStructure
        ' These single-element arrays are placeholders. InitializeReportClass replaces them
        ' through ByRef with arrays sized to the filled content.
        ReDim SubSectionsUserInfo(0)
        ReDim RowsUserInfo(0)
        Try

            'Initialize the Report Class
            InitializeReportClass(ReportHeader, SubSectionsUserInfo, RowsUserInfo)

            'Add Report Header, SubHeadings and Rows of Information to the Report
            ReportRackGearObj.CreateReport(ReportHeader, SubSectionsUserInfo, RowsUserInfo)
            ' The fail reasons are cleared after CreateReport returns; if any step throws,
            ' the user is shown the message and the fail reasons are cleared as well.
            ReDim FailReasonStringsForReport(0)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Me.Text)
            ReDim FailReasonStringsForReport(0)
        End Try
    End Sub


    ''' <summary>
    ''' Collects the report header and all sections. Each builder writes into TempSubSection and
    ''' TempRows, starting at LastReportRow + 1 and returning its last written row in LastReportRow,
    ''' so sections follow one another without gaps. The call order is the order of the report.
    ''' </summary>
    Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, _
                        ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, _
                        ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)
        Dim LastReportRow As Integer

        ' Starting at -1 makes the first section begin at row 0.
        LastReportRow = -1

        ' Builders fill the trailing element and then append a new empty one, so these arrays end
        ' with one unused slot.
        Dim TempSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
        Dim TempRows(0) As SEERCommon.SEERReportClass.RowStructure
        Dim RR As SEERCommon.SEERReportClass.ReportHeaderStructure

        Try
            '* Coloumn 1 : Standard Name
            '* Coloumn 2 : Material Name
            '* Coloumn 3 : Acceptable value
            InitializeReportFor_Header(RR)

            InitializeReportFor_Inputs(TempSubSection, TempRows, LastReportRow + 1, LastReportRow)

            InitializeReportFor_MaterialDT(TempSubSection, TempRows, LastReportRow + 1, LastReportRow)
            InitializeReportFor_MaterialSE(TempSubSection, TempRows, LastReportRow + 1, LastReportRow)


            InitializeReportFor_Guide(TempSubSection, TempRows, LastReportRow + 1, LastReportRow)

            InitializeReportFor_Results(TempSubSection, TempRows, LastReportRow + 1, LastReportRow)

            InitializeReportFor_FailureReasons(TempSubSection, TempRows, LastReportRow + 1, LastReportRow)

            ' Trimming drops that slot. With six rows filled, TempRows has seven elements and
            ' UBound 6, so lRows is redimensioned to indices 0 to 5 and six rows are copied.
            ReDim lSubSection(UBound(TempSubSection) - 1)
            ReDim lRows(UBound(TempRows) - 1)
            Array.Copy(TempSubSection, lSubSection, UBound(TempSubSection))
            Array.Copy(TempRows, lRows, UBound(TempRows))

            lReportHeader = RR

        Catch ex As Exception
            ' Rethrown unchanged so StartReportWriting shows the message.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Fills the header from the form and shared fields. In edit mode it also opens the selected
    ''' occurrence's part file to read its summary information, closes it and reactivates the
    ''' assembly. Without EditFlag, the file and document fields are left empty.
    ''' </summary>
    Private Sub InitializeReportFor_Header(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure)
        Dim MyAppSE As SolidEdge.Framework.Interop.Application
        Dim MyDocSE As SolidEdge.Framework.Interop.SummaryInfo
        ' Open a new application session.

        Try

            lReportHeader.StrengthValidation = Me.txtStrengthValidation.Text    'Fetch Strength Validation
            lReportHeader.DateCreated = CStr(Now)                         'Fetch Date
            lReportHeader.GeneratedBy = Environment.UserName()            'Fetch GenerateBy
            lReportHeader.ComponentName = ComponentName                   'Fetch ComponentName
            lReportHeader.Standard = StdChoosen                           'Fetch Standard Name

            If EditFlag = True Then

                MyAppSE = GetObject(, "SolidEdge.Application")
                Dim MyActiveAssDoc As SolidEdge.Assembly.Interop.AssemblyDocument
                MyActiveAssDoc = CType(MyAppSE.ActiveDocument, SolidEdge.Assembly.Interop.AssemblyDocument)
                Dim InnerSet As SolidEdge.Assembly.Interop.Occurrence
                Dim FileObj As String
                Dim tempDoc As SolidEdge.Part.Interop.PartDocument
                ' Takes the first item of the assembly's selection as the occurrence being edited.
                InnerSet = CType(MyActiveAssDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence)

                FileObj = InnerSet.OccurrenceFileName
                tempDoc = CType(MyAppSE.Documents.Open(FileObj), SolidEdge.Part.Interop.PartDocument)

                MyDocSE = tempDoc.SummaryInfo

                lReportHeader.FileName = FileObj                       'Fetch FileName
                lReportHeader.Author = MyDocSE.Author                  'Fetch Author
                lReportHeader.Title = MyDocSE.Title                    'Fetch Title
                lReportHeader.DocumentNumber = MyDocSE.DocumentNumber  'Fetch DocumentNumber
                lReportHeader.RevisionNumber = MyDocSE.RevisionNumber  'Fetch VersionNumber
                lReportHeader.ProjectName = MyDocSE.ProjectName        'Fetch ProjectName

                Me.Focus()
                tempDoc.Close()
                MyActiveAssDoc.Activate()
            Else
                lReportHeader.Author = ""               'Fetch Author
                lReportHeader.FileName = ""             'Fetch FileName
                lReportHeader.Title = ""                'Fetch Title
                lReportHeader.DocumentNumber = ""       'Fetch DocumentNumber
                lReportHeader.RevisionNumber = ""       'Fetch VersionNumber
                lReportHeader.ProjectName = ""        'Fetch ProjectName
            End If

        Catch ex As Exception
        Finally
            ' The empty Catch swallows any failure, so the header keeps whatever fields were set
            ' before it. This Finally block then releases the Solid Edge references.
            MyDocSE = Nothing
            MyAppSE = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds one unheaded section of type Section with six rows: the pinion material name with its
    ''' contact and bending stress in MPa, then the same three rows for the rack.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, _
                                        ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, _
                                        ByVal lRowsStartIndex As Integer, _
                                        ByRef lRowsLastIndex As Integer)
        Dim iRowCounter As Integer
        Dim iLastSectionsIndex As Integer

        ' The section is written into the spare last slot, and a new spare is appended after it.
        iLastSectionsIndex = UBound(lSubSection)
        lSubSection(iLastSectionsIndex).SubSectionHeading = ""
        lSubSection(iLastSectionsIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.Section
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        ' The decrement here and the increment before each row make the first row land exactly on
        ' lRowsStartIndex. That index must be an existing element, namely the spare slot left by
        ' the previous builder.
        iRowCounter = lRowsStartIndex
        iRowCounter = iRowCounter - 1

        'Set properties for each row being created
        iRowCounter = iRowCounter + 1
        lRows(iRowCounter).SubSectionType = lSubSection(iLastSectionsIndex).SubSectionType
        ' The leading line break starts each material group on a new line in the report text.
        lRows(iRowCounter).RowText = vbCrLf & AdvancedPinion & " " & MaterialCaption
        lRows(iRowCounter).RowValue = ArrayMaterial(mat1ID)
        ' Each row is followed by growing the array by one, keeping a spare slot for the next row
        ' or builder to write into.
        ReDim Preserve lRows(UBound(lRows) + 1)

        iRowCounter = iRowCounter + 1
        lRows(iRowCounter).SubSectionType = lSubSection(iLastSectionsIndex).SubSectionType
        lRows(iRowCounter).RowText = MaterialContactStress
        lRows(iRowCounter).RowValue = CStr(Me.RackGear.ContactStress1)
        lRows(iRowCounter).RowUnit = UnitMPa
        ReDim Preserve lRows(UBound(lRows) + 1)

        iRowCounter = iRowCounter + 1
        lRows(iRowCounter).SubSectionType = lSubSection(iLastSectionsIndex).SubSectionType
        lRows(iRowCounter).RowText = MaterialBendingStress
        lRows(iRowCounter).RowValue = CStr(Me.RackGear.BendingStress1)
        lRows(iRowCounter).RowUnit = UnitMPa
        ReDim Preserve lRows(UBound(lRows) + 1)

        iRowCounter = iRowCounter + 1
        lRows(iRowCounter).SubSectionType = lSubSection(iLastSectionsIndex).SubSectionType
        lRows(iRowCounter).RowText = vbCrLf & AdvancedRack & " " & MaterialCaption
        lRows(iRowCounter).RowValue = ArrayMaterial(mat2ID)
        ReDim Preserve lRows(UBound(lRows) + 1)

        iRowCounter = iRowCounter + 1
        lRows(iRowCounter).SubSectionType = lSubSection(iLastSectionsIndex).SubSectionType
        lRows(iRowCounter).RowText = MaterialContactStress
        lRows(iRowCounter).RowValue = CStr(Me.RackGear.ContactStress2)
        lRows(iRowCounter).RowUnit = UnitMPa
        ReDim Preserve lRows(UBound(lRows) + 1)

        iRowCounter = iRowCounter + 1
        lRows(iRowCounter).SubSectionType = lSubSection(iLastSectionsIndex).SubSectionType
        lRows(iRowCounter).RowText = MaterialBendingStress
        lRows(iRowCounter).RowValue = CStr(Me.RackGear.BendingStress2)
        lRows(iRowCounter).RowUnit = UnitMPa
        ReDim Preserve lRows(UBound(lRows) + 1)

        ' Example: called with start 0 on a one-element array, rows 0 to 5 are written, the array
        ' ends with seven elements, and 5 is returned here.
        lRowsLastIndex = iRowCounter
    End Sub
End Class
End Namespace
