' Holds one immutable action name. FMLibraryDef stores these in its action-ref table, keyed by
' that name, to record which actions a library refers to.
#Region "Imports statements"

Imports GardeFen.VisualBasic
Imports GardeFen.VisualBasic.Utility

#End Region

Public Class FMActionRef
    Inherits FMElement

#Region "Private variables"

    Private ReadOnly m_ActionName As String

#End Region

#Region "Constructor"

    Public Sub New(actionName As String)
        m_ActionName = actionName
    End Sub

#End Region

#Region "ActionName property"

    Public ReadOnly Property ActionName() As String
        Get
            Return m_ActionName
        End Get
    End Property

#End Region

End Class
