''' <summary>
''' A named choice that holds its value conditions in the order they were added.
''' </summary>
Public Class FMChoice
	Inherits FMElement

	' Choice name
	Private m_Name As String

	' Vector of conditions
	' A collection of Value conditions (cannot be named ValueConditions, since it is already 
	' used as IEnumerable Property and used by XML serializer. Must avoid circularities)
	Private ReadOnly m_ValueConditions As New List(Of FMValueCondition)
	
	' Returns the Choice name
	Public ReadOnly Property Name() As String
		Get
			Return m_Name
		End Get
	End Property
	
	' Sets the Choice name
	Public Sub SetName(ByVal name As String)
		m_Name = name
	End Sub
	
	' Add a ValueConditionn to this Choice
	'-------------------------------------------------------------------------------------------------------
	Public Sub AddValueCondition(ByVal valueCond As FMValueCondition)
		' No check for Nothing or duplicates, and the entry is appended at the end.
		m_ValueConditions.Add(valueCond)
	End Sub
	
	' Returns this Choice's ValueConditions number 
	'-------------------------------------------------------------------------------------------------------
	Public Function ValueConditionsCount() As Integer
		Return m_ValueConditions.Count
	End Function

	' Returns this Choice's ValueConditions
	Public Function ValueConditions() As List(Of FMValueCondition)
		' Returns the live list, so changes the caller makes to it change this choice.
		Return m_ValueConditions
	End Function
		
	' Removes all Conditions from this choice
	'-------------------------------------------------------------------------------------------------------
	Public Sub RemoveAllValueConditions()
		m_ValueConditions.Clear()
	End Sub

	' Creates an instance of the class with the given choice name
	' ----------------------------------------------------
		Public Sub New(ByVal sName As String)
			m_Name = sName
		End Sub

End Class
