' Shared attribute-name strings for fields common to all elements: identity, design-time state
' flags and notes, lock password, and option and visibility settings.
Namespace DM
''' <summary>
''' Common fields
''' </summary>
Public Class COMMON

    Public Shared NAME As String = "Name"
    Public Shared ID As String = "Id"

    ''' <summary>
    ''' Special behavior at design-time
    ''' </summary>
    Public Shared ISSUPPRESSED As String = "Suppressed"
    Public Shared ISEXPANDED As String = "Expanded"
    Public Shared ISBOOKMARKED As String = "Bookmarked"
    Public Shared ISLOCKED As String = "Locked"
    Public Shared LOCKPWD As String = "LockPwd"

    Public Shared DESIGNTIMETIP As String = "DesignTimeTip"
    Public Shared DESIGNTIMEREMARK As String = "DesignTimeRemark"
    Public Shared DESIGNTIMENOTES As String = "DesignTimeNotes"

    Public Shared OPTIONS As String = "Options"
    Public Shared WEBUI As String = "WebUI"
    Public Shared HIDDEN As String = "Hidden"
    Public Shared WIZARD As String = "Wizard"
    ''' <summary>
    ''' LOCKED and ISLOCKED both hold "Locked", so either field reads or writes the same attribute.
    ''' </summary>
    Public Shared LOCKED As String = "Locked"

End Class
End Namespace
