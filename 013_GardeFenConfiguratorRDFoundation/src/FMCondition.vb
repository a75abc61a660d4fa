''' <summary>
''' A condition attached to a process node; FMNode groups its conditions by kind.
''' </summary>
Public Class FMCondition

    Public Enum E_COND_TYPE
        COND_HEADER
        COND_IN
        COND_OUT
        COND_VARIABLE
        COND_RELVALUE
        COND_RELFIELD
        COND_FUNCTION
    End Enum

    Private ReadOnly m_CondType As E_COND_TYPE

    Public Sub New(ByVal condType As E_COND_TYPE)
        m_CondType = condType
    End Sub

    Public Function GetCondType() As E_COND_TYPE
        Return m_CondType
    End Function

End Class
