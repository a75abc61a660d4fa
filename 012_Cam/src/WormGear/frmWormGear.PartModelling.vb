' Builds or rebuilds a matched worm and worm gear pair of Solid Edge part files and, when started
' from an assembly, places or updates them there. CreatePart runs two passes: each pass opens a
' part (a new one from a template, or an existing one when EditFlag is set), has ModelABlock build
' the tooth geometry, then saves and closes it. ModelABlock reads the form's computed gear values,
' deletes the tooth features recorded from the previous build when editing, and hands scaled
' values plus named dimensions to clsWormGearsModel. The feature system names it stores are what
' the next edit deletes, so the two methods share CurrentGearNumber, EditFlag, AnotherEditFileName
' and the Edit*Name fields.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports SEERCommon
Imports SEERModel

Imports SolidEdge.Framework.Interop
Imports SolidEdge.Assembly.Interop
Imports SolidEdge.Part.Interop


Namespace WormGear
    Partial Friend Class frmWormGear
        Inherits System.Windows.Forms.Form


        ''' <summary>
        ''' Returns ModelABlock's result as text: "0" once both parts are modelled, or "1" from the
        ''' first part that failed. Any other failing call ends the routine and goes on to the caller.
        ''' </summary>
        Public Function CreatePart() As String
            'The function creates the part files for the worm and the worm gear.
            'It creates the part files each time.

            Dim objOldAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument
            Dim objOldSyncAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument
            Dim SE As SolidEdge.Framework.Interop.Application
            Dim PartDoc As SolidEdge.Part.Interop.PartDocument
            Dim PartDoc1 As SolidEdge.Part.Interop.PartDocument
            Dim Ele As Object
            Dim osel As SolidEdge.Framework.Interop.SelectSet
            Dim oBody As Object
            Dim oFileName As String
            Dim blnSourceFileInAssembly As Boolean
            Dim ModFlag As Short
            Dim strFileName(1) As String
            Dim sWhole As String
            Dim j As Short
            Dim ErrCode As Boolean
            Dim strTemplateFileName As String

            ' Used only after both parts are saved, to write each part's last-command data with
            ' code 4.
            Dim SEProps As New SEERIOProperties


            SE = GetObject(, "SolidEdge.Application")
            If SE.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Or SE.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then

                'whether the Window is Assembly or not.
                blnSourceFileInAssembly = True

                'Active Document is Assembly Document
                If SE.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Then
                    Ele = objOldAssemblyDocument
                ElseIf SE.ActiveDocumentType = DocumentTypeConstants.igSyncAssemblyDocument Then
                    Ele = objOldSyncAssemblyDocument
                End If
                ' Whichever assembly type is active, Ele ends up as the active assembly document,
                ' and that reference later receives the new occurrences.
                Ele = SE.ActiveDocument
            Else
                'Whether the Window is Assembly or not
                blnSourceFileInAssembly = False

            End If

            SE = GetObject(, "SolidEdge.Application")

            ' In creation mode pass 0 builds the worm (gear number 11) and pass 1 the worm gear
            ' (12). In edit mode pass 0 reopens the part behind the selected occurrence and pass 1
            ' reopens its partner from AnotherEditFileName.
            For j = 0 To 1

                If EditFlag = False Then

                    Dim SEReg As New SEERRegistryClass("DTSEERV19")

                    If j = 0 Then
                        ' ModelABlock picks the part type from gearNum in creation mode, but
                        ' CurrentGearNumber is still set here because the toggles after the loop
                        ' depend on it.
                        CurrentGearNumber = 11

                        ' The template path is the registry's default folder plus the part's
                        ' template name, and a new registry reader is made on each pass.
                        strTemplateFileName = SEReg.ReadRegistryKey(SEERRegistryClass.RegistryKeyString.DefaultPath) & "\SEER_Worm.par"
                        SEReg = Nothing
                    Else
                        CurrentGearNumber = 12

                        strTemplateFileName = SEReg.ReadRegistryKey(SEERRegistryClass.RegistryKeyString.DefaultPath) & "\SEER_WormGear.par"
                        SEReg = Nothing
                    End If
                    ' PartDoc1 is the document that is saved, checked and closed below.
                    PartDoc1 = SE.Documents.Add("solidedge.partdocument", strTemplateFileName)

                Else

                    If j = 0 Then

                        Ele = SE.ActiveDocument


                        ' An occurrence must already be selected: the first item of the assembly's
                        ' select set supplies the file to edit.
                        osel = Ele.SelectSet
                        oBody = osel.Item(1)
                        oFileName = oBody.OccurrenceFileName

                        ' A blank part is added before the target file is opened, and it is closed
                        ' without saving once the target is open.
                        PartDoc = SE.Documents.Add("solidedge.partdocument")
                        PartDoc1 = SE.Documents.Open(oFileName)

                        ' PartDoc1 is pointed at the active document because, in edit mode,
                        ' ModelABlock works on the application's ActiveDocument.
                        PartDoc1 = SE.ActiveDocument


                    Else


                        PartDoc = SE.Documents.Add("solidedge.partdocument")

                        PartDoc1 = SE.Documents.Open(AnotherEditFileName)

                        ' Switches to the partner's gear number, so editing a worm (11) rebuilds
                        ' the partner as 12, and editing a worm gear rebuilds the partner as 11.
                        Select Case CurrentGearNumber
                            Case 11
                                CurrentGearNumber = 12
                            Case 12
                                CurrentGearNumber = 11
                        End Select


                    End If

                    PartDoc.Close(False)


                End If


                ' j + 1 maps pass 0 to gearNum 1 (worm) and pass 1 to gearNum 2 (worm gear). In
                ' edit mode ModelABlock chooses by CurrentGearNumber instead.
                ModFlag = ModelABlock(j + 1)

                ' On a modelling failure the open part is closed unsaved and "1" is returned. If
                ' this happens in pass 1, the worm file saved in pass 0 stays on disk.
                If ModFlag <> 0 Then
                    MsgBox(errModelCreation, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Me.Text)

                    PartDoc1.Close(False)
                    CreatePart = CStr(ModFlag)
                    Exit Function
                End If



                SE.DisplayAlerts = True

                PartDoc1.Save()

                System.Windows.Forms.Application.DoEvents()


                ' An empty Path is treated as a save that produced no file: the loop stops with j
                ' left at the failing pass so the cleanup below knows which pass it was.
                If PartDoc1.Path = "" Then
                    ErrCode = False
                    ModFlag = 1

                    Exit For

                Else

                    System.Windows.Forms.Application.DoEvents()

                    ' The full name is kept so both parts can be reopened after the loop and
                    ' inserted into the assembly.
                    sWhole = FileUtils.MakeUNCPathIfNeeded(PartDoc1.FullName)    'Get full filename.

                    strFileName(j) = sWhole

                    ' Each part is closed right after saving and reopened later, once both files
                    ' exist.
                    PartDoc1.Close(False)
                    System.Windows.Forms.Application.DoEvents() 'Give up CPU time


                    PartDoc1 = Nothing

                    ErrCode = True
                End If

            Next j

            ' After the loop, j is 0 or 1 only when Exit For left it there, and 2 when both passes
            ' finished. These two blocks therefore handle only a save that produced no file.
            If j = 0 Then

                If ErrCode = False Then

                    PartDoc1.Close(False)

                    System.Windows.Forms.Application.DoEvents() 'Give up CPU time

                    'Release files or link will create errors...
                    oBody = Nothing
                    Ele = Nothing
                    objOldAssemblyDocument = Nothing
                    objOldSyncAssemblyDocument = Nothing
                    osel = Nothing
                    PartDoc1 = Nothing
                    Ele = Nothing

                    SE = Nothing

                End If
            End If

            ' Reaching j = 1 means the worm was saved but the worm gear was not. ErrCode is always
            ' False here, so the worm file is deleted and no half pair remains.
            If j = 1 Then

                If ErrCode = False Then
                    Kill(strFileName(0))
                End If

                PartDoc1.Close(False)

                System.Windows.Forms.Application.DoEvents() 'Give up CPU time

                'Release files or link will create errors...
                oBody = Nothing
                Ele = Nothing
                objOldAssemblyDocument = Nothing
                objOldSyncAssemblyDocument = Nothing
                osel = Nothing
                PartDoc1 = Nothing
                Ele = Nothing
                SE = Nothing
            End If


            ' Runs only when both files were saved. Each file is reopened in turn so it can record
            ' the other part as its partner.
            If ErrCode = True Then

                PartDoc = SE.Documents.Add("solidedge.partdocument")
                PartDoc1 = SE.Documents.Open(strFileName(0))

                ' After a creation run the loop leaves CurrentGearNumber at 12, so this toggle
                ' gives 11 for strFileName(0), the worm. In edit mode it likewise returns to the
                ' first pass's number.
                Select Case CurrentGearNumber
                    Case 11
                        CurrentGearNumber = 12
                    Case 12
                        CurrentGearNumber = 11
                End Select

                ' The partner's path is set before Let_SEProperties and Save_LastCommand. The
                ' second block below swaps the two paths, so each part records the other file.
                AnotherEditFileName = strFileName(1)
                Let_SEProperties()


                SEProps.Save_LastCommand(Concat_Data(), 4)


                ' Saving is what persists the properties written just above.
                PartDoc1.Save()


                PartDoc1.Close(False)

                PartDoc.Close(False)

                ' As in the edit passes, a blank part is added first and closed once the second
                ' file has been saved.
                PartDoc = SE.Documents.Add("solidedge.partdocument")

                PartDoc1 = SE.Documents.Open(strFileName(1))

                ' Toggles back to the worm gear's number (12 after a creation run) for
                ' strFileName(1).
                Select Case CurrentGearNumber
                    Case 11
                        CurrentGearNumber = 12
                    Case 12
                        CurrentGearNumber = 11
                End Select


                AnotherEditFileName = strFileName(0)
                Let_SEProperties()

                SEProps.Save_LastCommand(Concat_Data(), 4)


                PartDoc1.Save()

                PartDoc1.Close(False)

                PartDoc.Close(False)


                ' In edit mode Ele is the document that was active at the start of pass 0.
                ' Updating it picks up both rewritten parts.
                If EditFlag = True Then
                    Ele.UpdateDocument()  'Update model
                End If

                If blnSourceFileInAssembly = True Then

                    System.Windows.Forms.Application.DoEvents()

                    If EditFlag = False Then

                        ' Only newly created parts are inserted, since in edit mode they are
                        ' already occurrences. All-zero offsets and angles place both parts at the
                        ' assembly origin without rotation.
                        Ele.Occurrences.AddWithTransform(strFileName(0), 0, 0, 0, 0, 0, 0)

                        Ele.Occurrences.AddWithTransform(strFileName(1), 0, 0, 0, 0, 0, 0)


                    End If

                    System.Windows.Forms.Application.DoEvents()


                End If

                oBody = Nothing
                Ele = Nothing
                objOldAssemblyDocument = Nothing
                objOldSyncAssemblyDocument = Nothing
                osel = Nothing
                PartDoc1 = Nothing
                SE = Nothing



            End If


            ' When both passes succeed, ModFlag holds 0 from the last ModelABlock call. After a
            ' failed save it holds 1.
            CreatePart = CStr(ModFlag)


        End Function



        ''' <summary>
        ''' Builds the tooth geometry of one part and returns 0 on success or 1 on any failure. In
        ''' edit mode it first deletes the features recorded from the previous build, then
        ''' recomputes the parameters for the worm or the worm gear and calls the matching
        ''' clsWormGearsModel routine. On success it stores the new feature names for the next edit.
        ''' </summary>
        Public Function ModelABlock(gearNum As Short) As Short

            ' Any runtime error, including a failing Solid Edge call, goes to ErrorHandler, so the
            ' caller sees the same code 1 as for a modelling failure.
            On Error GoTo ErrorHandler

            Dim i As Short
            Dim n As Integer

            Dim PDActDoc As SolidEdge.Part.Interop.PartDocument

            Dim partModels As SolidEdge.Part.Interop.Models
            Dim partModel As SolidEdge.Part.Interop.Model

            Dim partHelixCutlet As SolidEdge.Part.Interop.HelixCutout

            Dim partRevCutlet As SolidEdge.Part.Interop.RevolvedCutout

            Dim partPattern As SolidEdge.Part.Interop.Pattern

            Dim extProt As SolidEdge.Part.Interop.ExtrudedProtrusion

            Dim extClt As SolidEdge.Part.Interop.ExtrudedCutout

            Dim simpMods As SolidEdge.Part.Interop.SimplifiedModels
            Dim simpMod As SolidEdge.Part.Interop.SimplifiedModel

            Dim partModActFeatC As Integer

            Dim FeaturesKount, Ext As Integer


            'Parameters for Worm gear drive model.
            Dim P1 As Double
            Dim P2 As Double
            Dim P3 As Double
            Dim P4 As Double
            Dim P5 As Double
            Dim P6 As Double
            Dim P7 As Double
            Dim P11 As Double
            Dim P12 As Double
            Dim P13 As Double
            Dim ChkFlag As Short
            Dim DimAry(7) As clsWormGearsModel.dim_array
            Dim ToothNames As New clsWormGearsModel.SystemNames


            Dim P14 As Double   'Tooth Depth
            Dim P15 As Double
            Dim P16, P17, P18 As Double
            Dim P19 As Short
            Dim LeadDirection As Short

            Dim WorkingModel As New clsWormGearsModel

            ModelABlock = 0

            If EditFlag = True Then

                ' Relies on CreatePart having made the part to edit the active document.
                PDActDoc = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Part.Interop.PartDocument)

                partModels = PDActDoc.Models

                ' The loop leaves partModel pointing at the last model. With no models partModel
                ' stays Nothing, the next access raises, and the handler returns 1.
                For i = 1 To partModels.Count

                    partModel = partModels.Item(i)

                Next i

                n = 1
                Ext = partModel.Patterns.Count
                System.Windows.Forms.Application.DoEvents()


                ' The stored tooth pattern is looked for only when more than one pattern exists.
                ' The first pattern whose name matches is deleted.
                If Ext > 1 Then

                    For n = 1 To Ext

                        partPattern = partModel.Patterns.Item(n)
                        If CurrentGearNumber = 11 Then
                            If partPattern.SystemName = EditToothPatternName_Worm Then
                                partPattern.Delete()
                                Exit For
                            End If
                        ElseIf CurrentGearNumber = 12 Then
                            If partPattern.SystemName = EditToothPatternName_WormGear Then
                                partPattern.Delete()
                                Exit For
                            End If
                        End If
                    Next n

                End If

                ' The worm's tooth feature is looked up among helix cutouts and the worm gear's
                ' among revolved cutouts, matching the names stored after the previous build.
                If CurrentGearNumber = 11 Then

                    For n = 1 To partModel.HelixCutouts.Count

                        partHelixCutlet = partModel.HelixCutouts.Item(n)
                        If partHelixCutlet.SystemName = EditToothFeatureName_Worm Then
                            partHelixCutlet.Delete()
                            Exit For
                        End If

                    Next n

                ElseIf CurrentGearNumber = 12 Then

                    For n = 1 To partModel.RevolvedCutouts.Count

                        partRevCutlet = partModel.RevolvedCutouts.Item(n)
                        If partRevCutlet.SystemName = EditToothFeatureName_WormGear Then
                            partRevCutlet.Delete()
                            Exit For
                        End If

                    Next n

                End If


                ' Every simplified model is scanned, because Exit For leaves only the inner loop.
                ' In each one, at most one matching protrusion and one matching cutout are
                ' deleted.
                simpMods = PDActDoc.SimplifiedModels

                Dim FeatureC As Integer
                FeaturesKount = 1
                FeatureC = simpMods.Count

                ' A nonzero count converts to True, so models with no simplified models skip the
                ' scan.
                If FeatureC Then
                    For FeaturesKount = 1 To FeatureC

                        simpMod = simpMods.Item(FeaturesKount)
                        partModActFeatC = simpMod.Features.Count

                        Dim Extprot_Count As Integer
                        Extprot_Count = simpMod.ExtrudedProtrusions.Count

                        If Extprot_Count Then
                            For n = 1 To Extprot_Count
                                extProt = simpMod.ExtrudedProtrusions.Item(n)
                                If CurrentGearNumber = 11 Then
                                    If extProt.SystemName = EditSimplyProtFeatureName_Worm Then
                                        extProt.Delete()
                                        Exit For
                                    End If

                                ElseIf CurrentGearNumber = 12 Then
                                    If extProt.SystemName = EditSimplyProtFeatureName_WormGear Then
                                        extProt.Delete()
                                        Exit For
                                    End If

                                End If

                            Next n
                        End If


                        Dim ExtrCutLet_Count As Integer
                        ExtrCutLet_Count = simpMod.ExtrudedCutouts.Count

                        If ExtrCutLet_Count Then
                            For n = 1 To ExtrCutLet_Count
                                extClt = simpMod.ExtrudedCutouts.Item(n)
                                If CurrentGearNumber = 11 Then
                                    If extClt.SystemName = EditSimplyCutFeatureName_Worm Then
                                        extClt.Delete()
                                        Exit For
                                    End If

                                ElseIf CurrentGearNumber = 12 Then
                                    If extClt.SystemName = EditSimplyCutFeatureName_WormGear Then
                                        extClt.Delete()
                                        Exit For
                                    End If

                                End If

                            Next n

                        End If

                        partModActFeatC = simpMod.Features.Count

                    Next FeaturesKount

                End If

            End If

            ' Converts radians to degrees, for example 0.349066 rad becomes 20°. The axial pitch
            ' is scaled by 1000 like the other dimensions.
            P16 = WormGear.PressureAngleInput * (180 / PI)     'pressure AngleDeg
            P17 = WormGear.WormAxialPitch_Worm * 1000  ' (Pitch)
            LeadDirection = WormGear.LeadAngleDirectionInput
            ' The tooth form is 0 for straight and 1 for the other form. It decides how P5 (worm)
            ' and P6 (worm gear) are derived below.
            P19 = WormGear.ToothFormOfWormInput


            'Create new part file...
            If EditFlag = False Then

                'For Worm(gearNum = 1)
                If gearNum = 1 Then
                    P14 = WormToothDepth
                    P1 = WormGear.Col3Input  'Width of Worm 
                    P2 = WormGear.OutsideDiameter_Worm * 1000
                    P4 = WormGear.PitchDiameter_Worm * 1000
                    P3 = WormGear.LengthOfWorm_Worm * 1000      'Length of Worm
                    P7 = WormGear.RootDiameter_Worm * 1000 - 10 'Root Diameter
                    P18 = WormGear.HelixAngle_WormGear * (180 / PI)

                    'Straight tooth form
                    If P19 = 0 Then
                        Dim chd As Double
                        ' Dividing the addendum by tan(90° − pressure angle) gives its run along
                        ' the axis. For example, with addendum 2 and 20°: 2 / tan 70° ≈ 0.728.
                        ' With pitch 6.283, P5 = 3.1416 + 1.456 ≈ 4.598.
                        chd = WormAddendum / Tan((90 - P16) * (PI / 180)) 'Useful ForumlaAdenda

                        P5 = P17 / 2 + 2 * chd  '(Pitch/2 + chordal addendum)

                    ElseIf P19 = 1 Then
                        Dim chd As Double

                        chd = WormAddendum / Tan((90 - P16) * (PI / 180)) 'Useful ForumlaAdenda
                        P5 = P17 / 2 + 2 * chd  '(Pitch/2 + chordal addendum)

                        ' Equals P5 × cos(P18). With P5 = 4.598 and a 5° helix angle, that gives
                        ' about 4.580.
                        P5 = 2 * ((P5 / 2) * Cos(P18 * (PI / 180)))

                    End If

                    ' Each entry pairs a dimension name with its value for RSE_Worm. R2 comes from
                    ' the root diameter after 10 is taken off, then halved.
                    DimAry(0).dim_name = "R1"
                    DimAry(0).dim_value = P2 / 2    'Outer radius (= Diameter / 2)

                    DimAry(1).dim_name = "PD"
                    DimAry(1).dim_value = P4        'Pitch Diameter

                    DimAry(2).dim_name = "L1"
                    DimAry(2).dim_value = P3        'Length Of Worm

                    DimAry(3).dim_name = "R2"
                    DimAry(3).dim_value = P7 / 2    'RootRadius

                    ' A return of 1 from RSE_Worm means the build failed.
                    ChkFlag = WorkingModel.RSE_Worm(P1, P3, P2, P4, P16, P17, P5, P14, LeadDirection, DimAry, ToothNames)

                    If ChkFlag = 1 Then
                        ModelABlock = 1

                        Exit Function

                    End If


                ElseIf gearNum = 2 Then

                    P1 = WormGear.Col4Input                 'Width of WormGear
                    P2 = WormGear.OutsideDiameter_Worm * 1000
                    P3 = WormGear.OutsideDiameter_WormGear * 1000   'Diameter
                    P4 = WormGear.WormGearThroatDiameter * 1000
                    P5 = WormGear.PitchDiameter_WormGear * 1000
                    P7 = WormGear.WormGearWidth_WormGear * 1000
                    P11 = WormGear.CenterDistanceOutput * 1000
                    P18 = WormGear.HelixAngle_WormGear * (180 / PI)

                    ' cos(360° − P18) equals cos(P18), so the flip does not change P6. It matters
                    ' only because P18 itself is passed to RSE_WormGear.
                    If LeadDirection = 1 Then   'if it's right hand, it remains the same.
                        P18 = 360 - P18
                    End If

                    If P19 = 0 Then
                        ' The worm tooth depth is extended by half the difference between the worm
                        ' gear's outside and throat diameters. For example, 110 and 106 add 2.
                        P14 = WormToothDepth + ((P3 - P4) / 2)
                        Dim chd, P5Temp As Double
                        chd = (WormAddendum + ((P3 - P4) / 2)) / Tan((90 - P16) * (PI / 180)) 'Useful Formula

                        P5Temp = (P17 / 2) + 2 * chd  '(Pitch/2 + chordal addendum)
                        ' On the worm gear, the straight form is the one scaled by the cosine and
                        ' form 1 is left unscaled, the reverse of the worm.
                        P6 = 2 * ((P5Temp / 2) * Cos(P18 * (PI / 180)))

                    ElseIf P19 = 1 Then
                        Dim chd, P5Temp As Double
                        P14 = WormToothDepth + ((P3 - P4) / 2)
                        chd = (WormAddendum + ((P3 - P4) / 2)) / Tan((90 - P16) * (PI / 180)) 'Useful Formula

                        P5Temp = (P17 / 2) + 2 * chd  '(Pitch/2 + chordal addendum)
                        P6 = P5Temp

                    End If

                    ' P13 and P15 are both taken from the worm's root diameter.
                    P12 = WormGear.MountingHoleDiameterInput * 1000 'This is MountingHoleDiameter
                    P13 = WormGear.RootDiameter_Worm * 1000
                    P15 = WormGear.RootDiameter_Worm * 1000

                    DimAry(0).dim_name = "GW"       'Width of Worm Gear
                    DimAry(0).dim_value = P7

                    DimAry(1).dim_name = "D2"       'Root Diameter
                    DimAry(1).dim_value = P15

                    DimAry(2).dim_name = "CD"
                    DimAry(2).dim_value = P11

                    DimAry(3).dim_name = "HD"
                    DimAry(3).dim_value = P12

                    DimAry(4).dim_name = "PD"
                    DimAry(4).dim_value = P5

                    DimAry(5).dim_name = "D1"
                    DimAry(5).dim_value = P3

                    DimAry(6).dim_name = "CH1"
                    DimAry(6).dim_value = P5 / 2

                    DimAry(7).dim_name = "CH2"
                    ' Computes sqrt((P13/2)² − (P11 − P3/2)²). For example, with P13 = 60, P11 =
                    ' 73 and P3 = 110: sqrt(900 − 18²) = sqrt(576) = 24.
                    DimAry(7).dim_value = Pow(Pow(P13 / 2, 2) - Pow(P11 - P3 / 2, 2), 0.5)

                    ' P2 / 2 passes the worm's outside radius.
                    ChkFlag = WorkingModel.RSE_WormGear(P1, P7, P3, P5, P16, P17, P6, P14, P11, P2 / 2, P18, P13, DimAry, ToothNames)

                    If ChkFlag = 1 Then
                        ModelABlock = 1

                        Exit Function

                    End If

                End If

            ElseIf EditFlag = True Then

                If CurrentGearNumber = 11 Then

                    P14 = WormToothDepth                                            'Tooth Depth...
                    P1 = WormGear.Col3Input  'Width of Worm 
                    P2 = WormGear.OutsideDiameter_Worm * 1000
                    P4 = WormGear.PitchDiameter_Worm * 1000
                    P3 = WormGear.LengthOfWorm_Worm * 1000      'Length of Worm
                    P7 = WormGear.RootDiameter_Worm * 1000 - 10 'Root Diameter
                    P18 = WormGear.HelixAngle_WormGear * (180 / PI)
                    ' Unlike creation, the edit branch flips the helix angle for lead direction 1.
                    ' Since cos is symmetric, P5 is the same either way.
                    If LeadDirection = 1 Then P18 = 360.0# - P18

                    'Straight tooth form
                    If P19 = 0 Then
                        Dim chd As Double
                        chd = WormAddendum / Tan((90 - P16) * (PI / 180)) 'Useful ForumlaAdenda

                        P5 = P17 / 2 + 2 * chd  '(Pitch/2 + chordal addendum)

                    ElseIf P19 = 1 Then
                        Dim chd As Double

                        chd = WormAddendum / Tan((90 - P16) * (PI / 180)) 'Useful ForumlaAdenda
                        P5 = P17 / 2 + 2 * chd  '(Pitch/2 + chordal addendum)

                        P5 = 2 * ((P5 / 2) * Cos(P18 * (PI / 180)))

                    End If

                    DimAry(0).dim_name = "R1"
                    DimAry(0).dim_value = P2 / 2    'Outer radius (= Diameter / 2)

                    DimAry(1).dim_name = "PD"
                    DimAry(1).dim_value = P4        'Pitch Diameter

                    DimAry(2).dim_name = "L1"
                    DimAry(2).dim_value = P3        'Length Of Worm

                    DimAry(3).dim_name = "R2"
                    DimAry(3).dim_value = P7 / 2    'RootRadius

                    ChkFlag = WorkingModel.RSE_Worm(P1, P3, P2, P4, P16, P17, P5, P14, LeadDirection, DimAry, ToothNames)

                    If ChkFlag = 1 Then
                        ModelABlock = 1

                        Exit Function

                    End If

                ElseIf CurrentGearNumber = 12 Then

                    P1 = WormGear.Col4Input                 'Width of WormGear
                    P2 = WormGear.OutsideDiameter_Worm * 1000
                    P3 = WormGear.OutsideDiameter_WormGear * 1000   'Diameter
                    P4 = WormGear.WormGearThroatDiameter * 1000
                    P5 = WormGear.PitchDiameter_WormGear * 1000
                    P7 = WormGear.WormGearWidth_WormGear * 1000
                    P11 = WormGear.CenterDistanceOutput * 1000
                    P18 = WormGear.HelixAngle_WormGear * (180 / PI)

                    If LeadDirection = 1 Then   'if it's right hand, it remains the same.
                        P18 = 360 - P18
                    End If

                    If P19 = 0 Then
                        P14 = WormToothDepth + ((P3 - P4) / 2)
                        Dim chd, P5Temp As Double
                        chd = (WormAddendum + ((P3 - P4) / 2)) / Tan((90 - P16) * (PI / 180)) 'Useful Formula

                        P5Temp = (P17 / 2) + 2 * chd  '(Pitch/2 + chordal addendum)
                        P6 = 2 * ((P5Temp / 2) * Cos(P18 * (PI / 180)))

                    ElseIf P19 = 1 Then
                        Dim chd, P5Temp As Double
                        P14 = WormToothDepth + ((P3 - P4) / 2)
                        chd = (WormAddendum + ((P3 - P4) / 2)) / Tan((90 - P16) * (PI / 180)) 'Useful Formula

                        P5Temp = (P17 / 2) + 2 * chd  '(Pitch/2 + chordal addendum)
                        P6 = P5Temp

                    End If

                    P12 = WormGear.MountingHoleDiameterInput * 1000 'This is MountingHoleDiameter
                    P13 = WormGear.RootDiameter_Worm * 1000
                    P15 = WormGear.RootDiameter_Worm * 1000

                    DimAry(0).dim_name = "GW"       'Width of Worm Gear
                    DimAry(0).dim_value = P7

                    DimAry(1).dim_name = "D2"       'Root Diameter
                    DimAry(1).dim_value = P15

                    ' The index order differs from the creation branch, and CH1 and CH2 are not
                    ' filled here, so entries 6 and 7 keep their default values.
                    DimAry(2).dim_name = "D1"
                    DimAry(2).dim_value = P3


                    DimAry(3).dim_name = "CD"
                    DimAry(3).dim_value = P11

                    DimAry(4).dim_name = "HD"
                    DimAry(4).dim_value = P12

                    DimAry(5).dim_name = "PD"
                    DimAry(5).dim_value = P5

                    ' Same call and arguments as in creation mode, with the shorter dimension list
                    ' built above.
                    ChkFlag = WorkingModel.RSE_WormGear(P1, P7, P3, P5, P16, P17, P6, P14, P11, P2 / 2, P18, P13, DimAry, ToothNames)

                    If ChkFlag = 1 Then
                        ModelABlock = 1

                        Exit Function

                    End If

                End If
            End If
            ' Reached only when no branch returned early. The names read back from ToothNames are
            ' what a later edit finds and deletes.
            If ChkFlag = 0 Then

                If EditFlag = False Then

                    If gearNum = 1 Then
                        ' Creation mode files the names by gearNum, while edit mode files them by
                        ' CurrentGearNumber.
                        EditToothFeatureName_Worm = ToothNames.ToothFeatureName
                        EditToothPatternName_Worm = ToothNames.ToothPatternName
                        EditSimplyCutFeatureName_Worm = ToothNames.SimplyCutFeatureName
                        EditSimplyProtFeatureName_Worm = ToothNames.SimplyProtFeatureName
                    End If

                    If gearNum = 2 Then
                        EditToothFeatureName_WormGear = ToothNames.ToothFeatureName
                        EditToothPatternName_WormGear = ToothNames.ToothPatternName
                        EditSimplyCutFeatureName_WormGear = ToothNames.SimplyCutFeatureName
                        EditSimplyProtFeatureName_WormGear = ToothNames.SimplyProtFeatureName
                    End If

                ElseIf EditFlag = True Then

                    If CurrentGearNumber = 11 Then
                        EditToothFeatureName_Worm = ToothNames.ToothFeatureName
                        EditToothPatternName_Worm = ToothNames.ToothPatternName
                        EditSimplyCutFeatureName_Worm = ToothNames.SimplyCutFeatureName
                        EditSimplyProtFeatureName_Worm = ToothNames.SimplyProtFeatureName
                    End If

                    If CurrentGearNumber = 12 Then
                        EditToothFeatureName_WormGear = ToothNames.ToothFeatureName
                        EditToothPatternName_WormGear = ToothNames.ToothPatternName
                        EditSimplyCutFeatureName_WormGear = ToothNames.SimplyCutFeatureName
                        EditSimplyProtFeatureName_WormGear = ToothNames.SimplyProtFeatureName
                    End If

                End If

            Else
                ModelABlock = 1
                Exit Function
            End If

            ' Keeps the success path from falling into ErrorHandler and overwriting the 0 result.
            Exit Function

ErrorHandler:
            ' Any runtime error from the lines above ends here and reports failure.
            ModelABlock = 1
            Exit Function

        End Function


    End Class
End Namespace
