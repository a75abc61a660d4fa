Imports Xunit
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic

''' <summary>
''' Library functions of the expression language on plain input: matrix rows, rotation about a
''' point, fractions of a second, tag replacement and the first day of a week.
''' </summary>
Public Class ELTextAndGeometryFunctionTests

    Private Shared Function Eval(ByVal expr As String) As FMValue
        Return EL.EvalDirect(expr, New FMSemanticEnv(), New FMRuntimeEnv())
    End Function

    <Fact>
    Public Sub MatrixRowKeepsAllItsColumns()
        Dim row As String = String.Join(" ", Enumerable.Range(1, 25))
        Assert.Equal("25", Eval("ReadMatrixFromString(""" & row & """)[0][24]").ToString())
    End Sub

    <Fact>
    Public Sub RotationAboutAPointKeepsThePointFixed()
        ' Origin (10,0,0) turned by 90 degrees about the z axis through (5,0,0) ends at (5,5,0).
        Dim origin As String = "GetMx4OriginVec(RotateMx4ByPointAndAxis(PosMatrixAbs(10,0,0,0,0,0), Vectorize(5,0,0), Vectorize(0,0,1), 90))"
        Assert.Equal("5", Eval("Round(" & origin & "[0],6)").ToString())
    End Sub

    <Fact>
    Public Sub TextFunctionsOnPlainInput()
        Assert.Equal("00.05 0", Eval("StrTime(0.05,""s"",""ss.ff f"")").ToString())
        Assert.Equal("a|X|c", Eval("ReplaceFromTo(""a|b|c"",""|"",""|"",""X"")").ToString())
    End Sub

    <Fact>
    Public Sub FirstDayOfWeekOneUnderTheFirstFourDayRule()
        ' 1 January 2021 is a Friday, in week 53 of 2020; week 1 of 2021 starts on Monday 4 January.
        Assert.Equal(New Date(2021, 1, 4), Eval("FirstDayOfWeek(2021,1,""de-DE"")").Base.GetDate())
    End Sub

End Class
