Namespace DM
''' <summary>
''' Vars for groups
''' </summary>
Public Class GROUP

    Public Shared ERRORPROTECTED As String = "ErrorProtected"


    ''' <summary>
    ''' Each BlockFailed value repeats its field name in mixed case, e.g. BLOCKFAILEDVARREF holds
    ''' BlockFailedVarRef.
    ''' </summary>
    Public Shared BLOCKFAILEDVARREF As String = "BlockFailedVarRef"
    Public Shared BLOCKFAILEDERRMSGREF As String = "BlockFailedErrMsgRef"
    Public Shared BLOCKFAILEDERRHANDLER As String = "BlockFailedErrHandler"

    ''' <summary>
    ''' The three Trace fields follow the same pattern: an upper-case field name with a mixed-case
    ''' value.
    ''' </summary>
    Public Shared TRACEACTIVATED As String = "TraceActivated"
    Public Shared TRACEMODE As String = "TraceMode"
    Public Shared TRACEDATAVARREF As String = "TraceDataVarRef"

    Public Shared LOGDISABLE As String = "LogDisable"

    Public Shared OPTIONS As String = "Options"


End Class
End Namespace
