' Attribute names recording who created and modified a process, when, and its language version.
Namespace DM
Public Class PROCESSPROPERTY

    Public Shared CRUSER As String = "CrUser"
    Public Shared CRDATE As String = "CrDate"
    Public Shared MODUSER As String = "ModUser"
    Public Shared MODDATE As String = "ModDate"
    Public Shared LANGVERSION As String = "LanguageVersion"

End Class
End Namespace
