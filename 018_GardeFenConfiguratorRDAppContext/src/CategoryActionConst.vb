''' <summary>
''' action category constants
''' </summary>
Public Class CategoryActionConst

    ''' <summary>
    ''' These are display titles. FILE and CAD carry an "(old)" suffix, so code matching by text
    ''' must compare with the field, not the bare word.
    ''' </summary>
    Public Shared FILE As String = "File (old)"
    Public Shared CAD As String = "CAD (old)"
    Public Shared MISC As String = "Misc"
    Public Shared OFFICE As String = "Office"     'titolo che raggruppa tool office interop
    Public Shared DB As String = "DB"
    Public Shared CONSTRUCTS As String = "Constructs"
    Public Shared VARIABLES As String = "Variables"
    Public Shared TYPES As String = "Types"
    Public Shared BOM As String = "BOM"
    Public Shared USERINTERFACE As String = "User Interface"

End Class
