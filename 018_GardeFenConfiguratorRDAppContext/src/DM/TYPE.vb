Namespace DM
''' <summary>
''' Fields for var data types
''' </summary>
Public Class TYPE

    ''' <summary>
    ''' NAME is "Name", the same key as in VAR, FIELD and COMMON.
    ''' </summary>
    Public Shared NAME As String = "Name"
    Public Shared SUBTYPE As String = "SubType"
    Public Shared BASETYPE As String = "BaseType"
    Public Shared ISINTERNAL As String = "IsInternal"

End Class
End Namespace
