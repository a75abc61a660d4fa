Option Strict Off
Option Explicit On
Imports System.Math

Namespace WormGear
''' <summary>
''' Stores the worm gear drive's inputs, computed outputs and design choices. It does no calculation
''' itself. The constructor fills every input with a default, builds a fresh guide and reads the
''' active document's units, so a new instance is ready to use.
''' </summary>
Friend Class SEERWormGear
    ''' <summary>
    ''' Selected through RunningPeriodInput. Its members are the only two values the class names,
    ''' and a new instance starts at Intermittent, the 0 member, because InitializeComponent assigns
    ''' it explicitly.
    ''' </summary>
    Public Enum enumRunningPeriod
        Intermittent = 0
        Continuous = 1
    End Enum
    ''' <summary>
    ''' Used by LeadAngleDirectionInput. LeadAngleDirectionLeft is 0, so it is also the value an
    ''' unassigned field of this type holds.
    ''' </summary>
    Public Enum WormGearAngleDirection
        LeadAngleDirectionLeft = 0
        LeadAngleDirectionRight = 1
    End Enum
    ''' <summary>
    ''' Success is 0, which is the value of an unset enum field. StrengthCheckOutput therefore reads
    ''' Success on a new instance until something assigns it.
    ''' </summary>
    Public Enum WormGearStrengthChceck
        Success = 0
        Failed = 1
    End Enum
    '====================================================
    '                   INPUTS
    Private mPowerInput As Double
    ''' <summary>
    ''' Several input setters below guard their range. An out-of-range value is dropped and the old
    ''' value kept, with no exception, so read the property back if you need to know whether it
    ''' took. NaN fails every guard because any comparison with NaN is false.
    ''' </summary>
    Private mSpeedInput As Double
    ''' <summary>
    ''' Every input default is a fixed literal written after UOM.GetActiveDocumentUOM has run, and
    ''' none is scaled by the units that call read. So the 0.2 span, the 0.09 pitch point distance
    ''' and the 0.03 hole diameter are the same numbers whatever the active document's units are.
    ''' </summary>
    Private mTorqueInput As Double
    Private mEfficiencyInput As Double
    Private mServiceFactorInput As Double
    Private mRunningPeriodInput As enumRunningPeriod
    Private mAverageRunningTimeInput As Double
    Private mTotalRunningTimeInput As Double
    Private mBearingSpan As Double
    Private mPitchPointDistanceFromSupport As Double
    ''' <summary>
    ''' mToothFormOfWormInput, mLeadAngleDirectionInput and mCol1Input to mCol5Input get no value in
    ''' InitializeComponent. A new instance therefore reports 0 for each of them, or the 0 member
    ''' for the enum, until a caller assigns one.
    ''' </summary>
    Private mToothFormOfWormInput As Integer
    Private mWormDiametralQuotientInput As Double
    Private mTransmissionRatioInput As Double
    Private mPressureAngleInput As Double
    Private mLeadAngleDirectionInput As WormGearAngleDirection
    Private mMountingHoleDiameterInput As Double
    Private mCol1Input As Double
    Private mCol2Input As Double
    Private mCol3Input As Double
    Private mCol4Input As Double
    Private mCol5Input As Double
    '==================================================
    '                   OUTPUTS
    Private mCenterDistanceOutput As Double
    ''' <summary>
    ''' Output fields. Their setters store whatever they are given, with no range check.
    ''' </summary>
    Private mAxialModuleOutput As Double
    Private mNormalModuleOutput As Double
    ''' <summary>
    ''' Power, torque and speed outputs are fields of their own, separate from the matching inputs.
    ''' Writing an input never updates an output or the other way round, and all three outputs read
    ''' 0 on a new instance.
    ''' </summary>
    Private mPowerOutput As Double
    Private mTorqueOutput As Double
    Private mSpeedOutput As Double
    Private mSlidingVelocityOutput As Double
    Private mRubbingSpeedOutput As Double
    Private mNormalForceOutput As Double
    Private mTangetialForceOutput As Double
    Private mRadialForceOutput As Double
    Private mThrustForceOutput As Double
    Private mSeparatingForceOutput As Double
    Private mEquivalentLoadOutput As Double
    Private mFactorOfSafetyForPittingOutput As Double
    Private mFactorOfSafetyForBendingOutput As Double
    Private mFactorOfSafetyForDeflectionOutput As Double
    Private mEfficiencyWithWormDrivingOutput As Double
    Private mEfficiencyWithWormGearDrivingOutput As Double
    Private mNormalPowerRatingOutput As Double
    Private mMinPermissibleTorqueForWearOutput As Double
    Private mWormGearContactStressOutput As Double
    Private mAllowableWormGearContactStressOutput As Double
    Private mMinPermissibleTorqueForStrengthOutput As Double
    Private mWormBendingStressOutput As Double
    Private mAllowableWormBendingStressOutput As Double
    Private mWormDeflectionOutput As Double
    Private mAllowableWormDeflectionOutput As Double
    Private mLocationFactorForEquivalentLoadOutput As Double
    Private mCoefficientOfFrictionOutput As Double
    Private mStrengthCheckOutput As WormGearStrengthChceck
    ''' <summary>
    ''' Geometry comes in _Worm and _WormGear pairs, one value per member of the drive. Each half is
    ''' written on its own, so nothing here keeps a pair in step, for example a root diameter below
    ''' its outside diameter.
    ''' </summary>
    Private mPitchDiameter_Worm As Double
    Private mPitchDiameter_WormGear As Double
    Private mOutsideDiameter_Worm As Double
    Private mOutsideDiameter_WormGear As Double
    Private mBaseCircleDiameter_Worm As Double
    Private mBaseCircleDiameter_WormGear As Double
    Private mRootDiameter_Worm As Double
    Private mRootDiameter_WormGear As Double
    Private mHelixAngle_Worm As Double
    Private mHelixAngle_WormGear As Double
    Private mLeadAngle_Worm As Double
    Private mLeadAngle_WormGear As Double
    Private mTipReliefRadius_Worm As Double
    Private mTipReliefRadius_WormGear As Double
    Private mRootReliefRadius_Worm As Double
    Private mRootReliefRadius_WormGear As Double
    Private mWormGearWidth_WormGear As Double
    Private mWormAxialPitch_Worm As Double
    Private mLengthOfWorm_Worm As Double
    Private mLeadOfWorm_Worm As Double
    Private mAxialToothThickness_Worm As Double
    Private mNormalToothThickness_Worm As Double
    Private mWormAddendum As Double
    Private mWormDedendum As Double
    Private mRunningClearance As Double
    Private mWormGearThroatDiameter As Double
    Private mRadiusOfWormGearFace As Double
    Private mSpeedFactorForWear_WormOutput As Double
    Private mSpeedFactorForWear_WormGearOutput As Double
    Private mSpeedFactorForStrength_WormOutput As Double
    Private mSpeedFactorForStrength_WormGearOutput As Double
    Private mZoneFactorOutput As Double
    ''' <summary>
    ''' This field and the factor fields after it, down to mLifeFactor, get no default, so each
    ''' reads 0 on a new instance until its property is written.
    ''' </summary>
    Private mTemperatureSafetyFactor As Double
    Private mCoeffOfFriction As Double
    Private mBendingStressFactor As Double
    Private mGeometryFactor As Double
    Private mMaterialFactor As Double
    Private mRoughnessFactor As Double
    Private mLubricantFactor As Double
    Private mVelocityFactor As Double
    Private mContactStressFactor As Double
    Private mOilFactor As Double
    Private mContactRatioFactor As Double
    Private mFormFactor As Double
    Private mHelixAngleFactor As Double
    Private mLifeFactor As Double
    ''' <summary>
    ''' Material selections are kept as Short codes with no range check. InitializeComponent starts
    ''' the worm at 6 and the worm gear at 1, and the setters accept any other Short.
    ''' </summary>
    Private mWormMaterial As Short
    Private mWormGearMaterial As Short
    Private mUltimateTensileStrength As Double
    ''' <summary>
    ''' Both members of the SB pair and the SC pair are filled at construction, and setting one
    ''' never clears the other. Whoever reads them has to pick the member that fits the chosen
    ''' materials, since nothing here makes that choice.
    ''' </summary>
    Private mBendingStressFactorSB1 As Double
    Private mBendingStressFactorSB2 As Double
    Private mSurfaceStressFactorSC1 As Double
    Private mSurfaceStressFactorSC2 As Double
    Public Property WormAddendum() As Double
        Get
            ' In VB, assigning to the property's own name inside Get sets the value the getter
            ' returns; it does not call the setter, so there is no recursion. Every property in
            ' this class uses that form.
            WormAddendum = mWormAddendum
        End Get
        Set(ByVal Value As Double)
            ' Like the other derived geometry setters, this one stores any value, including zero
            ' or a negative number, and the value stays until it is next written.
            mWormAddendum = Value
        End Set
    End Property
    Public Property WormDedendum() As Double
        Get
            WormDedendum = mWormDedendum
        End Get
        Set(ByVal Value As Double)
            mWormDedendum = Value
        End Set
    End Property
    Public Property RunningClearance() As Double
        Get
            ' Reads 0 on a new instance, because no default is assigned to the running clearance
            ' or to the other dimensions in this group.
            RunningClearance = mRunningClearance
        End Get
        Set(ByVal Value As Double)
            mRunningClearance = Value
        End Set
    End Property
    Public Property WormGearThroatDiameter() As Double
        Get
            WormGearThroatDiameter = mWormGearThroatDiameter
        End Get
        Set(ByVal Value As Double)
            mWormGearThroatDiameter = Value
        End Set
    End Property
    Public Property RadiusOfWormGearFace() As Double
        Get
            RadiusOfWormGearFace = mRadiusOfWormGearFace
        End Get
        Set(ByVal Value As Double)
            mRadiusOfWormGearFace = Value
        End Set
    End Property
    Public Property TransmissionRatioInput() As Double
        Get
            TransmissionRatioInput = mTransmissionRatioInput
        End Get
        Set(ByVal Value As Double)
            ' Unlike the guarded inputs further down, this setter stores anything it is given,
            ' including 0 or a negative ratio. The default is 20, and nothing here checks it
            ' against the tooth counts or diameters stored in other fields.
            mTransmissionRatioInput = Value
        End Set
    End Property
    ''' <summary>
    ''' LifeFactor through CoeffOfFriction form a block of plain factor slots with no defaults and
    ''' no checks. Each reads 0 on a new instance, and writing one never changes another.
    ''' </summary>
    Public Property LifeFactor() As Double
        Get
            LifeFactor = mLifeFactor
        End Get
        Set(ByVal Value As Double)
            mLifeFactor = Value
        End Set
    End Property
    Public Property HelixAngleFactor() As Double
        Get
            HelixAngleFactor = mHelixAngleFactor
        End Get
        Set(ByVal Value As Double)
            mHelixAngleFactor = Value
        End Set
    End Property
    Public Property FormFactor() As Double
        Get
            FormFactor = mFormFactor
        End Get
        Set(ByVal Value As Double)
            mFormFactor = Value
        End Set
    End Property
    Public Property ContactRatioFactor() As Double
        Get
            ContactRatioFactor = mContactRatioFactor
        End Get
        Set(ByVal Value As Double)
            mContactRatioFactor = Value
        End Set
    End Property
    Public Property OilFactor() As Double
        Get
            OilFactor = mOilFactor
        End Get
        Set(ByVal Value As Double)
            mOilFactor = Value
        End Set
    End Property
    Public Property ContactStressFactor() As Double
        Get
            ContactStressFactor = mContactStressFactor
        End Get
        Set(ByVal Value As Double)
            mContactStressFactor = Value
        End Set
    End Property
    Public Property VelocityFactor() As Double
        Get
            VelocityFactor = mVelocityFactor
        End Get
        Set(ByVal Value As Double)
            mVelocityFactor = Value
        End Set
    End Property
    Public Property LubricantFactor() As Double
        Get
            LubricantFactor = mLubricantFactor
        End Get
        Set(ByVal Value As Double)
            mLubricantFactor = Value
        End Set
    End Property
    Public Property RoughnessFactor() As Double
        Get
            RoughnessFactor = mRoughnessFactor
        End Get
        Set(ByVal Value As Double)
            mRoughnessFactor = Value
        End Set
    End Property
    Public Property MaterialFactor() As Double
        Get
            MaterialFactor = mMaterialFactor
        End Get
        Set(ByVal Value As Double)
            mMaterialFactor = Value
        End Set
    End Property
    Public Property GeometryFactor() As Double
        Get
            GeometryFactor = mGeometryFactor
        End Get
        Set(ByVal Value As Double)
            mGeometryFactor = Value
        End Set
    End Property
    Public Property BendingStressFactor() As Double
        Get
            BendingStressFactor = mBendingStressFactor
        End Get
        Set(ByVal Value As Double)
            mBendingStressFactor = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from CoefficientOfFrictionOutput. Setting this property doesn't change what that
    ''' one returns, and the reverse holds too, so a caller that wants both to agree must write
    ''' both.
    ''' </summary>
    Public Property CoeffOfFriction() As Double
        Get
            CoeffOfFriction = mCoeffOfFriction
        End Get
        Set(ByVal Value As Double)
            mCoeffOfFriction = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the limit that goes with WormGearContactStressOutput. Nothing here compares the two
    ''' values, and StrengthCheckOutput changes only through its own setter, so it can read Success
    ''' while the stored stress exceeds this limit.
    ''' </summary>
    Public Property AllowableWormGearContactStressOutput() As Double
        Get
            AllowableWormGearContactStressOutput = mAllowableWormGearContactStressOutput
        End Get
        Set(ByVal Value As Double)
            mAllowableWormGearContactStressOutput = Value
        End Set
    End Property
    Public Property WormGearContactStressOutput() As Double
        Get
            WormGearContactStressOutput = mWormGearContactStressOutput
        End Get
        Set(ByVal Value As Double)
            mWormGearContactStressOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored independently of LocationFactorForEquivalentLoadOutput. Nothing here recomputes one
    ''' from the other when either is written.
    ''' </summary>
    Public Property EquivalentLoadOutput() As Double
        Get
            EquivalentLoadOutput = mEquivalentLoadOutput
        End Get
        Set(ByVal Value As Double)
            mEquivalentLoadOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' This and BearingSpan guard each other, so the order of assignment matters. From the defaults
    ''' (span 0.2, distance 0.09), moving to span 0.08 and distance 0.03 needs the distance set
    ''' first. Moving to span 0.5 and distance 0.3 needs the span set first. In the wrong order the
    ''' first value is silently dropped.
    ''' </summary>
    Public Property PitchPointDistanceFromSupport() As Double
        Get
            PitchPointDistanceFromSupport = mPitchPointDistanceFromSupport
        End Get
        Set(ByVal Value As Double)
            ' The value must lie strictly between 0 and the current span. With span 0.2, a value
            ' of 0.2 or more is ignored.
            If Value > 0 And Value < mBearingSpan Then
                ' VB's And evaluates both tests even when the first is False. Neither test has a
                ' side effect, so the outcome matches AndAlso. Example: with span 0.2, a value of
                ' 0.15 is stored, while -0.01 is dropped.
                mPitchPointDistanceFromSupport = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Together with the distance setter this keeps 0 &lt; distance &lt; span true after any
    ''' sequence of writes. The defaults 0.09 and 0.2 start inside the rule, and each setter refuses
    ''' a value that would break it against the other field's current value.
    ''' </summary>
    Public Property BearingSpan() As Double
        Get
            BearingSpan = mBearingSpan
        End Get
        Set(ByVal Value As Double)
            ' The span must stay larger than the current pitch point distance. With distance 0.09,
            ' a span of 0.09 or less is ignored.
            If Value > 0 And Value > mPitchPointDistanceFromSupport Then
                mBearingSpan = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' An Integer with no guard and no default, so it starts at 0. Any integer, a negative one
    ''' included, is stored as given.
    ''' </summary>
    Public Property ToothFormOfWormInput() As Integer
        Get
            ToothFormOfWormInput = mToothFormOfWormInput
        End Get
        Set(ByVal Value As Integer)
            mToothFormOfWormInput = Value
        End Set
    End Property
    ''' <summary>
    ''' Held in radians, not degrees.
    ''' </summary>
    Public Property PressureAngleInput() As Double
        Get
            PressureAngleInput = mPressureAngleInput
        End Get
        Set(ByVal Value As Double)
            ' Accepted range is (0, PI/6], that is up to about 0.5236 rad or 30 degrees. The
            ' default of 20 degrees is about 0.3491 rad. Passing 20 meaning degrees is rejected,
            ' because 20 is greater than 0.5236.
            If Value > 0 And Value <= PI / 6 Then
                ' To set 25 degrees, pass 25 * PI / 180, about 0.4363, which passes the check.
                ' Exactly PI / 6 is also accepted because the upper bound is inclusive, but
                ' anything a hair above it is dropped.
                mPressureAngleInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' InitializeComponent doesn't set this field, so a new instance reports
    ''' LeadAngleDirectionLeft, the 0 member, until a caller assigns it.
    ''' </summary>
    Public Property LeadAngleDirectionInput() As WormGearAngleDirection
        Get
            LeadAngleDirectionInput = mLeadAngleDirectionInput
        End Get
        Set(ByVal Value As WormGearAngleDirection)
            mLeadAngleDirectionInput = Value
        End Set
    End Property
    Public Property MountingHoleDiameterInput() As Double
        Get
            MountingHoleDiameterInput = mMountingHoleDiameterInput
        End Get
        Set(ByVal Value As Double)
            ' Zero and negative values are ignored and the previous diameter stays.
            If Value > 0 Then mMountingHoleDiameterInput = Value
        End Set
    End Property
    Public Property WormDiametralQuotientInput() As Double
        Get
            WormDiametralQuotientInput = mWormDiametralQuotientInput
        End Get
        Set(ByVal Value As Double)
            ' Default 10. Unlike PowerInput or SpeedInput, this setter has no guard, so 0 or a
            ' negative quotient is stored as given.
            mWormDiametralQuotientInput = Value
        End Set
    End Property
    ''' <summary>
    ''' Power, torque and speed are each stored on their own. Setting one doesn't update the others,
    ''' so consistency between them is left to the caller.
    ''' </summary>
    Public Property PowerInput() As Double
        Get
            PowerInput = mPowerInput
        End Get
        Set(ByVal Value As Double)
            ' Default 1000. Zero and negative power are dropped without notice, so a failed write
            ' leaves the previous value in place, which is 1000 on a new instance.
            If Value > 0 Then
                mPowerInput = Value
            End If
        End Set
    End Property
    Public Property EfficiencyInput() As Double
        Get
            EfficiencyInput = mEfficiencyInput
        End Get
        Set(ByVal Value As Double)
            ' A fraction in (0, 1]. A percentage such as 92 is rejected, and the default is 0.92.
            If Value > 0 And Value <= 1 Then
                ' 1.0 itself is accepted because the upper bound is inclusive, while 0 and
                ' anything above 1 are rejected.
                mEfficiencyInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Angular speed. The default 1000 * 2 * PI / 60 converts 1000 rev/min to about 104.72 rad/s.
    ''' </summary>
    Public Property SpeedInput() As Double
        Get
            SpeedInput = mSpeedInput
        End Get
        Set(ByVal Value As Double)
            ' To enter 1500 rev/min, pass 1500 * 2 * PI / 60, about 157.08. Passing 1500 directly
            ' also passes this check and is stored as 1500, which at the default's scale equals
            ' about 14324 rev/min.
            If Value > 0 Then
                mSpeedInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The default torque 9.54 goes with the default power 1000 and speed 104.72: 1000 / 104.72 is
    ''' about 9.549, which is stored truncated as 9.54.
    ''' </summary>
    Public Property TorqueInput() As Double
        Get
            TorqueInput = mTorqueInput
        End Get
        Set(ByVal Value As Double)
            ' Any positive torque is accepted, whether or not it matches the stored power and
            ' speed. With power 2000 and speed 104.72, a matching torque would be about 19.10, yet
            ' 5 is stored just as readily.
            If Value > 0 Then
                mTorqueInput = Value
            End If
        End Set
    End Property
    Public Property ServiceFactorInput() As Double
        Get
            ServiceFactorInput = mServiceFactorInput
        End Get
        Set(ByVal Value As Double)
            ' Default 1. This setter is unguarded, so a service factor of 0 or a negative one is
            ' stored as given.
            mServiceFactorInput = Value
        End Set
    End Property
    Public Property RunningPeriodInput() As enumRunningPeriod
        Get
            RunningPeriodInput = mRunningPeriodInput
        End Get
        Set(ByVal Value As enumRunningPeriod)
            ' There is no guard here. Under Option Strict Off a caller can pass a plain Integer,
            ' which converts implicitly, so a value such as 2 is stored even though neither member
            ' has it.
            mRunningPeriodInput = Value
        End Set
    End Property
    Public Property AverageRunningTimeInput() As Double
        Get
            AverageRunningTimeInput = mAverageRunningTimeInput
        End Get
        Set(ByVal Value As Double)
            ' Accepted range is (0, 60]. The default is 20.
            If Value > 0 And Value <= 60 Then
                ' Both ends are tested: 60 is stored, while 60.5 and 0 are dropped and the
                ' previous value, 20 on a new instance, stays.
                mAverageRunningTimeInput = Value
            End If
        End Set
    End Property
    Public Property TotalRunningTimeInput() As Double
        Get
            TotalRunningTimeInput = mTotalRunningTimeInput
        End Get
        Set(ByVal Value As Double)
            ' Must be positive. The default is 12000.
            If Value > 0 Then
                ' No upper bound, and no relation to AverageRunningTimeInput is enforced, so any
                ' positive total is kept.
                mTotalRunningTimeInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Col1Input and Col4Input only need to be positive. Col2Input and Col3Input also guard their
    ''' product, and Col5Input is unguarded.
    ''' </summary>
    Public Property Col1Input() As Double
        Get
            Col1Input = mCol1Input
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                ' Col1Input to Col4Input start at 0, but only positive values pass their setters.
                ' Once one of them has been set, it can never be returned to 0 through its
                ' property.
                mCol1Input = Value
            End If
        End Set
    End Property
    Public Property Col2Input() As Double
        Get
            Col2Input = mCol2Input
        End Get
        Set(ByVal Value As Double)
            ' The product with the current Col3Input must stay finite. If it overflows to
            ' Infinity, Infinity < Double.MaxValue is False and the value is dropped. For example,
            ' with Col3Input at 1E+300, a Col2Input of 1E+10 is rejected. While Col3Input is still
            ' 0, any positive value passes because the product is 0.
            If Value > 0 And (Value * Col3Input < Double.MaxValue) Then
                mCol2Input = Value
            End If
        End Set
    End Property
    Public Property Col3Input() As Double
        Get
            Col3Input = mCol3Input
        End Get
        Set(ByVal Value As Double)
            ' Mirror of the Col2Input check. Whichever of the two is set second is the one tested
            ' against the other.
            If Value > 0 And (Value * Col2Input < Double.MaxValue) Then
                ' Once both values are positive, raising either one can be refused even though it
                ' would be valid alone. For example, with Col2Input at 1E+200, setting Col3Input
                ' to 1E+200 overflows the product and is dropped. Lowering Col2Input first makes
                ' room.
                mCol3Input = Value
            End If
        End Set
    End Property
    Public Property Col4Input() As Double
        Get
            Col4Input = mCol4Input
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                ' Same rule as Col1Input: positive only and no upper bound. It isn't tied to any
                ' other column by a product check.
                mCol4Input = Value
            End If
        End Set
    End Property
    Public Property Col5Input() As Double
        Get
            Col5Input = mCol5Input
        End Get
        Set(ByVal Value As Double)
            ' Unlike Col1Input to Col4Input, any value is accepted here, including zero or
            ' negative.
            mCol5Input = Value
        End Set
    End Property
    ''' <summary>
    ''' None of the outputs below gets a value at construction. Each reads 0 on a new instance,
    ''' which can't be told apart from a computed zero.
    ''' </summary>
    Public Property CenterDistanceOutput() As Double
        Get
            CenterDistanceOutput = mCenterDistanceOutput
        End Get
        Set(ByVal Value As Double)
            mCenterDistanceOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' Axial and normal modules are stored separately, and setting one never derives or adjusts the
    ''' other.
    ''' </summary>
    Public Property AxialModuleOutput() As Double
        Get
            AxialModuleOutput = mAxialModuleOutput
        End Get
        Set(ByVal Value As Double)
            mAxialModuleOutput = Value
        End Set
    End Property
    Public Property NormalModuleOutput() As Double
        Get
            NormalModuleOutput = mNormalModuleOutput
        End Get
        Set(ByVal Value As Double)
            mNormalModuleOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' Independent of RubbingSpeedOutput. The two velocity outputs are never synchronised here.
    ''' </summary>
    Public Property SlidingVelocityOutput() As Double
        Get
            SlidingVelocityOutput = mSlidingVelocityOutput
        End Get
        Set(ByVal Value As Double)
            mSlidingVelocityOutput = Value
        End Set
    End Property
    Public Property RubbingSpeedOutput() As Double
        Get
            RubbingSpeedOutput = mRubbingSpeedOutput
        End Get
        Set(ByVal Value As Double)
            mRubbingSpeedOutput = Value
        End Set
    End Property

    Public Property PowerOutput() As Double
        Get
            PowerOutput = mPowerOutput
        End Get
        Set(ByVal Value As Double)
            mPowerOutput = Value
        End Set
    End Property
    Public Property SpeedOutput() As Double
        Get
            SpeedOutput = mSpeedOutput
        End Get
        Set(ByVal Value As Double)
            mSpeedOutput = Value
        End Set
    End Property
    Public Property TorqueOutput() As Double
        Get
            TorqueOutput = mTorqueOutput
        End Get
        Set(ByVal Value As Double)
            mTorqueOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' The five force outputs, from normal through separating, are independent slots. None is
    ''' derived from another, from TorqueInput or from the stored diameters.
    ''' </summary>
    Public Property NormalForceOutput() As Double
        Get
            NormalForceOutput = mNormalForceOutput
        End Get
        Set(ByVal Value As Double)
            mNormalForceOutput = Value
        End Set
    End Property
    Public Property TangetialForceOutput() As Double
        Get
            TangetialForceOutput = mTangetialForceOutput
        End Get
        Set(ByVal Value As Double)
            mTangetialForceOutput = Value
        End Set
    End Property
    Public Property RadialForceOutput() As Double
        Get
            RadialForceOutput = mRadialForceOutput
        End Get
        Set(ByVal Value As Double)
            mRadialForceOutput = Value
        End Set
    End Property
    Public Property ThrustForceOutput() As Double
        Get
            ThrustForceOutput = mThrustForceOutput
        End Get
        Set(ByVal Value As Double)
            mThrustForceOutput = Value
        End Set
    End Property
    Public Property SeparatingForceOutput() As Double
        Get
            SeparatingForceOutput = mSeparatingForceOutput
        End Get
        Set(ByVal Value As Double)
            mSeparatingForceOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' The three factors of safety are stored exactly as given. Nothing here derives
    ''' StrengthCheckOutput from them, so the two can disagree.
    ''' </summary>
    Public Property FactorOfSafetyForPittingOutput() As Double
        Get
            FactorOfSafetyForPittingOutput = mFactorOfSafetyForPittingOutput
        End Get
        Set(ByVal Value As Double)
            mFactorOfSafetyForPittingOutput = Value
        End Set
    End Property
    Public Property FactorOfSafetyForBendingOutput() As Double
        Get
            FactorOfSafetyForBendingOutput = mFactorOfSafetyForBendingOutput
        End Get
        Set(ByVal Value As Double)
            mFactorOfSafetyForBendingOutput = Value
        End Set
    End Property
    Public Property FactorOfSafetyForDeflectionOutput() As Double
        Get
            FactorOfSafetyForDeflectionOutput = mFactorOfSafetyForDeflectionOutput
        End Get
        Set(ByVal Value As Double)
            mFactorOfSafetyForDeflectionOutput = Value
        End Set
    End Property
    Public Property StrengthCheckOutput() As WormGearStrengthChceck
        Get
            StrengthCheckOutput = mStrengthCheckOutput
        End Get
        Set(ByVal Value As WormGearStrengthChceck)
            ' Under Option Strict Off an Integer converts implicitly to this enum, so an undefined
            ' value such as 5 is stored without complaint.
            mStrengthCheckOutput = Value
        End Set
    End Property
    Public Property PitchDiameter_Worm() As Double
        Get
            PitchDiameter_Worm = mPitchDiameter_Worm
        End Get
        Set(ByVal Value As Double)
            mPitchDiameter_Worm = Value
        End Set
    End Property
    Public Property PitchDiameter_WormGear() As Double
        Get
            PitchDiameter_WormGear = mPitchDiameter_WormGear
        End Get
        Set(ByVal Value As Double)
            mPitchDiameter_WormGear = Value
        End Set
    End Property
    Public Property OutsideDiameter_Worm() As Double
        Get
            OutsideDiameter_Worm = mOutsideDiameter_Worm
        End Get
        Set(ByVal Value As Double)
            mOutsideDiameter_Worm = Value
        End Set
    End Property
    Public Property OutsideDiameter_WormGear() As Double
        Get
            OutsideDiameter_WormGear = mOutsideDiameter_WormGear
        End Get
        Set(ByVal Value As Double)
            mOutsideDiameter_WormGear = Value
        End Set
    End Property
    Public Property BaseCircleDiameter_Worm() As Double
        Get
            BaseCircleDiameter_Worm = mBaseCircleDiameter_Worm
        End Get
        Set(ByVal Value As Double)
            mBaseCircleDiameter_Worm = Value
        End Set
    End Property
    Public Property BaseCircleDiameter_WormGear() As Double
        Get
            BaseCircleDiameter_WormGear = mBaseCircleDiameter_WormGear
        End Get
        Set(ByVal Value As Double)
            mBaseCircleDiameter_WormGear = Value
        End Set
    End Property
    Public Property RootDiameter_Worm() As Double
        Get
            RootDiameter_Worm = mRootDiameter_Worm
        End Get
        Set(ByVal Value As Double)
            mRootDiameter_Worm = Value
        End Set
    End Property
    Public Property RootDiameter_WormGear() As Double
        Get
            RootDiameter_WormGear = mRootDiameter_WormGear
        End Get
        Set(ByVal Value As Double)
            mRootDiameter_WormGear = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike PressureAngleInput, no helix or lead angle setter checks a range. A value in degrees
    ''' and one in radians are both stored unchanged, so callers must agree on the unit themselves.
    ''' </summary>
    Public Property HelixAngle_Worm() As Double
        Get
            HelixAngle_Worm = mHelixAngle_Worm
        End Get
        Set(ByVal Value As Double)
            mHelixAngle_Worm = Value
        End Set
    End Property
    Public Property HelixAngle_WormGear() As Double
        Get
            HelixAngle_WormGear = mHelixAngle_WormGear
        End Get
        Set(ByVal Value As Double)
            mHelixAngle_WormGear = Value
        End Set
    End Property
    Public Property LeadAngle_Worm() As Double
        Get
            LeadAngle_Worm = mLeadAngle_Worm
        End Get
        Set(ByVal Value As Double)
            mLeadAngle_Worm = Value
        End Set
    End Property
    Public Property LeadAngle_WormGear() As Double
        Get
            LeadAngle_WormGear = mLeadAngle_WormGear
        End Get
        Set(ByVal Value As Double)
            mLeadAngle_WormGear = Value
        End Set
    End Property
    Public Property TipReliefRadius_Worm() As Double
        Get
            TipReliefRadius_Worm = mTipReliefRadius_Worm
        End Get
        Set(ByVal Value As Double)
            mTipReliefRadius_Worm = Value
        End Set
    End Property
    Public Property TipReliefRadius_WormGear() As Double
        Get
            TipReliefRadius_WormGear = mTipReliefRadius_WormGear
        End Get
        Set(ByVal Value As Double)
            mTipReliefRadius_WormGear = Value
        End Set
    End Property
    Public Property RootReliefRadius_Worm() As Double
        Get
            RootReliefRadius_Worm = mRootReliefRadius_Worm
        End Get
        Set(ByVal Value As Double)
            mRootReliefRadius_Worm = Value
        End Set
    End Property
    Public Property RootReliefRadius_WormGear() As Double
        Get
            RootReliefRadius_WormGear = mRootReliefRadius_WormGear
        End Get
        Set(ByVal Value As Double)
            mRootReliefRadius_WormGear = Value
        End Set
    End Property
    Public Property WormGearWidth_WormGear() As Double
        Get
            WormGearWidth_WormGear = mWormGearWidth_WormGear
        End Get
        Set(ByVal Value As Double)
            mWormGearWidth_WormGear = Value
        End Set
    End Property
    ''' <summary>
    ''' Axial pitch, worm length and lead are kept in separate fields. None is computed from another
    ''' when one of them is written.
    ''' </summary>
    Public Property WormAxialPitch_Worm() As Double
        Get
            WormAxialPitch_Worm = mWormAxialPitch_Worm
        End Get
        Set(ByVal Value As Double)
            mWormAxialPitch_Worm = Value
        End Set
    End Property
    Public Property LengthOfWorm_Worm() As Double
        Get
            LengthOfWorm_Worm = mLengthOfWorm_Worm
        End Get
        Set(ByVal Value As Double)
            mLengthOfWorm_Worm = Value
        End Set
    End Property
    Public Property LeadOfWorm_Worm() As Double
        Get
            LeadOfWorm_Worm = mLeadOfWorm_Worm
        End Get
        Set(ByVal Value As Double)
            mLeadOfWorm_Worm = Value
        End Set
    End Property
    Public Property AxialToothThickness_Worm() As Double
        Get
            AxialToothThickness_Worm = mAxialToothThickness_Worm
        End Get
        Set(ByVal Value As Double)
            mAxialToothThickness_Worm = Value
        End Set
    End Property
    Public Property NormalToothThickness_Worm() As Double
        Get
            NormalToothThickness_Worm = mNormalToothThickness_Worm
        End Get
        Set(ByVal Value As Double)
            mNormalToothThickness_Worm = Value
        End Set
    End Property
    ''' <summary>
    ''' A plain output slot. It isn't compared with PowerInput or PowerOutput anywhere in this
    ''' class.
    ''' </summary>
    Public Property NormalPowerRatingOutput() As Double
        Get
            NormalPowerRatingOutput = mNormalPowerRatingOutput
        End Get
        Set(ByVal Value As Double)
            mNormalPowerRatingOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' The wear and strength minimum torques are separate fields. Setting one leaves the other, and
    ''' TorqueInput, unchanged.
    ''' </summary>
    Public Property MinPermissibleTorqueForWearOutput() As Double
        Get
            MinPermissibleTorqueForWearOutput = mMinPermissibleTorqueForWearOutput
        End Get
        Set(ByVal Value As Double)
            mMinPermissibleTorqueForWearOutput = Value
        End Set
    End Property
    Public Property MinPermissibleTorqueForStrengthOutput() As Double
        Get
            MinPermissibleTorqueForStrengthOutput = mMinPermissibleTorqueForStrengthOutput
        End Get
        Set(ByVal Value As Double)
            mMinPermissibleTorqueForStrengthOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' Pairs with AllowableWormBendingStressOutput. As with the contact stress pair, nothing here
    ''' compares the two or updates StrengthCheckOutput.
    ''' </summary>
    Public Property WormBendingStressOutput() As Double
        Get
            WormBendingStressOutput = mWormBendingStressOutput
        End Get
        Set(ByVal Value As Double)
            mWormBendingStressOutput = Value
        End Set
    End Property
    Public Property AllowableWormBendingStressOutput() As Double
        Get
            AllowableWormBendingStressOutput = mAllowableWormBendingStressOutput
        End Get
        Set(ByVal Value As Double)
            mAllowableWormBendingStressOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' Pairs with AllowableWormDeflectionOutput and FactorOfSafetyForDeflectionOutput. All three
    ''' are written independently, so they need not agree with each other.
    ''' </summary>
    Public Property WormDeflectionOutput() As Double
        Get
            WormDeflectionOutput = mWormDeflectionOutput
        End Get
        Set(ByVal Value As Double)
            mWormDeflectionOutput = Value
        End Set
    End Property
    Public Property AllowableWormDeflectionOutput() As Double
        Get
            AllowableWormDeflectionOutput = mAllowableWormDeflectionOutput
        End Get
        Set(ByVal Value As Double)
            mAllowableWormDeflectionOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' Separate from EfficiencyInput and, unlike it, not limited to (0, 1]. A percentage such as 85
    ''' is stored as 85 here.
    ''' </summary>
    Public Property EfficiencyWithWormDrivingOutput() As Double
        Get
            EfficiencyWithWormDrivingOutput = mEfficiencyWithWormDrivingOutput
        End Get
        Set(ByVal Value As Double)
            mEfficiencyWithWormDrivingOutput = Value
        End Set
    End Property
    Public Property EfficiencyWithWormGearDrivingOutput() As Double
        Get
            EfficiencyWithWormGearDrivingOutput = mEfficiencyWithWormGearDrivingOutput
        End Get
        Set(ByVal Value As Double)
            mEfficiencyWithWormGearDrivingOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' The four speed factors, for wear and for strength on each of the worm and the worm gear, are
    ''' independent slots with no defaults.
    ''' </summary>
    Public Property SpeedFactorForWear_WormOutput() As Double
        Get
            SpeedFactorForWear_WormOutput = mSpeedFactorForWear_WormOutput
        End Get
        Set(ByVal Value As Double)
            mSpeedFactorForWear_WormOutput = Value
        End Set
    End Property
    Public Property SpeedFactorForWear_WormGearOutput() As Double
        Get
            SpeedFactorForWear_WormGearOutput = mSpeedFactorForWear_WormGearOutput
        End Get
        Set(ByVal Value As Double)
            mSpeedFactorForWear_WormGearOutput = Value
        End Set
    End Property
    Public Property SpeedFactorForStrength_WormOutput() As Double
        Get
            SpeedFactorForStrength_WormOutput = mSpeedFactorForStrength_WormOutput
        End Get
        Set(ByVal Value As Double)
            mSpeedFactorForStrength_WormOutput = Value
        End Set
    End Property
    Public Property SpeedFactorForStrength_WormGearOutput() As Double
        Get
            SpeedFactorForStrength_WormGearOutput = mSpeedFactorForStrength_WormGearOutput
        End Get
        Set(ByVal Value As Double)
            mSpeedFactorForStrength_WormGearOutput = Value
        End Set
    End Property
    ''' <summary>
    ''' No default. A new instance reports 0 until the zone factor is assigned.
    ''' </summary>
    Public Property ZoneFactorOutput() As Double
        Get
            ZoneFactorOutput = mZoneFactorOutput
        End Get
        Set(ByVal Value As Double)
            mZoneFactorOutput = Value
        End Set
    End Property
    Public Property CoefficientOfFrictionOutput() As Double
        Get
            CoefficientOfFrictionOutput = mCoefficientOfFrictionOutput
        End Get
        Set(ByVal Value As Double)
            mCoefficientOfFrictionOutput = Value
        End Set
    End Property
    Public Property LocationFactorForEquivalentLoadOutput() As Double
        Get
            LocationFactorForEquivalentLoadOutput = mLocationFactorForEquivalentLoadOutput
        End Get
        Set(ByVal Value As Double)
            mLocationFactorForEquivalentLoadOutput = Value
        End Set
    End Property
    Public Property TemperatureSafetyFactor() As Double
        Get
            TemperatureSafetyFactor = mTemperatureSafetyFactor
        End Get
        Set(ByVal Value As Double)
            ' Like the factor block earlier, this starts at 0 and accepts any value, including
            ' negatives.
            mTemperatureSafetyFactor = Value
        End Set
    End Property
    Public Property WormMaterial() As Short
        Get
            WormMaterial = mWormMaterial
        End Get
        Set(ByVal Value As Short)
            ' The parameter is a Short, so under Option Strict Off a caller passing an Integer
            ' outside -32768 to 32767 gets an OverflowException at the conversion, before this
            ' setter runs.
            mWormMaterial = Value
        End Set
    End Property
    Public Property WormGearMaterial() As Short
        Get
            WormGearMaterial = mWormGearMaterial
        End Get
        Set(ByVal Value As Short)
            mWormGearMaterial = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 270. It isn't adjusted when WormMaterial or WormGearMaterial changes, because
    ''' the three are set independently.
    ''' </summary>
    Public Property UltimateTensileStrength() As Double
        Get
            UltimateTensileStrength = mUltimateTensileStrength
        End Get
        Set(ByVal Value As Double)
            mUltimateTensileStrength = Value
        End Set
    End Property
    Public Property BendingStressFactorSB1() As Double
        Get
            BendingStressFactorSB1 = mBendingStressFactorSB1
        End Get
        Set(ByVal Value As Double)
            ' SB1 and SB2 hold values at the same time, and the class doesn't choose between them.
            ' SC1 and SC2 below behave the same way.
            mBendingStressFactorSB1 = Value
        End Set
    End Property
    Public Property BendingStressFactorSB2() As Double
        Get
            BendingStressFactorSB2 = mBendingStressFactorSB2
        End Get
        Set(ByVal Value As Double)
            mBendingStressFactorSB2 = Value
        End Set
    End Property
    Public Property SurfaceStressFactorSC1() As Double
        Get
            SurfaceStressFactorSC1 = mSurfaceStressFactorSC1
        End Get
        Set(ByVal Value As Double)
            mSurfaceStressFactorSC1 = Value
        End Set
    End Property
    Public Property SurfaceStressFactorSC2() As Double
        Get
            SurfaceStressFactorSC2 = mSurfaceStressFactorSC2
        End Get
        Set(ByVal Value As Double)
            mSurfaceStressFactorSC2 = Value
        End Set
    End Property
    ''' <summary>
    ''' VB runs field initializers before the constructor body. InitializeComponent then assigns new
    ''' instances to both fields, so those are the ones the class keeps.
    ''' </summary>
    Private mGuide As New SEERWormGearGuide
    Private mUOM As New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
    ''' <summary>
    ''' The guide is a class instance, so the object passed in is shared with the caller, not
    ''' copied. Later changes through either reference show in both. The setter stores whatever it
    ''' receives, including Nothing.
    ''' </summary>
    Public Property Guide() As SEERWormGearGuide
        Get
            Guide = mGuide
        End Get
        Set(ByVal Value As SEERWormGearGuide)
            ' Replacing the guide drops the choices InitializeComponent made on the old one, such
            ' as FindModule, BasedOnWormDiametralQuotient, FindPower, the Worm driver and splash
            ' lubrication. From then on the class holds whatever settings the new object carries.
            mGuide = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only. Only InitializeComponent replaces this instance, and only after that does it load
    ''' the active document's units into it.
    ''' </summary>
    Public ReadOnly Property UOM() As SEERCommon.SEERUnitOfMeasureClass
        Get
            ' Returns the instance held in mUOM, which GetActiveDocumentUOM filled during
            ' construction. The getter doesn't reload it, so units changed in the document after
            ' construction are not picked up here.
            UOM = mUOM
        End Get
    End Property
    ''' <summary>
    ''' Every default comes from InitializeComponent. Those defaults are written straight to the
    ''' fields, bypassing the setter guards, so the span and pitch point distance there can be
    ''' assigned in any order. The defaults satisfy the guards anyway: 0.09 &lt; 0.2, and 20 degrees
    ''' is within PI/6.
    ''' </summary>
    Public Sub New()


        'Initialize values
        InitializeComponent()
        '
        'This method is ran as the SEERWormGear class is constructed.
        '
    End Sub
    Private Sub InitializeComponent()
        mGuide = New SEERWormGearGuide
        mGuide.GeometricalParameters = SEERWormGearGuide.WormGearGeometricalParameters.FindModule
        mGuide.DesignMethod = SEERWormGearGuide.WormGearDesignMethod.BasedOnWormDiametralQuotient
        mGuide.Load = SEERWormGearGuide.WormGearLoad.FindPower
        mGuide.Driver = SEERWormGearGuide.WormGearDriver.Worm
        mGuide.OilCooling = SEERWormGearGuide.WormGearCooling.Checked
        mGuide.WithFan = SEERWormGearGuide.WormGearCooling.Checked
        mGuide.Lubrication = SEERWormGearGuide.WormGearLubrication.SplashLubrication
        mUOM = New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
        mUOM.GetActiveDocumentUOM()
        mWormMaterial = 6
        mWormGearMaterial = 1
        mSurfaceStressFactorSC1 = 15.2 'All cast iron and non phosphoretic bronze alloys
        mSurfaceStressFactorSC2 = 9.2  'Phosphoretic bronze alloys (Chill cast and sand cast)
        mBendingStressFactorSB1 = 173 'All cast iron and non phosphoretic bronze alloys (N/mm^2)
        mBendingStressFactorSB2 = 70  'Phosphoretic bronze alloys (Chill cast and sand cast) (N/mm^2)
        mUltimateTensileStrength = 270  'Cast iron (N/mm^2)
        'initialize material variables
        materialCombinatioID = "1B"
        materialFactor_Y = 1
        materialFactor_K3 = 1
        materialFactor_Yw = 1
        materialE_red = 150622
        materialContactStress = 520
        materialBendingStress = 100
        'Initialize values
        mPressureAngleInput = 20 * PI / 180
        mMountingHoleDiameterInput = 0.03
        mEfficiencyInput = 0.92
        mWormDiametralQuotientInput = 10
        mTransmissionRatioInput = 20
        mPowerInput = 1000
        mTorqueInput = 9.54
        mSpeedInput = 1000 * 2 * PI / 60
        mServiceFactorInput = 1
        mRunningPeriodInput = enumRunningPeriod.Intermittent '0=intermittent; 1=continuous
        mAverageRunningTimeInput = 20
        mTotalRunningTimeInput = 12000
        mBearingSpan = 0.2
        mPitchPointDistanceFromSupport = 0.09
        '
        'This method is ran as the SEERWormGear class is constructed.
        '
    End Sub
End Class
End Namespace
