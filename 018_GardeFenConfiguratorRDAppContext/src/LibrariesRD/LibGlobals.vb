Namespace LibrariesRD
''' <summary>
''' Library paths
''' </summary>
Public Class Folders

    ''' <summary>
    ''' Main FenleZo library root folder
    ''' (server folder, not safe for file upload)
    ''' </summary>
    Public Shared FENLEZO As String = System.IO.Path.Combine(GardeFen.Configurator.RDAppContext.GlobalsRD.AppRD.Folders.BASEPATH, "FenleZo_Libraries\")

    ''' <summary>
    ''' Custom libraries root folder
    ''' (server folder, not safe for file upload)
    ''' </summary>
    Public Shared CUSTOM As String = System.IO.Path.Combine(GardeFen.Configurator.RDAppContext.GlobalsRD.AppRD.Folders.BASEPATH, "Custom_Libraries\")
End Class

''' <summary>
''' base path of buit-in libraries tree
''' </summary>
Public Class ExtensionBaseDirPath

    ''' <summary>
    ''' FENLEZO library base path. 
    ''' </summary>
    Public Shared FENLEZO As String = Folders.FENLEZO

    ''' <summary>
    ''' CUSTOM ather base path. 
    ''' </summary>
    Public Shared CUSTOM As String = Folders.CUSTOM

End Class
End Namespace
