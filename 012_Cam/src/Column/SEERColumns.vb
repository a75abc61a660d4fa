' Holds the inputs and outputs of a column buckling check as a plain property bag; nothing in this
' class computes any result. Input setters silently ignore out-of-range values and keep the
' previous value, so the constructor's defaults survive invalid assignments. Output setters store
' whatever they are given without checks. Sections exposes a ColumnSections instance created
' together with the object.
Namespace Column
    Friend Class SEERColumns

        ''' <summary>
        ''' Created eagerly, so Sections starts non-null; the setter has no null check, so assigning
        ''' Nothing replaces it.
        ''' </summary>
        Private mSections As New ColumnSections

        Public Property Sections() As ColumnSections
            Get
                Return mSections
            End Get
            Set(ByVal Value As ColumnSections)
                mSections = Value
            End Set
        End Property

#Region "Inputs"
        Private mMaximumAxialForce As Double
        Public Property MaximumAxialForce() As Double
            Get
                Return mMaximumAxialForce
            End Get
            Set(ByVal Value As Double)
                ' Only strictly positive forces are stored; zero, negative or NaN values are
                ' dropped and the previous value (1000 by default) stays.
                If Value > 0 = True Then
                    mMaximumAxialForce = Value
                End If
            End Set
        End Property

        Private mCoefficientOfEndCondition As Double
        Public Property CoefficientOfEndCondition() As Double
            Get
                Return mCoefficientOfEndCondition
            End Get
            Set(ByVal Value As Double)
                ' Only exactly zero is rejected, so negative end-condition coefficients are stored
                ' as given.
                If (Value <> 0) = True Then
                    mCoefficientOfEndCondition = Value
                End If
            End Set
        End Property

        Private mSafetyFactor As Double
        Public Property SafetyFactor() As Double
            Get
                Return mSafetyFactor
            End Get
            Set(ByVal Value As Double)
                ' Open interval: 1 and 26 are both rejected, while 1.5 (the default) or 25.9 are
                ' stored. Rejected values leave the old factor in place with no error.
                If (Value > 1) And (Value < 26) Then
                    mSafetyFactor = Value
                End If
            End Set
        End Property

        Private mMaterialSelected As String
        Public Property MaterialSelected() As String
            Get
                Return mMaterialSelected
            End Get
            Set(ByVal Value As String)
                ' Stored without validation; the constructor sets "1".
                mMaterialSelected = Value
            End Set
        End Property

        Private mYieldStrength As Double
        Public Property YieldStrength() As Double
            Get
                Return mYieldStrength
            End Get
            Set(ByVal Value As Double)
                ' Requires 0 < Value < Double.MaxValue, which rejects zero, negatives,
                ' Double.MaxValue itself and +Infinity. NaN fails both comparisons and is dropped
                ' too. The same rule guards ModulusOfElasticity, PoissonRatio and SpecificMass.
                If Value > 0 And Value < Double.MaxValue Then
                    mYieldStrength = Value
                End If
            End Set
        End Property

        Private mModulusOfElasticity As Double
        Public Property ModulusOfElasticity() As Double
            Get
                Return mModulusOfElasticity
            End Get
            Set(ByVal Value As Double)
                If Value > 0 And Value < Double.MaxValue Then
                    mModulusOfElasticity = Value
                End If
            End Set
        End Property

        Private mPoissonRatio As Double
        Public Property PoissonRatio() As Double
            Get
                Return mPoissonRatio
            End Get
            Set(ByVal Value As Double)
                ' Same positive-and-below-MaxValue rule as the other material inputs, so a ratio
                ' of 0 is refused while 0.3 (the default) is kept.
                If Value > 0 And Value < Double.MaxValue Then
                    mPoissonRatio = Value
                End If
            End Set
        End Property

        Private mSpecificMass As Double
        Public Property SpecificMass() As Double
            Get
                Return mSpecificMass
            End Get
            Set(ByVal Value As Double)
                If Value > 0 And Value < Double.MaxValue Then
                    mSpecificMass = Value
                End If
            End Set
        End Property

#End Region

