' Holds the settings of one element: a variable reference, a run mode, a filter expression,
' append-to and append-item strings, an options expression and a set of named parameter
' expressions. Scalar settings are read through read-only properties and changed only through
' their matching Set methods. Parameters are kept in one dictionary that can be handed in whole by
' the constructor or SetParameters, created on demand by Parameters(), or filled one entry at a
' time by AddParameter.
Imports System.ComponentModel
Imports GardeFen.VisualBasic
Imports GardeFen.VisualBasic.Utility
Public Class FMExecOnValues
    Inherits FMElement

#Region "Enum"

    ''' <summary>
    ''' The Description texts "SIMPLE" and "ADVANCED" label each mode; value 0 is also the field
    ''' default.
    ''' </summary>
    Enum E_EXECMODE
        <Description("SIMPLE")> EXECMODE_SIMPLE = 0
        <Description("ADVANCED")> EXECMODE_ADVANCED = 1
    End Enum

#End Region

    Private m_VarRef As String
    Private m_ExecMode As E_EXECMODE
    Private m_FilterExp As String
    Private m_AppendTo As String
    Private m_AppendItem As String
    Private m_Options As SFMExp

    Public ReadOnly Property VarRef As String
        Get
            Return m_VarRef
        End Get
    End Property

    Public Sub SetVarRef(value As String)
        m_VarRef = value
    End Sub

    Public ReadOnly Property ExecMode As E_EXECMODE
        Get
            Return m_ExecMode
        End Get
    End Property

    Public Sub SetExecMode(value As E_EXECMODE)
        m_ExecMode = value
    End Sub

    Public ReadOnly Property FilterExp As String
        Get
            Return m_FilterExp
        End Get
    End Property

    Public Sub SetFilterExp(value As String)
        m_FilterExp = value
    End Sub

    Public ReadOnly Property AppendTo As String
        Get
            Return m_AppendTo
        End Get
    End Property

    Public Sub SetAppendTo(value As String)
        m_AppendTo = value
    End Sub

    Public ReadOnly Property AppendItem As String
        Get
            Return m_AppendItem
        End Get
    End Property

    Public Sub SetAppendItem(value As String)
        m_AppendItem = value
    End Sub

    Public ReadOnly Property Options As SFMExp
        Get
            Return m_Options
        End Get
    End Property

    Public Sub SetOptions(value As SFMExp)
        m_Options = value
    End Sub

    Private m_Parameters As Dictionary(Of String, SFMExp)

    ''' <summary>
    ''' Creates the dictionary on first use only when none is held, with case-insensitive keys so
    ''' "Qty" and "QTY" are one entry.
    ''' </summary>
    Public Function Parameters() As Dictionary(Of String, SFMExp)
        If m_Parameters Is Nothing Then
            m_Parameters = New Dictionary(Of String, SFMExp)(StringComparer.OrdinalIgnoreCase)
        End If
        Return m_Parameters
    End Function

    Public Sub AddParameter(par As FMPar)
        AddParameter(par.Name, par.Exp)
    End Sub

    ''' <summary>
    ''' For a name already present, an entry with empty Text is replaced and any other entry wins,
    ''' so the new one is dropped; e.g. "Qty"="" then "qty"="5" keeps "5", and a later "QTY"="7" is
    ''' ignored.
    ''' </summary>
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
        ' The caller's dictionary object itself is stored, so it keeps whatever key comparer it
        ' was built with.
        m_Parameters = paramList
    End Sub

    ''' <summary>
    ''' ExecMode is not among the arguments, so it stays EXECMODE_SIMPLE until SetExecMode is
    ''' called; a Nothing values argument is replaced by an empty dictionary on the next
    ''' Parameters() call.
    ''' </summary>
    Public Sub New(sVarRef As String, filterExp As String, appendTo As String, appendItem As String, values As Dictionary(Of String, SFMExp), sOptions As SFMExp)
        m_VarRef = sVarRef
        m_FilterExp = filterExp
        m_AppendTo = appendTo
        m_AppendItem = appendItem
        m_Parameters = values
        m_Options = sOptions
    End Sub
End Class
