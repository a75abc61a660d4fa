Namespace DM
''' <summary>
''' Holds three Shared string fields, read through the class name without an instance.
''' </summary>
Public Class FUNC

    Public Shared INPUTTYPENAME As String = "InputTypeName"
    Public Shared RESULTTYPENAME As String = "ResultTypeName"

    Public Shared ISRULE As String = "IsRule"

End Class
End Namespace
