Option Strict Off
Option Explicit On

Imports SEERCommon

''' <summary>
''' Module-level state for one V-belt calculation. Its fields are shared by every caller, so only
''' one calculation's results can be held at a time.
''' </summary>
Partial Module VBelts_Cal

    '////////////////////////////////OUTPUT//////////////////////////////////
    Dim FailureNumber As Integer
    ''' <summary>
    ''' Failure codes are appended as text, each followed by "##". For example, if the hubs of
    ''' pulleys 1 and 2 both fail, this holds "15##16##". This function never clears it, so new
    ''' codes are added to whatever it already holds.
    ''' </summary>
    Dim FailureString As String
    Dim out_Speed_P1 As Double
    Dim out_Speed_P2 As Double
    Dim out_Speed_P3 As Double
    Dim out_Torque_P1 As Double
    Dim out_Torque_P2 As Double
    Dim out_Torque_P3 As Double
    Dim out_ArcOfContact_P1 As Double
    Dim out_ArcOfContact_P2 As Double
    Dim out_ArcOfContact_P3 As Double
    Dim out_ContCorrFactor_P1 As Double
    Dim out_ContCorrFactor_P2 As Double
    Dim out_ContCorrFactor_P3 As Double
    Dim out_PitchDiameter_P1 As Double
    Dim out_PitchDiameter_P2 As Double
    Dim out_PitchDiameter_P3 As Double
    Dim out_OutsideDiameter_P1 As Double
    Dim out_OutsideDiameter_P2 As Double
    Dim out_OutsideDiameter_P3 As Double
    Dim out_GroovePitch As Double
    Dim out_PitchWidth As Double
    Dim out_FaceDistance As Double
    Dim out_GrooveHeight As Double
    Dim out_GrooveDepth As Double
    Dim out_BeltWidth As Double
    Dim out_BeltHeight As Double
    Dim out_SheaveWidth As Double
    Dim out_GrooveAngle_P1 As Double
    Dim out_GrooveAngle_P2 As Double
    Dim out_GrooveAngle_P3 As Double
    Dim out_IncludedAngle_belt As Double
    Dim out_TrRatio_12 As Double
    Dim out_TrRatio_13 As Double
    Dim out_CenterDistance_12 As Double
    Dim out_CenterDistance_13 As Double
    Dim out_CenterDistance_23 As Double
    Dim out_CD12Corrected As Double
    Dim out_CD13Corrected As Double
    Dim out_CD23Corrected As Double
    Dim out_InputPower As Double
    Dim out_DesignPower As Double
    Dim out_PowerRating As Double
    ''' <summary>
    ''' The belt count is held as a Double, so it may be fractional and is not rounded here.
    ''' </summary>
    Dim out_NoOfBelts As Double
    Dim out_BeltPitchLength As Double
    Dim out_stdBeltPitchLength As Double
    Dim out_TangentialForce As Double
    Dim out_CentrifugalForce As Double
    Dim out_TightSideTension As Double
    Dim out_SlackSideTension As Double
    Dim out_MinOperatingTension As Double
    Dim out_BearingLoad As Double
    Dim out_circumferetialVelocity As Double
    ''' <summary>
    ''' This is the only Boolean result field. Its copy into the record falls back to False rather
    ''' than 0.
    ''' </summary>
    Dim out_StrengthCheck As Boolean
    Dim out_TheoroticalLoad As Double
    Dim out_AllowableLoad As Double
    Dim out_CalculatedLoad As Double
    Dim out_BLenCorrFactor As Double
    Dim out_BeltNoFactor As Double


