''' <summary>
''' Pairs a parameter name with an expression and an optional label. Label falls back to the name
''' while the stored label is empty, so the two-argument constructor or SetLabel("") shows the name
''' instead. The name, label and expression can all be changed after construction.
''' </summary>
Public Class FMPar

    Public Sub New(name As String, exp As SFMExp)
        m_Name = name
        m_Label = ""
        m_Exp = exp
    End Sub

    Public Sub New(name As String, label As String, exp As SFMExp)
        m_Name = name
        m_Label = label
        m_Exp = exp
    End Sub

#Region "Private variables"

    Private m_Name As String
    Private m_Label As String
    Private m_Exp As SFMExp

#End Region

    Public Property Exp() As SFMExp
        Get
            Return m_Exp
        End Get
        Set(value As SFMExp)
            m_Exp = value
        End Set
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            If m_Label <> "" Then Return m_Label
            Return m_Name
        End Get
    End Property

    Public Sub SetName(name As String)
        m_Name = name
    End Sub

    Public Sub SetLabel(label As String)
        m_Label = label
    End Sub

End Class
