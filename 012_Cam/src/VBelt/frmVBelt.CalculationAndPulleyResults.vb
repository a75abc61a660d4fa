' Runs the V-belt calculation and puts its results on the form. Calculate_Results converts the
' form's inputs in VBelt to the units that PriteRa.clsVBeltsC.A_CALCULATE takes (kW, rpm, mm) and
' runs it. It converts the outputs back to rad/s, radians, metres and watts and stores them in
' VBelt. It then sets the strength-check box and the two buttons, and calls the Build routines
' that read those stored results, so the stores must come first. BuildSELPulleyParameters1
' rebuilds the first pulley grid from VBelt, formatting values through the active Solid Edge
' document's units of measure. InfinityResultPresent is reset at the start of each calculation so
' its error message shows at most once.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.CompilerServices
Imports SEERScripting
Imports SELISTCTRLXLib


Namespace VBelt
Partial Friend Class frmVBelt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Makes one pass from inputs to displayed results. Every result field in VBelt is overwritten
    ''' before any grid is rebuilt.
    ''' </summary>
    Private Sub Calculate_Results()
        Dim objVBelt As New PriteRa.clsVBeltsC
        Dim objVBeltOutputs As PriteRa.clsVBeltsC.Struct_VBeltsOutputs

        ' AdjustCenterDistance and SelfHold are complementary flags for A_CALCULATE. Selection 0
        ' gives 1/0 and selection 1 gives 0/1. Any other value leaves both at their default of
        ' zero.
        Dim AdjustCenterDistance As Integer
        Dim SelfHold As Integer

        'Returns Value of Integers based on Combo Selection

        If (VBelt.AdjustCenterDistance) = 0 Then
            AdjustCenterDistance = 1
            SelfHold = 0
        ElseIf (VBelt.AdjustCenterDistance) = 1 Then
            AdjustCenterDistance = 0
            SelfHold = 1
        End If

        'Infinity

        InfinityResultPresent = False

        ' Scaling into the calculator's units. Power in W is multiplied by 10^-3, so 1500 W
        ' becomes 1.5 kW. Speed in rad/s is multiplied by 60/(2π), so 100 rad/s becomes about
        ' 954.9 rpm. Lengths and diameters in metres are multiplied by 1000. GrooveProfile is
        ' passed with one added.
        objVBeltOutputs = objVBelt.A_CALCULATE(VBelt.Guide.DesignCriteria, VBelt.Guide.DesignMethod, VBelt.Guide.LoadCalculation, VBelt.Power * 10 ^ -3, VBelt.Torque, 60 / (2 * Math.PI) * VBelt.Speed, VBelt.Efficiency, VBelt.ServiceFactor, VBelt.Section, VBelt.TransmissionRatio_1_2, VBelt.TransmissionRatio_1_3, VBelt(0).PitchDiameter * 1000, VBelt(1).PitchDiameter * 1000, VBelt(2).PitchDiameter * 1000, VBelt.NumberOfBelts, VBelt.CenterDistance_1_2 * 1000, VBelt.CenterDistance_1_3 * 1000, VBelt.CenterDistance_2_3 * 1000, VBelt.BeltPitchLength * 1000, VBelt.NumberOfPullys, StdChoosen, VBelt.GrooveProfile + 1, AdjustCenterDistance, SelfHold, VBelt(0).MountingHoleDia * 1000, VBelt(1).MountingHoleDia * 1000, VBelt(2).MountingHoleDia * 1000)

        '----Value assinment of Angular Speeds---

        VBelt(0).Speed = (2 * Math.PI / 60) * objVBeltOutputs.Struct_Speed_P1
        ' Returned pulley speeds are in rpm and are turned back into rad/s. For example, 1450 rpm
        ' becomes about 151.8 rad/s.
        VBelt(1).Speed = (2 * Math.PI / 60) * objVBeltOutputs.Struct_Speed_P2
        VBelt(2).Speed = (2 * Math.PI / 60) * objVBeltOutputs.Struct_Speed_P3

        '---- Value assignment of Torques----

        VBelt(0).Torque = objVBeltOutputs.Struct_Torque_P1
        ' Torques are stored without scaling.
        VBelt(1).Torque = objVBeltOutputs.Struct_Torque_P2
        VBelt(2).Torque = objVBeltOutputs.Struct_Torque_P3

        '----Value Assignment of ArcOfContact---
        VBelt(0).ArcOfContact = (objVBeltOutputs.Struct_ArcOfContact_P1) * (Math.PI / 180)
        ' Arcs of contact come back in degrees and are stored in radians, so 180 becomes π.
        VBelt(1).ArcOfContact = (objVBeltOutputs.Struct_ArcOfContact_P2) * (Math.PI / 180)
        VBelt(2).ArcOfContact = (objVBeltOutputs.Struct_ArcOfContact_P3) * (Math.PI / 180)
        '---- Value assignment of ArcOfContactCorrectionFactor----
        VBelt(0).ArcOfContactCorrectionFactor = objVBeltOutputs.Struct_ContCorrFactor_P1
        ' Correction factors are dimensionless and are copied as returned.
        VBelt(1).ArcOfContactCorrectionFactor = objVBeltOutputs.Struct_ContCorrFactor_P2
        VBelt(2).ArcOfContactCorrectionFactor = objVBeltOutputs.Struct_ContCorrFactor_P3

        '----Value Assignment of PitchDiameter---
        VBelt(0).PitchDiameterResult = objVBeltOutputs.Struct_PitchDiameter_P1 / 1000
        ' Pitch diameters come back in mm and are stored in metres, so 250 becomes 0.25.
        VBelt(1).PitchDiameterResult = objVBeltOutputs.Struct_PitchDiameter_P2 / 1000
        VBelt(2).PitchDiameterResult = objVBeltOutputs.Struct_PitchDiameter_P3 / 1000

        '----Value Assignment of VBelt.OutsideDiameter---
        VBelt(0).OutsideDiameter = objVBeltOutputs.Struct_OutsideDiameter_P1 / 1000
        ' Outside diameters are converted from mm to metres in the same way.
        VBelt(1).OutsideDiameter = objVBeltOutputs.Struct_OutsideDiameter_P2 / 1000
        VBelt(2).OutsideDiameter = objVBeltOutputs.Struct_OutsideDiameter_P3 / 1000

        '----Value Assignment of VBelt.GrooveAngle---
        VBelt(0).GrooveAngle = objVBeltOutputs.Struct_GrooveAngle_P1 * (Math.PI / 180)
        ' Groove angles are converted from degrees to radians.
        VBelt(1).GrooveAngle = objVBeltOutputs.Struct_GrooveAngle_P2 * (Math.PI / 180)
        VBelt(2).GrooveAngle = objVBeltOutputs.Struct_GrooveAngle_P3 * (Math.PI / 180)

        '----Value Assignment of VBelt. CenterToCenterDistanceOfTheGroove---
        VBelt.CenterToCDGrooves = objVBeltOutputs.Struct_GroovePitch / 1000

        '----Value Assignment of VBelt.PitchWidthOfBelt---
        VBelt.PitchWidthOfBelt = objVBeltOutputs.Struct_PitchWidth / 1000

        '----Value Assignment of VBelt. EdgeOfThePulley---
        VBelt.EdgeOfPulley = objVBeltOutputs.Struct_FaceDistance / 1000

        '----Value Assignment of VBelt. MinimumHeightOfGroove---
        VBelt.MinHeightOfGroove = objVBeltOutputs.Struct_GrooveHeight / 1000

        '----Value Assignment of VBelt. MinimumDepthOfGroove---
        VBelt.MinDepthOfGroove = objVBeltOutputs.Struct_GrooveDepth / 1000

        '----Value Assignment of VBelt. NominalWidthOfTheBelt---
        VBelt.NominalWidthOfBelt = objVBeltOutputs.Struct_BeltWidth / 1000

        '----Value Assignment of VBelt. NominalHeightOfBelt---
        VBelt.NominalHeightOfBelt = objVBeltOutputs.Struct_BeltHeight / 1000

        '----Value Assignment of VBelt. SheaveWidth---
        VBelt.SheaveWidth = objVBeltOutputs.Struct_SheaveWidth / 1000

        '---- Transmission Ratio Results
        VBelt.TransmissionRatioResult_1_2 = objVBeltOutputs.Struct_TrRatio_12
        ' Transmission ratios are unitless and are copied unchanged.
        VBelt.TransmissionRatioResult_1_3 = objVBeltOutputs.Struct_TrRatio_13

        '---- Center Distance Results
        VBelt.CenterDistanceResult_1_2 = objVBeltOutputs.Struct_CenterDistance_12 / 1000
        ' Center distances are converted from mm to metres.
        VBelt.CenterDistanceResult_1_3 = objVBeltOutputs.Struct_CenterDistance_13 / 1000
        VBelt.CenterDistanceResult_2_3 = objVBeltOutputs.Struct_CenterDistance_23 / 1000

        '---- Corrected Center Distance Results
        VBelt.CorrectedCenterDistanceResult_1_2 = objVBeltOutputs.Struct_CD12Corrected / 1000
        ' Corrected center distances use the same mm to metre scaling.
        VBelt.CorrectedCenterDistanceResult_1_3 = objVBeltOutputs.Struct_CD13Corrected / 1000
        VBelt.CorrectedCenterDistanceResult_2_3 = objVBeltOutputs.Struct_CD23Corrected / 1000


        ' Belt Pitch Length
        VBelt.BeltPitchLengthResult = objVBeltOutputs.Struct_BeltPitchLength / 1000
        ' Both the calculated and the standard pitch lengths are stored in metres.
        VBelt.StandardBeltPitchLengthResult = objVBeltOutputs.Struct_StdBeltPitchLength / 1000


        '----Powers Results
        VBelt.PowerResult = objVBeltOutputs.Struct_DesignPower * 10 ^ (3)
        ' Powers come back in kW and are multiplied by 10^3, the reverse of the input scaling. So
        ' 1.5 becomes 1500 W.
        VBelt.TotalPowerRatingResult = objVBeltOutputs.Struct_PowerRating * 10 ^ (3)
        VBelt.PowerToBeTransmitedResult = objVBeltOutputs.Struct_InputPower * 10 ^ (3)

        ' Strength Check
        VBelt.TangentialForce = objVBeltOutputs.Struct_TangentialForce
        ' Forces and tensions are stored without any scaling.
        VBelt.CentrifugalForce = objVBeltOutputs.Struct_CentrifugalForce
        VBelt.ForceInTightSideOfBelt = objVBeltOutputs.Struct_TightSideTension
        VBelt.ForceInStackSideOfBelt = objVBeltOutputs.Struct_SlackSideTension
        VBelt.MinOperationalTension = objVBeltOutputs.Struct_MinOperatingTension
        VBelt.LoadOnBearing = objVBeltOutputs.Struct_BearingLoad

        ' Velocity, loads and factors are copied unscaled.
        VBelt.CircumferentialVelocity = objVBeltOutputs.Struct_circumferetialVelocity
        VBelt.TheoreticalLoad = objVBeltOutputs.Struct_TheoroticalLoad
        VBelt.AllowableLoad = objVBeltOutputs.Struct_AllowableLoad
        VBelt.CalculatedLoad = objVBeltOutputs.Struct_CalculatedLoad
        VBelt.BeltLengthCorrectionFactor = objVBeltOutputs.Struct_BLenCorrFactor
        VBelt.BeltNumberFactor = objVBeltOutputs.Struct_BeltNoFactor

        ' Dimensions
        VBelt.NominalIncludedAngle = (objVBeltOutputs.Struct_IncludedAngle_belt) * (Math.PI / 180)
        ' PitchWidthOfGroove is filled from the same Struct_PitchWidth output as PitchWidthOfBelt.
        VBelt.PitchWidthOfGroove = objVBeltOutputs.Struct_PitchWidth / 1000


        ' A non-empty failure string marks the strength check as failed. The box shows
        ' ArrayStrengthCheck(1) in red, the failure button is enabled and creation is disabled.
        If objVBeltOutputs.Struct_FailureString <> "" Then

            '---Code for Strength Check
            txtStrengthCheck.Text = ArrayStrengthCheck(1)
            txtStrengthCheck.BackColor = Color.Red

            ' The raw failure string is kept in FailureReasonNumbers for the failure display.
            FailureReasonNumbers = (objVBeltOutputs.Struct_FailureString)

            btnDisplayFailuerForm.Enabled = True

            btnCreate.Enabled = False
        Else
            txtStrengthCheck.Text = ArrayStrengthCheck(0)
            txtStrengthCheck.BackColor = Color.Green

            btnDisplayFailuerForm.Enabled = False

            btnCreate.Enabled = True
        End If

        'Geometry Constraint
        If objVBeltOutputs.IsGeometryFailed Then
            ' This test runs after the strength check, so it alone decides btnCreate's final
            ' state. A passing geometry re-enables creation whatever the strength result was.
            btnCreate.Enabled = False
        Else
            btnCreate.Enabled = True
        End If

        ' Each builder reads the VBelt result fields set above, so these calls must stay after the
        ' assignments.
        BuildSELPulleyParameters1()
        BuildSELPulleyParameters2()
        BuildSELStrengthValidation()
        BuildSELGeneralResults()
        BuildSELForces()
        BuildDimensions()

        ' Releases the calculator object and its output structure.
        objVBelt = Nothing
        objVBeltOutputs = Nothing

    End Sub

    ''' <summary>
    ''' Clears and rebuilds the first pulley-parameters grid. It has a label column plus one column
    ''' per pulley, so grid column Index + 1 shows VBelt(Index). Rows are appended in a fixed order:
    ''' speed, torque, arc of contact, correction factor, pitch diameter, outside diameter and
    ''' groove angle. Speed, torque and pitch diameter appear only when their AddAsPerGuide flag is
    ''' DoNotAdd. Values are formatted through the active document's units of measure.
    ''' </summary>
    Private Sub BuildSELPulleyParameters1()

        Dim oCell As Object
        Dim Precision As Integer
        Dim Flags As Integer
        Dim oPic As Object = Nothing
        Dim oSolidEdgeApplication As SolidEdge.Framework.Interop.Application = Nothing
        Dim oSolidEdgeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim Index As Short
        Dim flag As Boolean = False
        Try
            ' Attaches to a running Solid Edge instance. If none is running, GetObject throws and
            ' control passes to the Catch block.
            oSolidEdgeApplication = CType(GetObject(Class:="SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            oSolidEdgeDocument = CType(oSolidEdgeApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)


            If Not IsNothing(oSolidEdgeDocument) Then
                oSolidEdgeDocument = CType(oSolidEdgeApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

            End If
            ' Columns and, further down, items are deleted before being re-inserted, so repeated
            ' calls do not pile up.
            SELPulleyParameters1.DeleteAllColumns()

            Precision = 8
            ' The same Precision and Flags values are used for the label column and every pulley
            ' column.
            Flags = 8198

            SELPulleyParameters1.InsertColumn(0, SELPullyParameters1_header1, Flags, SELPullyParameters1_Header1_width, 0, 0, 0, Precision, oPic)

            For Index = 1 To VBelt.NumberOfPullys
                Precision = 8
                Flags = 8198

                SELPulleyParameters1.InsertColumn(Index, SELPullyParameters1_header2 & " " & Index, Flags, SELPullyParameters1_Header2_width, 0, 0, 0, Precision, oPic)
            Next

            SELPulleyParameters1.DeleteAllItems()

            ' The speed row is inserted only when SpeedFlag is DoNotAdd. The torque row follows
            ' the same rule with TorqueFlag.
            If SpeedFlag = modIOVariables.AddAsPerGuide.DoNotAdd Then


                oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)

                Flags = 5

                For Index = 0 To VBelt.NumberOfPullys - 1

                    ' FormatUnit renders the value in the document's display units. The final
                    ' SetItem argument is a different number for each row kind, 1 to 7.
                    SELPulleyParameters1.SetItem(oCell, Index + 1, Flags, 0, 0, Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(12, VBelt(Index).Speed)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 1)

                Next

            End If

            If TorqueFlag = modIOVariables.AddAsPerGuide.DoNotAdd Then

                oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)


                Flags = 5

                For Index = 0 To VBelt.NumberOfPullys - 1
                    ' Torque text passes through Convert_LocalisedNegativeSignToMinus, so negative
                    ' values use a plain minus sign.
                    SELPulleyParameters1.SetItem(oCell, Index + 1, Flags, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(59, VBelt(Index).Torque))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 2)

                Next

            End If

            oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row3, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)

            Flags = 5

            For Index = 0 To VBelt.NumberOfPullys - 1
                ' The arc of contact is formatted as an angle using VBelt.UOM.AnglePrecision.
                SELPulleyParameters1.SetItem(oCell, Index + 1, Flags, 0, 0, Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(2, VBelt(Index).ArcOfContact, VBelt.UOM.AnglePrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 3)

            Next

            oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row4, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)

            Flags = 5
            For Index = 0 To VBelt.NumberOfPullys - 1
                ' The correction factor has no unit, so regionalObj.FormatNumber is used instead
                ' of the document's units of measure.
                SELPulleyParameters1.SetItem(oCell, Index + 1, Flags, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(Convert.ToString(regionalObj.FormatNumber(VBelt(Index).ArcOfContactCorrectionFactor, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 4)
            Next


            ' A single pitch-diameter row is inserted if any active pulley's flag is DoNotAdd. In
            ' that case, flag is set so a pulley without its own value can receive " - ". If no
            ' flag is DoNotAdd, no row is inserted and the loop below writes nothing.
            If VBelt.NumberOfPullys = 2 Then

                If PitchDiameterFlag1 = modIOVariables.AddAsPerGuide.DoNotAdd Or PitchDiameterFlag2 = modIOVariables.AddAsPerGuide.DoNotAdd Then

                    oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row5, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)

                    Flags = 5
                    flag = True
                End If


            ElseIf VBelt.NumberOfPullys = 3 Then

                If PitchDiameterFlag1 = modIOVariables.AddAsPerGuide.DoNotAdd Or PitchDiameterFlag2 = modIOVariables.AddAsPerGuide.DoNotAdd Or PitchDiameterFlag3 = modIOVariables.AddAsPerGuide.DoNotAdd Then

                    oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row5, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)

                    Flags = 5
                    flag = True
                End If

            Else
                flag = False
            End If

            ' On each pass, only the branch whose Index matches writes a cell, in column Index +
            ' 1.
            For Index = 0 To VBelt.NumberOfPullys - 1
                If Index = 0 And PitchDiameterFlag1 = modIOVariables.AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters1.SetItem(oCell, 1, Flags, 0, 0, Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, VBelt(Index).PitchDiameterResult, VBelt.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)
                ElseIf Index = 0 And flag Then
                    SELPulleyParameters1.SetItem(oCell, 1, Flags, 0, 0, " - ", 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)
                End If

                If Index = 1 And PitchDiameterFlag2 = modIOVariables.AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters1.SetItem(oCell, 2, Flags, 0, 0, Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, VBelt(Index).PitchDiameterResult, VBelt.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)
                ElseIf Index = 1 And flag Then
                    SELPulleyParameters1.SetItem(oCell, 2, Flags, 0, 0, " - ", 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)
                End If

                If Index = 2 And PitchDiameterFlag3 = modIOVariables.AddAsPerGuide.DoNotAdd Then
                    SELPulleyParameters1.SetItem(oCell, 3, Flags, 0, 0, Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, VBelt(Index).PitchDiameterResult, VBelt.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)
                ElseIf Index = 2 And flag Then
                    SELPulleyParameters1.SetItem(oCell, 3, Flags, 0, 0, " - ", 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)
                End If
                ' flag is cleared at the end of the first pass. After that, only a pulley whose
                ' own flag is DoNotAdd gets a cell written.
                flag = False
            Next


            oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row6, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)

            Flags = 5

            For Index = 0 To VBelt.NumberOfPullys - 1
                ' Outside diameters are shown for every pulley using VBelt.UOM.LengthPrecision.
                SELPulleyParameters1.SetItem(oCell, Index + 1, Flags, 0, 0, Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(1, VBelt(Index).OutsideDiameter, VBelt.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 6)

            Next

            oCell = SELPulleyParameters1.InsertItem(0, SELVInsertAfter.SELVInsertAfter_Last, 1, SELPullyParameters1_row7, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)


            Flags = 5

            For Index = 0 To VBelt.NumberOfPullys - 1
                ' Groove angles are shown for every pulley using the angle precision.
                SELPulleyParameters1.SetItem(oCell, Index + 1, Flags, 0, 0, Convert.ToString(oSolidEdgeDocument.UnitsOfMeasure.FormatUnit(2, VBelt(Index).GrooveAngle, VBelt.UOM.AnglePrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 7)

            Next


        Catch
            ' Any failure, such as no Solid Edge instance or a formatting error, shows errGeneric.
            ' This happens only when there is no application or it allows alerts, and only once
            ' per calculation. Setting InfinityResultPresent keeps later builders from repeating
            ' the message.
            With Me
                If oSolidEdgeApplication Is Nothing OrElse oSolidEdgeApplication.DisplayAlerts Then
                    If Me.InfinityResultPresent = False Then
                        MsgBox(errGeneric, MsgBoxStyle.Information, .Text)
                        Me.InfinityResultPresent = True
                    End If
                End If
            End With
        Finally
            ' Column fitting and selection settings run even after a failure, so a partly filled
            ' grid stays usable.
            SELPulleyParameters1.BestFitAllColumns()
            SELPulleyParameters1.SingleRowSelection = True

            SELPulleyParameters1.SetDirtyCellFontType(1)

            ' Drops the Solid Edge, cell and picture references whether or not the build
            ' succeeded.
            oSolidEdgeApplication = Nothing
            oSolidEdgeDocument = Nothing
            oCell = Nothing
            oPic = Nothing
        End Try
    End Sub

End Class
End Namespace
