' Holds the inputs, results and output values of one extension spring design as a single mutable
' set of fields. Input fields start from preset values. Most of their setters ignore zero,
' negative or NaN values, so the previous value stays. Result, output and strength-check
' properties store whatever they are given. The constructor fixes the guide's condition, criteria,
' method, diameter-input and locking modes and seeds the material values, so a caller reads a
' complete default design right after New. No member here derives results from inputs; the class
' only carries values between whoever fills them and whoever reads them.
Namespace ExtensionSpring
Class SEERExtensionSpring
    ''' <summary>
    ''' Created once per instance and exposed only through the read-only UOM property, so callers
    ''' can reach this object but cannot replace the reference, unlike Guide.
    ''' </summary>
    Private mUOM As SEERCommon.SEERUnitOfMeasureClass = New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
    ''' <summary>
    ''' Field initializers run before the constructor body, which is why New can set this guide's
    ''' modes without creating it first; the Guide setter can later swap it for another object, or
    ''' for Nothing, with no check.
    ''' </summary>
    Private mGuide As SEERExtensionGuide = New SEERExtensionGuide()


    ''' <summary>
    ''' These presets are what a caller reads until it assigns its own values; because the setters
    ''' ignore rejected values, a bad assignment leaves the preset in place rather than raising an
    ''' error.
    ''' </summary>
    Private mWireDia As Double = 0.006 'Predefined wire diameter
    Private mFreelength As Double = 0.120981 'Predefined Freelength
    Private mSpringIndex As Double = 4.187 'Predefined spring index
    Private mOutsideDiameter As Double = 0.03 'Predefined outer diameter
    Private mMeanDiameter As Double = 0.03 'Predefiend mean diameter
    Private mInsideDiameter As Double = 0.021355 'Predefined inner diameter
    Private mLengthAtAppliedLoad As Double = 0.131 'Predefiend Length at applied load
    Private mLengthAtPreload As Double = 0.123253 'Predefined length at Preload
    Private mWorkingDeflection As Double = 0.008 'Predefined working deflection
    ''' <summary>
    ''' The two force limits accept zero, unlike most geometry inputs, because their setters test
    ''' &gt;= 0; for example MinimumForce = 0 is stored, while MinimumForce = -1 leaves 300
    ''' unchanged.
    ''' </summary>
    Private mMinimumForce As Double = 300.0# 'Predefined minimum force
    Private mMaximumForce As Double = 900.0# 'Predefiend maximum force
    Private mTotalCoils As Double = 10.0# 'Predefined total coils
    Private mMinInsideDiameter As Double = 0.02 'Predefiend minimum inside diameter
    Private mMaxOutsideDiameter As Double = 0.075 'Predefined maximum outside diameter
    ''' <summary>
    ''' Defaults to LengthAppliedLoad, value 0, which also carries the names LengthAtAppliedLoad and
    ''' LenthFree, so reading this back cannot reveal which of those three names was assigned.
    ''' </summary>
    Private mSelectAssemblyDimensionsInputs As AssemblyDimension = AssemblyDimension.LengthAppliedLoad
    Private mMinimumDeflection As Double = 0.009 'Predefiend minimum deflection
    Private mMaximumDeflection As Double = 0.02 'Predefiend maximum deflection
    Private mSaftyFactor As Double = 1.0# 'Predefined safety factor
    Private mCoilDirection As SpringCoilDirection = SpringCoilDirection.CoilDirectionRight
    Private mCoilingProcess As SpringCoilingProcess = SpringCoilingProcess.CoilingProcessColdCoiled
    ''' <summary>
    ''' Hook type is a plain Short with no enum and no range check, so any Short value is stored; it
    ''' starts at 0.
    ''' </summary>
    Private mHookType As Short = 0
    Private mHookHeightFactor As Double = 8.0# 'Predefiend hook height factor
    Private mHookHeight As Double = 0.014 'Predefined hook height
    '---Result parameters---'
    Private mWireDiaResult As Double 'Wire dia result
    ''' <summary>
    ''' These result fields, like the wire diameter result above, start at zero and change only when
    ''' something assigns them through their properties; nothing in this class derives them from the
    ''' inputs.
    ''' </summary>
    Private mFreelengthResult As Double 'Freelength result
    Private mSpringIndexResult As Double 'Spring index result
    Private mOutsideDiameterResult As Double 'Outside diameter result
    Private mMeanDiameterResult As Double 'Mean diameter result
    Private mInsideDiameterResult As Double 'inside diameter result
    Private mLengthAtAppliedLoadResult As Double 'Length at applied load result
    Private mLengthAtPreloadResult As Double 'Length at preload result
    Private mWorkingDeflectionResult As Double 'Working deflection result
    Private mMinimumForceResult As Double 'minimum force result
    Private mMaximumForceResult As Double 'maximum force result
    Private mTotalCoilsResult As Double 'total coils result
    Private mHookHeightFactorResult As Double 'Hook height factor result
    Private mHookHeightResult As Double 'Hook height result
    '---Out parameters---'
    Private mHookTypeResult As Short
    ''' <summary>
    ''' Left unset, this reads StrengthCheckTrue, because that is the enum's first member and so has
    ''' value 0; a failed check shows only if StrengthCheckFalse is assigned explicitly.
    ''' </summary>
    Private mStrengthCheck As SpringStrengthCheck 'strength check
    Private mWahlCorrectionFactor As Double 'Wahl Correction Factor
    Private mSpringConstant As Double 'Spring Constant
    Private mLengthOfCoiledPart As Double 'Length of the coiled part
    Private mPreloadedDeflection As Double 'Preloaded Deflection
    Private mTotalDeflection As Double 'Total Deflection (Preload + Working deflection)
    Private mAllowableTorsionalStress As Double 'Allowable Torsional Stress
    Private mPreloadStress As Double 'Preload stress
    Private mFullLoadStress As Double 'Full Load Stress
    Private mInitialTension As Double 'Initial tension
    Private mFreeStateStress As Double 'Free State stress
    Private mTheoreticThreadPitch As Double 'Theoretic Thread Pitch
    '---Material parameters---'
    Private mModulusOfElasticity As Double
    ''' <summary>
    ''' The material fields have no initializers; New gives them their defaults, and their public
    ''' setters keep later values above zero and below Double.MaxValue.
    ''' </summary>
    Private mDensity As Double
    Private mMaterial As Short
    Private mMaterialTorsionalStress As Double
    '================================'
    Public Enum SpringCoilDirection
        CoilDirectionRight
        CoilDirectionLeft
    End Enum
    Public Enum SpringCoilingProcess
        CoilingProcessColdCoiled
        CoilingProcessHotCoiled
    End Enum
    Public Enum SpringStrengthCheck
        StrengthCheckTrue
        StrengthCheckFalse
    End Enum
    ''' <summary>
    ''' LengthAppliedLoad is 0, LengthPreload 1 and Stroke 2; the last two names share value 0, so a
    ''' Select Case cannot tell them apart and Enum.ToString may return any of the three names for
    ''' 0.
    ''' </summary>
    Public Enum AssemblyDimension
        LengthAppliedLoad
        LengthPreload
        Stroke
        ' The names the dialog's other pieces use for the first member.
        LengthAtAppliedLoad = LengthAppliedLoad
        LenthFree = LengthAppliedLoad
    End Enum

    ''' <summary>
    ''' Runs after all field initializers, so the preset geometry and the guide object already
    ''' exist; it only chooses the guide's mode combination and seeds the four material values.
    ''' </summary>
    Public Sub New()
        mGuide.ExtensionSpringCondition = SEERExtensionGuide.SpringCondition.WithInitialTension
        mGuide.ExtensionDesignCriteria = SEERExtensionGuide.DesignCriteria.NewDesign
        mGuide.ExtensionDesignMethod = SEERExtensionGuide.DesignMethod.Method4
        mGuide.ExtensionDiameterInputs = SEERExtensionGuide.DiameterInputs.OuterDiameter
        mGuide.ExtensionSpringDimensions = SEERExtensionGuide.SpringDimensions.LockedSpringDimensions
        mGuide.ExtensionOutParameters = SEERExtensionGuide.OutParameters.LockedOutParameters
        mMaterial = 1 'Default material
        ' These defaults are written straight to the fields, so the range checks in the
        ' ModulusOfElasticity, Density and MaterialTorsionalStress setters are not applied to
        ' them.
        mModulusOfElasticity = 81370.0# 'Predefined modules of elasticity
        mDensity = 7850.0# 'Predefined Density
        mMaterialTorsionalStress = 1100.0# 'Predefined material torsional stress
    End Sub

    ''' <summary>
    ''' Like the other guarded geometry inputs, the setter keeps the old value when given zero, a
    ''' negative number or NaN, since NaN &gt; 0 is False; for example WireDia = 0 leaves 0.006
    ''' unchanged.
    ''' </summary>
    Public Property WireDia As Double
        Get
            Return mWireDia
        End Get
        Set(value As Double)
            If value > 0 Then mWireDia = value
        End Set
    End Property
    Public Property Freelength As Double
        Get
            Return mFreelength
        End Get
        Set(value As Double)
            If value > 0 Then mFreelength = value
        End Set
    End Property
    Public Property SpringIndex As Double
        Get
            Return mSpringIndex
        End Get
        Set(value As Double)
            If value > 0 Then mSpringIndex = value
        End Set
    End Property
    Public Property OutsideDiameter As Double
        Get
            Return mOutsideDiameter
        End Get
        Set(value As Double)
            If value > 0 Then mOutsideDiameter = value
        End Set
    End Property
    Public Property MeanDiameter As Double
        Get
            Return mMeanDiameter
        End Get
        Set(value As Double)
            If value > 0 Then mMeanDiameter = value
        End Set
    End Property
    Public Property InsideDiameter As Double
        Get
            Return mInsideDiameter
        End Get
        Set(value As Double)
            If value > 0 Then mInsideDiameter = value
        End Set
    End Property
    Public Property LengthAtAppliedLoad As Double
        Get
            Return mLengthAtAppliedLoad
        End Get
        Set(value As Double)
            If value > 0 Then mLengthAtAppliedLoad = value
        End Set
    End Property
    Public Property LengthAtPreload As Double
        Get
            Return mLengthAtPreload
        End Get
        Set(value As Double)
            If value > 0 Then mLengthAtPreload = value
        End Set
    End Property
    Public Property WorkingDeflection As Double
        Get
            Return mWorkingDeflection
        End Get
        Set(value As Double)
            If value > 0 Then mWorkingDeflection = value
        End Set
    End Property
    Public Property MinimumForce As Double
        Get
            Return mMinimumForce
        End Get
        Set(value As Double)
            If value >= 0 Then mMinimumForce = value
        End Set
    End Property
    Public Property MaximumForce As Double
        Get
            Return mMaximumForce
        End Get
        Set(value As Double)
            If value >= 0 Then mMaximumForce = value
        End Set
    End Property
    Public Property TotalCoils As Double
        Get
            Return mTotalCoils
        End Get
        Set(value As Double)
            If value > 0 Then mTotalCoils = value
        End Set
    End Property
    Public Property MinInsideDiameter As Double
        Get
            Return mMinInsideDiameter
        End Get
        Set(value As Double)
            If value > 0 Then mMinInsideDiameter = value
        End Set
    End Property
    Public Property MaxOutsideDiameter As Double
        Get
            Return mMaxOutsideDiameter
        End Get
        Set(value As Double)
            If value > 0 Then mMaxOutsideDiameter = value
        End Set
    End Property
    Public Property SelectAssemblyDimensionsInputs As AssemblyDimension
        Get
            Return mSelectAssemblyDimensionsInputs
        End Get
        Set(value As AssemblyDimension)
            mSelectAssemblyDimensionsInputs = value
        End Set
    End Property
    ''' <summary>
    ''' Both deflection limits accept zero, and neither setter compares against the other, so
    ''' MinimumDeflection and MaximumDeflection can be assigned in either order without one being
    ''' refused.
    ''' </summary>
    Public Property MinimumDeflection As Double
        Get
            Return mMinimumDeflection
        End Get
        Set(value As Double)
            If value >= 0 Then mMinimumDeflection = value
        End Set
    End Property
    Public Property MaximumDeflection As Double
        Get
            Return mMaximumDeflection
        End Get
        Set(value As Double)
            If value >= 0 Then mMaximumDeflection = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the guarded geometry inputs, the safety factor is stored as given, so zero, negative
    ''' and NaN values all replace the preset 1.0.
    ''' </summary>
    Public Property SaftyFactor As Double
        Get
            Return mSaftyFactor
        End Get
        Set(value As Double)
            mSaftyFactor = value
        End Set
    End Property
    Public Property CoilDirection As SpringCoilDirection
        Get
            Return mCoilDirection
        End Get
        Set(value As SpringCoilDirection)
            mCoilDirection = value
        End Set
    End Property
    Public Property HookType As Short
        Get
            Return mHookType
        End Get
        Set(value As Short)
            mHookType = value
        End Set
    End Property
    Public Property CoilingProcess As SpringCoilingProcess
        Get
            Return mCoilingProcess
        End Get
        Set(value As SpringCoilingProcess)
            mCoilingProcess = value
        End Set
    End Property
    ''' <summary>
    ''' The hook height factor has no guard, while HookHeight below ignores values that are not
    ''' above zero, so only the height keeps its preset on a bad assignment.
    ''' </summary>
    Public Property HookHeightFactor As Double
        Get
            Return mHookHeightFactor
        End Get
        Set(value As Double)
            mHookHeightFactor = value
        End Set
    End Property
    Public Property HookHeight As Double
        Get
            Return mHookHeight
        End Get
        Set(value As Double)
            If value > 0 Then mHookHeight = value
        End Set
    End Property
    Public Property StrengthCheck As SpringStrengthCheck
        Get
            Return mStrengthCheck
        End Get
        Set(value As SpringStrengthCheck)
            mStrengthCheck = value
        End Set
    End Property
    ''' <summary>
    ''' The output properties from here through TheoreticThreadPitch are plain storage with no
    ''' checks; each holds whatever its last assignment wrote, starting from zero.
    ''' </summary>
    Public Property WahlCorrectionFactor As Double
        Get
            Return mWahlCorrectionFactor
        End Get
        Set(value As Double)
            mWahlCorrectionFactor = value
        End Set
    End Property
    Public Property SpringConstant As Double
        Get
            Return mSpringConstant
        End Get
        Set(value As Double)
            mSpringConstant = value
        End Set
    End Property
    Public Property LengthOfCoiledPart As Double
        Get
            Return mLengthOfCoiledPart
        End Get
        Set(value As Double)
            mLengthOfCoiledPart = value
        End Set
    End Property
    Public Property PreloadedDeflection As Double
        Get
            Return mPreloadedDeflection
        End Get
        Set(value As Double)
            mPreloadedDeflection = value
        End Set
    End Property
    Public Property TotalDeflection As Double
        Get
            Return mTotalDeflection
        End Get
        Set(value As Double)
            mTotalDeflection = value
        End Set
    End Property
    Public Property AllowableTorsionalStress As Double
        Get
            Return mAllowableTorsionalStress
        End Get
        Set(value As Double)
            mAllowableTorsionalStress = value
        End Set
    End Property
    Public Property PreloadStress As Double
        Get
            Return mPreloadStress
        End Get
        Set(value As Double)
            mPreloadStress = value
        End Set
    End Property
    Public Property FullLoadStress As Double
        Get
            Return mFullLoadStress
        End Get
        Set(value As Double)
            mFullLoadStress = value
        End Set
    End Property
    Public Property InitialTension As Double
        Get
            Return mInitialTension
        End Get
        Set(value As Double)
            mInitialTension = value
        End Set
    End Property
    Public Property FreeStateStress As Double
        Get
            Return mFreeStateStress
        End Get
        Set(value As Double)
            mFreeStateStress = value
        End Set
    End Property
    Public Property TheoreticThreadPitch As Double
        Get
            Return mTheoreticThreadPitch
        End Get
        Set(value As Double)
            mTheoreticThreadPitch = value
        End Set
    End Property

    Public ReadOnly Property UOM As SEERCommon.SEERUnitOfMeasureClass
        Get
            Return mUOM
        End Get
    End Property

    ''' <summary>
    ''' Replacing the guide discards the modes New set on the original object; the replacement keeps
    ''' whatever settings it already carries.
    ''' </summary>
    Public Property Guide As SEERExtensionGuide
        Get
            Return mGuide
        End Get
        Set(value As SEERExtensionGuide)
            mGuide = value
        End Set
    End Property

    ''' <summary>
    ''' Result setters perform no validation, so a negative or NaN result is kept exactly as
    ''' assigned.
    ''' </summary>
    Public Property WireDiaResult As Double
        Get
            Return mWireDiaResult
        End Get
        Set(value As Double)
            mWireDiaResult = value
        End Set
    End Property
    Public Property FreelengthResult As Double
        Get
            Return mFreelengthResult
        End Get
        Set(value As Double)
            mFreelengthResult = value
        End Set
    End Property
    Public Property SpringIndexResult As Double
        Get
            Return mSpringIndexResult
        End Get
        Set(value As Double)
            mSpringIndexResult = value
        End Set
    End Property
    Public Property OutsideDiameterResult As Double
        Get
            Return mOutsideDiameterResult
        End Get
        Set(value As Double)
            mOutsideDiameterResult = value
        End Set
    End Property
    Public Property MeanDiameterResult As Double
        Get
            Return mMeanDiameterResult
        End Get
        Set(value As Double)
            mMeanDiameterResult = value
        End Set
    End Property
    Public Property InsideDiameterResult As Double
        Get
            Return mInsideDiameterResult
        End Get
        Set(value As Double)
            mInsideDiameterResult = value
        End Set
    End Property
    Public Property LengthAtAppliedLoadResult As Double
        Get
            Return mLengthAtAppliedLoadResult
        End Get
        Set(value As Double)
            mLengthAtAppliedLoadResult = value
        End Set
    End Property
    Public Property LengthAtPreloadResult As Double
        Get
            Return mLengthAtPreloadResult
        End Get
        Set(value As Double)
            mLengthAtPreloadResult = value
        End Set
    End Property
    Public Property WorkingDeflectionResult As Double
        Get
            Return mWorkingDeflectionResult
        End Get
        Set(value As Double)
            mWorkingDeflectionResult = value
        End Set
    End Property
    Public Property MinimumForceResult As Double
        Get
            Return mMinimumForceResult
        End Get
        Set(value As Double)
            mMinimumForceResult = value
        End Set
    End Property
    Public Property MaximumForceResult As Double
        Get
            Return mMaximumForceResult
        End Get
        Set(value As Double)
            mMaximumForceResult = value
        End Set
    End Property
    Public Property TotalCoilsResult As Double
        Get
            Return mTotalCoilsResult
        End Get
        Set(value As Double)
            mTotalCoilsResult = value
        End Set
    End Property
    Public Property HookHeightFactorResult As Double
        Get
            Return mHookHeightFactorResult
        End Get
        Set(value As Double)
            mHookHeightFactorResult = value
        End Set
    End Property
    Public Property HookHeightResult As Double
        Get
            Return mHookHeightResult
        End Get
        Set(value As Double)
            mHookHeightResult = value
        End Set
    End Property

    Public Property ModulusOfElasticity As Double
        Get
            Return mModulusOfElasticity
        End Get
        Set(value As Double)
            ' Both comparisons are evaluated because And does not short-circuit; zero, negatives,
            ' NaN, positive infinity and Double.MaxValue itself all fail, for example
            ' ModulusOfElasticity = -5 leaves 81370 in place.
            If value > 0 And value < Double.MaxValue Then mModulusOfElasticity = value
        End Set
    End Property
    Public Property Density As Double
        Get
            Return mDensity
        End Get
        Set(value As Double)
            If value > 0 And value < Double.MaxValue Then mDensity = value
        End Set
    End Property
    Public Property Material As Short
        Get
            Return mMaterial
        End Get
        Set(value As Short)
            ' The material number has no check, so any Short is accepted; New starts it at 1.
            mMaterial = value
        End Set
    End Property
    Public Property MaterialTorsionalStress As Double
        Get
            Return mMaterialTorsionalStress
        End Get
        Set(value As Double)
            If value > 0 And value < Double.MaxValue Then mMaterialTorsionalStress = value
        End Set
    End Property

    ''' <summary>
    ''' Separate from HookType: it starts at 0 and changes only through this setter, so setting one
    ''' never updates the other.
    ''' </summary>
    Public Property HookTypeResult As Short
        Get
            Return mHookTypeResult
        End Get
        Set(value As Short)
            mHookTypeResult = value
        End Set
    End Property
End Class
End Namespace
