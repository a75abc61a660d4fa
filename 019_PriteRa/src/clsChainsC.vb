''' <summary>
''' Declares the result record for a chain and sprocket drive calculation, plus one method that
''' forwards 29 scalar arguments, unchanged and in the same order, to Chains_Cal.Calculate and
''' returns its record. Per-sprocket results use _S1, _S2 and _S3 suffixes and centre distances use
''' 12, 13 and 23. The arguments follow the same pattern: sNoOfTeeth_S1 to S3, sTrRatio12/13 and
''' sCenterDistance12/13/23. The class has no input structure and no fields, so the argument list is
''' the only way data goes in.
''' </summary>
Public Class clsChainsC

#Region "Structure"
    ''' <summary>
    ''' Result record of A_CALCULATE. Because it is a Structure, any member the calculation does not
    ''' assign stays at zero, False or Nothing. This applies to every member of the _S1, _S2 and _S3
    ''' groups as well.
    ''' </summary>
    Public Structure Struct_ChainsOutputs
        Dim Struct_Speed_S1 As Double
        Dim Struct_Speed_S2 As Double
        Dim Struct_Speed_S3 As Double

        Dim Struct_Torque_S1 As Double
        Dim Struct_Torque_S2 As Double
        Dim Struct_Torque_S3 As Double

        Dim Struct_ArcOfContact_S1 As Double
        Dim Struct_ArcOfContact_S2 As Double
        Dim Struct_ArcOfContact_S3 As Double

        Dim Struct_ContCorrFactor_S1 As Double
        Dim Struct_ContCorrFactor_S2 As Double
        Dim Struct_ContCorrFactor_S3 As Double

        ''' <summary>
        ''' Tooth counts are stored as Double, the same type as the sNoOfTeeth arguments.
        ''' </summary>
        Dim Struct_NoOfTeeeth_S1 As Double
        Dim Struct_NoOfTeeeth_S2 As Double
        Dim Struct_NoOfTeeeth_S3 As Double

        Dim Struct_PitchDiameter_S1 As Double
        Dim Struct_PitchDiameter_S2 As Double
        Dim Struct_PitchDiameter_S3 As Double

        Dim Struct_MaxTipDiameter_S1 As Double
        Dim Struct_MaxTipDiameter_S2 As Double
        Dim Struct_MaxTipDiameter_S3 As Double

        Dim Struct_MinTipDiameter_S1 As Double
        Dim Struct_MinTipDiameter_S2 As Double
        Dim Struct_MinTipDiameter_S3 As Double

        Dim Struct_MaxRollerSeatAngle_S1 As Double
        Dim Struct_MaxRollerSeatAngle_S2 As Double
        Dim Struct_MaxRollerSeatAngle_S3 As Double

        Dim Struct_MinRollerSeatAngle_S1 As Double
        Dim Struct_MinRollerSeatAngle_S2 As Double
        Dim Struct_MinRollerSeatAngle_S3 As Double

        Dim Struct_MaxToothFlankRadius_S1 As Double
        Dim Struct_MaxToothFlankRadius_S2 As Double
        Dim Struct_MaxToothFlankRadius_S3 As Double

        Dim Struct_MinToothFlankRadius_S1 As Double
        Dim Struct_MinToothFlankRadius_S2 As Double
        Dim Struct_MinToothFlankRadius_S3 As Double

        Dim Struct_MaxRollerSeatingRadius_S1 As Double
        Dim Struct_MaxRollerSeatingRadius_S2 As Double
        Dim Struct_MaxRollerSeatingRadius_S3 As Double

        Dim Struct_MinRollerSeatingRadius_S1 As Double
        Dim Struct_MinRollerSeatingRadius_S2 As Double
        Dim Struct_MinRollerSeatingRadius_S3 As Double

        Dim Struct_MinRootDiameter_S1 As Double
        Dim Struct_MinRootDiameter_S2 As Double
        Dim Struct_MinRootDiameter_S3 As Double

        Dim Struct_MaxRootDiameter_S1 As Double
        Dim Struct_MaxRootDiameter_S2 As Double
        Dim Struct_MaxRootDiameter_S3 As Double

        Dim Struct_ShroudDiameter_S1 As Double
        Dim Struct_ShroudDiameter_S2 As Double
        Dim Struct_ShroudDiameter_S3 As Double

        Dim Struct_ToothWidth As Double
        Dim Struct_TransversePitch As Double
        Dim Struct_ToothSideRelief As Double
        Dim Struct_WidthOverTeeth As Double
        Dim Struct_ToothSideRadius As Double

        Dim Struct_ChainPitch As Double
        Dim Struct_RollerDiameter As Double
        Dim Struct_WidthInnerPlate As Double

        Dim Struct_BearingPinDiameter As Double
        Dim Struct_BushBore As Double
        Dim Struct_ChainPathDepth As Double
        Dim Struct_InnerPlateDepth As Double
        Dim Struct_WidthInnerLink As Double
        Dim Struct_WidthOuterPlate As Double

        Dim Struct_TrRatio_12 As Double
        Dim Struct_TrRatio_13 As Double
        Dim Struct_CenterDistance_12 As Double
        Dim Struct_CenterDistance_13 As Double
        Dim Struct_CenterDistance_23 As Double

        ''' <summary>
        ''' These corrected values are separate members from Struct_CenterDistance_12, _13 and _23,
        ''' so a caller can read both sets side by side.
        ''' </summary>
        Dim Struct_CD12Corrected As Double
        Dim Struct_CD13Corrected As Double
        Dim Struct_CD23Corrected As Double

        Dim Struct_InputPower As Double
        Dim Struct_DesignPower As Double
        Dim Struct_PowerRating As Double

        Dim Struct_NoOfChainStrands As Double
        Dim Struct_NoOfChainLinks As Double
        Dim Struct_ChainLength As Double

        Dim Struct_TractiveForce As Double
        Dim Struct_CentrifugalForce As Double
        Dim Struct_TotalTensileForce As Double

        Dim Struct_circumferetialVelocity As Double

        Dim Struct_StaticCoefficient As Double
        Dim Struct_DynamicCoefficient As Double
        Dim Struct_CalJointPressure As Double
        Dim Struct_AllowJointPressure As Double

        Dim Struct_CalCorrectedPower As Double
        Dim Struct_MultipleStrandFactor As Double
        Dim Struct_ToothCorrectionFactor As Double
        ''' <summary>
        ''' Struct_StrengthCheck and IsGeometryFailed are the record's two Booleans. Both default to
        ''' False, so a False IsGeometryFailed is also what a caller sees if the calculation never
        ''' sets it.
        ''' </summary>
        Dim Struct_StrengthCheck As Boolean
        Dim Struct_CalChainLife As Double

        Dim Struct_PinsPlateLife As Double
        Dim Struct_RollersBushLife As Double

        Dim Struct_FailureString As String
        Dim IsGeometryFailed As Boolean
    End Structure
#End Region

#Region "Public Function"
    ''' <summary>
    ''' sstdChoosen, the Flag and ID parameters, sNoOfStrands and sNoOfSprockets are Short or
    ''' Integer, and the rest are Double. Every argument is passed by position, so the order must
    ''' stay identical to Chains_Cal.Calculate. Same-typed neighbours such as sCDFlag13 and
    ''' sCDFlag23, or sMountingHD_1 to _3, would swap with no compile error.
    ''' </summary>
    Public Function A_CALCULATE(ByVal sstdChoosen As Short, ByVal sDCriteriaFlag As Short, ByVal sDMethodFlag As Short, ByVal sLoadFlag As Short, ByVal sNoOfChainLinksFlag As Short, ByVal sNoOfChainLinks As Double, ByVal sPower As Double, ByVal sTorque As Double, ByVal sSpeed As Double, ByVal sEfficiency As Double, ByVal sServiceFactor As Double, ByVal sApplicationFactor As Double, ByVal sChainTypeID As Short,
                            ByVal sChainNumberID As Short, ByVal sTrRatio12 As Double, ByVal sTrRatio13 As Double, ByVal sNoOfTeeth_S1 As Double, ByVal sNoOfTeeth_S2 As Double, ByVal sNoOfTeeth_S3 As Double, ByVal sNoOfStrands As Short, ByVal sCenterDistance12 As Double, ByVal sCenterDistance13 As Double, ByVal sCenterDistance23 As Double,
                            ByVal sNoOfSprockets As Short, ByVal sCDFlag13 As Integer, ByVal sCDFlag23 As Integer, ByVal sMountingHD_1 As Double, ByVal sMountingHD_2 As Double, ByVal sMountingHD_3 As Double) As clsChainsC.Struct_ChainsOutputs
        ' There is no Try block here, so exceptions from Chains_Cal.Calculate reach the caller.
        A_CALCULATE = Chains_Cal.Calculate(sstdChoosen, sDCriteriaFlag, sDMethodFlag, sLoadFlag, sNoOfChainLinksFlag, sNoOfChainLinks, sPower, sTorque, sSpeed, sEfficiency, sServiceFactor, sApplicationFactor, sChainTypeID, sChainNumberID, sTrRatio12, sTrRatio13, sNoOfTeeth_S1, sNoOfTeeth_S2, sNoOfTeeth_S3, sNoOfStrands, sCenterDistance12, sCenterDistance13, sCenterDistance23, sNoOfSprockets, sCDFlag13, sCDFlag23, sMountingHD_1, sMountingHD_2, sMountingHD_3)
    End Function
#End Region
End Class
