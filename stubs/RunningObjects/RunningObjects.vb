' Stand-in for the running-object table (GetObject of the VB runtime asks COM for it; Mono has no
' COM). A VB project that references this assembly binds its GetObject calls to this module, which
' answers for the CAD host stand-in (stubs/SolidEdgeHost) and hands every other request to
' Interaction.GetObject.
Public Module RunningObjects

    ''' <summary>
    ''' GetObject(, "SolidEdge.Application") gives the running host (error 429, as the real call's,
    ''' when none runs); GetObject(file) opens that document in the running host.
    ''' </summary>
    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        Dim hostFiles As String() = {".par", ".psm", ".asm", ".dft"}
        Dim isHost As Boolean
        If String.IsNullOrEmpty([Class]) Then
            isHost = Not String.IsNullOrEmpty(PathName) AndAlso Array.IndexOf(hostFiles, IO.Path.GetExtension(PathName).ToLowerInvariant()) >= 0
        Else
            isHost = [Class].StartsWith("SolidEdge.", StringComparison.OrdinalIgnoreCase)
        End If
        If Not isHost Then
            Return Interaction.GetObject(PathName, [Class])
        End If
        Dim app As Object = Nothing
        Try
            app = SolidEdgeHost.Activation.GetActiveObject("SolidEdge.Application")
        Catch ex As Runtime.InteropServices.COMException
            ' The VB runtime's GetObject reports a missing running instance as error 429.
            Err.Raise(429, "GetObject", "ActiveX component can't create object")
        End Try
        If String.IsNullOrEmpty(PathName) Then
            Return app
        End If
        Return app.Documents.Open(PathName)
    End Function

End Module
