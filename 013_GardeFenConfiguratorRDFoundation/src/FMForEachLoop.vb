''' <summary>
''' A for-each loop over an array expression. The three variable names receive the item, count and
''' index on each pass. It also carries a direction flag, a by-reference flag and an optional exit
''' condition.
''' </summary>
Public Class FMForEachLoop
	Inherits FMElement

	''' <summary>
	''' The array expression to iterate
	''' </summary>
	Private m_ArrayValue As SFMExp

	''' <summary>
	''' Name of the variable used to get the iteration element inside the ForEach loop
	''' </summary>
	Private m_ItemVarRef As String
	''' <summary>
	''' Name of the variable used to get the iteration index inside the ForEach loop
	''' </summary>
	Private m_CountVarRef As String
	''' <summary>
	''' Name of the variable used to get the element index inside the ForEach loop
	''' </summary>
	Private m_IndexVarRef As String


	''' <summary>
	''' Backward indication
	''' </summary>
	Private m_Backward As Boolean

	''' <summary>
	''' ByRefMode indication
	''' </summary>
	Private m_ByRefMode As Boolean

	''' <summary>
	''' The optional Exit Condition (if True, the loop is interrupted when condition is satisfied)
	''' </summary>
	Private m_ExitCond As SFMExp

	' Returns the ForEach variable references
	''' <summary>
	''' Returns the ItemVarRef
	''' </summary>
	Public ReadOnly Property ItemVarRef() As String
		Get
			Return m_ItemVarRef
		End Get
	End Property
	''' <summary>
	''' Set ItemVarRef
	''' </summary>
	Public Sub SetItemVarRef(ByVal value As String)
		m_ItemVarRef = value
	End Sub
	''' <summary>
	''' Returns the CountVarRef property 
	''' </summary>
	Public ReadOnly Property CountVarRef() As String
		Get
			Return m_CountVarRef
		End Get
	End Property
	''' <summary>
	''' Set CountVarRef
	''' </summary>
	Public Sub SetCountVarRef(ByVal value As String)
		m_CountVarRef = value
	End Sub
	''' <summary>
	''' Returns the IndexVarRef property
	''' </summary>
	Public ReadOnly Property IndexVarRef() As String
		Get
			Return m_IndexVarRef
		End Get
	End Property
	''' <summary>
	''' Set IndexVarRef
	''' </summary>
	Public Sub SetIndexVarRef(ByVal value As String)
		m_IndexVarRef = value
	End Sub


	' Returns the Array to iterate
	Public Property ArrayValue As SFMExp
		Get
			Return m_ArrayValue
		End Get
		Set(value As SFMExp)
			m_ArrayValue = value
		End Set
	End Property

	'Returns the ExitCond, the Expression that must evaluate to true in order to break the foreach Loop
	Public Property ExitCond As SFMExp
		Get
			Return m_ExitCond
		End Get
		Set(value As SFMExp)
			' Unlike the constructor, this setter stores the value as given. An empty expression
			' is not replaced.
			m_ExitCond = value
		End Set
	End Property

	''' <summary>
	''' Returns the Backward propery
	''' </summary>
	Public ReadOnly Property Backward() As Boolean
		Get
			Return m_Backward
		End Get
	End Property
	''' <summary>
	''' Set Backward
	''' </summary>
	Public Sub SetBackward(ByVal value As Boolean)
		m_Backward = value
	End Sub
	''' <summary>
	''' Returns the ByRefMode property
	''' </summary>
	Public ReadOnly Property ByRefMode() As Boolean
		Get
			Return m_ByRefMode
		End Get
	End Property
	''' <summary>
	''' Set ByRefMode
	''' </summary>
	Public Sub SetByRefMode(ByVal value As Boolean)
		m_ByRefMode = value
	End Sub

	' Creates a ForEachLoop
	' ---------------------
	Public Sub New(ByVal ArrayValue As SFMExp, ByVal ItemVarRef As String, ByVal CountVarRef As String, ByVal IndexVarRef As String, ByVal Backward As Boolean, ByVal ByRefMode As Boolean, ByVal ExitCond As SFMExp)
		' The variable names are stored as given, with no check for Nothing or empty.
		m_ArrayValue = ArrayValue
		m_ItemVarRef = ItemVarRef
		m_CountVarRef = CountVarRef
		m_IndexVarRef = IndexVarRef
		m_Backward = Backward
		m_ByRefMode = ByRefMode
		m_ExitCond = ExitCond
		' ExitCond must not be Nothing, because IsEmpty is called on it. Any empty expression is
		' replaced by the value from SFMExp.EmptyExpression().
		If m_ExitCond.IsEmpty Then
			m_ExitCond = SFMExp.EmptyExpression()
		End If
	End Sub

End Class
