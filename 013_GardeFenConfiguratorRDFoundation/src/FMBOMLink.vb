Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility

''' <summary>
''' Links a parent BOM node to a child node, with description, quantity, unit and cost expressions,
''' an ordered list of value conditions and custom display attributes looked up by name regardless
''' of case.
''' </summary>
Public Class FMBOMLink
	Inherits FMElement
	
	' Group Name
	Private m_GroupName As String
	' Node Parent
	Private ReadOnly m_NodeParent As New Node("", GlobalsRD.Enumerate.E_BOM_NODE_TYPE.BOM_NODE_ROOT)
	' Node Child
	Private ReadOnly m_NodeChild As New Node("", GlobalsRD.Enumerate.E_BOM_NODE_TYPE.BOM_NODE_ROOT)
	
	' The BOM description
	Private m_Description As New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.EXP_COMMON)
	' The BOM quantity
	Private m_Qty As New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.EXP_COMMON)
	' The BOM quantity unit of measure
	Private m_QtyUM As New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.EXP_COMMON)
	' The BOM cost
	Private m_Cost As New SFMExp("", GlobalsRD.Enumerate.E_EXP_TYPE.EXP_COMMON)
	' A collection of Value conditions (cannot be named ValueConditions, since it is already 
	' used as IEnumerable Property and used by XML serializer. Must avoid circularities)
	Private ReadOnly m_ValueConditions As New ArrayList(3)
	
	' Contains displayed properties 
	Private m_Attribs As New Hashtable(10, StringComparer.OrdinalIgnoreCase)
	
	
	' Creates an instance of the class
	Public Sub New()
	
	End Sub
	
	' Creates an instance of the class copying BOM properties
	Public Sub New(ByVal nodeParent As Node, ByVal nodeChild As Node, ByVal description As SFMExp,
			  ByVal qty As SFMExp, ByVal qtyUM As SFMExp, ByVal cost As SFMExp)
		' Parent and child are copied field by field into this link's own Node instances, so later
		' changes to the nodes passed in do not reach this link. A Nothing node becomes an
		' empty-named root node.
		MyClass.New()
	
		' Group Name
		m_GroupName = ""
		' Node Parent
		Me.NodeParent.Set(nodeParent)
		' Node Child
		Me.NodeChild.Set(nodeChild)

		' The BOM description
		m_Description = description
		' The BOM quantity
		m_Qty = qty
		' The BOM quantity unit of measure
		m_QtyUM = qtyUM
		' The BOM cost
		m_Cost = cost
		' A collection of Value conditions (cannot be named ValueConditions, since it is already 
		' used as IEnumerable Property and used by XML serializer. Must avoid circularities)
		m_ValueConditions = New ArrayList
		' Contains displayed properties 
		m_Attribs = New Hashtable(StringComparer.OrdinalIgnoreCase)
	End Sub
	
	' Return the BOM Group Name
	Public ReadOnly Property GroupName As String
		Get
			Return m_GroupName
		End Get
	End Property
	' Sets the Group Name
	Public Sub SetGroupName(ByVal groupName As String)
		m_GroupName = groupName
	End Sub
	
	' Return Node Parent
	Public ReadOnly Property NodeParent As Node
		Get
	        ' Returns the live inner node. The property is read-only, so callers change it in
	        ' place through Set or SetName.
	        Return m_NodeParent
		End Get
	End Property
	
	' Return the Node Child
	Public ReadOnly Property NodeChild As Node
		Get
	        Return m_NodeChild
		End Get
	End Property

	' Gets or sets a BOM description attribute
	Public Property Description As SFMExp
		Get
			Return m_Description
		End Get
		Set(value As SFMExp)
			m_Description = value
		End Set
	End Property

	' Gets or sets a BOM qty attribute
	Public Property Qty As SFMExp
		Get
			Return m_Qty
		End Get
		Set(value As SFMExp)
			m_Qty = value
		End Set
	End Property

	' Gets or sets a BOM qtyUM attribute
	Public Property QtyUM As SFMExp
		Get
			Return m_QtyUM
		End Get
		Set(value As SFMExp)
			m_QtyUM = value
		End Set
	End Property
			
	' Gets or sets a BOM cost attribute
	Public Property Cost As SFMExp
		Get
			Return m_Cost
		End Get
			
		Set(ByVal Value As SFMExp)
			m_Cost = Value
		End Set
	End Property

	' *****************************************************************************************
	' *** VALUE CONDITIONS:
	' *****************************************************************************************

	Public ReadOnly Property ValueConditions As IEnumerable
		Get
			' Returns the live list, not a copy.
			Return m_ValueConditions
		End Get
	End Property

	Public Function CountValueConditions() As Integer
		Return m_ValueConditions.Count
	End Function

	Public Sub AddValueCondition(valueCond As FMValueCondition)
		' No check for Nothing or duplicates. Remove takes out only the first equal entry and does
		' nothing if none is found.
		m_ValueConditions.Add(valueCond)
	End Sub

	Public Sub RemoveValueCondition(valueCond As FMValueCondition)
		m_ValueConditions.Remove(valueCond)
	End Sub

	Public Sub RemoveAllValueConditions()
		m_ValueConditions.Clear()
	End Sub
	
	' *****************************************************************************************
	' *** DISPLAY ATTRIBUTES:
	' *****************************************************************************************

	Default Public Property Attribute(attributeName As String) As SFMExp
		Get
			' An unknown name gives Nothing rather than an error. Names match regardless of case,
			' so "Qty" and "qty" are the same key.
			If m_Attribs.ContainsKey(attributeName) Then
				Return DirectCast(m_Attribs(attributeName), SFMExp)
			Else
				Return Nothing
			End If
		End Get
		Set(value As SFMExp)
			' Adds or replaces the entry directly, without the checks that AddAttribute makes.
			m_Attribs(attributeName) = value
		End Set
	End Property

	Public Sub CreateAttributeIfNotExist(attributeName As String, defaultExp As SFMExp)
	
		Try
			' An existing attribute is kept and defaultExp is ignored.
			If Not HasAttribute(attributeName) Then
150:			AddAttribute(attributeName, defaultExp)
				
			End If
			
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
		
	End Sub

	Public Function AllAttributeNames() As String()
		Try
			' The array has one slot per key, so an empty table gives a zero-length array. The
			' order follows Hashtable enumeration, not insertion order.
			Dim nodes As String() = New String(m_Attribs.Keys.Count - 1) {}
			Dim i As Integer = 0
			For Each s As String In m_Attribs.Keys
				nodes(i) = s
				i += 1
			Next
100:		Return nodes
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
		Return Nothing
	End Function

	Public Function HasAttribute(attributeName As String) As Boolean
		Try
100:		Return m_Attribs.Contains(attributeName)
			
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
		
	End Function

	Public Sub AddAttribute(attributeName As String, attributeValue As SFMExp)
		Try
			Select Case attributeName
				Case "ParentCode", "ChildCode", "Description", "Qty", "QtyUM", "Cost"
					Throw New Exception("Attempted to add invalid custom attribute with name " & attributeName)
			End Select
			
			' Adding a name that already exists, in any case, throws ArgumentException, which is
			' passed to ErrHandlerRaise.
			m_Attribs.Add(attributeName, attributeValue)
			
		Catch ex As Exception
			VBNetUtility.ErrHandlerRaise(ex, "")
		End Try
	End Sub
	
	''' <summary>
	''' Exposes the live table. A table set here keeps its own comparer, so lookups stay
	''' case-insensitive only if it was built with one.
	''' </summary>
	Public Property InternalAttributes As Hashtable
		Get
			Return m_Attribs
		End Get
		Set(value As Hashtable)
			m_Attribs = value
		End Set
	End Property
	
	Public Class Node
		Private m_Name As String
		Private m_Type As GlobalsRD.Enumerate.E_BOM_NODE_TYPE
		
		' sets the node
		Public Sub [Set](ByVal NodeFrom As Node)
			
			' A Nothing source resets the node to an empty name and the root type.
			If NodeFrom Is Nothing Then
				[Set]("", GlobalsRD.Enumerate.E_BOM_NODE_TYPE.BOM_NODE_ROOT)
			Else
				[Set](NodeFrom.m_Name, NodeFrom.m_Type)
			End If
		End Sub
		
		' sets the node
		Public Sub [Set](ByVal name As String, ByVal type As GlobalsRD.Enumerate.E_BOM_NODE_TYPE)
			m_Name = name
			m_Type = type
		End Sub
		
		Public Sub SetName(ByVal NewName As String)
			m_Name = NewName
		End Sub
		
		Public ReadOnly Property Name() As String
			Get
				Return m_Name
			End Get
		End Property
		
		Public ReadOnly Property Type() As GlobalsRD.Enumerate.E_BOM_NODE_TYPE
			Get
				Return m_Type
			End Get
		End Property
		
		Public Sub New(ByVal name As String, ByVal type As GlobalsRD.Enumerate.E_BOM_NODE_TYPE)
			m_Name = name
			m_Type = type
		End Sub
		
		Public Function CheckEquals(ByVal node As Node) As Boolean
			If node Is Nothing Then
				Return False
			End If
			' The VB string operator treats Nothing and "" as equal, so these two names compare
			' the same.
			If Name <> node.Name Then
				Return False
			End If
			If Not Type = node.Type Then
				Return False
			End If
			Return True
		End Function
	End Class
End Class
