Namespace DM
''' <summary>
''' Fields for var data types
''' </summary>
Public Class VAR

    Public Shared NAME As String = "Name"

    ''' <summary>
    ''' The member is EXTERNALTYPENAME but the stored key is "Type", as in FIELD.
    ''' </summary>
    Public Shared EXTERNALTYPENAME As String = "Type"

End Class
End Namespace
