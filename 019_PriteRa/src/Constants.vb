''' <summary>
''' Holds one public string constant, reachable project-wide without qualifying the module name.
''' </summary>
Module Constants

    ''' <summary>
    ''' As a Const, its value is fixed at compile time.
    ''' </summary>
    Public Const SEER_Password As String = "YOUR_SEER_PASSWORD"

End Module
