' Supplies the shared groundwork for quick-select clients: constants for file names and SQL
' templates, detection of the newest complete file version, and reading of the database format
' version. The constructor scans QSPath and sets thisVer, and the file-name properties build their
' paths from that value. The property table filled by LoadDBProps backs DBVersion. Derived classes
' must call LoadDBProps on an open connection before reading DBVersion, or it reports 6.0.
Imports System.CodeDom.Compiler
Imports BRIDAVEX.Base.FileServer
Imports BRIDAVEX.Base

Imports AlleVia.Common

Public MustInherit Class QSCore

#Region "Fixed params"

	Public Const CLASS_NAME As String = "QuickFunctions"
	Public Const FILE_NAME As String = "QuickSelect"
	Public Const DLL_EXT As String = "dll"
	Public Const SRC_EXT As String = "qs"
   Public Const SRCQSE_EXT As String = "qse"
	''' <summary>
	''' Stored in a category version column to mean the row applies to every version of that
	''' category.
	''' </summary>
	Public Const VERSION_ALL As Integer = -1
	' SELECT strings constants
	Protected Const SELECT_ALL As String = "SELECT * FROM {0}"
	Protected Const SELECT_NUM As String = "SELECT * FROM {0} WHERE {1}={2}"
	Protected Const SELECT_STR_STR As String = "SELECT * FROM {0} WHERE ({1}='{2}') AND ({3}='{4}')"
	''' <summary>
	''' Placeholder 3 appears twice, so a single column is compared with both the exact version {4}
	''' and the wildcard {5}.
	''' </summary>
	Protected Const SELECT_STR_NUM2VAL_STR As String = "SELECT * FROM {0} WHERE ({1}='{2}') AND (({3}={4}) OR ({3}={5}))" _
		& " AND ({6}='{7}')"
	Protected Const DB_VERSION_KEY As String = "Version"

	' characteristic value types
	Public Enum CharType As Integer
		T_DOUBLE = 0
		T_STRING = 1
	End Enum

	''' <summary>
	''' Indexed by CharType, so types(CharType.T_STRING) is "String".
	''' </summary>
	Public Shared types As String() = New String() {"Double", "String"}

	' db format versions
	Public Enum DBVersionEnum As Integer
		DBV_6_0 = 0
		DBV_6_5 = 1
	End Enum

	' db versions
	Protected firstVer As Integer = 0
	''' <summary>
	''' Highest version that has a complete file set; 0 means none was found.
	''' </summary>
	Protected thisVer As Integer = 0

	' location of dll, mdf files (.qs and .dll)
	Protected QSPath As String

#End Region

#Region "constructors"

	' constructor initializing paths to asstes
	' and initializing caching of latest versions
	Public Sub New(QSPath As String)

		Me.QSPath = QSPath
		initVersions()

	End Sub

	Protected QSList As QSListSet = New QSListSet
	Protected QSListDBOrder As DataTable() = New DataTable() {QSList.CatElement, QSList.Rule, _
		QSList.OutCharElement, QSList.Parameter, QSList.InCharOrder}

	Public ReadOnly Property QSSet As QSListSet
		Get
			Return QSList
		End Get
	End Property

	Public ReadOnly Property DBVersion As DBVersionEnum
		Get
			Dim propRow As QSListSet._PropertyRow = QSList._Property.FindByKey(DB_VERSION_KEY)
			If propRow Is Nothing Then
				Return DBVersionEnum.DBV_6_0
			Else
				' The stored text is converted with CInt, so "1" gives DBV_6_5; a missing Version
				' row means the oldest format.
				Return CInt(propRow.Value)
			End If
		End Get
	End Property

#End Region


#Region "determining file version numbers"

	Protected Sub initVersions()
		Dim files As String() = GetFiles(QSPath, "QuickSelect*", False)
		Dim versions As ArrayList = New ArrayList
		Dim historicVers As ArrayList = New ArrayList
		For Each file As String In files
			Dim ver As Integer = getVersion(file)
			' A version counts as complete only when at least two files share it, such as
			' QuickSelect.3.qs and QuickSelect.3.dll. Files .1.qs, .2.qs, .2.dll, .3.qs and .3.dll
			' give firstVer 2 and thisVer 3.
			If versions.Contains(ver) Then
				historicVers.Add(ver)
			Else
				versions.Add(ver)
			End If
		Next
		If historicVers.Count > 0 Then
			historicVers.Sort()
			firstVer = CInt(historicVers.Item(0))
			thisVer = CInt(historicVers.Item(historicVers.Count - 1))
		End If
	End Sub

	Protected Sub LoadDBProps(adapt As SqlClient.SqlDataAdapter)
		' load new Props
		adapt.SelectCommand.CommandText = String.Format(SELECT_ALL, QSList._Property.TableName)

		' apply db version info
		Try
			adapt.Fill(QSList._Property)
		Catch ex As Exception
			' When the property table cannot be read, the format is inferred by probing whether
			' CatElement has a category version column.
			adapt.SelectCommand.CommandText = String.Format(SELECT_NUM, _
				QSList.CatElement.TableName, QSList.CatElement.InCatVerColumn.ColumnName, VERSION_ALL)
			Try
				' The query runs only if the version column exists, which identifies the newer
				' format; the result itself is ignored.
				adapt.SelectCommand.ExecuteScalar()
				' version 1+ with rows
				QSList._Property.Add_PropertyRow(DB_VERSION_KEY, CStr(1))
			Catch ex2 As Exception
				' version 0 without rows
				QSList._Property.Add_PropertyRow(DB_VERSION_KEY, CStr(0))
			End Try
		End Try

	End Sub

#End Region

#Region "Files namings"

	Protected ReadOnly Property FileSource As String
		Get
			' For thisVer 3 this builds QSPath\QuickSelect.3.qs.
			Return AddExtension(getFilePathWithoutExt(thisVer), SRC_EXT)
		End Get
	End Property

   Public ReadOnly Property FileSourceQSE As String
     Get
       Return AddExtension(getFilePathWithoutExt(thisVer), SRCQSE_EXT)
     End Get
   End Property

	Protected ReadOnly Property FileDll As String
		Get
			Return AddExtension(getFilePathWithoutExt(thisVer), DLL_EXT)
		End Get
	End Property

	Protected Function getFilePathWithoutExt(version As Integer) As String
		Return BuildPath(QSPath, AddExtension(FILE_NAME, CStr(version)))
	End Function

	Protected Shared Function getVersion([file] As String) As Integer
		' Reads the number between the two dots, so "QuickSelect.3.dll" gives 3; a non-numeric
		' middle part makes CInt throw.
		Return CInt(GetExtensionName(GetFileNameWithoutExtension([file])))
	End Function

#End Region

End Class

''' <summary>
''' Exposes the compiler error collection of a failed compilation; no message is passed to the base
''' exception.
''' </summary>
Public Class CompilerException
	Inherits Exception
	Private errs As CompilerErrorCollection

	Public Sub New(cr As CompilerResults)
		errs = cr.Errors
	End Sub

	Public ReadOnly Property CompileErrors() As CompilerErrorCollection
		Get
			Return errs
		End Get
	End Property
End Class
