''' <summary>
''' Holds a named profile made of a name, a type name and an options string. Each value is read
''' through a property and changed through its Set method. Clone builds a new profile from the three
''' current values; because strings are immutable, later Set calls on either copy never affect the
''' other.
''' </summary>
<Serializable()>
Public Class FMProfile
    Inherits FMElement

    Private m_Name As String
    Private m_TypeName As String
    Private m_Options As String

    Public Function Clone() As FMProfile
        Return New FMProfile(m_Name, m_TypeName, m_Options)
    End Function

    Public Sub New(sName As String, sTypeName As String, sOptions As String)
        m_Name = sName
        m_TypeName = sTypeName
        m_Options = sOptions
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return m_Name
        End Get
    End Property

    Public Sub SetName(name As String)
        m_Name = name
    End Sub

    Public ReadOnly Property TypeName As String
        Get
            Return m_TypeName
        End Get
    End Property

    Public Sub SetTypeName(typeName As String)
        m_TypeName = typeName
    End Sub

    Public ReadOnly Property Options As String
        Get
            Return m_Options
        End Get
    End Property

    Public Sub SetOptions(options As String)
        m_Options = options
    End Sub

End Class
