''' <summary>
''' wscript core syntax
''' </summary>
Public Class SyntaxRD

    ''' <summary>
    ''' Each character in this string counts on its own; the set includes the space and both
    ''' slashes.
    ''' </summary>
    Public Shared IllegalFieldChars As String = " .:,-+'#°\/"

End Class
