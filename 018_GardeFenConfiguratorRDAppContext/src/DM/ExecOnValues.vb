Namespace DM
''' <summary>
''' Fields for Execute fong list or bom
''' </summary>
Public Class EXECONVALUES

    Public Shared EXECMODE As String = "ExecMode"
    Public Shared FILTEREXP As String = "FilterExp"
    Public Shared APPENDTO As String = "AppendTo"
    Public Shared APPENDITEM As String = "AppendItem"

End Class
End Namespace
