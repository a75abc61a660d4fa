' Holds a name and a dictionary of GUID strings keyed by string, with no behavior.
Namespace SMARTINSTALLER
Public Class Multipar
    Public Property Name As String
    Public Property GUIDs As New Dictionary(Of String, String)
End Class
End Namespace
