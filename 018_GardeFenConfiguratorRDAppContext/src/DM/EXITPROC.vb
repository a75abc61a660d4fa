Namespace DM
''' <summary>
''' Fields for exitproc element
''' </summary>
Public Class EXITPROC

    ''' <summary>
    ''' Each field is Shared, so callers read it as EXITPROC.BREAKTYPE without creating an instance.
    ''' </summary>
    Public Shared BREAKTYPE As String = "BreakType"

    Public Shared EXITSTATUS As String = "ExitStatus"

    Public Shared EXITMESSAGE As String = "ExitMessage"

    Public Shared TARGETGROUP As String = "TargetGroup"

End Class
End Namespace
