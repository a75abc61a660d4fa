''' <summary>
''' Scoped variable stack of FMRuntimeEnv; all lookup and scope behaviour is inherited from FMTable.
''' </summary>
Public Class FMRuntimeStack : Inherits FMTable

    Public Sub New()
        MyBase.New()
    End Sub

End Class
