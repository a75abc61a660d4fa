Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports GardeFen.VisualBasic.Utility.VBNetUtility

Public Module FileIOUtil

    ''' <summary>
    ''' Read the file contents and return as a single string
    ''' </summary>
    ''' <param name="fileName">filename to read</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public Function ReadFileIntoString(ByVal fileName As String) As String
        Dim strVal As String = Nothing
        ' A missing file and a read failure both return Nothing, so callers cannot tell them
        ' apart.
        If Not (FileExist(fileName)) Then Return Nothing
        Dim objReader As StreamReader = Nothing
        Try
            objReader = New StreamReader(fileName)
            strVal = objReader.ReadToEnd()
        Catch ex As Exception
            'Trap for exception here
        Finally
            'Cleanup    
            If (objReader IsNot Nothing) Then
                objReader.Close()
                objReader.Dispose()
            End If
        End Try
        Return strVal
    End Function

    Public Function ReadFileLines(ByVal file As String) As String()
        Dim lines As String()
        ' Unlike ReadFileIntoString, this throws when the file is missing or unreadable.
        lines = System.IO.File.ReadAllLines(file)
        Return (lines)
    End Function


    ''' <summary>
    ''' Any exception gives False. When enc is Nothing, the StreamWriter default encoding is used.
    ''' WriteLine always appends a line break after value.
    ''' </summary>
    Public Function WriteStringToFile(ByVal fileName As String, ByVal value As String, ByVal enc As System.Text.Encoding) As Boolean
        Dim objStream As Stream = Nothing
        Dim bWorkedFine As Boolean = False
        Try
10:         objStream = File.Open(fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Write)
            ' OpenOrCreate does not truncate. Without this, shorter content would leave the tail
            ' of the old file in place.
            objStream.SetLength(0)
            If Not (enc Is Nothing) Then
20:             Using objWriter As New System.IO.StreamWriter(System.IO.Stream.Synchronized(objStream), enc)
30:                 objWriter.WriteLine(value)
                End Using
            Else
50:             Using objWriter As New System.IO.StreamWriter(System.IO.Stream.Synchronized(objStream))
60:                 objWriter.WriteLine(value)
                End Using
            End If
            bWorkedFine = True

        Catch ex As Exception
            bWorkedFine = False
        Finally
            ' The stream is also disposed here so it is released when the writer cannot be created
            ' or the write throws.
            If (objStream IsNot Nothing) Then objStream.Dispose()
        End Try
        Return bWorkedFine
    End Function
    ''' <summary>
    ''' Writes the string into a file
    ''' </summary>
    ''' <param name="fileName">fileName of a file to which string has to be written</param>
    ''' <param name="value">string that has to be written to the file</param>
    ''' <returns>
    ''' True = Write to file worked fine
    ''' False = Write to file did not work
    ''' </returns>
    ''' <remarks></remarks>
    Public Function WriteStringToFile(ByVal fileName As String, ByVal value As String) As Boolean
        Dim objStream As Stream = Nothing
        Dim objwriter As StreamWriter = Nothing
        Try
10:         objStream = File.Open(fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Write)
            objStream.SetLength(0)
20:         objwriter = New StreamWriter(objStream)
            objwriter.WriteLine(value)
        Catch ex As Exception
            ' Finally still runs after this Return, so the writer and stream are closed on failure
            ' too.
            Return False
        Finally
            'Cleanup    
            If (objwriter IsNot Nothing) Then
                objwriter.Close()
            End If
            If (objStream IsNot Nothing) Then
                objStream.Close()
            End If
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Creates the file if it is missing. FileShare.ReadWrite lets other handles read and write it
    ''' meanwhile. Each call adds value plus a line break.
    ''' </summary>
    Public Function AppendStringToFile(ByVal fileName As String, ByVal value As String) As Boolean
        Dim objStream As Stream = Nothing
        Dim objwriter As StreamWriter = Nothing
        Try
