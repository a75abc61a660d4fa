' Holds one choice per option for a spur gear design. Each choice sits in a private field and is
' read or written through a matching property, with no validation and no side effects. Several
' enums give a second name to an existing member, so both names store and compare as the same
' number. No field is initialised, so a new instance starts with every option at value 0.
Namespace SpurGear
Friend Class SEERSpurGuide
    Public Enum SpurGearType
        ExternalGear = 0
        InternalGear = 1
        ''' <summary>
        ''' Independent shares value 0 with ExternalGear, so after it is stored it compares equal to
        ''' ExternalGear and the two cannot be told apart.
        ''' </summary>
        Independent = ExternalGear
    End Enum
    Public Enum SpurOutputGeometricParameter
        TeethAndModule = 0
        Teeth = 1
        CenterDistance = 2
        ''' <summary>
        ''' Diameter is the same value as TeethAndModule, so a check for either name matches both.
        ''' </summary>
        Diameter = TeethAndModule
    End Enum
    Public Enum SpurStrengthCalulation
        Simple = 0
        Advanced = 1
        ''' <summary>
        ''' Power aliases Simple (0), so choosing Power selects the same stored value as Simple.
        ''' </summary>
        Power = Simple
    End Enum
    Public Enum SpurReachingCenterDistance
        TeethCorrection = 0
        HelixDirection = 1
    End Enum
    Public Enum SpurLoadCalculation
        FindTorque = 0
        FindPower = 1
        FindSpeed = 2
        ''' <summary>
        ''' FindForce reuses FindTorque's value 0, so code that branches on the stored value cannot
        ''' distinguish a force request from a torque request.
        ''' </summary>
        FindForce = FindTorque
    End Enum
    Public Enum SpurDistributionCorrection
        User = 0
        InGearRatio = 1
        InReverseRatio = 2
        Toaddendums = 3
    End Enum
    Public Enum SpurStrengthCalculation2
        StrengthCheck = 0
        MaterialValues = 1
        ''' <summary>
        ''' Force is the same value as StrengthCheck, the default 0.
        ''' </summary>
        Force = StrengthCheck
    End Enum
    Public Enum SpurFaceWidthValues
        UserValues = 0
        Designed = 1
        ''' <summary>
        ''' NonStandard aliases UserValues, the default 0.
        ''' </summary>
        NonStandard = UserValues
    End Enum
    Public Enum SpurAssemblyRelations
        Yes = 0
        No = 1
        Locked = 2
    End Enum
    ''' <summary>
    ''' This enum has the same members and values as SpurAssemblyRelations, but it is a distinct
    ''' type. Under Option Strict, moving a value between the two needs an explicit conversion.
    ''' </summary>
    Public Enum SpurAdvancedCalculations
        Yes = 0
        No = 1
        Locked = 2
    End Enum
    ''' <summary>
    ''' Each field defaults to 0, the first member of its enum, until its property setter runs.
    ''' </summary>
    Private mGearType As SpurGearType
    Private mOutGeometricParam As SpurOutputGeometricParameter
    Private mStrengthCalculation As SpurStrengthCalulation
    Private mReachingCenterDistance As SpurReachingCenterDistance
    Private mLoadCalculation As SpurLoadCalculation
    Private mDistributionCorrection As SpurDistributionCorrection
    Private mStrengthCalculation2 As SpurStrengthCalculation2
    Private mFaceWidthValues As SpurFaceWidthValues
    Private mAssemblyRelation As SpurAssemblyRelations
    Private mAdvancedCalculations As SpurAdvancedCalculations

    ''' <summary>
    ''' Each setter stores the value as given. A VB enum can hold any integer cast to it, so an
    ''' undefined value such as 7 is kept and returned unchanged.
    ''' </summary>
    Public Property AssemblyRelation() As SpurAssemblyRelations
        Get
            ' Assigning to the property name sets the getter's result, the same as a Return
            ' statement.
            AssemblyRelation = mAssemblyRelation
        End Get
        Set(ByVal Value As SpurAssemblyRelations)
            mAssemblyRelation = Value
        End Set
    End Property
    Public Property AdvancedCalculations() As SpurAdvancedCalculations
        Get
            AdvancedCalculations = mAdvancedCalculations
        End Get
        Set(ByVal Value As SpurAdvancedCalculations)
            mAdvancedCalculations = Value
        End Set
    End Property
    Public Property GearType() As SpurGearType
        Get
            GearType = mGearType
        End Get
        Set(ByVal Value As SpurGearType)
            mGearType = Value
        End Set
    End Property
    Public Property OutGeometricParameter() As SpurOutputGeometricParameter
        Get
            OutGeometricParameter = mOutGeometricParam
        End Get
        Set(ByVal Value As SpurOutputGeometricParameter)
            mOutGeometricParam = Value
        End Set
    End Property
    Public Property StrengthCalculation() As SpurStrengthCalulation
        Get
            StrengthCalculation = mStrengthCalculation
        End Get
        Set(ByVal Value As SpurStrengthCalulation)
            mStrengthCalculation = Value
        End Set
    End Property
    Public Property ReachingCenterDistance() As SpurReachingCenterDistance
        Get
            ReachingCenterDistance = mReachingCenterDistance
        End Get
        Set(ByVal Value As SpurReachingCenterDistance)
            mReachingCenterDistance = Value
        End Set
    End Property
    Public Property LoadCalculation() As SpurLoadCalculation
        Get
            LoadCalculation = mLoadCalculation
        End Get
        Set(ByVal Value As SpurLoadCalculation)
            mLoadCalculation = Value
        End Set
    End Property
    Public Property DistributionCorrection() As SpurDistributionCorrection
        Get
            DistributionCorrection = mDistributionCorrection
        End Get
        Set(ByVal Value As SpurDistributionCorrection)
            mDistributionCorrection = Value
        End Set
    End Property
    Public Property StrengthCalculation2() As SpurStrengthCalculation2
        Get
            StrengthCalculation2 = mStrengthCalculation2
        End Get
        Set(ByVal Value As SpurStrengthCalculation2)
            mStrengthCalculation2 = Value
        End Set
    End Property
    Public Property FaceWidthValues() As SpurFaceWidthValues
        Get
            FaceWidthValues = mFaceWidthValues
        End Get
        Set(ByVal Value As SpurFaceWidthValues)
            mFaceWidthValues = Value
        End Set
    End Property
End Class
End Namespace
