' Holds the option choices for a worm gear calculation as seven enum-typed settings. Each setting
' lives in its own private field and is exposed through a read/write property with no checks or
' side effects, so the class only stores and returns what callers assign.
Namespace WormGear
Friend Class SEERWormGearGuide
    ''' <summary>
    ''' Used for both WithFan and OilCooling; Checked is 0, so a new instance reports both as
    ''' Checked.
    ''' </summary>
    Public Enum WormGearCooling
        [Checked] = 0
        [Unchecked] = 1
    End Enum
    Public Enum WormGearDesignMethod
        BasedOnWormDiametralQuotient = 0
        BasedOnTransmissionRatio = 1
        ''' <summary>
        ''' These aliases share value 0 with BasedOnWormDiametralQuotient, so comparisons treat them
        ''' as equal, and converting 0 to text does not reliably give one particular name.
        ''' </summary>
        BasedOnDiametralRatio = BasedOnWormDiametralQuotient
        BasedOnDiametralQuotien = BasedOnWormDiametralQuotient
    End Enum
    Public Enum WormGearDriver
        Worm = 0
        WormWheel = 1
    End Enum
    Public Enum WormGearGeometricalParameters
        FindModule = 0
        FindCenterDistance = 1
        ''' <summary>
        ''' FindAxialModule is the same value as FindModule, so either selects the first option.
        ''' </summary>
        FindAxialModule = FindModule
    End Enum
    Public Enum WormGearLoad
        FindPower = 0
        FindTorque = 1
        FindSpeed = 2
    End Enum
    Public Enum WormGearLubrication
        SplashLubrication = 0
        PressurizedOilLubrication = 1
        ''' <summary>
        ''' NotSelected is 2, not the default; a new instance starts at SplashLubrication because it
        ''' is 0.
        ''' </summary>
        NotSelected = 2
    End Enum
    ''' <summary>
    ''' None of these fields is initialized, so each starts at the member whose value is 0 in its
    ''' enum.
    ''' </summary>
    Private mGeometricalParameters As WormGearGeometricalParameters
    Private mDesignMethod As WormGearDesignMethod
    Private mLoad As WormGearLoad
    Private mDriver As WormGearDriver
    Private mLubrication As WormGearLubrication
    Private mWithFan As WormGearCooling
    Private mOilCooling As WormGearCooling

    Public Property GeometricalParameters() As WormGearGeometricalParameters
        Get
            GeometricalParameters = mGeometricalParameters
        End Get
        Set(ByVal Value As WormGearGeometricalParameters)
            mGeometricalParameters = Value
        End Set
    End Property
    Public Property DesignMethod() As WormGearDesignMethod
        Get
            DesignMethod = mDesignMethod
        End Get
        Set(ByVal Value As WormGearDesignMethod)
            mDesignMethod = Value
        End Set
    End Property
    Public Property Load() As WormGearLoad
        Get
            Load = mLoad
        End Get
        Set(ByVal Value As WormGearLoad)
            mLoad = Value
        End Set
    End Property
    Public Property Driver() As WormGearDriver
        Get
            Driver = mDriver
        End Get
        Set(ByVal Value As WormGearDriver)
            mDriver = Value
        End Set
    End Property
    Public Property Lubrication() As WormGearLubrication
        Get
            Lubrication = mLubrication
        End Get
        Set(ByVal Value As WormGearLubrication)
            mLubrication = Value
        End Set
    End Property
    Public Property WithFan() As WormGearCooling
        Get
            WithFan = mWithFan
        End Get
        Set(ByVal Value As WormGearCooling)
            mWithFan = Value
        End Set
    End Property
    Public Property OilCooling() As WormGearCooling
        Get
            OilCooling = mOilCooling
        End Get
        Set(ByVal Value As WormGearCooling)
            mOilCooling = Value
        End Set
    End Property
End Class
End Namespace
