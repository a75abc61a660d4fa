''' <summary>
''' What the UI shows beside an input: prompt, image, style and tooltip expressions.
''' </summary>
Public Structure SFMUIInputSupport
    ''' <summary>
    ''' There is no constructor, so a new value starts with all four expressions at the default of
    ''' SFMExp until the Set properties or CopyFrom fill them.
    ''' </summary>
    Private m_PromptExp As SFMExp
    Private m_ImageExp As SFMExp
    Private m_StyleExp As SFMExp
    Private m_TooltipExp As SFMExp

    ''' <summary>
    ''' Each expression is rebuilt with New SFMExp(...) rather than assigned, unlike the Set
    ''' properties, which store the value they are given as is.
    ''' </summary>
    Public Sub CopyFrom(ByVal other As SFMUIInputSupport)
        m_PromptExp = New SFMExp(other.PromptExp)
        m_ImageExp = New SFMExp(other.ImageExp)
        m_StyleExp = New SFMExp(other.StyleExp)
        m_TooltipExp = New SFMExp(other.TooltipExp)
    End Sub

    Public ReadOnly Property PromptExp As SFMExp
        Get
            Return m_PromptExp
        End Get
    End Property

    Public ReadOnly Property ImageExp As SFMExp
        Get
            Return m_ImageExp
        End Get
    End Property

    Public ReadOnly Property StyleExp As SFMExp
        Get
            Return m_StyleExp
        End Get
    End Property

    Public ReadOnly Property TooltipExp As SFMExp
        Get
            Return m_TooltipExp
        End Get
    End Property

    ''' <summary>
    ''' Because this is a Structure, setting a property on a copy, such as one read from another
    ''' object's property or from a list, changes only that copy and not the stored value.
    ''' </summary>
    Public WriteOnly Property SetPromptExp As SFMExp
        Set(value As SFMExp)
            m_PromptExp = value
        End Set
    End Property

    Public WriteOnly Property SetImageExp As SFMExp
        Set(value As SFMExp)
            m_ImageExp = value
        End Set
    End Property

    Public WriteOnly Property SetStyleExp As SFMExp
        Set(value As SFMExp)
            m_StyleExp = value
        End Set
    End Property

    Public WriteOnly Property SetTooltipExp As SFMExp
        Set(value As SFMExp)
            m_TooltipExp = value
        End Set
    End Property
End Structure
