' Holds one condition term made of a definition expression, a three-state expected value and a
' condition operator. The constructor sets all three. FMGroup and FMWhileLoop keep ordered lists
' of these terms.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate

Public Class FMValueCondition
    Inherits FMElement


    Private m_DefCond As SFMExp
    Private m_ValueCond As E_THREESTATE_VALUE
    Private m_Operator As E_CONDITION_OPER


    Public Sub New(definition As SFMExp, value As E_THREESTATE_VALUE, [operator] As E_CONDITION_OPER)
        m_DefCond = definition
        m_ValueCond = value
        m_Operator = [operator]
    End Sub


    ''' <summary>
    ''' DefCond is the only member with an ordinary setter; the expected value and the operator
    ''' change only through their Set methods.
    ''' </summary>
    Public Property DefCond As SFMExp
        Get
            Return m_DefCond
        End Get
        Set(value As SFMExp)
            m_DefCond = value
        End Set
    End Property

    Public ReadOnly Property ValueCond As E_THREESTATE_VALUE
        Get
            Return m_ValueCond
        End Get
    End Property

    Public Sub SetValueCond(value As E_THREESTATE_VALUE)
        m_ValueCond = value
    End Sub

    Public ReadOnly Property [Operator] As E_CONDITION_OPER
        Get
            Return m_Operator
        End Get
    End Property


    Public Sub SetOperator([operator] As E_CONDITION_OPER)
        m_Operator = [operator]
    End Sub

End Class
