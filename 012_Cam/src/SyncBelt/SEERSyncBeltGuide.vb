' Holds the four selection settings of a synchronous belt design: assembly relation, design
' criteria, design method and the load quantity to calculate. Each is an enum property over a
' private field, stored without validation. The empty constructor leaves every field at zero.
' Because each NotSelected aliases its enum's zero member, a new object reads as both NotSelected
' and the first option.
Namespace SyncBelt
Friend Class SEERSyncBeltGuide
    'No Windows

#Region "Construction & Initialization"
    Public Sub New()

    End Sub
#End Region

#Region "Properties"

    Public Enum SyncBeltAssemblyRelation
        No = 0
        Yes = 1
        Locked = 2
        ''' <summary>
        ''' NotSelected equals No (0), so a test for NotSelected is also true after No is set
        ''' explicitly.
        ''' </summary>
        NotSelected = No
    End Enum
    Private mAssemblyRelation As SyncBeltAssemblyRelation
    Public Property AssemblyRelation() As SyncBeltAssemblyRelation
        Get
            AssemblyRelation = mAssemblyRelation
        End Get
        Set(ByVal newValue As SyncBeltAssemblyRelation)
            mAssemblyRelation = newValue
        End Set
    End Property

    Public Enum SyncBeltDesignCriteria
        BasedOnCenterDistance = 0
        BasedOnBeltPitchLength = 1
        NotSelected = BasedOnCenterDistance
    End Enum
    Private mDesignCriteria As SyncBeltDesignCriteria
    Public Property DesignCriteria() As SyncBeltDesignCriteria
        Get
            DesignCriteria = mDesignCriteria
        End Get
        Set(ByVal newValue As SyncBeltDesignCriteria)
            mDesignCriteria = newValue
        End Set
    End Property

    Public Enum SyncBeltDesignMethod
        BasedOnPulleyTeeth = 0
        BasedOnTransmissionRatio = 1
        NotSelected = BasedOnPulleyTeeth
    End Enum
    Private mDesignMethod As SyncBeltDesignMethod
    Public Property DesignMethod() As SyncBeltDesignMethod
        Get
            DesignMethod = mDesignMethod
        End Get
        Set(ByVal newValue As SyncBeltDesignMethod)
            mDesignMethod = newValue
        End Set
    End Property

    Public Enum SyncBeltLoadCalculation
        CalculatePower = 0
        CalculateTorque = 1
        CalculateSpeed = 2
        ''' <summary>
        ''' With three options, only CalculatePower shares value 0 with NotSelected.
        ''' </summary>
        NotSelected = CalculatePower
    End Enum
    Private mLoadCalculation As SyncBeltLoadCalculation
    Public Property LoadCalculation() As SyncBeltLoadCalculation
        Get
            LoadCalculation = mLoadCalculation
        End Get
        Set(ByVal newValue As SyncBeltLoadCalculation)
            mLoadCalculation = newValue
        End Set
    End Property

#End Region

End Class
End Namespace
