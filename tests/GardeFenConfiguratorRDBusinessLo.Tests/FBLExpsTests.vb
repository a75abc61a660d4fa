Imports Xunit
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDBusinessLogic
Imports GardeFen.Configurator.RDFoundationModel

''' <summary>
''' FBLExps.Eval on SFMExp expressions: the prefixed forms and the cast to the expected type,
''' through EL and the environments as a caller sets them up.
''' </summary>
Public Class FBLExpsTests

    ''' <summary>
    ''' The semantic environment declares names and types for checking, the runtime one holds the
    ''' values; xUnit builds a new instance for each test, so each test starts with both as set up
    ''' in the constructor.
    ''' </summary>
    Private ReadOnly m_Sem As New FMSemanticEnv()
    Private ReadOnly m_Run As New FMRuntimeEnv()

    ''' <summary>
    ''' r is double 10, n is integer 3, and Bolt is a structure with a string field Size and a
    ''' double field Pitch.
    ''' </summary>
    Public Sub New()
        m_Sem.AddVar(New FMVar("r", "double"))
        m_Run.AddVar("r", FMValue.NewDouble(10))
        m_Sem.AddVar(New FMVar("n", "integer"))
        m_Run.AddVar("n", FMValue.NewInteger(3))
        m_Sem.AddType(FMType.NewStructureType("Bolt"))
        m_Sem.AddField("Bolt", New FMField("Size", "string", False))
        m_Sem.AddField("Bolt", New FMField("Pitch", "double", False))
    End Sub

    Private Function Eval(ByVal text As String, ByVal expectedType As FMType, ByRef ri As ResultItem) As FMValue
        ' ri is reset before each call, so a failure from an earlier call in the same test is not
        ' carried into the next check.
        ri = ResultItem.Ok()
        Return FBLExps.Eval(True, SFMExp.NewExpression(text), expectedType, m_Sem, m_Run, ri)
    End Function

    <Fact>
    Public Sub ConditionListOfOnlyDontCareConditionsPasses()
        Dim ri As ResultItem = Nothing
        ' A don't-care (TVA) condition does not decide the result: "n > 5" is false for n = 3, yet
        ' the list passes without failing ri.
        Dim c As New FMValueCondition(SFMExp.NewExpression("n > 5"), GlobalsRD.Enumerate.E_THREESTATE_VALUE.TVA, GlobalsRD.Enumerate.E_CONDITION_OPER.AND)
        Assert.True(FBLValueConditions.EvalList({c}, m_Sem, m_Run, ri))
        Assert.False(ri.IsFail)
    End Sub

    <Fact>
    Public Sub TaggedTemplateEvaluatesEachTag()
        Dim ri As ResultItem = Nothing
        ' T$ makes a text template; each ${...} tag is evaluated, r*2 = 20 and n+1 = 4, and no
        ' expected type is given, so nothing is cast.
        Dim v As FMValue = Eval("T$Size ${r*2} mm, ${n+1} holes", Nothing, ri)
        Assert.False(ri.IsFail)
        Assert.Equal("Size 20 mm, 4 holes", v.ToString())
    End Sub

    <Fact>
    Public Sub ResultIsCastToTheExpectedType()
        Dim ri As ResultItem = Nothing
        ' n*2 is the integer 6; cast to the expected double it keeps the text "6" without
        ' decimals.
        Dim v As FMValue = Eval("n*2", m_Sem.Double, ri)
        Assert.False(ri.IsFail)
        Assert.Equal("double", v.TypeName)
        Assert.Equal("6", v.ToString())
        ' E$ swallows the failure and gives the expected type's empty value.
        v = Eval("E$n + Foo()", m_Sem.Integer, ri)
        ' The failed call to Foo leaves ri clean because of E$.
        Assert.False(ri.IsFail)
        Assert.Equal("integer", v.TypeName)
        ' Without E$ the failure is reported.
        Eval("n + Foo()", m_Sem.Integer, ri)
        ' The same expression without E$ fails ri.
        Assert.True(ri.IsFail)
    End Sub

    <Fact>
    Public Sub StructureConstantTakesTextAndNumberFields()
        Dim ri As ResultItem = Nothing
        ' C$ builds a constant of the expected structure type: Size takes the unquoted text M8,
        ' and Pitch is read as the number 1.25.
        Dim v As FMValue = Eval("C${Size=M8, Pitch=1.25}", m_Sem.LookupType("Bolt"), ri)
        Assert.False(ri.IsFail)
        Assert.Equal("M8", v.Structure.FieldValue("Size").ToString())
        Assert.Equal("1.25", v.Structure.FieldValue("Pitch").ToString())
        ' "fine" is not a number, so the double field Pitch can't take it and ri fails.
        Eval("C${Size=M8, Pitch=fine}", m_Sem.LookupType("Bolt"), ri)
        Assert.True(ri.IsFail)
    End Sub

    <Fact>
    Public Sub ConditionMustCheckAsBoolean()
        Dim ri As ResultItem = Nothing
        ' Builds a condition whose expected state is TRUE, joined with AND.
        Dim cond = Function(text As String) New FMValueCondition(SFMExp.NewExpression(text),
            GlobalsRD.Enumerate.E_THREESTATE_VALUE.TRUE, GlobalsRD.Enumerate.E_CONDITION_OPER.AND)
        Assert.True(FBLValueConditions.SemanticCheck(cond("n > 2"), m_Sem, ri))
        Assert.False(ri.IsFail)
        ' "n + 1" gives an integer, not a boolean, so the check returns False and fails ri.
        Assert.False(FBLValueConditions.SemanticCheck(cond("n + 1"), m_Sem, ri))
        Assert.True(ri.IsFail)
    End Sub

End Class
