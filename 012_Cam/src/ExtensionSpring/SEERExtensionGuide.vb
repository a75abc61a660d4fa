Namespace ExtensionSpring
''' <summary>
'''  Represents the guide parameters for Extension Spring
'''  It contains the properties Guide Screen 
''' </summary>
''' <remarks></remarks>
Class SEERExtensionGuide
    'Append all variables to represents Guide parameter for EXtension Spring
    'Add more properties as and when needed. Refer to Interference Fit

    Public Enum DesignCriteria
        ''' <summary>
        ''' Enum values are fixed integers. The first member of each enum is 0, so it is also the
        ''' default of a new SEERExtensionGuide.
        ''' </summary>
        NewDesign = 0
        SpringTesting = 1
        ForceAnalysis = 2
        ' The names the dialog's other pieces use for the first member.
        DesignProduct = NewDesign
        AssemblyDimensions = NewDesign
        ShotPeen = NewDesign
    End Enum

    Public Enum DiameterInputs

        OuterDiameter = 0
        MeanDiameter = 1
        InsideDiameter = 2
        ''' <summary>
        ''' LockedDiameterInputs is the last member and comes after the three diameter choices.
        ''' </summary>
        LockedDiameterInputs = 3
        OutsideDiameter = OuterDiameter
    End Enum

    Public Enum SpringCondition

        ''' <summary>
        ''' The default here is WithInitialTension, which is 0.
        ''' </summary>
        WithInitialTension = 0
        WithoutInitialTension = 1
        InitialTension = WithInitialTension

    End Enum

    Public Enum SpringDimensions

        FindSpringIndex = 0
        FindMeanDiameter = 1
        LockedSpringDimensions = 2
        UnknownDimensions = FindSpringIndex
        FindOuterDiameter = FindSpringIndex
    End Enum

    Public Enum DesignMethod

        Method1 = 0
        Method2 = 1
        Method3 = 2
        Method4 = 3
        Method5 = 4
        ''' <summary>
        ''' LockedDesignMethod is 5, after the five methods numbered 0 to 4.
        ''' </summary>
        LockedDesignMethod = 5
        UnknownDesign = Method1
    End Enum

    Public Enum OutParameters

        FreelengthGuide = 0
        TotalNoCoils = 1
        HookSize = 2
        LockedOutParameters = 3
        UnknownOutParameters = FreelengthGuide
        ActiveCoils = FreelengthGuide
    End Enum

    ''' <summary>
    ''' These fields start at 0: WithInitialTension, NewDesign, Method1, FindSpringIndex,
    ''' OuterDiameter and FreelengthGuide, until the Guide screen sets them.
    ''' </summary>
    Private mExtensionSpringCondition As SpringCondition

    Private mExtensionDesignCriteria As DesignCriteria
    Private mExtensionDesignMethod As DesignMethod
    Private mExtensionSpringDimensions As SpringDimensions
    Private mExtensionDiameterInputs As DiameterInputs
    Private mExtensionOutParameters As OutParameters

    ''' <summary>
    ''' Property, to set/get "Spring Condition" in the Guide Screen.
    ''' </summary>
    ''' <value>spConditionGuid enum values: (SpringCondition Type)</value>
    ''' <returns>enum value SpringCondition object type</returns>
    ''' <remarks></remarks>
    Public Property ExtensionSpringCondition() As SpringCondition
        Get
            ExtensionSpringCondition = mExtensionSpringCondition
        End Get

        Set(ByVal value As SpringCondition)
            ' The setter does not check the value, so any integer cast to the enum is stored as
            ' given.
            mExtensionSpringCondition = value
        End Set

    End Property

    ''' <summary>
    ''' Property, to set/get "Design Criteria" in the Guid Screen
    ''' </summary>
    ''' <value>dcGuid enum values: (Design Criteria Type)</value>
    ''' <returns>enum value DesignCriteria object type</returns>
    ''' <remarks></remarks>
    Public Property ExtensionDesignCriteria() As DesignCriteria

        Get
            ExtensionDesignCriteria = mExtensionDesignCriteria
        End Get

        Set(ByVal value As DesignCriteria)
            mExtensionDesignCriteria = value
        End Set

    End Property

    ''' <summary>
    ''' Property, to set/get "Design Method" in the Guid screen 
    ''' </summary>
    ''' <value>dmGuid enum values: (Design Method Type)</value>
    ''' <returns>enum value DesignMethod object type</returns>
    ''' <remarks></remarks>
    Public Property ExtensionDesignMethod() As DesignMethod

        Get
            ExtensionDesignMethod = mExtensionDesignMethod
        End Get

        Set(ByVal value As DesignMethod)
            mExtensionDesignMethod = value
        End Set

    End Property

    ''' <summary>
    ''' Property, to set/get "Spring Dimensions" in the Guide Screen
    ''' </summary>
    ''' <value>sdGuid enum values: (Spring Dimensions Type)</value>
    ''' <returns>enum value SpringDimensions object type</returns>
    ''' <remarks></remarks>
    Public Property ExtensionSpringDimensions() As SpringDimensions

        Get
            ExtensionSpringDimensions = mExtensionSpringDimensions
        End Get

        Set(ByVal value As SpringDimensions)
            mExtensionSpringDimensions = value
        End Set
    End Property

    ''' <summary>
    ''' Property, to set/get "Diameter Inputs" in the guide screen 
    ''' </summary>
    ''' <value>diGuid enum values: (Diameter Inputs Type)</value>
    ''' <returns>Enum value DiameterInputs object type</returns>
    ''' <remarks></remarks>
    Public Property ExtensionDiameterInputs() As DiameterInputs
        Get
            ExtensionDiameterInputs = mExtensionDiameterInputs
        End Get

        Set(ByVal value As DiameterInputs)
            mExtensionDiameterInputs = value
        End Set
    End Property

    ''' <summary>
    ''' Property, to set/get "Out Parameters" in the Guide Screen
    ''' </summary>
    ''' <value>opGuid enum values: (Out Parameters Type)</value>
    ''' <returns>Enum value OutParameters object type</returns>
    ''' <remarks></remarks>
    Public Property ExtensionOutParameters() As OutParameters
        Get
            ExtensionOutParameters = mExtensionOutParameters
        End Get

        Set(ByVal value As OutParameters)
            mExtensionOutParameters = value
        End Set
    End Property

End Class
End Namespace
