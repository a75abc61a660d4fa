''' <summary>
''' A variable declared in the semantic environment: name, type name, role, group and description.
''' </summary>
Public Class FMVar

    ''' <summary>
    ''' Role of the variable; the constructor uses ExpressionVariable when the caller passes no
    ''' role.
    ''' </summary>
    Public Enum E_VAR_ROLE
        ExpressionVariable
        Rule
        CondVar
        ParDef
        FuncSet
        FuncItem
    End Enum

    Private ReadOnly m_Name As String
    Private ReadOnly m_TypeName As String
    Private ReadOnly m_Role As E_VAR_ROLE
    Private ReadOnly m_Group As String
    Private ReadOnly m_Description As String

    ''' <summary>
    ''' Stores all five values as given, with no checks, so a Nothing or empty name is kept. Group
    ''' and description default to empty strings. Every field is ReadOnly, so a variable keeps its
    ''' name, type and role for its whole life.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal typeName As String, Optional ByVal role As E_VAR_ROLE = E_VAR_ROLE.ExpressionVariable, Optional ByVal group As String = "", Optional ByVal description As String = "")
        m_Name = name
        m_TypeName = typeName
        m_Role = role
        m_Group = group
        m_Description = description
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return m_Name
        End Get
    End Property

    Public Function TypeName() As String
        Return m_TypeName
    End Function

    Public ReadOnly Property Role As E_VAR_ROLE
        Get
            Return m_Role
        End Get
    End Property

    Public ReadOnly Property Group As String
        Get
            Return m_Group
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return m_Description
        End Get
    End Property

End Class
