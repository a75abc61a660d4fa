' Declares events that report two-level progress (main and sub counts, items and text) and
' per-file errors. It also declares a ByRef abort flag that handlers can set, and a three-value
' ImportMode enum.
Imports BRIDAVEX.Base

Namespace Importing
Public Interface I_MainSubProcess
    Event MainCountChange(ByVal count As Integer)
    Event MainItemChange(ByVal descrip As String, ByVal index As Integer)

    Event SubCountChange(ByVal count As Integer)
    Event SubItemChange(ByVal descrip As String, ByVal index As Integer)

    Event SubItemTextChange(ByVal descrip As String)

    Event ErrorOccurred(ByVal file As String, ByVal message As String)
    Event AbortEnable(ByRef Abort As Boolean)
End Interface

Public Enum ImportMode
    STD
    USER
    EXUSER
End Enum
End Namespace
