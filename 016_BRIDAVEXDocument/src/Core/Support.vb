Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB
Imports CADTeam.Common

''' <summary>Documents by key (ID or file path); enumerates DictionaryEntry items.</summary>
Public Class DBDocArray
    Implements IEnumerable

    Protected m_Docs As New Hashtable(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property Count As Integer
        Get
            Return m_Docs.Count
        End Get
    End Property

    ''' <summary>Documents are keyed by their file path, or by their ID when they have none.</summary>
    Public Sub Add(ByVal d As DBDocument)
        m_Docs.Item(If(d.FilePath <> "", d.FilePath, CStr(d.ID))) = d
    End Sub

    Public Function Contains(ByVal key As String) As Boolean
        Return m_Docs.ContainsKey(key)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Docs.GetEnumerator()
    End Function
End Class

Public Class STDDocArray
    Inherits DBDocArray
End Class

''' <summary>The documents a document links to; enumerates the documents.</summary>
Public Class LinkArray
    Implements IEnumerable

    Private m_List As New List(Of DBDocument)

    Public ReadOnly Property Count As Integer
        Get
            Return m_List.Count
        End Get
    End Property

    Public Sub Add(ByVal d As DBDocument)
        m_List.Add(d)
    End Sub

    Public Sub Clear()
        m_List.Clear()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_List.GetEnumerator()
    End Function
End Class

''' <summary>Property definitions by category id and property id, loaded from cats_prop on first use.</summary>
Public Class CatPropDict
    Private m_Cats As New Dictionary(Of Integer, I_PropArray)

    Public Sub Add(ByVal idCat As Integer, ByVal props As I_PropArray)
        m_Cats.Item(idCat) = props
    End Sub

    Public Sub Clear()
        m_Cats.Clear()
    End Sub

    ''' <summary>Throws KeyNotFoundException when the category has no such property.</summary>
    Default Public ReadOnly Property Item(ByVal idCat As Integer, ByVal idProp As Integer) As I_SMAPProperty
        Get
            If Not m_Cats.ContainsKey(idCat) Then
                Dim props As New CatPropLT
                DBCat.LoadCatsProp(idCat, props)
                m_Cats.Item(idCat) = props
            End If
            Dim p As I_SMAPProperty = m_Cats(idCat).GetProp(idProp)
            If p Is Nothing Then Throw New KeyNotFoundException(String.Format("Property {0} of category {1}", idProp, idCat))
            Return p
        End Get
    End Property
End Class

''' <summary>Data of the product database kept for the whole process.</summary>
Public Class DBCache
    Private Shared m_CatProp As New CatPropDict

    Public Shared Function CatProp() As CatPropDict
        Return m_CatProp
    End Function

    Public Shared Function CatProp(ByVal idCat As Integer, ByVal idProp As Integer) As I_SMAPProperty
        Return m_CatProp(idCat, idProp)
    End Function
End Class

''' <summary>The standard property definitions every new standard-parts database starts with.</summary>
Public Class Cache
    Private Shared m_StdProperties As New CatPropLT

    Public Shared ReadOnly Property StdProperties As CatPropLT
        Get
            Return m_StdProperties
        End Get
    End Property
End Class

''' <summary>The text shown for a document status.</summary>
Public Class StatusResolver
    Public Shared Function GetStatus(ByVal st As STATUS) As String
        Select Case st
            Case STATUS.OK : Return Singleton(Of LRS).Instance("strStatusOK", "OK")
            Case STATUS.ST_INPUT : Return Singleton(Of LRS).Instance("strStatusInput", "Input")
            Case STATUS.ST_WAIT_4_DR : Return Singleton(Of LRS).Instance("strStatusWait4Dr", "Waiting for drawing")
            Case STATUS.ST_IN_EOF : Return Singleton(Of LRS).Instance("strStatusInEOF", "In work")
            Case STATUS.MISSING : Return Singleton(Of LRS).Instance("strStatusMissing", "Missing")
        End Select
        Return CStr(CInt(st))
    End Function
End Class

''' <summary>The document functions an external program is started for.</summary>
Public Enum FunctionTypes As Integer
    CreateFromSource
    CreateDrawingTempl
    UpdateSource
    ChangeLibrary
    CreateDrawing
    ReplaceWithNew
    CopySource
    MoveSource
End Enum
