Imports System.IO
Imports Xunit
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB
Imports BRIDAVEX.Base.DB.Executive
Imports BRIDAVEX.Document

Public Class SuperCategoryLoadTests
    <Fact>
    Public Sub DocumentsLoadedFromTheDatabaseCarryTheValuesOfTheirRows()
        ' Each run works in its own temporary folder, so the local database created there can't
        ' clash with another run's; the Finally block deletes the folder.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "sc_" & Guid.NewGuid().ToString("N"))
        ' The test changes the global database settings, so both are saved here and put back in
        ' Finally, before the folder is removed.
        Dim oldServer As String = Settings.DBServer, oldName As String = Settings.DBName
        Directory.CreateDirectory(dir)
        Try
            DBCreator.ConnectDB(dir, "sc", "", "", Nothing, Settings.eTargetPlatform.LOCAL, False)
            Settings.DBName = "sc"
            Using cn = Access.OpenProductDb()
                ' Two categories, 1 and 2, share the same aguid; each gets one document with id
                ' ten times its own (10, 20) and a value for property 5 ("1.8 steel", "2.8
                ' steel").
                For Each c As Integer In {1, 2}
                    Access.Command(cn, "INSERT INTO categories (id_cat, aguid, version) VALUES (@c, '{B}', 1)", "@c", c).ExecuteNonQuery()
                    Access.Command(cn, "INSERT INTO cats_prop (id_cat, id_prop, name, smaptyp, unitclass, unit) VALUES (@c, 5, 'Material', 0, 5, 0)", "@c", c).ExecuteNonQuery()
                    Access.Command(cn, "INSERT INTO documents (id_doc, filepath, id_cat) VALUES (@d, @f, @c)", "@d", c * 10, "@f", "/std/b" & c & ".par", "@c", c).ExecuteNonQuery()
                    Access.Command(cn, "INSERT INTO prop_vals (id_doc, id_prop, numval, strval, prop_format) VALUES (@d, 5, 0, @s, 0)", "@d", c * 10, "@s", c & ".8 steel").ExecuteNonQuery()
                Next
            End Using

            ' The super category is built from category 1 only, yet the count check below expects
            ' it to hold the documents of both categories.
            Dim sc As New SuperCategory(1)
            ' Documents are loaded first and their property values second; the value lookups below
            ' rely on both steps having run.
            sc.DB_Load_Docs()
            sc.DB_Load_DocVals()

            Assert.Equal(2, sc.Count)
            ' The indexer is given document ids (10 and 20), not positions.
            Assert.Equal("1.8 steel", sc(10).Properties(5).strVal)
            Assert.Equal("2.8 steel", sc(20).Properties(5).strVal)
        Finally
            Settings.DBServer = oldServer : Settings.DBName = oldName
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
