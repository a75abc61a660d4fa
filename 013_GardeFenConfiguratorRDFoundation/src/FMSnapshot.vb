' Holds the settings of one snapshot element: expressions for the result variable, the variable
' filter, the file name and a profile, a snapshot mode taken from the RDAppContext import/export
' enumeration, and an options string. Every setting is a plain read/write property with no checks,
' so values are stored exactly as assigned.
Imports GardeFen.VisualBasic
Public Class FMSnapshot
    Inherits FMElement

#Region "Private Members"

    Private m_VarResult As SFMExp
    Private m_VarFilter As SFMExp
    Private m_FileName As SFMExp
    Private m_Profile As SFMExp
    Private m_SnapMode As RDAppContext.GlobalsRD.Enumerate.ImportExport.E_SNAPSHOT_MODE
    Private m_Options As String

#End Region

    Public Property VarResult() As SFMExp
        Get
            Return m_VarResult
        End Get
        Set(ByVal Value As SFMExp)
            m_VarResult = Value
        End Set
    End Property

    Public Property VarFilter() As SFMExp
        Get
            Return m_VarFilter
        End Get
        Set(ByVal Value As SFMExp)
            m_VarFilter = Value
        End Set
    End Property

    Public Property FileName() As SFMExp
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As SFMExp)
            m_FileName = Value
        End Set
    End Property

    Public Property Profile() As SFMExp
        Get
            Return m_Profile
        End Get
        Set(ByVal Value As SFMExp)
            m_Profile = Value
        End Set
    End Property

    Public Property SnapMode() As RDAppContext.GlobalsRD.Enumerate.ImportExport.E_SNAPSHOT_MODE
        Get
            Return m_SnapMode
        End Get
        Set(ByVal Value As RDAppContext.GlobalsRD.Enumerate.ImportExport.E_SNAPSHOT_MODE)
            m_SnapMode = Value
        End Set
    End Property

    Public Property Options() As String
        Get
            Return m_Options
        End Get
        Set(ByVal Value As String)
            m_Options = Value
        End Set
    End Property

    ''' <summary>
    ''' Profile is not among the arguments, so it keeps its default until it is set through the
    ''' Profile property.
    ''' </summary>
    Public Sub New(ByVal varResult As SFMExp, ByVal varFilter As SFMExp, ByVal fileName As SFMExp, ByVal snapMode As RDAppContext.GlobalsRD.Enumerate.ImportExport.E_SNAPSHOT_MODE, ByVal sOptions As String)
        m_VarResult = varResult
        m_VarFilter = varFilter
        m_FileName = fileName
        m_SnapMode = snapMode
        m_Options = sOptions
    End Sub
End Class
