' Holds one rack's chosen option for each of six settings, each typed by a nested enumeration
' whose extra members are aliases that share the value of an earlier member. Each property reads
' and writes its backing field directly without validation, so any integer cast to the enum type
' is kept as given.
Namespace RackGear
''' <summary>
''' An Enumeration class that helps in distinguishing different types of racks.
''' </summary>
Friend Class SEERRackGuide
    Enum RackType
        RectangularRack
        CircularRackExternal
        CircularRackInternal
        ''' <summary>
        ''' These aliases share value 0 with RectangularRack, so code comparing TypeOfRack cannot
        ''' tell a linear or spur rack from a rectangular one.
        ''' </summary>
        LinearRack = RectangularRack
        SpurRack = RectangularRack
    End Enum

    Enum SpanCalculation
        FindNoOfTeethOnRack
        FindAngularRackTravel
        FindLinearRackTravel
        ''' <summary>
        ''' Both aliases equal 0, the same as FindNoOfTeethOnRack, so an unspecified span
        ''' calculation compares equal to a tooth-count request.
        ''' </summary>
        NonSpecified = FindNoOfTeethOnRack
        NoSpanCalculations = FindNoOfTeethOnRack
    End Enum

    Enum RackUnitCorrection
        Standard
        User
        ''' <summary>
        ''' NonSpecified and Zero equal Standard (0), the same pattern used in RackFaceWidth below.
        ''' </summary>
        NonSpecified = Standard
        Zero = Standard
    End Enum

    Enum RackFaceWidth
        Standard
        User
        NonSpecified = Standard
        Zero = Standard
    End Enum

    Enum RackOutGeometricalParameters
        FindCenterDistance
        FindNoOfTeeth
        NonSpecified = FindCenterDistance
        Defined = FindCenterDistance
    End Enum

    Enum RackAssemblyRelation
        Yes
        No
        Locked
        ''' <summary>
        ''' Mate and AssemblyWithMates equal Yes (0), Independent equals No (1), and Collinear
        ''' equals Locked (2).
        ''' </summary>
        Mate = Yes
        Collinear = Locked
        Independent = No
        AssemblyWithMates = Yes
    End Enum

    ''' <summary>
    ''' Fields start at 0, so a new instance reports RectangularRack, FindNoOfTeethOnRack, Standard,
    ''' Yes and FindCenterDistance until the properties are set.
    ''' </summary>
    Private mTypeOfRack As RackType
    Private mRackSpanCalculation As SpanCalculation
    Private mUnitCorrection As RackUnitCorrection
    Private mFaceWidth As RackFaceWidth
    Private mAssemblyRelation As RackAssemblyRelation
    Private mOutputGeometricalParameters As RackOutGeometricalParameters

    Public Property OutputGeometricalParameters() As RackOutGeometricalParameters
        Get
            Return mOutputGeometricalParameters
        End Get
        Set(value As RackOutGeometricalParameters)
            mOutputGeometricalParameters = value
        End Set
    End Property
    Public Property AssemblyRelation() As RackAssemblyRelation
        Get
            Return mAssemblyRelation
        End Get
        Set(value As RackAssemblyRelation)
            mAssemblyRelation = value
        End Set
    End Property
    Public Property TypeOfRack() As RackType
        Get
            Return mTypeOfRack
        End Get
        Set(value As RackType)
            mTypeOfRack = value
        End Set
    End Property

    Public Property RackSpanCalculation() As SpanCalculation
        Get
            Return mRackSpanCalculation
        End Get
        Set(value As SpanCalculation)
            mRackSpanCalculation = value
        End Set
    End Property
    Public Property UnitCorrection() As RackUnitCorrection
        Get
            Return mUnitCorrection
        End Get
        Set(value As RackUnitCorrection)
            mUnitCorrection = value
        End Set
    End Property
    Public Property FaceWidth() As RackFaceWidth
        Get
            Return mFaceWidth
        End Get
        Set(value As RackFaceWidth)
            mFaceWidth = value
        End Set
    End Property

End Class
End Namespace
