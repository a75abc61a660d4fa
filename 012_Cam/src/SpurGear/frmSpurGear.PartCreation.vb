' Builds a pair of spur gear part files in the running Solid Edge session and links them in an
' assembly. CreatePart either makes two new parts from templates found through the registry or
' reopens the selected gear and its partner. It models each part through ModelABlock and saves it,
' then reopens both to write properties and the last-command record, and in new mode inserts them
' into the active assembly. It leaves the two paths in PartFileNames, which
' CreateAssemblyRelations reads, so CreatePart must run first. The form-level EditFlag,
' CurrentGearNumber and AnotherEditFileName steer both phases.
Imports System.IO
Imports SolidEdge.Framework.Interop
Imports SolidEdge.Part.Interop
Imports SolidEdge.Assembly.Interop
Imports SEERModel
Imports SEERCommon

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CurrentGearNumber marks the pair type and member. 11 and 12 are the two external gears; in
    ''' an internal pair, 21 is the part from the external template and 22 the part from the
    ''' internal template. Each pass sets this number before modelling, so the value in force
    ''' identifies the part being built.
    ''' </summary>
    Private Sub CreatePart()
        Dim aApp As Application
        Dim pDoc As PartDocument = Nothing
        Dim pNewPartDoc As PartDocument = Nothing
        Dim asmDoc As AssemblyDocument = Nothing
        Dim asmNewDoc As AssemblyDocument = Nothing
        Dim oDoc As Object = Nothing
        Dim ConvertText As String = ""
        Dim FilePart(1) As String
        Dim SpurPartModel As clsSpurGearModel = New clsSpurGearModel()
        Dim SpurPartFile As String
        Dim iCount As Short
        Dim ModelOK As Boolean
        ' ActiveAssemblyFlag decides at the end whether oDoc is reactivated and, in new mode,
        ' receives the two parts.
        Dim ActiveAssemblyFlag As Boolean
        Dim TemplateName As String
        Dim IOProperty As SEERIOProperties = New SEERIOProperties()
        Dim tempAnotherEditFileName As String = ""
        Dim SaveFailed As Boolean

        aApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        If (aApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument) Then
            oDoc = asmDoc
            ActiveAssemblyFlag = True
        ElseIf (aApp.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument) Then
            oDoc = asmNewDoc
            ActiveAssemblyFlag = True
        Else
            ActiveAssemblyFlag = False
        End If

        ' From here on oDoc is always the active document, whatever the branch above assigned. In
        ' edit mode its SelectSet supplies the gear to edit.
        oDoc = aApp.ActiveDocument
        System.Windows.Forms.Application.DoEvents()
        aApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        'Loop for External & Internal Gear
        For iCount = 0 To 1
            If Not EditFlag Then
                ' The template folder comes from the registry's active template path. The file
                ' name appended to it depends on the gear type and the pass.
                regObj = New SEERRegistryClass("DTSEERV19")
                TemplateName = regObj.ReadRegistryKey(SEERRegistryClass.RegistryKeyString.ActiveTemplatePath)
                regObj = Nothing

                If SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.ExternalGear Then
                    TemplateName &= "\SEER_ExtSpurGear.par"
                    If iCount = 0 Then
                        CurrentGearNumber = 11
                    Else
                        CurrentGearNumber = 12
                    End If
                End If

                If SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.InternalGear Then
                    If iCount = 0 Then
                        TemplateName &= "\SEER_ExtSpurGear.par"
                        CurrentGearNumber = 21
                    Else
                        TemplateName &= "\SEER_IntSpurGear.par"
                        CurrentGearNumber = 22
                    End If
                End If

                pNewPartDoc = CType(aApp.Documents.Add("solidedge.partdocument", TemplateName), PartDocument)
            Else
                If iCount = 0 Then
                    ' Edit mode starts from the file of the first selected occurrence. Its name is
                    ' kept in tempAnotherEditFileName, and AnotherEditFileName is derived from it
                    ' for the partner.
                    ConvertText = CStr(CType(oDoc.SelectSet, SelectSet).Item(1).OccurrenceFileName)
                    tempAnotherEditFileName = ConvertText
                    AnotherEditFileName = FileUtils.GetEditFileName(ConvertText, AnotherEditFileName)

                    ' If the number marks the second member (12 or 22), the two names are
                    ' exchanged and the number is set to the first member, so pass 0 always builds
                    ' gear 11 or 21. For example, with 22 in force, pass 0 opens the partner as
                    ' 21, and pass 1 opens the selected file and flips the number to 22.
                    If (SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.ExternalGear And CurrentGearNumber = 12) _
                        Or (SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.InternalGear And CurrentGearNumber = 22) Then
                        ConvertText = AnotherEditFileName

                        AnotherEditFileName = FileUtils.GetEditFileName(ConvertText, tempAnotherEditFileName)

                        tempAnotherEditFileName = ConvertText
                        If CurrentGearNumber = 12 Then
                            CurrentGearNumber = 11
                        Else
                            CurrentGearNumber = 21
                        End If

                    End If

                    ' A blank part document is added before the open and is closed unsaved once
                    ' the part is open.
                    pDoc = CType(aApp.Documents.Add("solidedge.partdocument"), PartDocument)

                    pNewPartDoc = CType(aApp.Documents.Open(ConvertText), PartDocument)
                    ' pNewPartDoc is then rebound to the active document.
                    pNewPartDoc = CType(aApp.ActiveDocument, PartDocument)

                Else
                    pDoc = CType(aApp.Documents.Add("solidedge.partdocument"), PartDocument)
                    pNewPartDoc = CType(aApp.Documents.Open(AnotherEditFileName), PartDocument)

                    ' Pass 0 left the number on the first member, so pass 1 flips it to the
                    ' partner member.
                    Select Case CurrentGearNumber
                        Case 11
                            CurrentGearNumber = 12
                        Case 12
                            CurrentGearNumber = 11
                        Case 21
                            CurrentGearNumber = 22
                        Case 22
                            CurrentGearNumber = 21
                    End Select
                End If
                Try
                    pDoc.Close(False)
                Catch ex As Exception

                End Try
            End If

            ' ModelABlock returning True means failure. The part is closed unsaved, and in new
            ' mode a failure on pass 1 deletes the first part already saved, so no single gear
            ' file remains.
            If ModelABlock(iCount, tempAnotherEditFileName) Then
                MsgBox(errModelCreation, MsgBoxStyle.Information, Me.Text)

                Try
                    pNewPartDoc.Close(False)
                Catch ex As Exception

                End Try
                If iCount = 1 AndAlso Not EditFlag Then Kill(FilePart(0))
                Exit Sub

            End If
            aApp.DisplayAlerts = True
            SaveFailed = False
            Try
                pNewPartDoc.Save()
            Catch ex As Exception
                ' A failed Save is traced and flagged here. The check below decides failure.
                SaveFailed = True
                System.Diagnostics.Trace.WriteLine(ex.Source & ": " & ex.TargetSite.ToString)
                System.Diagnostics.Trace.WriteLine(ex.StackTrace)
            End Try

            System.Windows.Forms.Application.DoEvents()
            ThreadSuspendFlag = False
            ' An empty Path after saving counts as a failure, just like a Save that threw. Either
            ' case sets ThreadSuspendFlag, clears ModelOK and leaves the loop with iCount still on
            ' the failing pass.
            If pNewPartDoc.Path = "" OrElse SaveFailed Then
                ThreadSuspendFlag = True
                ModelOK = False
                Exit For
            Else
                System.Windows.Forms.Application.DoEvents()
                ' The saved path, made UNC when needed, is stored for each pass. A later failure
                ' on pass 1 deletes FilePart(0).
                SpurPartFile = FileUtils.MakeUNCPathIfNeeded(pNewPartDoc.FullName)
                FilePart(iCount) = SpurPartFile
                Try
                    pNewPartDoc.Close(False)
                Catch ex As Exception
                End Try
            End If
            System.Windows.Forms.Application.DoEvents()
            pNewPartDoc = Nothing
            ModelOK = True
        Next

        ' iCount 0 with ModelOK False means the first pass failed its save check, since ModelOK
        ' starts False. The open part is closed and the references are released.
        If iCount = 0 AndAlso ModelOK = False Then
            Try
                pNewPartDoc.Close(False)
            Catch ex As Exception
            End Try
            System.Windows.Forms.Application.DoEvents()
            pNewPartDoc = Nothing
            oDoc = Nothing
            asmDoc = Nothing
            asmNewDoc = Nothing
            aApp = Nothing
        End If

        ' This is reached only when the second part failed. In new mode the first part's file is
        ' deleted so no unpaired gear file is left.
        If iCount = 1 Then
            If ModelOK = False AndAlso Not EditFlag Then
                Kill(FilePart(0))
            End If

            Try
                pNewPartDoc.Close(False)
            Catch ex As Exception
            End Try
            System.Windows.Forms.Application.DoEvents()
            oDoc = Nothing
            asmDoc = Nothing
            asmNewDoc = Nothing
            pNewPartDoc = Nothing
            aApp = Nothing
        End If

        ' Only a run where both passes succeeded gets here. This second phase reopens each saved
        ' part to write its data and properties.
        If ModelOK Then
            If EditFlag Then
                aApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
                System.Windows.Forms.Application.DoEvents()

                ' In edit mode FilePart takes the names that were opened, ConvertText for the
                ' first gear and AnotherEditFileName for the partner, in place of the saved UNC
                ' paths.
                Dim oOccurs As Object = oDoc.Occurrences
                FilePart(0) = ConvertText
                FilePart(1) = AnotherEditFileName
            End If

            pDoc = CType(aApp.Documents.Add("solidedge.partdocument"), PartDocument)
            pNewPartDoc = CType(aApp.Documents.Open(FilePart(0)), PartDocument)
            ' The number goes back to the first member. In edit mode pass 1 left it on the second
            ' member, so one flip restores it; new mode sets 21 or 11 directly.
            If EditFlag Then

                Select Case CurrentGearNumber
                    Case 11
                        CurrentGearNumber = 12
                    Case 12
                        CurrentGearNumber = 11
                    Case 21
                        CurrentGearNumber = 22
                    Case 22
                        CurrentGearNumber = 21
                End Select
            Else
                If SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.InternalGear Then
                    CurrentGearNumber = 21
                Else
                    CurrentGearNumber = 11
                End If
            End If
            ' AnotherEditFileName holds the partner's file while this part's data and properties
            ' are written.
            AnotherEditFileName = FilePart(1)


            ' concat_Data runs here as a statement and again as the argument passed to
            ' Save_LastCommand.
            concat_Data()

            Let_SEProperties()

            IOProperty.Save_LastCommand(concat_Data, SEERIOProperties.CommandType.CommandNewModel)

            ' If this Save fails, the error is shown and both documents are closed. The second
            ' part and the assembly step are then skipped, and PartFileNames is not updated.
            Try
                pNewPartDoc.Save()
            Catch ex As Exception
                MsgBox(errModelCreation, MsgBoxStyle.Information, Me.Text)
                Try
                    pNewPartDoc.Close(False)
                    If Not (IsNothing(pDoc)) Then pDoc.Close(False)
                Catch
                End Try
                Exit Sub
            End Try
            Try
                pNewPartDoc.Close(False)
            Catch ex As Exception
            End Try

            Try
                If Not (IsNothing(pDoc)) Then pDoc.Close(False) : pDoc = Nothing
            Catch ex As Exception
            End Try

            ' The same steps repeat for the second part. The number moves to the second member (22
            ' or 12 in new mode), and FilePart(0) becomes the partner.
            pDoc = CType(aApp.Documents.Add("solidedge.partdocument"), PartDocument)

            pNewPartDoc = CType(aApp.Documents.Open(FilePart(1)), PartDocument)

            If EditFlag Then
                Select Case CurrentGearNumber
                    Case 11
                        CurrentGearNumber = 12
                    Case 12
                        CurrentGearNumber = 11
                    Case 21
                        CurrentGearNumber = 22
                    Case 22
                        CurrentGearNumber = 21
                End Select
            Else
                If SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.InternalGear Then
                    CurrentGearNumber = 22
                Else
                    CurrentGearNumber = 12
                End If
            End If

            AnotherEditFileName = FilePart(0)


            concat_Data()

            Let_SEProperties()

            IOProperty.Save_LastCommand(concat_Data, SEERIOProperties.CommandType.CommandNewModel)

            ' LastCommandLoad is cleared only here, after the second part's last command is
            ' recorded.
            SpurGear.LastCommandLoad = False

            Try
                pNewPartDoc.Save()
            Catch ex As Exception
                MsgBox(errModelCreation, MsgBoxStyle.Information, Me.Text)
                Try
                    pNewPartDoc.Close(False)
                    If Not (IsNothing(pDoc)) Then pDoc.Close(False)
                Catch
                End Try
                Exit Sub
            End Try
            Try
                pNewPartDoc.Close(False)
            Catch ex As Exception
            End Try

            Try
                If Not (IsNothing(pDoc)) Then pDoc.Close(False) : pDoc = Nothing
            Catch ex As Exception
            End Try

            ' An assembly that was active when the command started is reactivated. Only new mode
            ' adds the two parts, each with zero offsets and angles; relations are placed
            ' separately by CreateAssemblyRelations.
            If ActiveAssemblyFlag Then
                oDoc.Activate()
                System.Windows.Forms.Application.DoEvents()
                If EditFlag = False Then
                    Dim oOccurs As Object = oDoc.Occurrences
                    oOccurs.AddWithTransform(FilePart(0), 0, 0, 0, 0, 0, 0)
                    oOccurs = oDoc.Occurrences
                    oOccurs.AddWithTransform(FilePart(1), 0, 0, 0, 0, 0, 0)
                    System.Windows.Forms.Application.DoEvents()
                End If

                System.Windows.Forms.Application.DoEvents()
            End If


            oDoc = Nothing
            asmDoc = Nothing
            asmNewDoc = Nothing
            pNewPartDoc = Nothing
            oDoc = Nothing
            aApp = Nothing

        End If
        ' PartFileNames receives FilePart on every path that reaches this line, including after a
        ' failed loop. In that case an entry may be empty or may name a file already deleted.
        PartFileNames = FilePart

    End Sub

    ''' <summary>
    ''' Hands the two paths in PartFileNames to the model class, along with ActualGearRatioP, the
    ''' gear type, PitchDiameterP, CentreDistance and both tooth-count results. New mode places
    ''' fresh relations and edit mode edits the existing ones. It depends on CreatePart having
    ''' filled PartFileNames.
    ''' </summary>
    Private Sub CreateAssemblyRelations()
        Dim SpurPartModel As clsSpurGearModel = New clsSpurGearModel()
        Dim GearRatio As Double

        GearRatio = SpurGear.ActualGearRatioP
        System.Windows.Forms.Application.DoEvents()

        If EditFlag = False Then
            SpurPartModel.RSE_PlaceAssemblyRelations(PartFileNames, GearRatio, SpurGear.Guide.GearType,
                                                     SpurGear.PitchDiameterP, SpurGear.CentreDistance,
                                                     SpurGear.NumberOfTeethResultP, SpurGear.NumberOfTeethResultG)

        Else
            SpurPartModel.RSE_EditAssemblyRelations(PartFileNames, GearRatio, SpurGear.Guide.GearType,
                                                    SpurGear.PitchDiameterP, SpurGear.CentreDistance,
                                                    SpurGear.NumberOfTeethResultP, SpurGear.NumberOfTeethResultG)
        End If
        SpurPartModel = Nothing
        GearRatio = Nothing
    End Sub


End Class
End Namespace
