Option Strict Off
Option Explicit On


Namespace Chain
''' <summary>
''' Inputs with working defaults, results, up to three sprockets and the design options for one
''' chain drive. Nothing is computed here, and result properties only hold what was last assigned.
''' </summary>
Friend Class SEERChains
    ''' <summary>
    ''' New calls InitializeComponent, so a fresh instance reads the defaults set there rather than
    ''' the 0 and False that these input fields hold before it runs.
    ''' </summary>
    Private mChainSelectionInput As Double
    Private mPowerInput As Double
    ''' <summary>
    ''' The sprocket count is never compared with the sprocket array here, so reading a slot beyond
    ''' the count, for example index 2 when the count is 2, still returns the default sprocket with
    ''' 35 teeth.
    ''' </summary>
    Private mNumOfSprocketsInput As Double
    Private mNumOfChainStrandInput As Double
    Private mSpeedInput As Double
    Private mTorqueInput As Double
    ''' <summary>
    ''' This is the only Integer input, while NumOfChainLinksResult is a Double; its setter rejects
    ''' 0 and negatives, so after the default of 100 it never drops below 1.
    ''' </summary>
    Private mNumOfLinksInput As Integer
    Private mServiceFactorInput As Double
    Private mApplicationFactorInput As Double
    ''' <summary>
    ''' Only the pairs _1_3 and _2_3 have an adjust flag, and no code in this class reads either
    ''' one, so setting them changes no other field.
    ''' </summary>
    Private mAdjustCenterDistance_1_3 As Boolean
    Private mAdjustCenterDistance_2_3 As Boolean

    ''' <summary>
    ''' This is the only input with an upper bound as well as a lower one; see the EfficiencyInput
    ''' setter.
    ''' </summary>
    Private mEfficiencyInput As Double
    Private mChainType As Short
    ''' <summary>
    ''' Stored without checks, like the Result properties. The backing fields are declared further
    ''' down.
    ''' </summary>
    Public Property CorrectedPower() As Double
        Get
            ' Assigning to the property name sets the value the getter returns, just as Return
            ' does in Item; the two forms behave the same.
            CorrectedPower = mCorrectedPower
        End Get
        Set(ByVal Value As Double)
            mCorrectedPower = Value
        End Set
    End Property
    ''' <summary>
    ''' MultipleStrandFactor, ToothCorrectionFactor and CorrectedPower are not set in
    ''' InitializeComponent, so they read 0 until a caller assigns them; multiplying by either
    ''' factor before then yields 0.
    ''' </summary>
    Public Property MultipleStrandFactor() As Double
        Get
            MultipleStrandFactor = mMultipleStrandFactor
        End Get
        Set(ByVal Value As Double)
            mMultipleStrandFactor = Value
        End Set
    End Property
    Public Property ToothCorrectionFactor() As Double
        Get
            ToothCorrectionFactor = mToothCorrectionFactor
        End Get
        Set(ByVal Value As Double)
            mToothCorrectionFactor = Value
        End Set
    End Property
    ''' <summary>
    ''' Any Short is accepted, and the default is 0.
    ''' </summary>
    Public Property ChainType() As Short
        Get
            ' With Option Strict Off a caller may assign an Integer here; a value outside -32768
            ' to 32767 fails in the conversion before the setter runs.
            ChainType = mChainType
        End Get
        Set(ByVal Value As Short)
            mChainType = Value
        End Set
    End Property

    ''' <summary>
    ''' Ratio inputs exist only for the pairs _1_2 and _1_3, while center distances exist for all
    ''' three pairs, so the pair _2_3 has a distance input but no ratio input.
    ''' </summary>
    Private mTransmissionRatioInput_1_2 As Double
    Private mTransmissionRatioInput_1_3 As Double

    ''' <summary>
    ''' Each pair's distance is its own field; setting one changes neither the other two nor the
    ''' matching CenterDistanceResult and CorrectedCenterDistanceResult fields.
    ''' </summary>
    Private mCenterDistanceInput_1_2 As Double
    Private mCenterDistanceInput_1_3 As Double
    Private mCenterDistanceInput_2_3 As Double

    ''' <summary>
    ''' Double with no range check; InitializeComponent sets 3.
    ''' </summary>
    Public Property ChainSelectionInput() As Double
        Get
            ChainSelectionInput = mChainSelectionInput
        End Get
        Set(ByVal Value As Double)
            mChainSelectionInput = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero, negative and NaN values are ignored (NaN &gt; 0 is false), and the old value stays.
    ''' Every field guarded this way starts positive in InitializeComponent, so it can never hold
    ''' zero or less.
    ''' </summary>
    Public Property PowerInput() As Double
        Get
            PowerInput = mPowerInput
        End Get
        Set(ByVal Value As Double)
            ' Worked rule: with the default 1000, setting -5 or 0 leaves 1000, while setting 0.001
            ' stores 0.001, because any positive value passes however small.
            If Value > 0 Then
                mPowerInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the guarded inputs, this has no check, so zero, negative or fractional counts are
    ''' stored as given. The default is 2.
    ''' </summary>
    Public Property NumOfSprocketsInput() As Double
        Get
            NumOfSprocketsInput = mNumOfSprocketsInput
        End Get
        Set(ByVal Value As Double)
            ' Setting 2.5 stores 2.5 unchanged, with no rounding to a whole count.
            mNumOfSprocketsInput = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored unchecked as well; the default is 1.
    ''' </summary>
    Public Property NumOfChainStrandInput() As Double
        Get
            NumOfChainStrandInput = mNumOfChainStrandInput
        End Get
        Set(ByVal Value As Double)
            ' Unlike NumOfLinksInput, this has no lower bound, so 0 strands can be stored and read
            ' back.
            mNumOfChainStrandInput = Value
        End Set
    End Property
    Public Property SpeedInput() As Double
        Get
            SpeedInput = mSpeedInput
        End Get
        Set(ByVal Value As Double)
            ' Speed, torque and power are separate fields with separate guards, and none
            ' recomputes the others. After SpeedInput = 50 the defaults no longer agree: 9.54 × 50
            ' = 477, against a PowerInput of 1000.
            If Value > 0 Then
                mSpeedInput = Value
            End If
        End Set
    End Property
    Public Property TorqueInput() As Double
        Get
            TorqueInput = mTorqueInput
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mTorqueInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Guarded like PowerInput; the default is 100 links.
    ''' </summary>
    Public Property NumOfLinksInput() As Integer
        Get
            NumOfLinksInput = mNumOfLinksInput
        End Get
        Set(ByVal Value As Integer)
            ' An odd count such as 101 is accepted just like 100, because the setter only tests
            ' the sign and does not consult the guide's NumOfChainLinks option.
            If Value > 0 Then
                mNumOfLinksInput = Value
            End If
        End Set
    End Property
    Public Property ServiceFactorInput() As Double
        Get
            ServiceFactorInput = mServiceFactorInput
        End Get
        Set(ByVal Value As Double)
            ' Service and application factors default to 1, and any positive value is stored,
            ' including values below 1 such as 0.5.
            If Value > 0 Then
                mServiceFactorInput = Value
            End If
        End Set
    End Property
    Public Property ApplicationFactorInput() As Double
        Get
            ApplicationFactorInput = mApplicationFactorInput
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mApplicationFactorInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The default 2 matches the default teeth: 50 on sprocket index 1 over 25 on index 0.
    ''' </summary>
    Public Property TransmissionRatioInput_1_2() As Double
        Get
            TransmissionRatioInput_1_2 = mTransmissionRatioInput_1_2
        End Get
        Set(ByVal Value As Double)
            ' Setting a ratio does not touch any sprocket's NumberOfTeethInput. After
            ' TransmissionRatioInput_1_2 = 3, sprockets 0 and 1 still have 25 and 50 teeth, which
            ' give a ratio of 2.
            If Value > 0 Then
                mTransmissionRatioInput_1_2 = Value
            End If
        End Set
    End Property
    Public Property TransmissionRatioInput_1_3() As Double
        Get
            TransmissionRatioInput_1_3 = mTransmissionRatioInput_1_3
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mTransmissionRatioInput_1_3 = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Because 0 is rejected, it cannot be used to clear a distance back to unset.
    ''' </summary>
    Public Property CenterDistanceInput_1_2() As Double
        Get
            CenterDistanceInput_1_2 = mCenterDistanceInput_1_2
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mCenterDistanceInput_1_2 = Value
            End If
        End Set
    End Property
    Public Property CenterDistanceInput_1_3() As Double
        Get
            CenterDistanceInput_1_3 = mCenterDistanceInput_1_3
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mCenterDistanceInput_1_3 = Value
            End If
        End Set
    End Property
    Public Property CenterDistanceInput_2_3() As Double
        Get
            CenterDistanceInput_2_3 = mCenterDistanceInput_2_3
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mCenterDistanceInput_2_3 = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Result fields start at 0 and change only when assigned from outside.
    ''' </summary>
    Private mTransmissionRatioResult_1_2 As Double
    Private mTransmissionRatioResult_1_3 As Double
    ''' <summary>
    ''' Corrected and plain center-distance results are separate fields for each pair, so writing
    ''' one leaves the other at its last value or at 0.
    ''' </summary>
    Private mCorrectedCenterDistanceResult_1_2 As Double
    Private mCorrectedCenterDistanceResult_1_3 As Double
    Private mCorrectedCenterDistanceResult_2_3 As Double
    Private mCenterDistanceResult_1_2 As Double
    Private mCenterDistanceResult_1_3 As Double
    Private mCenterDistanceResult_2_3 As Double

    ''' <summary>
    ''' This result is a Double while NumOfLinksInput is an Integer, so a fractional value such as
    ''' 100.5 can be stored here and read back as it was written.
    ''' </summary>
    Private mNumOfChainLinksResult As Double
    Private mDiagramPowerResult As Double
    Private mTractiveForceResult As Double
    Private mCentrifugalForceResult As Double
    Private mTotalTractiveForceResult As Double
    Private mCircumVelocityResult As Double
    Private mPitchLengthResult As Double
    Private mPowerResult As Double

    Private mStaticSafetyCoefficientResult As Double
    Private mDynamicSafetyCoefficientResult As Double
    Private mCalJointPressureResult As Double
    Private mAllowableJointPressureResult As Double
    Private mCalculatedchainLifeResult As Double
    Private mPinsAndPlateLifeResult As Double
    Private mRollersAndBushLifeResult As Double
    Private mCorrectedPower As Double
    Private mMultipleStrandFactor As Double
    Private mToothCorrectionFactor As Double
    Private mStrengthCheckResult As Boolean
    Public Property TransmissionRatioResult_1_2() As Double
        Get
            TransmissionRatioResult_1_2 = mTransmissionRatioResult_1_2
        End Get
        Set(ByVal Value As Double)
            ' Result setters have no guard, so negatives, 0 and NaN are all stored, unlike the
            ' matching inputs.
            mTransmissionRatioResult_1_2 = Value
        End Set
    End Property
    Public Property TransmissionRatioResult_1_3() As Double
        Get
            TransmissionRatioResult_1_3 = mTransmissionRatioResult_1_3
        End Get
        Set(ByVal Value As Double)
            mTransmissionRatioResult_1_3 = Value
        End Set
    End Property
    Public Property CorrectedCenterDistanceResult_1_2() As Double
        Get
            CorrectedCenterDistanceResult_1_2 = mCorrectedCenterDistanceResult_1_2
        End Get
        Set(ByVal Value As Double)
            mCorrectedCenterDistanceResult_1_2 = Value
        End Set
    End Property
    Public Property CorrectedCenterDistanceResult_1_3() As Double
        Get
            CorrectedCenterDistanceResult_1_3 = mCorrectedCenterDistanceResult_1_3
        End Get
        Set(ByVal Value As Double)
            mCorrectedCenterDistanceResult_1_3 = Value
        End Set
    End Property
    Public Property CorrectedCenterDistanceResult_2_3() As Double
        Get
            CorrectedCenterDistanceResult_2_3 = mCorrectedCenterDistanceResult_2_3
        End Get
        Set(ByVal Value As Double)
            mCorrectedCenterDistanceResult_2_3 = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike NumOfLinksInput, this setter accepts 0 and negatives.
    ''' </summary>
    Public Property NumOfChainLinksResult() As Double
        Get
            NumOfChainLinksResult = mNumOfChainLinksResult
        End Get
        Set(ByVal Value As Double)
            mNumOfChainLinksResult = Value
        End Set
    End Property
    Public Property DiagramPowerResult() As Double
        Get
            DiagramPowerResult = mDiagramPowerResult
        End Get
        Set(ByVal Value As Double)
            mDiagramPowerResult = Value
        End Set
    End Property
    Public Property TractiveForceResult() As Double
        Get
            TractiveForceResult = mTractiveForceResult
        End Get
        Set(ByVal Value As Double)
            mTractiveForceResult = Value
        End Set
    End Property
    Public Property CentrifugalForceResult() As Double
        Get
            CentrifugalForceResult = mCentrifugalForceResult
        End Get
        Set(ByVal Value As Double)
            mCentrifugalForceResult = Value
        End Set
    End Property
    Public Property TotalTractiveForceResult() As Double
        Get
            TotalTractiveForceResult = mTotalTractiveForceResult
        End Get
        Set(ByVal Value As Double)
            mTotalTractiveForceResult = Value
        End Set
    End Property
    Public Property CircumVelocityResult() As Double
        Get
            CircumVelocityResult = mCircumVelocityResult
        End Get
        Set(ByVal Value As Double)
            mCircumVelocityResult = Value
        End Set
    End Property
    Public Property StaticSafetyCoefficientResult() As Double
        Get
            StaticSafetyCoefficientResult = mStaticSafetyCoefficientResult
        End Get
        Set(ByVal Value As Double)
            mStaticSafetyCoefficientResult = Value
        End Set
    End Property
    Public Property DynamicSafetyCoefficientResult() As Double
        Get
            DynamicSafetyCoefficientResult = mDynamicSafetyCoefficientResult
        End Get
        Set(ByVal Value As Double)
            mDynamicSafetyCoefficientResult = Value
        End Set
    End Property
    Public Property CalJointPressureResult() As Double
        Get
            CalJointPressureResult = mCalJointPressureResult
        End Get
        Set(ByVal Value As Double)
            mCalJointPressureResult = Value
        End Set
    End Property
    Public Property AllowableJointPressureResult() As Double
        Get
            AllowableJointPressureResult = mAllowableJointPressureResult
        End Get
        Set(ByVal Value As Double)
            mAllowableJointPressureResult = Value
        End Set
    End Property
    Public Property CalculatedchainLifeResult() As Double
        Get
            CalculatedchainLifeResult = mCalculatedchainLifeResult
        End Get
        Set(ByVal Value As Double)
            mCalculatedchainLifeResult = Value
        End Set
    End Property
    Public Property PinsAndPlateLifeResult() As Double
        Get
            PinsAndPlateLifeResult = mPinsAndPlateLifeResult
        End Get
        Set(ByVal Value As Double)
            mPinsAndPlateLifeResult = Value
        End Set
    End Property
    Public Property RollersAndBushLifeResult() As Double
        Get
            RollersAndBushLifeResult = mRollersAndBushLifeResult
        End Get
        Set(ByVal Value As Double)
            mRollersAndBushLifeResult = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts False, and nothing in this class sets it otherwise.
    ''' </summary>
    Public Property StrengthCheckResult() As Boolean
        Get
            StrengthCheckResult = mStrengthCheckResult
        End Get
        Set(ByVal Value As Boolean)
            mStrengthCheckResult = Value
        End Set
    End Property
    'Chain Tab Variables
    Private mChainPitchResult As Double
    ''' <summary>
    ''' Chain tab results are stored as given, with no check that Min and Max values are consistent.
    ''' </summary>
    Private mMinRollerDiameterResult As Double
    Private mMinWidthOverInnerPlateResult As Double
    Private mMaxBearingPinBodyDiaResult As Double
    Private mMinBushBoreResult As Double
    Private mMinChainPitchDepthResult As Double
    Private mMaxInnerPlateDepthResult As Double
    Private mMaxWidthOverInnerLinkResult As Double
    Private mMinWidthBetweenOuterPlateResult As Double
    Private mToothWidthDimensionsResult As Double
    Private mToothSideReliefResult As Double

    ''' <summary>
    ''' ChainPitchResult and PitchLengthResult are different fields, and writing one does not update
    ''' the other.
    ''' </summary>
    Public Property ChainPitchResult() As Double
        Get
            ChainPitchResult = mChainPitchResult
        End Get
        Set(ByVal Value As Double)
            mChainPitchResult = Value
        End Set
    End Property
    Public Property MinRollerDiameterResult() As Double
        Get
            MinRollerDiameterResult = mMinRollerDiameterResult
        End Get
        Set(ByVal Value As Double)
            mMinRollerDiameterResult = Value
        End Set
    End Property
    Public Property MinWidthOverInnerPlateResult() As Double
        Get
            MinWidthOverInnerPlateResult = mMinWidthOverInnerPlateResult
        End Get
        Set(ByVal Value As Double)
            mMinWidthOverInnerPlateResult = Value
        End Set
    End Property
    Public Property MaxBearingPinBodyDiaResult() As Double
        Get
            MaxBearingPinBodyDiaResult = mMaxBearingPinBodyDiaResult
        End Get
        Set(ByVal Value As Double)
            mMaxBearingPinBodyDiaResult = Value
        End Set
    End Property
    Public Property MinBushBoreResult() As Double
        Get
            MinBushBoreResult = mMinBushBoreResult
        End Get
        Set(ByVal Value As Double)
            mMinBushBoreResult = Value
        End Set
    End Property
    Public Property MinChainPitchDepthResult() As Double
        Get
            MinChainPitchDepthResult = mMinChainPitchDepthResult
        End Get
        Set(ByVal Value As Double)
            mMinChainPitchDepthResult = Value
        End Set
    End Property
    Public Property MaxInnerPlateDepthResult() As Double
        Get
            MaxInnerPlateDepthResult = mMaxInnerPlateDepthResult
        End Get
        Set(ByVal Value As Double)
            mMaxInnerPlateDepthResult = Value
        End Set
    End Property
    Public Property MaxWidthOverInnerLinkResult() As Double
        Get
            MaxWidthOverInnerLinkResult = mMaxWidthOverInnerLinkResult
        End Get
        Set(ByVal Value As Double)
            mMaxWidthOverInnerLinkResult = Value
        End Set
    End Property
    Public Property MinWidthBetweenOuterPlateResult() As Double
        Get
            MinWidthBetweenOuterPlateResult = mMinWidthBetweenOuterPlateResult
        End Get
        Set(ByVal Value As Double)
            mMinWidthBetweenOuterPlateResult = Value
        End Set
    End Property
    Public Property ToothWidthDimensionsResult() As Double
        Get
            ToothWidthDimensionsResult = mToothWidthDimensionsResult
        End Get
        Set(ByVal Value As Double)
            mToothWidthDimensionsResult = Value
        End Set
    End Property
    Public Property ToothSideReliefResult() As Double
        Get
            ToothSideReliefResult = mToothSideReliefResult
        End Get
        Set(ByVal Value As Double)
            mToothSideReliefResult = Value
        End Set
    End Property
    'sprocket position tab Variables
    Private mSprocets(3) As SEERSprocket
    ''' <summary>
    ''' Default property, so an instance can be indexed directly. There is no range check: 0 to 2
    ''' return sprockets, 3 returns Nothing unless assigned, and any other index throws
    ''' IndexOutOfRangeException. The setter may also store Nothing.
    ''' </summary>
    Default Public Property Sprocets(ByVal cindex As Short) As SEERSprocket
        Get
            Sprocets = mSprocets(cindex)
        End Get
        Set(ByVal Value As SEERSprocket)
            mSprocets(cindex) = Value
        End Set
    End Property
    ''' <summary>The callers' name of the default property Sprocets.</summary>
    Public Property Item(ByVal cindex As Short) As SEERSprocket
        Get
            ' Item goes through Sprocets, so obj.Item(1) and obj(1) return the same reference and
            ' follow the same index rule.
            Return Sprocets(cindex)
        End Get
        Set(ByVal Value As SEERSprocket)
            ' Assigning a slot replaces the sprocket object held there. The old object's teeth and
            ' hole settings are not copied into the new one, so defaults such as 25 teeth on index
            ' 0 are lost unless the caller sets them again.
            Sprocets(cindex) = Value
        End Set
    End Property
    ''' <summary>
    ''' The Guide setter accepts Nothing as well, and reads then return Nothing.
    ''' </summary>
    Private mGuide As SEERChainsGuide
    ''' <summary>
    ''' CurrentDimensionIsMax is the zero value and also the one InitializeComponent sets.
    ''' </summary>
    Enum ChainDimensionType
        CurrentDimensionIsMax
        ''' <summary>
        ''' CurrentDimensionIsMin has the value 1 from its position; inserting a member above it
        ''' would change that value for any caller that stores the number.
        ''' </summary>
        CurrentDimensionIsMin
    End Enum

    ''' <summary>
    ''' One instance per object, built with the shared password constant. UOM is read-only, so the
    ''' reference cannot be replaced.
    ''' </summary>
    Private mUOM As New SEERCommon.SEERUnitOfMeasureClass(SEER_Password)
    ''' <summary>
    ''' With Option Strict Off an Integer such as 5 can be assigned to CurrentDimension implicitly,
    ''' and it is stored even though it names neither member.
    ''' </summary>
    Private mCurrentDimension As ChainDimensionType

    Public Property CurrentDimension() As ChainDimensionType
        Get
            CurrentDimension = mCurrentDimension
        End Get
        Set(ByVal Value As ChainDimensionType)
            mCurrentDimension = Value
        End Set
    End Property
    ''' <summary>
    ''' These three tooth dimensions are not set in InitializeComponent, so they read 0 until
    ''' assigned, and their setters accept any value.
    ''' </summary>
    Private mWidthOverTeeth As Double
    Private mTransversePitch As Double
    Private mToothSideRadius As Double

    Public Property WidthOverTeeth() As Double
        Get
            WidthOverTeeth = mWidthOverTeeth
        End Get
        Set(ByVal Value As Double)
            mWidthOverTeeth = Value
        End Set
    End Property
    Public Property TransversePitch() As Double
        Get
            TransversePitch = mTransversePitch
        End Get
        Set(ByVal Value As Double)
            mTransversePitch = Value
        End Set
    End Property
    Public Property ToothSideRadius() As Double
        Get
            ToothSideRadius = mToothSideRadius
        End Get
        Set(ByVal Value As Double)
            mToothSideRadius = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts True, while AdjustCenterDistance_2_3 starts False.
    ''' </summary>
    Public Property AdjustCenterDistance_1_3() As Boolean
        Get
            AdjustCenterDistance_1_3 = mAdjustCenterDistance_1_3
        End Get
        Set(ByVal Value As Boolean)
            mAdjustCenterDistance_1_3 = Value
        End Set
    End Property
    Public Property AdjustCenterDistance_2_3() As Boolean
        Get
            AdjustCenterDistance_2_3 = mAdjustCenterDistance_2_3
        End Get
        Set(ByVal Value As Boolean)
            mAdjustCenterDistance_2_3 = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts only 0 &lt; value &lt;= 1, so 1 is allowed and 0 is not. Rejected values leave the
    ''' previous one, which is 0.92 by default.
    ''' </summary>
    Public Property EfficiencyInput() As Double
        Get
            EfficiencyInput = mEfficiencyInput
        End Get
        Set(ByVal Value As Double)
            ' Worked rule: the default is 0.92; 1.0 is accepted, while 1.0000001, 0 and NaN are
            ' rejected. And evaluates both comparisons, and since neither has side effects the
            ' outcome matches AndAlso.
            If Value > 0 And Value <= 1 Then
                mEfficiencyInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' PitchLengthResult is declared with the force results but kept apart from ChainPitchResult;
    ''' each keeps only what was last written to it.
    ''' </summary>
    Public Property PitchLengthResult() As Double
        Get
            PitchLengthResult = mPitchLengthResult
        End Get
        Set(ByVal Value As Double)
            mPitchLengthResult = Value
        End Set
    End Property
    ''' <summary>
    ''' These results are distinct from the CenterDistanceInput fields. Assigning
    ''' CenterDistanceResult_1_2 leaves the input at its own value, for example the default 0.25.
    ''' </summary>
    Public Property CenterDistanceResult_1_2() As Double
        Get
            CenterDistanceResult_1_2 = mCenterDistanceResult_1_2
        End Get
        Set(ByVal Value As Double)
            mCenterDistanceResult_1_2 = Value
        End Set
    End Property
    Public Property CenterDistanceResult_1_3() As Double
        Get
            CenterDistanceResult_1_3 = mCenterDistanceResult_1_3
        End Get
        Set(ByVal Value As Double)
            mCenterDistanceResult_1_3 = Value
        End Set
    End Property
    Public Property CenterDistanceResult_2_3() As Double
        Get
            CenterDistanceResult_2_3 = mCenterDistanceResult_2_3
        End Get
        Set(ByVal Value As Double)
            mCenterDistanceResult_2_3 = Value
        End Set
    End Property
    ''' <summary>
    ''' PowerResult, PowerInput and CorrectedPower are three independent fields, and writing any one
    ''' leaves the other two unchanged.
    ''' </summary>
    Public Property PowerResult() As Double
        Get
            PowerResult = mPowerResult
        End Get
        Set(ByVal Value As Double)
            mPowerResult = Value
        End Set
    End Property
    Public Property Guide() As SEERChainsGuide
        Get
            ' The getter returns the guide instance itself, so changing an option through the
            ' returned reference changes this object's guide directly.
            Guide = mGuide
        End Get
        Set(ByVal Value As SEERChainsGuide)
            ' The five options set in InitializeComponent belong to the guide being replaced and
            ' are not copied to the one assigned here.
            mGuide = Value
        End Set
    End Property
    Public ReadOnly Property UOM() As SEERCommon.SEERUnitOfMeasureClass
        Get
            ' Each read returns the same reference created by the field initializer, so all
            ' callers share one unit-of-measure object per instance.
            UOM = mUOM
        End Get
    End Property
    ''' <summary>
    ''' The defaults describe one consistent drive. Speed 104.71975511965977 is 1000 × 2π / 60, that
    ''' is 1000 rev/min in rad/s, and torque 9.54 × 104.72 ≈ 999, close to the power default of
    ''' 1000. InitializeComponent writes fields directly and bypasses the setter checks, so any new
    ''' default must itself be positive, and efficiency must stay within 0 to 1. The guide starts
    ''' based on center distance and transmission ratio, calculating torque, with odd or even links
    ''' and no assembly relation.
    ''' </summary>
    Public Sub New()
        ' Field initializers, including the one for mUOM, run after MyBase.New and before
        ' InitializeComponent, so the UOM object already exists when the defaults are assigned.
        MyBase.New()
        InitializeComponent()
    End Sub
    Private Sub InitializeComponent()
        Dim i As Integer
        For i = 0 To UBound(mSprocets) - 1
            mSprocets(i) = New SEERSprocket
        Next
        mGuide = New SEERChainsGuide
        With mGuide
            .DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnCenterDistance
            .LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculateTorque
            .DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnTransmissionRatio
            .NumOfChainLinks = SEERChainsGuide.ChainsNumOfChainLinks.OddOREven
            .AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.No

        End With
        mCurrentDimension = ChainDimensionType.CurrentDimensionIsMax
        mStrengthCheckResult = False
        mChainSelectionInput = 3
        mPowerInput = 1000
        mNumOfSprocketsInput = 2
        mNumOfChainStrandInput = 1
        mSpeedInput = 104.71975511965977
        mTorqueInput = 9.54
        mNumOfLinksInput = 100
        mServiceFactorInput = 1
        mApplicationFactorInput = 1

        mAdjustCenterDistance_1_3 = True
        mAdjustCenterDistance_2_3 = False
        mEfficiencyInput = 0.92
        mChainType = 0
        mTransmissionRatioInput_1_2 = 2
        mTransmissionRatioInput_1_3 = 1.5
        mCenterDistanceInput_1_2 = 0.25
        mCenterDistanceInput_1_3 = 0.3
        mCenterDistanceInput_2_3 = 0.3
        mSprocets(0).NumberOfTeethInput = 25
        mSprocets(1).NumberOfTeethInput = 50
        mSprocets(2).NumberOfTeethInput = 35
        mSprocets(0).MountingHoleDiaInput = 0.02
        mSprocets(1).MountingHoleDiaInput = 0.03
        mSprocets(2).MountingHoleDiaInput = 0.025

    End Sub
End Class
End Namespace
