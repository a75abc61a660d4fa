Imports System.Math
Imports SEERCommon
Namespace SpurGear
''' <summary>
''' Holds the inputs and results of one gear pair. Input setters check a range and silently ignore
''' anything outside it: no exception is raised and the old value stays, so a caller has to read the
''' property back to know whether a value was taken. DesiredGearRatio, for example, accepts only 1
''' to 100 inclusive. Result and factor setters have no check and store whatever they are given.
''' </summary>
Friend Class SEERSpurGear
    '=- Private Variables -=
    Private mUOM As SEERUnitOfMeasureClass
    Private mGuide As SEERSpurGuide
    Private mDesiredGearRatio As Double
    Private mPressureAngle As Double
    Private mHelixAngle As Double
    Private mModule As Double
    Private mCentreDistance As Double
    Private mDirection As gearDirection
    Private mRootFillet As Double
    Private mTotalUnitCorrection As Double
    Private mGearAccuracy As Short
    Private mApplicationFactor As Double
    Private mMountingConstant As Double
    Private mDurability As Double
    Private mToothRootSurfaceFactor As Double
    Private mAdvancedRoughnessFactor As Double
    ''' <summary>
    ''' Teeth inputs are whole numbers held as Long, while the matching result fields further down
    ''' are Double.
    ''' </summary>
    Private mNumberOfTeethP As Long
    Private mNumberOfTeethG As Long
    Private mFaceWidthP As Double
    Private mFaceWidthG As Double
    Private mUnitCorrectionP As Double
    Private mUnitCorrectionG As Double
    Private mPowerP As Double
    Private mPowerG As Double
    Private mSpeedP As Double
    Private mSpeedG As Double
    Private mTorqueP As Double
    Private mTorqueG As Double
    Private mEffeciencyP As Double
    Private mAdvancedSizeFactorContactP As Double
    Private mAdvancedSizeFactorContactG As Double
    Private mAdvancedSizeFactorBendingP As Double
    Private mAdvancedSizeFactorBendingG As Double

    Private mMountingHoleDiameterP As Double
    Private mMountingHoleDiameterG As Double
    Private mActualGearRatioP As Double
    Private mActualGearRatioG As Double
    Private mNumberOfTeethResultP As Double
    Private mNumberOfTeethResultG As Double
    Private mModuleResultP As Double
    Private mFaceWidthResultP As Double
    Private mFaceWidthResultG As Double
    Private mFaceWidthRatioP As Double
    Private mFaceWidthRatioG As Double
    Private mUnitCorrectionResultP As Double
    Private mUnitCorrectionResultG As Double
    Private mTotalUnitCorrectionResultP As Double
    Private mContactRatioP As Double
    Private mTanPressureAngleP As Double
    Private mOperatingPressureAngleP As Double
    Private mTanOperatingPressureAngleP As Double
    Private mBaseHelixAngleP As Double
    Private mProductCenterDistanceP As Double
    Private mTanModuleP As Double
    Private mCircularPitchP As Double
    Private mTanCircularPitchP As Double
    Private mBaseCircularPitchP As Double

    Private mPowerResultP As Double
    Private mPowerResultG As Double
    Private mSpeedResultP As Double
    Private mSpeedResultG As Double
    Private mTorqueResultP As Double
    Private mTorqueResultG As Double
    Private mRootFilletResultP As Double
    Private mHelixAngleResult As Double
    Private mAllowableBendingLoadP As Double
    Private mAllowableBendingLoadG As Double
    Private mSafetyFactorBendingP As Double
    Private mSafetyFactorBendingG As Double
    Private mAllowablePittingLoadP As Double
    Private mAllowablePittingLoadG As Double
    Private mSafetyFactorPittingP As Double
    Private mSafetyFactorPittingG As Double
    Private mBendingStress1Result As Double
    Private mBendingStress2Result As Double
    Private mContactStress1Result As Double
    Private mContactStress2Result As Double
    Private mStrengthCheck As Boolean
    Private mTangentialForce As Double
    Private mRadialForce As Double
    Private mAxialForce As Double
    Private mNormalForce As Double
    Private mCircumferentialVelocity As Double
    Private mResonanceSpeed As Double
    Private mBaseDiameterP As Double
    Private mBaseDiameterG As Double
    Private mOutsideDiameterP As Double
    Private mOutsideDiameterG As Double
    Private mPitchDiameterP As Double
    Private mPitchDiameterG As Double
    Private mRootDiameterP As Double
    Private mRootDiameterG As Double
    Private mWorkPitchDiameterP As Double
    Private mWorkPitchDiameterG As Double
    Private mChordalThicknessP As Double
    Private mChordalThicknessG As Double
    Private mChordalThicknessHeightP As Double
    Private mChordalThicknessHeightG As Double
    Private mChordalDimensionP As Double
    Private mChordalDimensionG As Double
    Private mToothThicknessP As Double
    Private mToothThicknessG As Double
    Private mContactStress1 As Double
    Private mContactStress2 As Double
    Private mBendingStress1 As Double
    Private mBendingStress2 As Double
    ''' <summary>
    ''' These six are public fields alongside their properties; writing a field directly skips the
    ''' greater-than-zero check in PitchOfBearingP, MoveFromShaftCenterP, MediumShaftDiaP and their
    ''' G counterparts.
    ''' </summary>
    Public mPitchOfBearingP As Double
    Public mPitchOfBearingG As Double
    Public mMoveFromShaftCenterP As Double
    Public mMoveFromShaftCenterG As Double
    Public mMediumShaftDiaP As Double
    Public mMediumShaftDiaG As Double
    Private mDynaFactorP As Double
    Private mDynaFactorG As Double
    Private mFaceLoadFactorP As Double
    Private mFaceLoadFactorG As Double
    Private mTransverseLoadFactorP As Double
    Private mTransverseLoadFactorG As Double
    Private mElasticityFactor As Double
    Private mZoneFactor As Double
    Private mContactRatioFactorCotact As Double
    Private mLubricantFactor As Double
    Private mVelocityFactor As Double
    Private mHelixAngleFactorContact As Double
    Private mWorkHardenFactor As Double
    Private mLifeFactorContactP As Double
    Private mLifeFactorContactG As Double
    Private mFormFactorP As Double
    Private mFormFactorG As Double
    Private mStressCorrectFactorP As Double
    Private mStressCorrectFactorG As Double
    Private mHelixAngleFactorBending As Double
    Private mContactRatioFactorBending As Double
    Private mLifeFactorBendingP As Double
    Private mLifeFactorBendingG As Double
    Private mNotchFactorP As Double
    Private mNotchFactorG As Double
    Private mLmtDeviationHelixAngle As Double
    Private mLmtDeviationHelixAngleFx As Double
    Private mLmtDeviationHelixAngleFy As Double
    Private mCircumRunOutP As Double
    Private mCircumRunOutG As Double
    Private mLmtDeviationAxialPitchP As Double
    Private mLmtDeviationAxialPitchG As Double
    Private mLmtDeviationBasicPitchP As Double
    Private mLmtDeviationBasicPitchG As Double
    Private mBacklashCal As Boolean
    Private mTeethType As Short
    Private mLastCommandLoad As Boolean
    Private mPinionZm1 As Double
    Private mPinionZm2 As Double
    Private mGearZm1 As Double
    Private mGearZm2 As Double
    Private mPinionSm1 As Double
    Private mPinionSm2 As Double
    Private mGearSm1 As Double
    Private mGearSm2 As Double

    Private mNCTH1 As Double
    Private mTNOESG1 As Double
    Private mHOTAOPC1 As Double
    Private mChordaT1 As Double
    Private mChordalAddendum1 As Double

    Private mNCTH2 As Double
    Private mTNOESG2 As Double
    Private mHOTAOPC2 As Double
    Private mChordaT2 As Double
    Private mChordalAddendum2 As Double

    Private mCDUpperTol As Double
    Private mCDLowerTol As Double

    Private mPinionUpperTol As Double
    Private mPinionLowerTol As Double


    Private mGearUpperTol As Double
    Private mGearLowerTol As Double
    Private mMinimumBcklsCircular As Double
    Private mMaximumBcklsCircular As Double
    Private mMinimumBcklsNormal As Double
    Private mMaximumBcklsNormal As Double

    ''' <summary>
    ''' Sets each input to a default that lies inside the range its setter accepts, and creates a
    ''' fresh unit-of-measure object. The fields are written directly, so no setter check runs here.
    ''' Results and factors not named in this routine keep the Double default of 0, so they read as
    ''' 0 until something writes them.
    ''' </summary>
    Private Sub Initialize()
        ' Purpose: Initializes class variables to valid defaults
        mUOM = New SEERUnitOfMeasureClass("DTSEERV19")
        ' Initialize writes members of mGuide, so New assigns mGuide before calling it. If the two
        ' calls in New were swapped, these settings would not survive.
        mGuide.GearType = SEERSpurGuide.SpurGearType.ExternalGear
        mGuide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.TeethAndModule
        mGuide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Advanced
        mGuide.ReachingCenterDistance = SEERSpurGuide.SpurReachingCenterDistance.TeethCorrection
        mGuide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindTorque
        mGuide.DistributionCorrection = SEERSpurGuide.SpurDistributionCorrection.InGearRatio
        ' StrengthCheck has not been assigned yet at this point, so it is still False and the
        ' conversion yields the enum member whose value is 0. Visual Basic converts True to -1, so
        ' a True default for mStrengthCheck would change what this line produces.
        mGuide.StrengthCalculation2 = CType(StrengthCheck, SEERSpurGuide.SpurStrengthCalculation2)
        mGuide.FaceWidthValues = SEERSpurGuide.SpurFaceWidthValues.UserValues
        mGuide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.No
        mGuide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.No

        mDesiredGearRatio = 1.0
        ' Angles are held in radians, as the 10 * PI / 180 bound in the PressureAngle setter
        ' shows; 0.349065850398866 is 20 * PI / 180.
        mPressureAngle = 0.349065850398866
        mHelixAngle = 0
        ' With 30 teeth on each side and no helix, a module of 3/1000 gives 3/1000 * (30 + 30) / 2
        ' = 90/1000, which equals the default centre distance set on the next line.
        mModule = 3 / 1000
        mCentreDistance = 90 / 1000
        mDirection = gearDirection.gearLeft
        mRootFillet = 0.2 / 1000
        mTotalUnitCorrection = 0
        mApplicationFactor = 1.2
        mMountingConstant = 1.2
        mDurability = 10000.0
        mToothRootSurfaceFactor = 1.0
        mMountingHoleDiameterP = 20 / 1000
        mMountingHoleDiameterG = 20 / 1000
        mAdvancedRoughnessFactor = 1
        mAdvancedSizeFactorBendingP = 1
        mAdvancedSizeFactorBendingG = 1
        mAdvancedSizeFactorContactP = 1
        mAdvancedSizeFactorContactG = 1
        mDirection = gearDirection.gearLeft

        mFaceWidthP = 30 / 1000
        mFaceWidthG = 30 / 1000
        mUnitCorrectionP = 0
        mUnitCorrectionG = 0
        mPowerP = 1000
        mPowerG = 1000
        ' 104.71975511965977 is 1000 * 2 * PI / 60, the angular speed of 1000 revolutions per
        ' minute expressed in radians per second.
        mSpeedP = 104.71975511965977
        mSpeedG = 104.71975511965977
        ' 9.54 is close to mPowerP / mSpeedP = 1000 / 104.72, about 9.549, so the default power,
        ' speed and torque agree with one another to within rounding.
        mTorqueP = 9.54
        mTorqueG = 9.54
        mEffeciencyP = 0.92
        mContactStress1 = 1140
        mContactStress2 = 1140
        mBendingStress1 = 605
        mBendingStress2 = 390
        mGearAccuracy = 1
        mNumberOfTeethP = 30
        mNumberOfTeethG = 30
        mPitchOfBearingP = 80 / 1000
        mPitchOfBearingG = 80 / 1000
        mMoveFromShaftCenterP = 8 / 1000
        mMoveFromShaftCenterG = 8 / 1000
        mMediumShaftDiaP = 25 / 1000
        mMediumShaftDiaG = 25 / 1000
        ' This second assignment is the one that stands: a new instance starts with a mounting
        ' constant of 0.8, not the 1.2 set earlier in this routine.
        mMountingConstant = 0.8
        mBacklashCal = False


        ' These tolerance pairs are stored as given; nothing in this class keeps an upper value at
        ' or above its lower one. The defaults do: 20/1000 over -20/1000, -25/1000 over -50/1000
        ' and -35/1000 over -70/1000.
        mCDUpperTol = 20 / 1000
        mCDLowerTol = -20 / 1000
        mPinionUpperTol = -25 / 1000
        mPinionLowerTol = -50 / 1000
        mGearUpperTol = -35 / 1000
        mGearLowerTol = -70 / 1000
        ' Unlike the tolerances above, these backlash defaults are plain figures and are not
        ' divided by 1000.
        mMinimumBcklsCircular = 0.04544
        mMaximumBcklsCircular = 0.134558
        mMinimumBcklsNormal = 0.0427
        mMaximumBcklsNormal = 0.1264439

    End Sub

    Public Sub New()
        ' Purpose: Initializes a new instance of the SEERSpurGear Class
        mGuide = New SEERSpurGuide
        ' Must come after the guide is created above, because Initialize sets the guide's members.
        Initialize()
    End Sub
    '=- Property Procedures -=

    Public Property DesiredGearRatio() As Double
        Get
            ' Purpose: Returns the armature product desired gear ratio value
            Return mDesiredGearRatio
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the armature product desired gear ratio value
            If Value >= 1 And Value <= 100 Then mDesiredGearRatio = Value
        End Set
    End Property
    ''' <summary>
    ''' The P teeth count must be at least 12, while the G count only has to be positive; lower
    ''' values are dropped without notice and the previous count stays.
    ''' </summary>
    Public Property NumberOfTeethP() As Long
        Get
            ' Purpose: Returns the armature product number of teeth value
            Return mNumberOfTeethP
        End Get
        Set(ByVal Value As Long)
            ' Purpose: Sets the armature product number of teeth value
            If Value >= 12 Then mNumberOfTeethP = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts any positive count, so it can fall below the 12 that NumberOfTeethP requires.
    ''' </summary>
    Public Property NumberOfTeethG() As Long
        Get
            ' Purpose: Returns the armature product number of teeth value
            Return mNumberOfTeethG
        End Get
        Set(ByVal Value As Long)
            ' Purpose: Sets the armature product number of teeth value
            If Value > 0 Then mNumberOfTeethG = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts 10 * PI / 180, about 0.1745, up to 0.523598950131224, which lies just above PI / 6
    ''' (0.5235987756), so exactly 30 degrees passes. The bounds are inclusive.
    ''' </summary>
    Public Property PressureAngle() As Double
        Get
            ' Purpose: Returns the product pressure angle value
            Return mPressureAngle
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the product pressure angle value
            If Value >= 10 * PI / 180 And Value <= 0.523598950131224 Then mPressureAngle = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero is allowed and is the default; the upper bound is the same one the pressure angle uses.
    ''' </summary>
    Public Property HelixAngle() As Double
        Get
            ' Purpose: Returns the product helix angle value
            Return mHelixAngle
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the product helix angle value
            If Value >= 0 And Value <= 0.523598950131224 Then mHelixAngle = Value
        End Set
    End Property
    ''' <summary>
    ''' Any positive module is kept; zero, negative values and NaN fail the test and are ignored.
    ''' </summary>
    Public Property Module_Renamed() As Double
        Get
            ' Purpose: Returns the product module value
            Return mModule
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the product  module value
            If Value > 0 Then mModule = Value
        End Set
    End Property
    ''' <summary>
    ''' Only positivity is checked; the value is not compared with the teeth counts and module here.
    ''' </summary>
    Public Property CentreDistance() As Double
        Get
            ' Purpose: Returns the armature product centre distance value
            Return mCentreDistance
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the armature product centre distance value
            If Value > 0 Then mCentreDistance = Value
        End Set
    End Property
    ''' <summary>
    ''' No check is made, so any Integer value converted to gearDirection is stored as it is.
    ''' </summary>
    Public Property Direction() As gearDirection
        Get
            ' Purpose: Returns the product gear direction type
            Return mDirection
        End Get
        Set(ByVal Value As gearDirection)
            mDirection = Value
            ' Sets the product gear direction value
        End Set
    End Property
    ''' <summary>
    ''' Zero is rejected, so a root fillet cannot be set to nothing through this property.
    ''' </summary>
    Public Property RootFillet() As Double
        Get
            ' Purpose: Returns the product root fillet value
            Return mRootFillet
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then mRootFillet = Value
            ' Purpose: Sets the product root fillet value
        End Set
    End Property
    Public Property FaceWidthP() As Double
        Get
            ' Purpose: Returns the product face width value
            Return mFaceWidthP
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then mFaceWidthP = Value
            ' Purpose: Sets the product face width value
        End Set
    End Property
    Public Property FaceWidthG() As Double
        Get
            ' Purpose: Returns the product face width value
            Return mFaceWidthG
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then mFaceWidthG = Value
            ' Purpose: Sets the product face width value
        End Set
    End Property
    ''' <summary>
    ''' Works together with UnitCorrectionG and TotalUnitCorrection; see the setter body for how
    ''' each of the three moves the others.
    ''' </summary>
    Public Property UnitCorrectionP() As Double
        Get
            ' Purpose: Returns the product precise value
            Return mUnitCorrectionP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the product precise value
            If Value >= -1 And Value <= 1 Then
                ' Setting the P correction keeps the total fixed and moves the G correction to
                ' make up the difference, so a value is taken only if the G value it implies,
                ' total minus Value, also lies in -1 to 1. With a total of 0.5, Value 0.8 gives G
                ' = -0.3 and is accepted; Value -0.6 would need G = 1.1 and is silently dropped.
                If mTotalUnitCorrection - Value <= 1 And mTotalUnitCorrection - Value >= -1 Then
                    ' P and G are written together so that mUnitCorrectionG = mTotalUnitCorrection
                    ' - mUnitCorrectionP holds after every accepted change; the defaults of 0, 0
                    ' and 0 satisfy it from the start.
                    mUnitCorrectionP = Value
                    ' G is always derived here, never checked again, because the test above has
                    ' already placed it in -1 to 1.
                    mUnitCorrectionG = mTotalUnitCorrection - mUnitCorrectionP
                End If
            End If
        End Set
    End Property
    Public Property UnitCorrectionG() As Double
        Get
            ' Purpose: Returns the product precise value
            Return mUnitCorrectionG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the product precise value
            If Value >= -1 And Value <= 1 Then
                ' Setting the G correction keeps P fixed and moves the total instead, so the check
                ' is on the new total P + Value, which must stay in 0 to 1.5, the same range
                ' TotalUnitCorrection enforces. With P = 0.3, Value 0.6 gives a total of 0.9;
                ' Value -0.5 would give -0.2 and is ignored.
                If Value + mUnitCorrectionP <= 1.5 And Value + mUnitCorrectionP >= 0 Then

                    mUnitCorrectionG = Value
                    ' The total is rebuilt from the two stored parts rather than taken from the
                    ' caller, so the three values stay consistent with one another.
                    mTotalUnitCorrection = mUnitCorrectionG + mUnitCorrectionP
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The total must lie in 0 to 1.5 inclusive, and the G value it implies must lie in -1 to 1.
    ''' </summary>
    Public Property TotalUnitCorrection() As Double
        Get
            ' Purpose: Returns the product TotalUnitCorrection value
            Return mTotalUnitCorrection
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the product TotalUnitCorrection value
            If Value >= 0 And Value <= 1.5 Then
                ' Setting the total keeps P fixed and moves G, so the derived G, Value minus P,
                ' must land in -1 to 1. With P = 0.3, a total of 1.5 would need G = 1.2 and is
                ' rejected even though 1.5 is itself in range, while a total of 1.2 gives G = 0.9.
                If Value - mUnitCorrectionP <= 1 And Value - mUnitCorrectionP >= -1 Then
                    mTotalUnitCorrection = Value
                    ' Only G moves here; P keeps whatever was last accepted for it.
                    mUnitCorrectionG = Value - mUnitCorrectionP
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A comparison with NaN is False, so NaN is ignored here; positive infinity still passes the
    ''' test.
    ''' </summary>
    Public Property PowerP() As Double
        Get
            ' Purpose: Returns the power value
            Return mPowerP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the power value
            If Value > 0 Then mPowerP = Value
        End Set
    End Property
    Public Property PowerG() As Double
        Get
            ' Purpose: Returns the power value
            Return mPowerG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the power value
            If Value > 0 Then mPowerG = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero is rejected and 1 is accepted, so the stored efficiency always lies above 0 and at most
    ''' 1.
    ''' </summary>
    Public Property EffeciencyP() As Double
        Get
            ' Purpose: Returns the effeciency value
            Return mEffeciencyP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the effeciency value
            If Value > 0 And Value <= 1 Then mEffeciencyP = Value
        End Set
    End Property
    ''' <summary>
    ''' Only this value changes; the matching power and torque are not recomputed when a speed is
    ''' set.
    ''' </summary>
    Public Property SpeedP() As Double
        Get
            ' Purpose: Returns the speed value
            Return mSpeedP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the speed value
            If Value > 0 Then mSpeedP = Value
        End Set
    End Property
    Public Property SpeedG() As Double
        Get
            ' Purpose: Returns the speed value
            Return mSpeedG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the speed value
            If Value > 0 Then mSpeedG = Value
        End Set
    End Property
    Public Property TorqueP() As Double
        Get
            ' Purpose: Returns the torque value
            Return mTorqueP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the torque value
            If Value > 0 Then mTorqueP = Value
        End Set
    End Property
    Public Property TorqueG() As Double
        Get
            ' Purpose: Returns the torque value
            Return mTorqueG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the torque value
            If Value > 0 Then mTorqueG = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts 1 to 12 inclusive; 0 and 13 are ignored, and the default set by Initialize is 1.
    ''' </summary>
    Public Property GearAccuracy() As Short
        Get
            ' Purpose: Returns the gears accuracy level (1-12)
            Return mGearAccuracy
        End Get
        Set(ByVal Value As Short)
            ' Purpose: Sets the gears accuracy level (1-12)
            If Value > 0 And Value <= 12 Then mGearAccuracy = Value
        End Set
    End Property
    Public Property ApplicationFactor() As Double
        Get
            ' Purpose: Returns the gears application factor value
            Return mApplicationFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the gears application factor value
            If Value > 0 Then mApplicationFactor = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored without any range check, unlike most inputs in this class; the value Initialize
    ''' leaves is 0.8.
    ''' </summary>
    Public Property MountingConstant() As Double
        Get
            ' Purpose: Returns the gears mounting constant
            Return mMountingConstant
        End Get
        Set(ByVal Value As Double)
            mMountingConstant = Value
            ' Purpose: Sets the gears mounting constant
        End Set
    End Property
    Public Property Durability() As Double
        Get
            ' Purpose: Returns the gears estiamted durability
            Return mDurability
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the gears estiamted durability
            If Value > 0 Then mDurability = Value
        End Set
    End Property
    ''' <summary>
    ''' Inclusive range 0.7 to 1; the default is 1, the top of the range.
    ''' </summary>
    Public Property ToothRootSurfaceFactor() As Double
        Get
            ' Purpose: Returns the Tooth Root Surface Factor Z fs
            Return mToothRootSurfaceFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Tooth Root Surface Factor Z fs
            If Value >= 0.7 And Value <= 1 Then mToothRootSurfaceFactor = Value
        End Set
    End Property
    Public Property TanPressureAngleP() As Double
        Get
            ' Purpose: Returns the value of the shaft tangential pressure adle
            Return mTanPressureAngleP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the shaft tangential pressure angle
            mTanPressureAngleP = Value
        End Set
    End Property
    Public Property OperatingPressureAngleP() As Double
        Get
            ' Purpose: Returns the value of the shaft operating pressure angle
            Return mOperatingPressureAngleP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the shaft operating pressure angle
            mOperatingPressureAngleP = Value
        End Set
    End Property
    Public Property TanOperatingPressureAngleP() As Double
        Get
            ' Purpose: Returns the value of the shaft tangential operating pressure angle
            Return mTanOperatingPressureAngleP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the shaft tangential operating pressure angle
            mTanOperatingPressureAngleP = Value
        End Set
    End Property
    Public Property BaseHelixAngleP() As Double
        Get
            ' Purpose: Returns the value of the base helix angle
            Return mBaseHelixAngleP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the base helix angle
            mBaseHelixAngleP = Value
        End Set
    End Property
    Public Property ProductCenterDistanceP() As Double
        Get
            ' Purpose: Returns the value of the shaft Product Center Distance
            Return mProductCenterDistanceP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the shaft Product Center Distance
            mProductCenterDistanceP = Value
        End Set
    End Property
    Public Property TanModuleP() As Double
        Get
            ' Purpose: Returns the value of the tangent module
            Return mTanModuleP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the tangent module
            mTanModuleP = Value
        End Set
    End Property
    Public Property CircularPitchP() As Double
        Get
            ' Purpose: Returns the value of the Circular pitch
            Return mCircularPitchP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the Circular pitch
            mCircularPitchP = Value
        End Set
    End Property
    Public Property TanCircularPitchP() As Double
        Get
            ' Purpose: Returns the value of the tangent Circular pitch
            Return mTanCircularPitchP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the tangent Circular pitch
            mTanCircularPitchP = Value
        End Set
    End Property
    Public Property BaseCircularPitchP() As Double
        Get
            ' Purpose: Returns the value of the Base Circular pitch 
            Return mBaseCircularPitchP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets value of the Base Circular pitch 
            mBaseCircularPitchP = Value
        End Set
    End Property
    Public Property ContactRatioP() As Double
        Get
            ' Purpose: Returns the value of the contact ratio
            Return mContactRatioP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the Contact Ratio
            mContactRatioP = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the other result properties, this setter stores any value, including zero, negative
    ''' values and NaN.
    ''' </summary>
    Public Property ActualGearRatioP() As Double
        Get
            ' Purpose: Returns the value of the actual gear ratio
            Return mActualGearRatioP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the actual gear ratio
            mActualGearRatioP = Value
        End Set
    End Property
    Public Property ActualGearRatioG() As Double
        Get
            ' Purpose: Returns the value of the actual gear ratio
            Return mActualGearRatioG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the actual gear ratio
            mActualGearRatioG = Value
        End Set
    End Property
    Public Property NumberOfTeethResultP() As Double
        Get
            ' Purpose: Returns the value of the number of teeth
            Return mNumberOfTeethResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the number of teeth
            mNumberOfTeethResultP = Value
        End Set
    End Property
    Public Property NumberOfTeethResultG() As Double
        Get
            ' Purpose: Returns the value of the number of teeth
            Return mNumberOfTeethResultG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the number of teeth
            mNumberOfTeethResultG = Value
        End Set
    End Property
    Public Property ModuleResultP() As Double
        Get
            ' Purpose: Returns the value of the module
            Return mModuleResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the module
            mModuleResultP = Value
        End Set
    End Property
    Public Property PowerResultP() As Double
        Get
            ' Purpose: Returns the value of the power
            Return mPowerResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the power
            mPowerResultP = Value
        End Set
    End Property
    Public Property PowerResultG() As Double
        Get
            ' Purpose: Returns the value of the power
            Return mPowerResultG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the power
            mPowerResultG = Value
        End Set
    End Property
    Public Property SpeedResultP() As Double
        Get
            ' Purpose: Returns the value of the speed
            Return mSpeedResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the speed
            mSpeedResultP = Value
        End Set
    End Property
    Public Property SpeedResultG() As Double
        Get
            ' Purpose: Returns the value of the speed
            Return mSpeedResultG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the speed
            mSpeedResultG = Value
        End Set
    End Property
    Public Property TorqueResultP() As Double
        Get
            ' Purpose: Returns the value of the torque
            Return mTorqueResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the torque
            mTorqueResultP = Value
        End Set
    End Property
    Public Property TorqueResultG() As Double
        Get
            ' Purpose: Returns the value of the torque
            Return mTorqueResultG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the torque
            mTorqueResultG = Value
        End Set
    End Property
    Public Property RootFilletResultP() As Double
        Get
            ' Purpose: Returns the value of the root fillet
            Return mRootFilletResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the root fillet
            mRootFilletResultP = Value
        End Set
    End Property
    Public Property HelixAngleResult() As Double
        Get
            ' Purpose: Returns the value of the helix angle
            Return mHelixAngleResult
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the helix angle
            mHelixAngleResult = Value
        End Set
    End Property
    Public Property FaceWidthResultP() As Double
        Get
            ' Purpose: Returns the value of the face width
            Return mFaceWidthResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose:Sets the value of the face width
            mFaceWidthResultP = Value
        End Set
    End Property
    Public Property FaceWidthResultG() As Double
        Get
            ' Purpose: Returns the value of the face width
            Return mFaceWidthResultG
        End Get
        Set(ByVal Value As Double)
            ' Purpose:Sets the value of the face width
            mFaceWidthResultG = Value
        End Set
    End Property
    Public Property UnitCorrectionResultP() As Double
        Get
            ' Purpose: Returns the value of the unit correction
            Return mUnitCorrectionResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose:Sets the value of the unit correction
            mUnitCorrectionResultP = Value
        End Set
    End Property
    Public Property UnitCorrectionResultG() As Double
        Get
            ' Purpose: Returns the value of the unit correction
            Return mUnitCorrectionResultG
        End Get
        Set(ByVal Value As Double)
            ' Purpose:Sets the value of the unit correction
            mUnitCorrectionResultG = Value
        End Set
    End Property
    Public Property TotalUnitCorrectionResultP() As Double
        Get
            ' Purpose: Returns the value of the total unit correction
            Return mTotalUnitCorrectionResultP
        End Get
        Set(ByVal Value As Double)
            ' Purpose:Sets the value of the total unit correction
            mTotalUnitCorrectionResultP = Value
        End Set
    End Property
    ''' <summary>
    ''' Allowable loads and safety factors read 0 until a value is stored, since Initialize does not
    ''' set them.
    ''' </summary>
    Public Property AllowableBendingLoadP() As Double
        Get
            ' Purpose: Returns the value of the allowable bending load
            Return mAllowableBendingLoadP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the allowable bending load
            mAllowableBendingLoadP = Value
        End Set
    End Property
    Public Property AllowableBendingLoadG() As Double
        Get
            ' Purpose: Returns the value of the allowable bending load
            Return mAllowableBendingLoadG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the allowable bending load
            mAllowableBendingLoadG = Value
        End Set
    End Property
    Public Property SafetyFactorBendingP() As Double
        Get
            ' Purpose: Returns the value of the safety factor bending
            Return mSafetyFactorBendingP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the safety factor bending
            mSafetyFactorBendingP = Value
        End Set
    End Property
    Public Property SafetyFactorBendingG() As Double
        Get
            ' Purpose: Returns the value of the safety factor bending
            Return mSafetyFactorBendingG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the safety factor bending
            mSafetyFactorBendingG = Value
        End Set
    End Property
    Public Property AllowablePittingLoadP() As Double
        Get
            ' Purpose: Returns the value of the allowable pitting load
            Return mAllowablePittingLoadP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the allowable pitting load
            mAllowablePittingLoadP = Value
        End Set
    End Property
    Public Property AllowablePittingLoadG() As Double
        Get
            ' Purpose: Returns the value of the allowable pitting load
            Return mAllowablePittingLoadG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the allowable pitting load
            mAllowablePittingLoadG = Value
        End Set
    End Property
    Public Property SafetyFactorPittingP() As Double
        Get
            ' Purpose: Returns the value of the safety factor pitting
            Return mSafetyFactorPittingP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the safety factor pitting
            mSafetyFactorPittingP = Value
        End Set
    End Property
    Public Property SafetyFactorPittingG() As Double
        Get
            ' Purpose: Returns the value of the safety factor pitting
            Return mSafetyFactorPittingG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the safety factor pitting
            mSafetyFactorPittingG = Value
        End Set
    End Property
    Public Property ContactStress1Result() As Double
        Get
            ' Purpose: Returns the value of the contack stress 1
            Return mContactStress1Result
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the contack stress 1
            mContactStress1Result = Value
        End Set
    End Property
    Public Property ContactStress2Result() As Double
        Get
            ' Purpose: Returns the value of the contack stress 2
            Return mContactStress2Result
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the contack stress 2
            mContactStress2Result = Value
        End Set
    End Property
    Public Property BendingStress1Result() As Double
        Get
            ' Purpose: Returns the value of the baending stress 1
            Return mBendingStress1Result
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the baending stress 1
            mBendingStress1Result = Value
        End Set
    End Property
    Public Property BendingStress2Result() As Double
        Get
            ' Purpose: Returns the value of the baending stress 2
            Return mBendingStress2Result
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the baending stress 2
            mBendingStress2Result = Value
        End Set
    End Property
    ''' <summary>
    ''' Initialize reads this before anything assigns it, so its False default decides the
    ''' StrengthCalculation2 value in the guide.
    ''' </summary>
    Public Property StrengthCheck() As Boolean
        Get
            Return mStrengthCheck
        End Get
        Set(ByVal Value As Boolean)
            mStrengthCheck = Value
        End Set
    End Property
    Public Property OutsideDiameterP() As Double
        Get
            ' Purpose: Returns the value of the outside diameter
            Return mOutsideDiameterP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the outside diameter
            mOutsideDiameterP = Value
        End Set
    End Property
    Public Property OutsideDiameterG() As Double
        Get
            ' Purpose: Returns the value of the outside diameter
            Return mOutsideDiameterG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the outside diameter
            mOutsideDiameterG = Value
        End Set
    End Property

    Public Property PitchDiameterP() As Double
        Get
            ' Purpose: Returns the value of the pitch diameter
            Return mPitchDiameterP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the pitch diameter
            mPitchDiameterP = Value
        End Set
    End Property
    Public Property PitchDiameterG() As Double
        Get
            ' Purpose: Returns the value of the pitch diameter
            Return mPitchDiameterG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the pitch diameter
            mPitchDiameterG = Value
        End Set
    End Property
    Public Property RootDiameterP() As Double
        Get
            ' Purpose: Returns the value of the root diameter
            Return mRootDiameterP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the root diameter
            mRootDiameterP = Value
        End Set
    End Property
    Public Property RootDiameterG() As Double
        Get
            ' Purpose: Returns the value of the root diameter
            Return mRootDiameterG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the root diameter
            mRootDiameterG = Value
        End Set
    End Property
    Public Property WorkPitchDiameterP() As Double
        Get
            ' Purpose: Returns the value of the work pitch diameter
            Return mWorkPitchDiameterP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the work pitch diameter
            mWorkPitchDiameterP = Value
        End Set
    End Property
    Public Property WorkPitchDiameterG() As Double
        Get
            ' Purpose: Returns the value of the work pitch diameter
            Return mWorkPitchDiameterG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the work pitch diameter
            mWorkPitchDiameterG = Value
        End Set
    End Property
    Public Property ChordalThicknessP() As Double
        Get
            ' Purpose: Returns the value of the chordal thickness
            Return mChordalThicknessP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the chordal thickness
            mChordalThicknessP = Value
        End Set
    End Property
    Public Property ChordalThicknessG() As Double
        Get
            ' Purpose: Returns the value of the chordal thickness
            Return mChordalThicknessG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the chordal thickness
            mChordalThicknessG = Value
        End Set
    End Property
    Public Property ChordalThicknessHeightP() As Double
        Get
            ' Purpose: Returns the value of the chordal thickness height
            Return mChordalThicknessHeightP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the chordal thickness heights
            mChordalThicknessHeightP = Value
        End Set
    End Property
    Public Property ChordalThicknessHeightG() As Double
        Get
            ' Purpose: Returns the value of the chordal thickness height
            Return mChordalThicknessHeightG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the chordal thickness heights
            mChordalThicknessHeightG = Value
        End Set
    End Property
    Public Property ToothThicknessP() As Double
        Get
            ' Purpose: Returns the value of the Tooth thickness
            Return mToothThicknessP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the Tooth thickness
            mToothThicknessP = Value
        End Set
    End Property
    Public Property ToothThicknessG() As Double
        Get
            ' Purpose: Returns the value of the Tooth thickness
            Return mToothThicknessG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the Tooth thickness
            mToothThicknessG = Value
        End Set
    End Property
    Public Property TangentialForce() As Double
        Get
            ' Purpose: Returns the value of tangential force
            Return mTangentialForce
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of tangential force
            mTangentialForce = Value
        End Set
    End Property
    Public Property RadialForce() As Double
        Get
            ' Purpose: Returns the value of radial for
            Return mRadialForce
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of radial force
            mRadialForce = Value
        End Set
    End Property
    Public Property AxialForce() As Double
        Get
            ' Purpose: Returns the value of axial force
            Return mAxialForce
        End Get
        Set(ByVal Value As Double)
            ' Purpose:Sets the value of axial force
            mAxialForce = Value
        End Set
    End Property
    Public Property NormalForce() As Double
        Get
            ' Purposeeturns the value of normal force 
            Return mNormalForce
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of normal force
            mNormalForce = Value
        End Set
    End Property
    Public Property CircumferentialVelocity() As Double
        Get
            ' Purpose: Returns the value of circumferential velocity
            Return mCircumferentialVelocity
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of circumferential velocity
            mCircumferentialVelocity = Value
        End Set
    End Property
    Public Property ResonanceSpeed() As Double
        Get
            ' Purpose: Returns the value of resonance speed
            Return mResonanceSpeed
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the resonance speed
            mResonanceSpeed = Value
        End Set
    End Property

    ''' <summary>
    ''' Inclusive range 0.75 to 1.15; the default of 1 lies inside it.
    ''' </summary>
    Public Property AdvancedRoughnessFactor() As Double
        Get
            ' Purpose: Returns the value of the roughness factor
            Return mAdvancedRoughnessFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the roughness factor
            If Value >= 0.75 And Value <= 1.15 Then mAdvancedRoughnessFactor = Value
        End Set
    End Property
    ''' <summary>
    ''' The four size factors share one rule: above 0 and at most 1, with 1 as the default.
    ''' </summary>
    Public Property AdvancedSizeFactorContactP() As Double
        Get
            ' Purpose: Returns the value of the size factor
            Return mAdvancedSizeFactorContactP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the size factor
            If Value > 0 And Value <= 1 Then mAdvancedSizeFactorContactP = Value
        End Set
    End Property
    Public Property AdvancedSizeFactorContactG() As Double
        Get
            ' Purpose: Returns the value of the size factor
            Return mAdvancedSizeFactorContactG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the size factor
            If Value > 0 And Value <= 1 Then mAdvancedSizeFactorContactG = Value
        End Set
    End Property
    Public Property AdvancedSizeFactorBendingP() As Double
        Get
            ' Purpose: Returns the value of the size factor
            Return mAdvancedSizeFactorBendingP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the size factor
            If Value > 0 And Value <= 1 Then mAdvancedSizeFactorBendingP = Value
        End Set
    End Property
    Public Property AdvancedSizeFactorBendingG() As Double
        Get
            ' Purpose: Returns the value of the size factor
            Return mAdvancedSizeFactorBendingG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the size factor
            If Value > 0 And Value <= 1 Then mAdvancedSizeFactorBendingG = Value
        End Set
    End Property
    Public Property DynaFactorP() As Double
        Get
            ' Purpose: Returns the value of the Dynamic factor 
            Return mDynaFactorP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the Dynamic factor 
            mDynaFactorP = Value
        End Set
    End Property
    Public Property DynaFactorG() As Double
        Get
            ' Purpose: Returns the value of the Dynamic factor 
            Return mDynaFactorG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the Dynamic factor 
            mDynaFactorG = Value
        End Set
    End Property
    Public Property FaceLoadFactorP() As Double
        Get
            ' Purpose: Returns the value of the face load face 
            Return mFaceLoadFactorP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the face load factor 
            mFaceLoadFactorP = Value
        End Set
    End Property
    Public Property FaceLoadFactorG() As Double
        Get
            ' Purpose: Returns the value of the face load face 
            Return mFaceLoadFactorG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the face load factor 
            mFaceLoadFactorG = Value
        End Set
    End Property
    Public Property TransverseLoadFactorP() As Double
        Get
            ' Purpose: Returns the transverse load factor
            Return mTransverseLoadFactorP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the transverse load factor
            mTransverseLoadFactorP = Value
        End Set
    End Property
    Public Property TransverseLoadFactorG() As Double
        Get
            ' Purpose: Returns the transverse load factor
            Return mTransverseLoadFactorG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the transverse load factor
            mTransverseLoadFactorG = Value
        End Set
    End Property
    Public Property ElasticityFactor() As Double
        Get
            ' Purpose: Returns the Elasticity factor
            Return mElasticityFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Elasticity factor
            mElasticityFactor = Value
        End Set
    End Property
    Public Property ZoneFactor() As Double
        Get
            ' Purpose: Returns the zone factor
            Return mZoneFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the zone factor
            mZoneFactor = Value
        End Set
    End Property
    Public Property ContactRatioFactorContact() As Double
        Get
            ' Purpose: Returns the contact ratio factor
            Return mContactRatioFactorCotact
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the contact ratio factor
            mContactRatioFactorCotact = Value
        End Set
    End Property
    Public Property LubricantFactor() As Double
        Get
            ' Purpose: Returns the Lubricant factor
            Return mLubricantFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Lubricant factor 
            mLubricantFactor = Value
        End Set
    End Property
    Public Property VelocityFactor() As Double
        Get
            ' Purpose: Returns the velocity factor
            Return mVelocityFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the velocity factor
            mVelocityFactor = Value
        End Set
    End Property
    Public Property HelixAngleFactorContact() As Double
        Get
            ' Purpose: Returns the helix angle factor
            Return mHelixAngleFactorContact
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the helix angle factor
            mHelixAngleFactorContact = Value
        End Set
    End Property
    Public Property WorkHardenFactor() As Double
        Get
            ' Purpose: Returns the Work hardening factor
            Return mWorkHardenFactor
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Work hardening factor
            mWorkHardenFactor = Value
        End Set
    End Property
    Public Property LifeFactorContactP() As Double
        Get
            ' Purpose: Returns the contact (hertz stress) life factor
            Return mLifeFactorContactP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the contact (hertz stress) life factor
            mLifeFactorContactP = Value
        End Set
    End Property
    Public Property LifeFactorContactG() As Double
        Get
            ' Purpose: Returns the contact (hertz stress) life factor
            Return mLifeFactorContactG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the contact (hertz stress) life factor
            mLifeFactorContactG = Value
        End Set
    End Property
    Public Property FormFactorP() As Double
        Get
            ' Purpose: Returns the tooth Form factor
            Return mFormFactorP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the tooth form factor
            mFormFactorP = Value
        End Set
    End Property
    Public Property FormFactorG() As Double
        Get
            ' Purpose: Returns the tooth Form factor
            Return mFormFactorG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the tooth form factor
            mFormFactorG = Value
        End Set
    End Property
    Public Property StressCorrectFactorP() As Double
        Get
            ' Purpose: Returns the Stress correction factor
            Return mStressCorrectFactorP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Stress correction factor
            mStressCorrectFactorP = Value
        End Set
    End Property
    Public Property StressCorrectFactorG() As Double
        Get
            ' Purpose: Returns the Stress correction factor
            Return mStressCorrectFactorG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Stress correction factor
            mStressCorrectFactorG = Value
        End Set
    End Property
    Public Property HelixAngleFactorBending() As Double
        Get
            ' Purpose: Returns the Helix angle factor
            Return mHelixAngleFactorBending
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the helix angle factor
            mHelixAngleFactorBending = Value
        End Set
    End Property
    Public Property ContactRatioFactorBending() As Double
        Get
            ' Purpose: Returns the contact ratio factor
            Return mContactRatioFactorBending
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the contact ratio factor
            mContactRatioFactorBending = Value
        End Set
    End Property
    Public Property LifeFactorBendingP() As Double
        Get
            ' Purpose: Returns the Life factor bending of total numbers of stress cycles
            Return mLifeFactorBendingP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Life factor bending of total numbers of stress cycles
            mLifeFactorBendingP = Value
        End Set
    End Property
    Public Property LifeFactorBendingG() As Double
        Get
            ' Purpose: Returns the Life factor bending of total numbers of stress cycles
            Return mLifeFactorBendingG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Life factor bending of total numbers of stress cycles
            mLifeFactorBendingG = Value
        End Set
    End Property
    Public Property NotchFactorP() As Double
        Get
            ' Purpose: Returns the ratio of root stress
            Return mNotchFactorP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the ratio of root stress
            mNotchFactorP = Value
        End Set
    End Property
    Public Property NotchFactorG() As Double
        Get
            ' Purpose: Returns the Ratio of root stress
            Return mNotchFactorG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Ratio of root stress
            mNotchFactorG = Value
        End Set
    End Property
    Public Property LmtDeviationHelixAngle() As Double
        Get
            ' Purpose: Returns the limit deviation of helix angle
            Return mLmtDeviationHelixAngle
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the limit deviation of helix angle
            mLmtDeviationHelixAngle = Value
        End Set
    End Property

    Public Property LmtDeviationHelixAngleFx() As Double
        Get
            ' Purpose: Returns the limit deviation of helix angle
            Return mLmtDeviationHelixAngleFx
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the limit deviation of helix angle
            mLmtDeviationHelixAngleFx = Value
        End Set
    End Property
    Public Property LmtDeviationHelixAngleFy() As Double
        Get
            ' Purpose: Returns the limit deviation of helix angle
            Return mLmtDeviationHelixAngleFy
        End Get
        Set(ByVal Value As Double)
            mLmtDeviationHelixAngleFy = Value
            ' Purpose: Sets the limit deviation of helix angle
        End Set
    End Property
    Public Property CircumRunOutP() As Double
        Get
            ' Purpose: Returns the limit value of circumfetential run-out
            Return mCircumRunOutP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the limit value of circumfetential run-out
            mCircumRunOutP = Value
        End Set
    End Property
    Public Property CircumRunOutG() As Double
        Get
            ' Purpose: Returns the limit value of circumfetential run-out
            Return mCircumRunOutG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the limit value of circumfetential run-out
            mCircumRunOutG = Value
        End Set
    End Property
    Public Property LmtDeviationAxialPitchP() As Double
        Get
            ' Purpose: Returns the Lmt deviation at axial pitch
            Return mLmtDeviationAxialPitchP
        End Get
        Set(ByVal Value As Double)
            ' Purpose : Sets the Lmt deviation at axial pitch
            mLmtDeviationAxialPitchP = Value
        End Set
    End Property
    Public Property LmtDeviationAxialPitchG() As Double
        Get
            ' Purpose: Returns the Lmt deviation at axial pitch
            Return mLmtDeviationAxialPitchG
        End Get
        Set(ByVal Value As Double)
            ' Purpose : Sets the Lmt deviation at axial pitch
            mLmtDeviationAxialPitchG = Value
        End Set
    End Property
    Public Property LmtDeviationBasicPitchP() As Double
        Get
            ' Purpose: Returns the Lmt deviation at basic pitch
            Return mLmtDeviationBasicPitchP
        End Get
        Set(ByVal Value As Double)
            ' Purpose : Sets the Lmt deviation at basic pitch
            mLmtDeviationBasicPitchP = Value
        End Set
    End Property
    Public Property LmtDeviationBasicPitchG() As Double
        Get
            ' Purpose: Returns the Lmt deviation at basic pitch
            Return mLmtDeviationBasicPitchG
        End Get
        Set(ByVal Value As Double)
            ' Purpose : Sets the Lmt deviation at basic pitch
            mLmtDeviationBasicPitchG = Value
        End Set
    End Property
    ''' <summary>
    ''' Rejects zero, negative values and Double.MaxValue itself. Because every comparison with NaN
    ''' is False, NaN fails the first test and positive infinity fails the second, so only finite
    ''' positive stresses get through.
    ''' </summary>
    Public Property ContactStress1() As Double
        Get
            ' Purpose: Returns the Contact Stress 1
            Return mContactStress1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Contact Stress 1
            If Value > 0 And Value < Double.MaxValue Then mContactStress1 = Value
        End Set
    End Property
    Public Property ContactStress2() As Double
        Get
            ' Purpose: Returns the Contact Stress 2
            Return mContactStress2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Contact Stress 2
            If Value > 0 And Value < Double.MaxValue Then mContactStress2 = Value
        End Set
    End Property
    Public Property BendingStress1() As Double
        Get
            ' Purpose: Returns Bending Stress 1
            Return mBendingStress1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Bending Stress 1
            If Value > 0 And Value < Double.MaxValue Then mBendingStress1 = Value
        End Set
    End Property
    Public Property BendingStress2() As Double
        Get
            ' Purpose: Returns Bending Stress 2
            Return mBendingStress2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Bending Stress 2
            If Value > 0 And Value < Double.MaxValue Then mBendingStress2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts only positive values when set through this property; the public field of the same
    ''' base name bypasses the check.
    ''' </summary>
    Public Property PitchOfBearingP() As Double
        Get
            ' Purpose: Returns the pitch of bearing
            Return mPitchOfBearingP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the pitch of bearing
            If Value > 0 Then mPitchOfBearingP = Value
        End Set
    End Property
    Public Property PitchOfBearingG() As Double
        Get
            ' Purpose: Returns the pitch of bearing
            Return mPitchOfBearingG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the pitch of bearing
            If Value > 0 Then mPitchOfBearingG = Value
        End Set
    End Property
    Public Property MoveFromShaftCenterP() As Double
        Get
            ' Purpose: Returns the Move from Shaft center
            Return mMoveFromShaftCenterP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Move from Shaft center
            If Value > 0 Then mMoveFromShaftCenterP = Value
        End Set
    End Property
    Public Property MoveFromShaftCenterG() As Double
        Get
            ' Purpose: Returns the Move from Shaft center
            Return mMoveFromShaftCenterG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Move from Shaft center
            If Value > 0 Then mMoveFromShaftCenterG = Value
        End Set
    End Property
    Public Property MediumShaftDiaP() As Double
        Get
            ' Purpose: Returns the Medium Shaft Diameter
            Return mMediumShaftDiaP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Medium Shaft Diameter
            If Value > 0 Then mMediumShaftDiaP = Value
        End Set
    End Property
    Public Property MediumShaftDiaG() As Double
        Get
            ' Purpose: Returns the Medium Shaft Diameter
            Return mMediumShaftDiaG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Medium Shaft Diameter
            If Value > 0 Then mMediumShaftDiaG = Value
        End Set
    End Property
    Public Property BaseDiameterP() As Double
        Get
            ' Purpose: Returns the base diameter
            Return mBaseDiameterP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the base diameter
            mBaseDiameterP = Value
        End Set
    End Property
    Public Property BaseDiameterG() As Double
        Get
            ' Purpose: Returns the base diameter
            Return mBaseDiameterG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the base diameter
            mBaseDiameterG = Value
        End Set
    End Property
    Public Property ChordalDimensionP() As Double
        Get
            ' Purpose: Returns the chordal dimension
            Return mChordalDimensionP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the chordal dimension
            mChordalDimensionP = Value
        End Set
    End Property
    Public Property ChordalDimensionG() As Double
        Get
            ' Purpose: Returns the chordal dimension
            Return mChordalDimensionG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the chordal dimension
            mChordalDimensionG = Value
        End Set
    End Property


    ''' <summary>
    ''' Read-only; the object comes from Initialize and cannot be replaced from outside.
    ''' </summary>
    Public ReadOnly Property UOM() As SEERUnitOfMeasureClass
        ' Purpose: Returns the unit of measurre class
        Get
            Return mUOM
        End Get
    End Property
    ''' <summary>
    ''' Assigning a new guide replaces the whole thing, including every setting Initialize made.
    ''' </summary>
    Public Property Guide() As SEERSpurGuide
        Get
            ' Purpose: Returns the SEERSpur Gear Guide class
            Return mGuide
        End Get
        Set(ByVal Value As SEERSpurGuide)
            ' Purpose: Sets the SEERSpur Gear Guide class
            mGuide = Value
        End Set
    End Property
    Public Property MountingHoleDiameterP() As Double
        Get
            ' Purpose: Returns the value of the mounting hole diameter
            Return mMountingHoleDiameterP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the mounting hole diameter
            If Value > 0 Then mMountingHoleDiameterP = Value
        End Set
    End Property
    Public Property MountingHoleDiameterG() As Double
        Get
            ' Purpose: Returns the value of the mounting hole diameter
            Return mMountingHoleDiameterG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the mounting hole diameter
            If Value > 0 Then mMountingHoleDiameterG = Value
        End Set
    End Property
    Public Property FaceWidthRatioP() As Double
        Get
            ' Purpose: Returns the value of the face width ratio
            Return mFaceWidthRatioP
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the face width ratio
            mFaceWidthRatioP = Value
        End Set
    End Property
    Public Property FaceWidthRatioG() As Double
        Get
            ' Purpose: Returns the value of the face width ratio
            Return mFaceWidthRatioG
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the value of the face width ratio
            mFaceWidthRatioG = Value
        End Set
    End Property
    ''' <summary>
    ''' Initialize sets this to False.
    ''' </summary>
    Public Property BacklashCal() As Boolean
        Get
            ' Purpose: Returns the value 
            Return mBacklashCal
        End Get
        Set(ByVal Value As Boolean)
            ' Purpose: Sets the value 
            mBacklashCal = Value
        End Set
    End Property
    ''' <summary>
    ''' Not set by Initialize, so it starts at 0; any Short is stored without a check.
    ''' </summary>
    Public Property TeethType() As Short
        Get
            ' Purpose: Returns the value 
            Return mTeethType
        End Get
        Set(ByVal Value As Short)
            ' Purpose: Sets the value 
            mTeethType = Value
        End Set
    End Property
    ''' <summary>
    ''' Not set by Initialize, so it starts as False.
    ''' </summary>
    Public Property LastCommandLoad() As Boolean
        Get
            ' Purpose: Returns the Last Command Load
            Return mLastCommandLoad
        End Get
        Set(ByVal Value As Boolean)
            ' Purpose: Sets the  Last Command Load
            mLastCommandLoad = Value
        End Set
    End Property
    Public Property PinionZm1() As Double
        Get
            ' Purpose: Returns the Pinion value Zm1
            Return mPinionZm1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Zm1
            mPinionZm1 = Value
        End Set
    End Property
    Public Property PinionZm2() As Double
        Get
            ' Purpose: Returns the Pinion value Zm2
            Return mPinionZm2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Zm2
            mPinionZm2 = Value
        End Set
    End Property
    Public Property GearZm1() As Double
        Get
            ' Purpose: Returns the Gear value Zm1
            Return mGearZm1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Gear  value Zm1
            mGearZm1 = Value
        End Set
    End Property
    Public Property GearZm2() As Double
        Get
            ' Purpose: Returns the Gear value Zm2
            Return mGearZm2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Gear  value Zm2
            mGearZm2 = Value
        End Set
    End Property
    Public Property PinionSm1() As Double
        Get
            ' Purpose: Returns the Pinion value Sm1
            Return mPinionSm1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Sm1
            mPinionSm1 = Value
        End Set
    End Property
    Public Property PinionSm2() As Double
        Get
            ' Purpose: Returns the Pinion value Sm2
            Return mPinionSm2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Sm2
            mPinionSm2 = Value
        End Set
    End Property
    Public Property GearSm1() As Double
        Get
            ' Purpose: Returns the Gear value Sm1
            Return mGearSm1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Gear value Sm1
            mGearSm1 = Value
        End Set
    End Property
    Public Property GearSm2() As Double
        Get
            ' Purpose: Returns the Gear value Sm2
            Return mGearSm2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Gear value Sm2
            mGearSm2 = Value
        End Set
    End Property
    Public Property NCTH1() As Double
        Get
            ' Purpose: Returns the Pinion value Num. of Check Teeth (n1/n2)
            Return mNCTH1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Num. of Check Teeth (n1/n2)
            mNCTH1 = Value
        End Set
    End Property
    Public Property TNOESG1() As Double
        Get
            ' Purpose: Returns the Pinion value Sum. of the Width of Computing 
            '          Thickness of an Equivalent Spur Gear/r (Zm1)
            Return mTNOESG1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Sum. of the Width of Computing 
            '          Thickness of an Equivalent Spur Gear/r (Zm1)
            mTNOESG1 = Value
        End Set
    End Property
    Public Property HOTAOPC1() As Double
        Get
            ' Purpose: Returns the Pinion value Height of the Top Arc or Outside 
            '          Point of a Chord (ha)
            Return mHOTAOPC1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Height of the Top Arc or Outside 
            '          Point of a Chord (ha)
            mHOTAOPC1 = Value
        End Set
    End Property
    Public Property ChordaT1() As Double
        Get
            ' Purpose: Returns the Pinion value Thick of a Chord
            Return mChordaT1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Thick of a Chord
            mChordaT1 = Value
        End Set
    End Property
    Public Property ChordalAddendum1() As Double
        Get
            ' Purpose: Returns the Pinion value Chordal Addendum
            Return mChordalAddendum1
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion value Chordal Addendum
            mChordalAddendum1 = Value
        End Set
    End Property
    Public Property NCTH2() As Double
        Get
            ' Purpose: Returns the Gear value Num. of Check Teeth (n1/n2)
            Return mNCTH2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Gear value Num. of Check Teeth (n1/n2)
            mNCTH2 = Value
        End Set
    End Property
    Public Property TNOESG2() As Double
        Get
            ' Purpose: Returns the Value Sum. of the Width of Computing 
            '          Thickness of an Equivalent Spur Gear/r (Zm1)
            Return mTNOESG2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Value Sum. of the Width of Computing 
            '          Thickness of an Equivalent Spur Gear/r (Zm1)
            mTNOESG2 = Value
        End Set
    End Property
    Public Property HOTAOPC2() As Double
        Get
            ' Purpose: Returns the Value Height of the Top Arc or Outside 
            '          Point of a Chord (ha)
            Return mHOTAOPC2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Value Height of the Top Arc or Outside 
            '          Point of a Chord (ha)
            mHOTAOPC2 = Value
        End Set
    End Property
    Public Property ChordaT2() As Double
        Get
            ' Purpose: Returns the Value Thick of a Chord
            Return mChordaT2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Value Thick of a Chord
            mChordaT2 = Value
        End Set
    End Property
    Public Property ChordalAddendum2() As Double
        Get
            ' Purpose: Returns the Value Chordal Addendum
            Return mChordalAddendum2
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Value Chordal Addendum
            mChordalAddendum2 = Value
        End Set
    End Property

    ''' <summary>
    ''' The backlash values are stored as given; nothing here keeps a minimum at or below its
    ''' maximum.
    ''' </summary>
    Public Property MinimumBcklsCircular() As Double
        Get
            ' Purpose: Returns the Minimum Backlash Circular
            Return mMinimumBcklsCircular
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Minimum Backlash Circular
            mMinimumBcklsCircular = Value
        End Set
    End Property
    Public Property MaximumBcklsCircular() As Double
        Get
            ' Purpose: Returns the Maximum Backlash Circular
            Return mMaximumBcklsCircular
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Maximum Backlash Circular
            mMaximumBcklsCircular = Value
        End Set
    End Property
    Public Property MinimumBcklsNormal() As Double
        Get
            ' Purpose: Returns the Minimum Backlash Normal
            Return mMinimumBcklsNormal
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Minimum Backlash Normal
            mMinimumBcklsNormal = Value
        End Set
    End Property
    Public Property MaximumBcklsNormal() As Double
        Get
            ' Purpose: Returns the Maximum Backlash Normal
            Return mMaximumBcklsNormal
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Maximum Backlash Normal
            mMaximumBcklsNormal = Value
        End Set
    End Property
    ''' <summary>
    ''' The tolerance setters store any value, with no ordering kept between upper and lower.
    ''' </summary>
    Public Property CDUpperTol() As Double
        Get
            ' Purpose: Returns the Center Distance Upper Tolerance
            Return mCDUpperTol
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Center Distance Upper Tolerance
            mCDUpperTol = Value
        End Set
    End Property
    Public Property CDLowerTol() As Double
        Get
            ' Purpose: Returns the Center Distance Lower Tolerance
            Return mCDLowerTol
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Center Distance Lower Tolerance
            mCDLowerTol = Value
        End Set
    End Property
    Public Property PinionUpperTol() As Double
        Get
            ' Purpose: Returns the Pinion Upper Tolerance
            Return mPinionUpperTol
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion Upper Tolerance
            mPinionUpperTol = Value
        End Set
    End Property
    Public Property PinionLowerTol() As Double
        Get
            ' Purpose: Returns the Pinion Lower Tolerance
            Return mPinionLowerTol
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Pinion Lower Tolerance
            mPinionLowerTol = Value
        End Set
    End Property
    Public Property GearUpperTol() As Double
        Get
            ' Purpose: Returns the Gear Upper Tolerance
            Return mGearUpperTol
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Gear Upper Tolerance
            mGearUpperTol = Value
        End Set
    End Property
    Public Property GearLowerTol() As Double
        Get
            ' Purpose: Returns the Gear Lower Tolerance
            Return mGearLowerTol
        End Get
        Set(ByVal Value As Double)
            ' Purpose: Sets the Gear Lower Tolerance
            mGearLowerTol = Value
        End Set
    End Property

    '=- Public Enumerations -=
    Public Enum gearDirection As Integer
        ''' <summary>
        ''' gearLeft is 0, so an unassigned gearDirection field reads as gearLeft; Initialize also
        ''' sets it explicitly.
        ''' </summary>
        gearLeft = 0
        gearRight = 1
    End Enum
End Class
End Namespace
