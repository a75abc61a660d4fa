' Executable file names for the designer, player and workflow tools; designer and player each have
' 32-bit and 64-bit names.
Namespace AppRD

  Public Class ExeFiles

    Public Const EXEC_RDDESIGNER_32 As String = "RDDesigner32.exe"
    Public Const EXEC_RDDESIGNER_64 As String = "RDDesigner.exe"
    Public Const EXEC_RDPLAYER_32 As String = "RDPlayer32.exe"
    Public Const EXEC_RDPLAYER_64 As String = "RDPlayer.exe"
    Public Const EXEC_RDWORKFLOW As String = "RDWorkflow.exe"

  End Class
End Namespace
