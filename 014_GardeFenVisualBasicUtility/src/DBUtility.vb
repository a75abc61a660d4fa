Imports System.Data.OleDb
Imports System.IO
Imports System.Data.OracleClient
Imports Microsoft.Win32
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports System.Globalization

''' <summary>
''' Shared helpers only; nothing here keeps connection state, so callers carry the connection and
''' the provider flags returned by OpenDBConnection from call to call.
''' </summary>
Public Class DBUtility

#Region "        Query Composer"
    ''' <summary>
    ''' Compose a SIMPLE [SELECT * from WHERE] SQL query based only on table name
    ''' and a single Where parameter (FieldName just allow an equality search (=)
    ''' E.g.: SELECT * FROM [TableName] WHERE [FieldName] = FieldValue
    ''' </summary>
    ''' <param name="connString">DB connection string</param>
    ''' <param name="tableName">original DB table name</param>
    ''' <param name="fieldName"></param>
    ''' <param name="fieldValue"></param>
    ''' <param name="fieldType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ComposeSimpleSelectQuery(ByVal connString As String, _
                                              ByVal tableName As String, _
                                              ByVal fieldName As String, _
                                              ByVal fieldValue As String, _
                                              ByVal fieldType As String) As String
        ' Any failure below returns an empty string instead of throwing. That includes a Nothing
        ' argument, a malformed number or boolean, and a count mismatch. Callers must treat "" as
        ' "no query could be built".
        Try
10:
            Dim tmpString As String = ""

            'Check if conn STRING wants SQL without brackets
            If IsSqlBracketsNotAllowedByConnString(connString) Then
                ' Oracle and AS400 reject square brackets, so the identifier is wrapped in double
                ' quotes. In Oracle a quoted identifier is also matched case-sensitively.
                tmpString = "SELECT * FROM " & Chr(34) & tableName & Chr(34)
            Else
                tmpString = "SELECT * FROM [" & tableName & "]"
            End If

            'Retrieve sort of operator to use for SQL "Where" filtering (eg: =, <>, >, >=, LIKE ...)
            Dim oper As String = "="
            ' The operator defaults to "=" and is overridden only when the connection string
            ' carries an (OPERATOR=...) tag. The same operator applies to every field in the list.
            VBNetUtility.DecodeTagInString(connString, "(OPERATOR=", oper)

20:
            ' Trimming first means a name or value of only spaces counts as empty and adds no
            ' filter.
            fieldName = fieldName.Trim
            fieldValue = fieldValue.Trim
            Dim firstFilter As Boolean = True
            If fieldName <> "" Then
                If fieldValue <> "" Then
                    'Expand the list of key/values to build FILTER WHERE clauses
30:
                    ' Names, values and types are parallel comma-separated lists. A value that
                    ' itself contains a comma is split as well, which changes the count.
                    Dim fieldNameList() As String = fieldName.Split(",")
                    Dim fieldValueList() As String = fieldValue.Split(",")
                    Dim fieldTypeList As New List(Of String)(fieldType.Split(","))
                    If (fieldNameList.Length <> fieldValueList.Length) Then
                        ' Names and values must pair one to one. For example, "A,B" with "1" gives
                        ' no query at all rather than a partial filter.
                        Return String.Empty
                    End If
                    ' A short type list is padded by repeating its last entry. For example, names
                    ' "A,B,C" with types "integer" become integer, integer, integer. An empty type
                    ' string still splits into one "" entry, so all fields are then quoted as
                    ' text.
                    While (fieldTypeList.Count < fieldNameList.Length)
                        fieldTypeList.Add(fieldTypeList(fieldTypeList.Count - 1))
                    End While
                    Dim fieldTypeListArray() As String = fieldTypeList.ToArray

                    'Mandatory filters to find linked table row
                    tmpString &= " WHERE "
                    ' Marks that WHERE has been written, so the custom tags below append with
                    ' AND/OR instead of starting a second WHERE.
                    firstFilter = False
