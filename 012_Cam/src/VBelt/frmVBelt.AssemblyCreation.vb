' Builds one Solid Edge part file for each sheave of a V-belt drive and then links those parts in
' the active assembly. CreatePart connects to a running Solid Edge session. It creates one part
' per sheave, or reopens the existing parts when EditFlag is set, models each through ModelABlock
' and saves it. It then reopens each saved file to write its properties together with the paths of
' the other sheaves. It leaves the saved paths in PartFileNames, which CreateAssemblyRelations
' reads to place or edit the relations that set the pitch diameters and center distances, so
' CreatePart must run first. Both methods share form state such as EditFlag, VBelt,
' CurrentPulleyNumber and the AnotherEditFileName fields.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal

Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form

#Region "Public Variables"
#End Region

#Region "Private Variables"
#End Region

#Region "Create Part Block"
    ''' <summary>
    ''' GetObject without a path attaches to an already running Solid Edge instance and raises an
    ''' error if none is running. If any sheave fails, the remaining sheaves are not processed.
    ''' </summary>
    Private Sub CreatePart()
        Dim SolidEdgeApplication As SolidEdge.Framework.Interop.Application
        Dim SolidEdgePulleyBlockDocument As SolidEdge.Part.Interop.PartDocument = Nothing
        Dim SolidEdgePartDocument As SolidEdge.Part.Interop.PartDocument
        Dim SolidEdgePulleyBlockAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim SolidEdgeMotorBlockSyncAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim objActiveDocument As Object
        Dim PartDoc As Object
        Dim SelSet As SolidEdge.Framework.Interop.SelectSet
        Dim objDoc As String
        Dim RetVal As Short
        ' Holds up to three saved part paths, indexed by sheave from 0. With two sheaves, element
        ' 2 stays Nothing.
        Dim FullFileName(2) As String
        Dim pulley As Short
        Dim FilePath As String
        Dim OkFlag As Boolean
        Dim ActiveDocFound As Boolean

        Dim CalrotorProperties As New SEERCommon.SEERIOProperties

        SolidEdgeApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        ' An open assembly, ordinary or synchronous, is kept so the finished parts can be added to
        ' it or refreshed. With any other active document, the parts are still created and saved
        ' but not placed.
        If SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            ActiveDocFound = True

            If SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                objActiveDocument = SolidEdgePulleyBlockAssemblyDocument
            ElseIf SolidEdgeApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                objActiveDocument = SolidEdgeMotorBlockSyncAssemblyDocument
            End If
            objActiveDocument = CType(SolidEdgeApplication.ActiveDocument, Object)
        Else
            ActiveDocFound = False
        End If

        SolidEdgeApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        'for each sheave create the part files
        For pulley = 0 To VBelt.NumberOfPullys - 1

            If EditFlag = False Then
                'new part........
                Dim objRegistry = New SEERCommon.SEERRegistryClass("DTSEERV19")

                ' Each new sheave starts from the CALROTOR_VBeltsPulley.par template in the
                ' data-transfer folder read from the registry.
                FilePath = objRegistry.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.DataTransferPath) & "\CALROTOR_VBeltsPulley.par"
                objRegistry = Nothing

                SolidEdgePartDocument = CType(SolidEdgeApplication.Documents.Add("solidedge.partdocument", FilePath), SolidEdge.Part.Interop.PartDocument)
            Else
                'edit blank part.........
                If pulley = 0 Then
                    ' In edit mode the first sheave is the first item in the active assembly's
                    ' selection. Sheaves two and three come from the paths held in
                    ' AnotherEditFileName1 and AnotherEditFileName2.
                    objActiveDocument = CType(SolidEdgeApplication.ActiveDocument, Object)

                    SelSet = objActiveDocument.SelectSet

                    PartDoc = SelSet.Item(1)
                    objDoc = PartDoc.OccurrenceFileName
                    SolidEdgePulleyBlockDocument = CType(SolidEdgeApplication.Documents.Add("solidedge.partdocument"), SolidEdge.Part.Interop.PartDocument)
                    SolidEdgePartDocument = CType(SolidEdgeApplication.Documents.Open(objDoc), SolidEdge.Part.Interop.PartDocument)

                    ' The part is read back from ActiveDocument, so the selected occurrence's file
                    ' must open as a part document, or the cast fails.
                    SolidEdgePartDocument = CType(SolidEdgeApplication.ActiveDocument, SolidEdge.Part.Interop.PartDocument)
                ElseIf pulley = 1 Then
                    SolidEdgePulleyBlockDocument = CType(SolidEdgeApplication.Documents.Add("solidedge.partdocument"), SolidEdge.Part.Interop.PartDocument)
                    SolidEdgePartDocument = CType(SolidEdgeApplication.Documents.Open(AnotherEditFileName1), SolidEdge.Part.Interop.PartDocument)
                ElseIf pulley = 2 Then
                    SolidEdgePulleyBlockDocument = CType(SolidEdgeApplication.Documents.Add("solidedge.partdocument"), SolidEdge.Part.Interop.PartDocument)
                    SolidEdgePartDocument = CType(SolidEdgeApplication.Documents.Open(AnotherEditFileName2), SolidEdge.Part.Interop.PartDocument)
                End If
                ' The blank part added just before each Open is closed without saving once the
                ' sheave file is open.
                SolidEdgePulleyBlockDocument.Close(False)
            End If
            'create model
            RetVal = ModelABlock(CShort(pulley + 1))
            ' A nonzero result from ModelABlock aborts the whole command; files already saved for
            ' earlier sheaves of a new design are deleted.
            If RetVal <> 0 Then
                MsgBox(errModelCreation, MsgBoxStyle.Information, Me.Text)
                SolidEdgePartDocument.Close(False)
                If Not EditFlag Then
                    ' j covers only the sheaves already saved. For example, a failure on the
                    ' second sheave deletes FullFileName(0) only, and for pulley = 0 the loop body
                    ' does not run.
                    For j As Short = 0 To pulley - 1
                        Kill(FullFileName(j))
                    Next
                End If
                Exit Sub
            End If
            ' Alerts are switched on before Save, so any prompt Solid Edge raises during the save
            ' is shown.
            SolidEdgeApplication.DisplayAlerts = True
            SolidEdgePartDocument.Save()
            System.Windows.Forms.Application.DoEvents()

            ' ThreadSuspendFlag is cleared for each sheave and set again only when a save leaves
            ' the part without a path.
            ThreadSuspendFlag = False

            ' An empty Path after Save means the part was not written to a file. The loop stops
            ' with that document still open, and the failure blocks below close it.
            If SolidEdgePartDocument.Path = "" Then
                OkFlag = False
                ThreadSuspendFlag = True
                Exit For
            Else
                System.Windows.Forms.Application.DoEvents()
                ' FullName is read before Close and is the path used for every later reopen,
                ' deletion and placement.
                FullFileName(pulley) = SolidEdgePartDocument.FullName
                SolidEdgePartDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()
                OkFlag = True
            End If
        Next

        ' After Exit For, pulley holds the index of the sheave that failed. For example, a failure
        ' on the third sheave leaves pulley = 2, and the files of sheaves 0 and 1 are deleted (for
        ' a new design; an edit keeps the files it reopened).
        ' These blocks act only when OkFlag is False.
        If pulley = 0 Then
            If OkFlag = False Then
                SolidEdgePartDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()

                PartDoc = Nothing
                SelSet = Nothing
            End If
        End If

        If pulley = 1 Then
            If OkFlag = False Then
                If Not EditFlag Then Kill(FullFileName(0))

                SolidEdgePartDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()

                PartDoc = Nothing
                SelSet = Nothing
            End If
        End If

        If pulley = 2 Then
            If OkFlag = False Then
                If Not EditFlag Then
                    Kill(FullFileName(0))
                    Kill(FullFileName(1))
                End If

                SolidEdgePartDocument.Close(False)
                System.Windows.Forms.Application.DoEvents()

                PartDoc = Nothing
                SelSet = Nothing
            End If
        End If

        ' Second pass, reached only when every sheave was saved. Each file is reopened in turn, so
        ' Let_SEProperties and Save_LastCommand run while that file is open and while the
        ' AnotherEditFileName fields point at the other sheaves.
        If OkFlag = True Then
            System.Windows.Forms.Application.DoEvents()
            SolidEdgePulleyBlockDocument = CType(SolidEdgeApplication.Documents.Add("solidedge.partdocument"), SolidEdge.Part.Interop.PartDocument)
            SolidEdgePartDocument = CType(SolidEdgeApplication.Documents.Open(FullFileName(0)), SolidEdge.Part.Interop.PartDocument)

            System.Windows.Forms.Application.DoEvents()

            ' For the first file, AnotherEditFileName1 is sheave 1's path and, with three sheaves,
            ' AnotherEditFileName2 is sheave 2's path.
            If VBelt.NumberOfPullys = 2 Then
                AnotherEditFileName1 = FullFileName(1)
            End If

            If VBelt.NumberOfPullys = 3 Then
                AnotherEditFileName1 = FullFileName(1)
                AnotherEditFileName2 = FullFileName(2)
            End If

            Let_SEProperties()
            CalrotorProperties.Save_LastCommand(Concat_Data(), 10)

            SolidEdgePartDocument.Save()
            SolidEdgePartDocument.Close(False)

            SolidEdgePulleyBlockDocument.Close(False)
            System.Windows.Forms.Application.DoEvents()

            SolidEdgePulleyBlockDocument = CType(SolidEdgeApplication.Documents.Add("solidedge.partdocument"), SolidEdge.Part.Interop.PartDocument)
            SolidEdgePartDocument = CType(SolidEdgeApplication.Documents.Open(FullFileName(1)), SolidEdge.Part.Interop.PartDocument)

            System.Windows.Forms.Application.DoEvents()

            ' CurrentPulleyNumber advances by one for each reopened file. With two sheaves it
            ' swaps 1 and 2, and the second file's partner is FullFileName(0).
            If VBelt.NumberOfPullys = 2 Then
                Select Case CurrentPulleyNumber
                    Case 1
                        CurrentPulleyNumber = 2
                    Case 2
                        CurrentPulleyNumber = 1
                End Select
                AnotherEditFileName1 = FullFileName(0)
            End If

            ' With three sheaves the number wraps 1 to 2, 2 to 3 and 3 to 1. The second file lists
            ' the other sheaves in cyclic order after itself: FullFileName(2), then
            ' FullFileName(0).
            If VBelt.NumberOfPullys = 3 Then
                Select Case CurrentPulleyNumber
                    Case 1
                        CurrentPulleyNumber = 2
                    Case 2
                        CurrentPulleyNumber = 3
                    Case 3
                        CurrentPulleyNumber = 1
                End Select
                AnotherEditFileName1 = FullFileName(2)
                AnotherEditFileName2 = FullFileName(0)
            End If

            Let_SEProperties()
            CalrotorProperties.Save_LastCommand(Concat_Data(), 10)

            SolidEdgePartDocument.Save()
            SolidEdgePartDocument.Close(False)

            SolidEdgePulleyBlockDocument.Close(False)

            ' The third file gets FullFileName(0), then FullFileName(1), so each file names the
            ' next sheave first and the one after it second.
            If VBelt.NumberOfPullys = 3 Then
                System.Windows.Forms.Application.DoEvents()

                SolidEdgePulleyBlockDocument = CType(SolidEdgeApplication.Documents.Add("solidedge.partdocument"), SolidEdge.Part.Interop.PartDocument)
                SolidEdgePartDocument = CType(SolidEdgeApplication.Documents.Open(FullFileName(2)), SolidEdge.Part.Interop.PartDocument)

                System.Windows.Forms.Application.DoEvents()

                Select Case (CurrentPulleyNumber)
                    Case 1
                        CurrentPulleyNumber = 2
                    Case 2
                        CurrentPulleyNumber = 3
                    Case 3
                        CurrentPulleyNumber = 1
                End Select

                AnotherEditFileName1 = FullFileName(0)
                AnotherEditFileName2 = FullFileName(1)

                Let_SEProperties()
                CalrotorProperties.Save_LastCommand(Concat_Data(), 10)

                SolidEdgePartDocument.Save()
                SolidEdgePartDocument.Close(False)
                SolidEdgePulleyBlockDocument.Close(False)
            End If
            ' An edit changes parts already in the assembly, so the assembly is only refreshed.
            ' New parts are added as occurrences below instead.
            If EditFlag = True Then
                objActiveDocument.UpdateDocument()
            End If

            If ActiveDocFound = True Then
                objActiveDocument.Activate()
                System.Windows.Forms.Application.DoEvents()

                If EditFlag = False Then
                    System.Windows.Forms.Application.DoEvents()
                    ' Each occurrence is added with all six transform values zero: origin offsets
                    ' and rotation angles. The sheaves therefore start at the assembly origin, and
                    ' their spacing comes from the relations placed in CreateAssemblyRelations.
                    objActiveDocument.Occurrences.AddWithTransform(FullFileName(0), 0, 0, 0, 0, 0, 0)
                    objActiveDocument.Occurrences.AddWithTransform(FullFileName(1), 0, 0, 0, 0, 0, 0)
                    If VBelt.NumberOfPullys = 3 Then
                        objActiveDocument.Occurrences.AddWithTransform(FullFileName(2), 0, 0, 0, 0, 0, 0)
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
            End If

            PartDoc = Nothing
            SelSet = Nothing
        End If

        ' Releasing the COM references lets Solid Edge free the documents this method opened.
        SolidEdgePartDocument = Nothing
        PartDoc = Nothing
        objActiveDocument = Nothing

        SolidEdgePulleyBlockAssemblyDocument = Nothing
        SolidEdgeMotorBlockSyncAssemblyDocument = Nothing

        SolidEdgeApplication = Nothing

        ' Runs after a completed loop and after an empty-Path stop, including deleted paths in the
        ' second case. A ModelABlock failure exits earlier and leaves PartFileNames unchanged.
        PartFileNames = FullFileName
    End Sub
