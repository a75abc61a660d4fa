Imports Xunit
Imports BRIDAVEX.Base
Imports BRIDAVEX.Document
Imports AlleVia.Common.Streams

Public Class SuperCategoryTests
    Private Const CAT_ID As Integer = 7

    ''' <summary>
    ''' Builds a document in category CAT_ID with the given path and property values, added in the
    ''' order given.
    ''' </summary>
    Private Shared Function Doc(ByVal id As Integer, ByVal path As String, ByVal ParamArray vals As PropValTwin()) As DBDocument
        Dim d As New DBDocument
        d.ID = id
        d.ID_Cat = CAT_ID
        d.FilePath = path
        For Each v As PropValTwin In vals
            d.Properties.Add(v)
        Next
        Return d
    End Function

    ''' <summary>
    ''' The format defaults to STR_FULL; the first test passes STR_CUT for one value to see it shown
    ''' without a unit.
    ''' </summary>
    Private Shared Function Val(ByVal idProp As Integer, ByVal num As Double, ByVal text As String, ByVal cls As PROP_CLASS, Optional ByVal fmt As VAL_FORMAT = VAL_FORMAT.STR_FULL) As PropValTwin
        Return New PropValTwin(idProp, num, text, cls, fmt)
    End Function

    <Fact>
    Public Sub FillPutsEachPropertyInItsColumnWithUnits()
        Dim sc As New SuperCategory(New Category)
        sc.Properties.Add(New SMAPProperty(10, "g10", "Length", PROP_CLASS.NUMERIC_VECTOR, UNIT_CLASS.LENGTH, UNIT.MM, ""))
        sc.Properties.Add(New SMAPProperty(11, "g11", "Material", PROP_CLASS.STRING, UNIT_CLASS.TEXT, UNIT.None, ""))
        sc.Properties.Add(New SMAPProperty(12, "g12", "Pressure", PROP_CLASS.NUMERIC_INTERVAL, UNIT_CLASS.PRESSURE, UNIT.CustomUnit, "bar(g)"))
        sc.Properties.Add(New SMAPProperty(13, "g13", "Code", PROP_CLASS.NUMERIC_VECTOR, UNIT_CLASS.LENGTH, UNIT.MM, ""))
        ' The property definitions are registered in the cache under CAT_ID, the category id every
        ' Doc carries.
        DBCache.CatProp().Add(CAT_ID, sc.Properties)
        sc.Add(Doc(1, "/std/m6.par", Val(10, 25, "25", PROP_CLASS.NUMERIC_VECTOR), Val(11, 0, "Steel", PROP_CLASS.STRING),
                   Val(12, 3, "3", PROP_CLASS.NUMERIC_INTERVAL), Val(13, 4, "4x", PROP_CLASS.NUMERIC_VECTOR, VAL_FORMAT.STR_CUT)))
        sc.Add(Doc(2, "/std/m8.par", Val(10, 30, "30", PROP_CLASS.NUMERIC_VECTOR)))

        ' The table starts with the id_doc key, a visible flag and an extra "old" column; after
        ' Fill, "old" is gone and a set of columns per filtered property has been added.
        Dim t As New DataTable
        t.Columns.Add("id_doc", GetType(Integer))
        t.Columns.Add("visible", GetType(Boolean))
        t.Columns.Add("old", GetType(String))
        t.PrimaryKey = New DataColumn() {t.Columns("id_doc")}
        Dim pf As New PropertyIDList
        pf.Add(10) : pf.Add(11) : pf.Add(12) : pf.Add(13)
        Dim df As New DocAttribList
        df.Add(DOCATTRIB.PART_NAME)

        ' The filters ask for properties 10 to 13 and the part-name attribute; part name "m6" is
        ' taken from the file path "/std/m6.par".
        sc.Fill(t, pf, df, False, True, False, 0)

        Assert.False(t.Columns.Contains("old"))
        Assert.Equal(2, t.Rows.Count)
        Dim r1 As DataRow = t.Rows.Find(1)
        Assert.Equal("m6", r1("DOC_PART_NAME"))
        ' Each property gets a display column named by its id, holding number and unit text (25
        ' with MM gives "25 mm"), a SORT column holding the number and a NUM_ flag.
        Assert.Equal("25 mm", r1("10"))
        Assert.Equal(25.0, CDbl(r1("SORT10")))
        Assert.True(CBool(r1("NUM_10")))
        Assert.Equal("Steel", r1("11"))
        ' A custom unit is shown by its own text, so 3 with "bar(g)" gives "3 bar(g)"; an interval
        ' property's sort column is named "SORT@12", not "SORT12".
        Assert.Equal("3 bar(g)", r1("12"))
        Assert.Equal(3.0, CDbl(r1("SORT@12")))
        ' A cut value gets no unit; the cell keeps the separating space.
        Assert.Equal("4x ", r1("13"))
        ' Property 13 is a numeric vector, but its cut value is not flagged as numeric.
        Assert.False(CBool(r1("NUM_13")))
        ' A filtered property that the document lacks shows "-".
        Dim r2 As DataRow = t.Rows.Find(2)
        Assert.Equal("30 mm", r2("10"))
        Assert.Equal("-", r2("11"))
        ' Fill leaves the rows with no pending changes.
        Assert.Equal(DataRowState.Unchanged, r2.RowState)
    End Sub

    <Fact>
    Public Sub FillRemovingEmptyColumnsNumbersTheRowsInOrder()
        Dim sc As New SuperCategory(New Category)
        ' With UseViewIndex on, Fill adds a view_index column numbering the rows.
        sc.UseViewIndex = True
        sc.Properties.Add(New SMAPProperty(10, "g10", "Length", PROP_CLASS.NUMERIC_VECTOR, UNIT_CLASS.LENGTH, UNIT.MM, ""))
        sc.Properties.Add(New SMAPProperty(11, "g11", "Material", PROP_CLASS.STRING, UNIT_CLASS.TEXT, UNIT.None, ""))
        sc.Add(Doc(1, "/std/m6.par", Val(10, 25, "25", PROP_CLASS.NUMERIC_VECTOR)))
        sc.Add(Doc(2, "/std/m8.par", Val(10, 30, "30", PROP_CLASS.NUMERIC_VECTOR)))

        Dim t As New DataTable
        t.Columns.Add("id_doc", GetType(Integer))
        t.Columns.Add("visible", GetType(Boolean))
        t.PrimaryKey = New DataColumn() {t.Columns("id_doc")}
        Dim pf As New PropertyIDList
        pf.Add(10) : pf.Add(11)

        ' Unlike the first test, this call passes True as its third flag; the assertions below
        ' show property columns without any value removed.
        sc.Fill(t, pf, New DocAttribList, False, False, True, 0)

        ' No document has a material, so its column goes.
        Assert.True(t.Columns.Contains("10"))
        Assert.False(t.Columns.Contains("11"))
        ' The numbering counts from 0 in row order: m6 gets 0, m8 gets 1.
        Assert.Equal({0, 1}, t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("view_index"))))
    End Sub
End Class