40:
                    ' Field filters are joined only with AND. Each one is built by getWhereClause
                    ' with the same connection string and operator.
                    For i As Integer = 0 To (fieldNameList.Length - 1)
                        tmpString &= getWhereClause(connString, fieldNameList(i).Trim, fieldValueList(i).Trim, fieldTypeListArray(i).Trim, oper)
                        If (i < (fieldNameList.Length - 1)) Then
                            tmpString &= " AND "
                        End If
                    Next i
                End If
            End If

            'Add a custom WHERE filter condition if specified in connection string
            Dim WHERE_CND As String = ""
            ' The (WHERE=...) tag text is appended verbatim, after the field filters.
            If VBNetUtility.DecodeTagInString(connString, "(WHERE=", WHERE_CND) Then
                If (firstFilter) Then 'Starts with a WHERE keyword
                    tmpString &= " WHERE " & WHERE_CND
                    firstFilter = False
                Else 'Add a new AND condition
                    tmpString &= " AND " & WHERE_CND
                End If
            End If

            'Add a custom OR WHERE filter condition if specified in connection string
            Dim WHEREOR_CND As String = ""
            ' The (ORWHERE=...) text is appended after any AND conditions. Because SQL binds AND
            ' tighter than OR, it becomes an alternative to the whole earlier filter, not just the
            ' last condition.
            If VBNetUtility.DecodeTagInString(connString, "(ORWHERE=", WHEREOR_CND) Then
                If (firstFilter) Then 'Starts with a WHERE keyword
                    tmpString &= " WHERE " & WHEREOR_CND
                    firstFilter = False
                Else 'Add a new OR condition
                    tmpString &= " OR " & WHEREOR_CND
                End If
            End If

            'Add a custom ORDER BY condition if specified in connection string
            Dim ORDERBY_CND As String = ""
            ' ORDER BY must stay last, after every WHERE, AND and OR piece has been appended.
            If VBNetUtility.DecodeTagInString(connString, "(ORDERBY=", ORDERBY_CND) Then
                tmpString &= " ORDER BY " & ORDERBY_CND
            End If

            Return tmpString

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Create a filtering WHERE clause for an SQL query fromtable fieldName backward compatibility with keys
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getWhereClause(ByVal connString As String, ByVal name As String, ByVal value As String, ByVal type As String, ByVal oper As String) As String
        Dim whereParm As String = String.Empty
        Dim allowNull As Boolean

        'Backward Compatibility
        If name.StartsWith("*") Then
            ' A leading "*" on the field name also lets the row match an empty value: 0 for
            ' numbers, '' for text, or NULL. The "*" is stripped before the name is used.
            allowNull = True
            name = name.Substring(1)
        End If

        Dim sChrIn As String = "["
        Dim sChrOut As String = "]"

        'Check if conn STRING wants SQL without brackets
        If IsSqlBracketsNotAllowedByConnString(connString) = True Then
            ' Uses the same quoting rule as the FROM clause, so the table and column identifiers
            ' stay consistent.
            sChrIn = Chr(34)
            sChrOut = Chr(34)
        End If

        ' Guards against an empty operator tag, which would otherwise yield "col  value".
        If oper = "" Then oper = "="

        Select Case type
            Case "integer"
                ' The value is checked as an integer in invariant culture. For example, "12"
                ' passes and "1.5" or "abc" throws a FormatException, which the caller turns into
                ' an empty query.
                whereParm &= sChrIn & name & sChrOut & " " & oper & " " & ToSqlNumber(value, NumberStyles.Integer)
                ' The relaxed form is parenthesised so it stays a single term when joined with AND
                ' to other fields.
                If allowNull Then whereParm = "(" & whereParm & " OR " & sChrIn & name & sChrOut & " = 0" & " OR " & sChrIn & name & sChrOut & " IS NULL" & ")"

            Case "double"
                ' A decimal comma becomes a dot before validation, e.g. "3,5" becomes "3.5". In
                ' practice the caller has already split values on commas, so this only matters
                ' when getWhereClause is called with an unsplit value.
                whereParm &= sChrIn & name & sChrOut & " " & oper & " " & ToSqlNumber(value.Replace(",", "."), NumberStyles.Float)
                If allowNull Then whereParm = "(" & whereParm & " OR " & sChrIn & name & sChrOut & " = 0" & " OR " & sChrIn & name & sChrOut & " IS NULL" & ")"

            Case "boolean"
                ' Boolean.Parse accepts only "True" or "False", in any letter case, and throws on
                ' anything else such as "1" or "yes". The value is written as the literal 1 or 0.
                If Boolean.Parse(value) Then
                    whereParm &= sChrIn & name & sChrOut & " " & oper & " " & "1"
                Else
                    whereParm &= sChrIn & name & sChrOut & " " & oper & " " & "0"
                End If
                If allowNull Then whereParm = "(" & whereParm & " OR " & sChrIn & name & sChrOut & " IS NULL" & ")"

            Case "date"
                If value = "" Then
                    whereParm &= sChrIn & name & sChrOut & " IS NULL"
                Else
                    whereParm &= sChrIn & name & sChrOut & " " & oper & " " & DateToSQLString(connString, Date.Parse(value))
                End If
                If allowNull Then whereParm = "(" & whereParm & " OR " & sChrIn & name & sChrOut & " IS NULL" & ")"

            Case Else
                ' Any other or unknown type is treated as text and quoted with single quotes after
                ' StrSQL processing.
                whereParm &= sChrIn & name & sChrOut & " " & oper & " " & "'" & VBNetUtility.StringUtil.StrSQL(value, False) & "'"
                If allowNull Then whereParm = "(" & whereParm & " OR " & sChrIn & name & sChrOut & " = ''" & " OR " & sChrIn & name & sChrOut & " IS NULL" & ")"
        End Select

        Return whereParm
    End Function

    ''' <summary>
    ''' Return the given text as an SQL numeric literal, only if it is a finite number
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal value As String, ByVal styles As NumberStyles) As String
        Dim number As Double
        ' Double.TryParse with a Float style accepts the invariant "NaN" and "Infinity" symbols,
        ' so these are rejected explicitly. Integer style allows only a leading sign and
        ' surrounding spaces.
        If Not Double.TryParse(value, styles, CultureInfo.InvariantCulture, number) OrElse Double.IsNaN(number) OrElse Double.IsInfinity(number) Then
            Throw New FormatException("Not a numeric value: " & value)
        End If
        ' The original text is returned, only trimmed, rather than a reformatted number. For
        ' example, "007" is emitted as 007 and " 5 " as 5.
        Return value.Trim
    End Function

#End Region

    ''' <summary>
    ''' Convert an IT date in SQL format
    ''' </summary>
    ''' <param name="oDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DateToSQLString(ByVal connString As String, ByVal oDate As Date) As String
        Try
20:
            ' In OLE Automation dates the integer part counts days and the fraction is the time of
            ' day. A whole number therefore means exactly midnight, e.g. 12:00 adds 0.5. Midnight
            ' is written as a date-only literal.
            Dim oledbDate As Double = oDate.ToOADate
            If oDate = Nothing Or IsDBNull(oDate) Then
                Return "NULL"
            ElseIf DBUtility.IsOracleConnString(connString) Then
                'Actually is the SQL string is returned from ORA-MSDAORA OleDB, application crashes for a non compatible SQL string
                If oledbDate = Math.Truncate(oledbDate) Then
                    'Just a date without a time
30:
                    ' Oracle gets an explicit TO_DATE with its format mask, so the literal does
                    ' not depend on the session's NLS date settings. Day and month are not
                    ' zero-padded here.
                    Return "TO_DATE('" & oDate.Day & "-" & oDate.Month & "-" & oDate.Year & "', 'DD-MM-YYYY')"
                Else
                    'A date with a time
