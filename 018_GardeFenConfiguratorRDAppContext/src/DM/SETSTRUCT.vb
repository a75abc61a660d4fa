Namespace DM
Public Class SETSTRUCT
    ''' <summary>
    ''' The only field here; being Shared, it is read as SETSTRUCT.CLEARALL.
    ''' </summary>
    Public Shared CLEARALL As String = "ClearAll"
End Class
End Namespace
