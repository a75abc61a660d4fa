' Holds the settings for calling another process file: the file expression, serialized,
' asynchronous, isolated and error-protected flags, a queue timeout, variable references for the
' failure flag, error message and thread id, an advanced-options expression and a set of named
' parameters. Scalar settings are read through read-only properties and changed through Set
' methods. Parameters are FMPar objects in a case-insensitive dictionary keyed by name, filled
' through AddPar and read back as the live dictionary, a copied list or array, a single lookup, or
' a comma-separated name string. Most parameter methods pass any exception to
' VBNetUtility.ErrHandlerRaise.
Imports GardeFen.VisualBasic.Utility

Public Class FMProcessCall
    Inherits FMElement

#Region "Private Members"

    Private m_ProcessFile As SFMExp
    Private m_SerializedCall As Boolean
    Private m_AsyncronousCall As Boolean
    Private m_IsolatedCall As Boolean
    Private m_ErrorProtected As Boolean
    Private m_ProcessFailedVarRef As String
    Private m_ProcessErrMsgVarRef As String
    Private m_ProcessThreadIdVarRef As String
    Private m_AdvancedOptions As SFMExp
    Private m_QueueTimeout As Integer
    Private ReadOnly m_Pars As Dictionary(Of String, FMPar)

#End Region

#Region " CTOR "

    ''' <summary>
    ''' The process file is rebuilt from the argument's Text and ExpType rather than keeping the
    ''' argument itself. The parameter dictionary is created inside the same Try after most fields,
    ''' so an exception raised earlier, such as a Nothing processFile, reaches ErrHandlerRaise
    ''' before the dictionary exists.
    ''' </summary>
    Public Sub New(processFile As SFMExp, serializedCall As Boolean, queueTimeout As Integer, asyncronousCall As Boolean, isolatedCall As Boolean, errorProtected As Boolean, processFailedVarRef As String, processErrMsgVarRef As String, processThreadIdVarRef As String, advancedOptions As SFMExp)
        Try
            m_ProcessFile = New SFMExp(processFile.Text, processFile.ExpType)
            m_SerializedCall = serializedCall
            m_AsyncronousCall = asyncronousCall
            m_IsolatedCall = isolatedCall
            m_ErrorProtected = errorProtected
            m_ProcessFailedVarRef = processFailedVarRef
            m_ProcessErrMsgVarRef = processErrMsgVarRef
            m_ProcessThreadIdVarRef = processThreadIdVarRef
            m_QueueTimeout = queueTimeout
            m_Pars = New Dictionary(Of String, FMPar)(StringComparer.OrdinalIgnoreCase)
            m_AdvancedOptions = advancedOptions
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub


#End Region

