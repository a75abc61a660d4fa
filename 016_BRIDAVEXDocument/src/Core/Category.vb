Imports System.IO
Imports System.Xml.Linq
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB
Imports BRIDAVEX.Base.DB.Executive
Imports AlleVia.Common.Streams

''' <summary>
''' A category of the catalogue: its definition, the definitions of its properties (SmapProps) and
''' its documents by ID (DocbyID) and by file path (DocbyName). Documents not yet in the database
''' get temporary IDs from -2 downwards, so the first one read from a file is the main one (-2).
''' </summary>
Public Class Category
    Implements I_Category, IEnumerable, IDisposable

    ''' <summary>
    ''' Stays -1 until SetDBData, DB_Load_Cat or Synchronize gives the category a database ID.
    ''' InnerAdd copies this value into documents whose ID_Cat is still -1, so documents added
    ''' before then keep -1.
    ''' </summary>
    Protected m_Id As Integer = -1
    Protected m_DXFcode As String = ""
    Protected m_Branch As String = ""
    Protected m_Norma As String = ""
    Protected m_Catalog As String = ""
    Protected m_Spec As String = ""
    Protected m_Navigation As String = ""
    Protected m_GuidCat As String = ""
    ''' <summary>
    ''' Together with m_GuidCat, this identifies the category when Synchronize looks for an existing
    ''' row in categories.
    ''' </summary>
    Protected m_Version As Integer
    ''' <summary>
    ''' DB_Load_Docs and DB_Load_DocVals only run when this flag is set, so DB_Load_Cat must succeed
    ''' first.
    ''' </summary>
    Protected m_Cat_Loaded As Boolean
    Protected m_Docs_Loaded As Boolean
    Protected m_PropVals_Loaded As Boolean
    Protected mUseViewIndex As Boolean
    Protected mHideInvisibleChars As Boolean

    ''' <summary>
    ''' ReadSmapInfo and Dispose clear this instance in place. DB_Load_Cat and Synchronize register
    ''' it in DBCache.CatProp under the category ID.
    ''' </summary>
    Protected SmapProps As New CatPropLT
    ''' <summary>
    ''' A SortedList keyed by integer ID, so enumeration and Fill run in ascending ID order.
    ''' Temporary IDs come before database IDs, and the main document (-2) comes last among them.
    ''' For example, keys -4, -3, -2, 7 and 12 are enumerated in that order.
    ''' </summary>
    Protected DocbyID As New SortedList
    ''' <summary>
    ''' Only documents with a non-empty FilePath are indexed here. Paths are matched without regard
    ''' to case, so "A.dwg" and "a.DWG" are the same key.
    ''' </summary>
    Protected DocbyName As New Hashtable(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' The next temporary ID to hand out. InnerAdd uses it and then decrements it, and Clear resets
    ''' it to -2.
    ''' </summary>
    Private m_NextTempId As Integer = -2

    ''' <summary>
    ''' When set, Synchronize skips writing any document whose database row has the same or a newer
    ''' version.
    ''' </summary>
    Public Property CheckVersion As Boolean

    ''' <summary>
    ''' DBMaxSynchroCount and DBSynchroDone are raised by Synchronize only when DBCat.RaiseEvents is
    ''' set. The events with a ByRef Abort let handlers stop ReadSmapInfo or Synchronize.
    ''' </summary>
    Public Event DBMaxSynchroCount(ByVal count As Integer)
    Public Event DBSynchroDone(ByRef D As String, ByRef Abort As Boolean, ByVal i As Integer)
    Public Event SIReadComplete(ByRef Abort As Boolean)
    Public Event DocBeginLoad(ByRef Abort As Boolean)
    Public Event PropsBeginLoad(ByRef Abort As Boolean)
    Public Event CancelNextAbortReg()
    Public Event DBError(ByVal file As String, ByVal message As String)

#Region "definition"
    Public ReadOnly Property ID As Integer Implements I_Category.ID
        Get
            Return m_Id
        End Get
    End Property

    Public Property GUIDVer As GUIDVer Implements I_Category.GUIDVer
        Get
            ' A new GUIDVer is built on each read from the two fields. Changing the returned
            ' object therefore does not change the category; use the setter to do that.
            Return New GUIDVer(m_GuidCat, m_Version)
        End Get
        Set(ByVal value As GUIDVer)
            m_GuidCat = value.GUID
            m_Version = value.Version.ToInteger
        End Set
    End Property

    Public ReadOnly Property DXFcode As String
        Get
            Return m_DXFcode
        End Get
    End Property
    Public ReadOnly Property Branch As String
        Get
            Return m_Branch
        End Get
    End Property
    Public ReadOnly Property Norma As String
        Get
            Return m_Norma
        End Get
    End Property
    Public ReadOnly Property Catalog As String
        Get
            Return m_Catalog
        End Get
    End Property
    Public ReadOnly Property Specification As String Implements I_Category.Specification
        Get
            Return m_Spec
        End Get
    End Property
    Public ReadOnly Property Navigation As String
        Get
            Return m_Navigation
        End Get
    End Property

    Public ReadOnly Property Properties As I_PropArray Implements I_Category.Properties
        Get
            Return SmapProps
        End Get
    End Property

    Public Property UseViewIndex As Boolean
        Get
            Return mUseViewIndex
        End Get
        Set(ByVal value As Boolean)
            mUseViewIndex = value
        End Set
    End Property

    Public Property HideInvisibleChars As Boolean
        Get
            Return mHideInvisibleChars
        End Get
        Set(ByVal value As Boolean)
            mHideInvisibleChars = value
        End Set
    End Property

    ''' <summary>
    ''' id_cat must be present and numeric. Every other column may be missing or null and then reads
    ''' as "" through S. The version is parsed with Val, so "12abc" gives 12 and "" gives 0.
    ''' </summary>
    Public Sub SetDBData(ByVal row As DataRow) Implements I_Category.SetDBData
        m_Id = CInt(row("id_cat"))
        m_Branch = S(row, "branch")
        m_Spec = S(row, "specification")
        m_Catalog = S(row, "scatalog")
        m_Norma = S(row, "id_norm")
        m_GuidCat = S(row, "aguid")
        m_Version = CInt(Val(S(row, "version")))
        m_Navigation = S(row, "navigation")
        m_DXFcode = S(row, "dxfcode")
    End Sub

    Private Shared Function S(ByVal row As DataRow, ByVal col As String) As String
        ' Returns "" both for a column the table lacks and for DBNull, so partial query results
        ' can still be read.
        If Not row.Table.Columns.Contains(col) OrElse IsDBNull(row(col)) Then Return ""
        Return CStr(row(col))
    End Function
#End Region

#Region "documents"
    Public ReadOnly Property Count As Integer
        Get
            Return DocbyID.Count
        End Get
    End Property

    ''' <summary>The document with that ID; Nothing when there is none.</summary>
    Default Public ReadOnly Property Item(ByVal id As Integer) As DBDocument
        Get
            Return CType(DocbyID.Item(id), DBDocument)
        End Get
    End Property

    Public Function GetDocByID(ByVal id As Integer) As I_Document Implements I_Category.GetDocByID
        Return CType(DocbyID.Item(id), I_Document)
    End Function

    Public Function Contains(ByVal id As Integer) As Boolean
        Return DocbyID.ContainsKey(id)
    End Function

    ''' <summary>Indexes the document by its ID (a temporary one when it has none) and its path; a document held already anew.</summary>
    Protected Sub InnerAdd(ByVal value As I_Document)
        If DocbyID.ContainsValue(value) Then DocbyID.RemoveAt(DocbyID.IndexOfValue(value))
        ' A document gets a temporary ID when it has none or when its ID is taken. For example, in
        ' an empty category the first getNew gets -2 and the next gets -3; adding a document with
        ' ID 5 while 5 is held gives it -4.
        If value.ID = -1 OrElse DocbyID.ContainsKey(value.ID) Then
            value.ID = m_NextTempId
            m_NextTempId -= 1
        End If
        If value.ID_Cat = -1 Then value.ID_Cat = m_Id
        DocbyID.Item(value.ID) = value
        ' A second document with the same path replaces the first in DocbyName, while both stay in
        ' DocbyID.
        If value.FilePath <> "" Then DocbyName.Item(value.FilePath) = value
    End Sub

    Public Overridable Function getNew() As I_Document Implements I_Category.getNew
        ' The new document shares this category's property definitions. It is indexed with an
        ' empty path, so it has no DocbyName entry until its path is set.
        getNew = New StdDocument(Properties)
        InnerAdd(getNew)
    End Function

    Public Overridable Sub Add(ByVal value As I_Document) Implements I_Category.Add
        InnerAdd(value)
    End Sub

    Public Overridable Sub Clear()
        DocbyID.Clear()
        DocbyName.Clear()
        ' Resetting the counter means the next document read after a Clear is again the main one
        ' (-2).
        m_NextTempId = -2
    End Sub

    Public Overridable Sub Delete(ByVal id As Integer)
        If DocbyID.ContainsKey(id) Then
            Dim d As I_Document = CType(DocbyID.Item(id), I_Document)
            DocbyID.Remove(id)
            ' Both indexes are kept in step; a document without a path was never in DocbyName.
            If d.FilePath <> "" Then DocbyName.Remove(d.FilePath)
        End If
    End Sub

    Public Overridable Sub Delete(ByVal Filepath As String)
        If DocbyName.ContainsKey(Filepath) Then
            Dim d As I_Document = CType(DocbyName.Item(Filepath), I_Document)
            DocbyName.Remove(Filepath)
            ' The document is removed by its current ID. If that ID changed after it was added,
            ' the DocbyID entry under the old key stays.
            DocbyID.Remove(d.ID)
        End If
    End Sub

    ''' <summary>Enumerates DictionaryEntry items: the key is the ID, the value the document.</summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Entries come in ascending ID order, so temporary (negative) IDs come first.
        Return DocbyID.GetEnumerator()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both documents and property definitions are emptied; the object itself stays usable.
        Clear()
        SmapProps.Clear()
    End Sub
