' Splits a slash-separated category path into an ordered list of Category objects, one per level,
' and exposes them by zero-based index, count and a custom enumerator. The enumerator walks the
' helper's own ArrayList and starts before the first item, so MoveNext must succeed before Current
' holds a Category.
Option Strict On
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Namespace Global.GardeFen.Configurator.RDAppContext
Public Class Category
    Private ReadOnly m_Text As String

    Friend Sub New(ByVal text As String)
        m_Text = text
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return m_Text
        End Get
    End Property

End Class

Public Class CategoryHelper
    Private Const Sep As Char = "/"c
    Private ReadOnly m_Categories As New ArrayList

    Public Sub New(ByVal fullCategory As String)
        ' Split keeps empty segments, so "a//b" gives three levels with an empty middle one, and
        ' an empty string gives one empty level.
        Dim arr() As String = fullCategory.Split(Sep)
        For Each lev As String In arr
            m_Categories.Add(New Category(lev))
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Category
        Get
            Return CType(m_Categories(index), Category)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Categories.Count
        End Get
    End Property

    ''' <summary>
    ''' A public GetEnumerator lets For Each iterate the helper directly, yielding each Category as
    ''' Object.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator
        Return New CategoryEnumerator(m_Categories)
    End Function

    Public Class CategoryEnumerator
        Implements System.Collections.IEnumerator

        Private ReadOnly m_catList As ArrayList
        Private currentItem As Object
        Private index As Integer

        Public Sub New(ByVal catList As ArrayList)
            m_catList = catList
            index = -1
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return currentItem
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If m_catList Is Nothing Then Return False
            ' Index advances even past the end, so later calls keep returning False.
            index += 1
            If index > m_catList.Count - 1 Then
                Return False
            Else
                ' Current only changes here, so after a False result it still holds the last item.
                currentItem = m_catList.Item(index)
                Return True
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            index = -1
        End Sub
    End Class
End Class
End Namespace
