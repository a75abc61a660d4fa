''' <summary>
''' How a value is entered in the UI: control kind, unit of measure and the expressions that make
''' it required, editable and visible.
''' </summary>
Public Structure SFMUIInputType
    ''' <summary>
    ''' Required, editable and visible are held as SFMExp expressions rather than fixed Booleans, so
    ''' each flag comes from an expression and not from a stored True or False.
    ''' </summary>
    Private m_IsRequired As SFMExp
    Private m_IsEditable As SFMExp
    Private m_IsVisible As SFMExp
    ''' <summary>
    ''' The control kind and the unit-of-measure text; the constructor and CopyFrom copy both
    ''' directly.
    ''' </summary>
    Private m_UI As Enumerate.TypeRD.E_UIType
    Private m_UM As String

    ''' <summary>
    ''' Stores the given expressions as they are; only CopyFrom rebuilds them.
    ''' </summary>
    Public Sub New(ByVal isRequired As SFMExp, ByVal isEditable As SFMExp, ByVal isVisible As SFMExp, ByVal ui As Enumerate.TypeRD.E_UIType, ByVal um As String)
        m_IsRequired = isRequired
        m_IsEditable = isEditable
        m_IsVisible = isVisible
        m_UI = ui
        m_UM = um
    End Sub

    ''' <summary>
    ''' The three expressions are rebuilt through New SFMExp(...), while the enum UI and the string
    ''' UM are assigned directly.
    ''' </summary>
    Public Sub CopyFrom(ByVal other As SFMUIInputType)
        m_IsRequired = New SFMExp(other.IsRequired)
        m_IsEditable = New SFMExp(other.IsEditable)
        m_IsVisible = New SFMExp(other.IsVisible)
        m_UI = other.UI
        m_UM = other.UM
    End Sub

    Public ReadOnly Property IsRequired As SFMExp
        Get
            Return m_IsRequired
        End Get
    End Property

    Public ReadOnly Property IsEditable As SFMExp
        Get
            Return m_IsEditable
        End Get
    End Property

    Public ReadOnly Property IsVisible As SFMExp
        Get
            Return m_IsVisible
        End Get
    End Property

    Public ReadOnly Property UI As Enumerate.TypeRD.E_UIType
        Get
            Return m_UI
        End Get
    End Property

    Public ReadOnly Property UM As String
        Get
            Return m_UM
        End Get
    End Property

    ''' <summary>
    ''' Assigns the given value as is. Because this is a Structure, setting it on a copy returned by
    ''' another property or read from a list leaves the stored value unchanged.
    ''' </summary>
    Public WriteOnly Property SetIsRequired As SFMExp
        Set(value As SFMExp)
            m_IsRequired = value
        End Set
    End Property

    Public WriteOnly Property SetIsEditable As SFMExp
        Set(value As SFMExp)
            m_IsEditable = value
        End Set
    End Property

    Public WriteOnly Property SetIsVisible As SFMExp
        Set(value As SFMExp)
            m_IsVisible = value
        End Set
    End Property

    Public WriteOnly Property SetUI As Enumerate.TypeRD.E_UIType
        Set(value As Enumerate.TypeRD.E_UIType)
            m_UI = value
        End Set
    End Property

    Public WriteOnly Property SetUM As String
        Set(value As String)
            m_UM = value
        End Set
    End Property
End Structure