#End Region

#Region "grid"
    ''' <summary>One equality clause on this category's id.</summary>
    Public Overridable Function GetFilter() As DocCNFTerm
        GetFilter = New DocCNFTerm
        ' This clause matches documents whose category ID equals m_Id; before loading or
        ' synchronizing, that value is -1.
        GetFilter.Add(New DocClause(DOCATTRIB.DOC_CATIDs, Comparation.eq, m_Id))
    End Function

    ''' <summary>
    ''' Adds the DOC_ column of each attribute (DOC_STN with its numeric SORT column), and the
    ''' view_index column when it is used. id_doc and visible must already be in T.
    ''' </summary>
    Protected Sub SetDocCols(ByVal T As DataTable, ByVal Dfilter As DocAttribList)
        ' The view_index column is added even when Dfilter is Nothing, because this check comes
        ' before the early exit.
        If mUseViewIndex AndAlso Not T.Columns.Contains("view_index") Then T.Columns.Add("view_index", GetType(Integer))
        If Dfilter Is Nothing Then Exit Sub
        For Each da As DOCATTRIB In Dfilter
            Dim col As String = "DOC_" & da.ToString
            If Not T.Columns.Contains(col) Then T.Columns.Add(col, GetType(String))
            ' Only the status attribute gets an integer SORT column alongside its text column.
            If da = DOCATTRIB.DOC_STN AndAlso Not T.Columns.Contains("SORT" & col) Then T.Columns.Add("SORT" & col, GetType(Integer))
        Next
    End Sub

    ''' <summary>
    ''' Adds a text column named by the id of each filtered property the category has, captioned
    ''' with its name. Numeric properties get a SORT column (and intervals a SORT@ column for the
    ''' upper bound); with units, they also get UN_ and NUM_ columns.
    ''' </summary>
    Protected Sub SetPropCols(ByVal T As DataTable, ByVal Pfilter As PropertyIDList, ByVal units As Boolean)
        If Pfilter Is Nothing Then Exit Sub
        For Each id As Integer In Pfilter
            Dim prp As I_SMAPProperty = SmapProps.GetProp(id)
            ' IDs in the filter that this category does not define get no column, and Fill leaves
            ' their values out.
            If prp Is Nothing Then Continue For
            Dim col As String = CStr(id)
            ' The caption is set only when the column is created, so an existing column keeps its
            ' caption.
            If Not T.Columns.Contains(col) Then T.Columns.Add(col, GetType(String)).Caption = prp.Name
            Select Case prp.SmapTyp
                Case PROP_CLASS.NUMERIC, PROP_CLASS.NUMERIC_INTERVAL, PROP_CLASS.NUMERIC_MATRIX, PROP_CLASS.NUMERIC_VECTOR
                    If Not T.Columns.Contains("SORT" & col) Then T.Columns.Add("SORT" & col, GetType(Double))
                    ' An interval gets a second sort column, for example "SORT@12" next to
                    ' "SORT12" for property 12.
                    If prp.SmapTyp = PROP_CLASS.NUMERIC_INTERVAL AndAlso Not T.Columns.Contains("SORT@" & col) Then T.Columns.Add("SORT@" & col, GetType(Double))
                    If units Then
                        If Not T.Columns.Contains("UN_" & col) Then T.Columns.Add("UN_" & col, GetType(String))
                        If Not T.Columns.Contains("NUM_" & col) Then T.Columns.Add("NUM_" & col, GetType(Boolean))
                    End If
            End Select
        Next
    End Sub

    ''' <summary>Fills T with one row per document: the DOC_ columns and the filtered property texts.</summary>
    Public Overridable Sub Fill(ByRef T As DataTable, Pfilter As PropertyIDList, Dfilter As DocAttribList, FilterChanged As Boolean,
                                ByVal units As Boolean, ByVal RemoveC As Boolean, SortCOl As Integer)
        ' Clear removes rows but not columns, so columns from earlier calls with other filters
        ' remain.
        T.Clear()
        SetDocCols(T, Dfilter)
        SetPropCols(T, Pfilter, units)
        ' Each value is cast to DBDocument, so every document held must be a DBDocument or a
        ' subclass such as StdDocument.
        For Each de As DictionaryEntry In DocbyID
            Dim doc As DBDocument = CType(de.Value, DBDocument)
            Dim row As DataRow = T.NewRow
            row("visible") = True
            row("id_doc") = doc.ID
            If Dfilter IsNot Nothing Then
                For Each da As DOCATTRIB In Dfilter
                    row("DOC_" & da.ToString) = doc.Val(da)
                Next
            End If
            For Each pv As PropValTwin In doc.Properties
                ' A value is written only if its property is in Pfilter and SetPropCols made a
                ' column for it. The SORT, UN_ and NUM_ columns are not filled here.
                If Pfilter IsNot Nothing AndAlso Pfilter.Contains(pv.Id_prop) AndAlso T.Columns.Contains(CStr(pv.Id_prop)) Then
                    row(CStr(pv.Id_prop)) = pv.strValForm
                End If
            Next
            T.Rows.Add(row)
        Next
        ' AcceptChanges marks the new rows as Unchanged, so the table starts without pending
        ' changes.
        T.AcceptChanges()
    End Sub
#End Region

#Region "database"
    ''' <summary>Loads the category, its documents and their property values.</summary>
    Public Sub DB_Load(ByVal Id_Cat As Integer)
        ' The order matters: the two later loads need m_Cat_Loaded and the m_Id set by
        ' DB_Load_Cat.
        DB_Load_Cat(Id_Cat)
        DB_Load_Docs()
        DB_Load_DocVals()
    End Sub

    Public Overridable Sub DB_Load_Cat(ByVal Id_Cat As Integer)
        ' LoadCat fills this object (through SetDBData) and reports success. On failure, the
        ' property definitions are neither loaded nor cached.
        m_Cat_Loaded = DBCat.LoadCat(Id_Cat, Me)
        If m_Cat_Loaded Then
            DBCat.LoadCatsProp(Id_Cat, SmapProps)
            ' The cache entry is the same SmapProps instance that this category holds.
            DBCache.CatProp().Add(Id_Cat, SmapProps)
        End If
    End Sub

    Public Overridable Sub DB_Load_Docs()
        ' Core.DocAll is passed to LoadCatDoc along with this category as the target of the
        ' documents it loads.
        If m_Cat_Loaded Then m_Docs_Loaded = DBCat.LoadCatDoc(m_Id, Me, Core.DocAll)
    End Sub

    Public Overridable Sub DB_Load_DocVals()
        If m_Cat_Loaded Then m_PropVals_Loaded = DBCat.LoadCatDocProps(m_Id, Me)
    End Sub

    ''' <summary>
    ''' Reads the category, its property definitions and its documents from the part data of sPath
    ''' (see SMAPInfo). Paths of the documents are relative to the folder of sPath.
    ''' </summary>
    Public Sub ReadSmapInfo(ByVal sPath As String, ByRef Abort As Boolean, ByVal readPreview As Boolean, ByVal readLinks As Boolean, ByVal asMain As Boolean)
        Dim info As New SMAPInfo
        Try
            ' Only a missing file is turned into NCFCannotResolveException; other read errors pass
            ' through unchanged.
            info.Read(sPath, readPreview, readLinks, False)
        Catch ex As FileNotFoundException
            Throw New FileDocument.NCFCannotResolveException(ex.Message)
        End Try
        Dim c As XElement = info.Category
        ' The check comes before Clear, so on failure the category keeps its previous contents.
        If c Is Nothing Then Throw New FileDocument.NCFCannotResolveException("No category in the part data of " & sPath)
        ' Clearing here resets the temporary counter, so the first document read below gets -2 and
        ' is the main one.
        Clear()
        SmapProps.Clear()
        ' Unlike the fields below, the GUID has no "" default and stays Nothing when the attribute
        ' is missing.
        m_GuidCat = CStr(c.Attribute("guid"))
        ' Val makes a missing or non-numeric version 0; "3" gives 3.
        m_Version = CInt(Val(CStr(c.Attribute("version"))))
        m_Branch = If(CStr(c.Attribute("branch")), "")
        m_Norma = If(CStr(c.Attribute("norm")), "")
        m_Catalog = If(CStr(c.Attribute("catalog")), "")
        m_Spec = If(CStr(c.Attribute("specification")), "")
        m_Navigation = If(CStr(c.Attribute("navigation")), "")
        m_DXFcode = If(CStr(c.Attribute("dxfcode")), "")

        ' Handlers may set Abort, but the property loop below does not check it; only the document
        ' loop stops on it.
        RaiseEvent PropsBeginLoad(Abort)
        For Each p As XElement In c.Elements("prop")
            ' The id attribute is required for each prop element. Class and unit attributes that
            ' are missing or unknown fall back to the enum's default value through ParseEnum.
            SmapProps.Add(New SMAPProperty(CInt(p.Attribute("id")), CStr(p.Attribute("guid")), CStr(p.Attribute("name")),
                                           ParseEnum(Of PROP_CLASS)(p, "class"), ParseEnum(Of UNIT_CLASS)(p, "unitClass"),
                                           ParseEnum(Of UNIT)(p, "unit"), CStr(p.Attribute("customUnit"))))
        Next

        RaiseEvent DocBeginLoad(Abort)
        Dim folder As String = FileServer.GetParentFolderName(sPath)
        For Each d As XElement In c.Elements("doc")
            If Abort Then Exit For
            ' getNew indexed the document while its path was still empty. The Remove and the Item
            ' set below move its name entry to the resolved path.
            Dim doc As StdDocument = CType(getNew(), StdDocument)
            DocbyName.Remove(doc.FilePath)
            ' The file attribute is resolved against the folder of sPath.
            doc.FilePath = FileServer.BuildPath(folder, CStr(d.Attribute("file")))
            DocbyName.Item(doc.FilePath) = doc
            ' "#" marks a document without a source, and StdDocument.Generate skips such
            ' documents.
            doc.SourceFP = If(CStr(d.Attribute("source")), "#")
            doc.PartName = If(CStr(d.Attribute("name")), "")
            doc.GUIDVer = New GUIDVer(If(CStr(d.Attribute("guid")), ""), CInt(Val(CStr(d.Attribute("version")))))
            For Each v As XElement In d.Elements("val")
                ' The prop attribute is required; it is matched against the definitions read
                ' above.
                Dim idProp As Integer = CInt(v.Attribute("prop"))
                Dim prp As I_SMAPProperty = SmapProps.GetProp(idProp)
                ' A value whose property is undefined is treated as a string. The num attribute is
                ' parsed with Val, so "2.5" gives 2.5 and a missing one gives 0.
                doc.Properties.Add(New PropValTwin(idProp, Val(CStr(v.Attribute("num"))), If(CStr(v.Attribute("str")), ""),
                                                   If(prp Is Nothing, PROP_CLASS.STRING, prp.SmapTyp), VAL_FORMAT.STR_FULL))
            Next
        Next
        ' Raised even when the document loop stopped on Abort.
        RaiseEvent SIReadComplete(Abort)
    End Sub

    Private Shared Function ParseEnum(Of T As Structure)(ByVal e As XElement, ByVal name As String) As T
        Dim r As T
        ' Parsing ignores case ("numeric" matches NUMERIC). A missing attribute is parsed as ""
        ' and fails.
        If [Enum].TryParse(Of T)(If(CStr(e.Attribute(name)), ""), True, r) Then Return r
        ' In VB, Nothing for a structure type is its default value, so an unknown name yields the
        ' enum's zero member.
        Return Nothing
    End Function

    Public Sub Synchronize(ByRef Abort As Boolean)
        Synchronize(Abort, Nothing)
    End Sub

    ''' <summary>
    ''' Writes the category (found by GUID and version, else new), its property definitions and
    ''' every document to the database. Guids maps a document's file name to the GUID it must get.
    ''' </summary>
    Public Sub Synchronize(ByRef Abort As Boolean, ByVal Guids As Dictionary(Of String, String))
        Using cn = Access.OpenProductDb()
            ' Both the GUID and the version must match, so a new version of the same category gets
            ' its own row.
            Dim o As Object = Access.Command(cn, "SELECT id_cat FROM categories WHERE aguid=@g AND version=@v", "@g", m_GuidCat, "@v", m_Version).ExecuteScalar()
            If o Is Nothing OrElse IsDBNull(o) Then
                Access.Command(cn, "INSERT INTO categories (branch, specification, scatalog, id_norm, aguid, version, navigation, dxfcode) VALUES (@b, @s, @c, @n, @g, @v, @nav, @dxf)",
                               "@b", m_Branch, "@s", m_Spec, "@c", m_Catalog, "@n", m_Norma, "@g", m_GuidCat, "@v", m_Version, "@nav", m_Navigation, "@dxf", m_DXFcode).ExecuteNonQuery()
                ' last_insert_rowid returns the row inserted on this same connection, which is why
                ' cn is reused for the query.
                m_Id = CInt(Access.Command(cn, "SELECT last_insert_rowid()").ExecuteScalar())
            Else
                m_Id = CInt(o)
            End If
            ' Property definitions are replaced wholesale: old rows are deleted, then one row per
            ' definition is inserted.
            Access.Command(cn, "DELETE FROM cats_prop WHERE id_cat=@c", "@c", m_Id).ExecuteNonQuery()
            For Each p As I_SMAPProperty In SmapProps
                Access.Command(cn, "INSERT INTO cats_prop (id_cat, id_prop, aguid, name, smaptyp, unitclass, unit, customunit) VALUES (@c, @p, @g, @n, @t, @uc, @u, @cu)",
                               "@c", m_Id, "@p", p.ID, "@g", p.GUIDProp, "@n", p.Name, "@t", CInt(p.SmapTyp), "@uc", CInt(p.UnitClass), "@u", CInt(p.Unit), "@cu", p.CustomUnit).ExecuteNonQuery()
            Next
        End Using
        ' The cache is updated only after the connection is closed and m_Id holds the database ID.
        DBCache.CatProp().Add(m_Id, SmapProps)

        ' The list fixes the set and order of documents before any are written; the
        ' DBMaxSynchroCount count comes from it.
        Dim docs As New List(Of DBDocument)
        For Each de As DictionaryEntry In DocbyID
            docs.Add(CType(de.Value, DBDocument))
        Next
        If DBCat.RaiseEvents Then RaiseEvent DBMaxSynchroCount(docs.Count)
        Dim i As Integer = 0
        ' The documents keep the keys they were read with (the main one -2), so callers still find
        ' them after their IDs come from the database.
        For Each d As DBDocument In docs
            i += 1
            Try
                d.ID_Cat = m_Id
                ' Guids is keyed by file name with its extension. Only the GUID is replaced; the
                ' version is kept.
                If Guids IsNot Nothing AndAlso Guids.ContainsKey(d.FileName) Then d.GUIDVer = New GUIDVer(Guids(d.FileName), d.GUIDVer.Version.ToInteger)
                If CheckVersion Then
                    Dim old As New DBDocument
                    DBDoc.GetDoc(d.FilePath, old, Core.DocAll)
                    ' Example: with a database version of 3, a document at version 3 is skipped
                    ' and takes the stored ID, while version 4 is written. A skipped document
                    ' raises no DBSynchroDone, and Abort is not checked for it.
                    If old.ID > 0 AndAlso old.GUIDVer.Version.ToInteger >= d.GUIDVer.Version.ToInteger Then
                        d.ID = old.ID
                        Continue For
                    End If
                End If
                ' A temporary ID becomes -1, so DB_Write first looks the document up by path and
                ' otherwise inserts a new row.
                If d.ID < 0 Then d.ID = -1
                d.Synchronize()
            Catch ex As Exception
                ' A failure is reported per document and the loop goes on with the next one.
                RaiseEvent DBError(d.FilePath, ex.Message)
            End Try
            ' The path is copied into a local because DBSynchroDone takes it ByRef.
            Dim p As String = d.DisplayPath
            If DBCat.RaiseEvents Then RaiseEvent DBSynchroDone(p, Abort, i)
            If Abort Then Exit For
        Next
    End Sub
#End Region
End Class
