' Names the root and element tags of action command and action response XML files, and builds
' their file names. Command files use the extension actcommand and response files use actresponse.
Imports GardeFen.VisualBasic.Utility

Namespace XMLConst
#Region "IO Action Command"
Public Class IOActionCommand
  Private Const FILE_EXT As String = "actcommand"
  Public Const ROOT_ACTIONCOMMAND As String = "ACTIONCOMMAND"
  Public Const NODE_PROCNAME As String = "PROCNAME"
  Public Const NODE_PROCFILE As String = "PROCFILE"
  Public Const NODE_CTXID As String = "CTXID"

  Public Const NODE_USER As String = "USER"
  Public Const NODE_DATE As String = "DATE"

  Public Const NODE_INPUTPARAMETERS As String = "INPUTPARAMETERS"
  Public Const NODE_ACTIONNAME As String = "ACTIONNAME"
  Public Const NODE_ACTIONDISP As String = "ACTIONDISP"
  Public Const NODE_ACTIONRESPONSEFILE As String = "ACTIONRESPONSEFILE"


  Public Const NODE_SEMENV As String = "SEMNATIC_ENV"
  Public Const NODE_RUNENV As String = "RUNTIME_ENV"

  ''' <summary>
  ''' Appends the extension without checking the input, so "job1" becomes "job1.actcommand" and
  ''' "job1.actcommand" becomes "job1.actcommand.actcommand".
  ''' </summary>
  Public Shared Function GetFileName(ByVal fileNameWithoutExtension As String) As String
    Return fileNameWithoutExtension & "." & FILE_EXT
  End Function

  ''' <summary>
  ''' Gives the wildcard pattern "*.actcommand", which fits a search for command files in a folder.
  ''' </summary>
  Public Shared Function GetFilter() As String
    Return "*." & FILE_EXT
  End Function

End Class

#End Region

#Region "IO Action Response"
Public Class IOActionResponse
  Private Const FILE_EXT As String = "actresponse"
  Public Const ROOT_ACTIONRESPONSE As String = "ACTIONRESPONSE"
  ''' <summary>
  ''' Uses the same tag text, "CTXID", as IOActionCommand.NODE_CTXID.
  ''' </summary>
  Public Const NODE_ID As String = "CTXID"

  Public Const NODE_USER As String = "USER"
  Public Const NODE_DATE As String = "DATE"

  Public Const NODE_OUTPUTPARAMETERS As String = "OUTPUTPARAMETERS"
  Public Const NODE_ACTIONNAME As String = "ACTIONNAME"
  Public Const NODE_ACTIONDISP As String = "ACTIONDISP"
  Public Const NODE_ACTIONRETNUMBER As String = "ACTION_RETNUMBER"
  Public Const NODE_ACTIONRETMSG As String = "ACTION_RETMSG"


  Public Shared Function GetFileName(ByVal fileNameWithoutExtension As String) As String
    Return fileNameWithoutExtension & "." & FILE_EXT
  End Function

  Public Shared Function GetFilter() As String
    Return "*." & FILE_EXT
  End Function


End Class

#End Region

End Namespace
