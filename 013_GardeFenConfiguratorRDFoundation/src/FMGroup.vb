' Holds the settings of one group element: include expression, date and filter, an
' error-protection flag with the names used when the block fails, trace settings, a log-disable
' expression and an advanced-options string. It also owns an ordered list of value conditions. The
' constructor fills every setting at once. Afterwards each setting is read through a read-only
' property and changed only through its matching Set method, so every change is an explicit call.
' The value-condition list is created once and stays the same instance for the object's lifetime.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate

Public Class FMGroup
    Inherits FMElement

    Private m_Name As String
    Private m_Include As SFMExp
    Private m_IncludeDate As Long
    Private m_IncludeFilter As SFMExp
    ''' <summary>
    ''' SubType is the one setting with no Set method, so it keeps the constructor's value for the
    ''' whole life of the object.
    ''' </summary>
    Private ReadOnly m_SubType As String
    Private m_ErrorProtected As Boolean
    Private m_BlockFailedVarRef As String
    Private m_BlockFailedErrMsgRef As String
    Private m_BlockFailedErrHandler As String
    Private m_TraceActivated As Boolean
    Private m_TraceMode As E_TRACEMODE
    Private m_TraceDataVarRef As String
    Private m_LogDisable As SFMExp
    Private m_AdvancedOptions As String

    ''' <summary>
    ''' The ReadOnly keyword fixes only the list reference, not its contents; adds, removes and
    ''' clears change this one instance in place.
    ''' </summary>
    Private ReadOnly m_ValueConditions As List(Of FMValueCondition)

    ''' <summary>
    ''' The arguments are positional, and several neighbours share a type, such as the three
    ''' block-failed strings and the trace variable name. A swapped pair therefore still compiles
    ''' and lands in the wrong field. The value-condition list always starts empty, whatever the
    ''' other arguments are.
    ''' </summary>
    Public Sub New(sName As String, ByVal sInclude As SFMExp, sIncludeDate As Long, sIncludeFilter As SFMExp, _
                   sSubTypeName As String, ByVal bErrorProtected As Boolean, blockFailedVarRef As String, blockFailedErrMsgRef As String, blockFailedErrHandler As String, _
                   ByVal bTraceActivated As Boolean, ByVal eTraceMode As E_TRACEMODE, ByVal sTraceDataVarRef As String, _
                   sLogDisableExp As SFMExp, ByVal sAdvancedOptions As String)

        m_Name = sName
        m_Include = sInclude
        m_IncludeDate = sIncludeDate
        m_IncludeFilter = sIncludeFilter
        m_SubType = sSubTypeName
        m_ErrorProtected = bErrorProtected
        m_BlockFailedVarRef = blockFailedVarRef
        m_BlockFailedErrMsgRef = blockFailedErrMsgRef
        m_BlockFailedErrHandler = blockFailedErrHandler
        m_TraceActivated = bTraceActivated
        m_TraceMode = eTraceMode
        m_TraceDataVarRef = sTraceDataVarRef
        m_LogDisable = sLogDisableExp
        m_AdvancedOptions = sAdvancedOptions
        m_ValueConditions = New List(Of FMValueCondition)
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return m_Name
        End Get
    End Property

    Public Sub SetName(name As String)
        m_Name = name
    End Sub

    Public ReadOnly Property Include As SFMExp
        Get
            Return m_Include
        End Get
    End Property

    Public Sub SetInclude(include As SFMExp)
        m_Include = include
    End Sub

    Public ReadOnly Property IncludeDate As Long
        Get
            Return m_IncludeDate
        End Get
    End Property

    Public Sub SetIncludeDate(includeDate As Long)
        m_IncludeDate = includeDate
    End Sub

    Public ReadOnly Property IncludeFilter As SFMExp
        Get
            Return m_IncludeFilter
        End Get
    End Property

    Public Sub SetIncludeFilter(includeFilter As SFMExp)
        m_IncludeFilter = includeFilter
    End Sub

    Public ReadOnly Property LogDisable As SFMExp
        Get
            Return m_LogDisable
        End Get
    End Property

    Public Sub SetLogDisable(logDisable As SFMExp)
        m_LogDisable = logDisable
    End Sub

    Public ReadOnly Property SubType As String
        Get
            Return m_SubType
        End Get
    End Property

    Public ReadOnly Property ErrorProtected As Boolean
        Get
            Return m_ErrorProtected
        End Get
    End Property

    Public Sub SetErrorProtected(value As Boolean)
        m_ErrorProtected = value
    End Sub

    Public ReadOnly Property BlockFailedVarRef As String
        Get
            Return m_BlockFailedVarRef
        End Get
    End Property

    Public Sub SetBlockFailedVarRef(varname As String)
        m_BlockFailedVarRef = varname
    End Sub

    Public ReadOnly Property BlockFailedErrMsgRef As String
        Get
            Return m_BlockFailedErrMsgRef
        End Get
    End Property

    Public Sub SetBlockFailedErrMsgRef(varname As String)
        m_BlockFailedErrMsgRef = varname
    End Sub

    Public ReadOnly Property BlockFailedErrHandler As String
        Get
            Return m_BlockFailedErrHandler
        End Get
    End Property

    Public Sub SetBlockFailedErrHandler(funcname As String)
        m_BlockFailedErrHandler = funcname
    End Sub

    Public ReadOnly Property TraceActivated As Boolean
        Get
            Return m_TraceActivated
        End Get
    End Property

    Public Sub SetTraceActivated(value As Boolean)
        m_TraceActivated = value
    End Sub

    Public ReadOnly Property TraceMode As E_TRACEMODE
        Get
            Return m_TraceMode
        End Get
    End Property

    Public Sub SetTraceMode(mode As E_TRACEMODE)
        m_TraceMode = mode
    End Sub

    Public ReadOnly Property TraceDataVarRef As String
        Get
            Return m_TraceDataVarRef
        End Get
    End Property

    Public Sub SetTraceDataVarRef(varname As String)
        m_TraceDataVarRef = varname
    End Sub

    Public ReadOnly Property AdvancedOptions As String
        Get
            Return m_AdvancedOptions
        End Get
    End Property

    Public Sub SetAdvancedOptions(value As String)
        m_AdvancedOptions = value
    End Sub

    ''' <summary>
    ''' This returns the live list, not a copy. Callers can add or remove items directly, and the
    ''' group sees those changes.
    ''' </summary>
    Public ReadOnly Property ValueConditions As List(Of FMValueCondition)
        Get
            Return m_ValueConditions
        End Get
    End Property

    ''' <summary>
    ''' The result always equals ValueConditions.Count, because both read the same list.
    ''' </summary>
    Public Function ValueConditionsCount() As Integer
        Return m_ValueConditions.Count
    End Function

    Public Sub AddValueCondition(valueCond As FMValueCondition)
        m_ValueConditions.Add(valueCond)
    End Sub

    ''' <summary>
    ''' List.Remove drops only the first element equal to the argument. If none matches, the list is
    ''' left unchanged and no error is raised.
    ''' </summary>
    Public Sub RemoveValueCondition(valueCond As FMValueCondition)
        m_ValueConditions.Remove(valueCond)
    End Sub

    ''' <summary>
    ''' Clear empties the existing list rather than replacing it, so any reference obtained earlier
    ''' from ValueConditions also sees an empty list.
    ''' </summary>
    Public Sub RemoveAllValueConditions()
        m_ValueConditions.Clear()
    End Sub

End Class
