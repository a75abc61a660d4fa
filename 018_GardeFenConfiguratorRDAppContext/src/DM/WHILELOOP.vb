Namespace DM
Public Class WHILELOOP

    ''' <summary>
    ''' The only field here; being Shared, it is read as WHILELOOP.LOOPTYPE.
    ''' </summary>
    Public Shared LOOPTYPE As String = "LoopType"

End Class
End Namespace
