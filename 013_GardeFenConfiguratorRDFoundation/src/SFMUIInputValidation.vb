''' <summary>
''' How an entered value is validated: kind (none, list, range, expression) and its expressions.
''' </summary>
Public Structure SFMUIInputValidation
    ''' <summary>
    ''' The validation kind stands beside all three expressions. The structure keeps every
    ''' expression whatever the kind, so readers must check ValidationType to know which expressions
    ''' apply.
    ''' </summary>
    Private m_ValidationType As Enumerate.E_INPUT_VALIDATION
    Private m_ValExp As SFMExp
    Private m_MinExp As SFMExp
    Private m_MaxExp As SFMExp

    ''' <summary>
    ''' The kind is copied directly, and each of the three expressions is rebuilt through New
    ''' SFMExp(...).
    ''' </summary>
    Public Sub CopyFrom(ByVal other As SFMUIInputValidation)
        m_ValidationType = other.ValidationType
        m_ValExp = New SFMExp(other.ValExp)
        m_MinExp = New SFMExp(other.MinExp)
        m_MaxExp = New SFMExp(other.MaxExp)
    End Sub

    Public ReadOnly Property ValidationType As Enumerate.E_INPUT_VALIDATION
        Get
            Return m_ValidationType
        End Get
    End Property

    Public ReadOnly Property ValExp As SFMExp
        Get
            Return m_ValExp
        End Get
    End Property

    Public ReadOnly Property MinExp As SFMExp
        Get
            Return m_MinExp
        End Get
    End Property

    Public ReadOnly Property MaxExp As SFMExp
        Get
            Return m_MaxExp
        End Get
    End Property

    ''' <summary>
    ''' Assigns the given value as is. As with any Structure, setting it on a copy changes only that
    ''' copy.
    ''' </summary>
    Public WriteOnly Property SetValidationType As Enumerate.E_INPUT_VALIDATION
        Set(value As Enumerate.E_INPUT_VALIDATION)
            m_ValidationType = value
        End Set
    End Property

    Public WriteOnly Property SetValExp As SFMExp
        Set(value As SFMExp)
            m_ValExp = value
        End Set
    End Property

    Public WriteOnly Property SetMinExp As SFMExp
        Set(value As SFMExp)
            m_MinExp = value
        End Set
    End Property

    Public WriteOnly Property SetMaxExp As SFMExp
        Set(value As SFMExp)
            m_MaxExp = value
        End Set
    End Property
End Structure
