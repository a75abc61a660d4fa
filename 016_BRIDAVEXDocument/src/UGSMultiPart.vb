Imports AlleVia.Common.Streams

''' <summary>
''' A category with a second index, DocByGuid, that finds documents by the GUID of their GUIDVer.
''' </summary>
Public Class UGSMultiPart : Inherits BRIDAVEX.Document.Category

    '''<remarks>Dictionary to store pointers to documents by their GUID</remarks>
    Private DocByGuid As New Dictionary(Of Guid, BRIDAVEX.Base.I_Document)


    '''<summary>Returns new document with new ID in this collection</summary>
    Public Overrides Function getNew() As BRIDAVEX.Base.I_Document

        getNew = New UGSDocument(Properties)
        InnerAdd(getNew)

    End Function


    '''<summary>Adds a document to the collection</summary>
    Public Overrides Sub Add(ByVal value As BRIDAVEX.Base.I_Document)
        MyBase.Add(value)
        ' GUIDs must be unique. Dictionary.Add throws on a repeat, after MyBase.Add has already
        ' run.
        DocByGuid.Add(Guids.GuidFromString(value.GUIDVer.GUID), value)
    End Sub

    '''<summary>Removes all documents from collection</summary>
    Public Overrides Sub Clear()
        MyBase.Clear()
        DocByGuid.Clear()
    End Sub

    '''<summary>Deletes document with specified id</summary>
    Public Overrides Sub Delete(ByVal id As Integer)
        If DocbyID.ContainsKey(id) Then
            ' Remove the GUID entry first, while the document can still be found by id.
            DocByGuid.Remove(Guids.GuidFromString(CType(DocbyID.Item(id), BRIDAVEX.Base.I_Document).GUIDVer.GUID))
        End If
        MyBase.Delete(id)
    End Sub

    '''<summary>Deletes document with specified file path</summary>
    Public Overrides Sub Delete(ByVal Filepath As String)
        If DocbyName.ContainsKey(Filepath) Then
            DocByGuid.Remove(Guids.GuidFromString(CType(DocbyName.Item(Filepath), BRIDAVEX.Base.I_Document).GUIDVer.GUID))
        End If
        MyBase.Delete(Filepath)
    End Sub

    '''<summary>Returns document by Guid</summary>
    Default Public Overloads ReadOnly Property Item(ByVal guid As Guid) As BRIDAVEX.Base.I_Document
        Get
            ' Throws KeyNotFoundException for an unknown GUID, so check with Contains first.
            Item = DocByGuid.Item(guid)
        End Get
    End Property


    '''<summary>Returns true if collection contains a document</summary>
    Public Overloads Function Contains(ByVal guid As Guid) As Boolean
        Contains = DocByGuid.ContainsKey(guid)
    End Function



End Class
