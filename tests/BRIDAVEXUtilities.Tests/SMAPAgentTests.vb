Imports Xunit
Imports BRIDAVEX.Utilities

Public Class SMAPAgentTests
    <Fact>
    Public Sub AnEmptyAddToolSettingStillWritesTheRefresh()
        Const ADDTOOL As String = "SOFTWARE\RenvoLia.NET\SMAP\AddTool"
        ' Whether the key existed before the run decides the cleanup, so the test only deletes a
        ' key it caused to be created.
        Dim existed As Boolean
        Using k = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(ADDTOOL)
            existed = k IsNot Nothing
        End Using
        Try
            ' An empty add-tool setting string splits into one item without a value.
            Dim agent As New SMAPAgent
            agent.AddToolSettings = New Collection From {""}
            ' After the run the test reads the key from HKLM and expects a "refresh" value in it.
            agent.RunSMAPAgent(True)
            Using k = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(ADDTOOL)
                Assert.NotNull(k.GetValue("refresh"))
            End Using
        Finally
            ' DeleteSubKeyTree with False does not throw when the key is already missing.
            If Not existed Then Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(ADDTOOL, False)
        End Try
    End Sub
End Class
