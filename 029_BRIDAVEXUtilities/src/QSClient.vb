' Opens a versioned quick-select rule database and turns a document's cross-reference property
' values into a DNF filter that picks matching catalogue elements. The constructor copies the
' current .qs and .dll pair to a temp folder, attaches the .qs copy as a LocalDB catalog, loads
' the .dll, reads the database properties and caches every Rule row. GetQSFilter then runs three
' nested levels: category element rows become terms, their output characteristic rows become
' clauses, and each clause value comes from invoking a rule function in the loaded assembly. All
' queries share one adapter and connection, and each level clears its table after use.
Imports AlleVia.Common

Imports BRIDAVEX.Base.FileServer
Imports BRIDAVEX.Base.DB.Executive
Imports BRIDAVEX.Base

Public Class QSClient
	Inherits QSCore
	Implements IDisposable

#Region "declarations"

	' vars
	Protected asmQS As Reflection.Assembly
	' conncetivity
	Protected myConn As SqlClient.SqlConnection
	''' <summary>
	''' A single adapter and command serve every query, and each step overwrites CommandText before
	''' filling, so two filter builds must not interleave on one instance.
	''' </summary>
	Protected adapt As SqlClient.SqlDataAdapter
	' database format version
	Protected QSVersion As I_QSDBVersion

#End Region

#Region "constructors"

	' QSPath - path where dll and qs file are located
	Public Sub New(QSPath As String)
		MyBase.New(QSPath)

		' thisVer stays 0 unless some version number occurs on at least two QuickSelect files in
		' QSPath.
		If (thisVer = 0) Then
			Throw New QSException(Singleton(Of LRS).Instance("strNoQSPair", "#<strNoQSPair>"))
		End If

		' conncection to database containing data 
		myConn = New SqlClient.SqlConnection("Data Source=(LocalDB)\v11.0;" _
			  & "Initial Catalog=" & LocalDbSupport.GetNormalizedNameFromPath(getLocalSource()) & ";" _
			  & "Integrated Security=True")

		' load method finder class
		asmQS = Reflection.Assembly.LoadFrom(getLocalDll())

		' adapt used for all database actions
		adapt = New SqlClient.SqlDataAdapter(New SqlClient.SqlCommand)
		adapt.SelectCommand.Connection = myConn

		' The connection is opened here because LoadDBProps may call ExecuteScalar, which needs an
		' open connection, unlike Fill.
		myConn.Open()
		Try
			LoadDBProps(adapt)

			' load data into in memory database
			adapt.SelectCommand.CommandText = String.Format(SELECT_ALL, QSList.Rule.TableName)
			adapt.Fill(QSList.Rule)
		Catch
			' The object is never handed back when construction fails, so Dispose would never run;
			' the connection is released here before rethrowing.
			myConn.Dispose()
			Throw
		End Try

		' initialize version of in memory database
		Select Case DBVersion
			' LoadDBProps falls back to Version values 0 and 1, which map to these two cases.
			Case DBVersionEnum.DBV_6_0
				QSVersion = New QSVersion6_0
			Case DBVersionEnum.DBV_6_5
				QSVersion = New QSVersion6_5
		End Select
	End Sub

#End Region

#Region "local files"

	' local .dll file
	Protected Function getLocalDll() As String
		Return getLocalFile(FileDll)
	End Function

	' local .mdf file
	Protected Function getLocalSource() As String
		Return getLocalFile(FileSource)
	End Function

	' local copy of a server file
	Protected Shared Function getLocalFile(srvFile As String) As String
		' The local copy keeps the server file name, so a newer version (for example
		' QuickSelect.3.qs replacing QuickSelect.2.qs) gets a new name and triggers a fresh copy.
		Dim localFile As String = BuildPath(tmpDir, GetFileName(srvFile))
		If Not FileExists(localFile) Then
			' The old files are listed before the copy so that the file just copied is not among
			' those deleted below.
			Dim oldFiles As String() = GetFiles(tmpDir, "QuickSelect*" & GetExtensionName(srvFile), False)
			Copy(srvFile, localFile, True)

			For Each file As String In oldFiles
				Try
					' Failures are ignored, so a stale copy still held open (for example by
					' LocalDB) simply stays behind.
					DeleteFile(file, True)
				Catch ex As Exception
				End Try
			Next file
		End If
		Return localFile
	End Function
	Protected Shared tmpDir As String = BRIDAVEX.Base.FileServer.GetTempDirectory()

#End Region

#Region "version"

#End Region

