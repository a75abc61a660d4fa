Imports System.IO
Imports Xunit
Imports BRIDAVEX.Base
Imports BRIDAVEX.Document
Imports BRIDAVEX.Utilities.Generating

Public Class GeneratorVisTests
    <Fact>
    Public Sub GenerateHasTheCadHostMakeEachDocumentFromItsSource()
        ' A fresh temporary folder per run holds the source and the generated files; Finally
        ' removes it.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gen_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim src As String = Path.Combine(dir, "src.par")
            ' The source is a small text file; the check below expects the generated document to
            ' start with the source's first line.
            File.WriteAllLines(src, New String() {"# CAD host stand-in document", "kind" & vbTab & "Part"})
            Dim docs As New DBDocArray
            Dim made As New StdDocument(Path.Combine(dir, "m6.par"))
            made.SourceFP = src
            docs.Add(made)
            ' Documents not in OK status are skipped.
            Dim skipped As New StdDocument(Path.Combine(dir, "m8.par"))
            skipped.SourceFP = src
            ' Setting ST_INPUT takes the document out of OK status; the other document keeps the
            ' status it was created with and is generated.
            skipped.StatusID = STATUS.ST_INPUT
            docs.Add(skipped)

            Dim g As New GeneratorVis
            Dim errors As New List(Of String)
            Dim generated As New List(Of String)
            AddHandler g.ErrorOccurred, Sub(f As String, m As String) errors.Add(f & ": " & m)
            AddHandler g.DocGenerated, Sub(f As String) generated.Add(f)
            Dim cm As New Cad.CADClient
            ' Generate works through the CAD client passed in; Quit closes that client afterwards.
            g.Generate(docs, cm)
            cm.Quit()

            Assert.Empty(errors)
            Assert.Equal("# CAD host stand-in document", File.ReadAllLines(made.FilePath)(0))
            Assert.False(File.Exists(skipped.FilePath))
            ' Two DocGenerated events are expected even though only one file was made, so the
            ' skipped document raises the event too.
            Assert.Equal(2, generated.Count)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
