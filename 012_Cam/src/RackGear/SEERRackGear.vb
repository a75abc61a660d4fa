' Holds the inputs, intermediate factors and computed results of a rack-and-pinion gear
' calculation. It also holds a rack guide object, whose option enums pick the calculation variant,
' and a unit-of-measure object. Input properties check their value when assigned. A value out of
' range is dropped without error and the field keeps what it held before. An accepted Double is
' converted to a string and back before it is stored. Result and factor properties store whatever
' they are given, with no checks, and nothing in this class computes them. The constructor builds
' the guide and sets its options before it assigns the default inputs. That order matters because
' the gear-ratio setter reads the guide's rack type.
Imports SEERCommon
Namespace RackGear
''' <summary>Represents member variables and functionality for Rack Guides and Results </summary>
''' <remarks></remarks>
Friend Class SEERRackGear

    ''' <summary>
    ''' Holds the guide options for this calculation. The constructor creates it and the Guide
    ''' property can replace it. The DesiredGearRatioInp setter dereferences it, so it must not be
    ''' Nothing when that setter runs.
    ''' </summary>
    Dim mGuide As SEERRackGuide
    ''' <summary>
    ''' Unit-of-measure helper. Only the constructor creates it, and it is exposed read-only, so
    ''' callers can use it but cannot swap it for another instance.
    ''' </summary>
    Dim mUOM As SEERUnitOfMeasureClass

#Region "'Inputs in Guide"

    ''' <summary>
    ''' Input fields start at 0 and change only when their setter accepts a value. An input whose
    ''' every assignment was rejected therefore still reads 0, and that 0 lies outside the accepted
    ''' range of most of these inputs.
    ''' </summary>
    Dim mDesiredGearRatioInp, mPressureAngleInp, mModuleInp, mDesiredCenterDistanceInp, mApplicationFactorInp, mGearAccuracyInp, mEfficiencyInp As Double
    ''' <summary>
    ''' Tooth counts are Integers, so their setters store the value directly, without the string
    ''' round-trip used for the Double inputs.
    ''' </summary>
    Dim mNoOfTeethRackInp, mNoOfTeethPinionInp As Integer
    Dim mRootFilletRackInp, mRootFilletPinionInp, mMountingHoleDiaRackInp, mMountingHoleDiaPinionInp, mFaceWidthRackInp, mFaceWidthPinionInp As Double
    Dim mUnitCorrectionRackInp, mUnitCorrectionPinionInp, mAngularTravelRackInp, mAngularTravelPinionInp As Double
    Dim mLinearRackTravelRackInp, mSpeedRackInp, mCycleTimeRackInp, mLinearSpeedRackInp, mTangentialForceRackInp As Double

#End Region

#Region "'Rack-Gear Geometrical parameters ( Outputs) "

    ''' <summary>
    ''' Output fields are private and change only through their property setters. They stay at 0
    ''' until something assigns them.
    ''' </summary>
    Dim mActualGearRatioResult, mModuleResult, mContactRatioResult, mProductCenterDistanceResult, mBaseCircularPitchResult As Double
    Dim mDesignPowerResult, mTotalUnitCorrectionResult, mOperatingPressureAngleResult As Double
    Dim mUnitCorrectionRackResult, mUnitCorrectionPinionResult As Double
    Dim mSpeedRackResult, mSpeedPinionResult, mTorqueRackResult, mTorquePinionResult, mRevolutionsPinionResult As Double
    Dim mAllowableBendingStressRackResult, mAllowableBendingStressPinionResult, mSaftyFactorInBendingRackResult, mSaftyFactorInBendingPinionResult As Double
    Dim mAllowablePittingStressRackResult, mAllowablePittingStressPinionResult, mSaftyFactorInPittingRackRasult, mSaftyFactorInPittingPinionRasult, mTangentialForceResult As Double
    Dim mTangentialForceRackResult, mRadialForceResult, mNormalForceResult, mCircularPitchPinionResult, mCircumferentialVelocityResult As Double
    Dim mResonanceSpeedResult, mBaseDiameterRackResult, mBaseDiameterPinionResult, mTipDiameterRackResult, mTipDiameterPinionResult As Double
    Dim mPitchDiameterRackResult, mPitchDiameterPinionResult, mRootDiameterRackResult, mRootDiameterPinionResult As Double
    Dim mWorkingPitchDiameterRackResult, mWorkingPitchDiameterPinionResult, mToothThicknessRackResult, mToothThicknessPinionResult, mSectorAngleRackResult As Double
    Dim mRectangularRackLengthResult, mRootFilletRackResult, mRootFilletPinionResult, mAddendumRackResult As Double
    Dim mDedendumRackResult, mToothHeightRackResult As Double

    ''' <summary>
    ''' Result tooth counts are Integers, unlike the Double geometry results around them.
    ''' </summary>
    Dim mNoOfTeethRackResult, mNoOfTeethPinionResult As Integer
    Dim mFaceWidthRackResult, mFaceWidthPinionResult As Double

#End Region

#Region "'Other parameters"

    ''' <summary>
    ''' Load, life, form and material factors. Like the results, they are stored unchecked through
    ''' plain setters and start at 0.
    ''' </summary>
    Dim mDynaFactorPinion, mDynaFactorRack, mFaceLoadFactorPinion, mFaceLoadFactorRack, mTransverseLoadFactorPinion, mTransverseLoadFactorRack As Double
    Dim mElasticityFactor, mZoneFactor, mContactRatioFactorCotact, mLubricantFactor, mVelocityFactor, mHelixAngleFactorContact, mWorkHardenFactor As Double
    Dim mLifeFactorContactPinion, mLifeFactorContactRack, mFormFactorPinion, mFormFactorRack, mStressCorrectFactorPinion, mStressCorrectFactorRack As Double

    Dim mHelixAngleFactorBending, mContactRatioFactorBending, mLifeFactorBendingPinion, mLifeFactorBendingRack, mNotchFactorPinion, mNotchFactorRack As Double
    ''' <summary>
    ''' Deviation limits and run-out values. They have no range rules and start at 0.
    ''' </summary>
    Dim mLmtDeviationHelixAngle, mLmtDeviationHelixAngleFx, mLmtDeviationHelixAngleFy, mCircumRunOutPinion, mCircumRunOutRack As Double
    Dim mLmtDeviationAxialPitchPinion As Double
    Dim mLmtDeviationAxialPitchRack As Double
    Dim mLmtDeviationBasicPitchPinion As Double
    Dim mLmtDeviationBasicPitchRack As Double

