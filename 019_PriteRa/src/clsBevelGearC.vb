''' <summary>
''' Declares the input and output records for a bevel gear calculation, plus one method that hands
''' the input record to BevelGearAdv_Cal.A_CALCULATE and returns the output record it produces. The
''' class has no fields, so an instance keeps nothing between calls and one instance can be reused.
''' The caller fills Struct_BevelGearInputs, calls Advanced_Calculate, and reads results and status
''' members from Struct_BevelGearOutPuts. Both records are Structures, so assigning one or passing
''' it ByVal copies it. Changes the calculation makes to its parameter therefore never reach the
''' caller's input variable.
''' </summary>
Public Class clsBevelGearC

#Region "Structure"
    ''' <summary>
    ''' Input record read by Advanced_Calculate. A Structure declared with Dim or New starts every
    ''' numeric member at zero, every Boolean at False and every String at Nothing. Any member the
    ''' caller leaves unset reaches the calculation with that default, and nothing here raises an
    ''' error.
    ''' </summary>
    Public Structure Struct_BevelGearInputs
        Dim SC As Short
        Dim SC2 As Short
        Dim LC As Short
        Dim DC As Short
        Dim GearAccuracyGrade As Short
        Dim GearRatio As Double
        Dim Teeth_1 As Double
        Dim Teeth_2 As Double
        Dim TanAng As Double
        Dim HelixAng As Double
        Dim ShaftAngle As Double
        Dim TanModule As Double
        Dim FaceWidth As Double
        Dim Power As Double
        Dim Efficiency As Double
        Dim Torque1 As Double
        Dim Torque2 As Double
        Dim Speed1 As Double
        Dim Speed2 As Double
        Dim ContFatLimt1 As Double
        Dim ContFatLimt2 As Double
        Dim BendFatLimt1 As Double
        Dim BendFatLimt2 As Double
        Dim Durabiliy As Double
        ''' <summary>
        ''' Stdchoosen, Mat1 and Mat2 are the only String members of this record, and each is
        ''' Nothing unless the caller assigns it.
        ''' </summary>
        Dim Stdchoosen As String
        Dim App_Factor As Double
        Dim Mat1 As String
        Dim Mat2 As String
        Dim UnitCorrection As Double
        Dim ToothThkModCoeff As Double
        Dim YR As Double
        ''' <summary>
        ''' Gear1 and Gear2 are plain Booleans and stay False unless the caller sets them.
        ''' </summary>
        Dim Gear1 As Boolean
        Dim Gear2 As Boolean
        Dim BSizeFactorP As Double
        Dim BSizefactorG As Double
        Dim CSizeFactorP As Double
        Dim CSizefactorG As Double
    End Structure

    ''' <summary>
    ''' Output record returned by Advanced_Calculate. Alongside the Double results it carries
    ''' FailureString, CrashFlag and IsGeometryFail, so status comes back inside the record. Any
    ''' member the calculation does not assign keeps its zero, False or Nothing default.
    ''' </summary>
    Public Structure Struct_BevelGearOutPuts
        Dim txtPower1 As Double
        Dim txtPower2 As Double
        Dim txtSpeed1 As Double
        Dim txtSpeed2 As Double
        Dim txtTorque1 As Double
        Dim txtTorque2 As Double
        Dim txtTanMod As Double
        Dim txtNormalMiddleModule As Double
        Dim txtCentDist As Double
        Dim txtNormalPreAng As Double
        Dim txtTangentialPreAng As Double
        Dim txtBaseHelixPreAng As Double
        Dim txtPitchAngleP As Double
        Dim txtPitchAngleG As Double
        Dim txtAddendumAngleP As Double
        Dim txtaddendumAngleG As Double
        Dim txtDedendumAngleP As Double
        Dim txtDedendumAngleG As Double
        Dim txtCirPitch As Double
        Dim txtTanCirPitch As Double
        Dim txtBaseCirPitch As Double
        ''' <summary>
        ''' txtStrCheck is a Boolean among Double results and reads False if the calculation leaves
        ''' it unset.
        ''' </summary>
        Dim txtStrCheck As Boolean
        Dim txtAllLoad1 As Double
        Dim txtAllLoad2 As Double
        Dim txtStrFact1 As Double
        Dim txtStrFact2 As Double
        Dim txtVirtualRatio As Double
        Dim txtTransConRatio As Double
        Dim txtOverlapRatio As Double
        Dim txtModifiedRatio As Double
        Dim txtUnitCorr1 As Double
        Dim txtUnitCorr2 As Double
        Dim txtFaceWR1 As Double
        Dim txtFaceWR2 As Double
        Dim txtFaceW1 As Double
        Dim txtFaceW2 As Double
        Dim txtToothThickness As Double
        Dim txtMV1 As Double
        Dim txtMV2 As Double
        Dim txtMV1_Contact As Double
        Dim txtMV2_Contact As Double

        Dim txtEqNumberOfTeethP As Double
        Dim txtNumOfTeethP As Double
        Dim txtMiddlePitchDiaP As Double
        Dim lblRootDiaP As Double
        Dim lblBaseDiaP As Double
        Dim lblPitchDiaP As Double
        Dim lblOuterDiaP As Double
        Dim lblToothThicknessP As Double
        Dim lblChordLenP As Double
        Dim lblChordHP As Double
        Dim lblchordalDimensionP As Double

        Dim txtEqNumberOfTeethG As Double
        Dim txtNumOfTeethG As Double
        Dim txtMiddlePitchDiaG As Double
        Dim lblRootDiaG As Double
        Dim lblBaseDiaG As Double
        Dim lblPitchDiaG As Double
        Dim lblOuterDiaG As Double
        Dim lblToothThicknessG As Double
        Dim lblChordLenG As Double
        Dim lblChordHG As Double
        Dim lblchordalDimensionG As Double

        Dim txtAllLoadP1 As Double
        Dim txtAllLoadP2 As Double
        Dim txtFactApplication As Double
        Dim txtFactEle As Double
        Dim txtFactZone As Double
        Dim txtFactBevelGear As Double
        Dim txtFactLubri As Double
        Dim txtFactRoughness As Double
        Dim txtFactVelocity As Double
        Dim txtFactHelixAng As Double
        Dim txtDynaFact As Double
        Dim txtFaceLoadFact1 As Double
        Dim txtTransLoadFact1 As Double
        Dim txtFactMidZone As Double
        Dim txtFactLoadShare As Double
        Dim txtFactWorkHard As Double
        Dim txtFactBForm1 As Double
        Dim txtFactBForm2 As Double
        Dim txtFactBSCF1 As Double
        Dim txtFactBSCF2 As Double
        Dim txtFactBCR As Double
        Dim txtFactBLife1 As Double
        Dim txtFactBLife2 As Double
        Dim txtFactBNSF1 As Double
        Dim txtFactBNSF2 As Double
        Dim txtFaceLoadFact2 As Double
        Dim txtTransLoadFact2 As Double
        Dim txtFactBSize1 As Double
        Dim txtFactBSize2 As Double
        Dim txtAxialPitchDeviationP As Double
        Dim txtAxialPitchDeviationG As Double
        Dim txtBasePitchDeviationP As Double
        Dim txtBasePitchDeviationG As Double
        Dim txtFactRpitting1 As Double
        Dim txtFactRpitting2 As Double
        Dim txtFactRtoothBr1 As Double
        Dim txtFactRtoothBr2 As Double
        Dim txtTanForce As Double
        Dim txtRadForce As Double
        Dim txtAxilForce As Double
        Dim txtNormalForce As Double
        Dim txtCircV As Double
        Dim txtResSpd As Double

        Dim VirtualOutsideDiaP As Double
        Dim VirtualPitchDiaP As Double
        Dim VirtualBaseDiaP As Double
        Dim VirtualRootDiaP As Double

        Dim VirtualOutsideDiaG As Double
        Dim VirtualPitchDiaG As Double
        Dim VirtualBaseDiaG As Double
        Dim VirtualRootDiaG As Double

        Dim ToothHeightP As Double
        Dim ToothHeightG As Double

        Dim PitchConeRadiusP As Double
        Dim PitchConeRadiusG As Double

        ''' <summary>
        ''' FailureString stays Nothing and CrashFlag stays 0 unless the calculation assigns them.
        ''' </summary>
        Dim FailureString As String
        Dim CrashFlag As Integer

        Dim IsGeometryFail As Boolean
    End Structure
#End Region

#Region "Public Function"
    ''' <summary>
    ''' The input record is passed ByVal, so the callee works on a copy, and the result is returned
    ''' by assigning to the function name. There is no Try block, unlike Start_ColumnCalculations,
    ''' so any exception from BevelGearAdv_Cal.A_CALCULATE propagates to the caller.
    ''' </summary>
    Public Function Advanced_Calculate(ByVal inputs As Struct_BevelGearInputs) As Struct_BevelGearOutPuts
        Advanced_Calculate = BevelGearAdv_Cal.A_CALCULATE(inputs)
    End Function
#End Region

End Class