#Region "Outputs"
        ''' <summary>
        ''' Output fields start at 0, except DesignCriteria, and their setters accept any value,
        ''' including negatives and NaN.
        ''' </summary>
        Private mReducedLength As Double ' 1
        Public Property ReducedLength() As Double
            Get
                Return mReducedLength
            End Get
            Set(ByVal Value As Double)
                mReducedLength = Value
            End Set
        End Property

        Private mSectionArea As Double 'An 2
        Public Property SectionArea() As Double
            Get
                Return mSectionArea
            End Get
            Set(ByVal Value As Double)
                mSectionArea = Value
            End Set
        End Property

        Private mLeastMomentOfInertia As Double 'In 3
        Public Property LeastMomentOfInertia() As Double
            Get
                Return mLeastMomentOfInertia
            End Get
            Set(ByVal Value As Double)
                mLeastMomentOfInertia = Value
            End Set
        End Property

        Private mLeastRadiusOfGyration As Double 'corresponds to the governing leading the less steiffness 4
        Public Property LeastRadiusOfGyration() As Double
            Get
                Return mLeastRadiusOfGyration
            End Get
            Set(ByVal Value As Double)
                mLeastRadiusOfGyration = Value
            End Set
        End Property

        Private mSlendernessRatio As Double
        Public Property SlendernessRatio() As Double
            Get
                Return mSlendernessRatio
            End Get
            Set(ByVal Value As Double)
                mSlendernessRatio = Value
            End Set
        End Property

        Private mStrengthCheck As String '5 'if calculated stress meet the criteria for selecting buckling stress
        ''' <summary>
        ''' The public name is StrenghtCheck, which differs from the field name; any code that binds
        ''' to or sets it must use this exact spelling.
        ''' </summary>
        Public Property StrenghtCheck() As String
            Get
                Return mStrengthCheck
            End Get
            Set(ByVal Value As String)
                mStrengthCheck = Value
            End Set
        End Property

        Private mPressureStress As Double '6
        Public Property PressureStress() As Double
            Get
                Return mPressureStress
            End Get
            Set(ByVal Value As Double)
                mPressureStress = Value
            End Set
        End Property

        Private mRankinCriticalStress As Double
        Public Property RankinCriticalStress() As Double
            Get
                Return mRankinCriticalStress
            End Get
            Set(ByVal Value As Double)
                mRankinCriticalStress = Value
            End Set
        End Property

        Private mEulerCriticalStress As Double
        Public Property EulerCriticalStress() As Double
            Get
                Return mEulerCriticalStress
            End Get
            Set(ByVal Value As Double)
                mEulerCriticalStress = Value
            End Set
        End Property

        Private mJohnsonCriticalStress As Double
        Public Property JohnsonCriticalStress() As Double
            Get
                Return mJohnsonCriticalStress
            End Get
            Set(ByVal Value As Double)
                mJohnsonCriticalStress = Value
            End Set
        End Property

        Private mCalculatedSafetyFacor As Double
        Public Property CalculatedSafetyFacor() As Double
            Get
                Return mCalculatedSafetyFacor
            End Get
            Set(ByVal Value As Double)
                mCalculatedSafetyFacor = Value
            End Set
        End Property

        ''' <summary>
        ''' Initialised to 1 by the field initializer, so it is already 1 before the constructor
        ''' body runs. The setter accepts any Short.
        ''' </summary>
        Private mDesignCriteria As Short = 1

        Public Property DesignCriteria() As Short
            Get
                Return mDesignCriteria
            End Get
            Set(ByVal Value As Short)
                mDesignCriteria = Value
            End Set
        End Property

        Private mCalculatedMinimumMaterialYieldStrength As Double
        Public Property CalculatedMinimumMaterialYieldStrength() As Double
            Get
                Return mCalculatedMinimumMaterialYieldStrength
            End Get
            Set(ByVal Value As Double)
                mCalculatedMinimumMaterialYieldStrength = Value
            End Set
        End Property

        Private mMaterialModulusOfElasticity As Double
        ''' <summary>
        ''' Rejects zero, negatives and NaN but has no upper bound, unlike ModulusOfElasticity, so
        ''' +Infinity is accepted. This field is independent of mModulusOfElasticity: both start at
        ''' 206000, but setting one never changes the other.
        ''' </summary>
        Public Property MaterialModulusOfElasticity() As Double
            Set(ByVal Value As Double)
                If Value > 0 Then
                    mMaterialModulusOfElasticity = Value
                End If
            End Set
            Get

                Return mMaterialModulusOfElasticity
            End Get
        End Property


#End Region

        ''' <summary>
        ''' Writes the backing fields directly, so the setter checks are bypassed. Every default
        ''' lies inside its setter's accepted range (for example 1.5 is inside (1, 26)), so
        ''' re-assigning a default through its property keeps the same value.
        ''' </summary>
        Public Sub New()
            mMaximumAxialForce = 1000
            mCoefficientOfEndCondition = 0.7
            mSafetyFactor = 1.5
            mMaterialSelected = "1"
            mYieldStrength = 222
            mModulusOfElasticity = 206000
            mPoissonRatio = 0.3
            mSpecificMass = 7850
            mMaterialModulusOfElasticity = 206000
        End Sub

    End Class
End Namespace
