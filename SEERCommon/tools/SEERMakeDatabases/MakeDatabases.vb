Imports System.Data.SQLite
Imports System.IO

''' <summary>
''' SEERMakeDatabases DATA_FOLDER OUT_FOLDER: for each standard (ANSI, ISO, DIN, JIS) writes
''' OUT_FOLDER/SEER_&lt;standard&gt;.db from the scripts DATA_FOLDER/Common/*.sql and
''' DATA_FOLDER/&lt;standard&gt;/*.sql, run in file-name order.
''' </summary>
Module MakeDatabases

    ''' <summary>
    ''' The order sets which database is built and reported first. Each name is both a subfolder of
    ''' the data folder and part of an output file name.
    ''' </summary>
    Private ReadOnly Standards() As String = {"ANSI", "ISO", "DIN", "JIS"}

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: SEERMakeDatabases DATA_FOLDER OUT_FOLDER")
            Return 2
        End If
        Dim lData As String = args(0)
        Dim lOut As String = args(1)
        Directory.CreateDirectory(lOut)
        For Each lStandard As String In Standards
            Dim lScripts As New List(Of String)
            ' Common scripts run before the standard's own, so later scripts see what common ones
            ' made. A missing folder adds no scripts.
            For Each lFolder As String In New String() {Path.Combine(lData, "Common"), Path.Combine(lData, lStandard)}
                If Directory.Exists(lFolder) Then
                    Dim lFiles() As String = Directory.GetFiles(lFolder, "*.sql")
                    ' Ordinal sorting ignores culture, so "10_a.sql" runs before "2_b.sql" because
                    ' '1' sorts before '2'.
                    Array.Sort(lFiles, StringComparer.Ordinal)
                    lScripts.AddRange(lFiles)
                End If
            Next
            Dim lDb As String = Path.Combine(lOut, "SEER_" & lStandard & ".db")
            ' Deleting the old file makes each run start from an empty database rather than add to
            ' the last one.
            If File.Exists(lDb) Then File.Delete(lDb)
            Using lConnection As New SQLiteConnection("Data Source=" & lDb)
                lConnection.Open()
                For Each lScript As String In lScripts
                    ' Each script commits in its own transaction. On failure, the scripts already
                    ' committed stay in the partly built file, and Return stops the remaining
                    ' standards.
                    Using lTransaction As SQLiteTransaction = lConnection.BeginTransaction()
                        Using lCommand As New SQLiteCommand(File.ReadAllText(lScript), lConnection, lTransaction)
                            Try
                                lCommand.ExecuteNonQuery()
                            Catch ex As SQLiteException
                                Console.Error.WriteLine(lScript & ": " & ex.Message)
                                Return 1
                            End Try
                        End Using
                        lTransaction.Commit()
                    End Using
                Next
            End Using
            Console.WriteLine(lDb & ": " & lScripts.Count & " scripts")
        Next
        Return 0
    End Function

End Module
