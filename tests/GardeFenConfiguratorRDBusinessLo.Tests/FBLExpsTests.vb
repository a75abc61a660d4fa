Imports Xunit
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDBusinessLogic
Imports GardeFen.Configurator.RDFoundationModel

''' <summary>
''' FBLExps.Eval on SFMExp expressions: the prefixed forms and the cast to the expected type,
''' through EL and the environments as a caller sets them up.
''' </summary>
Public Class FBLExpsTests

    Private ReadOnly m_Sem As New FMSemanticEnv()
    Private ReadOnly m_Run As New FMRuntimeEnv()

    Public Sub New()
        m_Sem.AddVar(New FMVar("r", "double"))
        m_Run.AddVar("r", FMValue.NewDouble(10))
        m_Sem.AddVar(New FMVar("n", "integer"))
        m_Run.AddVar("n", FMValue.NewInteger(3))
    End Sub

    Private Function Eval(ByVal text As String, ByVal expectedType As FMType, ByRef ri As ResultItem) As FMValue
        ri = ResultItem.Ok()
        Return FBLExps.Eval(True, SFMExp.NewExpression(text), expectedType, m_Sem, m_Run, ri)
    End Function

    <Fact>
    Public Sub TaggedTemplateEvaluatesEachTag()
        Dim ri As ResultItem = Nothing
        Dim v As FMValue = Eval("T$Size ${r*2} mm, ${n+1} holes", Nothing, ri)
        Assert.False(ri.IsFail)
        Assert.Equal("Size 20 mm, 4 holes", v.ToString())
    End Sub

    <Fact>
    Public Sub ResultIsCastToTheExpectedType()
        Dim ri As ResultItem = Nothing
        Dim v As FMValue = Eval("n*2", m_Sem.Double, ri)
        Assert.False(ri.IsFail)
        Assert.Equal("double", v.TypeName)
        Assert.Equal("6", v.ToString())
        ' E$ swallows the failure and gives the expected type's empty value.
        v = Eval("E$n + Foo()", m_Sem.Integer, ri)
        Assert.False(ri.IsFail)
        Assert.Equal("integer", v.TypeName)
        ' Without E$ the failure is reported.
        Eval("n + Foo()", m_Sem.Integer, ri)
        Assert.True(ri.IsFail)
    End Sub

End Class
