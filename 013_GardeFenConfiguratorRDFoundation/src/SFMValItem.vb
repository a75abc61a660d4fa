''' <summary>
''' Groups three SFMExp values: a value, an alias and an option. Every assignment goes through a
''' setter that stores a rebuilt copy, and both constructors assign through those setters.
''' </summary>
Public Structure SFMValItem
    Private m_ValueExp As SFMExp
    Private m_AliasExp As SFMExp
    Private m_OptionExp As SFMExp

    Public Property ValueExp() As SFMExp
        Get
            Return m_ValueExp
        End Get
        Set(ByVal Value As SFMExp)
            ' The copy constructor rebuilds the expression from Text and ExpType, and Text reports
            ' Nothing as "", so the stored text is never Nothing.
            m_ValueExp = New SFMExp(Value)
        End Set
    End Property

    Public Property AliasExp() As SFMExp
        Get
            Return m_AliasExp
        End Get
        Set(ByVal Value As SFMExp)
            m_AliasExp = New SFMExp(Value)
        End Set
    End Property

    Public Property OptionExp() As SFMExp
        Get
            Return m_OptionExp
        End Get
        Set(ByVal Value As SFMExp)
            m_OptionExp = New SFMExp(Value)
        End Set
    End Property

    Public Sub New(ByVal oldValItem As SFMValItem)
        ' Assigning through the properties, not the fields, sends each value through the copying
        ' setters.
        ValueExp = oldValItem.ValueExp
        AliasExp = oldValItem.AliasExp
        OptionExp = oldValItem.OptionExp
    End Sub

    Public Sub New(ByVal oldValueExp As SFMExp, ByVal oldAliasExp As SFMExp, ByVal oldOptionExp As SFMExp)
        ValueExp = oldValueExp
        AliasExp = oldAliasExp
        OptionExp = oldOptionExp
    End Sub

End Structure
