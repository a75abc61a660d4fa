''' <summary>
''' Declares the result record of a rack and pinion calculation and one method,
''' StartRackCalculations, which passes 35 arguments, unchanged and in order, to
''' modRackGearCal.Main_RackCalculations and returns its record. Most results come in pairs, named
''' Rack and Pinion, 1 and 2, or P and G. Status comes back in the record through
''' StrengthValidationOut, CalculationsPerformedOut, IsGeometryCorrect, warnMsg, FailureString and
''' FailureReasonNumbersOut. This wrapper does no exception handling.
''' </summary>
Public Class clsRackGearCal
#Region "Structure"
    ''' <summary>
    ''' As a Structure, a new OutStruct starts with zeros, False and Nothing. Members the
    ''' calculation does not assign keep those values.
    ''' </summary>
    Public Structure OutStruct
        Dim ActualGearRatioOut As Double
        Dim ModuleOut As Double
        Dim ContactRatioOut As Double
        Dim ProductCenterDistanceOut As Double
        Dim BaseCircularPitchOut As Double
        Dim DesignPowerOut As Double
        Dim TotalUnitCorrectionOut As Double
        Dim OperatingPressureAngleOut As Double
        Dim UnitCorrectionRackOut As Double
        Dim UnitCorrectionPinionOut As Double
        Dim SpeedRackOut As Double
        Dim SpeedPinionOut As Double
        Dim TorqueRackOut As Double
        Dim TorquePinionOut As Double
        ''' <summary>
        ''' Tooth counts are Integer, the same type as NoOfTeethRackIn and NoOfTeethPinionIn.
        ''' EffectiveNoOfTeethRackOut, at the end of the record, is a Double and can hold a
        ''' non-whole value.
        ''' </summary>
        Dim NoOfTeethRackOut As Integer
        Dim NoOfTeethPinionOut As Integer
        Dim FaceWidthPinionOut As Double
        Dim FaceWidthRackOut As Double
        Dim RevolutionsPinionOut As Double
        Dim AllowableBendingStressPinionOut As Double
        Dim SaftyFactorInBendingPinionOut As Double
        Dim AllowablePittingStressPinionOut As Double
        Dim SaftyFactorInPittingPinionOut As Double
        Dim AllowableBendingStressRackOut As Double
        Dim SaftyFactorInBendingRackOut As Double
        Dim AllowablePittingStressRackOut As Double
        Dim SaftyFactorInPittingRackOut As Double
        Dim TangentialForceOut As Double
        Dim RadialForceOut As Double
        Dim NormalForceOut As Double
        Dim CircumferentialVelocityOut As Double
        Dim ResonanceSpeedOut As Double
        Dim BaseDiameterRackOut As Double
        Dim BaseDiameterPinionOut As Double
        Dim TipDiameterRackOut As Double
        Dim TipDiameterPinionOut As Double
        Dim PitchDiameterRackOut As Double
        Dim PitchDiameterPinionOut As Double
        Dim RootDiameterRackOut As Double
        Dim RootDiameterPinionOut As Double
        Dim WorkingPitchDiameterRackOut As Double
        Dim WorkingPitchDiameterPinionOut As Double
        Dim ToothThicknessRackOut As Double
        Dim ToothThicknessPinionOut As Double
        Dim RootFilletRackOut As Double
        Dim RootFilletPinionOut As Double
        Dim RackSectorAngleRackOut As Double
        Dim RectangularRackLengthRackOut As Double
        Dim AddendumOut As Double
        Dim DedendumOut As Double
        Dim ToothHeightOut As Double
        Dim CircularPitchPinionOut As Double
        ''' <summary>
        ''' StrengthValidationOut is one of the record's three Booleans, with
        ''' CalculationsPerformedOut and IsGeometryCorrect.
        ''' </summary>
        Dim StrengthValidationOut As Boolean
        Dim txtFactEle As Double
        Dim txtFactZone As Double
        Dim txtFactCRF As Double
        Dim txtFactLubri As Double
        Dim txtFactRoughness As Double
        Dim txtFactVelocity As Double
        Dim txtFactHelixAng As Double
        Dim txtFactSize1 As Double
        Dim txtFactSize2 As Double
        Dim txtFactWorkHard As Double
        Dim txtFactBForm1 As Double
        Dim txtFactBForm2 As Double
        Dim txtFactBSCF1 As Double
        Dim txtFactBSCF2 As Double
        Dim txtFactBHelixAng As Double
        Dim txtFactBCR As Double
        Dim txtFactBLife1 As Double
        Dim txtFactBLife2 As Double
        Dim txtFactCLife1 As Double
        Dim txtFactCLife2 As Double
        Dim txtFactBNSF1 As Double
        Dim txtFactBNSF2 As Double
        Dim txtDynaFact1 As Double
        Dim txtFaceLoadFact1 As Double
        Dim txtTransLoadFact1 As Double
        Dim txtDynaFact2 As Double
        Dim txtFaceLoadFact2 As Double
        Dim txtTransLoadFact2 As Double
        Dim txtHelixSlopeDeviation As Double
        Dim txtMisalignmentBefore As Double
        Dim txtMisalignmentAfter As Double
        Dim txtAxialPitchDeviationP As Double
        Dim txtAxialPitchDeviationG As Double
        Dim txtBasePitchDeviationP As Double
        Dim txtBasePitchDeviationG As Double
        Dim txtTot1 As Double
        Dim txtTot2 As Double
        Dim txtFactRpitting1 As Double
        Dim txtFactRpitting2 As Double
        Dim txtFactRtoothBr1 As Double
        Dim txtFactRtoothBr2 As Double
        Dim txtFactBSize1 As Double
        Dim txtFactBSize2 As Double
        Dim txtFactLubri2 As Double
        Dim txtTanForce As Double
        Dim txtRadForce As Double
        Dim txtAxilForce As Double
        Dim txtNormalForce As Double
        Dim txtCircV As Double
        Dim txtResSpd As Double
        ''' <summary>
        ''' warnMsg is a Short, while FailureString and FailureReasonNumbersOut are Strings that
        ''' stay Nothing unless assigned.
        ''' </summary>
        Dim warnMsg As Short
        Dim GearRatio As Double
        Dim FailureString As String
        Dim FailureReasonNumbersOut As String
        Dim CalculationsPerformedOut As Boolean
        ''' <summary>
        ''' IsGeometryCorrect is worded positively, whereas the chain and spring records use
        ''' IsGeometryFailed and the bevel record uses IsGeometryFail. Its default of False
        ''' therefore reads as not correct, and CalculationsPerformedOut helps tell that apart from
        ''' an unset record.
        ''' </summary>
        Dim IsGeometryCorrect As Boolean
        Dim EffectiveNoOfTeethRackOut As Double

    End Structure
#End Region

#Region "Public Function"

    ''' <summary>
    ''' Every argument is passed by position, so this order must match Main_RackCalculations
    ''' exactly. Neighbouring Doubles such as RackMatBendingStress and RackMatContactStress, or the
    ''' Rack and Pinion pairs, would swap with no compile error.
    ''' </summary>
    Public Function StartRackCalculations(ByVal stdChosenIn As Short, ByVal GeometricalCalculationsIn As Short, ByVal TypeOfRackIn As Short, ByVal RackSpanCalculationIn As Short, ByVal UnitCorrectionIn As Short, ByVal FaceWidthIn As Short, ByVal DesiredGearRatioIn As Double, ByVal PressureAngleIn As Double, ByVal ModuleIn As Double, ByVal DesiredCenterDistanceIn As Double, ByVal ApplicationFactorIn As Double, ByVal GearAccuracyIn As Double, ByVal EfficiencyIn As Double, ByVal NoOfTeethRackIn As Integer, ByVal NoOfTeethPinionIn As Integer, ByVal RootFilletRackIn As Double, ByVal RootFilletPinionIn As Double, ByVal MountingHoleDiaRackIn As Double, ByVal MountingHoleDiaPinionIn As Double, ByVal FaceWidthRackIn As Double, ByVal FaceWidthPinionIn As Double, ByVal UnitCorrectionRackIn As Double, ByVal UnitCorrectionPinionIn As Double, ByVal AngularRackTravelRackIn As Double, ByVal AngularPinionTravelIn As Double, ByVal LinearRackTravelRackIn As Double, ByVal CycleTimeRackIn As Double, ByVal LinearSpeedRackIn As Double, ByVal TangentialForceRackIn As Double, ByVal RackMatBendingStress As Double, ByVal RackMatContactStress As Double, ByVal PinionMatBendingStress As Double, ByVal PinionMatContactStress As Double, ByVal PinionMaterialID As Integer, ByVal RackMaterialID As Integer) As OutStruct

        ' The New value is replaced by the call below. Because there is no Try, an exception from
        ' that call leaves the method without returning anything.
        Dim RetStruct As New OutStruct

        RetStruct = modRackGearCal.Main_RackCalculations(stdChosenIn, GeometricalCalculationsIn, TypeOfRackIn, RackSpanCalculationIn, UnitCorrectionIn, FaceWidthIn, DesiredGearRatioIn, PressureAngleIn, ModuleIn, DesiredCenterDistanceIn, ApplicationFactorIn, GearAccuracyIn, EfficiencyIn, NoOfTeethRackIn, NoOfTeethPinionIn, RootFilletRackIn, RootFilletPinionIn, MountingHoleDiaRackIn, MountingHoleDiaPinionIn, FaceWidthRackIn, FaceWidthPinionIn, UnitCorrectionRackIn, UnitCorrectionPinionIn, AngularRackTravelRackIn, AngularPinionTravelIn, LinearRackTravelRackIn, CycleTimeRackIn, LinearSpeedRackIn, TangentialForceRackIn, RackMatBendingStress, RackMatContactStress, PinionMatBendingStress, PinionMatContactStress, PinionMaterialID, RackMaterialID)

        ' Returns by assigning to the function name, as the other wrappers in these classes do.
        StartRackCalculations = RetStruct
    End Function

#End Region

End Class