#Region "filter construction"

	' returns filter that selects elements for given document
	Public Function GetQSFilter(doc As BRIDAVEX.Document.DBDocument, Optional CSName As String = "") As BRIDAVEX.Base.DNFFilter
		' A document that is missing or not yet stored (ID of 0 or less) yields Nothing rather
		' than an empty filter.
		If doc Is Nothing OrElse doc.ID <= 0 Then Return Nothing
		Dim cat As BRIDAVEX.Base.I_Category = New BRIDAVEX.Document.Category
		BRIDAVEX.Base.DB.DBCat.LoadCat(doc.ID_Cat, cat)
		Dim docInfo As BRIDAVEX.Base.CatValues = New BRIDAVEX.Base.CatValues(cat.GUIDVer)
		For Each pvt As PropValTwin In doc.Properties
			' Only cross-reference properties become input characteristics; every other property
			' class is skipped.
			If pvt.SmapTyp = AlleVia.Common.Streams.PROP_CLASS.XREF Then
				Dim cpd As BRIDAVEX.Document.CatPropDict = BRIDAVEX.Document.DBCache.CatProp()
				Dim prop As I_SMAPProperty = cpd(doc.ID_Cat, pvt.Id_prop)
				Dim charValue As BRIDAVEX.Base.CharValue = New BRIDAVEX.Base.CharValue(prop.GUIDProp)
				' String unit classes take the text value; all others take the first numeric
				' value.
				charValue.Value = IIf(AlleVia.Common.Streams.UnitMan.UnitClassVarType(prop.UnitClass) = AlleVia.Common.Streams.VAR_TYPE.Str, pvt.strVal, pvt.numVal(0))
				docInfo.Add(charValue)
			End If
		Next
		Return GetQSFilter(docInfo, CSName)
	End Function

	' returns filter selecting all selected cat. elements
	Public Function GetQSFilter(docInfo As BRIDAVEX.Base.CatValues, Optional CSName As String = "") As BRIDAVEX.Base.DNFFilter
		' Fill appends to CatElement, so the table is cleared after the loop to keep rows from one
		' call out of the next.
		adapt.SelectCommand.CommandText = QSVersion.GetFilterCommand(Me.QSList, docInfo, CSName)
		adapt.Fill(QSList.CatElement)
		Dim filter As New BRIDAVEX.Base.DNFFilter
		For Each catRow As QSListSet.CatElementRow In QSList.CatElement
			' Each category element row becomes one OR-ed term of the DNF filter.
			filter.Add(getTerm(catRow, docInfo))
		Next
		QSList.CatElement.Clear()
		Return filter
	End Function

	' edit this for each custom filter case
	Protected Function getTerm(catRow As QSListSet.CatElementRow, docInfo As BRIDAVEX.Base.CatValues) As BRIDAVEX.Base.DNFFilterTerm

		' Loads only the output characteristic rows of this category element; they are read
		' through the row relation and cleared after use.
		adapt.SelectCommand.CommandText = String.Format(SELECT_NUM, QSList.OutCharElement.TableName, QSList.OutCharElement.IDCatColumn.ColumnName, catRow.ID)
		adapt.Fill(QSList.OutCharElement)
		Dim ChOutCat As QSListSet.OutCharElementRow() = catRow.GetOutCharElementRows

		Dim catList As BRIDAVEX.Base.CatList = GetCatList(catRow)

		Dim term As New BRIDAVEX.Base.DNFFilterTerm(catList)

		For Each outChar As QSListSet.OutCharElementRow In ChOutCat
			term.Add(getClause(outChar, docInfo))
		Next

		QSList.OutCharElement.Clear()

		Return term
	End Function

	' get continuation candidates
	Protected Function getClause(outChar As QSListSet.OutCharElementRow, docInfo As BRIDAVEX.Base.CatValues) As BRIDAVEX.Base.FilterClause

		' Parameter rows are fetched once per rule and stay cached, because the Parameter table is
		' never cleared; a rule with an empty LastParamName has no parameters.
		If outChar.RuleRow.LastParamName > "" AndAlso outChar.RuleRow.GetParameterRows.Length = 0 Then
			' fill params
			adapt.SelectCommand.CommandText = String.Format(SELECT_NUM, QSList.Parameter.TableName, QSList.Parameter.IDRuleColumn.ColumnName, outChar.RuleRow.ID)
			adapt.Fill(QSList.Parameter)
		End If
		' map out char to in chars
		adapt.SelectCommand.CommandText = String.Format(SELECT_NUM, QSList.InCharOrder.TableName, QSList.InCharOrder.IDOutCharColumn.ColumnName, outChar.ID)
		adapt.Fill(QSList.InCharOrder)

		Dim rule As QSListSet.RuleRow = outChar.RuleRow

		Dim paramCount = rule.GetParameterRows().Length
		' Parameters form a chain from LastParamName back through PrevName, so args is filled from
		' the end: for a, b, c with LastParamName c, args(2)=c, args(1)=b, args(0)=a. With zero
		' parameters, args is empty and the loop is skipped.
		Dim pos As Integer = paramCount - 1
		Dim paramRow As QSListSet.ParameterRow = QSList.Parameter.FindByNameIDRule(rule.LastParamName, rule.ID)
		Dim args(pos) As Object
		While pos >= 0
			' get value for parameter name from SMAP
			If paramRow Is Nothing Then Throw New QSException(String.Format("No parameter entry for rule '{0}'.", rule.Name))
			' find Chars connected to params...
			Dim inCharSet As QSListSet.InCharOrderRow = QSList.InCharOrder.FindByIDOutCharIDParam(outChar.ID, paramRow.ID)
			' The mapping is keyed by output characteristic and parameter, so one rule can read
			' different input characteristics for different outputs.
			If inCharSet Is Nothing Then Throw New QSException(String.Format("No char. mapping for rule '{0}', parameter '{1}', in cat. '{2}', out cat. '{3}', out char. '{4}'.", rule.Name, paramRow.Name, outChar.CatElementRow.InCatGUID, outChar.CatElementRow.OutCatGUID, outChar.OutCharGUID))
			' get related Char. values
			Dim charValue As BRIDAVEX.Base.CharValue = docInfo(inCharSet.InCharGUID)
			If charValue Is Nothing Then Throw New QSException(String.Format("Value for charact. GUID='{0}' required as input parameter.", inCharSet.InCharGUID))
			args(pos) = charValue.Value
			paramRow = QSList.Parameter.FindByNameIDRule(paramRow.PrevName, rule.ID)
			pos -= 1
		End While
		' continuation candidate
		Dim res As BRIDAVEX.Base.FilterClauseGUID = New BRIDAVEX.Base.FilterClauseGUID(outChar.OutCharGUID)
		res.Comparator = outChar.Comparation
		' The rule name is called as a shared method of the QuickFunctions type in the loaded
		' .dll, and its return value is what the clause compares against.
		res.Value = asmQS.GetType(CLASS_NAME).InvokeMember(rule.Name, Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, args)
		QSList.InCharOrder.Clear()
		Return res
	End Function

	Protected Shared Function GetCatList(rowCat As QSListSet.CatElementRow) As BRIDAVEX.Base.CatList
		' VERSION_ALL (-1) builds a GUID-only list that matches any version of the output
		' category; any other value pins the exact version.
		If rowCat.OutCatVer = VERSION_ALL Then
			Dim catList As New BRIDAVEX.Base.CatListGUID
			catList.Add(rowCat.OutCatGUID)
			Return catList
		Else
			Dim catList As New BRIDAVEX.Base.CatListGUIDVer
			catList.Add(New BRIDAVEX.Base.GUIDVer(rowCat.OutCatGUID, rowCat.OutCatVer))
			Return catList
		End If
	End Function

