''' <summary>
''' Checks FMType.CanConvertFromTo on pairs of type names looked up in a new FMSemanticEnv. The
''' converter reports through a ResultItem that starts Ok, and each case compares its IsOk with the
''' expected answer: integer[] to integer fails, while integer[] to double[] passes.
''' </summary>
Public Class FMTypeTests

    <Theory>
    <InlineData("string", "integer", True)>
    <InlineData("string[]", "string", True)>
    <InlineData("integer[]", "integer", False)>
    <InlineData("integer[]", "double[]", True)>
    <InlineData("variant", "integer[]", True)>
    <InlineData("structure", "string", True)>
    <InlineData("structure", "double", False)>
    <InlineData("double", "structure", False)>
    Public Sub CanConvertFromTo(fromName As String, toName As String, expected As Boolean)
        Dim semEnv As New FMSemanticEnv()
        Dim result As ResultItem = ResultItem.Ok()
        FMType.CanConvertFromTo(semEnv.LookupType(fromName), semEnv.LookupType(toName), semEnv, result)
        Assert.Equal(expected, result.IsOk)
    End Sub

End Class
