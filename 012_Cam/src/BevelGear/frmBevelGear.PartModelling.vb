' Builds the two mating bevel gear parts in the running Solid Edge session and, when an assembly
' is active, places them into it. CreatePart runs two passes: each starts a new part from a
' template or, in edit mode, opens an existing gear file, then calls ModelABlock to cut the tooth
' form. ModelABlock learns which gear it is editing from CurrentGearNumber, which CreatePart sets,
' and returns 0 or 1. After both saves, each file is reopened to store its design data and its
' partner's file name. ModelABlock_Old also clears simplified-model features and does no rollback.
Option Strict Off
Option Explicit On

Imports SolidEdge.Framework.Interop
Imports SolidEdge.Part.Interop
Imports SolidEdge.Assembly.Interop

Namespace BevelGear

Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

#Region "Create Part"
    ''' <summary>
    ''' Fills strFiles(0) and strFiles(1) with the saved paths of the first and second gear, so the
    ''' caller must pass an array with at least two slots. If the second gear fails to model, the
    ''' first file is deleted only for a new design. If the second save yields no path, the first
    ''' file is deleted in either mode.
    ''' </summary>
    Public Function CreatePart(ByRef strFiles() As String) As String

        Dim oApp As SolidEdge.Framework.Interop.Application

        Dim oPartDoc As SolidEdge.Part.Interop.PartDocument
        Dim oCurrentDoc As SolidEdge.Part.Interop.PartDocument

        Dim oAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim oSyncAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing

        ' Declared as Object so that Occurrences, SelectSet, UpdateDocument and Activate are
        ' resolved at run time, which Option Strict Off permits.
        Dim oActiveWin As Object
        Dim oSelSet As SolidEdge.Framework.Interop.SelectSet

        Dim strFullFileName As String
        Dim i As Int16

        Dim CreateSolidFileName As String
        ' True only when an assembly or synchronous assembly was active at the start. It later
        ' decides whether the new parts are placed into that assembly.
        Dim SolidSignature As Boolean

        Dim SEProperty As New SEERCommon.SEERIOProperties

        '-- Gear a & g1 Create Solid Part 

        oApp = GetObject(, "SolidEdge.Application")

        'Determine if an assembly is the active document
        If oApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Or _
            oApp.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then

            SolidSignature = True

            If oApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Then
                oActiveWin = oAsmDoc
            ElseIf oApp.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then
                oActiveWin = oSyncAsmDoc
            End If

            ' Set active document
            oActiveWin = oApp.ActiveDocument
        Else
            SolidSignature = False
        End If

        'Identify the part in the assembly to be the window selected
        oApp = GetObject(, "SolidEdge.Application")

        ' Set active document
        oActiveWin = oApp.ActiveDocument

        Dim strTopPart As String

        'Check if Gear A is an active assembly member
        If EditFlag Then
            oActiveWin.Occurrences()
            ' The first item in the assembly's select set is taken as the gear occurrence. Its
            ' file name is the base that GetEditFileName uses to resolve both stored gear file
            ' names.
            oSelSet = oActiveWin.SelectSet
            strTopPart = oSelSet.Item(1).OccurrenceFileName
            SaveFirstFileName = SEERCommon.FileUtils.GetEditFileName(strTopPart, SaveFirstFileName)
            SaveSecondFileName = SEERCommon.FileUtils.GetEditFileName(strTopPart, SaveSecondFileName)

            ' In edit mode the first pass opens CreateSolidFileName and the second opens
            ' AnotherEditFileName, so both must be set before the loop starts.
            CreateSolidFileName = SaveFirstFileName
            AnotherEditFileName = SaveSecondFileName

        End If

        Dim currentFile As String

        ' Records whether the latest pass wrote its part to disk. A modelling failure leaves the
        ' function before this flag is read, so after the loop it is False only when a save
        ' produced no path.
        Dim GoodProLenCalc = False
        ' i is read after the loop as well. Exit For leaves it at the failing pass, 0 or 1, while
        ' a full run leaves it at 2. For example, if both saves succeed, i ends at 2, both failure
        ' blocks are skipped and only the success block runs.
        For i = 0 To 1

            If Not EditFlag Then
                Dim reg As New SEERCommon.SEERRegistryClass("DTSEERV19")

                ' A new design starts both gears from the same template part file, found in the
                ' home directory read from the registry.
                currentFile = reg.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.HomeDirectory) & "\SEER_BevelGear.par"
                reg = Nothing

                ' 11 marks the first gear and 12 the second. ModelABlock in edit mode and the
                ' later property passes both depend on this value.
                If i = 0 Then
                    CurrentGearNumber = 11
                Else
                    CurrentGearNumber = 12
                End If

                oPartDoc = oApp.Documents.Add("solidedge.partdocument", currentFile)

            Else
                'Open the file
                If i = 0 Then
                    CurrentGearNumber = 11
                Else
                    CurrentGearNumber = 12
                End If

                If i = 0 Then
                    ' A blank part is added before the stored gear file is opened, and it is
                    ' closed once that file is open.
                    oCurrentDoc = oApp.Documents.Add("solidedge.partdocument")
                    oPartDoc = oApp.Documents.Open(CreateSolidFileName)
                    ' The handle is taken again from ActiveDocument because ModelABlock, in edit
                    ' mode, edits whatever document is active.
                    oPartDoc = oApp.ActiveDocument
                Else
                    oCurrentDoc = oApp.Documents.Add("solidedge.partdocument")
                    oPartDoc = oApp.Documents.Open(AnotherEditFileName)

                    Select Case CurrentGearNumber
                        Case 11
                            CurrentGearNumber = 11
                        Case 12
                            CurrentGearNumber = 12
                    End Select
                End If

                ' ModelABlock in edit mode finds its part through ActiveDocument, so the opened
                ' gear file must be the active document when the blank part is closed.
                oCurrentDoc.Close()

            End If

            ' 0 means the tooth form was built. Any other value closes this unsaved part, deletes
            ' the first gear file a new design has already saved, and leaves before anything is
            ' placed.
            Dim DesignType As Int16 = ModelABlock(i)

            If DesignType <> 0 Then
                MsgBox(errModelCreation, MsgBoxStyle.Information, Me.Text)
                oPartDoc.Close()
                If i = 1 AndAlso Not EditFlag Then Kill(strFiles(0))
                Exit Function
            End If

            'Save Solid and Close
            oApp.DisplayAlerts = True

            oPartDoc.Save()
            System.Windows.Forms.Application.DoEvents()

            ' An empty Path after Save means the part was not written to a file. The loop then
            ' stops, and the failure blocks below handle it according to i.
            If oPartDoc.Path = "" Then
                GoodProLenCalc = False
                Exit For
            Else
                System.Windows.Forms.Application.DoEvents()

                ' The path is converted to UNC form where MakeUNCPathIfNeeded decides it is
                ' needed. This same string is later used to reopen the file, to delete it and to
                ' add it as an occurrence.
                strFullFileName = SEERCommon.FileUtils.MakeUNCPathIfNeeded(oPartDoc.FullName)

                strFiles(i) = strFullFileName

                oPartDoc.Close()

                ' The DoEvents calls around each Solid Edge operation let the form process pending
                ' window messages while the external application works.
                System.Windows.Forms.Application.DoEvents()

                oPartDoc = Nothing

                GoodProLenCalc = True

            End If
        Next i

        ' First gear not saved: the loop exited before closing the part, so it is closed here.
        ' Execution continues past Me.Close, but GoodProLenCalc is False, so the success block is
        ' skipped.
        If i = 0 Then 'the part creation failed
            If GoodProLenCalc = False Then
                oPartDoc.Close()
                System.Windows.Forms.Application.DoEvents()

                oActiveWin = Nothing
                oAsmDoc = Nothing
                oSyncAsmDoc = Nothing
                oSelSet = Nothing

                oPartDoc = Nothing
                oActiveWin = Nothing

                oApp = Nothing

                Me.Close()
            End If
        End If

        If i = 1 Then 'the second part creation failed
            If GoodProLenCalc = False Then
                ' Second gear not saved: the first gear's file was already written, so it is
                ' deleted rather than left on disk without its mate.
                Kill(strFiles(0))
                oPartDoc.Close()
                System.Windows.Forms.Application.DoEvents()

                oActiveWin = Nothing
                oAsmDoc = Nothing
                oSyncAsmDoc = Nothing
                oSelSet = Nothing

                oPartDoc = Nothing
                oActiveWin = Nothing

                oApp = Nothing

                Me.Close()
            End If
        End If

        ' Each saved gear file is reopened so its design data is written with CurrentGearNumber
        ' and the partner file name set for that gear.
        If GoodProLenCalc = True Then 'part creation succeeded
            'Save LastCommand
            oCurrentDoc = oApp.Documents.Add("solidedge.partdocument")
            oPartDoc = oApp.Documents.Open(strFiles(0))

            ' After the loop CurrentGearNumber is 12, so this toggle gives 11 for strFiles(0). The
            ' toggle below then gives 12 for strFiles(1).
            Select Case CurrentGearNumber
                Case 11
                    CurrentGearNumber = 12
                Case 12
                    CurrentGearNumber = 11
            End Select

            ' AnotherEditFileName holds the other gear's file: the first gear records strFiles(1)
            ' and the second records strFiles(0), so an edit of either gear can find its mate.
            AnotherEditFileName = strFiles(1)
            SaveFirstFileName = strFiles(0)
            SaveSecondFileName = strFiles(1)


            concat_Data()
            Let_SEProperties()

            ' Save_LastCommand stores the result of concat_Data, computed with the fields just
            ' set, under 3 for the first gear and 2 for the second.
            SEProperty.Save_LastCommand(concat_Data, 3)

            oPartDoc.Save()
            oPartDoc.Close()
            ' The part is saved and closed before the blank document, so the blank part stays open
            ' until this gear's data is written.
            oCurrentDoc.Close()

            oCurrentDoc = oApp.Documents.Add("solidedge.partdocument")
            oPartDoc = oApp.Documents.Open(strFiles(1))

            Select Case CurrentGearNumber
                Case 11
                    CurrentGearNumber = 12
                Case 12
                    CurrentGearNumber = 11
            End Select

            AnotherEditFileName = strFiles(0)
            SaveFirstFileName = strFiles(0)
            SaveSecondFileName = strFiles(1)

            concat_Data()
            Let_SEProperties()
            SEProperty.Save_LastCommand(concat_Data, 2)

            oPartDoc.Save()
            oPartDoc.Close()
            oCurrentDoc.Close()

            If EditFlag Then
                ' In edit mode the assembly is updated so that its occurrences pick up the
                ' rewritten gear files.
                oActiveWin.UpdateDocument()
            End If

            If SolidSignature Then
                oActiveWin.Activate()
                System.Windows.Forms.Application.DoEvents()
                If EditFlag Then
                Else
                    ' For a new design both gears are added to the assembly with all six placement
                    ' values zero. In edit mode they are already occurrences and are left where
                    ' they are.
                    oActiveWin.Occurrences.AddWithTransform(strFiles(0), 0, 0, 0, 0, 0, 0)
                    oActiveWin.Occurrences.AddWithTransform(strFiles(1), 0, 0, 0, 0, 0, 0)
                End If
                System.Windows.Forms.Application.DoEvents()
            End If


            oActiveWin = Nothing
            oAsmDoc = Nothing
            oSyncAsmDoc = Nothing
            oSelSet = Nothing

            oPartDoc = Nothing

            oApp = Nothing

        End If

    End Function

    ''' <summary>
    ''' Cuts the tooth form into the active part for one gear. It returns 1 when the builder reports
    ''' 1 or any exception is raised, otherwise 0. In edit mode the gear index comes from
    ''' CurrentGearNumber rather than gearNum, and the old tooth pattern and swept cutout are
    ''' removed first. If gearNum is neither 0 nor 1, nothing is built and 0 is returned.
    ''' </summary>
    Public Function ModelABlock(ByVal gearNum As Int16) As Int16


        Dim b_TopPart_it As Boolean = False

        Dim CreateSolidError As Int16 = 0
        Dim CreateSolidResult As Integer
        Dim objFoundModel As SolidEdge.Part.Interop.Model = Nothing

        ' The hand of the spiral; only the spiral builder receives it.
        Dim dir As Int16 = Me.BevelGear.Direction

        Try

            ModelABlock = 0 'reset error code

            If EditFlag Then
                Dim oPartDoc As SolidEdge.Part.Interop.PartDocument
                oPartDoc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
                Dim objModels As SolidEdge.Part.Interop.Models = oPartDoc.Models
                ' Only the first model of the part is searched and edited.
                objFoundModel = objModels.Item(1)

                ' Maps 11 to gear index 0 and 12 to index 1. With any other value, gearNum keeps
                ' the caller's value.
                If CurrentGearNumber = 11 Then
                    gearNum = 0
                ElseIf CurrentGearNumber = 12 Then
                    gearNum = 1
                End If

                'Delete the tooth pattern of the current gear
                Dim cntr As Integer
                ' The For bound is fixed when the loop starts, so each branch leaves right after
                ' its single Delete. Continuing would index past the shrunken collection.
                For cntr = 1 To objFoundModel.Patterns.Count
                    Dim PartFeatures As Patterns = objFoundModel.Patterns
                    Dim pat As Pattern = PartFeatures.Item(cntr)
                    If CurrentGearNumber = 11 AndAlso pat.SystemName = EditToothPatternNameP Then
                        ' The model is rolled back to the pattern before it is deleted.
                        ' b_TopPart_it records this so the model can be rolled forward once the
                        ' new tooth is built.
                        objFoundModel.RollToFeature(PartFeatures.Item(cntr), True)
                        pat.Delete()
                        b_TopPart_it = True
                        Exit For
                    End If
                    If CurrentGearNumber = 12 AndAlso pat.SystemName = EditToothPatternNameG Then
                        objFoundModel.RollToFeature(PartFeatures.Item(cntr), True)
                        pat.Delete()
                        b_TopPart_it = True
                        Exit For
                    End If
                Next

                'Delete the tooth feature of the current gear
                For cntr = 1 To objFoundModel.SweptCutouts.Count
                    ' Only the first swept cutout with the stored tooth feature name is deleted.
                    ' If none matches, the loop simply ends and the new tooth is still built.
                    Dim sweptcutout As SweptCutout = objFoundModel.SweptCutouts.Item(cntr)
                    If CurrentGearNumber = 11 AndAlso sweptcutout.SystemName = EditToothFeatureNameP Then
                        sweptcutout.Delete()
                        Exit For
                    End If
                    If CurrentGearNumber = 12 AndAlso sweptcutout.SystemName = EditToothFeatureNameG Then
                        sweptcutout.Delete()
                        Exit For
                    End If
                Next

            End If

            If gearNum = 0 Then
                'Access variables to improve efficiency of calculation
                Dim AlphaP As Double = Me.BevelGear.PressureAngle
                Dim FaceWidP As Double
                ' Face width is scaled by 1000 before it is passed; for example, 0.02 becomes 20.
                FaceWidP = Me.BevelGear.FaceWidthResultP * 1000
                Dim NP As Double
                NP = Me.BevelGear.NumberOfTeethP
                Dim BoreP As Double
                BoreP = Me.BevelGear.MountingHoleDiameterP
                Dim BoreG1 As Double

                ' A spiral angle of exactly 0 selects the straight builder. Any other value
                ' selects the spiral builder, which also receives dir.
                If Me.BevelGear.SpiralAngle = 0 Then
                    ' The virtual outside, base, pitch and root diameters are form fields, not
                    ' locals. Both builders read them for the first gear through the P set.
                    CreateSolidResult = prepGetInvoluteCurve_StraightBevelGear(AlphaP, NP, VirtualOutsideDiaP, VirtualBaseDiaP, VirtualPitchDiaP, VirtualRootDiaP, FaceWidP, BoreG1, gearNum, CreateSolidError)

                Else
                    CreateSolidResult = prepGetInvoluteCurve_SpiralBevelGear(AlphaP, NP, VirtualOutsideDiaP, VirtualBaseDiaP, VirtualPitchDiaP, VirtualRootDiaP, FaceWidP, BoreG1, gearNum, CreateSolidError, dir)
                End If

                ' Only a result of 1 counts as failure. Any other result falls through to success.
                If CreateSolidResult = 1 Then
                    ModelABlock = 1
                    Exit Function
                End If

            ElseIf gearNum = 1 Then

                Dim AlphaG As Double = Me.BevelGear.PressureAngle
                Dim FaceWidG As Double
                FaceWidG = Me.BevelGear.FaceWidthResultG * 1000
                Dim ODG, BaseDG, PitchDG, RootDG1, NG, BoreP, RootDG As Double
                NG = Me.BevelGear.NumberOfTeethG
                ODG = Me.BevelGear.OutsideDiameterG
                BaseDG = Me.BevelGear.BaseDiameterG
                PitchDG = Me.BevelGear.PitchDiameterG
                RootDG = Me.BevelGear.RootDiameterG
                BoreP = Me.BevelGear.MountingHoleDiameterG
                If Me.BevelGear.SpiralAngle = 0 Then

                    ' The second gear uses the G face width and the G set of virtual diameters,
                    ' but the same pressure angle as the first gear.
                    CreateSolidResult = prepGetInvoluteCurve_StraightBevelGear(AlphaG, NG, VirtualOutsideDiaG, VirtualBaseDiaG, VirtualPitchDiaG, VirtualRootDiaG, FaceWidG, RootDG1, gearNum, CreateSolidError)

                Else
                    CreateSolidResult = prepGetInvoluteCurve_SpiralBevelGear(AlphaG, NG, VirtualOutsideDiaG, VirtualBaseDiaG, VirtualPitchDiaG, VirtualRootDiaG, FaceWidG, RootDG1, gearNum, CreateSolidError, dir)

                End If

                If CreateSolidResult = 1 Then
                    ModelABlock = 1
                    Exit Function
                End If

            End If

            If EditFlag Then
                If b_TopPart_it Then
                    ' The rollback is undone only when one was made, which happens only when a
                    ' tooth pattern was found and deleted.
                    objFoundModel.RollToFeature(Nothing, False)
                End If
            End If

            ModelABlock = 0
        Catch ex As Exception
            ' Any exception from Solid Edge or the builders is returned as 1, which CreatePart
            ' handles like a modelling failure.
            ModelABlock = 1
        End Try

    End Function

    ''' <summary>
    ''' Has the same return contract and builder calls as ModelABlock. In edit mode it deletes the
    ''' tooth pattern without rolling the model back, and it also removes the gear's revolved
    ''' protrusion and revolved cutout from every simplified model.
    ''' </summary>
    Public Function ModelABlock_Old(ByVal gearNum As Int16) As Int16

        Dim CreateSolidError As Int16 = 0
        Dim CreateSolidResult As Integer

        Dim dir As Int16 = Me.BevelGear.Direction

        Try

            ModelABlock_Old = 0 'reset error code

            If EditFlag Then
                Dim oPartDoc As SolidEdge.Part.Interop.PartDocument
                oPartDoc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
                Dim objModels As SolidEdge.Part.Interop.Models = oPartDoc.Models
                Dim objFoundModel As SolidEdge.Part.Interop.Model = objModels.Item(1)

                If CurrentGearNumber = 11 Then
                    '-- Delete Gear A Cutouts --
                    gearNum = 0

                    'Delete the Gear A Pattern
                    Dim cntr As Integer
                    For cntr = 1 To objFoundModel.Patterns.Count
                        Dim PartFeatures As Patterns = objFoundModel.Patterns
                        Dim pat As Pattern = PartFeatures.Item(cntr)
                        If pat.SystemName = EditToothPatternNameP Then
                            pat.Delete()
                            Exit For
                        End If
                    Next

                    'Delete the Gear A ToothFeature
                    For cntr = 1 To objFoundModel.SweptCutouts.Count
                        Dim sweptcutout As SolidEdge.Part.Interop.SweptCutout = objFoundModel.SweptCutouts.Item(cntr)
                        If sweptcutout.SystemName = EditToothFeatureNameP Then
                            sweptcutout.Delete()
                            Exit For
                        End If
                    Next


                    '-- Delete Gear A Simplified model Cutouts --
                    If EditSimplyProtFeatureNameP = "" And EditSimplyCutFeatureNameP = "" Then
                        ' When neither simplified-feature name was recorded, the simplified models
                        ' are not searched. CreateSolidError is set to 1 and passed on to the
                        ' builder call after the jump.
                        CreateSolidError = 1
                        GoTo Box
                    End If
                    Dim objSimpleModels As SolidEdge.Part.Interop.SimplifiedModels = oPartDoc.SimplifiedModels
                    ' Every simplified model is checked. In each one, only the first revolved
                    ' protrusion and the first revolved cutout with the stored names are deleted,
                    ' and leaving right after Delete keeps the fixed loop bound valid.
                    For cntr = 1 To objSimpleModels.Count
                        Dim objSimpleModel As SolidEdge.Part.Interop.SimplifiedModel = objSimpleModels.Item(cntr)

                        Dim sffeatcount, RevProtCount, RevCutoutCount, i As Integer
                        sffeatcount = objSimpleModel.Features.Count
                        RevProtCount = objSimpleModel.RevolvedProtrusions.Count
                        If RevProtCount <> 0 Then
                            For i = 1 To RevProtCount
                                Dim objSimRevProtrusions As SolidEdge.Part.Interop.RevolvedProtrusion = objSimpleModel.RevolvedProtrusions.Item(i)
                                If objSimRevProtrusions.SystemName = EditSimplyProtFeatureNameP Then
                                    objSimRevProtrusions.Delete()
                                    Exit For
                                End If
                            Next
                        End If

                        RevCutoutCount = objSimpleModel.RevolvedCutouts.Count
                        If RevCutoutCount <> 0 Then
                            For i = 1 To RevCutoutCount
                                Dim objSimRevCutout As SolidEdge.Part.Interop.RevolvedCutout = objSimpleModel.RevolvedCutouts.Item(i)
                                If objSimRevCutout.SystemName = EditSimplyCutFeatureNameP Then
                                    objSimRevCutout.Delete()
                                    Exit For
                                End If
                            Next
                        End If

                    Next
                ElseIf CurrentGearNumber = 12 Then
                    ' Mirrors the first-gear branch using the G feature names.
                    gearNum = 1
                    '--  Delete Gear g Pattern --
                    Dim cntr As Integer
                    For cntr = 1 To objFoundModel.Patterns.Count
                        Dim PartFeatures As Patterns = objFoundModel.Patterns
                        Dim pat As Pattern = PartFeatures.Item(cntr)
                        If pat.SystemName = EditToothPatternNameG Then
                            pat.Delete()
                            Exit For
                        End If
                    Next

                    '--  Delete Gear G Cutout --
                    For cntr = 1 To objFoundModel.SweptCutouts.Count
                        Dim sweptcutout As SolidEdge.Part.Interop.SweptCutout = objFoundModel.SweptCutouts.Item(cntr)
                        If sweptcutout.SystemName = EditToothFeatureNameG Then
                            sweptcutout.Delete()
                            Exit For
                        End If
                    Next


                    '--  Delete Gear G-1 Simplify Model Cutout --
                    If EditSimplyProtFeatureNameG = "" And EditSimplyCutFeatureNameG = "" Then
                        CreateSolidError = 1
                        GoTo Box
                    End If
                    Dim objSimpleModels As SolidEdge.Part.Interop.SimplifiedModels = oPartDoc.SimplifiedModels
                    For cntr = 1 To objSimpleModels.Count
                        Dim objSimpleModel As SolidEdge.Part.Interop.SimplifiedModel = objSimpleModels.Item(cntr)

                        Dim sffeatcount, RevProtCount, RevCutoutCount, i As Integer
                        sffeatcount = objSimpleModel.Features.Count
                        RevProtCount = objSimpleModel.RevolvedProtrusions.Count
                        If RevProtCount <> 0 Then
                            For i = 1 To RevProtCount
                                Dim objSimRevProtrusions As SolidEdge.Part.Interop.RevolvedProtrusion = objSimpleModel.RevolvedProtrusions.Item(i)
                                If objSimRevProtrusions.SystemName = EditSimplyProtFeatureNameG Then
                                    objSimRevProtrusions.Delete()
                                    Exit For
                                End If
                            Next
                        End If

                        RevCutoutCount = objSimpleModel.RevolvedCutouts.Count
                        If RevCutoutCount <> 0 Then
                            For i = 1 To RevCutoutCount
                                Dim objSimRevCutout As SolidEdge.Part.Interop.RevolvedCutout = objSimpleModel.RevolvedCutouts.Item(i)
                                If objSimRevCutout.SystemName = EditSimplyCutFeatureNameG Then
                                    objSimRevCutout.Delete()
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If

            End If
' The normal path and the early jump both join here. gearNum is 0 or 1 from CurrentGearNumber in
' edit mode, or otherwise the caller's value.
Box:
            If gearNum = 0 Then
                'Access variables to improve efficiency of calculation
                Dim AlphaP As Double = Me.BevelGear.PressureAngle
                Dim FaceWidP As Double
                FaceWidP = Me.BevelGear.FaceWidthResultP * 1000
                Dim NP As Double
                NP = Me.BevelGear.NumberOfTeethP
                Dim BoreP As Double
                BoreP = Me.BevelGear.MountingHoleDiameterP
                Dim BoreG1 As Double

                If Me.BevelGear.SpiralAngle = 0 Then
                    CreateSolidResult = prepGetInvoluteCurve_StraightBevelGear(AlphaP, NP, VirtualOutsideDiaP, VirtualBaseDiaP, VirtualPitchDiaP, VirtualRootDiaP, FaceWidP, BoreG1, gearNum, CreateSolidError)

                Else
                    CreateSolidResult = prepGetInvoluteCurve_SpiralBevelGear(AlphaP, NP, VirtualOutsideDiaP, VirtualBaseDiaP, VirtualPitchDiaP, VirtualRootDiaP, FaceWidP, BoreG1, gearNum, CreateSolidError, dir)
                End If

                If CreateSolidResult = 1 Then
                    ModelABlock_Old = 1
                    Exit Function
                End If

            ElseIf gearNum = 1 Then

                Dim AlphaG As Double = Me.BevelGear.PressureAngle
                Dim FaceWidG As Double
                FaceWidG = Me.BevelGear.FaceWidthResultG * 1000
                Dim ODG, BaseDG, PitchDG, RootDG1, NG, BoreP, RootDG As Double
                NG = Me.BevelGear.NumberOfTeethG
                ODG = Me.BevelGear.OutsideDiameterG
                BaseDG = Me.BevelGear.BaseDiameterG
                PitchDG = Me.BevelGear.PitchDiameterG
                RootDG = Me.BevelGear.RootDiameterG
                BoreP = Me.BevelGear.MountingHoleDiameterG
                If Me.BevelGear.SpiralAngle = 0 Then

                    CreateSolidResult = prepGetInvoluteCurve_StraightBevelGear(AlphaG, NG, VirtualOutsideDiaG, VirtualBaseDiaG, VirtualPitchDiaG, VirtualRootDiaG, FaceWidG, RootDG1, gearNum, CreateSolidError)

                Else
                    CreateSolidResult = prepGetInvoluteCurve_SpiralBevelGear(AlphaG, NG, VirtualOutsideDiaG, VirtualBaseDiaG, VirtualPitchDiaG, VirtualRootDiaG, FaceWidG, RootDG1, gearNum, CreateSolidError, dir)

                End If

                If CreateSolidResult = 1 Then
                    ModelABlock_Old = 1
                    Exit Function
                End If

            End If

            ' Reached only when the builder did not return 1 and no exception was raised.
            ModelABlock_Old = 0
        Catch ex As Exception
            ModelABlock_Old = 1
        End Try

    End Function
#End Region 'Create Part
End Class
End Namespace
