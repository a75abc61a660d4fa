''' <summary>
''' The predefined values of a type, each with its alias (prompt) and options (tags), in the order
''' they were added.
''' </summary>
Public Class FMTypeValues
    Private ReadOnly m_ValItems As New ArrayList

    Public Sub AddValue(ByVal valueExp As SFMExp, ByVal aliasExp As SFMExp, ByVal optionExp As SFMExp)
        m_ValItems.Add(New SFMValItem(valueExp, aliasExp, optionExp))
    End Sub

    Public ReadOnly Property ValItemArrayList As ArrayList
        Get
            Return m_ValItems
        End Get
    End Property
End Class
