''' <summary>
''' Holds the settings of one element: a variable reference, an indirect flag, an options string and
''' a value expression. VarRef, Indirect and Options are read-only properties changed only through
''' their Set methods, while Value has a public setter. The constructor fills all four fields
''' exactly as given, without any checks.
''' </summary>
Public Class FMSet
    Inherits FMElement

#Region "Private Members"

    Private m_VarRef As String
    Private m_Indirect As Boolean
    Private m_Options As String
    Private m_Value As SFMExp

#End Region

    Public ReadOnly Property VarRef() As String
        Get
            Return m_VarRef
        End Get
    End Property

    Public Sub SetVarRef(ByVal value As String)
        m_VarRef = value
    End Sub

    Public ReadOnly Property Indirect() As Boolean
        Get
            Return m_Indirect
        End Get
    End Property

    Public Sub SetIndirect(ByVal value As Boolean)
        m_Indirect = value
    End Sub

    Public ReadOnly Property Options() As String
        Get
            Return m_Options
        End Get
    End Property

    Public Sub SetOptions(ByVal value As String)
        m_Options = value
    End Sub

    Public Property Value() As SFMExp
        Get
            Return m_Value
        End Get
        Set(ByVal Value As SFMExp)
            m_Value = Value
        End Set
    End Property

    Public Sub New(sVarRef As String, value As SFMExp, Indirect As Boolean, sOptions As String)
        m_VarRef = sVarRef
        m_Value = value
        m_Indirect = Indirect
        m_Options = sOptions
    End Sub
End Class
