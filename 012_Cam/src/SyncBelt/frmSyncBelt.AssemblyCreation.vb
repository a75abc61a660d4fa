Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic 'imports Visual Basic library.
Imports System.Math

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

#Region "Module Variables"
#End Region

    Private Sub CreatePart()
        Dim SolidEdgeApplication As SolidEdge.Framework.Interop.Application

        Dim NewSolidEdgeDocument As SolidEdge.Part.Interop.PartDocument = Nothing
        Dim PartDocument As SolidEdge.Part.Interop.PartDocument
        Dim AssemblyDocument, SyncAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim TypeOfDocument As Object
        Dim item As Object
        Dim itemSelectSet As SolidEdge.Framework.Interop.SelectSet
        Dim TempFileName As String
        Dim ErrorCode As Int16
        Dim FN(2) As String
        Dim EditFileName As String
        Dim i As Short
        Dim Result As Boolean
        Dim AssemblyTypeDocuments As Boolean
        Dim TempText As String
        Dim IOSavedCommand As New SEERCommon.SEERIOProperties
        'Create a part file

        'If file in edit mode, get the file name.
        SolidEdgeApplication = GetObject(, "SolidEdge.Application")
        If SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument _
            Or SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            AssemblyTypeDocuments = True
            If SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                TypeOfDocument = AssemblyDocument
            ElseIf SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                TypeOfDocument = SyncAssemblyDocument
            End If
            TypeOfDocument = SolidEdgeApplication.ActiveDocument
            If EditFlag = True Then
                itemSelectSet = TypeOfDocument.SelectSet
                item = itemSelectSet.Item(1)
                TempFileName = item.OccurrenceFileName
                ' In edit mode the other pulleys' file names are found from the selected
                ' occurrence's file, so pulleys 2 and 3 can be reopened below.
                AnotherEditFileName1 = SEERCommon.FileUtils.GetEditFileName(TempFileName, AnotherEditFileName1)  'used common class module
                AnotherEditFileName2 = SEERCommon.FileUtils.GetEditFileName(TempFileName, AnotherEditFileName2)
            End If
        Else
            AssemblyTypeDocuments = False
        End If

        'Add a new part document to the collection.
        SolidEdgeApplication = GetObject(, "SolidEdge.Application")

        ' FN holds three names, so at most three pulleys are handled; index i is zero-based while
        ' the pulley numbers passed to ModelABlock start at 1.
        For i = 0 To SyncBelt.NumberOfPullys - 1
            If Not EditFlag Then
                Dim SEERReg As New SEERCommon.SEERRegistryClass("DTSEERV19")
                TempText = SEERReg.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.GeneralStartTopPlusDataDir) & "\SEER_SyncBeltsPulley.par"
                SEERReg = Nothing
                'Add a new part document to the collection.
                PartDocument = SolidEdgeApplication.Documents.Add("solidedge.partdocument", TempText)
                ' New drives always start numbering at pulley 1; in edit mode CurrentPulleyNumber
                ' keeps the number it already has.
                If i = 0 Then CurrentPulleyNumber = 1
            Else
                If i = 0 Then 'for edit mode of part, just open the selected occurance file.
                    TypeOfDocument = SolidEdgeApplication.ActiveDocument
                    itemSelectSet = TypeOfDocument.SelectSet
                    item = itemSelectSet.Item(1)
                    TempFileName = item.OccurrenceFileName
                    ' A blank part is added before the pulley file is opened and is closed unsaved
                    ' once the file is open.
                    NewSolidEdgeDocument = SolidEdgeApplication.Documents.Add("solidedge.partdocument")
                    PartDocument = SolidEdgeApplication.Documents.Open(TempFileName)
                    PartDocument = SolidEdgeApplication.ActiveDocument
                ElseIf i = 1 Then
                    NewSolidEdgeDocument = SolidEdgeApplication.Documents.Add("solidedge.partdocument")
                    PartDocument = SolidEdgeApplication.Documents.Open(AnotherEditFileName1)
                ElseIf i = 2 Then
                    NewSolidEdgeDocument = SolidEdgeApplication.Documents.Add("solidedge.partdocument")
                    PartDocument = SolidEdgeApplication.Documents.Open(AnotherEditFileName2)
                End If
                NewSolidEdgeDocument.Close(False)
            End If


            'Model the part document.
            ErrorCode = ModelABlock(CShort(i + 1))
            ' On a modelling error the routine leaves at once, so PartFileNames is not updated; the
            ' files saved for earlier pulleys of a new design are deleted.
            If ErrorCode Then
                MsgBox(errModelCreation, MsgBoxStyle.Information, Text)
                PartDocument.Close(False)
                If Not EditFlag Then
                    For j As Short = 0 To i - 1
                        Kill(FN(j))
                    Next
                End If
                Exit Sub
            End If

            'Save the part document.
            SolidEdgeApplication.DisplayAlerts = True

            PartDocument.Save()

            System.Windows.Forms.Application.DoEvents()

            ThreadSuspendFlag = False

            ' An empty path means the save produced no file; the loop stops with Result False so
            ' the cleanup below runs.
            If PartDocument.Path = "" Then
                Result = False
                ThreadSuspendFlag = True
                Exit For
            End If
            System.Windows.Forms.Application.DoEvents()

            EditFileName = PartDocument.FullName

            'Save the file names
            FN(i) = EditFileName
            PartDocument.Close(False)
            System.Windows.Forms.Application.DoEvents()
            Result = True
        Next i

        ' After Exit For, i is the index of the pulley that failed, so FN(0) to FN(i-1) are the
        ' saved files to delete for a new design (an edit keeps the files it reopened). After a
        ' full loop i equals NumberOfPullys and Result is True, so none of these blocks act.
        If i = 0 Then
            If Not Result Then
                PartDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()
                item = Nothing
                itemSelectSet = Nothing
                ' Closing the form does not end this routine; with Result False it skips to the
                ' final release of references.
                Me.Close()
            End If
        End If
        If i = 1 Then
            If Not Result Then
                If Not EditFlag Then Kill(FN(0))
                PartDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()
                item = Nothing
                itemSelectSet = Nothing
                Me.Close()
            End If
        End If
        If i = 2 Then
            If Not Result Then
                If Not EditFlag Then
                    Kill(FN(0))
                    Kill(FN(1))
                End If
                PartDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()
                item = Nothing
                itemSelectSet = Nothing
                Me.Close()
            End If
        End If

        'add pulley parameters to the document
        'Continue only if result was not even false

        If Result Then
            System.Windows.Forms.Application.DoEvents()

            'Add a new part document to the collection.
            NewSolidEdgeDocument = SolidEdgeApplication.Documents.Add("solidedge.partdocument")
            'open the part file.
            PartDocument = SolidEdgeApplication.Documents.Open(FN(0))
            System.Windows.Forms.Application.DoEvents()

            ' Partner files for the first part are the other saved pulleys, in order.
            If Me.SyncBelt.NumberOfPullys = 2 Then
                AnotherEditFileName1 = FN(1)
            End If
            If Me.SyncBelt.NumberOfPullys = 3 Then
                AnotherEditFileName1 = FN(1)
                AnotherEditFileName2 = FN(2)
            End If


            Let_SEProperties()
            ' Saved after each part, so the stored last command matches the part written last.
            IOSavedCommand.Save_LastCommand(Concat_Data(), 9)
            PartDocument.Save()

            PartDocument.Close(False)
            NewSolidEdgeDocument.Close(False)

            'open the part file.
            NewSolidEdgeDocument = SolidEdgeApplication.Documents.Add("solidedge.partdocument")
            PartDocument = SolidEdgeApplication.Documents.Open(FN(1))
            'get smaller pully document

            If Me.SyncBelt.NumberOfPullys = 2 Then
                ' The pulley number moves on one step per part so the parts get distinct numbers.
                ' For three pulleys starting at 1 the parts get 1, 2, 3, with partners FN(1),FN(2)
                ' then FN(2),FN(0) then FN(0),FN(1).
                Select Case CurrentPulleyNumber
                    Case 1
                        CurrentPulleyNumber = 2

                    Case 2
                        CurrentPulleyNumber = 1
                End Select

                AnotherEditFileName1 = FN(0)
            End If

            If Me.SyncBelt.NumberOfPullys = 3 Then
                Select Case CurrentPulleyNumber
                    Case 1
                        CurrentPulleyNumber = 2

                    Case 2
                        CurrentPulleyNumber = 3

                    Case 3
                        CurrentPulleyNumber = 1
                End Select
                AnotherEditFileName1 = FN(2)
                AnotherEditFileName2 = FN(0)
            End If

            Let_SEProperties()
            IOSavedCommand.Save_LastCommand(Concat_Data(), 9)

            PartDocument.Save()

            PartDocument.Close(False)
            NewSolidEdgeDocument.Close(False)
            If Me.SyncBelt.NumberOfPullys = 3 Then
                'open the part file.
                NewSolidEdgeDocument = SolidEdgeApplication.Documents.Add("solidedge.partdocument")
                PartDocument = SolidEdgeApplication.Documents.Open(FN(2))

                Select Case CurrentPulleyNumber
                    Case 1
                        CurrentPulleyNumber = 2

                    Case 2
                        CurrentPulleyNumber = 3

                    Case 3
                        CurrentPulleyNumber = 1
                End Select
                AnotherEditFileName1 = FN(0)
                AnotherEditFileName2 = FN(1)

                Let_SEProperties()
                IOSavedCommand.Save_LastCommand(Concat_Data(), 9)

                PartDocument.Save()
                PartDocument.Close(False)
                NewSolidEdgeDocument.Close(False)
            End If

            ' In edit mode the parts were changed in place, so the assembly is refreshed rather
            ' than getting new occurrences.
            If EditFlag Then
                'Update the document.
                TypeOfDocument.UpdateDocument()
            End If
            If AssemblyTypeDocuments = True Then
                'Activate the document.
                TypeOfDocument.Activate()
                System.Windows.Forms.Application.DoEvents()

                If EditFlag = False Then
                    System.Windows.Forms.Application.DoEvents()

                    'Add the new part to the occurrences collection.
                    TypeOfDocument.Occurrences.AddWithTransform(FN(0), 0, 0, 0, 0, 0, 0)
                    TypeOfDocument.Occurrences.AddWithTransform(FN(1), 0, 0, 0, 0, 0, 0)
                    If Me.SyncBelt.NumberOfPullys = 3 Then
                        TypeOfDocument.Occurrences.AddWithTransform(FN(2), 0, 0, 0, 0, 0, 0)
                    End If

                End If
                System.Windows.Forms.Application.DoEvents()
            End If

            ''After you are all done
            item = Nothing
            TypeOfDocument = Nothing
            AssemblyDocument = Nothing
            SyncAssemblyDocument = Nothing
            itemSelectSet = Nothing
        End If

        PartDocument = Nothing
        item = Nothing
        TypeOfDocument = Nothing
        AssemblyDocument = Nothing
        SyncAssemblyDocument = Nothing
        SolidEdgeApplication = Nothing
        ' CreateAssemblyRelations reads the saved file names from here.
        PartFileNames = FN
    End Sub

    ''' <summary>
    ''' Adds or edits the relations that place the pulleys apart by the chosen center distances.
    ''' </summary>
    Private Sub CreateAssemblyRelations()
        ' Any failing call is skipped, so a failed step does not stop the remaining relations.
        On Error Resume Next
        'This sub will create assembly relationships between all sync belts
        'designed.

        Dim RSEModel As New SEERModel.clsSyncBeltsModel

        Dim P1Teeth As Double
        Dim P2Teeth As Double
        Dim P3Teeth As Double
        Dim C1D As Double
        Dim C2D As Double
        Dim C3D As Double
        P1Teeth = SyncBelt(0).NumberOfTeethResult
        P2Teeth = SyncBelt(1).NumberOfTeethResult

        ' For each pulley pair the corrected center distance is used when its flag is 0; otherwise
        ' the flag for the pair picks the entered distance (0) or the calculated one (DoNotAdd).
        ' For any other flag value the distance stays 0.
        If SyncBelt.NumberOfPullys = 2 Then
            'Then take into account which center distance was added or not
            ' Check to see if corrected CD was calculated
            If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                C1D = SyncBelt.CorrectedCenterDistanceResult_1_2
            Else
                ' Corrected CD was not calculated, so check to see which CD the
                ' user chose to add to the sketch
                If CenterDistanceFlag_1_2 = AddAsPerGuide.Add Then
                    C1D = SyncBelt.CenterDistance_1_2
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    C1D = SyncBelt.CenterDistanceResult_1_2
                End If
            End If

            ' New parts get new relations; in edit mode the existing relations are changed. Both
            ' use PartFileNames, so CreatePart must run first.
            If EditFlag = False Then
                RSEModel.RSE_PlaceAssemblyRelationships_2Pulleys(PartFileNames, _
                                                          P1Teeth, P2Teeth, C1D)
            Else
                RSEModel.RSE_EditAssemblyRelationships_2Pulleys(PartFileNames, _
                                                          P1Teeth, P2Teeth, C1D)
            End If
        ElseIf SyncBelt.NumberOfPullys = 3 Then
            'set Center distance for 1 & 2
            If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                C1D = SyncBelt.CorrectedCenterDistanceResult_1_2
            Else
                ' Corrected CD was not calculated, so check to see which CD the
                ' user chose to add to the sketch
                If CenterDistanceFlag_1_2 = AddAsPerGuide.Add Then
                    C1D = SyncBelt.CenterDistance_1_2
                ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                    C1D = SyncBelt.CenterDistanceResult_1_2
                End If
            End If

            'set Center distance for 1 & 3
            If CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add Then
                C2D = SyncBelt.CorrectedCenterDistanceResult_1_3
            Else
                ' Corrected CD was not calculated, so check to see which CD the
                ' user chose to add to the sketch
                If CenterDistanceFlag_1_3 = AddAsPerGuide.Add Then
                    C2D = SyncBelt.CenterDistance_1_3
                ElseIf CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                    C2D = SyncBelt.CenterDistanceResult_1_3
                End If
            End If

            'set Center distance for 2 & 3
            If CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                C3D = SyncBelt.CorrectedCenterDistanceResult_2_3
            Else
                ' Corrected CD was not calculated, so check to see which CD the
                ' user chose to add to the sketch
                If CenterDistanceFlag_2_3 = AddAsPerGuide.Add Then
                    C3D = SyncBelt.CenterDistance_2_3
                ElseIf CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                    C3D = SyncBelt.CenterDistanceResult_2_3
                End If
            End If

            P3Teeth = SyncBelt(2).NumberOfTeethResult

            If EditFlag = False Then
                'The new part are all created and saved.
                'Now create the assembly relations
                RSEModel.RSE_PlaceAssemblyRelationships_3Pulleys(PartFileNames, P1Teeth, P2Teeth, P3Teeth, C1D, C2D, C3D)
            Else
                RSEModel.RSE_EditAssemblyRelationships_3Pulleys(PartFileNames, P1Teeth, P2Teeth, P3Teeth, C1D, C2D, C3D)
            End If
        End If
        RSEModel = Nothing
    End Sub

End Class
End Namespace
