Imports System.IO
Imports Xunit
Imports BRIDAVEX.Base
Imports BRIDAVEX.Utilities

Public Class RegisterStandardOptionsTests
    <Fact>
    Public Sub WriteThenReadGivesTheSameOptions()
        Dim xml As String = Path.Combine(Path.GetTempPath(), "rso_" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            Dim o As New RegisterStandardOptions
            o.Files = New String() {"/std/a.par", "/std/b.par"}
            o.FileStart = 2
            o.CheckVer = True
            o.Scanlinks = True
            o.Update = True
            o.MultiPart = True
            o.Write(xml)

            Dim r As RegisterStandardOptions = RegisterStandardOptions.Read(xml)
            Assert.Equal(o.Files, r.Files)
            Assert.Equal(2, r.FileStart)
            Assert.True(r.CheckVer And r.Scanlinks And r.Update And r.MultiPart)
            Assert.False(r.Log)

            ' A file that can't be read gives the defaults.
            File.WriteAllText(xml, "not xml")
            Assert.Equal(1, RegisterStandardOptions.Read(xml).FileStart)
            ' The failed read leaves the file closed, so the options can be written over it.
            o.Write(xml)
            Assert.Equal(2, RegisterStandardOptions.Read(xml).FileStart)
        Finally
            File.Delete(xml)
        End Try
    End Sub
End Class
