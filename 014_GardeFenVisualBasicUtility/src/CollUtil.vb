Imports System.Runtime.CompilerServices

Public Module CollUtil

    ''' <summary>
    ''' True when the collection is not Nothing and holds at least one item.
    ''' </summary>
    <Extension()>
    Public Function SafeAny(Of T)(ByVal items As IEnumerable(Of T)) As Boolean
        Return items IsNot Nothing AndAlso items.Any()
    End Function

    ''' <summary>
    ''' True when the collection holds the string, compared ignoring case; False for Nothing.
    ''' </summary>
    Public Function SafeContainsIC(ByVal items As IEnumerable(Of String), ByVal value As String) As Boolean
        If items Is Nothing Then Return False
        Return items.Contains(value, StringComparer.OrdinalIgnoreCase)
    End Function

End Module
