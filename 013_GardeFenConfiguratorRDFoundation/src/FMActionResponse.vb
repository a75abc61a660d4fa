' Carries an action's ResultItem back together with any output parameter values. The values are
' indexed by name in a case-sensitive Hashtable for the typed getters. Unlike FMActionRequest,
' this accepts a Nothing value array: the table, created at its declaration, simply stays empty.
#Region "Imports statements"

Imports System.Collections
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic
Imports GardeFen.VisualBasic.Utility

#End Region

Public Class FMActionResponse

#Region "Private variables"

    Private m_Result As ResultItem
    Private ReadOnly m_ParValues As SFMNamedValue()
    Private ReadOnly m_ParNames As New Hashtable

#End Region

#Region "Constructor"

    Public Sub New(result As ResultItem, parValues As SFMNamedValue())
        Try
10:             m_Result = result
20:             m_ParValues = parValues
            ' With no values, every lookup returns Nothing and ParsValueToArray returns Nothing.
            If parValues Is Nothing Then Exit Sub
40:             For Each namedValue As SFMNamedValue In parValues
50:                 m_ParNames.Add(namedValue.Name, namedValue)
            Next
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

#End Region

#Region "Result propoerty"

    Public ReadOnly Property Result() As ResultItem
        Get
            Return m_Result
        End Get
    End Property

#End Region

#Region "GetParValue - ParNames - ParsValueToArray"

    ''' <summary>
    ''' Any exception in the lookup, such as one from a null name, yields Nothing.
    ''' </summary>
    Public Function GetParValue(parName As String) As FMValue
        Try
            If Not m_ParNames.ContainsKey(parName) Then Return Nothing
            Return DirectCast(m_ParNames(parName), SFMNamedValue).Value
        Catch
            Return Nothing
        End Try
    End Function

    Public Function ContainsPar(parName As String) As Boolean
        Return m_ParNames.ContainsKey(parName)
    End Function

    Public Function GetParValueStr(parName As String) As String
        Dim parValue As FMValue = GetParValue(parName)
        If parValue Is Nothing Then Return ""
        Return parValue.Base.GetStr()
    End Function

    ''' <summary>
    ''' A missing parameter gives 0, the same as a stored zero; check ContainsPar when the
    ''' difference matters.
    ''' </summary>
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

    Public Function ParsValueToArray() As SFMNamedValue()
        Return m_ParValues
    End Function

#End Region

End Class
