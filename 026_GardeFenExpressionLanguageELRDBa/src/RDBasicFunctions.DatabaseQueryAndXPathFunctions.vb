' Runs database queries and XPath queries and turns what they return into strings, string arrays
' or jagged string tables. The two database readers share one pipeline. The connection string goes
' through CryptUtility.SmartAutoDecrypt, and a value that is not a connection string becomes an
' Access connection string. Type flags then choose ODBC, Oracle, SQL Server or OleDb, and the
' connect, execute and read phases each wrap provider errors in a plain Exception tagged with the
' provider. ValFromDBQuery, IntFromDBQuery, DblFromDBQuery and BoolFromDBQuery take the first
' element of ListFromDBQuery's result. The XML functions build an XPathDocument and let
' CompileXPathWithNamespace strip an inline {xmlns:...} definition and gather namespaces before
' they evaluate. Option Compare Text makes the = string comparisons in this file case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDFoundationModel

Partial Public Class RDBasicFunctions

#Region "xml and db"

    ''' <summary>Return data from a database as string()()</summary>        
    <Description("Execute a database query returning a 2D table of string values")>
    <Category("Query/Database")>
    <LicenseLevel(LicLvlCodes.LicLevelProfiComm)>
    Public Shared Function TableFromDBQuery(connstring As String, query As String, ParamArray parameters As String()) As String()()

        ' The result is built in three guarded phases, connect, execute and read, and each wraps
        ' its failure in a new Exception whose message names the provider and phase. Every row
        ' becomes a String array of FieldCount values. The query is logged before any connection
        ' attempt, so it is recorded even when connecting fails.
        RD_DEBUG("RDBasic: TableFromDBQuery: " & query, 2)

        ' Assigned only in the read phase; any exception before then leaves the function without
        ' returning it.
        Dim retObj As String()()

        'get a connection to the db
        Dim myConnection As IDbConnection
        ' These flags are filled by GetConnectionStringTypeFlags below; oledbConn is never
        ' consulted, because OleDb is simply the fallback when no other flag is set.
        Dim oraConn As Boolean
        Dim sqlConn As Boolean
        Dim odbcConn As Boolean
        Dim oledbConn As Boolean
5:          connstring = CryptUtility.SmartAutoDecrypt(connstring)
        ' Any value that is not a connection string is taken as a file name and turned into an
        ' Access connection string.
        If Not DBUtility.IsConnectionString(connstring) Then
10:             connstring = DBUtility.File2AccessConnectionString(connstring, False)
        End If

        ' The type flags are read from the string before ClearExtraDbTags is called on it, so the
        ' flags come from the string as it stands at this point.
        DBUtility.GetConnectionStringTypeFlags(connstring, oraConn, sqlConn, odbcConn, oledbConn)
        DBUtility.ClearExtraDbTags(connstring)
        Dim myCommand As IDbCommand
        Dim myReader As IDataReader


20:
        Try
            ' The checks run in a fixed order, ODBC, Oracle, SQL Server, then OleDb. If both
            ' odbcConn and sqlConn were set, an OdbcConnection would be created.
            If (odbcConn) Then
                myConnection = New Odbc.OdbcConnection(connstring)
            Else
                If (oraConn) Then
                    myConnection = New OracleClient.OracleConnection(connstring)
                Else
                    If (sqlConn) Then
                        myConnection = New System.Data.SqlClient.SqlConnection(connstring)
                    Else
                        myConnection = New OleDb.OleDbConnection(connstring)
                    End If
                End If
            End If
            ' No Close in these handlers, since a failed Open leaves nothing to release. The catch
            ' order puts each provider exception ahead of the general Exception so the message can
            ' carry the provider's ErrorCode.
            myConnection.Open()
        Catch ex2 As OracleClient.OracleException
            Throw New Exception("(Oracle) Cannot connect to database: " & "(" & ex2.ErrorCode.ToString & ") " & ex2.Message)
        Catch Odbcex As Odbc.OdbcException
            Throw New Exception("(ODBC) Cannot connect to database: " & "(" & Odbcex.ErrorCode.ToString & ") " & Odbcex.Message)
        Catch OleDbex As OleDb.OleDbException
            Throw New Exception("(OleDb) Cannot connect to database: " & "(" & OleDbex.ErrorCode.ToString & ") " & OleDbex.Message)
        Catch SqlEx As SqlClient.SqlException
            Throw New Exception("(MsSql) Cannot connect to database: " & "(" & SqlEx.ErrorCode.ToString & ") " & SqlEx.Message)
        Catch ex As Exception
            Throw New Exception("(DB) Cannot connect to database: " & ex.Message)
        End Try

        'read the data
30:
        Try
            ' The command type must match the connection type chosen above, so the same flag order
            ' is repeated here.
            If (odbcConn) Then
                myCommand = New Odbc.OdbcCommand(query, myConnection)
            Else
                If (oraConn) Then
                    myCommand = New OracleClient.OracleCommand(query, myConnection)
                Else
                    If (sqlConn) Then
                        myCommand = New SqlClient.SqlCommand(query, myConnection)
                    Else
                        myCommand = New OleDb.OleDbCommand(query, myConnection)
                    End If
                End If
            End If
            ' The values of a query template (ValDBTpl, ListDBTpl, TableDBTpl) go in as parameters.
            BindTemplateValues(myCommand, parameters)
            myReader = myCommand.ExecuteReader()
        Catch ex2 As OracleClient.OracleException
            ' The connection is closed in every handler of this phase, because the Finally block
            ' that releases resources belongs to the read phase, which is never reached when
            ' execution fails.
            myConnection.Close()
            Throw New Exception("(Oracle) Cannot execute query: " & "(" & ex2.ErrorCode.ToString & ") " & ex2.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch Odbcex As Odbc.OdbcException
            myConnection.Close()
            Throw New Exception("(ODBC) Cannot execute query: " & "(" & Odbcex.ErrorCode.ToString & ") " & Odbcex.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch OleDbex As OleDb.OleDbException
            myConnection.Close()
            Throw New Exception("(OleDb) Cannot execute query: " & "(" & OleDbex.ErrorCode.ToString & ") " & OleDbex.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch SqlEx As SqlClient.SqlException
            myConnection.Close()
            Throw New Exception("(SQL) Cannot execute query: " & "(" & SqlEx.ErrorCode.ToString & ") " & SqlEx.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch ex As Exception
            myConnection.Close()
            Throw New Exception("(DB) Cannot execute query: " & ex.Message & vbCrLf & "SQL: " & query & vbCrLf)
        End Try

40:
        ' Guards the read loop and the Finally block below, which both call the reader.
        If myReader Is Nothing Then
            Throw New Exception("Unable to select data from DB")
        End If

        Try
            ' Rows are buffered in an ArrayList because the row count is unknown until the reader
            ' is exhausted.
            Dim tmpObj As New ArrayList
            Dim i As Integer
            Dim j As Integer
50:
            While myReader.Read()
                Dim tmpRow As New ArrayList
                ' Each row takes every column the reader reports, so all rows have the same width,
                ' FieldCount.
                For i = 0 To myReader.FieldCount() - 1
60:                     tmpRow.Add(CSafeStr(myReader.GetValue(i)))
                Next i
                tmpObj.Add(tmpRow)
            End While
70:             ReDim retObj(tmpObj.Count - 1)
80:
            ' With zero rows, tmpObj.Count - 1 is -1, so the ReDim above produces an empty array
            ' and this loop does not run; the caller gets a zero-length array, not Nothing.
            For i = 0 To tmpObj.Count - 1
                Dim tmpRow As ArrayList = CType(tmpObj(i), ArrayList)
90:                 retObj(i) = New String(tmpRow.Count - 1) {}
                For j = 0 To tmpRow.Count - 1
                    ' Each value passes through CSafeStr a second time while being copied from the
                    ' buffered row into the typed String array.
                    retObj(i)(j) = CSafeStr(tmpRow(j))
                Next j
            Next i

        Catch ex2 As OracleClient.OracleException
            Throw New Exception("(Oracle) Error reading from DB: " & "(" & ex2.ErrorCode.ToString & ") " & ex2.Message)
        Catch Odbcex As Odbc.OdbcException
            Throw New Exception("(ODBC) Error reading from DB: " & "(" & Odbcex.ErrorCode.ToString & ") " & Odbcex.Message)
        Catch OleDbex As OleDb.OleDbException
            Throw New Exception("(OleDb) Error reading from DB: " & "(" & OleDbex.ErrorCode.ToString & ") " & OleDbex.Message)
        Catch SqlEx As SqlClient.SqlException
            Throw New Exception("(SQL) Error reading from DB: " & "(" & SqlEx.ErrorCode.ToString & ") " & SqlEx.Message)
        Catch ex As Exception
            Throw New Exception("(DB) Error reading from DB: " & ex.Message)
        Finally
            ' Runs after success and after failure alike, releasing reader, command and connection
            ' in that order, from innermost object to outermost.
            myReader.Dispose()
            myReader = Nothing
            myCommand.Dispose()
            myCommand = Nothing
            myConnection.Close()
            myConnection.Dispose()
            myConnection = Nothing
        End Try

        Return retObj

    End Function


    ''' <summary>Return data from a database as string()</summary>        
    <Description("Execute a database query returning a list of string values")>
    <Category("Query/Database")>
    <LicenseLevel(LicLvlCodes.LicLevelProfiComm)>
    Public Shared Function ListFromDBQuery(connstring As String, query As String, ParamArray parameters As String()) As String()

        ' Same connect, execute and read pipeline as TableFromDBQuery, but only the first column
        ' of each row is kept, giving one string per row.
        RD_DEBUG("RDBasic: ListFromDBQuery: " & query, 2)

        Dim retObj As String()

        'get a connection to the db
        Dim myConnection As IDbConnection
        Dim oraConn As Boolean
        Dim sqlConn As Boolean
        Dim odbcConn As Boolean
        Dim oledbConn As Boolean