40:
                    Return "TO_DATE('" & oDate.Day & "-" & oDate.Month & "-" & oDate.Year & " " & oDate.Hour & ":" & oDate.Minute & ":" & oDate.Second & "', 'DD-MM-YYYY HH24:MI:SS')"
                End If
            ElseIf DBUtility.IsAccessConnString(connString) Then
                If oledbDate = Math.Truncate(oledbDate) Then
                    'Just a date without a time
100:
                    ' Access takes dates between # marks. The ":" in the time format is escaped
                    ' because in .NET format strings an unescaped ":" is replaced by the culture's
                    ' time separator.
                    Return "#" & Format(oDate, "yyyy\-MM\-dd") & "#"
                Else
                    'A date with a time
110:
                    Return "#" & Format(oDate, "yyyy\-MM\-dd HH\:mm\:ss") & "#"
                End If
            Else
                If oledbDate = Math.Truncate(oledbDate) Then
                    'Just a date without a time
200:
                    ' Any other provider gets the unseparated yyyyMMdd form, which SQL Server
                    ' reads the same way under any language or DATEFORMAT setting.
                    Return "'" & Format(oDate, "yyyyMMdd") & "'"
                Else
                    'A date with a time
210:
                    Return "'" & Format(oDate, "yyyyMMdd HH\:mm\:ss") & "'"
                End If
            End If

        Catch ex As Exception
            ' The original exception is not attached, so the caller only sees this message.
            Throw New Exception("Cannot convert Date to SQL value")
        End Try
    End Function

    ''' <summary>
    ''' Evaluate the type of a DB connection string and set the corresponding flags
    ''' </summary>
    ''' <param name="UseMsSql">Evaluating flags</param>
    ''' <remarks></remarks>
    Public Shared Sub GetConnectionStringTypeFlags(ByVal connstr As String, ByRef UseMsOra As Boolean, ByRef UseMsSql As Boolean, ByRef UseOdbc As Boolean, ByRef UseOleDb As Boolean)
        'Flags check
        UseMsOra = False
        UseMsSql = False
        UseOdbc = False
        UseOleDb = False
        ' Exactly one flag ends up True. Explicit (USE...) tags take precedence over content
        ' detection. The content checks run in the order OleDb, ODBC, Oracle, SQL Server, Access
        ' file, Provider=, so a string containing "OleDb" is classed OleDb even if it also names
        ' Oracle. A string for the Microsoft OLE DB provider for Oracle (MSDAORA) is classed OleDb
        ' by its Provider=, since the Oracle client takes no Provider keyword.
        If VBNetUtility.IsTagInString(connstr, "(USEMSORA)") Then
            UseMsOra = True
        ElseIf VBNetUtility.IsTagInString(connstr, "(USEMSSQL)") Then
            UseMsSql = True
        ElseIf VBNetUtility.IsTagInString(connstr, "(USEODBC)") Then
            UseOdbc = True
        ElseIf VBNetUtility.IsTagInString(connstr, "(USEOLEDB)") Then
            UseOleDb = True

            'Explicit connection string detection
        ElseIf DBUtility.IsOleDbConnectionString(connstr) Then
            UseOleDb = True
        ElseIf DBUtility.IsOdbcConnectionString(connstr) Then
            UseOdbc = True
        ElseIf DBUtility.IsOracleConnString(connstr) AndAlso Not DBUtility.IsOracleMSConnString(connstr) Then
            UseMsOra = True
        ElseIf DBUtility.IsSqlServerConnString(connstr) Then
            UseMsSql = True
        ElseIf DBUtility.IsAccessFileConnString(connstr) Then 'MDB file .MDB file
            UseOleDb = True
        ElseIf VBNetUtility.IsTagInString(connstr, "Provider=") Then
            UseOleDb = True

            'Default evaluation = Microsoft SQL client (so UseMsSql = True)
            '- OleDb only for .MDB database files and OLEDB specific connecting directives (PROVIDER=ACEOLEDB)
            '- Odbc only when NOT an .MDB database file and there is specific ODBC error (Provider exists and give error)
        Else
            ' With no recognisable marker the string is assumed to be for SqlClient.
            UseMsSql = True
        End If
    End Sub

    ''' <summary>
    ''' Clear extra-string meta-properties added to connectionString
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <remarks></remarks>
    Public Shared Sub ClearExtraDbTags(ByRef connString As String)
        ' Removes only the four provider-selection tags. (OPERATOR=), (WHERE=), (ORWHERE=) and
        ' (ORDERBY=) are left in place. Run this only after GetConnectionStringTypeFlags, since
        ' those tags drive the detection.
        If connString = "" Then Exit Sub
        connString = VBNetUtility.RemoveTagInString(connString, "(USEMSORA)")
        connString = VBNetUtility.RemoveTagInString(connString, "(USEMSSQL)")
        connString = VBNetUtility.RemoveTagInString(connString, "(USEODBC)")
        connString = VBNetUtility.RemoveTagInString(connString, "(USEOLEDB)")
    End Sub

#Region "        DB Connection types"
    ''' <summary>
    ''' Return TRUE if a MySql connection string
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsMySqlConnString(ByVal conn As String) As Boolean
        'Example...
        'Driver={MySQL ODBC 3.51 Driver};Server=myServerAddress;Port=3306;Database=myDataBase;Uid=myUsername;Pwd=myPassword;
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "mysql") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return TRUE if a ORACLE connection string
    ''' </summary>
    ''' <param name="conn">the connection string</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsOracleConnString(ByVal conn As String) As Boolean
        'Example...
        'Provider=MSDAORA; Data Source=myOracleDb.world; [User ID=myUser; Password=]<--- NOT SUGGESTED
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "msdaora") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "oraoledb") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "oracle") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return TRUE only for Microsoft OLEDB for Oracle 
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function IsOracleMSConnString(ByVal conn As String) As Boolean
        'Example...
        'Provider=MSDAORA; Data Source=myOracleDb.world; [User ID=myUser; Password=]<--- NOT SUGGESTED
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "msdaora") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return TRUE if an AS400 connection string
    ''' </summary>
    ''' <param name="conn">the connection string</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsAS400ConnString(ByVal conn As String) As Boolean
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "Client Access") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "IBMDA400") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "iSeries Access") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return TRUE if a SQL-Server connection string
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Suggested connection string
    ''' => Data Source=PC-DEVELOP\SQLEXPRESS;Initial Catalog=northwind;Integrated Security=True 
    ''' => Provider=sqloledb;Data Source=PC-DEVELOP\SQLEXPRESS;Initial Catalog=northwind;Integrated Security=False; UID=SA; PWD=sa
    ''' </remarks>
    Public Shared Function IsSqlServerConnString(ByVal conn As String) As Boolean
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "sqlcn") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "sqlserver") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "sqlexpress") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "sqloledb") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return TRUE if a OleDB connection string
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsOleDbConnString(ByVal conn As String) As Boolean
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "Provider=") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "OleDb") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return TRUE if a Microsoft Access file connection string (.MDB)
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsAccessConnString(ByVal conn As String) As Boolean
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "Jet.OLEDB") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "ACE.OLEDB") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, ".mdb") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, ".accdb") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, "access") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return TRUE if a MS-Access file connection string (.MDB)
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsAccessFileConnString(ByVal conn As String) As Boolean
        If conn Is Nothing Then
            Return False
        ElseIf conn = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "Jet.OLEDB") Then
            ' An explicit Jet/ACE provider means a complete connection string, not a bare file
            ' path, even when it mentions .mdb or .accdb.
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, "ACE.OLEDB") Then
            Return False
        ElseIf VBNetUtility.IsTagInString(conn, ".mdb") Then
            Return True
        ElseIf VBNetUtility.IsTagInString(conn, ".accdb") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Transform a .MDB/.ACCDB file path (if it is the connect target), into complete connection string 
    ''' </summary>
    ''' <param name="fileName">the file path</param>
    ''' <returns>a correct connessionString or empty if cannot convert to a file path</returns>
    ''' <remarks></remarks>
    Public Shared Function File2AccessConnectionString(ByVal fileName As String, ByVal readOnlyMode As Boolean) As String
        ' Nothing also compares equal to "" in Visual Basic, so a Nothing path returns "" as well.
        If fileName = "" Then Return "" 'Cannot convert an empty file path
