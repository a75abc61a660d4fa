''' <summary>
''' Actions called from a webpage usingjavascript
''' </summary>
Public Class E_ELEMENT_ACTIONCALLS

    ''' <summary>
    ''' All names share the FenleZo_Remote prefix. Renaming one changes what a webpage must send to
    ''' call it.
    ''' </summary>
    Public Shared AC_REMOTE_SUMMARY_GRID As String = "FenleZo_RemoteSummaryGrid"

    Public Shared AC_REMOTE_MSGBOX As String = "FenleZo_RemoteMsgBox"

    Public Shared AC_REMOTE_GET_INPUT As String = "FenleZo_RemoteGetInput"

    Public Shared AC_REMOTE_WEB_FORM As String = "FenleZo_RemoteWebForm"

    Public Shared AC_REMOTE_REDIRECT As String = "FenleZo_RemoteRedirect"

End Class
