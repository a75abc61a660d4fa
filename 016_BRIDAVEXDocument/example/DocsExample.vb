Imports System.IO
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.DB
Imports BRIDAVEX.Base.DB.Executive
Imports BRIDAVEX.Document
Imports AlleVia.Common.Streams

''' <summary>
''' Makes a small product database in a folder (first argument, default a new temporary folder):
''' two categories of one GUID (hex bolts after ISO 4017 and DIN 933) with their property
''' definitions, documents and values. Then loads the SuperCategory of the category given as the
''' second argument (default 1) and prints each document with its property values.
''' </summary>
Module DocsExample
    ''' <summary>
    ''' Returns 0 after printing the documents, or 1 when the category loads no documents; with the
    ''' default data, catId 3 gives 1.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        ' With no arguments the folder is the temp path plus "bridavex-docs-" and the first 8 hex
        ' characters of a new GUID, so each run gets a new folder. CInt throws if the second
        ' argument is not a number.
        Dim folder As String = If(args.Length > 0, args(0), Path.Combine(Path.GetTempPath(), "bridavex-docs-" & Guid.NewGuid.ToString("N").Substring(0, 8)))
        Dim catId As Integer = If(args.Length > 1, CInt(args(1)), 1)
        ' The database is built before SuperCategory is created, so the loads below read the rows
        ' written by MakeDatabase.
        MakeDatabase(Path.GetFullPath(folder))
        Console.WriteLine("Product database: " & Access.ProductDbPath)

        ' Loads the documents first, then their property values. With the default data, category 1
        ' gives documents 101 and 102, and category 2 gives 201.
        Dim sc As New SuperCategory(catId)
        sc.DB_Load_Docs()
        sc.DB_Load_DocVals()
        If sc.Count = 0 Then
            Console.WriteLine("Category " & catId & ": nothing found.")
            Return 1
        End If
        Console.WriteLine("Category " & catId & " (" & sc.Specification & "): " & sc.Count & " documents of " & sc.SuperList().Count & " categories")

        ' Only id_doc, the primary key, and visible are declared here. The loop below reads a
        ' DOC_PART_NAME column and one column per property named by its ID, such as "10", so Fill
        ' must add those columns.
        Dim t As New DataTable
        t.Columns.Add("id_doc", GetType(Integer))
        t.Columns.Add("visible", GetType(Boolean))
        t.PrimaryKey = New DataColumn() {t.Columns("id_doc")}
        ' Asks for every property of the category and, from the document attributes, only the part
        ' name.
        Dim pf As New PropertyIDList
        For Each p As I_SMAPProperty In sc.Properties
            pf.Add(p.ID)
        Next
        Dim df As New DocAttribList
        df.Add(DOCATTRIB.PART_NAME)
        sc.Fill(t, pf, df, False, True, False, 0)
        For Each r As DataRow In t.Rows
            Dim line As String = "  " & CStr(r("id_doc")) & " " & CStr(r("DOC_PART_NAME")) & ":"
            For Each p As I_SMAPProperty In sc.Properties
                line &= "  " & p.Name & " = " & CStr(r(CStr(p.ID)))
            Next
            Console.WriteLine(line)
        Next
        Return 0
    End Function

    ''' <summary>Creates the database xse221_docs.sqlite in folder anew and writes its rows.</summary>
    Sub MakeDatabase(ByVal folder As String)
        ' CreateDirectory does nothing if the folder exists. Deleting an existing file makes the
        ' fixed ids below go into an empty database on every run.
        Directory.CreateDirectory(folder)
        Dim file As String = Access.DbFilePath(folder, Access.DB_PREFIX, "docs")
        If System.IO.File.Exists(file) Then System.IO.File.Delete(file)
        ' Settings.DBName gets the same name, "docs", that was used for the file path and for
        ' ConnectDB.
        DBCreator.ConnectDB(folder, "docs", "", "", Nothing, Settings.eTargetPlatform.LOCAL, False)
        Settings.DBName = "docs"
        Const catGuid As String = "{6d1f3c1e-4b7a-4c55-9d8e-2f0a7b1c9e01}"
        Using cn = Access.OpenProductDb()
            ' Each row holds the category id, specification and norm number. Both categories get
            ' the same aguid catGuid, with branch MACHINERY, scatalog 1 and version 1.
            For Each c As Object() In {New Object() {1, "Hex bolts ISO 4017", 4017}, New Object() {2, "Hex bolts DIN 933", 933}}
                Access.Command(cn, "INSERT INTO categories (id_cat, branch, specification, scatalog, id_norm, aguid, version) VALUES (@id, 'MACHINERY', @s, 1, @n, @g, 1)",
                               "@id", c(0), "@s", c(1), "@n", c(2), "@g", catGuid).ExecuteNonQuery()
                ' Each category gets the same three property ids: 10 Thread, 11 Length in mm, 12
                ' Material. The enum values are stored as Integers through CInt.
                For Each p As Object() In {New Object() {10, "Thread", PROP_CLASS.STRING, UNIT_CLASS.TEXT, UNIT.None},
                                           New Object() {11, "Length", PROP_CLASS.NUMERIC_VECTOR, UNIT_CLASS.LENGTH, UNIT.MM},
                                           New Object() {12, "Material", PROP_CLASS.STRING, UNIT_CLASS.TEXT, UNIT.None}}
                    Access.Command(cn, "INSERT INTO cats_prop (id_cat, id_prop, aguid, name, smaptyp, unitclass, unit, customunit) VALUES (@c, @p, '', @n, @t, @uc, @u, '')",
                                   "@c", c(0), "@p", p(0), "@n", p(1), "@t", CInt(p(2)), "@uc", CInt(p(3)), "@u", CInt(p(4))).ExecuteNonQuery()
                Next
            Next
            ' Each row holds the document id, category, part name, thread, length and material:
            ' 101 and 102 in category 1, 201 in category 2. The file path becomes, for example,
            ' "/std/M6x25.par".
            For Each d As Object() In {New Object() {101, 1, "M6x25", "M6", 25, "8.8 steel"},
                                       New Object() {102, 1, "M8x30", "M8", 30, "10.9 steel"},
                                       New Object() {201, 2, "M10x40", "M10", 40, "A2-70 stainless"}}
                Access.Command(cn, "INSERT INTO documents (id_doc, filepath, status, revision, version, id_cat, priority, aguid, partfile, filename) VALUES (@id, @f, 0, 0, 1, @c, 0, @g, @pn, @pn)",
                               "@id", d(0), "@f", "/std/" & CStr(d(2)) & ".par", "@c", d(1), "@g", System.Guid.NewGuid.ToString("B"), "@pn", d(2)).ExecuteNonQuery()
                ' Three values per document. Thread and material go in strval with numval 0;
                ' length goes in both, so for 101 it is numval 25 and strval "25".
                For Each v As Object() In {New Object() {10, 0, d(3)}, New Object() {11, d(4), CStr(d(4))}, New Object() {12, 0, d(5)}}
                    Access.Command(cn, "INSERT INTO prop_vals (id_doc, id_prop, numval, strval, prop_format) VALUES (@d, @p, @n, @s, 0)",
                                   "@d", d(0), "@p", v(0), "@n", v(1), "@s", v(2)).ExecuteNonQuery()
                Next
            Next
        End Using
    End Sub
End Module
