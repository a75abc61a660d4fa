''' <summary>
''' Checks DBUtility's connection-string helpers on literal strings. Parameters are read by key, and
''' an absent key gives an empty string. A string with Mode=Read counts as read-only.
''' ComposeSimpleSelectQuery pairs comma-separated columns, values and types, and writes the date
''' value as a quoted yyyyMMdd literal. GetConnectionStringTypeFlags sends the MSDAORA provider
''' through OleDb, while the (USEMSORA) marker sets the Oracle flag.
''' </summary>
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

    <Fact>
    Public Sub ADateFieldIsFilteredByItsColumn()
        Dim conn As String = "Provider=SQLOLEDB;Data Source=srv01;Initial Catalog=Parts"
        Assert.Equal("SELECT * FROM [Orders] WHERE [Shipped] = '20240305' AND [Qty] = 4", DBUtility.ComposeSimpleSelectQuery(conn, "Orders", "Shipped,Qty", "2024-03-05,4", "date,integer"))
    End Sub

    <Fact>
    Public Sub AStringForTheMicrosoftOleDbProviderForOracleIsOpenedThroughOleDb()
        Dim useMsOra, useMsSql, useOdbc, useOleDb As Boolean
        DBUtility.GetConnectionStringTypeFlags("Provider=MSDAORA;Data Source=orcl;User ID=cad;Password=x1", useMsOra, useMsSql, useOdbc, useOleDb)
        Assert.Equal({False, False, False, True}, {useMsOra, useMsSql, useOdbc, useOleDb})
        DBUtility.GetConnectionStringTypeFlags("Data Source=orcl;User ID=cad;Password=x1;(USEMSORA)", useMsOra, useMsSql, useOdbc, useOleDb)
        Assert.True(useMsOra)
    End Sub

End Class
