Imports System.IO
Imports System.Xml.Linq
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB.Executive
Imports AlleVia.Common.Streams

''' <summary>
''' A document as a file: its path, name and extension.
''' </summary>
Public Class FileDocument
    ''' <summary>
    ''' Never Nothing, because the FilePath setter maps Nothing to "".
    ''' </summary>
    Protected m_FilePath As String = ""

    ''' <summary>
    ''' A file whose document cannot be resolved (no data, or a data file that names no part).
    ''' </summary>
    Public Class NCFCannotResolveException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Overridable Property FilePath As String
        Get
            Return m_FilePath
        End Get
        Set(ByVal value As String)
            m_FilePath = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' The name includes its extension, for example "bolt.dwg".
    ''' </summary>
    Public ReadOnly Property FileName As String
        Get
            Return FileServer.GetFileName(m_FilePath)
        End Get
    End Property

    ''' <summary>The path shown to the user: the file path.</summary>
    Public Overridable Function DisplayPath() As String
        ' DisplayFileName and DisplayExtension are derived from this, so an override changes both.
        Return m_FilePath
    End Function

    Public Overridable ReadOnly Property DisplayFileName As String
        Get
            Return FileServer.GetFileName(DisplayPath())
        End Get
    End Property

    Public ReadOnly Property DisplayExtension As String
        Get
            Return FileServer.GetExtensionName(DisplayPath())
        End Get
    End Property
End Class

''' <summary>
''' A document of the product database: a row of documents with its property values.
''' </summary>
Public Class DBDocument
    Inherits FileDocument
    Implements I_Document

    ''' <summary>
    ''' -1 means the document is not in the database. Category gives negative temporary IDs, and
    ''' DB_Write treats any value of 0 or less as not yet stored.
    ''' </summary>
    Protected m_Id As Integer = -1
    Protected m_IdCat As Integer = -1
    Protected m_GuidVer As New GUIDVer
    Protected m_Status As Integer = STATUS.OK
    Protected m_Revision As Integer
    Protected m_Priority As Integer
    Protected m_SourceFP As String = ""
    Protected m_PartName As String = ""
    Protected m_Props As New PropValList
    Protected m_Links As New LinkArray
    Protected m_InterPLinks As New LinkArray
    ''' <summary>
    ''' Property IDs hidden for this document; SetInvisibleChar keeps them free of duplicates.
    ''' </summary>
    Protected m_Invisible As New List(Of Integer)

    Public Property ID As Integer Implements I_Document.ID
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property

    Public Property ID_Cat As Integer Implements I_Document.ID_Cat
        Get
            Return m_IdCat
        End Get
        Set(ByVal value As Integer)
            m_IdCat = value
        End Set
    End Property

    Public Property GUIDVer As GUIDVer Implements I_Document.GUIDVer
        Get
            Return m_GuidVer
        End Get
        Set(ByVal value As GUIDVer)
            m_GuidVer = value
        End Set
    End Property

    Public Property StatusID As Integer Implements I_Document.StatusID
        Get
            Return m_Status
        End Get
        Set(ByVal value As Integer)
            m_Status = value
        End Set
    End Property

    Public Overrides Property FilePath As String Implements I_Document.FilePath
        Get
            Return m_FilePath
        End Get
        Set(ByVal value As String)
            m_FilePath = If(value, "")
        End Set
    End Property

    ''' <summary>The source file the document is generated from; "#" when it has none.</summary>
    Public Property SourceFP As String
        Get
            Return m_SourceFP
        End Get
        Set(ByVal value As String)
            ' Unlike FilePath, Nothing is stored as given; Generate still treats it as having no
            ' source, since in VB Nothing = "" is True.
            m_SourceFP = value
        End Set
    End Property

    Public Property PartName As String Implements I_Document.PartName
        Get
            ' Falls back to the file name without extension, for example "bolt" for a path ending
            ' in "bolt.dwg".
            If m_PartName = "" Then Return FileServer.GetFileNameWithoutExtension(m_FilePath)
            Return m_PartName
        End Get
        Set(ByVal value As String)
            m_PartName = value
        End Set
    End Property

    Public ReadOnly Property Properties As PropValList Implements I_Document.Properties
        Get
            Return m_Props
        End Get
    End Property

    Public ReadOnly Property Links As LinkArray
        Get
            Return m_Links
        End Get
    End Property

    Public ReadOnly Property InterPLinks As LinkArray
        Get
            Return m_InterPLinks
        End Get
    End Property

    Public ReadOnly Property DisplayPathText As String
        Get
            Return DisplayPath()
        End Get
    End Property

    Public ReadOnly Property DisplayVersion As String
        Get
            Return CStr(m_GuidVer.Version.ToInteger)
        End Get
    End Property

    Public ReadOnly Property DisplayRevision As String
        Get
            Return CStr(m_Revision)
        End Get
    End Property

    Public ReadOnly Property DisplayStatus As String Implements I_Document.DisplayStatus
        Get
            ' The integer status is turned into display text by StatusResolver.
            Return StatusResolver.GetStatus(m_Status)
        End Get
    End Property

    Public ReadOnly Property DisplayPriority As String
        Get
            Return CStr(m_Priority)
        End Get
    End Property

    ''' <summary>The value of a document attribute as shown in a grid.</summary>
    Public Function Val(ByVal da As DOCATTRIB) As Object
        Select Case da
            Case DOCATTRIB.DOC_ID : Return m_Id
            Case DOCATTRIB.DOC_CATIDs : Return m_IdCat
            Case DOCATTRIB.PART_NAME : Return PartName
            Case DOCATTRIB.DISPLAY_PATH : Return DisplayPathText
            Case DOCATTRIB.DOC_VERNUM : Return DisplayVersion
            Case DOCATTRIB.DOC_REVNUM : Return DisplayRevision
            Case DOCATTRIB.DOC_STN : Return DisplayStatus
            Case DOCATTRIB.DOC_PRT : Return DisplayPriority
            Case DOCATTRIB.DOC_EXT : Return DisplayExtension
            Case DOCATTRIB.FILE_NAME : Return FileName
            Case DOCATTRIB.FILE_PATH : Return FilePath
            Case DOCATTRIB.DOC_GUID : Return m_GuidVer.GUID
        End Select
        ' Attributes not listed above give "", so Fill writes an empty cell for them.
        Return ""
    End Function

    ''' <summary>Properties marked invisible for this document are left out of grids that hide them.</summary>
    Public Function IsInvisibleChar(ByVal idProp As Integer) As Boolean
        Return m_Invisible.Contains(idProp)
    End Function

    Public Sub SetInvisibleChar(ByVal idProp As Integer)
        If Not m_Invisible.Contains(idProp) Then m_Invisible.Add(idProp)
    End Sub

    ''' <summary>
    ''' All columns except partfile must exist in the row. Nulls become "", 0, or -1 for id_cat.
    ''' </summary>
    Public Overridable Sub SetDBData(ByVal row As DataRow) Implements I_Document.SetDBData
        m_Id = CInt(row("id_doc"))
        m_FilePath = CStr(If(IsDBNull(row("filepath")), "", row("filepath")))
        m_SourceFP = CStr(If(IsDBNull(row("sourcefilepath")), "", row("sourcefilepath")))
        m_Status = CInt(If(IsDBNull(row("status")), 0, row("status")))
        m_Revision = CInt(If(IsDBNull(row("revision")), 0, row("revision")))
        m_Priority = CInt(If(IsDBNull(row("priority")), 0, row("priority")))
        m_IdCat = CInt(If(IsDBNull(row("id_cat")), -1, row("id_cat")))
        m_GuidVer = New GUIDVer(CStr(If(IsDBNull(row("aguid")), "", row("aguid"))), CInt(If(IsDBNull(row("version")), 0, row("version"))))
        ' When partfile is missing or null, the part name set earlier is kept.
        If row.Table.Columns.Contains("partfile") AndAlso Not IsDBNull(row("partfile")) Then m_PartName = CStr(row("partfile"))
    End Sub

    ''' <summary>Writes the document row (new or by its file path) and sets ID.</summary>
    Public Overridable Sub Synchronize()
        ' The order is required: DB_Write sets m_Id, and DB_Write_PropVals does nothing while m_Id
        ' is 0 or less.
        DB_Write()
        DB_Write_PropVals()
    End Sub

    Friend Overridable Sub DB_Write()
        Using cn = Access.OpenProductDb()
            ' A document without a database ID first reuses the row with the same file path, if
            ' there is one.
            If m_Id <= 0 Then m_Id = DB.DBDoc.Get_DocID_By_FilePath(m_FilePath)
            If m_Id <= 0 Then
                ' The type column is always written as 0, and filename stores the name without its
                ' extension.
                Access.Command(cn, "INSERT INTO documents (filepath, sourcefilepath, status, type, revision, version, id_cat, priority, aguid, partfile, filename) " &
                               "VALUES (@fp, @sfp, @st, 0, @rev, @ver, @cat, @prio, @g, @pn, @fn)",
                               "@fp", m_FilePath, "@sfp", m_SourceFP, "@st", m_Status, "@rev", m_Revision, "@ver", m_GuidVer.Version.ToInteger,
                               "@cat", m_IdCat, "@prio", m_Priority, "@g", m_GuidVer.GUID, "@pn", PartName,
                               "@fn", FileServer.GetFileNameWithoutExtension(m_FilePath)).ExecuteNonQuery()
                ' This must run on the same connection as the INSERT to get the new row's ID.
                m_Id = CInt(Access.Command(cn, "SELECT last_insert_rowid()").ExecuteScalar())
            Else
                Access.Command(cn, "UPDATE documents SET filepath=@fp, sourcefilepath=@sfp, status=@st, revision=@rev, version=@ver, id_cat=@cat, " &
                               "priority=@prio, aguid=@g, partfile=@pn, filename=@fn WHERE id_doc=@id",
                               "@fp", m_FilePath, "@sfp", m_SourceFP, "@st", m_Status, "@rev", m_Revision, "@ver", m_GuidVer.Version.ToInteger,
                               "@cat", m_IdCat, "@prio", m_Priority, "@g", m_GuidVer.GUID, "@pn", PartName,
                               "@fn", FileServer.GetFileNameWithoutExtension(m_FilePath), "@id", m_Id).ExecuteNonQuery()
            End If
        End Using
    End Sub

    Public Overridable Sub DB_Write_PropVals()
        If m_Id <= 0 Then Exit Sub
        Using cn = Access.OpenProductDb()
            ' Values are replaced wholesale: all rows of this document are deleted, then one row
            ' per value is inserted.
            Access.Command(cn, "DELETE FROM prop_vals WHERE id_doc=@id", "@id", m_Id).ExecuteNonQuery()
            For Each pv As PropValTwin In m_Props
                ' Only the first numeric component, numVal(0), is stored along with the string and
                ' format.
                Access.Command(cn, "INSERT INTO prop_vals (id_doc, id_prop, numval, strval, prop_format) VALUES (@id, @p, @n, @s, @f)",
                               "@id", m_Id, "@p", pv.Id_prop, "@n", pv.numVal(0), "@s", pv.strVal, "@f", CInt(pv.ValFormat)).ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Reads the links listed in the document's data file (&lt;link file="…" inter="0|1"/&gt;
    ''' elements of its doc entry) into Links and InterPLinks.
    ''' </summary>
    Public Sub File_ReadMainLinks()
        ' Both lists are emptied first, so a document without a data file ends up with no links.
        m_Links.Clear()
        m_InterPLinks.Clear()
        Dim dat As String = FileServer.GetDataPath(m_FilePath)
        If Not FileServer.FileExists(dat) Then Exit Sub
        ' Backslashes become the platform separator before loading. Every link element at any
        ' depth in the file is read.
        For Each l As XElement In XDocument.Load(dat.Replace("\"c, Path.DirectorySeparatorChar)).Descendants("link")
            Dim d As New DBDocument
            ' The file attribute is resolved against the folder of this document.
            d.FilePath = FileServer.BuildPath(FileServer.GetParentFolderName(m_FilePath), CStr(l.Attribute("file")))
            ' Only inter="1" makes an inter-part link; any other value, or none, makes a file
            ' link.
            If CStr(l.Attribute("inter")) = "1" Then m_InterPLinks.Add(d) Else m_Links.Add(d)
        Next
    End Sub

    ''' <summary>Reads the links of the file (and, with recursive, of the linked files) into links.</summary>
    Public Sub File_ReadAllLinks(ByVal links As STDDocArray, ByVal results As Specialized.StringCollection, ByRef abort As Boolean, ByVal recursive As Boolean, ByVal withDrawings As Boolean)
        ' Only Links is walked here; InterPLinks are read but not added to links.
        File_ReadMainLinks()
        For Each d As DBDocument In m_Links
            If abort Then Exit For
            Dim sd As New StdDocument(d.FilePath)
            ' Links already present by path are skipped, so links and results gain no duplicates.
            If Not links.Contains(sd.FilePath) Then
                links.Add(sd)
                results.Add(sd.FilePath)
            End If
        Next
    End Sub

    ''' <summary>Writes this document's links to the database as links of the document with its ID.</summary>
    Public Sub DB_UpdateMainLinks()
        ' Links can only be stored once this document has a database ID.
        If m_Id <= 0 Then Exit Sub
        For Each d As DBDocument In m_Links
            Dim id As Integer = DB.DBDoc.Get_DocID_By_FilePath(d.FilePath)
            ' Targets not found by path (id 0 or less) and links back to this document are
            ' skipped.
            If id > 0 AndAlso id <> m_Id Then DB.DBDoc.AddLink(m_Id, id, LinkType.File)
        Next
        For Each d As DBDocument In m_InterPLinks
            Dim id As Integer = DB.DBDoc.Get_DocID_By_FilePath(d.FilePath)
            If id > 0 AndAlso id <> m_Id Then DB.DBDoc.AddLink(m_Id, id, LinkType.InterFile)
        Next
    End Sub
End Class

''' <summary>
''' A standard part: a document of a catalogue category, generated from its source file by the CAD
''' host.
''' </summary>
Public Class StdDocument
    Inherits DBDocument

    ''' <summary>
    ''' Property definitions; Category.getNew passes its own, so they are shared with the category.
    ''' </summary>
    Protected m_PropDef As I_PropArray

    Public Sub New()
    End Sub

    Public Sub New(ByVal PropDef As I_PropArray)
        m_PropDef = PropDef
    End Sub

    Public Sub New(ByVal aFilepath As String)
        FilePath = aFilepath
    End Sub

    Public Sub New(ByVal aFilepath As String, ByVal PropDef As I_PropArray)
        FilePath = aFilepath
        m_PropDef = PropDef
    End Sub

    Public Sub New(ByVal id As Integer)
        ' Only the ID is set; the path stays "" and PropDef stays Nothing.
        m_Id = id
    End Sub

    Public ReadOnly Property PropDef As I_PropArray
        Get
            Return m_PropDef
        End Get
    End Property

    ''' <summary>
    ''' Has the CAD host open the source file and save it as this document's file. A document
    ''' without a source ("#" or empty) has nothing to generate.
    ''' </summary>
    Public Sub Generate(ByVal log As LogMan, ByVal overwrite As Boolean, Optional ByVal cm As Cad.CADClient = Nothing)
        If m_SourceFP = "" OrElse m_SourceFP = "#" Then Exit Sub
        ' Without overwrite, an existing output file is kept and nothing is opened.
        If Not overwrite AndAlso FileServer.FileExists(FilePath) Then Exit Sub
        ' Without a given client, the shared Cad.CadServer.CADMan is used.
        If cm Is Nothing Then cm = Cad.CadServer.CADMan
        ' This call comes before cm.App is used.
        cm.CAD_Create_Object(False)
        ' doc is typed Object, so Open, SaveAs and Close are bound late and fail only at run time
        ' if missing.
        Dim doc As Object = cm.App.Documents.Open(m_SourceFP)
        doc.SaveAs(FilePath)
        doc.Close()
        ' Logging happens only after the save and close calls have returned.
        If log IsNot Nothing Then log.Log(FilePath, False)
    End Sub
End Class
