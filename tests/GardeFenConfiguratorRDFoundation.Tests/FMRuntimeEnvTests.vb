''' <summary>
''' Checks how FMRuntimeEnv scopes variables and how their XML dump works: a variable added inside a
''' scope hides an outer one of the same name until LeaveScope drops it, while one added with global
''' scope outlives the scope. The second test dumps two variables named in a comma-and-space list to
''' XML, then loads only one of them into a fresh environment under the new name given by a
''' "(VARNAME=...)" option.
''' </summary>
Public Class FMRuntimeEnvTests

    <Fact>
    Public Sub InnerScopeVariablesGoAtLeaveScopeGlobalOnesStay()
        Dim env As New FMRuntimeEnv()
        env.AddVar("outer", FMValue.NewInteger(1))
        env.EnterScope()
        env.AddVar("inner", FMValue.NewInteger(2))
        env.AddVar("outer", FMValue.NewInteger(20))
        env.AddVarWithGlobalScope("shared", FMValue.NewInteger(3))
        Assert.Equal(20, env.GetVar("outer").Base.GetInt())
        env.LeaveScope()

        Assert.False(env.ContainsVar("inner"))
        Assert.Null(env.GetVar("inner"))
        Assert.Equal(1, env.GetVar("outer").Base.GetInt())
        Assert.Equal(3, env.GetVar("shared").Base.GetInt())
        Assert.Equal(New String() {"shared", "outer"}, env.GetInScopeVarNames())
    End Sub

    <Fact>
    Public Sub VariablesListedWithSpacesAreDumpedAndLoadedUnderANewName()
        Dim env As New FMRuntimeEnv()
        env.AddVar("a", FMValue.NewInteger(1))
        env.AddVar("b", FMValue.NewInteger(2))
        Dim empty As Boolean
        Dim dump As Xml.XmlNode = BLFMRuntimeEnv.GetVarsToXml("vars", env, "a, b", "", False, empty)
        Assert.Equal(2, dump.ChildNodes.Count)

        Dim target As New FMRuntimeEnv()
        BLFMRuntimeEnv.SetVarsFromXml("vars", dump.OuterXml, New FMSemanticEnv(), target, "b", "(VARNAME=c)", empty)
        Assert.Equal(2, target.GetVar("c").Base.GetInt())
    End Sub

End Class
