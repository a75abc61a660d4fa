' Describes a loop element as either a WHILE or a DO UNTIL loop, with an ordered list of value
' conditions. The constructor creates the empty list before any condition can be added.
Imports System.ComponentModel

Public Class FMWhileLoop
    Inherits FMElement

    Private m_LoopType As E_LOOPTYPE
    Private ReadOnly m_ValueConditions As List(Of FMValueCondition)

    Public Enum E_LOOPTYPE
        <Description("WHILE")> LOOPTYPE_WHILE
        <Description("DO UNTIL")> LOOPTYPE_DOUNTIL
    End Enum

    Public Property LoopType As E_LOOPTYPE
        Get
            Return m_LoopType
        End Get
        Set(value As E_LOOPTYPE)
            m_LoopType = value
        End Set
    End Property

    Public Sub AddValueCondition(valueCond As FMValueCondition)
        m_ValueConditions.Add(valueCond)
    End Sub

    Public Function ValueConditionsCount() As Integer
        Return m_ValueConditions.Count
    End Function

    ''' <summary>
    ''' This returns the live list itself, so edits made through it act on the loop directly.
    ''' </summary>
    Public Function ValueConditions() As List(Of FMValueCondition)
        Return m_ValueConditions
    End Function

    Public Sub RemoveAllValueConditions()
        m_ValueConditions.Clear()
    End Sub


    ''' <summary>
    ''' The list must exist before AddValueCondition or ValueConditionsCount is called; creating it
    ''' here guarantees that for every instance.
    ''' </summary>
    Public Sub New(eLoopType As E_LOOPTYPE)
        m_ValueConditions = New List(Of FMValueCondition)
        m_LoopType = eLoopType
    End Sub

End Class