10:
        If VBNetUtility.IsTagInString(fileName, "OLEDB.") Then
            ' Input that already looks like a connection string is returned unchanged, so this
            ' function can be applied to either form.
            Return fileName
        ElseIf VBNetUtility.IsTagInString(fileName, "Provider=") Then
            Return fileName
        ElseIf VBNetUtility.IsTagInString(fileName, "Data Source=") Then
            Return fileName
        ElseIf VBNetUtility.IsTagInString(fileName, "Driver=") Then
            Return fileName
        ElseIf VBNetUtility.IsTagInString(fileName, "Server=") Then
            Return fileName
        ElseIf VBNetUtility.IsTagInString(fileName, "Host=") Then
            Return fileName
        Else
            'Check that is an existing file
            If VBNetUtility.FileExist(fileName) = False Then
                ' Only a bare path reaches this point, and it must name an existing file.
                Throw New Exception("MS Access database file not found: (" & fileName & ")")
            End If

            'Create an optimal connection string
            Try
                ' The Jet 4.0 provider is 32-bit only and cannot open .accdb files, so ACE 12.0 is
                ' chosen for 64-bit processes or for .accdb files.
                If (SysUtility.IsRunning64bit) OrElse (VBNetUtility.File2Ext(fileName, True) = "accdb") Then
                    'Is a ACCDB file or a 64 bit platform
20:
                    fileName = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & fileName & ";"
                Else