#End Region

#Region "Dispose"

	''' <summary>
	''' Exceptions from closing are swallowed, so disposing twice or after a failed open does not
	''' throw.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Try
			myConn.Close()
			myConn.Dispose()
		Catch ex As Exception

		End Try
	End Sub

#End Region

#Region "Version depnedant classes"

	Protected Class QSVersion6_0
     Implements I_QSDBVersion

		Public Function GetFilterCommand(QSList As QSListSet, docInfo As BRIDAVEX.Base.CatValues, CSName As String) As String Implements I_QSDBVersion.GetFilterCommand
       ' Format 6.0 has no category version column and matches only on the input category GUID and
       ' coordinate name, with single quotes in CSName doubled.
       Return String.Format(SELECT_STR_STR, QSList.CatElement.TableName, _
	QSList.CatElement.InCatGUIDColumn.ColumnName, docInfo.CategoryGUIDVer.GUID, _
	QSList.CatElement.CoordinateColumn.ColumnName, Replace(CSName, "'", "''"))
		End Function
	End Class

	Protected Class QSVersion6_5
     Implements I_QSDBVersion

		Public Function GetFilterCommand(QSList As QSListSet, docInfo As BRIDAVEX.Base.CatValues, CSName As String) As String Implements I_QSDBVersion.GetFilterCommand
       ' Matches either the document's category version or VERSION_ALL; a category at version 4
       ' gives "(InCatVer=4) OR (InCatVer=-1)".
       Return String.Format(SELECT_STR_NUM2VAL_STR, QSList.CatElement.TableName, _
	QSList.CatElement.InCatGUIDColumn.ColumnName, docInfo.CategoryGUIDVer.GUID, _
	QSList.CatElement.InCatVerColumn.ColumnName, docInfo.CategoryGUIDVer.Version.ToInteger, VERSION_ALL, _
	QSList.CatElement.CoordinateColumn.ColumnName, Replace(CSName, "'", "''"))
		End Function
	End Class

	Protected Interface I_QSDBVersion

		Function GetFilterCommand(QSList As QSListSet, docInfo As BRIDAVEX.Base.CatValues, CSName As String) As String

	End Interface

#End Region

End Class

''' <summary>
''' Carries only a message; the rule and mapping lookups above raise it to name the missing entry.
''' </summary>
Public Class QSException
	Inherits Exception
	Public Sub New(message As String)
		MyBase.New(message)
	End Sub
End Class
