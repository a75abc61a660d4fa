''' <summary>
''' An if-then-else block that keeps its value conditions in the order they were added.
''' </summary>
Public Class FMIfThenElse
	Inherits FMElement

	' Vector of conditions
	' A collection of Value conditions (cannot be named ValueConditions, since it is already 
	' used as IEnumerable Property and used by XML serializer. Must avoid circularities)
	Private ReadOnly m_ValueConditions As List(Of FMValueCondition)
	
	' Add a ValueConditionn to this element
	'-------------------------------------------------------------------------------------------------------
	Public Sub AddValueCondition(ByVal valueCond As FMValueCondition)
		m_ValueConditions.Add(valueCond)
	End Sub
	
	' Returns this element's ValueConditions number 
	'-------------------------------------------------------------------------------------------------------
	Public Function ValueConditionsCount() As Integer
		Return m_ValueConditions.Count
	End Function

	' Returns this element's ValueConditions
	Public Function ValueConditions() As List(Of FMValueCondition)
		' Returns the live list, not a copy.
		Return m_ValueConditions
	End Function
		
	' Removes all Conditions from this element
	'-------------------------------------------------------------------------------------------------------
	Public Sub RemoveAllValueConditions()
		m_ValueConditions.Clear()
	End Sub

	Public Sub New()
		' The list is created here, so ValueConditions never returns Nothing.
		m_ValueConditions = New List(Of FMValueCondition)
	End Sub
	
End Class
