Imports Xunit
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic
Imports GardeFen.ExpressionLanguage.ELUserInterface
Imports GardeFen.ExpressionLanguage.ELUtil

''' <summary>
''' The editor's colouring (EditorContext over EL's token stream, as ucRTB formats the text) and
''' the function list's tier gate (ucFunctions over the function table).
''' </summary>
Public Class EditorTests

    <Fact>
    Public Sub TokensOfAShortExpressionGetTheirKindsColours()
        Dim semEnv As New FMSemanticEnv()
        semEnv.AddVar(New FMVar("Length", "double"))
        Dim ctx As New EditorContext(semEnv, True, E_EXP_TYPE.EXP_EXPRESSION)
        ' TokenStream only lexes the text, so the whole expression, including the trailing
        ' comment, becomes tokens.
        Dim stream As ELTokenStream = New EL().TokenStream("Length + 2 * Len(""ab"") ' note", New ELErrorManager())

        Dim seen As New List(Of String)
        Dim t As antlr.Token = stream.NextToken()
        While t IsNot Nothing AndAlso t.Type <> antlr.Token.EOF_TYPE
            ' Whitespace tokens are skipped. Each kept token is recorded with the name of the
            ' colour EditorContext gives it.
            If t.getText().Trim() <> "" Then seen.Add(t.getText() & ":" & ctx.GetColorForToken(t).Name)
            t = stream.NextToken()
        End While

        Dim plain As String = SystemColors.WindowText.Name
        ' Only the operator + is blue, the string literal is gray and the comment is green. The
        ' variable, the number, the * and the function name Len keep the window text colour.
        Assert.Equal(New String() {
            "Length:" & plain, "+:Blue", "2:" & plain, "*:" & plain, "Len:" & plain, "(:" & plain,
            """ab"":Gray", "):" & plain, "' note:Green"}, seen.ToArray())
    End Sub

    <Fact>
    Public Sub UndoAfterRedoGoesBackOneStep()
        ' A capacity of 64 is far above the three pushes, so no entry is dropped.
        Dim history As New LimitedSizeStack(Of String)(64)
        history.Push("a")
        history.Push("ab")
        history.Push("abc")
        ' Undo steps back one entry and returns it, and Redo steps forward. After the final two
        ' Redos the top entry is reached again, so CanRedo is False.
        Assert.Equal("ab", history.Undo())
        Assert.Equal("abc", history.Redo())
        Assert.Equal("ab", history.Undo())
        Assert.Equal("a", history.Undo())
        Assert.Equal("ab", history.Redo())
        Assert.Equal("abc", history.Redo())
        Assert.False(history.CanRedo)
    End Sub

    <Fact>
    Public Sub FunctionListHidesFunctionsAboveTheTier()
        Dim all As ICollection = SymbolTableUtil.GetFunctions()
        ' Builds a fresh ucFunctions for the given tier and collects the FunctionEntry of each
        ' row. Rows without one are skipped.
        Dim listed = Function(tier As Integer) As List(Of FunctionEntry)
                         Dim uc As New ucFunctions()
                         Assert.True(uc.Init(all, tier, ""))
                         Dim rows As New List(Of FunctionEntry)
                         ' The loop starts at row 1, so row 0 is never read.
                         For i As Integer = 1 To uc.LvFuncs.Rows.Count - 1
                             Dim fe = TryCast(uc.LvFuncs.Rows(i).UserData, FunctionEntry)
                             If fe IsNot Nothing Then rows.Add(fe)
                         Next
                         uc.Dispose()
                         Return rows
                     End Function

        Dim tier1 = listed(1)
        Dim tier3 = listed(3)
        Assert.NotEmpty(tier1)
        ' Each function listed at tier 1 must have a LicenseLevel of at most 1. The failure
        ' message names any that does not.
        Assert.All(tier1, Sub(fe) Assert.True(fe.LicenseLevel <= 1, fe.Name & " has tier " & fe.LicenseLevel))
        ' The higher tier also lists the functions the lower one hides.
        Assert.Contains(tier3, Function(fe) fe.LicenseLevel > 1)
        Assert.True(tier3.Count > tier1.Count)
    End Sub

End Class
