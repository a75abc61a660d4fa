''' <summary>
''' Disposable application contract exposing Init and Run, plus a name and two usage flags.
''' </summary>
Public Interface I_App
    Inherits IDisposable
    Sub Init()
    Sub Run()
    ReadOnly Property AppName As String
    ReadOnly Property UseDB As Boolean
    ReadOnly Property UseCAD As Boolean
End Interface
