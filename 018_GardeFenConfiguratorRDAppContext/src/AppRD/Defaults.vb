Namespace AppRD
''' <summary>
''' Const values are copied into calling assemblies at build time, so changing any value here needs
''' every assembly that uses it rebuilt.
''' </summary>
Public Class Defaults

#Region "default ids"
    Public Const EMPTY_SESSIONID As String = "empty-session-id"

    Public Const GUEST_USER As String = "guest"
#End Region

#Region "spooling"
    Public Const SPOOLER_TRANSIT_FOLDER_NAME As String = "_transit_"

    ''' <summary>
    ''' Elaborazione effettuabile se il file è stato copiato nella cartella di transito.
    ''' </summary>
    Public Const SPOOLER_ELABORATED_FOLDER_NAME As String = "Elaborated"

    ''' <summary>
    ''' File copiato in questa cartella: fine elaborazione trasferimento file.
    ''' </summary>
    Public Const SPOOLER_UPLOAD_FOLDER_NAME As String = "Upload"
#End Region

End Class

End Namespace
