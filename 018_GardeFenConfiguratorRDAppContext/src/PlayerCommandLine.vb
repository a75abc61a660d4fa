''' <summary>
''' Player command line parameters
''' </summary>
Public Class PlayerCommandLine

#Region "player active session"
    ''' <summary>
    ''' Switch names are lowercase with no leading '-' or '/'. Being Shared fields, not constants,
    ''' they can be changed at run time, and every reader then sees the new name.
    ''' </summary>
    Public Shared PAR_PROCESSFILENAME As String = "process"
    Public Shared PAR_INPARFILE As String = "inpar"
    Public Shared PAR_IODATAFILE As String = "inputdata"
    Public Shared PAR_URLPAR As String = "urlpar"
    ''' <summary>
    ''' ctxhost and ctxid are the same words, lowercased, as the CTXHOST and CTXID nodes of the
    ''' XMLConst process command and response.
    ''' </summary>
    Public Shared PAR_CTXHOST As String = "ctxhost"
    Public Shared PAR_CTXID As String = "ctxid"
    Public Shared PAR_APP_SENDER As String = "sender"

    Public Shared FLAG_EXECUTE As String = "execute"

    Public Shared FLAG_UI As String = "ui"
    Public Shared FLAG_USEIIS As String = "iis"
    Public Shared FLAG_SYSPROC As String = "sysproc"

    Public Shared FLAG_WEBMODE As String = "webmode"

    Public Shared FLAG_POOLMODE As String = "poolmode"

    Public Shared PAR_VPATH As String = "vpath"

    Public Shared FLAG_DEBUG As String = "debug"

    Public Shared FLAG_DEBUGSUB As String = "debugsub"


    Public Shared PAR_RESPONSEFILE As String = "response"
#End Region

#Region "studio session"
    Public Shared PAR_EDMXMLDUMPFILENAME As String = "edmdump"
    Public Shared PAR_SELECTNODE As String = "selnode"

    Public Shared FLAG_EDMMODE As String = "edmmode"

    Public Shared PAR_WFXMLDUMPFILENAME As String = "wfdump"
    Public Shared FLAG_WFMODE As String = "wfmode"

    Public Shared FLAG_DYNLINKS As String = "dynlinks"
#End Region

#Region "command line only flags or parameters"

    Public Shared FLAG_REGISTER As String = "register"

    Public Shared FLAG_NOSPLASH As String = "nosplash"


    ''' <summary>
    ''' Three spellings are kept for help. "?" is also WebAppPlayerCommandLine.FLAG_HELP, so both
    ''' sets answer to that token.
    ''' </summary>
    Public Shared FLAG_HELP1 As String = "help"
    Public Shared FLAG_HELP2 As String = "h"
    Public Shared FLAG_HELP3 As String = "?"

    Public Shared FLAG_KILLONBROWSERCLOSE As String = "killonbrclose"
#End Region

#Region "FLAG Others"
    Public Shared PAR_INITACTION As String = "initaction"

    Public Shared PAR_INITFILE As String = "initfile"

    Public Shared PAR_HIDDENLIBS As String = "hiddenlibs"

    Public Shared FLAG_WEBAPI As String = "webapi"

    Public Shared PAR_LICKEY As String = "lickey"
#End Region

End Class

''' <summary>
''' player command line parameters
''' </summary>
Public Class WebAppPlayerCommandLine

    ''' <summary>
    ''' Web app players recognise only this parameter and the help flag below.
    ''' </summary>
    Public Shared PAR_SERVICE As String = "service"

    Public Shared FLAG_HELP As String = "?"

End Class
