Public Class DBUtilityTests

    <Fact>
    Public Sub ConnectionStringParametersAreReadByName()
        Dim conn As String = "Provider=SQLOLEDB;Data Source=srv01;Initial Catalog=Parts;User ID=cad;Password=x1;Mode=Read"
        Assert.Equal("srv01", DBUtility.GetConnectionStringParam(conn, DBUtility.CONN_STRING_PARAM.DATA_SOURCE))
        Assert.Equal("Parts", DBUtility.GetConnectionStringParam(conn, DBUtility.CONN_STRING_PARAM.INITIAL_CATALOG))
        Assert.Equal("cad", DBUtility.GetConnectionStringParam(conn, DBUtility.CONN_STRING_PARAM.USER_ID))
        Assert.True(DBUtility.IsReadOnlyConnectionString(conn))
        Assert.Equal("", DBUtility.GetConnectionStringParam("Data Source=srv01", DBUtility.CONN_STRING_PARAM.INITIAL_CATALOG))
    End Sub

End Class
