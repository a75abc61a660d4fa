Imports Xunit

' The VB callers' running-object look-up (GetObject(, "SolidEdge.Application")) reaching the host
' stand-in through late binding, as the calculators use it.
Public Class RunningObjectsTests

    <Fact>
    Public Sub EditedVariableOfAPartMadeThroughGetObjectIsThereWhenTheSavedFileIsOpenedAgain()
        Dim host As New SolidEdgeHost.Application()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".par")
        Try
            Dim doc As Object = GetObject(, "SolidEdge.Application").Documents.Add("SolidEdge.PartDocument")
            doc.Variables.Edit("Width", "25")
            doc.SaveAs(file)
            doc.Close()

            Dim again As Object = GetObject(, "SolidEdge.Application").Documents.Open(file)
            Assert.Equal("25", again.Variables.Item("Width").Formula)
            Assert.Equal(25.0, CDbl(again.Variables("Width").Value))
        Finally
            host.Quit()
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub GetObjectFailsWithError429WhenNoHostRuns()
        ' As the callers test it (017: "If Err.Number = 429").
        On Error Resume Next
        Dim app As Object = GetObject(, "SolidEdge.Application")
        Assert.Equal(429, Err.Number)
        Assert.Null(app)
    End Sub

End Class