#End Region

#Region "Create Assembly Relations"
    ''' <summary>
    ''' Depends on PartFileNames from CreatePart being in sheave order. The first two pitch
    ''' diameters are read in every case. With a sheave count other than 2 or 3, neither model
    ''' method runs and no exception is thrown.
    ''' </summary>
    Private Sub CreateAssemblyRelations()
        Dim vBeltModel As New SEERModel.clsVBeltsModel
        Dim RelationsFailed As Boolean

        Dim Pulley1Diameter As Double
        Dim Pulley2Diameter As Double
        Dim Pulley3Diameter As Double

        Pulley1Diameter = VBelt(0).PitchDiameterResult
        Pulley2Diameter = VBelt(1).PitchDiameterResult

        If VBelt.NumberOfPullys = 2 Then
            Dim CD_1_2 As Double
            ' Center distance per pair: the corrected result wins when its flag is Add. Otherwise
            ' the entered distance is used when its flag is Add, or the computed result when that
            ' flag is DoNotAdd. If no branch matches, the value stays 0. For example, with both
            ' Add flags set, the corrected value is used.
            If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                CD_1_2 = VBelt.CorrectedCenterDistanceResult_1_2
            ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add Then
                CD_1_2 = VBelt.CenterDistance_1_2
            ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                CD_1_2 = VBelt.CenterDistanceResult_1_2
            End If
            ' A new design places fresh relations. An edit changes the relations already on the
            ' reopened parts.
            If EditFlag = False Then
                RelationsFailed = vBeltModel.RSE_PlaceAssemblyRelationships_2Pulleys(PartFileNames, Pulley1Diameter, Pulley2Diameter, CD_1_2)
            Else
                RelationsFailed = vBeltModel.RSE_EditAssemblyRelationships_2Pulleys(PartFileNames, Pulley1Diameter, Pulley2Diameter, CD_1_2)
            End If
        ElseIf VBelt.NumberOfPullys = 3 Then
            ' All three pairs follow the same precedence as the two-sheave case, each with its own
            ' pair of flags.
            Dim CD_1_2, CD_1_3, CD_2_3 As Double
            If CorrectedCenterDistanceResultFlag_1_2 = AddAsPerGuide.Add Then
                CD_1_2 = VBelt.CorrectedCenterDistanceResult_1_2
            ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.Add Then
                CD_1_2 = VBelt.CenterDistance_1_2
            ElseIf CenterDistanceFlag_1_2 = AddAsPerGuide.DoNotAdd Then
                CD_1_2 = VBelt.CenterDistanceResult_1_2
            End If
            If CorrectedCenterDistanceResultFlag_1_3 = AddAsPerGuide.Add Then
                CD_1_3 = VBelt.CorrectedCenterDistanceResult_1_3
            ElseIf CenterDistanceFlag_1_3 = AddAsPerGuide.Add Then
                CD_1_3 = VBelt.CenterDistance_1_3
            ElseIf CenterDistanceFlag_1_3 = AddAsPerGuide.DoNotAdd Then
                CD_1_3 = VBelt.CenterDistanceResult_1_3
            End If
            If CorrectedCenterDistanceResultFlag_2_3 = AddAsPerGuide.Add Then
                CD_2_3 = VBelt.CorrectedCenterDistanceResult_2_3
            ElseIf CenterDistanceFlag_2_3 = AddAsPerGuide.Add Then
                CD_2_3 = VBelt.CenterDistance_2_3
            ElseIf CenterDistanceFlag_2_3 = AddAsPerGuide.DoNotAdd Then
                CD_2_3 = VBelt.CenterDistanceResult_2_3
            End If

            ' The third pitch diameter is read only here, because VBelt(2) is used only when there
            ' are three sheaves.
            Pulley3Diameter = VBelt(2).PitchDiameterResult

            If EditFlag = False Then
                RelationsFailed = vBeltModel.RSE_PlaceAssemblyRelationships_3Pulleys(PartFileNames, Pulley1Diameter, Pulley2Diameter, Pulley3Diameter, CD_1_2, CD_1_3, CD_2_3)
            Else
                RelationsFailed = vBeltModel.RSE_EditAssemblyRelationships_3Pulleys(PartFileNames, Pulley1Diameter, Pulley2Diameter, Pulley3Diameter, CD_1_2, CD_1_3, CD_2_3)
            End If
        End If

        vBeltModel = Nothing
        ' Relations that could not be placed or edited are passed to the caller, which reports
        ' them.
        If RelationsFailed Then Throw New Exception(errGeneric)
    End Sub
#End Region

End Class
End Namespace
