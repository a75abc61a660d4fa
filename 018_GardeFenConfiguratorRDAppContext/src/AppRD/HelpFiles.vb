' File name of the help page for unknown actions.
Namespace AppRD

  Public Class HelpFiles

    Public Const ACTION_UNKNOWN As String = "Action_Unknown.html"

  End Class
End Namespace