30:
                    fileName = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";"
                End If

                'Add R/O flag if file is to be used in read only mode
                If readOnlyMode Then
                    ' IsReadOnlyConnectionString recognises this Mode=Read keyword.
                    fileName &= "Mode=Read;"
                End If
                Return fileName
            Catch ex As Exception
                Throw New Exception("Cannot create MS Access connection string: " & fileName & " ReadOnly: " & VBNetUtility.CSafeStr(readOnlyMode), ex)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Return TRUE if a valid DB connection string (DSN, Driver or whatever)
    ''' Cannot check using the file name as both CSV (ODBC) and XLS (OleDB) are files...
    ''' - So check for Tags
    ''' - Or use the Content evaluation
    ''' </summary>
    ''' <param name="connString">string to be checked if it is a DB connection string</param>
    ''' <returns>TRUE only if A PARAM DB connection string</returns>
    ''' <remarks></remarks>
    Public Shared Function IsConnectionString(ByVal connString As String) As Boolean
        Try
            ' This is a tag presence check only. A string is classed as a connection string
            ' without being parsed or validated.
            If VBNetUtility.IsTagInString(connString, "OLEDB.") Then
                Return True
            ElseIf VBNetUtility.IsTagInString(connString, "Provider=") Then
                Return True
            ElseIf VBNetUtility.IsTagInString(connString, "Data Source=") Then
                Return True
            ElseIf VBNetUtility.IsTagInString(connString, "Driver=") Then
                'Connecting to DB using an ODBC DSN-less connectionstring
                Return True
            ElseIf VBNetUtility.IsTagInString(connString, "Server=") Then
                Return True
            ElseIf VBNetUtility.IsTagInString(connString, "Host=") Then
                Return True
            ElseIf VBNetUtility.IsTagInString(connString, "DSN=") Then
                Return True
            ElseIf VBNetUtility.IsTagInString(connString, "FILEDSN=") Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The original exception is not attached to this one.
            Throw New Exception("Cannot parse connection string.")
        End Try
    End Function

    ''' <summary>
    ''' Return TRUE if connection string is for an ODBC connection
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <remarks></remarks>
    Public Shared Function IsOdbcConnectionString(ByVal connString As String) As Boolean
        ' Matches only when the string starts with Driver=, DSN= or FILEDSN=, ignoring case. A
        ' Nothing string equals "" in Visual Basic and returns False. Any string that matches none
        ' of the prefixes also returns False, the default for a Boolean function.
        If connString = "" Then
            Return False
        ElseIf connString.StartsWith("Driver=", StringComparison.OrdinalIgnoreCase) Then
            'Connecting to DB using an ODBC DSN-less connectionstring
            Return True
        ElseIf connString.StartsWith("DSN=", StringComparison.OrdinalIgnoreCase) Then
            Return True
        ElseIf connString.StartsWith("FILEDSN=", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
    End Function


    ''' <summary>
    ''' Return TRUE if connection string is for an OledDb connection
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <remarks></remarks>
    Public Shared Function IsOleDbConnectionString(ByVal connString As String) As Boolean
        ' Any string containing "OleDb" counts. A Nothing string, or one without the tag, returns
        ' False.
        If connString = "" Then
            Return False
        ElseIf VBNetUtility.IsTagInString(connString, "OleDb") Then
            Return True
        End If
    End Function


#End Region

#Region "        DB Connection Parameters"
    ''' <summary>
    ''' Define DB connection types
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CONN_STRING_TYPE
        ''' <summary>
        ''' Result of GetConnectionStringType. ACCESS_FILE means a bare .mdb/.accdb path rather than
        ''' a full connection string.
        ''' </summary>
        UNKNOWN
        ACCESS_FILE
        ACCESS_JET
        SQLSERVER
        MYSQL
        ORACLE_CLIENT
        ORACLE_MICROSOFT
        AS400
        Odbc
    End Enum

    ''' <summary>
    ''' Define some DB connection string parameters
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CONN_STRING_PARAM
        ''' <summary>
        ''' Each member maps to one connection-string keyword in GetConnectionStringParam.
        ''' </summary>
        DATA_SOURCE
        INITIAL_CATALOG
        USER_ID
        PASSWORD
        MODE
    End Enum

    ''' <summary>
    ''' Return the type of DB connection of a connection string
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetConnectionStringType(ByVal connString As String) As CONN_STRING_TYPE
        ' The file-path check must come first, because a bare path fails IsConnectionString and
        ' would otherwise be reported as UNKNOWN. After that, the first matching test wins, so the
        ' order of the checks below decides the type.
        If IsAccessFileConnString(connString) Then
            Return CONN_STRING_TYPE.ACCESS_FILE
        ElseIf Not IsConnectionString(connString) Then
            Return CONN_STRING_TYPE.UNKNOWN
        ElseIf IsAccessConnString(connString) Then
            Return CONN_STRING_TYPE.ACCESS_JET
        ElseIf IsSqlServerConnString(connString) Then
            Return CONN_STRING_TYPE.SQLSERVER
        ElseIf IsMySqlConnString(connString) Then
            Return CONN_STRING_TYPE.MYSQL
        ElseIf IsOracleConnString(connString) Then
            ' IsOracleConnString also matches the MSDAORA provider, so the narrower Microsoft
            ' check separates the two Oracle types.
            If IsOracleMSConnString(connString) Then
                Return CONN_STRING_TYPE.ORACLE_MICROSOFT
            Else
                Return CONN_STRING_TYPE.ORACLE_CLIENT
            End If
        ElseIf IsAS400ConnString(connString) Then
            Return CONN_STRING_TYPE.AS400
        ElseIf IsOdbcConnectionString(connString) Then
            Return CONN_STRING_TYPE.Odbc
        Else
            Return CONN_STRING_TYPE.UNKNOWN
        End If
    End Function

    ''' <summary>
    ''' Return the value of a known parameter of a connection string
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <param name="Param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetConnectionStringParam(ByVal connString As String, ByVal Param As CONN_STRING_PARAM) As String
        Select Case Param
            Case CONN_STRING_PARAM.DATA_SOURCE
                Return GetConnectionStringParam(connString, "Data Source")
            Case CONN_STRING_PARAM.INITIAL_CATALOG
                Return GetConnectionStringParam(connString, "Initial Catalog")
            Case CONN_STRING_PARAM.USER_ID
                Return GetConnectionStringParam(connString, "User ID")
            Case CONN_STRING_PARAM.PASSWORD
                Return GetConnectionStringParam(connString, "Password")
            Case CONN_STRING_PARAM.MODE
                Return GetConnectionStringParam(connString, "Mode")
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Return the value of a named parameter of a connection string
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <param name="Param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetConnectionStringParam(ByVal connString As String, ByVal Param As String) As String
        Return VBNetUtility.ExtractStrPropertyValue(connString, Param, ";)")
    End Function

    ''' <summary>
    ''' Return TRUE if the connection string opens the DB in read only mode
    ''' </summary>
    ''' <param name="connString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsReadOnlyConnectionString(ByVal connString As String) As Boolean
        ' Only a Mode value of "read", in any letter case, counts as read-only. Values such as
        ' "Read Write" or "Share Deny Write" return False.
        Dim mode As String = GetConnectionStringParam(connString, CONN_STRING_PARAM.MODE)
        If mode = "" Then
            Return False
        Else
            Select Case mode.ToLowerInvariant
                Case "read"
                    Return True
            End Select
            Return False
        End If
    End Function


    ''' <summary>
    ''' Return TRUE if connection is for a DB that do not allow Query in the form: SELECT * FROM [TABLENAME]
    ''' Typical Oracle and DB2 from AS400
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsSqlBracketsNotAllowedByConnString(ByVal conn As String) As Boolean
        ' Used both by the query composer and by getWhereClause to choose between double quotes
        ' and square brackets.
        If DBUtility.IsOracleConnString(conn) = True Then
            Return True
        ElseIf DBUtility.IsAS400ConnString(conn) = True Then
            Return True
        ElseIf DBUtility.IsMySqlConnString(conn) OrElse VBNetUtility.IsTagInString(conn, "mariadb") Then
            ' MySQL and MariaDB take no square brackets either
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "        Open/Close Database Connection"
    ''' <summary>
    ''' Open a connection to DB, and if success, return it
    ''' </summary>
    ''' <param name="connString">DB connectionstring</param>
    ''' <param name="OutUseMsSql">return flag indicating type of connection</param>
    ''' <remarks>return Nothing on failure</remarks>
    Public Shared Function OpenDBConnection(ByVal connString As String, _
                                            ByRef OutUseOdbc As Boolean, _
                                            ByRef OutUseMsOra As Boolean, _
                                            ByRef OutUseMsSql As Boolean) As IDbConnection
        Try
            Dim UseMsOra, UseMsSql, UseOleDb, UseOdbc As Boolean
            ' The flags must be read before ClearExtraDbTags strips the (USE...) tags they depend
            ' on.
            GetConnectionStringTypeFlags(connString, UseMsOra, UseMsSql, UseOdbc, UseOleDb)
            ClearExtraDbTags(connString)
            ' No OleDb flag is returned. Callers treat all three flags False as OleDb, which is
            ' the Else branch in every helper below.
            OutUseOdbc = UseOdbc
            OutUseMsOra = UseMsOra
            OutUseMsSql = UseMsSql

            'Open running connection
            Dim dbConn As IDbConnection
            If UseOdbc Then                     'Database is an ODBC connection
                dbConn = New Odbc.OdbcConnection(connString)
            ElseIf UseMsOra Then                'Database is an ORACLE connection
                dbConn = New OracleClient.OracleConnection(connString)
            ElseIf UseMsSql Then                'Database is an MS-SQL connection
                dbConn = New SqlClient.SqlConnection(connString)
            Else                                'Database is an OLEDB connection
                dbConn = New OleDb.OleDbConnection(connString)
            End If
50:
            ' Any failure here or above shows a message box and returns Nothing, so the caller
            ' must check for Nothing before using the connection.
            dbConn.Open()

            Return dbConn

        Catch ex As OleDb.OleDbException
            MessageBox.Show("Cannot connect to OLEDB database: (" & ex.ErrorCode & ") " & ex.Message, "Error connecting to DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        Catch ex As Odbc.OdbcException
            MessageBox.Show("Cannot connect to ODBC database: (" & ex.ErrorCode & ") " & ex.Message, "Error connecting to DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        Catch ex As SqlClient.SqlException
            MessageBox.Show("Cannot connect to SQL database: (" & ex.ErrorCode & ") " & ex.Message, "Error connecting to DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        Catch ex As Data.OracleClient.OracleException
            MessageBox.Show("Cannot connect to ORACLE database: (" & ex.ErrorCode & ") " & ex.Message, "Error connecting to DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        Catch ex As Exception
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error connecting to DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Close an IDbConnection connection
    ''' </summary>
    ''' <param name="dbConn"></param>
    ''' <remarks></remarks>
    Public Shared Sub CloseDBConnection(ByRef dbConn As IDbConnection)
        ' The connection is passed ByRef so the caller's variable is cleared. If Close throws, the
        ' error is swallowed and the reference is left as it was.
        Try
            'Check if the connection is already Nothing
            If dbConn Is Nothing Then
                Exit Sub
            End If
