' Connects the bevel-gear model to the calculation engine and to Solid Edge document properties.
' Calculate copies the model's inputs into an input structure, converting units on the way in
' (radians to degrees, metres to mm, rad/s to rpm, W to kW). It calls Advanced_Calculate once,
' then writes the outputs back in SI units and sets form-level geometry fields. It also checks the
' mounting holes against a critical diameter and sets the strength and create controls from the
' result. LetAddRowValues turns the guide choices into module-level row flags. Let_SEProperties
' and Get_SEProperties store the concat_Data string in a "SEER_Parameters" document property and
' read it back into seperate_Data.
Imports PriteRa
Imports VB = Microsoft.VisualBasic
Imports SEERCommon.FileUtils
Imports SolidEdge.Framework.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports SolidEdge.GeometryModeler.Interop.gm
Imports PriteRa.clsBevelGearC
Imports System.Runtime.InteropServices
Imports SEERModel.SEERModel
Imports System.Linq
Imports System.IO

Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one full calculation. Any exception is caught and discarded with no message, so model
    ''' fields assigned before the failure keep their new values and the rest keep their old ones.
    ''' </summary>
    Private Sub Calculate()
        'Calculate button click. UI properties values are assigned to input variables. Then function is cosed and calculations are done. 
        'Afetr calculation is done, UI properties variables are updated with the calculated values
        Dim Inputs As New Struct_BevelGearInputs, Outputs As New Struct_BevelGearOutPuts
        Dim objBevelGearC As New clsBevelGearC

        Try
            With BevelGear

                ' These form-level results are cleared first, so a failed run leaves zeros here
                ' rather than the previous run's values.
                InfinityResultPresent = False
                VirtualOutsideDiaP = 0.0
                VirtualOutsideDiaG = 0.0
                VirtualBaseDiaP = 0.0
                VirtualBaseDiaG = 0.0
                VirtualPitchDiaP = 0.0
                VirtualPitchDiaG = 0.0
                VirtualRootDiaP = 0.0
                VirtualRootDiaG = 0.0
                PitchAngleP = 0.0
                PitchAngleG = 0.0
                AddendumAngleP = 0.0
                AddendumAngleG = 0.0
                FaceAngleP = 0.0
                FaceAngleG = 0.0

                ' The engine works in degrees, millimetres, rpm and kW, while the model is in
                ' radians, metres, rad/s and W. Every input below is scaled to match.
                Inputs.Stdchoosen = CStr(modIOVariables.stdChoosen) 'ISO or AGMA standard
                ' Guide selections are zero-based enum values and the engine takes one-based
                ' codes, so the first option, 0, is sent as 1.
                Inputs.SC = .Guide.StrengthCalculation + 1
                Inputs.SC2 = .Guide.StrengthCalculation2 + 1
                Inputs.DC = .Guide.DistributionCorrection + 1
                Inputs.LC = .Guide.LaodCalculation + 1
                Inputs.GearRatio = .DesiredGearRatio
                ' Radians to degrees, e.g. 0.349066 rad × 180/π gives 20°.
                Inputs.TanAng = .PressureAngle * (180 / Math.PI)
                Inputs.HelixAng = .SpiralAngle * (180 / Math.PI)
                Inputs.ShaftAngle = .ShaftAngle * (180 / Math.PI)
                ' Metres to millimetres, e.g. a 0.003 m module is sent as 3.
                Inputs.TanModule = .Module_Renamed * 1000
                Inputs.ToothThkModCoeff = .ToothThicknessModificationCoefficient
                Inputs.UnitCorrection = .TotalUnitCorrection
                Inputs.App_Factor = .ApplicationFactor
                Inputs.Durabiliy = .Durability
                Inputs.YR = .RoughnessFactorI
                Inputs.GearAccuracyGrade = .PrecisionSpecification
                Inputs.Teeth_1 = .NumberOfTeethP
                Inputs.Teeth_2 = .NumberOfTeethG
                Inputs.FaceWidth = .FaceWidthP * 1000

                ' Watts to kilowatts, e.g. 1500 W is sent as 1.5.
                Inputs.Power = .PowerP / 1000
                Inputs.Efficiency = .EffeciencyP
                ' rad/s to rpm, e.g. 104.72 rad/s × 60/(2π) ≈ 1000 rpm. Both speed inputs, and
                ' both torque inputs below, take the pinion value; the gear-side values come back
                ' from the engine.
                Inputs.Speed1 = (60 / (2 * Math.PI)) * .SpeedP
                Inputs.Speed2 = (60 / (2 * Math.PI)) * .SpeedP

                Inputs.Torque1 = .TorqueP   'new UI
                Inputs.Torque2 = .TorqueP 'new UI

                Inputs.ContFatLimt1 = .ContactStress1
                Inputs.ContFatLimt2 = .ContactStress2
                Inputs.BendFatLimt1 = .BendingStress1
                Inputs.BendFatLimt2 = .BendingStress2

                ' Both material indices are fixed at 1 here instead of being read from the model.
                Inputs.Mat1 = 1
                Inputs.Mat2 = 1

                ' This single call produces every result used below; nothing else in this method
                ' talks to the engine.
                Outputs = objBevelGearC.Advanced_Calculate(Inputs)

                ' Results come back in degrees and millimetres and are converted to radians and
                ' metres for the model.
                .NormalPressureAngle = Outputs.txtNormalPreAng * (Math.PI / 180)
                .NormalModuleMiddlePlane = Outputs.txtNormalMiddleModule / 1000
                .TanOperatingPressureAngleP = Outputs.txtTangentialPreAng * (Math.PI / 180)
                .BaseSpiralAngleP = Outputs.txtBaseHelixPreAng * (Math.PI / 180)
                .VirtualCenterDistance = Outputs.txtCentDist / 1000
                .TanModuleP = Outputs.txtTanMod / 1000
                .CircularPitchP = Outputs.txtCirPitch / 1000
                .TanCircularPitchP = Outputs.txtTanCirPitch / 1000
                .BaseCircularPitchP = Outputs.txtBaseCirPitch / 1000
                .VirtualGearRatio = Outputs.txtVirtualRatio
                .FaceWidthResultP = Outputs.txtFaceW1 / 1000
                .FaceWidthResultG = Outputs.txtFaceW2 / 1000
                .FaceWidthRatioResultP = Outputs.txtFaceWR1
                .FaceWidthRatioResultG = Outputs.txtFaceWR2
                .TransverseContactRatioP = Outputs.txtTransConRatio
                .OverlapRatio = Outputs.txtOverlapRatio
                .ModifiedContactRatio = Outputs.txtModifiedRatio

                ' These power, speed and torque results are assigned again further down from the
                ' engine's own values, and that later assignment is the one that stays.
                .PowerResultP = .PowerP * 1000
                .PowerResultG = (Outputs.txtPower2) * 1000
                .SpeedResultP = (2 * Math.PI / 60) * .SpeedP
                .SpeedResultG = (2 * Math.PI / 60) * Outputs.txtSpeed2
                .TorqueResultP = .TorqueP
                .TorqueResultG = Outputs.txtTorque2
                .UnitCorrectionResultP = Outputs.txtUnitCorr1
                .UnitCorrectionResultG = Outputs.txtUnitCorr2
                ' Engine loads and stresses are multiplied by one million when stored in the
                ' model.
                .AllowableBendingLoadP = Outputs.txtAllLoad1 * 1000000
                .AllowableBendingLoadG = Outputs.txtAllLoad2 * 1000000
                .SafetyFactorBendingP = Outputs.txtStrFact1
                .SafetyFactorBendingG = Outputs.txtStrFact2
                .AllowablePittingLoadP = Outputs.txtAllLoadP1 * 1000000
                .AllowablePittingLoadG = Outputs.txtAllLoadP2 * 1000000
                .SafetyFactorPittingP = Outputs.txtFactRpitting1
                .SafetyFactorPittingG = Outputs.txtFactRpitting2
                .BendingStress1Result = Outputs.txtMV1 * 1000000
                .BendingStress2Result = Outputs.txtMV2 * 1000000
                .ContactStress1Result = Outputs.txtMV1_Contact * 1000000
                .ContactStress2Result = Outputs.txtMV2_Contact * 1000000

                .TangentialForce = Outputs.txtTanForce
                .RadialForce = Outputs.txtRadForce
                .AxialForce = Outputs.txtAxilForce
                .NormalForce = Outputs.txtNormalForce
                .CircumferentialVelocity = Outputs.txtCircV
                ' Resonance speed comes back in rpm and is stored in rad/s.
                .ResonanceSpeed = (2 * Math.PI / 60) * Outputs.txtResSpd

                .BaseDiameterP = Outputs.lblBaseDiaP / 1000
                .OutsideDiameterP = Outputs.lblOuterDiaP / 1000
                .PitchDiameterP = Outputs.lblPitchDiaP / 1000
                .WorkPitchDiameterP = Outputs.txtMiddlePitchDiaP / 1000
                .RootDiameterP = Outputs.lblRootDiaP / 1000
                .ComparativeNumOfTeethP = Outputs.txtNumOfTeethP
                .EquivalentNumOfTeethP = Outputs.txtEqNumberOfTeethP
                .ToothThicknessP = Outputs.lblToothThicknessP / 1000
                .ChordLengthP = Outputs.lblChordHP / 1000
                .ChordalThicknessP = Outputs.lblChordLenP / 1000

                .BaseDiameterG = Outputs.lblBaseDiaG / 1000
                .OutsideDiameterG = Outputs.lblOuterDiaG / 1000
                .PitchDiameterG = Outputs.lblPitchDiaG / 1000
                .WorkPitchDiameterG = Outputs.txtMiddlePitchDiaG / 1000
                .RootDiameterG = Outputs.lblRootDiaG / 1000
                .ComparativeNumOfTeethG = Outputs.txtNumOfTeethG
                .EquivalentNumOfTeethG = Outputs.txtEqNumberOfTeethG
                .ToothThicknessG = Outputs.lblToothThicknessG / 1000
                .ChordLengthG = Outputs.lblChordHG / 1000
                .ChordalThicknessG = Outputs.lblChordLenG / 1000

                .DynaFactorP = Outputs.txtDynaFact
                .FaceLoadFactorP = Outputs.txtFaceLoadFact1
                .FaceLoadFactorG = Outputs.txtFaceLoadFact2
                .TransverseLoadFactorP = Outputs.txtTransLoadFact1
                .TransverseLoadFactorG = Outputs.txtTransLoadFact2
                .MidZoneFactorP = Outputs.txtFactMidZone
                .MidZoneFactorG = Outputs.txtFactMidZone
                .LoadSharingFactor = Outputs.txtFactLoadShare
                .ElasticityFactor = Outputs.txtFactEle
                .ZoneFactor = Outputs.txtFactZone
                .BevelGearFactor = Outputs.txtFactBevelGear
                .RoughnessFactor = Outputs.txtFactRoughness
                .LubricantFactor = Outputs.txtFactLubri
                .VelocityFactor = Outputs.txtFactVelocity
                .SpiralAngleFactorContact = Outputs.txtFactHelixAng
                .WorkHardenFactor = Outputs.txtFactWorkHard
                ' The life factors are set to 1 instead of being taken from the engine outputs.
                .LifeFactorContactP = 1
                .LifeFactorContactG = 1
                .FormFactorP = Outputs.txtFactBForm1
                .FormFactorG = Outputs.txtFactBForm2
                .StressCorrectFactorP = Outputs.txtFactBSCF1
                .StressCorrectFactorG = Outputs.txtFactBSCF2
                .ContactRatioFactorBending = Outputs.txtFactBCR
                .LifeFactorBendingP = 1
                .LifeFactorBendingG = 1
                .NotchFactorP = Outputs.txtFactBNSF1
                .NotchFactorG = Outputs.txtFactBNSF2
                .SizeFactorP = Outputs.txtFactBSize1
                .SizeFactorG = Outputs.txtFactBSize2


                ' Overwrites the earlier power, speed and torque results with the engine's values,
                ' converting kW to W and rpm to rad/s.
                .PowerResultP = Outputs.txtPower1 * 1000
                .SpeedResultP = (2 * Math.PI / 60) * Outputs.txtSpeed1
                .TorqueResultP = Outputs.txtTorque1
                .PowerResultG = (Outputs.txtPower2) * 1000
                .SpeedResultG = (2 * Math.PI / 60) * Outputs.txtSpeed2
                .TorqueResultG = Outputs.txtTorque2


                ' These form-level fields keep the engine's units: angles in degrees and lengths
                ' unscaled. The hole check below relies on the degrees.
                VirtualPitchDiaP = Outputs.VirtualPitchDiaP
                VirtualPitchDiaG = Outputs.VirtualPitchDiaG
                VirtualOutsideDiaP = Outputs.VirtualOutsideDiaP
                VirtualOutsideDiaG = Outputs.VirtualOutsideDiaG
                VirtualBaseDiaP = Outputs.VirtualBaseDiaP
                VirtualBaseDiaG = Outputs.VirtualBaseDiaG
                VirtualRootDiaP = Outputs.VirtualRootDiaP
                VirtualRootDiaG = Outputs.VirtualRootDiaG
                PitchAngleP = Outputs.txtPitchAngleP
                PitchAngleG = Outputs.txtPitchAngleG
                AddendumAngleP = Outputs.txtAddendumAngleP
                AddendumAngleG = Outputs.txtaddendumAngleG
                DedendumAngleP = Outputs.txtDedendumAngleP
                DedendumAngleG = Outputs.txtDedendumAngleG
                ToothHeightP = Outputs.ToothHeightP
                ToothHeightG = Outputs.ToothHeightG

                'IF MOUNTING HOLE DIAMETER IS GREATER THAN CRITICAL HOLE DIAMETER
                Dim OrigAngle As Double
                ' Critical bore for the pinion. The root cone angle (pitch minus dedendum) gives
                ' the slant distance to the root circle; subtracting the face width reaches the
                ' inner end of the teeth. Multiplying by the sine gives the radius there, less a
                ' margin of module × cos(half shaft angle). Example: root dia 60 mm at 30° gives
                ' 30/0.5 − 15 = 45, × 0.5 = 22.5. With a 3 mm module and a 90° shaft the margin is
                ' 2.12, so the critical diameter is 2 × 20.38 = 40.76 mm.
                OrigAngle = PitchAngleP - DedendumAngleP  'Pinion angle
                Dim Hti, BH, VirtualRadius As Double
                ' The model stores lengths in metres, so they are scaled by 1000 here to work in
                ' millimetres.
                Hti = ((.RootDiameterP * 1000 / 2) / (Math.Sin(OrigAngle * Math.PI / 180))) - .FaceWidthP * 1000
                ' ShaftAngle is taken straight from the model in radians, so no degree conversion
                ' is applied inside Cos.
                BH = .TanModuleP * 1000 * Math.Cos(.ShaftAngle / 2)
                VirtualRadius = (Hti * Math.Sin(OrigAngle * Math.PI / 180)) - BH
                CriticalHoleDiaP = 2 * VirtualRadius

                ' The gear uses the same formula with its own angles and root diameter but the
                ' pinion face width.
                OrigAngle = PitchAngleG - DedendumAngleG  'Gear angle
                Hti = ((.RootDiameterG * 1000 / 2) / (Math.Sin(OrigAngle * Math.PI / 180))) - .FaceWidthP * 1000
                BH = .TanModuleP * 1000 * Math.Cos(.ShaftAngle / 2)
                VirtualRadius = (Hti * Math.Sin(OrigAngle * Math.PI / 180)) - BH
                CriticalHoleDiaG = 2 * VirtualRadius

                ' Hole checks run only when the engine reports no crash. Each failing hole adds a
                ' code (7 for the pinion, 8 for the gear) to the "##"-separated failure string and
                ' forces the strength check to fail.
                If Outputs.CrashFlag = 0 Then
                    If .MountingHoleDiameterP * 1000 > CriticalHoleDiaP Then
                        Outputs.IsGeometryFail = True
                        Outputs.FailureString = Outputs.FailureString & "##" & CStr(7)
                        Outputs.txtStrCheck = False
                    End If
                    If .MountingHoleDiameterG * 1000 > CriticalHoleDiaG Then
                        Outputs.IsGeometryFail = True
                        Outputs.FailureString = Outputs.FailureString & "##" & CStr(8)
                        Outputs.txtStrCheck = False
                    End If
                End If


                ' The strength check controls the failure-form button and the indicator colour.
                ' The failure codes are passed through a module variable and are cleared when the
                ' check passes.
                .StrengthCheck = Outputs.txtStrCheck

                If .StrengthCheck = False Then
                    btnDisplayFailuerForm.Enabled = True
                    txtStrengthCheck.BackColor = Drawing.Color.Red
                    modIOVariables.FailureReasonNumbers = Outputs.FailureString

                Else
                    btnDisplayFailuerForm.Enabled = False
                    txtStrengthCheck.BackColor = Drawing.Color.Green
                    modIOVariables.FailureReasonNumbers = ""

                End If

                ' A geometry failure disables Create on its own, whatever the strength result.
                If Outputs.IsGeometryFail = True Then
                    btnCreate.Enabled = False
                Else
                    btnCreate.Enabled = True
                End If

                ' Pitch deviation limits are converted from millimetres to metres.
                .LmtDeviationAxialPitchP = Outputs.txtAxialPitchDeviationP / 1000
                .LmtDeviationAxialPitchG = Outputs.txtAxialPitchDeviationG / 1000
                .LmtDeviationBasicPitchP = Outputs.txtBasePitchDeviationP / 1000
                .LmtDeviationBasicPitchG = Outputs.txtBasePitchDeviationG / 1000

            End With

            ' Local references are released on both the success and failure paths.
            Inputs = Nothing
            Outputs = Nothing
            objBevelGearC = Nothing

        Catch ex As Exception

            Inputs = Nothing
            Outputs = Nothing
            objBevelGearC = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Sets the module-level AddRow flags from the guide choices without touching the results.
    ''' Where a guide value matches none of the listed options, that group's flags and the material
    ''' button are left as they were.
    ''' </summary>
    Public Sub LetAddRowValues()
        'To update addrows flag for dimensions as per guide
        'This will be used in the calculate. This will not have the UI update code
        'Procedure call exists in properties. This is supposed to call in SEERLoad as well.

        On Error GoTo ErrAddRows

        ' When only checking strength, the accuracy, application-factor and durability rows are
        ' left out; every other strength option adds them.
        If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.CheckStrength Then
            'AddRows flag as per guide
            modIOVariables.GearAccuracyFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow
            modIOVariables.ApplicationFactorFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow
            modIOVariables.DurabilityFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow

        Else
            modIOVariables.GearAccuracyFlag = modIOVariables.AddRowAsPerGuide.AddRow
            modIOVariables.ApplicationFactorFlag = modIOVariables.AddRowAsPerGuide.AddRow
            modIOVariables.DurabilityFlag = modIOVariables.AddRowAsPerGuide.AddRow
        End If

        ' Whichever quantity the load calculation solves for gets no row and the other two do. For
        ' example, FindTorque adds power and speed but not torque.
        If BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindTorque Then
            'AddRows flag as per guide
            modIOVariables.PowerFlag = modIOVariables.AddRowAsPerGuide.AddRow
            modIOVariables.SpeedFlag = modIOVariables.AddRowAsPerGuide.AddRow
            modIOVariables.TorqueFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow


        ElseIf BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindPower Then
            'AddRows flag as per guide
            modIOVariables.PowerFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow
            modIOVariables.SpeedFlag = modIOVariables.AddRowAsPerGuide.AddRow
            modIOVariables.TorqueFlag = modIOVariables.AddRowAsPerGuide.AddRow


        ElseIf BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindSpeed Then
            'AddRows flag as per guide
            modIOVariables.PowerFlag = modIOVariables.AddRowAsPerGuide.AddRow
            modIOVariables.SpeedFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow
            modIOVariables.TorqueFlag = modIOVariables.AddRowAsPerGuide.AddRow

        End If

        ' Both correction rows are added only when the total unit correction is to be found.
        If BevelGear.Guide.DistributionCorrection = SEERBevelGuide.BevelDistributionCorrection.FindTotalUnitCorrection Then
            'AddRows flag as per guide
            modIOVariables.TotalUnitCorrectionFlag = modIOVariables.AddRowAsPerGuide.AddRow
            modIOVariables.UnitCorrectionFlag = modIOVariables.AddRowAsPerGuide.AddRow

        Else
            modIOVariables.TotalUnitCorrectionFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow
            modIOVariables.UnitCorrectionFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow

        End If

        ' The material button is disabled only for MaterialValues, and the module row is left out
        ' only for GeometryDesign.
        If BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.All Then
            btnMaterial.Enabled = True

            modIOVariables.ModuleFlag = modIOVariables.AddRowAsPerGuide.AddRow

        ElseIf BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.MaterialValues Then
            btnMaterial.Enabled = False

            modIOVariables.ModuleFlag = modIOVariables.AddRowAsPerGuide.AddRow

        ElseIf BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.GeometryDesign Then
            btnMaterial.Enabled = True
            modIOVariables.ModuleFlag = modIOVariables.AddRowAsPerGuide.DoNotAddRow

        End If

        Exit Sub

' Any error shows errCheckInput. Flags assigned before the error keep their new values.
ErrAddRows:
        MsgBox(errCheckInput, vbInformation + vbOKOnly, Me.Text)
    End Sub


    ''' <summary>
    ''' Attaches to a running Solid Edge instance and adds the concat_Data string as
    ''' "SEER_Parameters" to property set 4 of the active document. Because of Resume Next, a
    ''' missing instance or missing document is silently skipped.
    ''' </summary>
    Private Sub Let_SEProperties()

        On Error Resume Next
        Dim App As SolidEdge.Framework.Interop.Application = DirectCast(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

        App.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", concat_Data())

        App = Nothing
    End Sub


    ''' <summary>
    ''' Loads the model from the "SEER_Parameters" custom property of the selected part. In an
    ''' assembly, it then checks that both paired files are present. Every failure ends in the
    ''' Catch, which sets loadStatus to 2.
    ''' </summary>
    Private Sub Get_SEProperties()


        Dim objApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim strText As String
        Dim oSeeds As SelectSet = Nothing
        Dim isTheDocumentAssembly As Boolean = False
        Dim objInstance As Object = Nothing

        Try

            objApp = GetObject(, "SolidEdge.Application")
            oSeeds = CType(objApp.ActiveDocument, SolidEdgeDocument).SelectSet

            ' Exactly one selected item, and it must be a part occurrence; otherwise the method
            ' returns without changing anything or setting loadStatus.
            If (oSeeds.Count <> 1 OrElse oSeeds.Item(1).Type <> SolidEdge.Constant.Interop.ObjectType.igPart) Then
                Exit Sub
            End If

            ' If the custom property is missing, this throws and the load is marked as failed.
            strText = oSeeds.Item(1).OccurrenceDocument.Properties()("Custom")("SEER_Parameters").Value

            ' The data is parsed before the assembly pairing check, so the model is already filled
            ' even when that check fails afterwards.
            Call seperate_Data(strText)

            If (objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or
            objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) Then
                isTheDocumentAssembly = True
            Else
                isTheDocumentAssembly = False
            End If

            If (isTheDocumentAssembly = True) Then
                Dim occurrencesCount As Integer = 0
                Dim indexj As Integer = 0
                Dim isWarningRequired As Boolean = False
                Dim IsFirstDocumentActive As Boolean = False
                Dim IsSecondDocumentActive As Boolean = False
                Dim strActiveDoc As String
                Dim strFirstDocument As String
                Dim strSecondDocument As String
                Dim objOccurence As Object

                objInstance = objApp.ActiveDocument
                occurrencesCount = objInstance.Occurrences.Count

                ' A pair needs at least two occurrences; with fewer, the warning is raised at
                ' once.
                If (occurrencesCount >= 2) Then

                    strActiveDoc = String.Empty
                    strFirstDocument = String.Empty
                    strSecondDocument = String.Empty

                    strActiveDoc = oSeeds.Item(1).OccurrenceFileName

                    ' The two expected file names are derived one from the other: the first from
                    ' the selected occurrence's file and the second from the first.
                    strFirstDocument = GetEditFileName(strActiveDoc, SaveFirstFileName)
                    strSecondDocument = GetEditFileName(strFirstDocument, SaveSecondFileName)

                    ' An occurrence counts only if its file name matches exactly and the file
                    ' exists on disk. The scan stops as soon as both have been found.
                    For indexj = 1 To occurrencesCount
                        objOccurence = objInstance.Occurrences.Item(indexj)
                        strActiveDoc = objOccurence.OccurrenceFileName

                        If (strActiveDoc = strFirstDocument And File.Exists(strActiveDoc)) Then
                            IsFirstDocumentActive = True
                        ElseIf (strActiveDoc = strSecondDocument And File.Exists(strActiveDoc)) Then
                            IsSecondDocumentActive = True
                        End If

                        If (IsFirstDocumentActive And IsSecondDocumentActive) Then
                            Exit For
                        End If
                    Next

                    If ((IsFirstDocumentActive = False) Or (IsSecondDocumentActive = False)) Then
                        isWarningRequired = True
                    End If

                Else
                    isWarningRequired = True
                End If

                ' After showing the message, the thrown exception sends control to the Catch so
                ' that loadStatus is set to 2.
                If (isWarningRequired = True) Then
                    MsgBox(strErrRelatedPairMissing, vbCritical, Text)
                    Throw New Exception()
                End If
            End If

        Catch ex As Exception
            ' Any failure, including a missing property, a non-Solid Edge state or a missing pair,
            ' is reported only through loadStatus = 2.
            loadStatus = 2

        Finally
            ' Solid Edge references are cleared whether the load succeeded or not.
            objApp = Nothing
            objInstance = Nothing
        End Try

    End Sub

End Class
End Namespace
