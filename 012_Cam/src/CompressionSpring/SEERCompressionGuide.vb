' Records the options chosen in the compression-spring guide as six enum-typed properties, each a
' plain get and set over its own private field with no checks or side effects. Several enums give
' extra names to an existing member, so an alias and its target are the same stored number and
' cannot be told apart once read back. Every field starts at 0, which is the first member of its
' enum.
Namespace CompressionSpring
Friend Class SEERCompressionGuide

    Public Enum SpingDesignCriteria
        NewDesign
        SpringTesting
        ForceAnalysis
        ' The names the dialog's other pieces use for the first member.
        DesignSpecification = NewDesign
        SpringDimensions = NewDesign

    End Enum
    Public Enum SpingLoading
        StaticLoading
        FatigueLoading
        ''' <summary>
        ''' GroundLoading is 0, so a value set as GroundLoading reads back equal to StaticLoading;
        ''' FatigueLoading is the only other value, 1.
        ''' </summary>
        GroundLoading = StaticLoading

    End Enum


    Public Enum SpringConstraint

        None
        SpringDiameter
        Deflection
        LockedSpringConstraint
        ''' <summary>
        ''' DesignLoad and LoadDeflection both equal None, 0, so a constraint stored under either
        ''' name matches None in any comparison or Select Case.
        ''' </summary>
        DesignLoad = None
        LoadDeflection = None

    End Enum
    Public Enum SpringDimensions
        FindSpringIndex
        FindMeanDiameter
        LockedSpringDimensions
        ''' <summary>
        ''' DesignDiameter and MeanDiameter both equal FindSpringIndex, 0; FindMeanDiameter is 1 and
        ''' LockedSpringDimensions is 2.
        ''' </summary>
        DesignDiameter = FindSpringIndex
        MeanDiameter = FindSpringIndex
    End Enum
    Public Enum DiameterInputs

        OuterDiameter
        MeanDiameter
        InsideDiameter
        LockedDiameterInputs
        ''' <summary>
        ''' OutsideDiameter equals OuterDiameter, 0, which is also the field's default.
        ''' </summary>
        OutsideDiameter = OuterDiameter

    End Enum
    Public Enum BuckleCheck
        BuckleCheckFalse
        BuckleCheckTrue
    End Enum
    ''' <summary>The buckle check as the calculation hand-over names it; same values as BuckleCheck.</summary>
    Public Enum SpringBuckleCheck
        BuckleCheckNo = BuckleCheck.BuckleCheckFalse
        BuckleCheckYes = BuckleCheck.BuckleCheckTrue
    End Enum
    Private mCompressionLoading As SpingLoading
    Private mCompressionDesignCriteria As SpingDesignCriteria
    Private mCompressionSpringConstraint As SpringConstraint
    Private mCompressionSpringDimensions As SpringDimensions
    Private mCompressionDiameterInputs As DiameterInputs
    Private mCompressionBuckleCheck As BuckleCheck

    Public Property CompressionLoading() As SpingLoading
        Get
            CompressionLoading = mCompressionLoading
        End Get
        Set(ByVal value As SpingLoading)
            mCompressionLoading = value
        End Set
    End Property

    Public Property CompressionDesignCriteria() As SpingDesignCriteria
        Get
            CompressionDesignCriteria = mCompressionDesignCriteria
        End Get
        Set(ByVal value As SpingDesignCriteria)
            mCompressionDesignCriteria = value
        End Set
    End Property

    Public Property CompressionSpringConstraint() As SpringConstraint
        Get
            CompressionSpringConstraint = mCompressionSpringConstraint
        End Get
        Set(ByVal value As SpringConstraint)
            mCompressionSpringConstraint = value
        End Set
    End Property

    Public Property CompressionSpringDimensions() As SpringDimensions
        Get
            CompressionSpringDimensions = mCompressionSpringDimensions
        End Get
        Set(ByVal value As SpringDimensions)
            mCompressionSpringDimensions = value
        End Set
    End Property

    Public Property CompressionDiameterInputs() As DiameterInputs
        Get
            CompressionDiameterInputs = mCompressionDiameterInputs
        End Get
        Set(ByVal value As DiameterInputs)
            mCompressionDiameterInputs = value
        End Set
    End Property

    ''' <summary>
    ''' Holds BuckleCheckFalse (0) or BuckleCheckTrue (1); converting it to SpringBuckleCheck keeps
    ''' the same number.
    ''' </summary>
    Public Property CompressionBuckleCheck() As BuckleCheck
        Get
            CompressionBuckleCheck = mCompressionBuckleCheck
        End Get
        Set(ByVal value As BuckleCheck)
            mCompressionBuckleCheck = value
        End Set
    End Property

End Class
End Namespace
