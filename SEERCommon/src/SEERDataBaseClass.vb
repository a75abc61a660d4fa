Imports System.Data.SQLite
Imports System.IO

''' <summary>
''' The engineering tables, one SQLite database per design standard: 1 ANSI, 2 ISO, 3 DIN, 4 JIS
''' (files SEER_ANSI.db … SEER_JIS.db in the folder of setting DataBaseDirectory, by default
''' SEER\Data in the output folder). The build makes them from the SQL text in SEERCommon/data/db.
''' </summary>
Public Class SEERDataBaseClass

    Private Shared ReadOnly mStandardNames() As String = {"ANSI", "ISO", "DIN", "JIS"}

    Private mDataBaseName As String
    Private mConnection As SQLiteConnection

    ' The callers pass the password here; it is kept as given.
    Public Sub New(ByVal DataBaseName As String)
        mDataBaseName = DataBaseName
    End Sub

    ''' <summary>The database file of a standard (1 to 4).</summary>
    Public Shared Function DataBaseFile(ByVal Standard As Short) As String
        If Standard < 1 OrElse Standard > mStandardNames.Length Then
            Throw New ArgumentOutOfRangeException("Standard", Standard, "The standard is 1 (ANSI), 2 (ISO), 3 (DIN) or 4 (JIS).")
        End If
        Dim lFolder As String = SEERRegistryClass.ReadSetting("DataBaseDirectory", "Data")
        Return Path.Combine(lFolder, "SEER_" & mStandardNames(Standard - 1) & ".db")
    End Function

    '***************************************************************************
    ' Opens the database of the standard and returns the open connection.
    '***************************************************************************
    Public Function OpenConnection(ByVal Standard As Short) As SQLiteConnection
        Dim lFile As String = DataBaseFile(Standard)
        If Not File.Exists(lFile) Then Throw New FileNotFoundException("The database of the standard is missing.", lFile)
        mConnection = New SQLiteConnection("Data Source=" & lFile & ";Read Only=True")
        mConnection.Open()
        Return mConnection
    End Function

    '***************************************************************************
    ' Closes the connection OpenConnection gave last.
    '***************************************************************************
    Public Sub CloseConnection1()
        If mConnection IsNot Nothing Then
            ' Closed, not disposed: the callers may still ask their connection for its State.
            ' A caller that disposed its connection already (the chain's FormClosed) left it closed.
            Try
                If mConnection.State <> ConnectionState.Closed Then mConnection.Close()
            Catch ex As ObjectDisposedException
            End Try
            mConnection = Nothing
        End If
    End Sub

End Class