#End Region

#Region "'For Accuracy Grading of Gear"
    ''' <summary>
    ''' Stress values used for accuracy grading. Unlike the other non-input fields, their setters
    ''' accept only finite positive values.
    ''' </summary>
    Dim mContactStress1, mContactStress2, mBendingStress1, mBendingStress2 As Double
#End Region

#Region "'Guide class"
    ''' <summary>
    ''' The setter accepts any guide, including Nothing. After Nothing is assigned, the next
    ''' DesiredGearRatioInp assignment throws because that setter reads mGuide.TypeOfRack. Swapping
    ''' the guide does not recheck a gear ratio already stored under the previous guide's rack type.
    ''' </summary>
    Public Property Guide() As SEERRackGuide
        Get
            Return mGuide
        End Get
        Set(ByVal value As SEERRackGuide)
            mGuide = value
        End Set
    End Property


#End Region

#Region "UOM"

    ''' <summary>
    ''' Read-only access to the unit-of-measure object built in the constructor. There is no setter,
    ''' so the instance stays the same for the life of this object.
    ''' </summary>
    Public ReadOnly Property UOM() As SEERUnitOfMeasureClass
        Get
            Return mUOM
        End Get
    End Property

#End Region

#Region "Input in Rack Guide, Inputs and Outputs of Rack-Gear "

    ''' <summary>
    ''' The lower bound depends on the guide's rack type at the moment of assignment. For
    ''' CircularRackInternal the value must be strictly above 1; for every other type, 1 itself is
    ''' allowed. Both cases cap the value below 102261126, exclusive. For example, 1 is stored for a
    ''' rectangular rack but ignored for an internal circular rack, which keeps its earlier value.
    ''' </summary>
    Public Property DesiredGearRatioInp() As Double
        Get
            Return mDesiredGearRatioInp
        End Get
        Set(ByVal value As Double)
            ' Dereferences mGuide, so the guide must be set before this property is assigned. The
            ' constructor builds the guide first for this reason.
            If mGuide.TypeOfRack = SEERRackGuide.RackType.CircularRackInternal Then

                ' CDbl(CStr(value)) converts the number to text with the current culture and
                ' parses it back. The stored value is whatever that formatting reproduces, which
                ' can differ from the raw argument in its last digits. Every Double input setter
                ' below uses the same round-trip.
                If value > 1 And value < 102261126 Then mDesiredGearRatioInp = CDbl(CStr(value))

            Else
                If value >= 1 And value < 102261126 Then mDesiredGearRatioInp = CDbl(CStr(value))

            End If

        End Set
    End Property

    ''' <summary>
    ''' Accepts angles from π/18 to π/6 inclusive. Both bounds go through the same string round-trip
    ''' as the value, so the comparison uses identically converted numbers. NaN fails both
    ''' comparisons and is ignored.
    ''' </summary>
    Public Property PressureAngleInp() As Double
        Get
            Return mPressureAngleInp
        End Get
        Set(ByVal value As Double)
            '0.17453292519943295
            If value >= CDbl(CStr(0.17453292519943295)) And value <= CDbl(CStr(0.5235987755982988)) Then mPressureAngleInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property ModuleInp() As Double
        Get
            Return mModuleInp
        End Get
        Set(ByVal value As Double)
            ' Accepts values in the range (0, 30]. Zero, negatives and NaN are ignored, so a
            ' rejected first assignment leaves the module at 0. The constructor's 0.002 falls
            ' inside the range.
            If value > 0 And value <= 30 Then mModuleInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property DesiredCenterDistanceInp() As Double
        Get
            Return mDesiredCenterDistanceInp
        End Get
        Set(ByVal value As Double)
            ' Accepts values in the range (0, 1000000]. Zero or a negative distance leaves the
            ' previous value in place.
            If value > 0 And value <= 1000000 Then mDesiredCenterDistanceInp = CDbl(CStr(value))
        End Set
    End Property


    Public Property ApplicationFactorInp() As Double
        Get
            Return mApplicationFactorInp
        End Get
        Set(ByVal value As Double)
            ' Unlike most inputs, this has no range check. Zero, negative and NaN values are all
            ' stored after the string round-trip.
            mApplicationFactorInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property GearAccuracyInp() As Double
        Get
            Return mGearAccuracyInp
        End Get
        Set(ByVal value As Double)
            ' Accepts values from 1 to 12 inclusive. The property is a Double, so a fractional
            ' value such as 4.5 is also stored, while 0 or 13 is ignored.
            If value >= 1 And value <= 12 Then mGearAccuracyInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property EfficiencyInp() As Double
        Get
            Return mEfficiencyInp
        End Get
        Set(ByVal value As Double)
            ' Accepts values in the range (0, 1]. A value of exactly 1 is stored, while 0 and
            ' anything above 1 are ignored.
            If value > 0 And value <= 1 Then mEfficiencyInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property NoOfTeethRackInp() As Integer
        Get
            Return mNoOfTeethRackInp
        End Get
        Set(ByVal value As Integer)
            ' Any positive count is stored. Zero and negatives leave the previous count, which
            ' starts at 0.
            If value > 0 Then mNoOfTeethRackInp = value
        End Set
    End Property

    Public Property NoOfTeethPinionInp() As Integer
        Get
            Return mNoOfTeethPinionInp
        End Get
        Set(ByVal value As Integer)
            ' Counts below 14 are ignored. For example, assigning 13 leaves the earlier value, or
            ' 0 if none was ever accepted, and the constructor's 21 passes.
            If value >= 14 Then mNoOfTeethPinionInp = value
        End Set
    End Property


    Public Property RootFilletRackInp() As Double
        Get
            Return mRootFilletRackInp
        End Get
        Set(ByVal value As Double)

            ' Accepts values in the range (0, 30]. The pinion fillet setter below applies the same
            ' range.
            If value > 0 And value <= 30 Then mRootFilletRackInp = CDbl(CStr(value))

        End Set
    End Property

    Public Property RootFilletPinionInp() As Double
        Get
            Return mRootFilletPinionInp
        End Get
        Set(ByVal value As Double)
            ' Same (0, 30] rule as the rack fillet. The two are checked independently, so one can
            ' be accepted while the other is rejected.
            If value > 0 And value <= 30 Then mRootFilletPinionInp = CDbl(CStr(value))

        End Set
    End Property

    Public Property MountingHoleDiaRackInp() As Double
        Get
            Return mMountingHoleDiaRackInp
        End Get
        Set(ByVal value As Double)
            ' Any positive diameter is stored, with no upper limit. Zero, negatives and NaN are
            ' ignored.
            If value > 0 Then mMountingHoleDiaRackInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property MountingHoleDiaPinionInp() As Double
        Get
            Return mMountingHoleDiaPinionInp
        End Get
        Set(ByVal value As Double)
            ' Same positive-only rule as the rack mounting hole.
            If value > 0 Then mMountingHoleDiaPinionInp = CDbl(CStr(value))
        End Set
    End Property

    ''' <summary>Gets or sets the value of FaceWidthRackInp</summary>
    ''' <remarks>Face width of the rack should be grater than zero</remarks>
    Public Property FaceWidthRackInp() As Double
        Get
            Return mFaceWidthRackInp
        End Get
        Set(ByVal value As Double)
            If value > 0 Then mFaceWidthRackInp = CDbl(CStr(value))
        End Set
    End Property

    ''' <summary>Gets or sets the value of FaceWidthPinionInp</summary>
    ''' <remarks>Face with of the pinion must be greater than zero</remarks>
    Public Property FaceWidthPinionInp() As Double
        Get
            Return mFaceWidthPinionInp
        End Get
        Set(ByVal value As Double)
            If value > 0 Then mFaceWidthPinionInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property UnitCorrectionRackInp() As Double
        Get
            Return mUnitCorrectionRackInp
        End Get
        Set(ByVal value As Double)
            ' Accepts values from -0.5 to 0.5 inclusive. For example, 0.6 is ignored and the
            ' earlier correction remains, while the constructor's 0 is accepted.
            If value >= -0.5 And value <= 0.5 Then mUnitCorrectionRackInp = CDbl(CStr(value))
        End Set
    End Property


    Public Property UnitCorrectionPinionInp() As Double
        Get
            Return mUnitCorrectionPinionInp
        End Get
        Set(ByVal value As Double)
            ' Same -0.5 to 0.5 rule as the rack correction.
            If value >= -0.5 And value <= 0.5 Then mUnitCorrectionPinionInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property AngularTravelRackInp() As Double
        Get
            Return mAngularTravelRackInp
        End Get
        Set(ByVal value As Double)
            ' Accepts values in the range (0, 2π]. The 2π bound goes through the string
            ' round-trip, so an argument equal to that constant compares equal and is stored.
            If value > 0 And value <= CDbl(CStr(6.283185307179586)) Then mAngularTravelRackInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property AngularTravelPinionInp() As Double
        Get
            Return mAngularTravelPinionInp
        End Get
        Set(ByVal value As Double)
            ' Only positivity is checked. Unlike the rack's angular travel, there is no 2π upper
            ' bound, so several full turns can be stored.
            If value > 0 Then mAngularTravelPinionInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property LinearRackTravelRackInp() As Double
        Get
            Return mLinearRackTravelRackInp
        End Get
        Set(ByVal value As Double)
            ' The upper bound 2147483.647 is exclusive, so that exact value is ignored. Zero and
            ' negatives are ignored too.
            If value > 0 And value < CDbl(CStr(2147483.647)) Then mLinearRackTravelRackInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property SpeedRackInp() As Double
        Get
            Return mSpeedRackInp
        End Get
        Set(ByVal value As Double)
            ' No check is made here. Zero, negative and NaN speeds are stored after the string
            ' round-trip.
            mSpeedRackInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property CycleTimeRackInp() As Double
        Get
            Return mCycleTimeRackInp
        End Get
        Set(ByVal value As Double)
            ' Only positive cycle times are stored, so this field can be 0 only if no value was
            ' ever accepted.
            If value > 0 Then mCycleTimeRackInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property LinearSpeedRackInp() As Double
        Get
            Return mLinearSpeedRackInp
        End Get
        Set(ByVal value As Double)
            ' Positive-only, like the cycle time. There is no upper limit.
            If value > 0 Then mLinearSpeedRackInp = CDbl(CStr(value))
        End Set
    End Property

    Public Property TangentialForceRackInp() As Double
        Get
            Return mTangentialForceRackInp
        End Get
        Set(ByVal value As Double)
            ' Positive-only. Zero force leaves the previous value in place.
            If value > 0 Then mTangentialForceRackInp = CDbl(CStr(value))
        End Set
    End Property

