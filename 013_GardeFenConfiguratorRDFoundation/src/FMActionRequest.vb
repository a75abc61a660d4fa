' Carries an action name and its parameter values to the code that runs the action. The values are
' indexed by name in a Hashtable so the typed getters can find them. The table compares names
' case-sensitively. Missing parameters read as Nothing, "" or 0, so ContainsPar is how to tell an
' absent parameter from a stored zero.
#Region "Imports statements"

Imports System.Collections
Imports GardeFen.VisualBasic
Imports GardeFen.VisualBasic.Utility

#End Region

Public Class FMActionRequest
#Region "Private variables"

    Private ReadOnly m_ActionName As String
    Private ReadOnly m_ParValues As SFMNamedValue()
    Private ReadOnly m_ParNames As Hashtable

#End Region

#Region "Constructors"

    ''' <summary>
    ''' A duplicate name makes Hashtable.Add throw, and a Nothing array makes the loop throw. Both
    ''' go to ErrHandlerRaise, with only the entries before the failure indexed.
    ''' </summary>
    Public Sub New(actionName As String, parValues As SFMNamedValue())
        Try
10:             m_ActionName = actionName
20:             m_ParValues = parValues
30:             m_ParNames = New Hashtable()
40:             For Each namedValue As SFMNamedValue In parValues
50:                 m_ParNames.Add(namedValue.Name, namedValue)
            Next
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

#End Region

#Region "ActionName, ParValues - ParValueToArray"

    Public ReadOnly Property ActionName() As String
        Get
            Return m_ActionName
        End Get
    End Property

    Public Function GetParValue(parName As String) As FMValue
        Try
            ' A null parName makes ContainsKey throw, and the empty Catch turns that into Nothing.
            If m_ParNames.ContainsKey(parName) Then Return DirectCast(m_ParNames(parName), SFMNamedValue).Value
        Catch
        End Try
        Return Nothing
    End Function

    Public Function ContainsPar(parName As String) As Boolean
        Return m_ParNames.ContainsKey(parName)
    End Function

    Public Function GetParValueStr(parName As String) As String
        Dim parValue As FMValue = GetParValue(parName)
        If parValue Is Nothing Then Return ""
        Return parValue.Base.GetStr()
    End Function

    Public Function GetParValueInt(parName As String) As Integer
        Dim parValue As FMValue = GetParValue(parName)
        If parValue Is Nothing Then Return 0
        Return parValue.Base.GetInt()
    End Function

    Public Function GetParValueDbl(parName As String) As Double
        Dim parValue As FMValue = GetParValue(parName)
        If parValue Is Nothing Then Return 0
        Return parValue.Base.GetDbl()
    End Function

    ''' <summary>
    ''' Returns the same array given to the constructor, in its original order.
    ''' </summary>
    Public Function ParsValueToArray() As SFMNamedValue()
        Return m_ParValues
    End Function

#End Region

End Class
