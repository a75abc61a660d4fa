' Presents every category that shares this category's GUID as one merged category. SuperList
' collects the matching category IDs, and the filter, property definitions, documents and property
' values are gathered across all of them. Fill rebuilds a DataTable with one row per loaded
' document, holding document-attribute and property columns, and can drop property columns that
' are empty in every row. DB_Load_Cat must run first, because DB_Load_Docs and DB_Load_DocVals do
' nothing unless the category loaded.
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB
Imports AlleVia.Common.Streams

Public Class SuperCategory : Inherits Category
    ''' <summary>
    ''' Copies the fields of an existing category without touching the database, so the property
    ''' definitions of the sibling categories are not merged here.
    ''' </summary>
    Sub New(cat As Category)
        Load(cat)
    End Sub

    ''' <summary>
    ''' Loads the category from the database and merges the property definitions of every category
    ''' with the same GUID.
    ''' </summary>
    Sub New(cat_id As Integer)
        DB_Load_Cat(cat_id)
    End Sub

    Protected Sub Load(cat As Category)
        m_Id = cat.ID
        GUIDVer = cat.GUIDVer
        m_DXFcode = cat.DXFcode
        m_Branch = cat.Branch
        m_Norma = cat.Norma
        m_Catalog = cat.Catalog
        m_Spec = cat.Specification
        m_Navigation = cat.Navigation
    End Sub

    ''' <summary>
    ''' Builds one DOC_CATIDs equality clause for each category in SuperList, so the term covers the
    ''' documents of all sibling categories.
    ''' </summary>
    Public Overrides Function GetFilter() As DocCNFTerm
        GetFilter = New DocCNFTerm
        For Each iCat As Integer In SuperList()
            GetFilter.Add(New DocClause(DOCATTRIB.DOC_CATIDs, Comparation.eq, iCat))
        Next
    End Function

    Public Overrides Sub Fill(ByRef T As DataTable, Pfilter As PropertyIDList, Dfilter As DocAttribList, FilterChanged As Boolean,
                              ByVal units As Boolean, ByVal RemoveC As Boolean, SortCOl As Integer)
        ' Rows are cleared and every column except id_doc and visible is dropped, so the schema is
        ' rebuilt from the current filters on each call.
        T.Clear()
        T.BeginInit()
        ' Iterates backwards so removing a column does not shift the indices still to be visited.
        For i As Integer = T.Columns.Count - 1 To 0 Step -1
            If Not (T.Columns(i).ColumnName = "id_doc" Or T.Columns(i).ColumnName = "visible") Then
                T.Columns.Remove(T.Columns(i))
            End If
        Next
        Dim newDocAtt As DocAttribList
        ' PART_NAME is added to a copy of Dfilter, which leaves the caller's list unchanged; the
        ' column may be removed again at the end.
        If RemoveC Then
            newDocAtt = New DocAttribList
            newDocAtt.AddFrom(Dfilter)
            newDocAtt.Add(DOCATTRIB.PART_NAME)
        Else
            newDocAtt = Dfilter
        End If
        SetDocCols(T, newDocAtt)
        If Me.Count > 0 Then
            SetPropCols(T, Pfilter, units)
        End If

        T.EndInit()
        Dim row As DataRow
        Dim doc As BRIDAVEX.Document.DBDocument
        Dim prp As I_SMAPProperty
        Dim strUn As String
        Dim colCaption As String
        If Me.Count = 0 Then Exit Sub
        For Each keyValue As DictionaryEntry In DocbyID
            doc = CType(keyValue.Value, BRIDAVEX.Document.DBDocument)
            ' Rows.Find looks up id_doc through the table's primary key, so a document whose ID
            ' already has a row is not added twice.
            row = T.Rows.Find(doc.ID)
            If row Is Nothing Then
                row = T.NewRow
                row("visible") = True
                row("id_doc") = doc.ID
                ' view_index records insertion order: the first document gets 0, the second 1.
                If mUseViewIndex Then row("view_index") = T.Rows.Count
                If newDocAtt.Count > 0 Then
                    For Each da As DOCATTRIB In newDocAtt
                        colCaption = "DOC_" & da.ToString
                        Select Case da
                            Case DOCATTRIB.DISPLAY_PATH
                                row(colCaption) = doc.DisplayPathText
                            Case DOCATTRIB.PART_NAME
                                row(colCaption) = doc.PartName
                            Case DOCATTRIB.DOC_VERNUM
                                row(colCaption) = doc.DisplayVersion
                            Case DOCATTRIB.DOC_REVNUM
                                row(colCaption) = doc.DisplayRevision
                            Case DOCATTRIB.DOC_STN
                                row(colCaption) = doc.DisplayStatus
                                ' The numeric StatusID goes into the SORT column so that sorting
                                ' follows status order rather than display text.
                                row("SORT" & colCaption) = doc.StatusID
                            Case DOCATTRIB.DOC_PRT
                                row(colCaption) = doc.DisplayPriority
                            Case DOCATTRIB.DOC_EXT
                                row(colCaption) = doc.DisplayExtension.ToUpper
                            Case Else
                                row(colCaption) = doc.Val(da)
                        End Select
                    Next
                End If

                For Each pv As PropValTwin In doc.Properties
                    If mHideInvisibleChars Then
                        If doc.IsInvisibleChar(pv.Id_prop) Then
                            Continue For
                        End If
                    End If

                    If Pfilter.Contains(pv.Id_prop) Then
                        If T.Columns.Contains(pv.Id_prop.ToString) Then
                            ' numVal(0) feeds the SORT column and numVal(1) feeds SORT@. NUM_
                            ' starts False and becomes True only when a unit string is found
                            ' below.
                            If T.Columns.Contains("SORT" & pv.Id_prop) Then row("SORT" & pv.Id_prop) = pv.numVal(0)
                            If T.Columns.Contains("SORT@" & pv.Id_prop) Then row("SORT@" & pv.Id_prop) = pv.numVal(1)
                            If T.Columns.Contains("NUM_" & pv.Id_prop) Then row("NUM_" & pv.Id_prop) = False
                            If units Then
                                If pv.SmapTyp = PROP_CLASS.NUMERIC_INTERVAL Or pv.SmapTyp = PROP_CLASS.NUMERIC_MATRIX Or pv.SmapTyp = PROP_CLASS.NUMERIC_VECTOR Then
                                    row("UN_" & pv.Id_prop) = pv.strValForm
                                    If T.Columns.Contains("UN_" & pv.Id_prop) Then
                                        strUn = ""
                                        Try
                                            prp = DBCache.CatProp(doc.ID_Cat, pv.Id_prop)
                                            ' STR_CUT values get no unit. Custom units use their
                                            ' own text, and the others are converted from unit
                                            ' class and unit. A failed lookup leaves strUn empty,
                                            ' and the cell still gets the value followed by a
                                            ' space.
                                            If pv.ValFormat <> VAL_FORMAT.STR_CUT Then
                                                If prp.Unit = UNIT.CustomUnit Then
                                                    strUn = prp.CustomUnit
                                                Else
                                                    strUn = UnitToString(prp.UnitClass, prp.Unit)
                                                End If
                                            End If
                                            ' The string comparison is True for any non-empty
                                            ' unit.
                                            row("NUM_" & pv.Id_prop) = strUn > ""
                                        Catch ex As Exception

                                        End Try
                                        row(CStr(pv.Id_prop)) = pv.strValForm & " " & strUn
                                    End If
                                Else
                                    row(CStr(pv.Id_prop)) = pv.strValForm
                                End If
                            Else
                                row(CStr(pv.Id_prop)) = pv.strValForm
                            End If
                        End If
                    End If
                Next
                T.Rows.Add(row)
            End If
        Next
        If RemoveC Then
            Dim value As Integer
            ' Only columns whose names convert to Integer are checked. Other names throw, land in
            ' the catch and are skipped. For example, "DOC_PART_NAME" fails, while "42" gives 42.
            ' A name of "0" is skipped too, because 0 equals Nothing for Integer.
            For i As Integer = T.Columns.Count - 1 To 0 Step -1
                Try
                    value = T.Columns(i).ColumnName
                Catch ex As Exception
                    value = Nothing
                End Try
                If Not value = Nothing Then
                    Dim isEmpty As Boolean = True
                    For j As Integer = 0 To T.Rows.Count - 1
                        ' A column counts as empty when every row's value converts to an empty
                        ' string, and DBNull does so.
                        If T.Rows(j).Item(i).ToString <> "" Then
                            isEmpty = False
                            Exit For
                        End If
                    Next
                    colCaption = T.Columns(i).ColumnName
                    ' The sort column is kept even when empty. Otherwise the column goes together
                    ' with its SORT, SORT@, UN_ and NUM_ companions.
                    If isEmpty And SortCOl.ToString <> colCaption Then
                        If T.Columns.Contains(colCaption) Then T.Columns.Remove(T.Columns(i))
                        If T.Columns.Contains("SORT" & colCaption) Then T.Columns.Remove("SORT" & colCaption)
                        If T.Columns.Contains("SORT@" & colCaption) Then T.Columns.Remove("SORT@" & colCaption)
                        If T.Columns.Contains("UN_" & colCaption) Then T.Columns.Remove("UN_" & colCaption)
                        If T.Columns.Contains("NUM_" & colCaption) Then T.Columns.Remove("NUM_" & colCaption)
                    End If
                End If
            Next
            ' The part name column is removed only when more than 3 columns remain, or 4 with
            ' view_index. With just id_doc, visible and DOC_PART_NAME, 3 > 3 is false and the
            ' column stays.
            Dim vFd As Integer = IIf(mUseViewIndex, 4, 3)
            If T.Columns.Count > vFd Then
                T.Columns.Remove("DOC_" & DOCATTRIB.PART_NAME.ToString)
            End If
        End If
        ' This second pass runs after the empty-column removal. Filtered properties that a
        ' document lacks show "-", but only in columns still present. When RemoveC is set, a
        ' property missing from every document therefore loses its column instead of being filled
        ' with dashes.
        For Each keyValue As DictionaryEntry In DocbyID
            doc = CType(keyValue.Value, BRIDAVEX.Document.DBDocument)
            row = T.Rows.Find(doc.ID)
            For Each ip As Integer In Pfilter
                If Not doc.Properties.Has(ip) And T.Columns.Contains(CStr(ip)) Then
                    row(CStr(ip)) = "-"
                End If
            Next
        Next
        ' Marks all added rows as Unchanged, so later edits can be told apart from the fill.
        T.AcceptChanges()
    End Sub

    Public Function SuperList() As CatList
        Dim catlist As New CatListID
        ' Every category sharing m_GuidCat is included, and only positive IDs are kept. For
        ' example, ids {12, 0, 37} give the list {12, 37}.
        Dim ids As Integer() = DBCat.GetIDsByGUID(m_GuidCat)
        For f As Integer = 0 To ids.Length - 1
            Dim catID As Integer = ids(f)
            If catID > 0 Then
                catlist.Add(catID)
            End If
        Next
        SuperList = catlist

    End Function
    Public Overrides Sub DB_Load_Cat(Id_Cat As Integer)

        ' m_Cat_Loaded gates the later loaders. SuperList reads m_GuidCat, so it runs after
        ' LoadCat.
        m_Cat_Loaded = DBCat.LoadCat(Id_Cat, Me)
        Dim catprops As CatPropLT
        For Each cat As Integer In SuperList()
            catprops = New CatPropLT
            DBCat.LoadCatsProp(cat, catprops)
            For Each prc As BRIDAVEX.Base.I_SMAPProperty In catprops
                ' The first definition seen for a property ID wins, and later duplicates from
                ' sibling categories are skipped.
                If SmapProps.HasProp(prc.ID) = False Then SmapProps.Add(prc)
            Next
        Next
    End Sub
    Public Overrides Sub DB_Load_Docs()
        If m_Cat_Loaded Then
            For Each cat As Integer In SuperList()
                ' The flag is overwritten on each pass, so it holds the result of the last
                ' category's load.
                m_Docs_Loaded = DBCat.LoadCatDoc(cat, Me, Core.DocAll)
            Next
        End If
    End Sub
    Public Overrides Sub DB_Load_DocVals()
        If m_Cat_Loaded Then
            For Each cat As Integer In SuperList()
                ' As with the documents, the flag holds only the last category's result.
                m_PropVals_Loaded = DBCat.LoadCatDocProps(cat, Me)
            Next
        End If
    End Sub
End Class
