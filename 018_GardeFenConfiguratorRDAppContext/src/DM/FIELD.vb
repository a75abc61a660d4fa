' Field-element attribute names; the external type name is stored under "Type".
Namespace DM
Public Class FIELD
    Public Shared NAME As String = "Name"
    Public Shared EXTERNALTYPENAME As String = "Type"
End Class
End Namespace