5:          connstring = CryptUtility.SmartAutoDecrypt(connstring)
        If Not DBUtility.IsConnectionString(connstring) Then
10:             connstring = DBUtility.File2AccessConnectionString(connstring, False)
        End If

        ' Flags are taken before ClearExtraDbTags runs, as in TableFromDBQuery.
        DBUtility.GetConnectionStringTypeFlags(connstring, oraConn, sqlConn, odbcConn, oledbConn)
        DBUtility.ClearExtraDbTags(connstring)
        Dim myCommand As IDbCommand
        Dim myReader As IDataReader

20:
        Try
            ' Same selection order as TableFromDBQuery: ODBC, Oracle, SQL Server, then OleDb as
            ' the default.
            If (odbcConn) Then
                myConnection = New Odbc.OdbcConnection(connstring)
            Else
                If (oraConn) Then
                    myConnection = New OracleClient.OracleConnection(connstring)
                Else
                    If (sqlConn) Then
                        myConnection = New SqlClient.SqlConnection(connstring)
                    Else
                        myConnection = New OleDb.OleDbConnection(connstring)
                    End If
                End If
            End If
            myConnection.Open()
        Catch ex2 As OracleClient.OracleException
            Throw New Exception("(Oracle) Cannot connect to database: " & "(" & ex2.ErrorCode.ToString & ") " & ex2.Message)
        Catch Odbcex As Odbc.OdbcException
            Throw New Exception("(ODBC) Cannot connect to database: " & "(" & Odbcex.ErrorCode.ToString & ") " & Odbcex.Message)
        Catch OleDbex As OleDb.OleDbException
            Throw New Exception("(OleDB) Cannot connect to database: " & "(" & OleDbex.ErrorCode.ToString & ") " & OleDbex.Message)
        Catch SqlEx As SqlClient.SqlException
            Throw New Exception("(MsSql) Cannot connect to database: " & "(" & SqlEx.ErrorCode.ToString & ") " & SqlEx.Message)
        Catch ex As Exception
            Throw New Exception("(DB) Cannot connect to database: " & ex.Message)
        End Try

        'read the data
