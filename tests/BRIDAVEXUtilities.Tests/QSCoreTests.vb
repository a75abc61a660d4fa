Imports System.IO
Imports Xunit
Imports BRIDAVEX.Base
Imports BRIDAVEX.Utilities

''' <summary>Reaches the version-dependent filter builders of QSClient, which only its subclasses can see.</summary>
Public Class QSFilterProbe
    Inherits QSClient

    ''' <summary>
    ''' The shown code never creates an instance, so the empty folder passed to the base constructor
    ''' is never used.
    ''' </summary>
    Private Sub New()
        MyBase.New("")
    End Sub

    Public Shared Function Filter65(ByVal qs As QSListSet, ByVal info As CatValues, ByVal csName As String) As String
        ' Each call makes a fresh version object and returns the SELECT it builds from the
        ' quick-select set, the input category's GUID and version, and the coordinate-system name.
        Return New QSVersion6_5().GetFilterCommand(qs, info, csName)
    End Function

    Public Shared Function Filter60(ByVal qs As QSListSet, ByVal info As CatValues, ByVal csName As String) As String
        Return New QSVersion6_0().GetFilterCommand(qs, info, csName)
    End Function
End Class

''' <summary>Builds the source that Store_Compile compiles; Mono here has no vbnc, so the compile step itself fails.</summary>
Public Class QSCompileProbe
    Inherits QSServer

    Public Sub New(ByVal dir As String)
        MyBase.New(dir)
    End Sub

    ''' <summary>
    ''' Compile is expected to fail, and its exception is dropped; code is read afterwards, so the
    ''' generated source must already be in it before the compile step fails.
    ''' </summary>
    Public Function Source() As String
        Try
            Compile()
        Catch ex As Exception
        End Try
        Return code
    End Function
End Class

