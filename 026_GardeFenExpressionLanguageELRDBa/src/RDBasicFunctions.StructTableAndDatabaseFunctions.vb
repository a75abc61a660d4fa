Option Compare Text

Imports System.Runtime.InteropServices
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDFoundationModel.Extensions
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports System.ComponentModel
Imports System.Runtime.CompilerServices


Partial Public Class RDBasicFunctions
	' **************************************************************************************************
	' STRING FUNCTIONS
	' **************************************************************************************************
#Region "STRING FUNCTIONS"

#End Region

	' **************************************************************************************************
	' DATE & TIME FUNCTIONS
	' **************************************************************************************************
#Region "DATE & TIME FUNCTIONS"


#End Region

	' **************************************************************************************************
	'  DATA STRUCTURES FUNCTIONS (LIST/STRUCT) CONVERSION
	' **************************************************************************************************
#Region "DATA STRUCTURES FUNCTIONS (LIST/STRUCT)"

	''' <summary>
	''' Works on a clone of a structure, setting the fields named by alternating (field, value)
	''' arguments. A numeric field argument selects a field by position, shifted by one before the
	''' lookup, and a value whose text is "NOTHING" in any case clears the field. For a list, the
	''' call is applied to each element and the element is replaced by the returned clone, so the
	''' list itself is changed and returned. Example: (s, "name", "N1", 0, "x") returns a copy of s
	''' with name set to N1 and the field at position 0+1 set to x.
	''' </summary>
	<Description("Assign structure fields with values organized alternating fieldname and fieldvalue arguments (i.e. ""field1"",""Value1"",""Field2"",""Value2"",...)"), Category("Data/Structures")> _
	<LicenseLevel(3)> _
	Public Shared Function SetStructMulti(Struct As FMValue, ParamArray fieldvaluepairs As FMValue()) As FMValue
		If Struct Is Nothing Then Throw New Exception("SetStructMulti: Missing struct argument")
		' The structure case has an empty branch, so execution falls through to the field-setting
		' code below the Select.
		Select Case Struct.SubType
			Case TypeRD.E_SUBTYPE.STRUCTURE
			Case TypeRD.E_SUBTYPE.LIST
				For i As Integer = 0 To Struct.List.Count - 1
					Dim fv As FMValue = Struct.List(i)
					Try
						Struct.List.SetItem(i, SetStructMulti(fv, fieldvaluepairs))
					Catch ex As Exception
						Throw ex
					End Try
				Next i
				Return Struct
			Case Else
				Throw New Exception("SetStructMulti: First argument must be of structure type")
		End Select

		' The even-count check is made per structure, so for a list it is repeated on each
		' element.
		If fieldvaluepairs.Length Mod 2 <> 0 Then Throw New Exception("SetStructMulti requires an even number of arguments: (field,value,field,value,....)")
		Dim outstruct As FMValue = Struct.Clone()
		Dim N As Integer = fieldvaluepairs.Length \ 2
		For i As Integer = 0 To N - 1
			Dim fieldmask As FMValue = fieldvaluepairs(i * 2)
			Dim setval As FMValue = fieldvaluepairs(i * 2 + 1)
			Dim F As FMValue = Nothing
			If fieldmask.IsNumericType Then
				F = outstruct.Structure.FieldValue(fieldmask.Base.GetInt() + 1)
			Else
				F = outstruct.Structure.FieldValue(fieldmask.Base.GetStr())
			End If
			If VBNetUtility.IsSameString(setval.ToString(), "NOTHING", True) Then
				F.Clear()
			Else
				' The assignment goes through the Set of the field's own kind (base, list or
				' structure), so the field keeps its sub-type.
				Select Case F.SubType
					Case TypeRD.E_SUBTYPE.BASE
						F.Base.Set(setval)
					Case TypeRD.E_SUBTYPE.LIST
						F.List.Set(setval)
					Case TypeRD.E_SUBTYPE.STRUCTURE
						F.Structure.Set(setval)
				End Select
			End If
		Next i
		Return outstruct
	End Function

	''' <summary>
	''' Applies one operation to every field whose name matches fieldmask with Like, which ignores
	''' case here; an empty mask means "*". Fields of an unsuitable type are skipped instead of
	''' failing. ROUND and ROUND&lt;d&gt; round REAL fields to d decimals (0 by default), TRIM trims
	''' strings, FLIP negates booleans, and SIGN negates numbers. Any single character followed by
	''' CASE is passed to StrSanitize, which throws for a prefix it does not know. Other operations
	''' leave fields as they are. Lists are handled element by element, as in SetStructMulti.
	''' </summary>
	<Description("Fix one or more structure fields with an operation rule: ROUND<n>, TRIM, FLIP, SIGN, [U|L|T|1]CASE"), Category("Data/Structures")> _
	<LicenseLevel(3)> _
	Public Shared Function FixStruct(Struct As FMValue, fieldmask As String, operation As String) As FMValue
		If Struct Is Nothing Then Throw New Exception("SetStruct: Missing struct argument")
		If fieldmask = "" Then fieldmask = "*"
		Select Case Struct.SubType
			Case TypeRD.E_SUBTYPE.STRUCTURE
			Case TypeRD.E_SUBTYPE.LIST
				For i As Integer = 0 To Struct.List.Count - 1
					Dim fv As FMValue = Struct.List(i)
					Try
						Struct.List.SetItem(i, FixStruct(fv, fieldmask, operation))
					Catch ex As Exception
						Throw ex
					End Try
				Next i
				Return Struct
			Case Else
				Throw New Exception("FixStruct: Argument is not of structure or list of structure type")
		End Select

		' Changes go through the fields of this clone, and the clone is what is returned.
		Dim outstruct As FMValue = Struct.Clone()
		For Each fieldname As String In outstruct.Structure.AllFieldNames()
			If fieldname Like fieldmask Then
				Dim subval As FMValue = outstruct.Structure.FieldValue(fieldname)
				If operation = "ROUND" OrElse operation Like "ROUND?" Then
					' check this shift is applied to numeric values
					If Not subval.IsBaseType(TypeRD.E_BASETYPE.REAL) Then Continue For
					Dim shift As Integer = 0
					' "ROUND2" gives shift 2. Because Like "ROUND?" matches a single character
					' only, "ROUND10" is not treated as rounding and reaches the unhandled branch.
					If operation <> "ROUND" Then shift = CSafeInt(operation.Substring(5))
					subval.Base.Set(Round(subval.Base.GetDbl(), shift, False))
				ElseIf operation = "TRIM" Then
					If Not subval.IsBaseType(TypeRD.E_BASETYPE.STRING) Then Continue For
					subval.Base.Set(Trim(subval.Base.GetStr()))
				ElseIf operation = "FLIP" Then
					If Not subval.IsBaseType(TypeRD.E_BASETYPE.BOOLEAN) Then Continue For
					subval.Base.Set(Not subval.Base.GetBool())
				ElseIf operation = "SIGN" Then
					If Not subval.IsNumericType Then Continue For
					subval.Base.Set(-subval.Base.GetDbl())
				ElseIf operation Like "?CASE" Then
					If Not subval.IsBaseType(TypeRD.E_BASETYPE.STRING) Then Continue For
					subval.Base.Set(StrSanitize(subval.Base.GetStr(), operation))
				Else
					' NOT HANDLED
				End If
			Else
				' NOT FIXED
			End If
		Next fieldname
		Return outstruct
	End Function

	''' <summary>
	''' Raises an error, instead of returning False, when either argument is not a structure or the
	''' two type names differ. Fields are then compared one by one with EqualTo in struct1's field
	''' order, and the first difference returns False.
	''' </summary>
	<Description("Comapre two structure item and return true if they are of the same type and contains the same exact data"), Category("Data/Structures")> _
	<LicenseLevel(3)> _
	Public Shared Function IsSameStruct(struct1 As FMValue, struct2 As FMValue) As Boolean
		If struct1.SubType <> TypeRD.E_SUBTYPE.STRUCTURE Then Throw New Exception("First argument is not of structure type")
		If struct2.SubType <> TypeRD.E_SUBTYPE.STRUCTURE Then Throw New Exception("Second argument is not of structure type")
		If struct1.TypeName <> struct2.TypeName Then Throw New Exception("Structures have different type name")
		For Each fieldname As String In struct1.Structure.AllFieldNames()
			Dim fv1 As FMValue = struct1.Structure.FieldValue(fieldname)
			Dim fv2 As FMValue = struct2.Structure.FieldValue(fieldname)
			If Not fv1.EqualTo(fv2) Then Return False
		Next fieldname
		Return True
	End Function
#End Region

	' **************************************************************************************************
	'  TABLE FUNCTIONS
	' **************************************************************************************************
#Region "TABLE FUNCTIONS"

	''' <summary>
	''' Finds the row whose column 0 equals key and returns the text in column colidx. A colidx of 0
	''' or below becomes 1, so column 0 itself is never returned, and an empty table returns "".
	''' Only the first row is checked for width: colidx 3 needs at least 4 columns there. A missing
	''' key raises a key-not-found error.
	''' </summary>
	<Description("Lookup into a string table returning the value in column 'idx' aligned to the key value in column 0, default is from column 1"), Category("Data/Tables")> _
	<LicenseLevel(2)> _
	Public Shared Function GetByKey(StrTable As FMValue, key As String, Optional colidx As Integer = 0) As String
		Dim idx As Integer = colidx
		If idx <= 0 Then idx = 1
		If Not StrTable.IsStringTableType Then Throw New Exception("GetByKey: StrTable do not appear to be a table of strings")
		If StrTable.List.Count = 0 Then Return ""
		If StrTable.List(0).List.Count < idx + 1 Then Throw New Exception("GetByKey: StrTable must have at least " & (idx + 1) & " defined columns")
		' Indexes the rows by column 0 before the keyed lookup. Any error from the lookup is
		' swallowed and reported as key not found just below.
		StrTable.List.SafeSetupHashTableForField("#0")
		Dim item As FMValue = Nothing
		Try
			item = StrTable.List(key)
		Catch ex As Exception
		End Try
		If item Is Nothing Then Throw New Exception("GetByKey - Key not found: " & key)
		Return item.List(idx).ToString()
	End Function

	''' <summary>
	''' Matches the key against the first field of the rows, whose name is taken from the first row.
	''' An empty table returns an empty structure of the list's item type, and a missing key raises
	''' an error.
	''' </summary>
	<Description("Lookup into a table of structures returning the value corresponding to the named field giving a key value in first field"), Category("Data/Tables")> _
	<LicenseLevel(2)> _
	Public Shared Function RowByKey(Table As FMValue, key As String) As FMValue
		Dim ok As Boolean = Table.IsListOfStructureType
		If Not Table.IsListOfStructureType Then Throw New Exception("GetByKey: Table do not appear to be list of structure")
		If Table.List.Count = 0 Then Return FMValue.EmptyStructureValue(Table.List.ItemListTypeName)
		Dim firstOne As FMValue = Table.List(0)
		Table.List.SafeSetupHashTableForField(firstOne.Structure.AllFieldNames().First())
		Dim item As FMValue = Nothing
		Try
			item = Table.List(key)
		Catch ex As Exception
		End Try
		If item Is Nothing Then Throw New Exception("GetByKey - Key not found: " & key)
		Return item
	End Function

#End Region

	' **************************************************************************************************
	' DATABASE QUERY FUNCTIONS
	' **************************************************************************************************
#Region "DATABASE QUERY FUNCTIONS"

	<Description("Execute a database query returning a single string value (Alias of ValFromDBQuery)"), Category("Query/Database")> _
	<LicenseLevel(2)> _
	Public Shared Function ValDB(connstring As String, query As String, Optional defvalue As String = "") As String
		Return ValFromDBQuery(connstring, query, defvalue)
	End Function

	<Description("Execute a database query using a select template having {1} .. {N} parameters"), Category("Query/Database")> _
	<LicenseLevel(2)> _
	Public Shared Function ValDBTpl(connstring As String, querytemplate As String, ParamArray parameters As String()) As String
		' Returns the first value of the query result, or "" when the query yields none.
		Dim accv() As String = ListFromDBQuery(connstring, querytemplate, parameters)
		If accv.Length <= 0 Then Return ""
		Return accv(0)
	End Function

	<Description("Execute a database query returning a list of string values (Alias of ListFromDBQuery)"), Category("Query/Database")> _
	<LicenseLevel(2)> _
	Public Shared Function ListDB(connstring As String, query As String) As String()
		Return ListFromDBQuery(connstring, query)
	End Function

	<Description("Execute a database query using a select template having {1} .. {N} parameters"), Category("Query/Database")> _
	<LicenseLevel(2)> _
	Public Shared Function ListDBTpl(connstring As String, querytemplate As String, ParamArray parameters As String()) As String()
		Return ListFromDBQuery(connstring, querytemplate, parameters)
	End Function

	<Description("Execute a database query returning a 2D table of string values (Alias of TableFromDBQuery)"), Category("Query/Database")> _
	<LicenseLevel(2)> _
	Public Shared Function TableDB(connstring As String, query As String) As String()()
		Return TableFromDBQuery(connstring, query)
	End Function

	<Description("Execute a database query using a select template having {1} .. {N} parameter"), Category("Query/Database")> _
	<LicenseLevel(2)> _
	Public Shared Function TableDBTpl(connstring As String, querytemplate As String, ParamArray parameters As String()) As String()()
		Return TableFromDBQuery(connstring, querytemplate, parameters)
	End Function

	''' <summary>
	''' Turns the {1} .. {N} placeholders of the command's text into parameters holding the N values, in the
	''' order they stand: a placeholder becomes a parameter marker, and a quoted text holding placeholders
	''' becomes one parameter holding that text with the values put in. Other placeholders stay as written.
	''' </summary>
	Private Shared Sub BindTemplateValues(cmd As IDbCommand, values As String())
		' With no values nothing is rewritten, so any placeholders stay in the text as written.
		If values.Length = 0 Then Return
		' An index must start with 1 to 9 and have at most nine digits, so {0} is never a
		' placeholder and CInt cannot overflow.
		Dim placeholder As New System.Text.RegularExpressions.Regex("\{([1-9]\d{0,8})\}")
		' Each match is either a whole single-quoted literal, with doubled quotes allowed inside
		' it, or a bare placeholder; taking a literal as one match is what lets quoted text become
		' a single parameter. Example: "a={1} AND b='x{2}y'" with values 5 and 7 on a SqlCommand
		' becomes "a=@p1 AND b=@p2", where p1 holds "5" and p2 holds "x7y".
		cmd.CommandText = System.Text.RegularExpressions.Regex.Replace(cmd.CommandText, "'(?:[^']|'')*'|\{[1-9]\d{0,8}\}", _
			Function(m) As String
				Dim text As String = m.Value
				' Strips the outer quotes and undoes the doubled-quote escape, so the parameter
				' carries the plain text.
				If text.StartsWith("'") Then text = text.Substring(1, text.Length - 2).Replace("''", "'")
				Dim found As Boolean = False
				text = placeholder.Replace(text, _
					Function(p) As String
						Dim i As Integer = CInt(p.Groups(1).Value)
						' An index beyond the supplied values is left as written and does not
						' count as a substitution.
						If i > values.Length Then Return p.Value
						found = True
						Return values(i - 1)
					End Function)
				' When nothing was substituted, the match goes back unchanged, quotes included,
				' and no parameter is created.
				If Not found Then Return m.Value
				Dim par As IDbDataParameter = cmd.CreateParameter()
				' Names follow the parameter count, so they run p1, p2 and so on in the order the
				' matches occur.
				par.ParameterName = "p" & (cmd.Parameters.Count + 1)
				par.Value = text
				cmd.Parameters.Add(par)
				' SQL Server takes named @ markers and the Oracle client takes : markers. Other
				' providers get a positional "?", which is why the parameters must be added in
				' text order.
				If TypeOf cmd Is System.Data.SqlClient.SqlCommand Then Return "@" & par.ParameterName
				If TypeOf cmd Is System.Data.OracleClient.OracleCommand Then Return ":" & par.ParameterName
				Return "?"
			End Function)
	End Sub

	''' <summary>
	''' Returns one {name, type} pair for each column of the query's result. A bare name with no
	''' space is treated as a table and wrapped in a query that fetches at most one row, or none for
	''' Oracle and ODBC. The connection string may be encrypted or may be a file path, and the
	''' provider is chosen from the string's flags, with OleDb as the fallback. Connection and query
	''' failures are rethrown as exceptions that name the provider.
	''' </summary>
	<Description("Extract schema from a database query with fields name and type, you can use a table name as query"), Category("Query/Database")> _
	<LicenseLevel(2)> _
	Public Shared Function SchemaDB(connstring As String, query As String) As String()()
		Dim result As New List(Of String())()
		Dim con As System.Data.IDbConnection
		Dim IsOracle As Boolean = False
		Dim IsMsSql As Boolean = False
		Dim IsExcel As Boolean = False
		Dim IsOdbc As Boolean = False
		Dim cmd As System.Data.IDbCommand
		Dim reader As System.Data.IDataReader
5:			connstring = CryptUtility.SmartAutoDecrypt(connstring)
		' Text that is not a connection string is taken as a file and turned into an Access
		' connection string.
		If Not DBUtility.IsConnectionString(connstring) Then
10:				connstring = DBUtility.File2AccessConnectionString(connstring, False)
		End If
		' Sets the four provider flags by reference; they choose both the dummy-query form and the
		' connection class.
		DBUtility.GetConnectionStringTypeFlags(connstring, IsOracle, IsMsSql, IsOdbc, IsExcel)
		DBUtility.ClearExtraDbTags(connstring)
		If Not query.Contains(" ") Then
			If IsOracle OrElse IsOdbc Then
				' Example: "Orders" becomes "SELECT * FROM Orders WHERE 1=0" here, and "SELECT TOP
				' 1 * FROM [Orders]" for the other providers.
				query = "SELECT * FROM " & query & " WHERE 1=0" ' generate dummy query
			Else
				query = "SELECT TOP 1 * FROM [" & query & "]" ' generate dummy query
			End If
		End If
		VBNetUtility.RD_DEBUG("RDBasic: SchemaDB: " & query, 2)
20:
		' The provider-specific catches come before the general one, so each error is labelled
		' with its provider.
		Try
			If IsOdbc Then
				con = New System.Data.Odbc.OdbcConnection(connstring)
			ElseIf IsOracle Then
				con = New System.Data.OracleClient.OracleConnection(connstring)
			ElseIf IsMsSql Then
				con = New System.Data.SqlClient.SqlConnection(connstring)
			Else ' IsOleDb
				con = New System.Data.OleDb.OleDbConnection(connstring)
			End If
			con.Open()
		Catch ex As System.Data.OracleClient.OracleException
			Throw New Exception("(Oracle) Cannot connect to database: (" & ex.ErrorCode & ") " & ex.Message)
		Catch ex As System.Data.Odbc.OdbcException
			Throw New Exception("(ODBC) Cannot connect to database: (" & ex.ErrorCode & ") " & ex.Message)
		Catch ex As System.Data.OleDb.OleDbException
			Throw New Exception("(OleDb) Cannot connect to database: (" & ex.ErrorCode & ") " & ex.Message)
		Catch ex As System.Data.SqlClient.SqlException
			Throw New Exception("(MsSql) Cannot connect to database: (" & ex.ErrorCode & ") " & ex.Message)
		Catch ex As Exception
			Throw New Exception("(DB) Cannot connect to database: " & ex.Message)
		End Try
30:
		' The connection is closed on every failure path before the error is rethrown, since the
		' Finally block below has not been entered yet.
		Try
			If IsOdbc Then
				cmd = New System.Data.Odbc.OdbcCommand(query, DirectCast(con, System.Data.Odbc.OdbcConnection))
			ElseIf IsOracle Then
				cmd = New System.Data.OracleClient.OracleCommand(query, DirectCast(con, System.Data.OracleClient.OracleConnection))
			ElseIf IsMsSql Then
				cmd = New System.Data.SqlClient.SqlCommand(query, DirectCast(con, System.Data.SqlClient.SqlConnection))
			Else ' IsOleDb
				cmd = New System.Data.OleDb.OleDbCommand(query, DirectCast(con, System.Data.OleDb.OleDbConnection))
			End If
			reader = cmd.ExecuteReader()
		Catch ex As System.Data.OracleClient.OracleException
			con.Close()
			Throw New Exception("(Oracle) Cannot execute query: (" & ex.ErrorCode & ") " & ex.Message & vbCr & vbLf & "SQL: " & query & vbCr & vbLf)
		Catch ex As System.Data.Odbc.OdbcException
			con.Close()
			Throw New Exception("(ODBC) Cannot execute query: (" & ex.ErrorCode & ") " & ex.Message & vbCr & vbLf & "SQL: " & query & vbCr & vbLf)
		Catch ex As System.Data.OleDb.OleDbException
			con.Close()
			Throw New Exception("(OleDb) Cannot execute query: (" & ex.ErrorCode & ") " & ex.Message & vbCr & vbLf & "SQL: " & query & vbCr & vbLf)
		Catch ex As System.Data.SqlClient.SqlException
			con.Close()
			Throw New Exception("(SQL) Cannot execute query: (" & ex.ErrorCode & ") " & ex.Message & vbCr & vbLf & "SQL: " & query & vbCr & vbLf)
		Catch ex As Exception
			con.Close()
			Throw New Exception("(DB) Cannot execute query: " & ex.Message & vbCr & vbLf & "SQL: " & query & vbCr & vbLf)
		End Try
40:			If reader Is Nothing Then Throw New Exception("Unable to select data from DB")
		Try
			' The result of the single Read is ignored. Names and types come from the reader's
			' column metadata, so a query that returns no rows, such as the WHERE 1=0 form, still
			' gives the schema.
			reader.Read()
			For i As Integer = 0 To reader.FieldCount - 1
				Dim fieldname As String = reader.GetName(i)
				Dim fieldtype As String = reader.GetDataTypeName(i)
				result.Add(New String() {fieldname, fieldtype})
			Next i
		Finally
			' Disposes the reader and command and closes the connection whether or not the loop
			' succeeded.
			reader.Dispose()
			reader = Nothing
			cmd.Dispose()
			cmd = Nothing
			con.Close()
			con.Dispose()
			con = Nothing
		End Try

		Return result.ToArray()
	End Function

#End Region

End Class
