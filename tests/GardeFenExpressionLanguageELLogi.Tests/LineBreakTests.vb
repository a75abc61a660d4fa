Imports Xunit
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic

''' <summary>
''' CrLf() gives a carriage return and a line feed, the line break StrLastLines counts.
''' </summary>
Public Class LineBreakTests

    <Fact>
    Public Sub LastLinesOfATextJoinedWithCrLf()
        Dim v As FMValue = EL.EvalDirect("StrLastLines(""a"" + CrLf() + ""b"" + CrLf() + ""c"", 2)", New FMSemanticEnv(), New FMRuntimeEnv())
        Assert.Equal("b" & vbCrLf & "c", v.ToString())
    End Sub

End Class
