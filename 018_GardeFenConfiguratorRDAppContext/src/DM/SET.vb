Namespace DM
''' <summary>
''' class for set element
''' </summary>
Public Class [SET]

    ''' <summary>
    ''' The key string is "VarRef"; match on the value, not the member name.
    ''' </summary>
    Public Shared VARNAME As String = "VarRef"

    Public Shared INDIRECT As String = "Indirect"
    Public Shared OPTIONS As String = "Options"

End Class
End Namespace