10:         objStream = File.Open(fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
30:         objwriter = New StreamWriter(objStream)
            objwriter.WriteLine(value)
        Catch ex As Exception
            Return False
        Finally
            'Cleanup    
            If (objwriter IsNot Nothing) Then
                objwriter.Flush()
                objwriter.Close()
                objwriter.Dispose()
            End If
            If (objStream IsNot Nothing) Then
                objStream.Dispose()
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' This method tries to copy the file from one place to another, a return value of true
    ''' will indicate success.
    ''' </summary>
    ''' <param name="oldFileName">Name of the file to be copied</param>
    ''' <param name="newFileName">Name of the new file</param>
    ''' <returns>
    ''' True = If the copy operation worked fine.
    ''' False = If the copy operation failed
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SafeCopy(ByVal oldFileName As String, ByVal newFileName As String) As Boolean
        Try
            ' When IsSameFilePath matches the two names, nothing is copied and success is
            ' reported.
            If (IsSameFilePath(oldFileName, newFileName, False)) Then Return True

            If (File.Exists(newFileName)) Then
                ' A read-only target would block the overwrite, so its attributes are reset first.
                SetFileAttribute(newFileName, FileAttributes.Normal)
            End If
            My.Computer.FileSystem.CopyFile(oldFileName, newFileName, True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function SafeKill(ByVal fileName As String, ByVal retryAttempts As Integer) As Boolean
        If (fileName = "") Then Return False
        ' One attempt or fewer means a single try with no delay.
        If (retryAttempts <= 1) Then Return SafeKill(fileName)
        'We have more than one retry attempt
        For iLoop As Integer = 0 To retryAttempts - 1
            If (SafeKill(fileName)) Then Return True
            System.Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Safe kill the file
    ''' </summary>
    ''' <param name="fileName">Name of the file</param>
    ''' <returns>True = If the file has been killed or did not exist
    ''' False = If the file could not be killed
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SafeKill(ByVal fileName As String) As Boolean
        Try
            ' A file that does not exist counts as deleted.
            If Not File.Exists(fileName) Then Return True
            ' Clearing read-only first lets DeleteFile succeed on such files.
            SetFileAttribute(fileName, FileAttributes.Normal)
            My.Computer.FileSystem.DeleteFile(fileName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Move a file from one place to another, a return value of true
    ''' will indicate success.
    ''' </summary>
    ''' <param name="OldFileName">Name of the file to be copied</param>
    ''' <param name="NewFileName">Name of the new file</param>
    ''' <returns>
    ''' True = If the move operation worked fine.
    ''' False = If the move operation failed
    ''' </returns>
    ''' <remarks></remarks>
    ''' <example>
    ''' Dim FileMove As Boolean
    ''' FileMove = FileIOUtil.SafeMove(Me.FILE_NAME, Me.BACKUP_FILE)
    ''' </example>
    Public Function SafeMove(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Try
            If (IsSameFilePath(OldFileName, NewFileName, False)) Then Return True
            If (File.Exists(NewFileName)) Then
                ' If the target cannot be deleted, the source is left in place and False is
                ' returned.
                If Not (SafeKill(NewFileName)) Then Return False
            End If
            My.Computer.FileSystem.MoveFile(OldFileName, NewFileName, True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function WaitForFile(ByVal file As String, ByVal TimeoutSecs As Integer) As Boolean
        ' Polls every 500 ms, so the count is doubled. For example, 3 seconds gives 6 polls. A
        ' file already present returns True at once. A timeout of 0 or less still waits one poll.
        TimeoutSecs = TimeoutSecs * 2
        While Not FileExist(file)
            SysUtility.Sleep(500)
            TimeoutSecs -= 1
            If (TimeoutSecs <= 0) Then Return False
        End While
        Return True
    End Function

    Public Function GetFileAttribute(ByVal fileName As String) As FileAttributes
        Dim fa As FileAttributes

        fa = FileAttributes.Normal
        ' A missing file reports Normal, the same as an existing file with no attributes set.
        If Not File.Exists(fileName) Then Return fa
        fa = File.GetAttributes(fileName)
        Return fa
    End Function
    Public Function SetFileAttribute(ByVal fileName As String, ByVal attr As FileAttributes) As Boolean
        Try
            If Not File.Exists(fileName) Then Return False
            File.SetAttributes(fileName, attr)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stops at the first failure. Files already processed keep the new attribute.
    ''' </summary>
    Public Function SetFilesAttribute(ByVal sourcePath As String, ByVal recurse As Boolean, ByVal attr As FileAttributes) As Boolean
        If Not (VBNetUtility.DirExist(sourcePath)) Then Return False
        For Each f As String In Directory.GetFiles(sourcePath)
            If Not (SetFileAttribute(f, attr)) Then Return False
        Next
        If (recurse) Then
            For Each d As String In Directory.GetDirectories(sourcePath)
                If Not (SetFilesAttribute(d, recurse, attr)) Then Return False
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' This function returns a non-existing temp file
    ''' </summary>
    ''' <returns>
    ''' string containing a non exisiting temp folder name
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetTempFolderName() As String
        ' Only checks the name. No folder is created, so the caller must create it.
        Dim rv As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        While ((Directory.Exists(rv)) Or (File.Exists(rv)))
            rv = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        End While
        Return (rv)
    End Function

    ''' <summary>
    ''' This function gets a guid non-existing temp file
    ''' </summary>
    ''' <returns>
    ''' returns a non-existing guid temp file
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetTempFolderNameGuid() As String
        Dim rv As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        While ((Directory.Exists(rv)) Or (File.Exists(rv)))
            rv = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        End While
        Return (rv)
    End Function

End Module