30:
        Try
            If (odbcConn) Then
                myCommand = New Odbc.OdbcCommand(query, myConnection)
            Else
                If (oraConn) Then
                    myCommand = New OracleClient.OracleCommand(query, myConnection)
                Else
                    If (sqlConn) Then
                        myCommand = New SqlClient.SqlCommand(query, myConnection)
                    Else
                        myCommand = New OleDb.OleDbCommand(query, myConnection)
                    End If
                End If
            End If
            ' The values of a query template (ValDBTpl, ListDBTpl, TableDBTpl) go in as parameters.
            BindTemplateValues(myCommand, parameters)
            myReader = myCommand.ExecuteReader()
        Catch ex2 As OracleClient.OracleException
            ' Closed here because the Finally that releases the connection only guards the read
            ' phase.
            myConnection.Close()
            Throw New Exception("(Oracle) Cannot execute query: " & "(" & ex2.ErrorCode.ToString & ") " & ex2.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch Odbcex As Odbc.OdbcException
            myConnection.Close()
            Throw New Exception("(ODBC) Cannot execute query: " & "(" & Odbcex.ErrorCode.ToString & ") " & Odbcex.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch OleDbex As OleDb.OleDbException
            myConnection.Close()
            Throw New Exception("(OleDb) Cannot execute query: " & "(" & OleDbex.ErrorCode.ToString & ") " & OleDbex.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch SqlEx As SqlClient.SqlException
            myConnection.Close()
            Throw New Exception("(SQL) Cannot execute query: " & "(" & SqlEx.ErrorCode.ToString & ") " & SqlEx.Message & vbCrLf & "SQL: " & query & vbCrLf)
        Catch ex As Exception
            myConnection.Close()
            Throw New Exception("(DB) Cannot execute query: " & ex.Message & vbCrLf & "SQL: " & query & vbCrLf)
        End Try

40:
        ' Guards the read loop and the Finally block that disposes the reader.
        If myReader Is Nothing Then
            Throw New Exception("Unable to select data from DB")
        End If

        Try
            Dim tmpObj As New ArrayList

50:
            While myReader.Read()

                ' Only column 0 is read; any further selected columns are ignored.
                Dim tmpval As Object = myReader(0)
                ' A database NULL becomes a Nothing element rather than being skipped, so the
                ' array length always equals the row count. Rows 'a', NULL, 'c' give {"a",
                ' Nothing, "c"}.
                If tmpval.Equals(DBNull.Value) Then
                    tmpObj.Add(Nothing)
                Else
                    tmpObj.Add(CSafeStr(tmpval))
                End If

            End While
60:             retObj = CType(tmpObj.ToArray(GetType(String)), String())

        Catch ex2 As OracleClient.OracleException
            Throw New Exception("(Oracle) Error reading from DB: " & "(" & ex2.ErrorCode.ToString & ") " & ex2.Message)
        Catch Odbcex As Odbc.OdbcException
            Throw New Exception("(ODBC) Error reading from DB: " & "(" & Odbcex.ErrorCode.ToString & ") " & Odbcex.Message)
        Catch OleDbex As OleDb.OleDbException
            Throw New Exception("(OleDb) Error reading from DB: " & "(" & OleDbex.ErrorCode.ToString & ") " & OleDbex.Message)
        Catch SqlEx As SqlClient.SqlException
            Throw New Exception("(SQL) Error reading from DB: " & "(" & SqlEx.ErrorCode.ToString & ") " & SqlEx.Message)
        Catch ex As Exception
            Throw New Exception("(DB) Error reading from DB: " & ex.Message)
        Finally
            ' Releases reader, command and connection whether reading succeeded or threw.
            myReader.Dispose()
            myReader = Nothing
            myCommand.Dispose()
            myCommand = Nothing
            myConnection.Close()
            myConnection.Dispose()
            myConnection = Nothing
        End Try

        ' With no rows this is an empty array, which the single-value helpers below test for.
        Return retObj

    End Function


    <Description("Execute a database query returning a single string value (from first selected row)")>
    <Category("Query/Database")>
    <LicenseLevel(LicLvlCodes.LicLevelProfiComm)>
    Public Shared Function ValFromDBQuery(connstring As String, query As String, Optional defvalue As String = "") As String
        ' No template values are passed, so the ParamArray is empty. With no rows defvalue is
        ' returned. If the first row holds NULL, the result is Nothing, not defvalue, because the
        ' array then has one element.
        Dim accv() As String = ListFromDBQuery(connstring, query)
        If accv.Length <= 0 Then
            Return defvalue
        Else
            Return accv(0)
        End If
    End Function

    <Description("Execute a database query returning a single integer value (from first selected row)")>
    <Category("Query/Database")>
    <LicenseLevel(LicLvlCodes.LicLevelProfiComm)>
    Public Shared Function IntFromDBQuery(connstring As String, query As String, Optional defvalue As Integer = 0) As Integer
        ' Same as ValFromDBQuery, but the first value is converted with StrToInt; defvalue only
        ' covers the no-row case.
        Dim accv() As String = ListFromDBQuery(connstring, query)
        If accv.Length <= 0 Then
            Return defvalue
        Else
            Return StrToInt(accv(0))
        End If
    End Function

    <Description("Execute a database query returning a single double value (from first selected row)")>
    <Category("Query/Database")>
    <LicenseLevel(LicLvlCodes.LicLevelProfiComm)>
    Public Shared Function DblFromDBQuery(connstring As String, query As String, Optional defvalue As Double = 0) As Double
        ' The first value is converted with StrToDbl; defvalue is used only when the query returns
        ' no rows.
        Dim accv() As String = ListFromDBQuery(connstring, query)
        If accv.Length <= 0 Then
            Return defvalue
        Else
            Return StrToDbl(accv(0))
        End If
    End Function

    <Description("Execute a database query returning a single boolean value (from first selected row)")>
    <Category("Query/Database")>
    <LicenseLevel(LicLvlCodes.LicLevelProfiComm)>
    Public Shared Function BoolFromDBQuery(connstring As String, query As String) As Boolean
        ' No default parameter here: an empty result gives False, otherwise StrToBool decides.
        Dim accv() As String = ListFromDBQuery(connstring, query)
        If accv.Length <= 0 Then
            Return False
        Else
            Return StrToBool(accv(0))
        End If
    End Function

    <Description("Execute a database query returning a single value without error detection, return default if value non available")>
    <Category("Query/Database")>
    <LicenseLevel(LicLvlCodes.LicLevelProfiComm)>
    Public Shared Function SafeValDB(connstring As String, query As String, defvalue As String) As String
        ' Any exception from ValDB, such as a failed connection or a bad query, is swallowed and
        ' defvalue returned, so callers cannot tell an error from a missing value.
        Try
            Return ValDB(connstring, query, defvalue)
        Catch ex As Exception
            Return defvalue
        End Try
    End Function

    ''' <summary>
    ''' Generates XPathExpression for xpath which might contain namespace definitions
    ''' <para>Namespace definitions must be in the form of "{xmlns:name=uri}"</para>
    ''' <example> 
    ''' "priority/{xmlns:arcgis=http:\/\/www.esri.com\/schemas\/ArcGIS\/10.1}fo:option[arcgis:name='Vrstevnice']/@id" 
    ''' </example>
    ''' </summary>
    ''' <param name="XPathNav">XPathNavigator</param>
    ''' <param name="xpath">XPath expression like "root/tag/@attribute"</param>
    ''' <returns>Compiled XPath expression with namespace resolver</returns>
    Private Shared Function CompileXPathWithNamespace(XPathNav As XPath.XPathNavigator, ByRef xpath As String) As XPath.XPathExpression
        ' Works in two stages: an inline namespace definition is parsed and removed from xpath,
        ' then, if xpath still has a colon, every namespace in scope anywhere in the document is
        ' added. Because xpath is ByRef, the caller's string loses the {xmlns:...} part.
        Dim ns As String = ""
        Dim result As XPath.XPathExpression = Nothing

        Dim xmlnsMngr As XmlNamespaceManager = Nothing

        'find namespace definitions
        If VBNetUtility.DecodeTagInString(xpath, "{xmlns:", ns) Then 'there is a namespace definition in the xpath

            'remove definition from xpath
            xpath = VBNetUtility.RemoveTagInString(xpath, "{xmlns:" & ns & "}")

            'create namespace resolver
            If xmlnsMngr Is Nothing Then
                xmlnsMngr = New XmlNamespaceManager(XPathNav.NameTable)
            End If

            Dim xmlns As String = ""
            Dim uri As String = ""

            ' For ns = "a=urn:x" the prefix is "a" and the URI is RemoveQuote("urn:x"), so a
            ' quoted URI such as 'urn:x' has its quotes removed.
            If ns.Contains("=") Then
                xmlns = ns.Split("="c)(0)
                uri = RemoveQuote(ns.Split("="c)(1))
            Else
                ' With no "=", the prefix is bound to the namespace of the document element.
                ' The navigator then returns to the root.
                xmlns = ns
                XPathNav.MoveToFollowing(XPathNodeType.Element)
                uri = XPathNav.NamespaceURI
                XPathNav.MoveToRoot()
            End If

            ' This binding is made before the document scan below, so the inline prefix is already
            ' present when document namespaces are added.
            xmlnsMngr.AddNamespace(xmlns, uri)

        End If

        ' Any colon triggers the scan, including one inside a string literal or one left by the
        ' inline definition's prefix, such as "a:item".
        If xpath.Contains(":") Then 'xpath uses namespace

            'bring all namespace definitions into XmlNamespaceManager
            While XPathNav.MoveToFollowing(XPathNodeType.Element)

            ' Reads the namespaces in scope at the current element, so each element's own
            ' declarations and inherited ones are seen as the outer loop visits every element.
            Dim nsmgr As IDictionary = XPathNav.GetNamespacesInScope(System.Xml.XmlNamespaceScope.All)
            Dim namespaces As IDictionaryEnumerator = nsmgr.GetEnumerator()
            While namespaces.MoveNext
                Dim xmlns As DictionaryEntry = CType(namespaces.Current, DictionaryEntry)
                ' The predefined xml prefix is skipped; under Option Compare Text a key such as
                ' "XML" is skipped as well.
                If CStr(xmlns.Key) = "xml" Then Continue While
                'Namespace alias should be unique
                'It means namespaces with the same alias and different uri are not supported

                If xmlnsMngr Is Nothing Then
                    xmlnsMngr = New XmlNamespaceManager(XPathNav.NameTable)
                End If

                ' The manager is created lazily, so a document whose elements declare no
                ' namespaces leaves xmlnsMngr at Nothing.
                xmlnsMngr.AddNamespace(xmlns.Key, xmlns.Value)
            End While
            End While
            ' The outer loop leaves the navigator on the last element. Returning to the root makes
            ' the caller's Evaluate resolve relative paths such as "root/tag" from the document
            ' root.
            XPathNav.MoveToRoot()
        End If


        ' The resolver is attached only when a manager exists; otherwise the expression is
        ' compiled without any namespace context.
        result = XPathNav.Compile(xpath)
        If xmlnsMngr IsNot Nothing Then
            result.SetContext(xmlnsMngr)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Create Namespace manager from xpath expression
    ''' </summary>
    ''' <param name="xmlDocument">XmlDocument with xml data</param>
    ''' <param name="xpath">XPath expression like "root/tag/@attribute"</param>
    ''' <returns>XmlNamespaceManager object</returns>
    Private Shared Function GenerateNameSpaceManager(xmlDocument As XmlDocument, ByRef xpath As String) As XmlNamespaceManager
        ' Builds an XmlNamespaceManager for an XmlDocument from the same inline
        ' {xmlns:prefix[=uri]} syntax and removes that definition from the caller's xpath. Unlike
        ' CompileXPathWithNamespace, it does not collect the namespaces declared in the document.
        Dim ns As String = ""
        Dim ns_mngr As XmlNamespaceManager = Nothing

        ' When the document has a NameTable, the manager is created here up front, so it is
        ' returned even when xpath has no inline definition.
        If xmlDocument.NameTable IsNot Nothing Then ns_mngr = New XmlNamespaceManager(xmlDocument.NameTable)

        'find namespace definitions
        If VBNetUtility.DecodeTagInString(xpath, "{xmlns:", ns) Then 'there is a namespace definition in the xpath

            'remove definition from xpath
            xpath = VBNetUtility.RemoveTagInString(xpath, "{xmlns:" & ns & "}")

            'create namespace resolver
            If ns_mngr Is Nothing Then
                ns_mngr = New XmlNamespaceManager(xmlDocument.NameTable)
            End If

            Dim xmlns As String = ""
            Dim uri As String = ""

            ' Same split as in CompileXPathWithNamespace: the text before the first "=" is the
            ' prefix, and the next part, unquoted, is the URI.
            If ns.Contains("=") Then
                xmlns = ns.Split("="c)(0)
                uri = RemoveQuote(ns.Split("="c)(1))
            Else
                xmlns = ns
                ' With no "=", the prefix is bound to the namespace of the document element.
                uri = xmlDocument.DocumentElement.NamespaceURI
            End If

            ' The prefix is bound in the manager's current scope, where the caller's queries will
            ' resolve it.
            ns_mngr.AddNamespace(xmlns, uri)
        End If

        ' Nothing is returned only when the document had no NameTable and no inline definition was
        ' found.
        Return ns_mngr
    End Function

    <Description("Extract a value/attribute from XML string (or file) using an XPath expression [{xmlns:x[=<uri>]}]/[x:]xpath/... (see https://www.w3schools.com/xml/xpath_intro.asp)")>
    <Category("Query/XML")>
    <LicenseLevel(LicLvlCodes.LicLevelPro)>
    Public Shared Function XmlValue(xmldata As String, xpath As String, defvalue As String, env As FMRuntimeEnv) As String
        ' Loads XML from a file or a string, evaluates the XPath and turns the result into one
        ' string, or returns defvalue when no node matches. Parse and XPath errors are rethrown.
        Dim xdoc As XPath.XPathDocument = Nothing
        Dim xpath_nav As XPath.XPathNavigator = Nothing

        Dim dataReader As StringReader = Nothing
        Dim reader As XmlReader = Nothing

        Try

            ' A full path name is read as a file. Any other value is parsed as XML text, with
            ' XmlResolver set to Nothing so no external resources are fetched, and entities
            ' expanded.
            If IsFullPathName(xmldata) Then
                ' The path and the runtime environment go to ResolveFile before XmlReader.Create
                ' opens the file with default reader settings.
                ResolveFile(xmldata, env)

10:                 reader = XmlReader.Create(xmldata)

20:                 xdoc = New XPath.XPathDocument(reader)
            Else
30:                 dataReader = New StringReader(xmldata)

40:                 xdoc = New XpathDocument(New XmlTextReader(dataReader) With {.XmlResolver = Nothing, .EntityHandling = EntityHandling.ExpandEntities})
            End If


50:             xpath_nav = xdoc.CreateNavigator()

            Dim expr As XPath.XPathExpression
60:             expr = CompileXPathWithNamespace(xpath_nav, xpath)

            Dim retobj As Object

100:            retobj = xpath_nav.Evaluate(expr)

            ' Scalar results are converted with CType. count(//item) over three items evaluates to
            ' the Double 3 and returns "3"; a Boolean result comes back as "True" or "False".
            Select Case expr.ReturnType
                Case XPathResultType.Number, XPathResultType.Boolean, XPathResultType.String
                    Return CType(retobj, String)
                Case XPathResultType.NodeSet
                    Dim objXpNI As System.Xml.XPath.XPathNodeIterator = CType(retobj, XPath.XPathNodeIterator)
                    ' Count is taken before MoveNext; XPathNodeIterator counts on a clone, so the
                    ' iterator still starts before the first node.
                    Select Case objXpNI.Count
                        Case 0
                            ' Only an empty node-set yields defvalue; a matched node with empty
                            ' content returns "".
                            Return defvalue
                        Case 1
                            objXpNI.MoveNext()
                            ' A single match returns that node's InnerXml, so child markup is kept
                            ' as text.
                            Return objXpNI.Current.InnerXml
                        Case Else
                            ' Several matches are joined with no separator: selecting //v over
                            ' <v>1</v><v>2</v> gives "12".
                            Dim res As String = ""
                            While objXpNI.MoveNext()
                                res += (objXpNI.Current.InnerXml)
                            End While
                            Return res
                    End Select
                Case Else
                    Throw New Exception("XPath selected an xml fragment of unexpected type")
            End Select


        Catch xpe As XPath.XPathException
            Throw xpe
        Catch ex As Exception
            Throw ex
        Finally
            ' Both readers are closed on every exit path; only one of them is created, depending
            ' on the input branch.
            If dataReader IsNot Nothing Then
                dataReader.Close()
                dataReader = Nothing
            End If

            If reader IsNot Nothing Then
                reader.Close()
                reader = Nothing
            End If
        End Try

    End Function

    <Description("Extract an array of values from XML string using an XPath expression (see http://www.w3schools.com/xpath/)")>
    <Category("Query/XML")>
    <LicenseLevel(LicLvlCodes.LicLevelPro)>
    Public Shared Function XmlList(xmldata As String, xpath As String) As String()
        ' The string-only counterpart of XmlValue; it has no file branch and no default value, and
        ' it returns one element per matched node.
        Try
            Dim dataReader As New StringReader(xmldata)    'needed for possible invalid XMl containing inescaped &<>...

            ' Same reader settings as XmlValue's string branch: no external resolver, entities
            ' expanded.
            Dim xdoc As New XPath.XPathDocument(New XmlTextReader(dataReader) With {.XmlResolver = Nothing, .EntityHandling = EntityHandling.ExpandEntities})
            Dim nav As XPath.XPathNavigator = xdoc.CreateNavigator()

            Dim expr As XPath.XPathExpression
            expr = CompileXPathWithNamespace(nav, xpath)

            Dim retobj As Object

            retobj = nav.Evaluate(expr)
            Select Case expr.ReturnType
                Case XPathResultType.Number, XPathResultType.Boolean, XPathResultType.String
                    ' A number, boolean or string result is wrapped as a one-element array,
                    ' converted with CType as in XmlValue.
                    Return New String() {CType(retobj, String)}
                Case XPathResultType.NodeSet
                    Dim objXpNI As System.Xml.XPath.XPathNodeIterator = CType(retobj, XPath.XPathNodeIterator)
                    Select Case objXpNI.Count
                        Case 0
                            ' An empty node-set gives an empty array, not Nothing.
                            Return New String() {}

                        Case Else
                            ' Each matched node contributes its InnerXml as a separate element, in
                            ' the order the iterator yields them, so two <v> matches give {"1",
                            ' "2"}.
                            Dim res As New List(Of String)

                            While objXpNI.MoveNext()
                                res.Add(objXpNI.Current.InnerXml)
                            End While

                            Return res.ToArray
                    End Select
                Case Else
                    Throw New Exception("XPath selected an xml fragment of unexpected type")
            End Select


        Catch xpe As XPath.XPathException
            ' XPath errors propagate, and so does any other failure, such as malformed XML.
            Throw xpe
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
