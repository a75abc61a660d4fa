' Describes one library: its name, extension group, binding and threading settings, and the
' actions it refers to, held in a Hashtable keyed by action name. FMActionDefManager stores these
' by name, finds the ones referring to an action through ContainsActionRef, and can skip those
' marked fully unlicensed. The threading type and the unlicensed flag stay settable after
' construction, while everything else is fixed.
#Region "Imports statements"

Imports System.Collections
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.VisualBasic
Imports GardeFen.VisualBasic.Utility

#End Region

Public Class FMLibraryDef
    Inherits FMElement

#Region "Private variables"

    Private ReadOnly m_Name As String
    Private ReadOnly m_ExtensionGroup As E_EXTENSION_GROUP
    Private ReadOnly m_BindingType As E_LIBRARY_BINDING_TYPE
    Private ReadOnly m_BindingValue As String
    Private m_ThreadingType As E_LIBRARY_THREADING_TYPE

    ''' <summary>
    ''' Action name to FMActionRef. The default Hashtable comparer makes names case-sensitive here,
    ''' unlike the manager's dictionaries.
    ''' </summary>
    Private ReadOnly m_ActionRefs As Hashtable
    ''' <summary>
    ''' False until SetIsFullyUnlicensed is called. FMActionDefManager.GetAllLibraryDefForAction
    ''' reads it to skip libraries.
    ''' </summary>
    Private m_IsFullyUnlicensed As Boolean

#End Region

#Region "Constructor"
    Public Sub New(libraryName As String, extensionGroup As E_EXTENSION_GROUP, libraryBindingType As E_LIBRARY_BINDING_TYPE, libraryBindingValue As String, libraryThreadingType As E_LIBRARY_THREADING_TYPE)
        m_ActionRefs = New Hashtable()
        m_Name = libraryName
        m_ExtensionGroup = extensionGroup
        m_BindingType = libraryBindingType
        m_BindingValue = libraryBindingValue
        m_ThreadingType = libraryThreadingType
    End Sub
#End Region

#Region "Property IsFullyUnlicensed - SetIsFullyUnlicensed - IsInterfaceOnlyLib"

    Public ReadOnly Property IsFullyUnlicensed As Boolean
        Get
            Return m_IsFullyUnlicensed
        End Get
    End Property

    Public Sub SetIsFullyUnlicensed(value As Boolean)
        m_IsFullyUnlicensed = value
    End Sub

    ''' <summary>
    ''' True while no action ref has been added, for example before any AddActionRef call.
    ''' </summary>
    Public ReadOnly Property IsInterfaceOnlyLib As Boolean
        Get
            Return m_ActionRefs.Count = 0
        End Get
    End Property

#End Region

#Region "NAme - ExtensionGroup - BindingType - BindingValue - LibraryPath - ThreadingType properties"

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property ExtensionGroup() As E_EXTENSION_GROUP
        Get
            Return m_ExtensionGroup
        End Get
    End Property

    Public ReadOnly Property BindingType() As E_LIBRARY_BINDING_TYPE
        Get
            Return m_BindingType
        End Get
    End Property

    Public ReadOnly Property BindingValue() As String
        Get
            Return m_BindingValue
        End Get
    End Property

    ''' <summary>
    ''' Only the FENLEZO and Custom groups have a folder; any other group, builtin included,
    ''' throws. For example, name "Geo" gives the group folder followed by "DOTNET\Geo\". The
    ''' folder is concatenated without adding a separator.
    ''' </summary>
    Public ReadOnly Property LibraryPath() As String
        Get
            Dim path As String = ""
            Select Case ExtensionGroup
                Case E_EXTENSION_GROUP.eEgFENLEZO
                    path = GlobalsRD.LibrariesRD.Folders.FENLEZO & "DOTNET\" & Name & "\"
                Case E_EXTENSION_GROUP.eEgCustom
                    path = GlobalsRD.LibrariesRD.Folders.CUSTOM & "DOTNET\" & Name & "\"
                Case Else
                    Throw New Exception("library group not implemented")
            End Select
            Return path
        End Get
    End Property

    Public ReadOnly Property ThreadingType() As E_LIBRARY_THREADING_TYPE
        Get
            Return m_ThreadingType
        End Get
    End Property

#End Region

#Region "ActionRef methods : AddActionRef - GetAllActionRefs - GetActionRef - ContainsActionRef"

    ''' <summary>
    ''' A ref whose name is already present is ignored and the first one is kept, so Add never meets
    ''' a duplicate key.
    ''' </summary>
    Public Sub AddActionRef(actionRef As FMActionRef)
        Try
5:              If m_ActionRefs.Contains(actionRef.ActionName) Then Exit Sub
10:             m_ActionRefs.Add(actionRef.ActionName, actionRef)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Function GetAllActionRefs() As IEnumerable
        ' Live Values view of the table, in hash order rather than insertion order.
        Return m_ActionRefs.Values
    End Function

    Public Function GetActionRef(actionName As String) As FMActionDef
        Return CType(m_ActionRefs(actionName), FMActionDef)
    End Function

    Public Function ContainsActionRef(actionName As String) As Boolean
        ' A null name makes Hashtable.Contains throw ArgumentNullException.
        Return m_ActionRefs.Contains(actionName)
    End Function

#End Region

#Region "SetThreadingType"

    Public Sub SetThreadingType(tt As E_LIBRARY_THREADING_TYPE)
        m_ThreadingType = tt
    End Sub

#End Region

End Class
