Namespace DM
''' <summary>
''' Fields for AddToListFormula element
''' </summary>
Public Class ADDTOLIST

    Public Shared LISTREF As String = "ListRef"

End Class
End Namespace
