' Holds the inputs, outputs, results and material data for one compression spring design as
' private fields behind properties. The constructor first creates a unit-of-measure object and a
' guide object. It then writes a fixed default design into the inputs and into the guide, so a new
' instance has values before any property is set. Most numeric input setters keep the old value
' unless the new one passes a range test, while output and result setters store whatever they
' receive. No calculation happens in this class, so outputs and results stay at zero until a
' caller writes them.
Namespace CompressionSpring
Friend Class SEERCompressionSpring
    'standard properties
    Private mUOM As SEERCommon.SEERUnitOfMeasureClass
    ''' <summary>
    ''' Public field that is also reachable through Guide; the constructor must create it before the
    ''' default settings are written into its members.
    ''' </summary>
    Public mGuide As SEERCompressionGuide
    ''' <summary>
    ''' The members take implicit values, DesignCheckTrue as 0 and DesignCheckFalse as 1, so an
    ''' mDesignCheck that was never assigned reads as DesignCheckTrue.
    ''' </summary>
    Public Enum SpringDesignCheck
        DesignCheckTrue
        DesignCheckFalse
    End Enum
    '****************************************************************************************************
    'INPUTS
    Dim mWireDia As Double
    Dim mSpringIndex As Double
    Dim mActiveCoils As Double
    Dim mOutsideDiameter As Double
    Dim mMeanDiameter As Double
    Dim mInsideDiameter As Double
    Dim mUnloadedLength As Double
    Dim mLengthAtAppliedLoad As Double
    Dim mLengthAtPreload As Double
    Dim mRequiredCompression As Double
    Dim mPreload As Double
    Dim mAppliedLoad As Double
    Dim mMinInsideDiameter As Double
    Dim mMaxOutsideDiameter As Double
    Dim mSelectAssemblyDimensionsInputs As SpringAssemblyDimension
    Dim mMinimumDeflection As Double
    Dim mMaximumDeflection As Double
    Dim mFatigue As SpringFatigue
    Dim mSaftyFactor As Double
    Dim mCoilDirection As SpringCoilDirection
    Dim mCoilingProcess As SpringCoilingProcess
    Dim mSpringEnds As CompressionSpringEnds
    Dim mDesignCheck As SpringDesignCheck
    Dim mBuckleCheckGuide As SpringBuckleCheckGuide

    'OUTPUTS
    Dim mPitchOfUnloadedSspring As Double
    Dim mDeflectionAtPreload As Double
    Dim mTotalDeflection As Double
    Dim mSpringConstant As Double
    Dim mWahlsStressFactor As Double
    Dim mShearStressAtPreload As Double
    Dim mShearStressAtAppliedLoad As Double
    Dim mTensileStrength As Double
    Dim mPermissibleShearStress As Double
    Dim mSolidLength As Double
    Dim mActiveCoilsResult As Double
    Dim mSpaceBetweenActiveCoils As Double

    'Results
    Dim mWireDiaResult As Double
    Dim mSpringIndexResult As Double
    Dim mOutsideDiameterResult As Double
    Dim mMeanDiameterResult As Double
    Dim mInsideDiameterResult As Double
    Dim mMinInsideDiameterResult As Double
    Dim mMaxOutsideDiameterResult As Double
    Dim mUnloadedLengthResult As Double
    Dim mLengthAtAppliedLoadResult As Double
    Dim mLengthAtPreloadResult As Double
    Dim mRequiredCompressionResult As Double
    Dim mMinimumDeflectionResult As Double
    Dim mMaximumDeflectionResult As Double
    Dim mPreloadResult As Double
    Dim mAppliedLoadResult As Double
    'Material Specifications
    Dim mModulusOfElasticity As Double
    Dim mDensity As Double
    Dim mMaterial As Short
    Dim mMaterialTensileStrength As Double

    ''' <summary>
    ''' Explicit values fix the integer behind each member, here and in the enums below, so
    ''' reordering members does not change their numbers.
    ''' </summary>
    Public Enum CompressionSpringEnds
        SpringEndsClosedUnground = 0
        SpringEndsClosedGround = 1
    End Enum
    Public Enum SpringAssemblyDimension
        LengthAppliedLoad = 0
        LengthPreload = 1
        SpringDeflection = 2
        LockedAssemblyDimension = 3
    End Enum
    Public Enum SpringBuckleCheckGuide
        BuckleCheckGuideNo = 0
        BuckleCheckGuideYes = 1
    End Enum
    Public Enum SpringCoilDirection
        CoilDirectionRight = 0
        CoilDirectionLeft = 1
    End Enum
    Public Enum SpringCoilingProcess
        CoilingProcessColdCoiled = 0
        CoilingProcessHotCoiled = 1
    End Enum
    Public Enum SpringFatigue
        FiniteLife = 0
        InfiniteLife = 1
    End Enum

    ''' <summary>
    ''' Writes the default design straight into the fields, so the setters' range tests are not
    ''' applied here. It needs mGuide to exist already, which is why New creates the guide before
    ''' calling it. Some defaults agree with each other: the mean diameter is the index times the
    ''' wire diameter (4 × 0.006 = 0.03) and also the average of the outside and inside diameters
    ''' ((0.0375 + 0.0225) / 2 = 0.03).
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mWireDia = 0.006
        mSpringIndex = 4
        mActiveCoils = 6
        mOutsideDiameter = 0.0375
        mMeanDiameter = 0.03
        mInsideDiameter = 0.0225
        mMinInsideDiameter = 0.02
        mMaxOutsideDiameter = 0.04
        mUnloadedLength = 0.08052
        ' Every length and deflection input gets a default whatever this selector holds, so any
        ' later selection finds a value already set.
        mSelectAssemblyDimensionsInputs = SpringAssemblyDimension.LengthAppliedLoad
        mLengthAtAppliedLoad = 0.07719
        mLengthAtPreload = 0.08
        mRequiredCompression = 0.009
        ' Defaults to the same 0.009 as the required compression.
        mMinimumDeflection = 0.009
        mMaximumDeflection = 0.02
        mFatigue = SpringFatigue.FiniteLife
        mSaftyFactor = 1
        ' The applied load default is three times the preload (900 against 300).
        mPreload = 300
        mAppliedLoad = 900
        mCoilDirection = SpringCoilDirection.CoilDirectionLeft
        mCoilingProcess = SpringCoilingProcess.CoilingProcessColdCoiled
        mSpringEnds = CompressionSpringEnds.SpringEndsClosedUnground
        mMaterialTensileStrength = 1100
        ' These settings go into the guide object, not into this class's fields, so they would
        ' throw if mGuide were Nothing.
        mGuide.CompressionLoading = SEERCompressionGuide.SpingLoading.StaticLoading
        mGuide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.SpringTesting
        mGuide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.None
        mGuide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.FindSpringIndex
        mGuide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.OuterDiameter
        mGuide.CompressionBuckleCheck = SEERCompressionGuide.BuckleCheck.BuckleCheckTrue
        mMaterial = 1
        mModulusOfElasticity = 81370.0#
        mDensity = 7850
    End Sub

    ''' <summary>
    ''' Order matters here: the unit-of-measure object and the guide are created first, and only
    ''' then are the defaults applied, because some defaults are written into the guide.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mUOM = New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
        mGuide = New SEERCompressionGuide
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' The setter silently keeps the old wire diameter when given zero, a negative value or NaN,
    ''' since each fails Value &gt; 0; positive infinity passes and is stored. Every other input
    ''' setter that tests Value &gt; 0 behaves the same way.
    ''' </summary>
    Public Property WireDia() As Double
        Get
            WireDia = mWireDia
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mWireDia = Value
            Else
            End If
        End Set
    End Property

    Public Property SpringIndex() As Double
        Get
            SpringIndex = mSpringIndex
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mSpringIndex = Value
            Else
            End If
        End Set
    End Property

    Public Property ActiveCoils() As Double
        Get
            ActiveCoils = mActiveCoils
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mActiveCoils = Value
            Else
            End If
        End Set
    End Property


    Public Property OutsideDiameter() As Double
        Get
            OutsideDiameter = mOutsideDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mOutsideDiameter = Value
            Else
            End If
        End Set
    End Property


    Public Property MeanDiameter() As Double
        Get
            MeanDiameter = mMeanDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mMeanDiameter = Value
            Else
            End If
        End Set
    End Property


    Public Property InsideDiameter() As Double
        Get
            InsideDiameter = mInsideDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mInsideDiameter = Value
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both limits are tested only for being positive. Nothing here compares them with each other
    ''' or with the inside and outside diameters.
    ''' </summary>
    Public Property MinInsideDiameter() As Double
        Get
            MinInsideDiameter = mMinInsideDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mMinInsideDiameter = Value
            Else
            End If
        End Set
    End Property

    Public Property MaxOutsideDiameter() As Double
        Get
            MaxOutsideDiameter = mMaxOutsideDiameter
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mMaxOutsideDiameter = Value
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter does not compare the unloaded length with the loaded lengths, so a length at
    ''' applied load greater than the unloaded length is accepted.
    ''' </summary>
    Public Property UnloadedLength() As Double
        Get
            UnloadedLength = mUnloadedLength
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mUnloadedLength = Value
            Else
            End If
        End Set
    End Property

    Public Property LengthAtAppliedLoad() As Double
        Get
            LengthAtAppliedLoad = mLengthAtAppliedLoad
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mLengthAtAppliedLoad = Value
            Else
            End If
        End Set
    End Property

    Public Property LengthAtPreload() As Double
        Get
            LengthAtPreload = mLengthAtPreload
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mLengthAtPreload = Value
            Else
            End If
        End Set
    End Property

    Public Property RequiredCompression() As Double
        Get
            RequiredCompression = mRequiredCompression
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                mRequiredCompression = Value
            Else
            End If
        End Set
    End Property


    ''' <summary>
    ''' Unlike the geometry inputs, the deflection limits accept zero, and the minimum is never
    ''' checked against the maximum.
    ''' </summary>
    Public Property MinimumDeflection() As Double
        Get
            MinimumDeflection = mMinimumDeflection
        End Get
        Set(ByVal Value As Double)
            If (Value >= 0) Then
                mMinimumDeflection = Value
            Else
            End If
        End Set
    End Property

    Public Property MaximumDeflection() As Double
        Get
            MaximumDeflection = mMaximumDeflection
        End Get
        Set(ByVal Value As Double)
            If (Value >= 0) Then
                mMaximumDeflection = Value
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the only numeric input setter with no range test, so zero and negative safety
    ''' factors are stored as given.
    ''' </summary>
    Public Property SaftyFactor() As Double
        Get
            SaftyFactor = mSaftyFactor
        End Get
        Set(ByVal Value As Double)
            mSaftyFactor = Value
        End Set
    End Property

    ''' <summary>
    ''' Preload and applied load both accept zero, and neither is compared with the other.
    ''' </summary>
    Public Property Preload() As Double
        Get
            Preload = mPreload
        End Get
        Set(ByVal Value As Double)
            If (Value >= 0) Then
                mPreload = Value
            Else
            End If
        End Set
    End Property

    Public Property AppliedLoad() As Double
        Get
            AppliedLoad = mAppliedLoad
        End Get
        Set(ByVal Value As Double)
            If (Value >= 0) Then
                mAppliedLoad = Value
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' Output setters store any value, including negatives and NaN, without a test; the same holds
    ''' for every property through SpaceBetweenActiveCoils.
    ''' </summary>
    Public Property PitchOfUnloadedSspring() As Double
        Get
            PitchOfUnloadedSspring = mPitchOfUnloadedSspring
        End Get
        Set(ByVal Value As Double)
            mPitchOfUnloadedSspring = Value
        End Set
    End Property

    Public Property DeflectionAtPreload() As Double
        Get
            DeflectionAtPreload = mDeflectionAtPreload
        End Get
        Set(ByVal Value As Double)
            mDeflectionAtPreload = Value
        End Set
    End Property

    Public Property TotalDeflection() As Double
        Get
            TotalDeflection = mTotalDeflection
        End Get
        Set(ByVal Value As Double)
            mTotalDeflection = Value
        End Set
    End Property


    Public Property SpringConstant() As Double
        Get
            SpringConstant = mSpringConstant
        End Get
        Set(ByVal Value As Double)
            mSpringConstant = Value
        End Set
    End Property

    Public Property WahlsStressFactor() As Double
        Get
            WahlsStressFactor = mWahlsStressFactor
        End Get
        Set(ByVal Value As Double)
            mWahlsStressFactor = Value
        End Set
    End Property

    Public Property ShearStressAtPreload() As Double
        Get
            ShearStressAtPreload = mShearStressAtPreload
        End Get
        Set(ByVal Value As Double)
            mShearStressAtPreload = Value
        End Set
    End Property

    Public Property ShearStressAtAppliedLoad() As Double
        Get
            ShearStressAtAppliedLoad = mShearStressAtAppliedLoad
        End Get
        Set(ByVal Value As Double)
            mShearStressAtAppliedLoad = Value
        End Set
    End Property

    Public Property TensileStrength() As Double
        Get
            TensileStrength = mTensileStrength
        End Get
        Set(ByVal Value As Double)
            mTensileStrength = Value
        End Set
    End Property

    Public Property PermissibleShearStress() As Double
        Get
            PermissibleShearStress = mPermissibleShearStress
        End Get
        Set(ByVal Value As Double)
            mPermissibleShearStress = Value
        End Set
    End Property

    Public Property SolidLength() As Double
        Get
            SolidLength = mSolidLength
        End Get
        Set(ByVal Value As Double)
            mSolidLength = Value
        End Set
    End Property

    Public Property ActiveCoilsResult() As Double
        Get
            ActiveCoilsResult = mActiveCoilsResult
        End Get
        Set(ByVal Value As Double)
            mActiveCoilsResult = Value
        End Set
    End Property

    Public Property SpaceBetweenActiveCoils() As Double
        Get
            SpaceBetweenActiveCoils = mSpaceBetweenActiveCoils
        End Get
        Set(ByVal Value As Double)
            mSpaceBetweenActiveCoils = Value
        End Set
    End Property

    ''' <summary>
    ''' An enum variable can hold an integer that has no named member, and none of the enum setters
    ''' rejects one.
    ''' </summary>
    Public Property SelectAssemblyDimensionsInputs() As SpringAssemblyDimension
        Get
            SelectAssemblyDimensionsInputs = mSelectAssemblyDimensionsInputs
        End Get
        Set(ByVal Value As SpringAssemblyDimension)
            mSelectAssemblyDimensionsInputs = Value
        End Set
    End Property

    Public Property Fatigue() As SpringFatigue
        Get
            Fatigue = mFatigue
        End Get
        Set(ByVal Value As SpringFatigue)
            mFatigue = Value
        End Set
    End Property

    Public Property CoilDirection() As SpringCoilDirection
        Get
            CoilDirection = mCoilDirection
        End Get
        Set(ByVal Value As SpringCoilDirection)
            mCoilDirection = Value
        End Set
    End Property
    Public Property CoilingProcess() As SpringCoilingProcess
        Get
            CoilingProcess = mCoilingProcess
        End Get
        Set(ByVal Value As SpringCoilingProcess)
            mCoilingProcess = Value
        End Set
    End Property

    Public Property SpringEnds() As CompressionSpringEnds
        Get
            SpringEnds = mSpringEnds
        End Get
        Set(ByVal Value As CompressionSpringEnds)
            mSpringEnds = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor gives this no default, so it reads DesignCheckTrue until it is set.
    ''' </summary>
    Public Property DesignCheck() As SpringDesignCheck
        Get
            DesignCheck = mDesignCheck
        End Get
        Set(ByVal Value As SpringDesignCheck)
            mDesignCheck = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads BuckleCheckGuideNo until set. It is separate from the guide's own buckle check
    ''' setting, which the constructor sets to BuckleCheckTrue.
    ''' </summary>
    Public Property BuckleCheckGuide() As SpringBuckleCheckGuide
        Get
            BuckleCheckGuide = mBuckleCheckGuide
        End Get
        Set(ByVal Value As SpringBuckleCheckGuide)
            mBuckleCheckGuide = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so the unit-of-measure object cannot be replaced after construction.
    ''' </summary>
    Public ReadOnly Property UOM() As SEERCommon.SEERUnitOfMeasureClass
        Get
            UOM = mUOM
        End Get
    End Property

    ''' <summary>
    ''' Assigning a new guide drops the defaults the constructor wrote into the old one; Nothing is
    ''' accepted without a check.
    ''' </summary>
    Public Property Guide() As SEERCompressionGuide
        Get
            Guide = mGuide
        End Get
        Set(value As SEERCompressionGuide)
            mGuide = value
        End Set
    End Property

    ''' <summary>
    ''' Result setters, like the output setters, store any value without a test.
    ''' </summary>
    Public Property WireDiaResult() As Double
        Get
            WireDiaResult = mWireDiaResult
        End Get
        Set(ByVal Value As Double)
            mWireDiaResult = Value
        End Set
    End Property


    Public Property SpringIndexResult() As Double
        Get
            SpringIndexResult = mSpringIndexResult
        End Get
        Set(ByVal Value As Double)
            mSpringIndexResult = Value
        End Set
    End Property


    Public Property OutsideDiameterResult() As Double
        Get
            OutsideDiameterResult = mOutsideDiameterResult
        End Get
        Set(ByVal Value As Double)
            mOutsideDiameterResult = Value
        End Set
    End Property


    Public Property MeanDiameterResult() As Double
        Get
            MeanDiameterResult = mMeanDiameterResult
        End Get
        Set(ByVal Value As Double)
            mMeanDiameterResult = Value
        End Set
    End Property


    Public Property InsideDiameterResult() As Double
        Get
            InsideDiameterResult = mInsideDiameterResult
        End Get
        Set(ByVal Value As Double)
            mInsideDiameterResult = Value
        End Set
    End Property


    Public Property MinInsideDiameterResult() As Double
        Get
            MinInsideDiameterResult = mMinInsideDiameterResult
        End Get
        Set(ByVal Value As Double)
            mMinInsideDiameterResult = Value
        End Set
    End Property


    Public Property MaxOutsideDiameterResult() As Double
        Get
            MaxOutsideDiameterResult = mMaxOutsideDiameterResult
        End Get
        Set(ByVal Value As Double)
            mMaxOutsideDiameterResult = Value
        End Set
    End Property

    Public Property UnloadedLengthResult() As Double
        Get
            UnloadedLengthResult = mUnloadedLengthResult
        End Get
        Set(ByVal Value As Double)
            mUnloadedLengthResult = Value
        End Set
    End Property


    Public Property LengthAtAppliedLoadResult() As Double
        Get
            LengthAtAppliedLoadResult = mLengthAtAppliedLoadResult
        End Get
        Set(ByVal Value As Double)
            mLengthAtAppliedLoadResult = Value
        End Set
    End Property


    Public Property LengthAtPreloadResult() As Double
        Get
            LengthAtPreloadResult = mLengthAtPreloadResult
        End Get
        Set(ByVal Value As Double)
            mLengthAtPreloadResult = Value
        End Set
    End Property


    Public Property RequiredCompressionResult() As Double
        Get
            RequiredCompressionResult = mRequiredCompressionResult
        End Get
        Set(ByVal Value As Double)
            mRequiredCompressionResult = Value
        End Set
    End Property


    Public Property MinimumDeflectionResult() As Double
        Get
            MinimumDeflectionResult = mMinimumDeflectionResult
        End Get
        Set(ByVal Value As Double)
            mMinimumDeflectionResult = Value
        End Set
    End Property

    Public Property PreloadResult() As Double
        Get
            PreloadResult = mPreloadResult
        End Get
        Set(ByVal Value As Double)
            mPreloadResult = Value
        End Set
    End Property


    Public Property AppliedLoadResult() As Double
        Get
            AppliedLoadResult = mAppliedLoadResult
        End Get
        Set(ByVal Value As Double)
            mAppliedLoadResult = Value
        End Set
    End Property

    Public Property MaximumDeflectionResult() As Double
        Get
            MaximumDeflectionResult = mMaximumDeflectionResult
        End Get
        Set(ByVal Value As Double)
            mMaximumDeflectionResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts a value only if it is above zero and below Double.MaxValue. Zero, negatives, NaN and
    ''' positive infinity all fail and leave the old value in place.
    ''' </summary>
    Public Property ModulusOfElasticity() As Double
        Get
            ModulusOfElasticity = mModulusOfElasticity
        End Get
        Set(ByVal Value As Double)
            If ((Value > 0) And (Value < Double.MaxValue)) Then
                mModulusOfElasticity = Value
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same range test as the modulus.
    ''' </summary>
    Public Property Density() As Double
        Get
            Density = mDensity
        End Get
        Set(ByVal Value As Double)
            If ((Value > 0) And (Value < Double.MaxValue)) Then
                mDensity = Value
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' No range test, so any Short is stored as the material code.
    ''' </summary>
    Public Property Material() As Short
        Get
            Material = mMaterial
        End Get
        Set(ByVal Value As Short)
            mMaterial = Value
        End Set
    End Property

    ''' <summary>
    ''' Same range test as the modulus. This is the material value, not the TensileStrength output.
    ''' </summary>
    Public Property MaterialTensileStrength() As Double
        Get
            MaterialTensileStrength = mMaterialTensileStrength
        End Get
        Set(ByVal Value As Double)
            If ((Value > 0) And (Value < Double.MaxValue)) Then
                mMaterialTensileStrength = Value
            Else
            End If
        End Set
    End Property

End Class
End Namespace
