''' <summary>
''' Branch step that holds only the expression evaluated to pick a case. The constructor stores
''' the given instance without copying it.
''' </summary>
Public Class FMSelectCase
    Inherits FMElement


    Private m_Expression As SFMExp
    ''' <summary>
    ''' Get and Set the value of the variable 'Expression'
    ''' </summary>
    Public Property Expression() As SFMExp
        Get
            Return m_Expression
        End Get
        Set(ByVal Value As SFMExp)
            m_Expression = Value
        End Set
    End Property

    Public Sub New(expression As SFMExp)
        m_Expression = expression
    End Sub
End Class
