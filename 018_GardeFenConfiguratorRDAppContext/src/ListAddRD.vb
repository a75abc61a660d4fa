''' <summary>
''' list add
''' </summary>
Public Class ListAddRD

    ''' <summary>
    ''' Upper-case keys with underscores, unlike the mixed-case field names used elsewhere.
    ''' </summary>
    Public Const VALUETOADD As String = "VALUE_TO_ADD"
    Public Const POSTOADD As String = "POS_TO_ADD"

End Class