#Region "Driver Outputs"
    ''' <summary>
    ''' Builds the result record from the module fields and then runs the hub and geometry checks.
    ''' The gMountingHD arguments are the mounting hub diameters of pulleys 1 to 3. Only a pulley
    ''' count of 2 or 3 triggers any check. With 2 pulleys, gMountingHD_3 is never read.
    ''' </summary>
    Public Function GetOutputsAll(ByVal gMountingHD_1 As Double, ByVal gMountingHD_2 As Double, ByVal gMountingHD_3 As Double, ByVal gNoOfPulleys As Short) As clsVBeltsC.Struct_VBeltsOutputs

        Dim Struct_Outputs As New clsVBeltsC.Struct_VBeltsOutputs
        ' Upper bound 2 gives three slots, indexes 0 to 2, for pulleys P1 to P3.
        Dim gOutsideDiameter(2) As Double

        ' Every numeric value below is copied the same way. A NaN or infinite result, such as a
        ' Double divided by zero gives, is stored as 0. A 0 in the record can therefore mean
        ' either a real zero or an invalid result.
        If (Double.IsInfinity(out_Speed_P1) Or Double.IsNaN(out_Speed_P1)) Then 'To check whether out_Speed_P1 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_Speed_P1 = 0
        Else
            Struct_Outputs.Struct_Speed_P1 = out_Speed_P1
        End If
        If (Double.IsInfinity(out_Speed_P2) Or Double.IsNaN(out_Speed_P2)) Then 'To check whether out_Speed_P2 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_Speed_P2 = 0
        Else
            Struct_Outputs.Struct_Speed_P2 = out_Speed_P2
        End If
        If (Double.IsInfinity(out_Speed_P3) Or Double.IsNaN(out_Speed_P3)) Then 'To check whether out_Speed_P3 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_Speed_P3 = 0
        Else
            Struct_Outputs.Struct_Speed_P3 = out_Speed_P3
        End If
        If (Double.IsInfinity(out_Torque_P1) Or Double.IsNaN(out_Torque_P1)) Then 'To check whether out_Torque_P1 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_Torque_P1 = 0
        Else
            Struct_Outputs.Struct_Torque_P1 = out_Torque_P1
        End If
        If (Double.IsInfinity(out_Torque_P2) Or Double.IsNaN(out_Torque_P2)) Then 'To check whether out_Torque_P2 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_Torque_P2 = 0
        Else
            Struct_Outputs.Struct_Torque_P2 = out_Torque_P2
        End If
        If (Double.IsInfinity(out_Torque_P3) Or Double.IsNaN(out_Torque_P3)) Then 'To check whether out_Torque_P3 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_Torque_P3 = 0
        Else
            Struct_Outputs.Struct_Torque_P3 = out_Torque_P3
        End If
        If (Double.IsInfinity(out_ArcOfContact_P1) Or Double.IsNaN(out_ArcOfContact_P1)) Then 'To check whether out_ArcOfContact_P1 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_ArcOfContact_P1 = 0
        Else
            Struct_Outputs.Struct_ArcOfContact_P1 = out_ArcOfContact_P1
        End If
        If (Double.IsInfinity(out_ArcOfContact_P2) Or Double.IsNaN(out_ArcOfContact_P2)) Then 'To check whether out_ArcOfContact_P2 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_ArcOfContact_P2 = 0
        Else
            Struct_Outputs.Struct_ArcOfContact_P2 = out_ArcOfContact_P2
        End If
        If (Double.IsInfinity(out_ArcOfContact_P3) Or Double.IsNaN(out_ArcOfContact_P3)) Then 'To check whether out_ArcOfContact_P3 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_ArcOfContact_P3 = 0
        Else
            Struct_Outputs.Struct_ArcOfContact_P3 = out_ArcOfContact_P3
        End If
        If (Double.IsInfinity(out_ContCorrFactor_P1) Or Double.IsNaN(out_ContCorrFactor_P1)) Then 'To check whether out_ContCorrFactor_P1 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_ContCorrFactor_P1 = 0
        Else
            Struct_Outputs.Struct_ContCorrFactor_P1 = out_ContCorrFactor_P1
        End If
        If (Double.IsInfinity(out_ContCorrFactor_P2) Or Double.IsNaN(out_ContCorrFactor_P2)) Then 'To check whether out_ContCorrFactor_P2 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_ContCorrFactor_P2 = 0
        Else
            Struct_Outputs.Struct_ContCorrFactor_P2 = out_ContCorrFactor_P2
        End If
        If (Double.IsInfinity(out_ContCorrFactor_P3) Or Double.IsNaN(out_ContCorrFactor_P3)) Then 'To check whether out_ContCorrFactor_P3 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_ContCorrFactor_P3 = 0
        Else
            Struct_Outputs.Struct_ContCorrFactor_P3 = out_ContCorrFactor_P3
        End If
        If (Double.IsInfinity(out_PitchDiameter_P1) Or Double.IsNaN(out_PitchDiameter_P1)) Then 'To check whether out_PitchDiameter_P1 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_PitchDiameter_P1 = 0
        Else
            Struct_Outputs.Struct_PitchDiameter_P1 = out_PitchDiameter_P1
        End If
        If (Double.IsInfinity(out_PitchDiameter_P2) Or Double.IsNaN(out_PitchDiameter_P2)) Then 'To check whether out_PitchDiameter_P2 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_PitchDiameter_P2 = 0
        Else
            Struct_Outputs.Struct_PitchDiameter_P2 = out_PitchDiameter_P2
        End If
        If (Double.IsInfinity(out_PitchDiameter_P3) Or Double.IsNaN(out_PitchDiameter_P3)) Then 'To check whether out_PitchDiameter_P3 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_PitchDiameter_P3 = 0
        Else
            Struct_Outputs.Struct_PitchDiameter_P3 = out_PitchDiameter_P3
        End If
        If (Double.IsInfinity(out_OutsideDiameter_P1) Or Double.IsNaN(out_OutsideDiameter_P1)) Then 'To check whether out_OutsideDiameter_P1 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_OutsideDiameter_P1 = 0
        Else
            Struct_Outputs.Struct_OutsideDiameter_P1 = out_OutsideDiameter_P1
        End If
        If (Double.IsInfinity(out_OutsideDiameter_P2) Or Double.IsNaN(out_OutsideDiameter_P2)) Then 'To check whether out_OutsideDiameter_P2 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_OutsideDiameter_P2 = 0
        Else
            Struct_Outputs.Struct_OutsideDiameter_P2 = out_OutsideDiameter_P2
        End If
        If (Double.IsInfinity(out_OutsideDiameter_P3) Or Double.IsNaN(out_OutsideDiameter_P3)) Then 'To check whether out_OutsideDiameter_P3 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_OutsideDiameter_P3 = 0
        Else
            Struct_Outputs.Struct_OutsideDiameter_P3 = out_OutsideDiameter_P3
        End If
        If (Double.IsInfinity(out_GroovePitch) Or Double.IsNaN(out_GroovePitch)) Then 'To check whether out_GroovePitch is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_GroovePitch = 0
        Else
            Struct_Outputs.Struct_GroovePitch = out_GroovePitch
        End If
        If (Double.IsInfinity(out_PitchWidth) Or Double.IsNaN(out_PitchWidth)) Then 'To check whether out_PitchWidth is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_PitchWidth = 0
        Else
            Struct_Outputs.Struct_PitchWidth = out_PitchWidth
        End If
        If (Double.IsInfinity(out_FaceDistance) Or Double.IsNaN(out_FaceDistance)) Then 'To check whether out_FaceDistance is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_FaceDistance = 0
        Else
            Struct_Outputs.Struct_FaceDistance = out_FaceDistance
        End If
        If (Double.IsInfinity(out_GrooveHeight) Or Double.IsNaN(out_GrooveHeight)) Then 'To check whether out_GrooveHeight is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_GrooveHeight = 0
        Else
            Struct_Outputs.Struct_GrooveHeight = out_GrooveHeight
        End If
        If (Double.IsInfinity(out_GrooveDepth) Or Double.IsNaN(out_GrooveDepth)) Then 'To check whether out_GrooveDepth is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_GrooveDepth = 0
        Else
            Struct_Outputs.Struct_GrooveDepth = out_GrooveDepth
        End If
        If (Double.IsInfinity(out_BeltWidth) Or Double.IsNaN(out_BeltWidth)) Then 'To check whether out_BeltWidth is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_BeltWidth = 0
        Else
            Struct_Outputs.Struct_BeltWidth = out_BeltWidth
        End If
        If (Double.IsInfinity(out_BeltHeight) Or Double.IsNaN(out_BeltHeight)) Then 'To check whether out_BeltHeight is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_BeltHeight = 0
        Else
            Struct_Outputs.Struct_BeltHeight = out_BeltHeight
        End If
        If (Double.IsInfinity(out_SheaveWidth) Or Double.IsNaN(out_SheaveWidth)) Then 'To check whether out_SheaveWidth is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_SheaveWidth = 0
        Else
            Struct_Outputs.Struct_SheaveWidth = out_SheaveWidth
        End If
        If (Double.IsInfinity(out_GrooveAngle_P1) Or Double.IsNaN(out_GrooveAngle_P1)) Then 'To check whether out_GrooveAngle_P1 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_GrooveAngle_P1 = 0
        Else
            Struct_Outputs.Struct_GrooveAngle_P1 = out_GrooveAngle_P1
        End If
        If (Double.IsInfinity(out_GrooveAngle_P2) Or Double.IsNaN(out_GrooveAngle_P2)) Then 'To check whether out_GrooveAngle_P2 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_GrooveAngle_P2 = 0
        Else
            Struct_Outputs.Struct_GrooveAngle_P2 = out_GrooveAngle_P2
        End If
        If (Double.IsInfinity(out_GrooveAngle_P3) Or Double.IsNaN(out_GrooveAngle_P3)) Then 'To check whether out_GrooveAngle_P3 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_GrooveAngle_P3 = 0
        Else
            Struct_Outputs.Struct_GrooveAngle_P3 = out_GrooveAngle_P3
        End If
        If (Double.IsInfinity(out_IncludedAngle_belt) Or Double.IsNaN(out_IncludedAngle_belt)) Then 'To check whether out_IncludedAngle_belt is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_IncludedAngle_belt = 0
        Else
            Struct_Outputs.Struct_IncludedAngle_belt = out_IncludedAngle_belt
        End If
        If (Double.IsInfinity(out_TrRatio_12) Or Double.IsNaN(out_TrRatio_12)) Then 'To check whether out_TrRatio_12 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_TrRatio_12 = 0
        Else
            Struct_Outputs.Struct_TrRatio_12 = out_TrRatio_12
        End If
        If (Double.IsInfinity(out_TrRatio_13) Or Double.IsNaN(out_TrRatio_13)) Then 'To check whether out_TrRatio_13 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_TrRatio_13 = 0
        Else
            Struct_Outputs.Struct_TrRatio_13 = out_TrRatio_13
        End If
        If (Double.IsInfinity(out_CenterDistance_12) Or Double.IsNaN(out_CenterDistance_12)) Then 'To check whether out_CenterDistance_12 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CenterDistance_12 = 0
        Else
            Struct_Outputs.Struct_CenterDistance_12 = out_CenterDistance_12
        End If
        If (Double.IsInfinity(out_CenterDistance_13) Or Double.IsNaN(out_CenterDistance_13)) Then 'To check whether out_CenterDistance_13 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CenterDistance_13 = 0
        Else
            Struct_Outputs.Struct_CenterDistance_13 = out_CenterDistance_13
        End If
        If (Double.IsInfinity(out_CenterDistance_23) Or Double.IsNaN(out_CenterDistance_23)) Then 'To check whether out_CenterDistance_23 is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CenterDistance_23 = 0
        Else
            Struct_Outputs.Struct_CenterDistance_23 = out_CenterDistance_23
        End If
        If (Double.IsInfinity(out_CD12Corrected) Or Double.IsNaN(out_CD12Corrected)) Then 'To check whether out_CD12Corrected is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CD12Corrected = 0
        Else
            Struct_Outputs.Struct_CD12Corrected = out_CD12Corrected
        End If
        If (Double.IsInfinity(out_CD13Corrected) Or Double.IsNaN(out_CD13Corrected)) Then 'To check whether out_CD13Corrected is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CD13Corrected = 0
        Else
            Struct_Outputs.Struct_CD13Corrected = out_CD13Corrected
        End If
        If (Double.IsInfinity(out_CD23Corrected) Or Double.IsNaN(out_CD23Corrected)) Then 'To check whether out_CD23Corrected is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CD23Corrected = 0
        Else
            Struct_Outputs.Struct_CD23Corrected = out_CD23Corrected
        End If
        If (Double.IsInfinity(out_InputPower) Or Double.IsNaN(out_InputPower)) Then 'To check whether out_InputPower is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_InputPower = 0
        Else
            Struct_Outputs.Struct_InputPower = out_InputPower
        End If
        If (Double.IsInfinity(out_DesignPower) Or Double.IsNaN(out_DesignPower)) Then 'To check whether out_DesignPower is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_DesignPower = 0
        Else
            Struct_Outputs.Struct_DesignPower = out_DesignPower
        End If
        If (Double.IsInfinity(out_PowerRating) Or Double.IsNaN(out_PowerRating)) Then 'To check whether out_PowerRating is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_PowerRating = 0
        Else
            Struct_Outputs.Struct_PowerRating = out_PowerRating
        End If
        If (Double.IsInfinity(out_NoOfBelts) Or Double.IsNaN(out_NoOfBelts)) Then 'To check whether out_NoOfBelts is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_NoOfBelts = 0
        Else
            Struct_Outputs.Struct_NoOfBelts = out_NoOfBelts
        End If
        If (Double.IsInfinity(out_BeltPitchLength) Or Double.IsNaN(out_BeltPitchLength)) Then 'To check whether out_BeltPitchLength is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_BeltPitchLength = 0
        Else
            Struct_Outputs.Struct_BeltPitchLength = out_BeltPitchLength
        End If
        If (Double.IsInfinity(out_stdBeltPitchLength) Or Double.IsNaN(out_stdBeltPitchLength)) Then 'To check whether out_stdBeltPitchLength is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_StdBeltPitchLength = 0
        Else
            Struct_Outputs.Struct_StdBeltPitchLength = out_stdBeltPitchLength
        End If
        If (Double.IsInfinity(out_TangentialForce) Or Double.IsNaN(out_TangentialForce)) Then 'To check whether out_TangentialForce is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_TangentialForce = 0
        Else
            Struct_Outputs.Struct_TangentialForce = out_TangentialForce
        End If
        If (Double.IsInfinity(out_CentrifugalForce) Or Double.IsNaN(out_CentrifugalForce)) Then 'To check whether out_CentrifugalForce is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CentrifugalForce = 0
        Else
            Struct_Outputs.Struct_CentrifugalForce = out_CentrifugalForce
        End If
        If (Double.IsInfinity(out_TightSideTension) Or Double.IsNaN(out_TightSideTension)) Then 'To check whether out_TightSideTension is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_TightSideTension = 0
        Else
            Struct_Outputs.Struct_TightSideTension = out_TightSideTension
        End If
        If (Double.IsInfinity(out_SlackSideTension) Or Double.IsNaN(out_SlackSideTension)) Then 'To check whether out_SlackSideTension is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_SlackSideTension = 0
        Else
            Struct_Outputs.Struct_SlackSideTension = out_SlackSideTension
        End If
        If (Double.IsInfinity(out_MinOperatingTension) Or Double.IsNaN(out_MinOperatingTension)) Then 'To check whether out_MinOperatingTension is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_MinOperatingTension = 0
        Else
            Struct_Outputs.Struct_MinOperatingTension = out_MinOperatingTension
        End If
        If (Double.IsInfinity(out_BearingLoad) Or Double.IsNaN(out_BearingLoad)) Then 'To check whether out_BearingLoad is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_BearingLoad = 0
        Else
            Struct_Outputs.Struct_BearingLoad = out_BearingLoad
        End If
        If (Double.IsInfinity(out_circumferetialVelocity) Or Double.IsNaN(out_circumferetialVelocity)) Then 'To check whether out_circumferetialVelocity is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_circumferetialVelocity = 0
        Else
            Struct_Outputs.Struct_circumferetialVelocity = out_circumferetialVelocity
        End If
        If (Double.IsInfinity(out_StrengthCheck) Or Double.IsNaN(out_StrengthCheck)) Then 'To check whether out_StrengthCheck is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_StrengthCheck = False
        Else
            Struct_Outputs.Struct_StrengthCheck = out_StrengthCheck
        End If
        If (Double.IsInfinity(out_TheoroticalLoad) Or Double.IsNaN(out_TheoroticalLoad)) Then 'To check whether out_TheoroticalLoad is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_TheoroticalLoad = 0
        Else
            Struct_Outputs.Struct_TheoroticalLoad = out_TheoroticalLoad
        End If
        If (Double.IsInfinity(out_AllowableLoad) Or Double.IsNaN(out_AllowableLoad)) Then 'To check whether out_AllowableLoad is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_AllowableLoad = 0
        Else
            Struct_Outputs.Struct_AllowableLoad = out_AllowableLoad
        End If
        If (Double.IsInfinity(out_CalculatedLoad) Or Double.IsNaN(out_CalculatedLoad)) Then 'To check whether out_CalculatedLoad is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_CalculatedLoad = 0
        Else
            Struct_Outputs.Struct_CalculatedLoad = out_CalculatedLoad
        End If
        If (Double.IsInfinity(out_BLenCorrFactor) Or Double.IsNaN(out_BLenCorrFactor)) Then 'To check whether out_BLenCorrFactor is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_BLenCorrFactor = 0
        Else
            Struct_Outputs.Struct_BLenCorrFactor = out_BLenCorrFactor
        End If
        If (Double.IsInfinity(out_BeltNoFactor) Or Double.IsNaN(out_BeltNoFactor)) Then 'To check whether out_BeltNoFactor is PositiveInfinity or NegativeInfinity or NaN
            Struct_Outputs.Struct_BeltNoFactor = 0
        Else
            Struct_Outputs.Struct_BeltNoFactor = out_BeltNoFactor
        End If

        ' Despite the array name, this holds the groove base diameter: the outside diameter minus
        ' twice the groove depth. For example, an outside diameter of 200 and a groove depth of 12
        ' give 176. It uses the sanitized copies, so an invalid outside diameter counts as 0 and
        ' gives a negative base, here -24. Any positive hub diameter then fails.
        gOutsideDiameter(0) = Struct_Outputs.Struct_OutsideDiameter_P1 - (2 * Struct_Outputs.Struct_GrooveDepth)
        gOutsideDiameter(1) = Struct_Outputs.Struct_OutsideDiameter_P2 - (2 * Struct_Outputs.Struct_GrooveDepth)
        gOutsideDiameter(2) = Struct_Outputs.Struct_OutsideDiameter_P3 - (2 * Struct_Outputs.Struct_GrooveDepth)
        ' Any pulley count other than 2 or 3 skips every check below. IsGeometryFailed then keeps
        ' the value it was created with, and only the existing FailureString is passed on.
        If (gNoOfPulleys = 2) Then
            ' The comparison is strict, so a hub exactly equal to the groove base diameter passes.
            ' Code 15 always refers to pulley 1.
            If gMountingHD_1 > gOutsideDiameter(0) Then
                Struct_Outputs.IsGeometryFailed = True
                FailureNumber = 15
                FailureString = FailureString & CStr(FailureNumber) & "##"
            End If
            ' Code 16 always refers to pulley 2. This check runs even when pulley 1 has already
            ' failed, so both codes can be recorded in one call.
            If gMountingHD_2 > gOutsideDiameter(1) Then
                Struct_Outputs.IsGeometryFailed = True
                FailureNumber = 16
                FailureString = FailureString & CStr(FailureNumber) & "##"
            End If
            ' The missing-dimension test runs only when no hub check failed. When it trips, it
            ' sets the flag but adds no code to FailureString, so a failure can be flagged with no
            ' matching code.
            If Not Struct_Outputs.IsGeometryFailed Then
                ' For two pulleys, the P3 values are not part of the test. Any single zero among
                ' the listed dimensions or the belt count marks the geometry as failed. The test
                ' reads the stored module fields rather than the copies in the record.
                If out_OutsideDiameter_P1 = 0 Or out_OutsideDiameter_P2 = 0 Or out_FaceDistance = 0 Or out_BeltWidth = 0 Or out_GrooveDepth = 0 Or out_NoOfBelts = 0 _
        Or out_GrooveAngle_P1 = 0 Or out_GrooveAngle_P2 = 0 Or out_GroovePitch = 0 Or out_SheaveWidth = 0 Or out_PitchDiameter_P1 = 0 Or out_PitchDiameter_P2 = 0 Then
                    Struct_Outputs.IsGeometryFailed = True
                End If
            End If
        ElseIf gNoOfPulleys = 3 Then
            ' The three-pulley branch reuses codes 15 and 16 for pulleys 1 and 2, so a code means
            ' the same pulley whatever the pulley count.
            If gMountingHD_1 > gOutsideDiameter(0) Then
                Struct_Outputs.IsGeometryFailed = True
                FailureNumber = 15
                FailureString = FailureString & CStr(FailureNumber) & "##"
            End If
            If gMountingHD_2 > gOutsideDiameter(1) Then
                Struct_Outputs.IsGeometryFailed = True
                FailureNumber = 16
                FailureString = FailureString & CStr(FailureNumber) & "##"
            End If
            ' Code 17 is only ever raised here, since pulley 3 is checked only in a three-pulley
            ' drive.
            If gMountingHD_3 > gOutsideDiameter(2) Then
                Struct_Outputs.IsGeometryFailed = True
                FailureNumber = 17
                FailureString = FailureString & CStr(FailureNumber) & "##"
            End If
            If Not Struct_Outputs.IsGeometryFailed Then
                ' This is the same test as for two pulleys, extended with the outside diameter,
                ' groove angle and pitch diameter of pulley 3.
                If out_OutsideDiameter_P1 = 0 Or out_OutsideDiameter_P2 = 0 Or out_OutsideDiameter_P3 = 0 Or out_FaceDistance = 0 Or out_BeltWidth = 0 Or out_GrooveDepth = 0 Or out_NoOfBelts = 0 _
                         Or out_GrooveAngle_P1 = 0 Or out_GrooveAngle_P2 = 0 Or out_GrooveAngle_P3 = 0 Or out_GroovePitch = 0 Or out_SheaveWidth = 0 Or out_PitchDiameter_P1 = 0 Or out_PitchDiameter_P2 = 0 Or out_PitchDiameter_P3 = 0 Then
                    Struct_Outputs.IsGeometryFailed = True
                End If
            End If
        End If
        ' The record receives the whole accumulated string, including codes appended to
        ' FailureString before this call.
        Struct_Outputs.Struct_FailureString = FailureString

        GetOutputsAll = Struct_Outputs

    End Function

#End Region
End Module
