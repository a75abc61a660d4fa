''' <summary>
''' Stores fixed text, description and icon number triples, plus one shared, case-insensitive table
''' of localized strings keyed by token. LNG returns a token's stored string, or the caller's
''' default when the token is absent. The table is created empty on first access.
''' NeedToInitLanguageResources is true while the table is empty or a switch is pending, and
''' InitLanguageResources swaps in a whole new table and clears that flag.
''' </summary>
Public Class ValueInfo

    Private ReadOnly m_Text As String
    Private ReadOnly m_Desc As String
    Private ReadOnly m_Icon As Integer

    Public Sub New(Text As String, Icon As Integer)
        m_Text = Text
        ' The two-argument form stores an empty description, not Nothing.
        m_Desc = ""
        m_Icon = Icon
    End Sub

    Public Sub New(Text As String, Desc As String, Icon As Integer)
        m_Text = Text
        m_Desc = Desc
        m_Icon = Icon
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return m_Text
        End Get
    End Property

    Public ReadOnly Property Desc() As String
        Get
            Return m_Desc
        End Get
    End Property

    Public ReadOnly Property Icon() As Integer
        Get
            Return m_Icon
        End Get
    End Property

End Class

Public Class LanguageContext

    Private Shared _LanguageResources As Hashtable

    Public Shared LanguageSwitchPending As Boolean = False

    Public Shared ReadOnly Property LanguageResources() As Hashtable
        Get
            If _LanguageResources Is Nothing Then
                _LanguageResources = New Hashtable(StringComparer.InvariantCultureIgnoreCase)
            End If
            Return _LanguageResources
        End Get
    End Property

    Public Shared Function LNG(token As String, def As String) As String
        If LanguageResources.ContainsKey(token) Then
            Return CType(LanguageResources(token), String)
        End If
        Return def
    End Function

    Public Shared ReadOnly Property NeedToInitLanguageResources() As Boolean
        Get
            Dim e As Boolean
            ' e stays False when the table has entries and no switch is pending.
            If LanguageResources.Count = 0 Then
                e = True
            ElseIf LanguageSwitchPending Then
                e = True
            End If
            Return e
        End Get
    End Property

    Public Shared Sub InitLanguageResources(resources As Hashtable)
        ' Later lookups use the supplied table's own comparer. Passing Nothing makes the next
        ' access create a new empty case-insensitive table.
        _LanguageResources = resources
        LanguageSwitchPending = False
    End Sub

End Class
