''' <summary>
''' List helpers the Design Configurator add-in (002) calls.
''' </summary>
Public Module ListUtil

    ''' <summary>
    ''' A new list holding the items of the array, in order; an empty list for Nothing.
    ''' </summary>
    Public Function ToList(Of T)(ByVal items As T()) As List(Of T)
        If items Is Nothing Then Return New List(Of T)()
        Return New List(Of T)(items)
    End Function

End Module