Public Class QSCoreTests
    <Fact>
    Public Sub RuleParametersAndFilterOfAQuickSelectStep()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "qs_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim srv As New QSCompileProbe(dir)
            ' Rule "Half" returns Double and takes d (Double) and k (String); its parameters are
            ' looked up below by name and rule id.
            Dim rule As QSListSet.RuleRow = srv.AddRule(New QSServer.Name_Type("Half", QSCore.CharType.T_DOUBLE), "Return d / 2",
                New QSServer.Name_Type() {New QSServer.Name_Type("d", QSCore.CharType.T_DOUBLE), New QSServer.Name_Type("k", QSCore.CharType.T_STRING)})
            Dim qs As QSListSet = srv.QSSet
            Dim pd As QSListSet.ParameterRow = qs.Parameter.FindByNameIDRule("d", rule.ID)
            Dim pk As QSListSet.ParameterRow = qs.Parameter.FindByNameIDRule("k", rule.ID)
            ' The parameters form a chain from LastParamName back through PrevName.
            Assert.Equal("k", rule.LastParamName)
            Assert.Equal("d", pk.PrevName)
            Assert.Equal("", pd.PrevName)
            ' x goes in before k: d <- x <- k.
            Dim px As QSListSet.ParameterRow = srv.AddRuleParameter(rule, New QSServer.Name_Type("x", QSCore.CharType.T_DOUBLE), pk)
            ' Passing pk as the third argument puts x just before k: x takes k's old predecessor
            ' d, and k now points to x.
            Assert.Equal("d", px.PrevName)
            Assert.Equal("x", pk.PrevName)
            ' The compiled function takes its arguments in the chain's order.
            Assert.Contains("Half(ByVal d As Double, ByVal x As Double, ByVal k As String) As Double", srv.Source())
            ' A second rule with a name already in use is refused with a QSException.
            Assert.Throws(Of QSException)(Function() srv.AddRule(New QSServer.Name_Type("Half", QSCore.CharType.T_DOUBLE), ""))

            ' Every parameter needs its input characteristic.
            Assert.Throws(Of QSException)(Function() srv.Add_EditQSElement("{IN}", 3, New QSServer.Param_InChar() {New QSServer.Param_InChar(pd, "{D}")}, "{OUT}", -1, "{OC}", rule, Comparation.le))
            ' The first attempt fails because it maps only d while the rule has d, x and k; this
            ' call maps all three, with input category {IN} version 3, output {OUT} version -1,
            ' rule Half, comparison le and coordinate system "CS'1".
            Dim oc As QSListSet.OutCharElementRow = srv.Add_EditQSElement("{IN}", 3,
                New QSServer.Param_InChar() {New QSServer.Param_InChar(pd, "{D}"), New QSServer.Param_InChar(px, "{X}"), New QSServer.Param_InChar(pk, "{K}")},
                "{OUT}", -1, "{OC}", rule, Comparation.le, "CS'1")
            ' One input-order row is stored per mapped parameter, three here.
            Assert.Equal(3, oc.GetInCharOrderRows.Length)
            Assert.Equal("{X}", qs.InCharOrder.FindByIDOutCharIDParam(oc.ID, px.ID).InCharGUID)
            Assert.Equal(CInt(Comparation.le), oc.Comparation)
            ' A used rule keeps its parameters.
            Assert.True(QSServer.IsRuleUsed(rule))
            Assert.Throws(Of QSException)(Function() srv.AddRuleParameter(rule, New QSServer.Name_Type("y", QSCore.CharType.T_DOUBLE)))

            ' Filter input: category {IN} at version 3.
            Dim info As New CatValues(New GUIDVer("{IN}", 3))
            ' The 6.5 filter accepts the category's own version or -1; both filters double the
            ' quote in "CS'1" so the SQL literal stays closed.
            Assert.Equal("SELECT * FROM CatElement WHERE (InCatGUID='{IN}') AND ((InCatVer=3) OR (InCatVer=-1)) AND (Coordinate='CS''1')",
                         QSFilterProbe.Filter65(qs, info, "CS'1"))
            Assert.Equal("SELECT * FROM CatElement WHERE (InCatGUID='{IN}') AND (Coordinate='CS''1')",
                         QSFilterProbe.Filter60(qs, info, "CS'1"))

            ' Removing a parameter of an unused rule relinks the chain: a <- c.
            Dim r2 As QSListSet.RuleRow = srv.AddRule(New QSServer.Name_Type("Sum", QSCore.CharType.T_DOUBLE), "Return a + c",
                New QSServer.Name_Type() {New QSServer.Name_Type("a", QSCore.CharType.T_DOUBLE), New QSServer.Name_Type("b", QSCore.CharType.T_DOUBLE), New QSServer.Name_Type("c", QSCore.CharType.T_DOUBLE)})
            ' Rule Sum has parameters a, b, c; nothing uses it, so its parameters can still be
            ' removed.
            srv.RemoveRuleParameter(qs.Parameter.FindByNameIDRule("b", r2.ID))
            Assert.Equal("a", qs.Parameter.FindByNameIDRule("c", r2.ID).PrevName)
            srv.RemoveRuleParameter(qs.Parameter.FindByNameIDRule("c", r2.ID))
            ' Removing the tail c moves LastParamName back to its predecessor a.
            Assert.Equal("a", r2.LastParamName)
            ' A parameter of another rule fails the mapping, and the new output characteristic is taken out again.
            Assert.Throws(Of QSException)(Function() srv.Add_EditQSElement("{IN}", 3, New QSServer.Param_InChar() {New QSServer.Param_InChar(pd, "{D}"), New QSServer.Param_InChar(px, "{X}"),
                New QSServer.Param_InChar(qs.Parameter.FindByNameIDRule("a", r2.ID), "{A}")}, "{OUT}", -1, "{OC2}", rule, Comparation.le, "CS'1"))
            ' Only the first output characteristic is left after the failed call.
            Assert.Equal(1, qs.OutCharElement.Rows.Count)

            ' Removing the last output characteristic removes its step with it.
            srv.RemoveQSElement(oc)
            ' The step's input-order rows go with it.
            Assert.Equal(0, qs.CatElement.Rows.Count)
            Assert.Equal(0, qs.InCharOrder.Rows.Count)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub EditedRuleParametersStartANewChain()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "qs_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            ' A plain server on an empty folder starts with an empty quick-select set.
            Dim srv As New QSServer(dir)
            Dim rule As QSListSet.RuleRow = srv.AddRule(New QSServer.Name_Type("Sum", QSCore.CharType.T_DOUBLE), "Return a + b",
                New QSServer.Name_Type() {New QSServer.Name_Type("a", QSCore.CharType.T_DOUBLE), New QSServer.Name_Type("b", QSCore.CharType.T_DOUBLE)})
            ' The new parameters replace the old ones: x <- y, x heading the chain.
            srv.EditRuleParameters(rule, New QSServer.Name_Type() {New QSServer.Name_Type("x", QSCore.CharType.T_DOUBLE), New QSServer.Name_Type("y", QSCore.CharType.T_DOUBLE)})
            Dim qs As QSListSet = srv.QSSet
            ' The old parameters a and b are gone; only x and y remain.
            Assert.Equal(2, rule.GetParameterRows.Length)
            Assert.Equal("y", rule.LastParamName)
            Assert.Equal("x", qs.Parameter.FindByNameIDRule("y", rule.ID).PrevName)
            Assert.Equal("", qs.Parameter.FindByNameIDRule("x", rule.ID).PrevName)
            ' No parameters leave no tail.
            srv.EditRuleParameters(rule, New QSServer.Name_Type() {})
            Assert.Equal("", rule.LastParamName)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ASavedQuickSelectWhoseDatabaseCannotBeOpenedFailsToLoad()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "qs_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            ' Empty files named like a saved quick select (set and assembly, both numbered 1) are
            ' enough to make the constructor try to load them; the test expects that load to
            ' throw.
            File.WriteAllText(Path.Combine(dir, "QuickSelect.1.qs"), "")
            File.WriteAllText(Path.Combine(dir, "QuickSelect.1.dll"), "")
            Assert.ThrowsAny(Of Exception)(Function() New QSServer(dir))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