10:
            'Close the connection
            dbConn.Close()
20:
            'Set to Nothing the connection object
            dbConn = Nothing
        Catch ex As Exception
            '---nothing to do---
        End Try
    End Sub

#End Region

#Region "        Read DB tables"
    ''' <summary>
    ''' Return a collection of DB table names of a specific connessionString
    ''' </summary>
    ''' <param name="dbConn">the open connection</param>
    ''' <returns>A datatable with the name of the table</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBTablesDataTable(ByVal dbConn As IDbConnection, ByVal UseOdbc As Boolean, ByVal UseMsOra As Boolean, ByVal UseMsSql As Boolean) As DataTable
        Try
            'Create Datatable listing tables
            If UseOdbc Then                 'Try to read specific ODBC TABLES
                ' Each cast requires the connection type that matches the flags returned by
                ' OpenDBConnection. An InvalidCastException is not caught here and reaches the
                ' caller.
                Try
                    Return CType(dbConn, Odbc.OdbcConnection).GetSchema("tables")
                Catch ex As ArgumentNullException
                    Return GetOdbcInformationSchemaTables(CType(dbConn, Odbc.OdbcConnection), "BASE TABLE")
                End Try
            ElseIf UseMsOra Then            'Try to read specific ORACLE TABLES
                Return CType(dbConn, OracleClient.OracleConnection).GetSchema("tables")
            ElseIf UseMsSql Then            'Try to read specific SQL-SERVER TABLES
                ' The fourth restriction is TABLE_TYPE: the views are listed by GetDBViewsDataTable.
                Return CType(dbConn, SqlClient.SqlConnection).GetSchema("tables", New String() {Nothing, Nothing, Nothing, "BASE TABLE"})
            Else                            'Try to read generic OLEDB TABLES
                ' The fourth restriction is TABLE_TYPE, so views and system tables are excluded
                ' from the result.
                Return CType(dbConn, OleDb.OleDbConnection).GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            End If

        Catch ex As OleDb.OleDbException
            MessageBox.Show("Cannot read schema: (" & ex.ErrorCode & ") " & ex.Message, "Reading schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Data.Odbc.OdbcException
            MessageBox.Show("Cannot read ODBC schema: (" & ex.ErrorCode & ") " & ex.Message, "Reading schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Data.OracleClient.OracleException
            MessageBox.Show("Cannot read ORACLE schema: (" & ex.ErrorCode & ") " & ex.Message, "Import schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As SqlClient.SqlException
            MessageBox.Show("Cannot read SQL schema: (" & ex.ErrorCode & ") " & ex.Message, "Import schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Reached only after a caught provider error has been shown. Callers must handle Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Return a collection of DB view names of a specific connessionString
    ''' </summary>
    ''' <param name="dbConn">the open connection</param>
    ''' <returns>A datatable with the name of the table</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBViewsDataTable(ByVal dbConn As IDbConnection, ByVal UseOdbc As Boolean, ByVal UseMsOra As Boolean, ByVal UseMsSql As Boolean) As DataTable
        Try
            'Create Datatable listing views
            If UseOdbc Then                 'Try to read specific ODBC VIEWS