#End Region

#Region "Results in Rack-gear Geometry"

    ''' <summary>
    ''' From here through CircularPitchPinionResult, each setter stores the value exactly as given.
    ''' There is no range check and no string round-trip, so 0, negatives and NaN pass through
    ''' unchanged.
    ''' </summary>
    Public Property ActualGearRatioResult() As Double
        Get
            Return mActualGearRatioResult
        End Get
        Set(ByVal value As Double)
            mActualGearRatioResult = value
        End Set
    End Property

    Public Property ModuleResult() As Double
        Get
            Return mModuleResult
        End Get
        Set(ByVal value As Double)
            mModuleResult = value
        End Set
    End Property

    Public Property ContactRatioResult() As Double
        Get
            Return mContactRatioResult
        End Get
        Set(ByVal value As Double)
            mContactRatioResult = value
        End Set
    End Property

    Public Property ProductCenterDistanceResult() As Double
        Get
            Return mProductCenterDistanceResult
        End Get
        Set(ByVal value As Double)
            mProductCenterDistanceResult = value
        End Set
    End Property

    Public Property BaseCircularPitchResult() As Double
        Get
            Return mBaseCircularPitchResult
        End Get
        Set(ByVal value As Double)
            mBaseCircularPitchResult = value
        End Set
    End Property

    Public Property RootFilletRackResult() As Double
        Get
            Return mRootFilletRackResult
        End Get
        Set(ByVal value As Double)
            mRootFilletRackResult = value
        End Set
    End Property
    Public Property RootFilletPinionResult() As Double
        Get
            Return mRootFilletPinionResult
        End Get
        Set(ByVal value As Double)
            mRootFilletPinionResult = value
        End Set
    End Property

    Public Property AddendumRackResult() As Double
        Get
            Return mAddendumRackResult
        End Get
        Set(ByVal value As Double)
            mAddendumRackResult = value
        End Set
    End Property

    Public Property DedendumRackResult() As Double
        Get
            Return mDedendumRackResult
        End Get
        Set(ByVal value As Double)
            mDedendumRackResult = value
        End Set
    End Property

    Public Property ToothHeightRackResult() As Double
        Get
            Return mToothHeightRackResult
        End Get
        Set(ByVal value As Double)
            mToothHeightRackResult = value
        End Set
    End Property

    Public Property DesignPowerResult() As Double
        Get
            Return mDesignPowerResult
        End Get
        Set(ByVal value As Double)
            mDesignPowerResult = value
        End Set
    End Property

    Public Property TotalUnitCorrectionResult() As Double
        Get
            Return mTotalUnitCorrectionResult
        End Get
        Set(ByVal value As Double)
            mTotalUnitCorrectionResult = value
        End Set
    End Property

    Public Property OperatingPressureAngleResult() As Double
        Get
            Return mOperatingPressureAngleResult
        End Get
        Set(ByVal value As Double)
            mOperatingPressureAngleResult = value
        End Set
    End Property

    ''' <summary>
    ''' Integer result with no check, unlike NoOfTeethPinionInp's minimum of 14. A result count
    ''' below 14 is stored as given.
    ''' </summary>
    Public Property NoOfTeethRackResult() As Integer
        Get
            Return mNoOfTeethRackResult
        End Get
        Set(ByVal value As Integer)
            mNoOfTeethRackResult = value
        End Set
    End Property

    Public Property NoOfTeethPinionResult() As Integer
        Get
            Return mNoOfTeethPinionResult
        End Get
        Set(ByVal value As Integer)
            mNoOfTeethPinionResult = value
        End Set
    End Property

    Public Property FaceWidthRackResult() As Double
        Get
            Return mFaceWidthRackResult
        End Get
        Set(ByVal value As Double)
            mFaceWidthRackResult = value
        End Set
    End Property

    Public Property FaceWidthPinionResult() As Double
        Get
            Return mFaceWidthPinionResult
        End Get
        Set(ByVal value As Double)
            mFaceWidthPinionResult = value
        End Set
    End Property

    Public Property UnitCorrectionRackResult() As Double
        Get
            Return mUnitCorrectionRackResult
        End Get
        Set(ByVal value As Double)
            mUnitCorrectionRackResult = value
        End Set
    End Property

    Public Property UnitCorrectionPinionResult() As Double
        Get
            Return mUnitCorrectionPinionResult
        End Get
        Set(ByVal value As Double)
            mUnitCorrectionPinionResult = value
        End Set
    End Property

    Public Property SpeedRackResult() As Double
        Get
            Return mSpeedRackResult
        End Get
        Set(ByVal value As Double)
            mSpeedRackResult = value
        End Set
    End Property
    Public Property SpeedPinionResult() As Double
        Get
            Return mSpeedPinionResult
        End Get
        Set(ByVal value As Double)
            mSpeedPinionResult = value
        End Set
    End Property

    Public Property TorqueRackResult() As Double
        Get
            Return mTorqueRackResult
        End Get
        Set(ByVal value As Double)
            mTorqueRackResult = value
        End Set
    End Property
    Public Property TorquePinionResult() As Double
        Get
            Return mTorquePinionResult
        End Get
        Set(ByVal value As Double)
            mTorquePinionResult = value
        End Set
    End Property
    Public Property RevolutionsPinionResult() As Double
        Get
            Return mRevolutionsPinionResult
        End Get
        Set(ByVal value As Double)
            mRevolutionsPinionResult = value
        End Set
    End Property

    Public Property AllowableBendingStressRackResult() As Double
        Get
            Return mAllowableBendingStressRackResult
        End Get
        Set(ByVal value As Double)
            mAllowableBendingStressRackResult = value
        End Set
    End Property
    Public Property AllowableBendingStressPinionResult() As Double
        Get
            Return mAllowableBendingStressPinionResult
        End Get
        Set(ByVal value As Double)
            mAllowableBendingStressPinionResult = value
        End Set
    End Property
    Public Property SaftyFactorInBendingRackResult() As Double
        Get
            Return mSaftyFactorInBendingRackResult
        End Get
        Set(ByVal value As Double)
            mSaftyFactorInBendingRackResult = value
        End Set
    End Property
    Public Property SaftyFactorInBendingPinionResult() As Double
        Get
            Return mSaftyFactorInBendingPinionResult
        End Get
        Set(ByVal value As Double)
            mSaftyFactorInBendingPinionResult = value
        End Set
    End Property
    Public Property AllowablePittingStressRackResult() As Double
        Get
            Return mAllowablePittingStressRackResult
        End Get
        Set(ByVal value As Double)
            mAllowablePittingStressRackResult = value
        End Set
    End Property
    Public Property AllowablePittingStressPinionResult() As Double
        Get
            Return mAllowablePittingStressPinionResult
        End Get
        Set(ByVal value As Double)
            mAllowablePittingStressPinionResult = value
        End Set
    End Property
    ''' <summary>
    ''' The property name is used as it stands. It stores its value with no validation, like the
    ''' other results.
    ''' </summary>
    Public Property SaftyFactorInPittingRackRasult() As Double
        Get
            Return mSaftyFactorInPittingRackRasult
        End Get
        Set(ByVal value As Double)
            mSaftyFactorInPittingRackRasult = value
        End Set
    End Property
    Public Property SaftyFactorInPittingPinionRasult() As Double
        Get
            Return mSaftyFactorInPittingPinionRasult
        End Get
        Set(ByVal value As Double)
            mSaftyFactorInPittingPinionRasult = value
        End Set
    End Property
    Public Property TangentialForceResult() As Double
        Get
            Return mTangentialForceResult
        End Get
        Set(ByVal value As Double)
            mTangentialForceResult = value
        End Set
    End Property

    Public Property RadialForceResult() As Double
        Get
            Return mRadialForceResult
        End Get
        Set(ByVal value As Double)
            mRadialForceResult = value
        End Set
    End Property
    Public Property NormalForceResult() As Double
        Get
            Return mNormalForceResult
        End Get
        Set(ByVal value As Double)
            mNormalForceResult = value
        End Set
    End Property
    Public Property CircumferentialVelocityResult() As Double
        Get
            Return mCircumferentialVelocityResult
        End Get
        Set(ByVal value As Double)
            mCircumferentialVelocityResult = value
        End Set
    End Property
    Public Property ResonanceSpeedResult() As Double
        Get
            Return mResonanceSpeedResult
        End Get
        Set(ByVal value As Double)
            mResonanceSpeedResult = value
        End Set
    End Property
    Public Property BaseDiameterRackResult() As Double
        Get
            Return mBaseDiameterRackResult
        End Get
        Set(ByVal value As Double)
            mBaseDiameterRackResult = value
        End Set
    End Property

    Public Property BaseDiameterPinionResult() As Double
        Get
            Return mBaseDiameterPinionResult
        End Get
        Set(ByVal value As Double)
            mBaseDiameterPinionResult = value
        End Set
    End Property

    Public Property TipDiameterRackResult() As Double
        Get
            Return mTipDiameterRackResult
        End Get
        Set(ByVal value As Double)
            mTipDiameterRackResult = value
        End Set
    End Property
    Public Property TipDiameterPinionResult() As Double
        Get
            Return mTipDiameterPinionResult
        End Get
        Set(ByVal value As Double)
            mTipDiameterPinionResult = value
        End Set
    End Property
    Public Property PitchDiameterRackResult() As Double
        Get
            Return mPitchDiameterRackResult
        End Get
        Set(ByVal value As Double)
            mPitchDiameterRackResult = value
        End Set
    End Property
    Public Property PitchDiameterPinionResult() As Double
        Get
            Return mPitchDiameterPinionResult
        End Get
        Set(ByVal value As Double)
            mPitchDiameterPinionResult = value
        End Set
    End Property
    Public Property RootDiameterRackResult() As Double
        Get
            Return mRootDiameterRackResult
        End Get
        Set(ByVal value As Double)
            mRootDiameterRackResult = value
        End Set
    End Property
    Public Property RootDiameterPinionResult() As Double
        Get
            Return mRootDiameterPinionResult
        End Get
        Set(ByVal value As Double)
            mRootDiameterPinionResult = value
        End Set
    End Property
    Public Property WorkingPitchDiameterRackResult() As Double
        Get
            Return mWorkingPitchDiameterRackResult
        End Get
        Set(ByVal value As Double)
            mWorkingPitchDiameterRackResult = value
        End Set
    End Property
    Public Property WorkingPitchDiameterPinionResult() As Double
        Get
            Return mWorkingPitchDiameterPinionResult
        End Get
        Set(ByVal value As Double)
            mWorkingPitchDiameterPinionResult = value
        End Set
    End Property
    Public Property ToothThicknessRackResult() As Double
        Get
            Return mToothThicknessRackResult
        End Get
        Set(ByVal value As Double)
            mToothThicknessRackResult = value
        End Set
    End Property
    Public Property ToothThicknessPinionResult() As Double
        Get
            Return mToothThicknessPinionResult
        End Get
        Set(ByVal value As Double)
            mToothThicknessPinionResult = value
        End Set
    End Property
    Public Property SectorAngleRackResult() As Double
        Get
            Return mSectorAngleRackResult
        End Get
        Set(ByVal value As Double)
            mSectorAngleRackResult = value
        End Set
    End Property

    Public Property RectangularRackLengthResult() As Double
        Get
            Return mRectangularRackLengthResult
        End Get
        Set(ByVal value As Double)
            mRectangularRackLengthResult = value
        End Set
    End Property
    Public Property CircularPitchPinionResult() As Double
        Get
            Return mCircularPitchPinionResult
        End Get
        Set(ByVal value As Double)
            mCircularPitchPinionResult = value
        End Set
    End Property

#End Region

#Region "Other parameters"

    ''' <summary>
    ''' The properties in this region store calculation factors and deviation limits exactly as
    ''' assigned, with no validation.
    ''' </summary>
    Public Property DynaFactorPinion() As Double
        Get
            Return mDynaFactorPinion
        End Get
        Set(ByVal value As Double)
            mDynaFactorPinion = value
        End Set
    End Property

    Public Property DynaFactorRack() As Double
        Get
            Return mDynaFactorRack
        End Get
        Set(ByVal value As Double)
            mDynaFactorRack = value
        End Set
    End Property

    Public Property FaceLoadFactorPinion() As Double
        Get
            Return mFaceLoadFactorPinion
        End Get
        Set(ByVal value As Double)
            mFaceLoadFactorPinion = value
        End Set
    End Property
    Public Property FaceLoadFactorRack() As Double
        Get
            Return mFaceLoadFactorRack
        End Get
        Set(ByVal value As Double)
            mFaceLoadFactorRack = value
        End Set
    End Property
    Public Property TransverseLoadFactorPinion() As Double
        Get
            Return mTransverseLoadFactorPinion
        End Get
        Set(ByVal value As Double)
            mTransverseLoadFactorPinion = value
        End Set
    End Property
    Public Property TransverseLoadFactorRack() As Double
        Get
            Return mTransverseLoadFactorRack
        End Get
        Set(ByVal value As Double)
            mTransverseLoadFactorRack = value
        End Set
    End Property


    Public Property ElasticityFactor() As Double
        Get
            Return mElasticityFactor
        End Get
        Set(ByVal value As Double)
            mElasticityFactor = value
        End Set
    End Property

    Public Property ZoneFactor() As Double
        Get
            Return mZoneFactor
        End Get
        Set(ByVal value As Double)
            mZoneFactor = value
        End Set
    End Property

    ''' <summary>
    ''' This property reads and writes the field mContactRatioFactorCotact, whose name differs from
    ''' the property name.
    ''' </summary>
    Public Property ContactRatioFactorContact() As Double
        Get
            Return mContactRatioFactorCotact
        End Get
        Set(ByVal value As Double)
            mContactRatioFactorCotact = value
        End Set
    End Property
    Public Property LubricantFactor() As Double
        Get
            Return mLubricantFactor
        End Get
        Set(ByVal value As Double)
            mLubricantFactor = value
        End Set
    End Property
    Public Property VelocityFactor() As Double
        Get
            Return mVelocityFactor
        End Get
        Set(ByVal value As Double)
            mVelocityFactor = value
        End Set
    End Property
    Public Property HelixAngleFactorContact() As Double
        Get
            Return mHelixAngleFactorContact
        End Get
        Set(ByVal value As Double)
            mHelixAngleFactorContact = value
        End Set
    End Property
    Public Property WorkHardenFactor() As Double
        Get
            Return mWorkHardenFactor
        End Get
        Set(ByVal value As Double)
            mWorkHardenFactor = value
        End Set
    End Property
    Public Property LifeFactorContactPinion() As Double
        Get
            Return mLifeFactorContactPinion
        End Get
        Set(ByVal value As Double)
            mLifeFactorContactPinion = value
        End Set
    End Property
    Public Property LifeFactorContactRack() As Double
        Get
            Return mLifeFactorContactRack
        End Get
        Set(ByVal value As Double)
            mLifeFactorContactRack = value
        End Set
    End Property
    Public Property FormFactorPinion() As Double
        Get
            Return mFormFactorPinion
        End Get
        Set(ByVal value As Double)
            mFormFactorPinion = value
        End Set
    End Property
    Public Property FormFactorRack() As Double
        Get
            Return mFormFactorRack
        End Get
        Set(ByVal value As Double)
            mFormFactorRack = value
        End Set
    End Property

    Public Property StressCorrectFactorPinion() As Double
        Get
            Return mStressCorrectFactorPinion
        End Get
        Set(ByVal value As Double)
            mStressCorrectFactorPinion = value
        End Set
    End Property
    Public Property StressCorrectFactorRack() As Double
        Get
            Return mStressCorrectFactorRack
        End Get
        Set(ByVal value As Double)
            mStressCorrectFactorRack = value
        End Set
    End Property
    Public Property HelixAngleFactorBending() As Double
        Get
            Return mHelixAngleFactorBending
        End Get
        Set(ByVal value As Double)
            mHelixAngleFactorBending = value
        End Set
    End Property

    Public Property ContactRatioFactorBending() As Double
        Get
            Return mContactRatioFactorBending
        End Get
        Set(ByVal value As Double)
            mContactRatioFactorBending = value
        End Set
    End Property
    Public Property LifeFactorBendingPinion() As Double
        Get
            Return mLifeFactorBendingPinion
        End Get
        Set(ByVal value As Double)
            mLifeFactorBendingPinion = value
        End Set
    End Property
    Public Property LifeFactorBendingRack() As Double
        Get
            Return mLifeFactorBendingRack
        End Get
        Set(ByVal value As Double)
            mLifeFactorBendingRack = value
        End Set
    End Property
    Public Property NotchFactorPinion() As Double
        Get
            Return mNotchFactorPinion
        End Get
        Set(ByVal value As Double)
            mNotchFactorPinion = value
        End Set
    End Property
    Public Property NotchFactorRack() As Double
        Get
            Return mNotchFactorRack
        End Get
        Set(ByVal value As Double)
            mNotchFactorRack = value
        End Set
    End Property
    Public Property LmtDeviationHelixAngle() As Double
        Get
            Return mLmtDeviationHelixAngle
        End Get
        Set(ByVal value As Double)
            mLmtDeviationHelixAngle = value
        End Set
    End Property
    Public Property LmtDeviationHelixAngleFx() As Double
        Get
            Return mLmtDeviationHelixAngleFx
        End Get
        Set(ByVal value As Double)
            mLmtDeviationHelixAngleFx = value
        End Set
    End Property
    Public Property LmtDeviationHelixAngleFy() As Double
        Get
            Return mLmtDeviationHelixAngleFy
        End Get
        Set(ByVal value As Double)
            mLmtDeviationHelixAngleFy = value
        End Set
    End Property

    ''' <summary>
    ''' Run-out values for pinion and rack are kept in separate fields and set independently.
    ''' </summary>
    Public Property CircumRunOutPinion() As Double
        Get
            Return mCircumRunOutPinion
        End Get
        Set(ByVal value As Double)
            mCircumRunOutPinion = value
        End Set
    End Property

    Public Property CircumRunOutRack() As Double
        Get
            Return mCircumRunOutRack
        End Get
        Set(ByVal value As Double)
            mCircumRunOutRack = value
        End Set
    End Property
    Public Property LmtDeviationAxialPitchPinion() As Double
        Get
            Return mLmtDeviationAxialPitchPinion
        End Get
        Set(ByVal value As Double)
            mLmtDeviationAxialPitchPinion = value
        End Set
    End Property
    Public Property LmtDeviationAxialPitchRack() As Double
        Get
            Return mLmtDeviationAxialPitchRack
        End Get
        Set(ByVal value As Double)
            mLmtDeviationAxialPitchRack = value
        End Set
    End Property
    Public Property LmtDeviationBasicPitchPinion() As Double
        Get
            Return mLmtDeviationBasicPitchPinion
        End Get
        Set(ByVal value As Double)
            mLmtDeviationBasicPitchPinion = value
        End Set
    End Property
    Public Property LmtDeviationBasicPitchRack() As Double
        Get
            Return mLmtDeviationBasicPitchRack
        End Get
        Set(ByVal value As Double)
            mLmtDeviationBasicPitchRack = value
        End Set
    End Property

