Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDAppContext

''' <summary>
''' A decision node. It holds conditions in insertion order plus an index by condition type, its
''' loop or choice mode, an exit condition and the settings for external table files.
''' </summary>
Public Class FMNode
	Inherits FMElement

	' Node name
	Private m_Name As String
	
	' Contains the node conditions (order is relevant!)
	Private ReadOnly m_Conditions As New List(Of FMCondition)
	' ... and make available also an index to efficiently access conditions by type
	Private ReadOnly m_ConditionHash As New Dictionary(Of FMCondition.E_COND_TYPE, List(Of FMCondition))

	' Count of columns of dynamic tables (0 if no dynamic tables in node) 
	Private m_DynColCount As Integer
	
	' Count of rows of dinamic output tables (always = 0)
	Private ReadOnly m_DynOutRowCount As Integer

	' This is not persisted: if True, if a choice has been taken among the available ones.
	' This prevents a RuleForEveryChoice (on the node) to be executed more than once
	Private m_ChoiceTaken As Boolean

	' Indicates if the node is a Loop one or a Choice node
	Private m_LoopMode As Boolean
	
	' An optional expression that if true after at least one rule is fired on this Node, loop exits
	Private m_ExitCond As SFMExp

	''' <summary>
	''' The Description attributes give the text name for each table source value.
	''' </summary>
	Public Enum E_TABLESOURCE
		<ComponentModel.Description("INTERNAL_BUILTIN")>
		TABLESOURCE_INTERNAL_BUILTIN = 0
		<ComponentModel.Description("EXTERNAL_EXCEL")>
		TABLESOURCE_EXTERNAL_EXCEL = 1
		<ComponentModel.Description("EXTERNAL_EXCEL_TRUTH_AND_WAYS")>
		TABLESOURCE_EXTERNAL_EXCEL_DOUBLE = 2
	End Enum
	
	' Node tables are assumed from configurator default table path
	Private m_TableSource As E_TABLESOURCE 
		
	' If tables are not Configurator built-in, the Excel file to open at load time
	Private m_IncludeFile As SFMExp	
	
	' If tables are not Configurator built-in, Included file last modification date (to check if requires update)
	Private m_IncludeFileDate As Long
	

	' If tables are not Configurator built-in, the Excel file to open at load time (only when tablesource is TABLESOURCE_EXTERNAL_EXCEL_DOUBLE)
	Private m_WaysFile As SFMExp	
	
	' If tables are not Configurator built-in, Included file last modification date (to check if requires update) (only when tablesource is TABLESOURCE_EXTERNAL_EXCEL_DOUBLE)
	Private m_WaysFileDate As Long


	
	' Node options (used by persistency)
	Private m_Options As String
	
	Public ReadOnly Property Name As String
		Get
			Return m_Name
		End Get
	End Property

	Public Sub SetName(ByVal name As String)
		m_Name = name
	End Sub

	Public ReadOnly Property LoopMode As Boolean
		Get
			Return m_LoopMode
		End Get
	End Property

	Public Sub SetLoopMode(mode As Boolean)
		m_LoopMode = mode
	End Sub


	Public ReadOnly Property Options As String
		Get
			Return m_Options
		End Get
	End Property

	Public Sub SetOptions(value As String)
		m_Options = value
	End Sub

	' Gets or sets the ExitCond, the Expression that must evaluate to true in order to break the forEach loop
	Public Property ExitCond As SFMExp
		Get
			Return m_ExitCond
		End Get
		Set(value As SFMExp)
			m_ExitCond = value
		End Set
	End Property

	Public ReadOnly Property TableSource As E_TABLESOURCE
		Get
			Return m_TableSource
		End Get
	End Property

	Public Sub SetTableSource(value As E_TABLESOURCE)
		m_TableSource = value
	End Sub

	' Returns the IncludeFile
	Public Property IncludeFile As SFMExp
		Get
			Return m_IncludeFile
		End Get
		Set(value As SFMExp)
			m_IncludeFile = value
		End Set
	End Property

	' Returns the IncludeFileDate
	Public ReadOnly Property IncludeFileDate As Long
		Get
			Return m_IncludeFileDate
		End Get
	End Property

	Public Sub SetIncludeFileDate(includeFileDate As Long)
		m_IncludeFileDate = includeFileDate
	End Sub

	' Returns the WaysFile
	Public Property WaysFile As SFMExp
		Get
			Return m_WaysFile
		End Get
		Set(value As SFMExp)
			m_WaysFile = value
		End Set
	End Property

	' Returns the WaysFileDate
	Public ReadOnly Property WaysFileDate As Long
		Get
			Return m_WaysFileDate
		End Get
	End Property

	Public Sub SetWaysFileDate(waysFileDate As Long)
		m_WaysFileDate = waysFileDate
	End Sub

	' Returns the number of Column of dynamic tables (0 if no dynamic tables in node)
	Public ReadOnly Property [DynColCount] As Integer
		Get
			Return m_DynColCount
		End Get
	End Property
	
	Public Sub SetDynColCount(value As Integer)
		m_DynColCount = value
	End Sub
		
	' Add a Condition to this Node
	'-------------------------------------------------------------------------------------------------------
	Public Sub AddCondition(ByVal cond As FMCondition)

		Try
			' Add condition to list
			m_Conditions.Add(cond)
			
			' Add condition to IF hash table
			Dim conds As List(Of FMCondition)
			
			' Every condition goes into both m_Conditions and the per-type index. Any other way of
			' adding would let the two fall out of step.
			If m_ConditionHash.ContainsKey(cond.GetCondType()) Then
				' Get the vector of conditions with the same type
				conds = m_ConditionHash(cond.GetCondType())
				' Add the condition to this vector
				conds.Add(cond)
			Else
				' The first condition of a given type creates that type's list.
				conds = New List(Of FMCondition) From {cond}
				m_ConditionHash.Add(cond.GetCondType(), conds)
			End If
			
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
			
	End Sub

	' Returns this Node's Condition number 
	'-------------------------------------------------------------------------------------------------------
	Public Function ConditionsCount(ByVal condType As FMCondition.E_COND_TYPE) As Integer

		Try
			If m_ConditionHash.ContainsKey(condType) Then
				' A type with no conditions gives 0.
				Return m_ConditionHash(condType).Count
			End If
			Return 0

		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
		
	End Function

	' Returns this Node's conditions of the given type
	'-------------------------------------------------------------------------------------------------------
	Public Function Conditions(ByVal condType As FMCondition.E_COND_TYPE) As List(Of FMCondition)
		Try
			' An unknown type gives a new empty list that is not stored, so adding to it leaves
			' the node unchanged. A known type gives the live index list, and adding to that list
			' bypasses m_Conditions.
			If Not m_ConditionHash.ContainsKey(condType) Then
				Return New List(Of FMCondition)
			Else
				Return m_ConditionHash(condType)
			End If
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
		Return Nothing
	End Function

	' Returns  the header condition if any 
	'-------------------------------------------------------------------------------------------------------
	Public Function GetHeaderCondition() As FMCondition
		' If several header conditions exist, only the first one added is returned.
		If Not ConditionsCount(FMCondition.E_COND_TYPE.COND_HEADER) > 0 Then
			Return Nothing
		End If

		Return m_ConditionHash(FMCondition.E_COND_TYPE.COND_HEADER)(0)
	End Function

	' Get all node conditions sorted by type
	Public Function AllSortedConditions() As IEnumerable
		' The result is grouped in this fixed type order, with insertion order kept within each
		' type. For example, OUT, IN, HEADER added in that order come back as HEADER, IN, OUT.
		' Types not listed here are left out.
		Dim result As New ArrayList()
		If m_ConditionHash.ContainsKey(FMCondition.E_COND_TYPE.COND_HEADER) Then
			result.AddRange(m_ConditionHash(FMCondition.E_COND_TYPE.COND_HEADER))
		End If
		If m_ConditionHash.ContainsKey(FMCondition.E_COND_TYPE.COND_IN) Then
			result.AddRange(m_ConditionHash(FMCondition.E_COND_TYPE.COND_IN))
		End If
		If m_ConditionHash.ContainsKey(FMCondition.E_COND_TYPE.COND_VARIABLE) Then
			result.AddRange(m_ConditionHash(FMCondition.E_COND_TYPE.COND_VARIABLE))
		End If
		If m_ConditionHash.ContainsKey(FMCondition.E_COND_TYPE.COND_FUNCTION) Then
			result.AddRange(m_ConditionHash(FMCondition.E_COND_TYPE.COND_FUNCTION))
		End If
		If m_ConditionHash.ContainsKey(FMCondition.E_COND_TYPE.COND_RELFIELD) Then
			result.AddRange(m_ConditionHash(FMCondition.E_COND_TYPE.COND_RELFIELD))
		End If
		If m_ConditionHash.ContainsKey(FMCondition.E_COND_TYPE.COND_RELVALUE) Then
			result.AddRange(m_ConditionHash(FMCondition.E_COND_TYPE.COND_RELVALUE))
		End If
		If m_ConditionHash.ContainsKey(FMCondition.E_COND_TYPE.COND_OUT) Then
			result.AddRange(m_ConditionHash(FMCondition.E_COND_TYPE.COND_OUT))
		End If
		Return result
	End Function


	' Removes all Conditions from this node
	'-------------------------------------------------------------------------------------------------------
	Public Sub RemoveAllConditions()
		' Clear the list
		m_Conditions.Clear()
		' Clear the Hash Table
		m_ConditionHash.Clear()
	End Sub

	' Removes all Conditions of a given type from this node
	'-------------------------------------------------------------------------------------------------------
	Public Sub RemoveAllConditionsByType(ByVal CondType As FMCondition.E_COND_TYPE)
		' The list is copied first because the index entry for this type is removed once all its
		' conditions are gone from m_Conditions.
		If m_ConditionHash.ContainsKey(CondType) Then
		
			' Make a temporary copy since m_Conditions must also be updated and m_ConditionHash is discarded
			Dim tmp As New List(Of FMCondition)
			tmp.AddRange(m_ConditionHash(CondType))
			For Each c As FMCondition In tmp
				' Remove condition from the main collection
				m_Conditions.Remove(c)
			Next c				
			
			' Remove all conditions with given type from the Hash Table
			m_ConditionHash.Remove(CondType)
		End If
	End Sub

	' Property used by the Configurator for diagram proper handling
	Public Property ChoiceTaken As Boolean
		Get
			Return m_ChoiceTaken
		End Get
		Set(value As Boolean)
			m_ChoiceTaken = value
		End Set
	End Property

	' Creates an instance of the class with the given node name, loop mode, exit condition and included files
	'-------------------------------------------------------------------------------------------------------
	Public Sub New(sName As String, LoopMode As Boolean, ExitCond As SFMExp, IncludeFile As SFMExp, lIncludeFileDate As Long,
				   WaysFile As SFMExp, lWaysFileDate As Long)

		' TableSource is not set here, so it starts at TABLESOURCE_INTERNAL_BUILTIN (0), and
		' DynColCount starts at 0.
		m_Name = sName
		m_LoopMode = LoopMode
		m_ExitCond = ExitCond
		' ExitCond must not be Nothing, because IsEmpty is called on it. An empty expression is
		' replaced by the value from SFMExp.EmptyExpression().
		If m_ExitCond.IsEmpty Then
			m_ExitCond = SFMExp.EmptyExpression()
		End If
		m_IncludeFile = IncludeFile
		m_IncludeFileDate = lIncludeFileDate
		m_WaysFile = WaysFile
		m_WaysFileDate = lWaysFileDate
	End Sub
	
End Class
