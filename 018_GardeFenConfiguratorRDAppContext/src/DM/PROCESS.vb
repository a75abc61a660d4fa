' Attribute names for process properties.
Namespace DM
''' <summary>
''' Process properties
''' </summary>
Public Class PROCESS

    Public Shared NAME As String = "Name"
    Public Shared DESCRIPTION As String = "Description"
    ''' <summary>
    ''' TEMPLATE maps to "HomePage" and SYSTEM to "SystemProcess", so the field names differ from
    ''' the stored attribute names.
    ''' </summary>
    Public Shared TEMPLATE As String = "HomePage"
    Public Shared STARTPAGE As String = "StartPage"
    Public Shared ERRORPAGE As String = "ErrorPage"
    Public Shared EXITPAGE As String = "ExitPage"
    Public Shared SYSTEM As String = "SystemProcess"
    Public Shared OPTIONS As String = "Options"

End Class
End Namespace
