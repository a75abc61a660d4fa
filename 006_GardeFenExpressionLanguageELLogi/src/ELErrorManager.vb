''' <summary>
''' Holds at most one error. CustomError replaces any earlier one and ClearError resets it, and
''' callers treat a non-Nothing ELError as failure.
''' </summary>
Public Class ELErrorManager
    Public Enum Action
        UNKNOWN
        PARSE
        [SEMANTIC]
    End Enum

    Public Class NotifyEventArgs
        Private ReadOnly m_Action As Action
        Public Sub New(ByVal action As Action)
            m_Action = action
        End Sub

        Public ReadOnly Property [Action]() As Action
            Get
                Return m_Action
            End Get
        End Property
    End Class

    Private m_ELError As ELError

    Public ReadOnly Property ELError() As ELError
        Get
            Return m_ELError
        End Get
    End Property

    Public Sub ClearError()
        m_ELError = Nothing
    End Sub

    Public Event NotifyEvent(ByVal sender As Object, ByVal e As NotifyEventArgs)

    ''' <summary>
    ''' The event is raised synchronously, with this manager as sender.
    ''' </summary>
    Public Sub OnNotify(ByVal e As NotifyEventArgs)
        RaiseEvent NotifyEvent(Me, e)
    End Sub

    Public Sub CustomError(ByVal oELError As ELError)
        m_ELError = oELError
    End Sub
End Class