10:
                ' Each provider reads its own connection, as in GetDBTablesDataTable.
                Try
                    Return CType(dbConn, Odbc.OdbcConnection).GetSchema("views")
                Catch ex As ArgumentNullException
                    Return GetOdbcInformationSchemaTables(CType(dbConn, Odbc.OdbcConnection), "VIEW")
                End Try
            ElseIf UseMsOra Then            'Try to read specific ORACLE VIEWS
                ' The Oracle client names a view in VIEW_NAME; callers read TABLE_NAME, as for tables.
                Dim dtViews As DataTable = CType(dbConn, OracleClient.OracleConnection).GetSchema("views")
                dtViews.Columns("VIEW_NAME").ColumnName = "TABLE_NAME"
                Return dtViews
            ElseIf UseMsSql Then            'Try to read specific SQL-SERVER VIEWS
                Return CType(dbConn, SqlClient.SqlConnection).GetSchema("views")
            Else                            'Try to read generic OLEDB views
20:
                ' Uses the same Tables schema as GetDBTablesDataTable, filtered on TABLE_TYPE
                ' "VIEW".
                Return CType(dbConn, OleDb.OleDbConnection).GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "VIEW"})
            End If

        Catch ex As OleDb.OleDbException
            MessageBox.Show("Cannot read schema: (" & ex.ErrorCode & ") " & ex.Message, "Reading views schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Data.Odbc.OdbcException
            MessageBox.Show("Cannot read ODBC schema: (" & ex.ErrorCode & ") " & ex.Message, "Reading views schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Data.OracleClient.OracleException
            MessageBox.Show("Cannot read ORACLE schema: (" & ex.ErrorCode & ") " & ex.Message, "Import views schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As SqlClient.SqlException
            MessageBox.Show("Cannot read SQL schema: (" & ex.ErrorCode & ") " & ex.Message, "Import views schema from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Return the tables or views (TABLE_TYPE "BASE TABLE" or "VIEW") of the database of an ODBC connection,
    ''' with their TABLE_NAME, from the standard INFORMATION_SCHEMA views: GetSchema fails where the
    ''' provider holds no ODBC metadata collections (Mono: ArgumentNullException "xmlStream")
    ''' </summary>
    Private Shared Function GetOdbcInformationSchemaTables(ByVal dbConn As Odbc.OdbcConnection, ByVal tableType As String) As DataTable
        Dim odbcDbCmd As New OdbcCommand("SELECT TABLE_NAME, TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = ? AND (TABLE_SCHEMA = ? OR TABLE_CATALOG = ?) ORDER BY TABLE_NAME", dbConn)
        odbcDbCmd.Parameters.AddWithValue("TABLE_TYPE", tableType)
        odbcDbCmd.Parameters.AddWithValue("TABLE_SCHEMA", dbConn.Database)
        odbcDbCmd.Parameters.AddWithValue("TABLE_CATALOG", dbConn.Database)
        Dim dtTables As New DataTable(tableType)
        Call New OdbcDataAdapter(odbcDbCmd).Fill(dtTables)
        Return dtTables
    End Function

    ''' <summary>
    ''' Return a specific table schema and list of primary keys (from a specific table of a specific connessionString)
    ''' </summary>
    ''' <param name="dbConn">the connection object, the table name and the connection string</param>
    ''' <returns>Schema datatable, plus list of keys</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBSchemaTableDataTable(ByVal dbConn As IDbConnection, ByVal tableName As String, ByVal UseOdbc As Boolean, ByVal UseMsOra As Boolean, ByVal UseMsSql As Boolean, ByRef pkList As List(Of String)) As DataTable
        Try
            ' The key list is replaced at the start, so any keys from a previous call never leak
            ' into this result.
            pkList = New List(Of String)

            'Create Datatable listing fields for the given table
            Dim dtSchema As DataTable = Nothing
            Dim dtKeys As DataTable = Nothing
            If UseOdbc Then
                'Extract schema data using ODBC
                Dim odbcDbCmd As New OdbcCommand("SELECT * FROM " & tableName, CType(dbConn, Odbc.OdbcConnection))
                ' SchemaOnly returns column metadata without fetching rows, and KeyInfo fills the
                ' IsKey column read below. The table name is inserted unquoted, so callers must
                ' pass it already quoted if needed.
                Dim odbcDbDR As Odbc.OdbcDataReader = odbcDbCmd.ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                'Just take COLUMNS DESCRIPTION
                dtSchema = odbcDbDR.GetSchemaTable()
                odbcDbDR.Close()
                odbcDbCmd.Dispose()

                'Extract primary key info
                If (Not dtSchema Is Nothing) Then
                    Dim odbcDbDRow As DataRow
                    For Each odbcDbDRow In dtSchema.Rows
                        If VBNetUtility.CSafeBool(odbcDbDRow("IsKey").ToString) Then
                            pkList.Add(odbcDbDRow("ColumnName").ToString)
                        End If
                    Next
                End If
                Return dtSchema
            ElseIf UseMsSql Then
                'Extract schema data using SqlClient
                Dim msSqlDbCmd As New SqlClient.SqlCommand("SELECT * FROM " & tableName, CType(dbConn, SqlClient.SqlConnection))
                Dim msSqlDbDR As SqlClient.SqlDataReader = msSqlDbCmd.ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                'Just take COLUMNS DESCRIPTION
                dtSchema = msSqlDbDR.GetSchemaTable()
                msSqlDbDR.Close()
                msSqlDbCmd.Dispose()

                'Extract primary key info
                If (Not dtSchema Is Nothing) Then
                    Dim msSqlDbDRow As DataRow
                    For Each msSqlDbDRow In dtSchema.Rows
                        If VBNetUtility.CSafeBool(msSqlDbDRow("IsKey").ToString) Then
                            pkList.Add(msSqlDbDRow("ColumnName").ToString)
                        End If
                    Next
                End If
                Return dtSchema
            ElseIf UseMsOra Then
                'Extract schema data using OracleClient
                Dim oraSqlClntCmd As New OracleClient.OracleCommand("SELECT * FROM " & tableName, CType(dbConn, OracleClient.OracleConnection))
                Dim oraSqlClntDR As OracleClient.OracleDataReader = oraSqlClntCmd.ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                'Just take COLUMNS DESCRIPTION
                dtSchema = oraSqlClntDR.GetSchemaTable()
                'Extract primary key info
                If (Not dtSchema Is Nothing) Then
                    Dim oraSqlClntDRow As DataRow
                    For Each oraSqlClntDRow In dtSchema.Rows
                        If VBNetUtility.CSafeBool(oraSqlClntDRow("IsKey").ToString) Then
                            pkList.Add(oraSqlClntDRow("ColumnName").ToString)
                        End If
                    Next
                End If
                Return dtSchema

            Else
                'Use OLEDB Approach
                dtSchema = CType(dbConn, OleDb.OleDbConnection).GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tableName})
                ' The third restriction is TABLE_NAME. Key columns come from the separate
                ' Primary_Keys schema rather than from an IsKey column.
                dtKeys = CType(dbConn, OleDb.OleDbConnection).GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Primary_Keys, New Object() {Nothing, Nothing, tableName})

                If dtKeys IsNot Nothing Then
                    Dim odbDbRow As DataRow
                    For Each odbDbRow In dtKeys.Rows
                        pkList.Add(odbDbRow("COLUMN_NAME").ToString)
                    Next
                End If
                ' The OleDb branch returns the Columns schema, with one row per column and
                ' COLUMN_NAME. The reader branches return GetSchemaTable output with ColumnName
                ' and IsKey, so callers must handle both shapes.
                Return dtSchema
            End If

        Catch ex As OleDb.OleDbException
            MessageBox.Show("Cannot read OLEDB schema: (" & ex.ErrorCode & ") " & ex.Message, "Import schematable from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Data.Odbc.OdbcException
            MessageBox.Show("Cannot read ODBC schema: (" & ex.ErrorCode & ") " & ex.Message, "Import schematable from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As SqlClient.SqlException
            MessageBox.Show("Cannot read SQL schema: (" & ex.ErrorCode & ") " & ex.Message, "Import schematable from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Data.OracleClient.OracleException
            MessageBox.Show("Cannot read ORACLE schema: (" & ex.ErrorCode & ") " & ex.Message, "Import schematable from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            MessageBox.Show("Cannot read DB schema: " & ex.Message, "Import schematable from DB", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return Nothing
    End Function


#End Region

#Region "        Create SqlCommand and SqlAdapter"
    ''' <summary>
    ''' Return a DB customized DbCommand object
    ''' </summary>
    ''' <param name="dbConn"></param>
    ''' <param name="cmdText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateDBCommand(ByVal dbConn As IDbConnection, ByVal UseOdbc As Boolean, ByVal UseMsOra As Boolean, ByVal UseMsSql As Boolean, ByVal cmdText As String) As IDbCommand
        Dim dbCmd As IDbCommand
        If UseOdbc Then                 'Database is an ODBC connection
            ' CreateCommand binds the new command to this connection. The cast must match the
            ' flags, just as in the schema readers.
            dbCmd = CType(dbConn, Odbc.OdbcConnection).CreateCommand
        ElseIf UseMsOra Then            'Database is an ORACLE connection
            dbCmd = CType(dbConn, OracleClient.OracleConnection).CreateCommand
        ElseIf UseMsSql Then            'Database is an SQL.SERVER connection
            dbCmd = CType(dbConn, SqlClient.SqlConnection).CreateCommand
        Else                            'Database is an OleDBcommand connection
            dbCmd = CType(dbConn, OleDb.OleDbConnection).CreateCommand
        End If
        'Initialize if provided
        If cmdText <> "" Then dbCmd.CommandText = cmdText
        ' An empty cmdText leaves CommandText unset for the caller to fill in.
        Return dbCmd
    End Function

    ''' <summary>
    ''' Return a DB customized DataAdapter object
    ''' </summary>
    ''' <param name="dbConn">DB connection</param>
    ''' <param name="selectCommand">the original select sql command string</param>
    ''' <returns>DataAdapter</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateDBDataAdapter(ByVal dbConn As IDbConnection, ByVal UseOdbc As Boolean, ByVal UseMsOra As Boolean, ByVal UseMsSql As Boolean, ByVal selectCommand As String) As IDataAdapter
        Dim dbAdt As IDataAdapter
        If UseOdbc Then                 'Database is an ODBC connection
            ' The select text is used exactly as given. The adapter opens and closes the
            ' connection itself only if it is closed when Fill runs.
            dbAdt = New Data.Odbc.OdbcDataAdapter(selectCommand, CType(dbConn, Data.Odbc.OdbcConnection))
        ElseIf UseMsOra Then            'Database is an ORACLE connection
            dbAdt = New Data.OracleClient.OracleDataAdapter(selectCommand, CType(dbConn, Data.OracleClient.OracleConnection))
        ElseIf UseMsSql Then            'Database is an SQL.SERVER connection
            dbAdt = New Data.SqlClient.SqlDataAdapter(selectCommand, CType(dbConn, Data.SqlClient.SqlConnection))
        Else                            'Database is an OleDBcommand connection
            dbAdt = New Data.OleDb.OleDbDataAdapter(selectCommand, CType(dbConn, Data.OleDb.OleDbConnection))
        End If
        Return dbAdt
    End Function
#End Region

End Class
