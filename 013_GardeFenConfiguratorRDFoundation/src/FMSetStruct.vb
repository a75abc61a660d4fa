''' <summary>
''' Holds a variable reference, a ClearAll flag, a list reference, an options expression and named
''' parameter expressions, with scalar settings changed only through Set methods. Parameters()
''' creates a case-insensitive dictionary when none is held, while the constructor and SetParameters
''' store the caller's dictionary object itself, keeping its own key comparer, or Nothing until
''' Parameters() is next called. AddParameter(FMPar) forwards the name and Exp to the other
''' overload. For a name already present, an entry with empty Text is replaced and any other entry
''' wins; e.g. "Len"="" then "len"="10" keeps "10", and a later "LEN"="12" is dropped.
''' </summary>
Public Class FMSetStruct
    Inherits FMElement

#Region "Private Members"
    Private m_VarRef As String
    Private m_ClearAll As Boolean
    Private m_ListRef As String
    Private m_Options As SFMExp
#End Region

    Public ReadOnly Property VarRef() As String
        Get
            Return m_VarRef
        End Get
    End Property

    Public Sub SetClearAll(ByVal value As Boolean)
        m_ClearAll = value
    End Sub

    Public ReadOnly Property ClearAll() As Boolean
        Get
            Return m_ClearAll
        End Get
    End Property

    Public Sub SetVarRef(ByVal value As String)
        m_VarRef = value
    End Sub

    Public ReadOnly Property Options As SFMExp
        Get
            Return m_Options
        End Get
    End Property

    Public ReadOnly Property ListRef() As String
        Get
            Return m_ListRef
        End Get
    End Property

    Public Sub SetListRef(ByVal value As String)
        m_ListRef = value
    End Sub

    Public Sub SetOptions(value As SFMExp)
        m_Options = value
    End Sub

    Private m_Parameters As Dictionary(Of String, SFMExp)

    Public Function Parameters() As Dictionary(Of String, SFMExp)
        If m_Parameters Is Nothing Then
            m_Parameters = New Dictionary(Of String, SFMExp)(StringComparer.OrdinalIgnoreCase)
        End If
        Return m_Parameters
    End Function

    Public Sub AddParameter(par As FMPar)
        AddParameter(par.Name, par.Exp)
    End Sub

    Public Sub AddParameter(parName As String, parExp As SFMExp)
        If Parameters.ContainsKey(parName) Then
            If Parameters.Item(parName).Text = "" Then
                Parameters.Remove(parName)
            Else
                Exit Sub
            End If
        End If
        Parameters.Add(parName, parExp)
    End Sub

    ''' <summary>
    ''' Routine called to set the parameters dictionary when loading the element
    ''' </summary>
    Public Sub SetParameters(paramList As Dictionary(Of String, SFMExp))
        m_Parameters = paramList
    End Sub

    Public Sub New(ByVal sVarRef As String, ByVal bClearAll As Boolean, ByVal values As Dictionary(Of String, SFMExp), ByVal sListRef As String, ByVal sOptions As SFMExp)
        m_VarRef = sVarRef
        m_ClearAll = bClearAll
        m_Parameters = values
        m_ListRef = sListRef
        m_Options = sOptions
    End Sub
End Class
