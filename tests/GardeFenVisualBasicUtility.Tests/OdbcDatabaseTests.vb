''' <summary>
''' A database reached through ODBC (unixODBC with the MariaDB driver "MariaDB Unicode"): a MariaDB
''' server of the test's own in a temporary folder, read by the language's database functions and
''' listed by DBUtility as the Design Configurator's database wizard calls it.
''' </summary>
Public Class OdbcDatabaseTests

    ''' <summary>The program's path, from PATH or the system folders; Nothing where it is missing.</summary>
    Friend Shared Function Program(ByVal name As String) As String
        Dim dirs As New List(Of String)(Environment.GetEnvironmentVariable("PATH").Split(IO.Path.PathSeparator))
        dirs.AddRange({"/usr/sbin", "/usr/local/sbin", "/usr/bin"})
        Return dirs.Select(Function(d) IO.Path.Combine(d, name)).FirstOrDefault(Function(p) IO.File.Exists(p))
    End Function

    <MariaDbFact>
    Public Sub AMariaDbTableIsReadByValDBAndListDBAndListedForTheDatabaseWizard()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "odbc-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim user As String = "--user=" & Environment.UserName
        Dim server As Process = Nothing
        Try
            Dim install As Process = Process.Start(New ProcessStartInfo(Program("mariadb-install-db"), "--no-defaults --datadir=" & dir & "/data " & user & " --auth-root-authentication-method=normal") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            install.StandardOutput.ReadToEnd()
            install.WaitForExit()
            Assert.Equal(0, install.ExitCode)
            server = Process.Start(New ProcessStartInfo(Program("mariadbd"), "--no-defaults --datadir=" & dir & "/data --socket=" & dir & "/sock --skip-networking --pid-file=" & dir & "/pid --log-error=" & dir & "/err.log " & user) With {.UseShellExecute = False})
            For i As Integer = 1 To 300
                If IO.File.Exists(dir & "/sock") OrElse server.HasExited Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Dim cs As String = "Driver={MariaDB Unicode};Server=localhost;Socket=" & dir & "/sock;Uid=root;Database=parts;"
            Using root As New Odbc.OdbcConnection(cs.Replace("Database=parts;", ""))
                root.Open()
                For Each sql As String In {"CREATE DATABASE parts", "CREATE TABLE parts.bolts (size VARCHAR(8) PRIMARY KEY, pitch DECIMAL(4,2))", "CREATE VIEW parts.sizes AS SELECT size FROM parts.bolts",
                                          "CREATE DATABASE suppliers", "CREATE TABLE suppliers.makers (name VARCHAR(20), city VARCHAR(20))", "INSERT INTO suppliers.makers VALUES ('O''Brien', 'Cork'), ('Smith', 'Leeds')"}
                    Call New Odbc.OdbcCommand(sql, root).ExecuteNonQuery()
                Next
                For Each row As Object() In {New Object() {"M6", 1D}, New Object() {"M8", 1.25D}, New Object() {"M10", 1.5D}}
                    Dim insert As New Odbc.OdbcCommand("INSERT INTO parts.bolts VALUES (?, ?)", root)
                    insert.Parameters.AddWithValue("size", row(0))
                    insert.Parameters.AddWithValue("pitch", row(1))
                    insert.ExecuteNonQuery()
                Next
            End Using

            ' The language's database functions.
            Dim sem As New FMSemanticEnv(), run As New FMRuntimeEnv()
            Assert.Equal("1.50", EL.EvalDirect("ValDB(""" & cs & """, ""SELECT MAX(pitch) FROM bolts"")", sem, run).ToString())
            Assert.Equal("LIST { ""M6"", ""M8"", ""M10"" }", EL.EvalDirect("ListDB(""" & cs & """, ""SELECT size FROM bolts ORDER BY pitch"")", sem, run).ToString())
            ' The template functions take their values as parameters: a quote in a value is part of the value, and the template's text stays as written.
            Assert.Equal("Cork", EL.EvalDirect("ValDBTpl(""" & cs & """, ""SELECT city FROM suppliers.makers WHERE name = '{1}'"", ""O'Brien"")", sem, run).ToString())
            Assert.Equal("LIST { ""M8"", ""M10"" }", EL.EvalDirect("ListDBTpl(""" & cs & """, ""SELECT size FROM bolts WHERE size LIKE '{1}%' AND pitch > {2} ORDER BY pitch"", ""M"", ""1"")", sem, run).ToString())
            Assert.Equal("M10", EL.EvalDirect("TableDBTpl(""" & cs & """, ""SELECT size, pitch FROM bolts WHERE size <> '{1}' ORDER BY pitch"", ""M8"")[1][0]", sem, run).ToString())

            ' The wizard: the tables, then the views, then the chosen table's columns and keys; its query names them without brackets.
            Dim useOdbc, useMsOra, useMsSql As Boolean
            Dim conn As IDbConnection = DBUtility.OpenDBConnection(cs, useOdbc, useMsOra, useMsSql)
            Assert.Equal({"bolts"}, DBUtility.GetDBTablesDataTable(conn, useOdbc, useMsOra, useMsSql).Rows.Cast(Of DataRow).Select(Function(r) r("TABLE_NAME").ToString()))
            Assert.Equal({"sizes"}, DBUtility.GetDBViewsDataTable(conn, useOdbc, useMsOra, useMsSql).Rows.Cast(Of DataRow).Select(Function(r) r("TABLE_NAME").ToString()))
            Dim keys As List(Of String) = Nothing
            Dim columns As DataTable = DBUtility.GetDBSchemaTableDataTable(conn, "bolts", useOdbc, useMsOra, useMsSql, keys)
            Assert.Equal({"size", "pitch"}, columns.Rows.Cast(Of DataRow).Select(Function(r) r("ColumnName").ToString()))
            Assert.Equal({"size"}, keys)
            Assert.True(DBUtility.IsSqlBracketsNotAllowedByConnString(cs))
            DBUtility.CloseDBConnection(conn)
        Finally
            If server IsNot Nothing AndAlso Not server.HasExited Then
                Process.Start("kill", server.Id.ToString()).WaitForExit()
                server.WaitForExit(60000)
            End If
            If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        End Try
    End Sub

End Class

''' <summary>A fact that needs mariadbd (Debian's mariadb-server, which .ci/run installs): skipped with a message where it is missing.</summary>
Public Class MariaDbFactAttribute
    Inherits FactAttribute

    Public Sub New()
        If OdbcDatabaseTests.Program("mariadbd") Is Nothing Then Skip = "mariadbd is missing: apt-get install mariadb-server unixodbc odbc-mariadb"
    End Sub
End Class