#Region "Public Methods/Properties"

    Public ReadOnly Property ProcessFile As SFMExp
        Get
            Return m_ProcessFile
        End Get
    End Property

    ''' <summary>
    ''' Unlike the constructor, this stores the given object as is, without rebuilding it.
    ''' </summary>
    Public Sub SetProcessFile(value As SFMExp)
        m_ProcessFile = value
    End Sub

    Public ReadOnly Property SerializedCall As Boolean
        Get
            Return m_SerializedCall
        End Get
    End Property

    Public Sub SetSerializedCall(value As Boolean)
        m_SerializedCall = value
    End Sub

    Public ReadOnly Property AsyncronousCall As Boolean
        Get
            Return m_AsyncronousCall
        End Get
    End Property

    Public Sub SetAsyncronousCall(value As Boolean)
        m_AsyncronousCall = value
    End Sub

    Public ReadOnly Property IsolatedCall As Boolean
        Get
            Return m_IsolatedCall
        End Get
    End Property

    Public Sub SetIsolatedCall(value As Boolean)
        m_IsolatedCall = value
    End Sub

    Public ReadOnly Property ErrorProtected As Boolean
        Get
            Return m_ErrorProtected
        End Get
    End Property

    Public Sub SetErrorProtected(value As Boolean)
        m_ErrorProtected = value
    End Sub

    Public ReadOnly Property QueueTimeout As Integer
        Get
            Return m_QueueTimeout
        End Get
    End Property

    Public Sub SetQueueTimeout(value As Integer)
        m_QueueTimeout = value
    End Sub

    Public ReadOnly Property ProcessFailedVarRef As String
        Get
            Return m_ProcessFailedVarRef
        End Get
    End Property

    Public Sub SetProcessFailedVarRef(value As String)
        m_ProcessFailedVarRef = value
    End Sub

    Public ReadOnly Property ProcessErrMsgVarRef As String
        Get
            Return m_ProcessErrMsgVarRef
        End Get
    End Property

    Public Sub SetProcessErrMsgVarRef(value As String)
        m_ProcessErrMsgVarRef = value
    End Sub

    Public ReadOnly Property ProcessThreadIdVarRef As String
        Get
            Return m_ProcessThreadIdVarRef
        End Get
    End Property

    Public Sub SetProcessThreadIdVarRef(value As String)
        m_ProcessThreadIdVarRef = value
    End Sub

    Public ReadOnly Property AdvancedOptions As SFMExp
        Get
            Return m_AdvancedOptions
        End Get
    End Property

    Public Sub SetAdvancedOptions(value As SFMExp)
        m_AdvancedOptions = value
    End Sub

    ''' <summary>
    ''' For a name already present, an entry whose Exp has empty Text is replaced and any other
    ''' entry wins, so the new one is dropped; e.g. "Path"="" then "path"="x" keeps "x", and a later
    ''' "PATH"="y" is ignored.
    ''' </summary>
    Public Sub AddPar(par As FMPar)
        Try
            If m_Pars.ContainsKey(par.Name) Then
                Dim par1 As FMPar = m_Pars.Item(par.Name)
                If par1.Exp.Text = "" Then
                    m_Pars.Remove(par.Name)
                Else
                    Exit Sub
                End If
            End If
            m_Pars.Add(par.Name, par)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' If ErrHandlerRaise returns without throwing, execution falls past the Try and the function
    ''' returns 0.
    ''' </summary>
    Public Function ParsCount() As Integer
        Try
            Return m_Pars.Count
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Returns the live dictionary, so additions made through it skip AddPar's rule about duplicate
    ''' names.
    ''' </summary>
    Public Function ParsDict() As Dictionary(Of String, FMPar)
        Return m_Pars
    End Function

    ''' <summary>
    ''' Builds a new list on each call, so changing the list does not change the stored parameters.
    ''' </summary>
    Public Function Pars() As List(Of FMPar)
        Return New List(Of FMPar)(m_Pars.Values)
    End Function

    ''' <summary>
    ''' The lookup ignores case and returns Nothing when the name is absent.
    ''' </summary>
    Public Function GetPar(parName As String) As FMPar
        Try
            If m_Pars.ContainsKey(parName) Then
                Return m_Pars.Item(parName)
            End If
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Function ParsToArray() As FMPar()
        Try
            Return Pars().ToArray
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Sub RemoveAllPars()
        m_Pars.Clear()
    End Sub

    ''' <summary>
    ''' An unknown name is ignored.
    ''' </summary>
    Public Sub RemovePar(parName As String)
        If m_Pars.ContainsKey(parName) Then
            m_Pars.Remove(parName)
        End If
    End Sub

    ''' <summary>
    ''' Starts from an empty string and folds each parameter name into the accumulated text with
    ''' VBNetUtility.StringUtil.ConcatWithSep and ", "; with no parameters the result is an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property ParNames As String
        Get
            Dim sParNames As String = ""
            For Each par As FMPar In ParsToArray()
                sParNames = VBNetUtility.StringUtil.ConcatWithSep(par.Name, sParNames, ", ")
            Next
            Return sParNames
        End Get
    End Property

#End Region

End Class
