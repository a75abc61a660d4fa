Imports Xunit
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic

''' <summary>
''' The expression language end to end: EL parses (hand-written lexer, generated parser),
''' checks (semantic tree walker) and evaluates (eval tree walker, EvalUtil, RDBasicFunctions)
''' against a semantic and a runtime environment set up as a caller does.
''' </summary>
Public Class ELTests

    ''' <summary>
    ''' Each AddVar on m_Sem declares a variable's type, and the matching AddVar on m_Run gives that
    ''' variable its value under the same name.
    ''' </summary>
    Private ReadOnly m_Sem As New FMSemanticEnv()
    Private ReadOnly m_Run As New FMRuntimeEnv()

    Public Sub New()
        m_Sem.AddVar(New FMVar("r", "double"))
        m_Run.AddVar("r", FMValue.NewDouble(10))
        m_Sem.AddVar(New FMVar("n", "integer"))
        m_Run.AddVar("n", FMValue.NewInteger(3))
        m_Sem.AddVar(New FMVar("s", "string"))
        m_Run.AddVar("s", FMValue.NewString("hello"))
        m_Sem.AddType(FMType.NewStructureType("Part"))
        m_Sem.AddField("Part", New FMField("Length", "double", False))
        m_Sem.AddVar(New FMVar("p", "Part"))
        ' p is a Part whose single field Length holds 2.5, given as parallel arrays of names,
        ' types and values.
        m_Run.AddVar("p", FMValue.NewStructure("Part", {"Length"}, {"double"}, {2.5}))
        ' The handlers below close over these locals.
        Dim sem As FMSemanticEnv = m_Sem
        Dim run As FMRuntimeEnv = m_Run
        ' Answers SemanticEnvRequest by setting the ByRef argument to this test's semantic
        ' environment.
        AddHandler m_Run.SemanticEnvRequest, Sub(ByRef env As FMSemanticEnv) env = sem
        ' Answers EvalRequest by evaluating the script directly with the same two environments.
        ' The direct flag is ignored and errors is left unset.
        AddHandler m_Run.EvalRequest,
            Sub(script As String, direct As Boolean, ByRef value As FMValue, ByRef errors As String)
                value = EL.EvalDirect(script, sem, run)
            End Sub
    End Sub

    Private Function Eval(ByVal expr As String) As String
        Return EL.EvalDirect(expr, m_Sem, m_Run).ToString()
    End Function

    ''' <summary>
    ''' Runs only the semantic check, which returns Nothing on failure. The error manager then holds
    ''' the reported error with its kind, message and position.
    ''' </summary>
    Private Function CheckError(ByVal expr As String) As ELError
        Dim errMgr As New ELErrorManager()
        Dim ast As Object = Nothing
        Dim t As FMType = New EL().SemanticCheck(expr, m_Sem, False, False, errMgr, ast)
        Assert.Null(t)
        Assert.NotNull(errMgr.ELError)
        Return errMgr.ELError
    End Function

    <Fact>
    Public Sub ArithmeticFollowsPrecedenceAndUnaryMinus()
        ' 2+3*4 = 2+12 = 14 shows that * binds tighter than +. Below, 10-5-4 = 1 shows that
        ' subtraction groups to the left; grouping to the right would give 9.
        Assert.Equal("14", Eval("2+3*4"))
        Assert.Equal("20", Eval("(2+3)*4"))
        Assert.Equal("-1", Eval("-n+2"))
        ' Unary minus right after an operator: 2 times -10 gives -20.
        Assert.Equal("-20", Eval("2*-r"))
        Assert.Equal("1", Eval("10-5-4"))
    End Sub

    <Fact>
    Public Sub StringsConcatenateAndCompare()
        ' Inside an EL string literal a doubled quote stands for one quote, so the literal reads
        ' say "hi" and + appends s.
        Assert.Equal("say ""hi"" hello", Eval("""say """"hi"""" "" + s"))
        Assert.Equal("True", Eval("s = ""hello"""))
        Assert.Equal("True", Eval("""abc"" < ""abd"" And Not (s <> ""hello"")"))
    End Sub

    <Fact>
    Public Sub VariablesAndStructureFieldsAreRead()
        Assert.Equal("double", New EL().SemanticCheck("p.Length", m_Sem).Name)
        ' 10 + 2.5 = 12.5.
        Assert.Equal("12.5", Eval("r + p.Length"))
    End Sub

    <Fact>
    Public Sub LibraryFunctionsAreFoundByReflection()
        ' 2*Pi*10 = 62.8318..., which rounds to 62.83 at 2 places.
        Assert.Equal("62.83", Eval("Round(2*Pi()*r,2)"))
        Assert.Equal("HEL", Eval("StrToUpper(StrLeft(s,3))"))
    End Sub

    <Fact>
    Public Sub ListFunctionsTakeParamArraysAndLists()
        Assert.Equal("3", Eval("Count(NewListStr(""a"",""b"",""c""))"))
        Assert.Equal("b", Eval("NewListStr(""a"",""b"")[1]"))
        ' The condition string is evaluated once per item with Me bound to that item. Two of the
        ' three items equal 1, giving 2.
        Assert.Equal("2", Eval("CountByExp(NewListInt(1,2,1),""Me=1"")"))
    End Sub

    <Fact>
    Public Sub NotOfAnIntegerIsItsComplement()
        ' Not on an integer flips every bit in two's complement: Not 0 = -1 and Not -6 = 5.
        Assert.Equal("-1", Eval("Not NewList(0)[0]"))
        Assert.Equal("5", Eval("Not NewList(-6)[0]"))
    End Sub

    <Fact>
    Public Sub ParallelIndexOfByExpGivesTheFirstMatch()
        ' A long list of equal items. Whatever order the items are tested in, the answer must be
        ' the lowest matching index, 0.
        Dim items As String = String.Join(",", Enumerable.Repeat("1", 400))
        Assert.Equal("0", Eval("IndexOfByExp(NewListInt(" & items & "),""Me=1"",-1)"))
        ' 5,1,7,1 matches at indexes 1 and 3, and the first match, 1, is expected.
        Assert.Equal("1", Eval("IndexOfByExp(NewListInt(5,1,7,1),""Me=1"",-1)"))
    End Sub

    <Fact>
    Public Sub ParallelByExpListsKeepEveryMatch()
        Dim items As String = "NewListInt(" & String.Join(",", Enumerable.Range(1, 2000)) & ")"
        ' All 2000 values are positive, so every index and every item must be kept in the result.
        Assert.Equal("2000", Eval("Count(IndexesOfByExp(" & items & ",""Me>0"",-1))"))
        Assert.Equal("2000", Eval("Count(FilterByExp(" & items & ",""Me>0"",""(PARALLEL)""))"))
    End Sub

    <Fact>
    Public Sub ByExpLoopsSetTheIndexMeIdxReads()
        ' Me_Idx is the current item's index, so the condition holds only at index 2, whose value
        ' is 7.
        Assert.Equal("2", Eval("IndexOfByExp(NewListInt(5,6,7),""Me_Idx=2"",0)"))
    End Sub

    <Fact>
    Public Sub TypeErrorIsReportedWithItsPosition()
        ' In r + Foo(1), Foo starts at column 5, counted from 1, and is 3 characters long.
        Dim e As ELError = CheckError("r + Foo(1)")
        Assert.Equal(ELError.E_ERR_TYPE.SemanticException, e.Err)
        Assert.Equal("Function Foo not defined", e.Message)
        Assert.Equal(1, e.Line)
        Assert.Equal(5, e.Col)
        Assert.Equal(3, e.ErrLength)
        Assert.Equal("Var: x not defined", CheckError("1 +" & vbCrLf & " x").Message)
        Assert.Equal(2, CheckError("1 +" & vbCrLf & " x").Line)
    End Sub

    <Fact>
    Public Sub SyntaxErrorIsReportedWithItsPosition()
        ' 2*(r+ ends at column 5, so the missing operand is reported at column 6, just past the
        ' end.
        Dim e As ELError = CheckError("2*(r+")
        Assert.Equal(ELError.E_ERR_TYPE.NoViableAltException, e.Err)
        Assert.Equal(6, e.Col)
        ' r 2 gives two operands with no operator between them. The token 2 at column 3 is the
        ' unexpected one.
        e = CheckError("r 2")
        Assert.Equal(ELError.E_ERR_TYPE.MismatchedTokenException, e.Err)
        Assert.Equal("Wrong token found: 2", e.Message)
        Assert.Equal(3, e.Col)
        ' $ is not a token of the language, so the lexer fails at column 3 rather than the parser.
        e = CheckError("r $ 2")
        Assert.Equal(ELError.E_ERR_TYPE.TokenStreamRecognitionException, e.Err)
        Assert.Equal(3, e.Col)
    End Sub

    <Fact>
    Public Sub ReferenceCheckIsNotAnsweredFromTheTypeCache()
        Dim ast As Object = Nothing
        ' Checked as an expression, r*3 types as double. The second call, with the third argument
        ' True, checks the same text as a variable reference and must return Nothing even though
        ' the text was just typed.
        Assert.Equal("double", New EL().SemanticCheck("r*3", m_Sem, False, True, New ELErrorManager(), ast).Name)
        ' The same text, checked as a variable reference, is not a reference.
        Assert.Null(New EL().SemanticCheck("r*3", m_Sem, True, True, New ELErrorManager(), ast))
    End Sub

    <Fact>
    Public Sub ReferencedVariablesComeFromTheRawTokens()
        ' An apostrophe starts a comment, so the r inside it is not listed. Braces wrap a name
        ' that contains spaces.
        Dim items = New EL().GetReferencedVariables("p.Length + Round(r, 2) ' r is ignored here" & vbCrLf & "+ {Unit Price}")
        Assert.Equal({"p.Length", "r", "{Unit Price}"}, items.Select(Function(v) v.Name).ToArray())
        Assert.Equal({1, 18, 3}, items.Select(Function(v) v.Idx).ToArray())
    End Sub

    <Fact>
    Public Sub XmlFunctionsWorkOnTheWholeDocument()
        ' A prefixed path is read from the root, and a prefixed attribute is the one removed.
        Assert.Equal("1", Eval("XmlValue(""<a xmlns:x=""""u""""><x:b>1</x:b><c>2</c></a>"", ""a/x:b"", ""none"")"))
        ' The {xmlns:q=u} prefix binds q for the path. Only q:id is removed, and the unprefixed id
        ' stays.
        Assert.Equal("<a xmlns:q=""u"" id=""2"" />", Eval("XmlRemove(""<a xmlns:q=""""u"""" q:id=""""1"""" id=""""2""""/>"", ""{xmlns:q=u}/a/@q:id"")"))
    End Sub

    <Fact>
    Public Sub RectBoundForPointsFarFromTheOrigin()
        ' The points (2000,3000) and (2500,4000) lie far from the origin. The result is minimum x,
        ' minimum y, maximum x, maximum y.
        Assert.Equal("VECTOR { 2000, 3000, 2500, 4000 }", Eval("RectBoundForPoints(NewListDbl(2000,3000,2500,4000))"))
    End Sub

End Class
