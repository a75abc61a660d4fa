' Keeps the user's chain design choices as five enum-valued settings, each a plain property over a
' private field with no checks or side effects. Other code reads the chosen options from here and
' writes them back, so whatever was written last is what every reader sees.
Option Strict Off
Option Explicit On

Namespace Chain
Friend Class SEERChainsGuide
    Public Enum ChainsDesignCriteria
        BasedOnCenterDistance
        BasedOnChainLinks
    End Enum
    Public Enum ChainsDesignMethod
        BasedOnSprocketTeeth
        BasedOnTransmissionRatio
        ''' <summary>
        ''' BasedOnSprocketPCD has the same value, 0, as BasedOnSprocketTeeth, so a stored
        ''' DesignMethod cannot tell the two apart. In a Select Case that names both, the first
        ''' matching case always wins.
        ''' </summary>
        BasedOnSprocketPCD = BasedOnSprocketTeeth
    End Enum
    Public Enum ChainsLoadCalculation
        CalculateTorque
        CalculatePower
        CalculateSpeed
    End Enum
    Public Enum ChainsNumOfChainLinks
        OddOREven
        OnlyEven
        ''' <summary>
        ''' OddEven is the same value, 0, as OddOREven, so either name stores and compares
        ''' identically.
        ''' </summary>
        OddEven = OddOREven
    End Enum
    Public Enum ChainsAssemblyRelation
        Yes
        No
        Locked
    End Enum
    ''' <summary>
    ''' Until a setter runs, each field holds its enum's zero member: BasedOnCenterDistance,
    ''' BasedOnSprocketTeeth, CalculateTorque, OddOREven and Yes.
    ''' </summary>
    Private mDesighnCriteria As ChainsDesignCriteria
    Private mDesignMethod As ChainsDesignMethod
    Private mLoadCalculation As ChainsLoadCalculation
    Private mNumOfChainLinks As ChainsNumOfChainLinks
    Private mAssemblyRelation As ChainsAssemblyRelation
    Public Property AssemblyRelation() As ChainsAssemblyRelation
        Get
            AssemblyRelation = mAssemblyRelation
        End Get
        Set(ByVal Value As ChainsAssemblyRelation)
            mAssemblyRelation = Value
        End Set
    End Property
    Public Property DesignCriteria() As ChainsDesignCriteria
        Get
            DesignCriteria = mDesighnCriteria
        End Get
        Set(ByVal Value As ChainsDesignCriteria)
            mDesighnCriteria = Value
        End Set
    End Property
    Public Property DesignMethod() As ChainsDesignMethod
        Get
            DesignMethod = mDesignMethod
        End Get
        Set(ByVal Value As ChainsDesignMethod)
            mDesignMethod = Value
        End Set
    End Property
    Public Property LoadCalculation() As ChainsLoadCalculation
        Get
            LoadCalculation = mLoadCalculation
        End Get
        Set(ByVal Value As ChainsLoadCalculation)
            mLoadCalculation = Value
        End Set
    End Property
    Public Property NumOfChainLinks() As ChainsNumOfChainLinks
        Get
            NumOfChainLinks = mNumOfChainLinks
        End Get
        Set(ByVal Value As ChainsNumOfChainLinks)
            mNumOfChainLinks = Value
        End Set
    End Property
End Class
End Namespace