#End Region

#Region "For Accuracy Grading of Gear"

    ''' <summary>
    ''' Accepts only values above 0 and below Double.MaxValue. Zero, negatives, Double.MaxValue
    ''' itself, positive infinity and NaN are all ignored. The three stress setters below apply the
    ''' same rule.
    ''' </summary>
    Public Property ContactStress1() As Double
        Get
            Return mContactStress1
        End Get
        Set(ByVal value As Double)
            If value > 0 And value < Double.MaxValue Then mContactStress1 = CDbl(CStr(value))
        End Set
    End Property
    Public Property ContactStress2() As Double
        Get
            Return mContactStress2
        End Get
        Set(ByVal value As Double)
            If value > 0 And value < Double.MaxValue Then mContactStress2 = CDbl(CStr(value))
        End Set
    End Property
    Public Property BendingStress1() As Double
        Get
            Return mBendingStress1
        End Get
        Set(ByVal value As Double)
            If value > 0 And value < Double.MaxValue Then mBendingStress1 = CDbl(CStr(value))
        End Set
    End Property
    Public Property BendingStress2() As Double
        Get
            Return mBendingStress2
        End Get
        Set(ByVal value As Double)
            If value > 0 And value < Double.MaxValue Then mBendingStress2 = CDbl(CStr(value))
        End Set
    End Property


#End Region


    ''' <summary>
    ''' Creates the guide and unit-of-measure objects, sets the guide options, then assigns a
    ''' default for every input through the validating setters. Each default is therefore subject to
    ''' the same range rules as a caller's value.
    ''' </summary>
    Public Sub New()

        ' To create objects for rack Guide
        mGuide = New SEERRackGuide
        ' The guide must exist before any input setter runs, because DesiredGearRatioInp reads its
        ' rack type.
        mGuide = New SEERRackGuide()
        ' The unit-of-measure object is built once, from a fixed string argument, and is never
        ' replaced afterwards.
        mUOM = New SEERUnitOfMeasureClass("DTSEERV19")


        '' Selection of Options for output in rack gear


        mGuide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.FindCenterDistance
        ' The rack type is set before DesiredGearRatioInp is assigned. With RectangularRack, the
        ' default ratio of 2 goes through the branch that allows values from 1 upward.
        mGuide.TypeOfRack = SEERRackGuide.RackType.RectangularRack
        mGuide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindNoOfTeethOnRack

        mGuide.FaceWidth = SEERRackGuide.RackFaceWidth.Standard
        mGuide.UnitCorrection = SEERRackGuide.RackUnitCorrection.Standard


        '' Additional Guide Inputs


        DesiredGearRatioInp = 2
        ' The default equals π/9, which lies between the π/18 and π/6 bounds, so it is stored.
        PressureAngleInp = 0.3490658503988659
        ' 0.002 lies inside the (0, 30] module range, so it is accepted.
        ModuleInp = 0.002
        DesiredCenterDistanceInp = 0.112
        ApplicationFactorInp = 1.2
        GearAccuracyInp = 4
        EfficiencyInp = 0.92
        ' Both tooth defaults pass their setters: 11 is positive and 21 is at least 14.
        NoOfTeethRackInp = 11
        NoOfTeethPinionInp = 21

        RootFilletRackInp = 0.0002
        RootFilletPinionInp = 0.0002
        MountingHoleDiaRackInp = 0.01
        MountingHoleDiaPinionInp = 0.01
        FaceWidthRackInp = 0.03
        FaceWidthPinionInp = 0.03
        ' Both zero corrections are inside the -0.5 to 0.5 range and are stored.
        UnitCorrectionRackInp = 0
        UnitCorrectionPinionInp = 0


        ' π/2 is inside the rack's (0, 2π] range. The pinion's π/4 needs only to be positive.
        AngularTravelRackInp = 1.5707963267948966
        AngularTravelPinionInp = 0.7853981633974483
        LinearRackTravelRackInp = 0.036
        ' SpeedRackInp has no range check, so this default is stored as given after the string
        ' round-trip.
        SpeedRackInp = 9549.29658551372
        ' The cycle time, linear speed and tangential force defaults are all positive, so their
        ' positive-only setters accept them.
        CycleTimeRackInp = 5
        LinearSpeedRackInp = 0.01
        TangentialForceRackInp = 250


        ''For Accuracy Grading of Gear

        ContactStress1 = 500
        ' All four stress defaults are positive and finite, so the accuracy-grading setters accept
        ' them.
        ContactStress2 = 500
        BendingStress1 = 300
        BendingStress2 = 200
    End Sub


End Class
End Namespace
