' Launches documents, web, mail and news addresses, Explorer views and programs through the
' Windows shell. Most public routines fill in the four ShellExecute arguments (verb, file,
' parameters, directory) and pass them to RunShellExecute, which uses the desktop window as owner
' and does not wait. RunShellExecuteEx, RunShell and StartProcess are the routes that can block
' until the started process ends. They do so through a process-handle wait, a 200 ms polling loop
' and Process.WaitForExit respectively, and RunShell always waits.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Module ShellUtility

#Region " Declarations "

    'Constants for SHELLEXECUTE nShowCmd parameter:
    'Use these constants in lieu of the vbConstants listed
    'in the VBAPISHELL.TXT file, as they are more intuitive
    Private Const SW_SHOWNORMAL As Long = 1
    Private Const SW_SHOWMAXIMIZED As Long = 3
    Private Const SW_SHOWDEFAULT As Long = 10

    ''' <summary>
    ''' Percent-encoded carriage return and line feed, the form a line break takes inside a mailto:
    ''' body.
    ''' </summary>
    Private Const mailNewLine As String = "%0D%0A"

    'Used in conjunction with ShellExecute:
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer

#End Region


#Region " Shell To 'Internet' Functions "

    '//NOTE: If you do not have an email program associated
    ' to send message, no harm will be done to your
    ' system... Your systems "invalid association
    ' error" will appear should there be no registered
    ' association for that extension.

    Public Sub ShellOpen_WebPage(ByVal sUrl As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sTopic = "Open"
        ' The address is passed as the file with the Open verb, so the shell starts whatever
        ' handler is registered for its scheme.
        sFile = sUrl
        sParams = Nothing
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    '//NOTE:　Explorer　will　load　the　following　application　(if　exist)
    Public Sub ShellOpen_HomePage()
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sTopic = "Open"
        sFile = "explorer.exe"
        ' The :: prefix makes Explorer treat the argument as a shell namespace class ID rather
        ' than a file path.
        sParams = "::{871C5380-42A0-1069-A2EA-08002B30309D}"
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    Public Sub ShellOpen_SendEmail(ByVal eMail As String, ByVal sSubject As String, ByVal sBody As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sTopic = "Open"
        sFile = "mailto:" & eMail & "?&subject=" & sSubject & "&body=" & sBody
        sParams = Nothing
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    Public Sub ShellOpen_SendEmailRaw(ByVal eMail As String, ByVal sRawData As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sTopic = "Open"
        sFile = "mailto:" & eMail & "?" & sRawData
        sParams = Nothing
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub


    Public Sub ShellOpen_Newsgroup(ByVal NewsServerSite As String, _
                                   ByVal NewsGroup As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sTopic = "Open"
        If NewsGroup <> "" Then NewsGroup = "/" & NewsGroup
        sFile = "news://" & NewsServerSite & NewsGroup
        sParams = Nothing
        sDirectory = Nothing

        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

#End Region
 
#Region " Load File or Application to Run "

    '// Load a Document and Open the "Associated" Application to Manipulate It
    Public Sub ShellOpen_LoadDocument(ByVal DocFileName As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sTopic = "Open"
        sFile = DocFileName
        sParams = Nothing
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    '// Execute a Command on a Document in Its "Associated" Application
    ' Example: Shell the Windows Control Panel to "Print" This Documents
    Public Sub ShellOpen_DoCommand(ByVal DocFileName As String, _
                                   ByVal ShellCommand As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sTopic = ShellCommand     ' Shell Command is "edit", "print", Etc.
        sFile = DocFileName
        sParams = Nothing
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    '// Load a Multimedia File and Start It with NT 4.0's Slick Media Player!
    Public Sub ShellOpen_PlayMultimedia(ByVal MMFileName As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        ' Uses the Play verb instead of Open, so the file type's registered handler must define
        ' that verb.
        sTopic = "Play"
        sFile = MMFileName
        sParams = Nothing
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    '// Can't Find an Editor?  Open a Plain Text File with Windows Notepad!
    Public Sub ShellOpen_EditWithNotepad(ByVal TestFileName As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sFile = "notepad.exe"
        ' The file goes to Notepad as its command-line argument rather than as the shell target,
        ' which bypasses the file's own association.
        sParams = TestFileName
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

#End Region

#Region " Shell To Explorer App "

    '// Open a Windows Explorer View of Any Folder
    Public Sub ShellOpen_OpenFolder(ByVal FolderName As String, _
                                    Optional ByVal bExplorerView As Boolean = False)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sFile = "explorer.exe"
        If bExplorerView Then
            ' The /e, switch asks for Explorer's view with the folder tree. Without it, only the
            ' folder path is passed and a plain folder window opens.
            sParams = "/e," & FolderName
        Else    ' Open Folder View with "Open"
            sParams = FolderName
        End If
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    '// Open a Windows Explorer with the "File Selected" as Specified
    Public Sub ShellOpen_LocateFile(ByVal FileName As String, _
                                    Optional ByVal bExplorerView As Boolean = False)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sFile = "explorer.exe"
        If bExplorerView Then
            ' The /select, switch opens the file's containing folder with the file highlighted;
            ' adding /e, also shows the tree.
            sParams = "/e,/select," & FileName
        Else    ' Open Folder View with "Open"
            sParams = "/select," & FileName
        End If
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    '// Open the Recycle Bin Explorer View
    Public Sub ShellOpen_RecycleBin()
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sFile = "explorer.exe"
        ' The /n, switch requests a new window, and the :: class ID names the namespace folder to
        ' display.
        sParams = "/n,::{645FF040-5081-101B-9F08-00AA002F954E}"
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

    '// Open Any Special Explorer View with Valid ClassId
    Public Sub ShellOpen_SpecialFolder(ByVal sClassId As String)
        Dim sTopic As String
        Dim sFile As String
        Dim sParams As String
        Dim sDirectory As String

        sFile = "explorer.exe"
        ' sClassId goes straight to Explorer, so it must carry the ::{...} form itself, as in
        ' ShellOpen_RecycleBin.
        sParams = sClassId
        sDirectory = Nothing
        Call RunShellExecute(sTopic, sFile, sParams, sDirectory, SW_SHOWDEFAULT)
    End Sub

#End Region

#Region " Other Necessary Ops "

    Public Sub RunShellExecute(ByVal sTopic As String, _
                               ByVal sFile As String, _
                               ByVal sParams As String, _
                               ByVal sDirectory As String, _
                               ByVal nShowCmd As Integer)
        Dim hWnd As Integer
        Dim ret As Integer

        hWnd = GetDesktopWindow
        ' Every ShellOpen_ routine reaches this call with SW_SHOWDEFAULT, which leaves the window
        ' state to the launched program. The desktop window is given as the owner of any shell
        ' dialogs.
        ret = API_ShellExecute.ShellExecute(hWnd, sTopic, sFile, sParams, sDirectory, nShowCmd)
    End Sub

    Private dwOptSelected As Long

#End Region

#Region " Wait for the end of process "

    ''' <summary>
    ''' Unlike RunShellExecute, this reports failure by throwing a Win32Exception built from the
    ''' last Win32 error. When WaitForTermination is True, it also keeps the process handle and
    ''' blocks until that process exits.
    ''' </summary>
    Public Sub RunShellExecuteEx(ByVal sVerb As String, ByVal sFile As String, ByVal sParams As String, ByVal sDirectory As String, ByVal WaitForTermination As Boolean)
        Dim ex As New API_ShellExecute.SHELLEXECUTEINFO()

        '必須パラメータの設定
        ex.cbSize = Marshal.SizeOf(ex)

        '初期化
        ex.lpVerb = sVerb
        ex.lpFile = sFile
        ex.lpParameters = sParams
        ex.lpDirectory = sDirectory

        ex.hwnd = API_Win.GetDesktopWindow

        '終了するまで処理待機する
        If WaitForTermination = True Then
            ' SEE_MASK_NOCLOSEPROCESS makes the call return the new process handle in hProcess;
            ' without it there is nothing to wait on.
            ex.fMask = API_ShellExecute.SEE_MASK_NOCLOSEPROCESS
        End If

        ex.nShow = 5

        '呼び出し実行
        If API_ShellExecute.ShellExecuteEx(ex) = False Then
            Dim e As New Win32Exception(Marshal.GetLastWin32Error())
            Throw e
        End If

        If WaitForTermination = True Then
            ' hProcess can be zero when the shell started no new process for the file, and in that
            ' case the routine returns without waiting.
            If ex.hProcess.ToInt32 = 0 Then Exit Sub 'nullの場合待機終了

            '終了を待機する
            API_Process.WaitForSingleObject(ex.hProcess, -1)
            ' The wait before this line uses -1, the INFINITE timeout, so the calling thread, UI
            ' included, is blocked until the process ends. The handle belongs to the caller
            ' because of the mask and is released here.
            API_Process.CloseHandle(ex.hProcess)
        End If
    End Sub

    Public Sub RunShell(ByVal cmdline As String, ByVal style As AppWinStyle)
        Dim pid As Int32
        Dim task_id As Integer
        Dim exit_code As Int32

        ' Shell starts the command line and returns its process id, which OpenProcess turns into a
        ' handle for querying the exit code.
        pid = Shell(cmdline, style)
        task_id = API_Process.OpenProcess(&H400, VBNetUtility.Bool2Int(False), pid)
        Do
            ' Polls every 200 ms and calls DoEvents so a form stays responsive. The loop continues
            ' while the exit code still reads STATUS_PENDING, the value reported for a process
            ' that is running.
            API_Process.GetExitCodeProcess(task_id, exit_code)
            Application.DoEvents()
            Threading.Thread.Sleep(200)
        Loop While exit_code = API_Process.STATUS_PENDING
        ' The handle is kept as an Integer, so it is wrapped in an IntPtr for CloseHandle after
        ' the process has ended.
        API_Process.CloseHandle(New IntPtr(task_id))
    End Sub
#End Region

#Region " Start process "

    Public Sub StartProcess(ByVal fileName As String, ByVal arguments As String, _
                            ByVal waitForExit As Boolean)
        ' An empty working folder tells the full overload to leave the process's working directory
        ' unset.
        StartProcess(fileName, arguments, "", waitForExit)
    End Sub

    '新しいプロセスを開始する
    Public Sub StartProcess(ByVal fileName As String, ByVal arguments As String, _
                            ByVal workingFolder As String, _
                            ByVal waitForExit As Boolean)
        ' Using disposes the Process object on exit, which releases its handle but does not end
        ' the started program. With waitForExit False, that program keeps running on its own.
        Using p As New Process()
            p.StartInfo.FileName = fileName
            ' With UseShellExecute True, fileName can be a document or address opened through its
            ' association, not only an executable.
            p.StartInfo.UseShellExecute = True
            p.StartInfo.Arguments = arguments

            ' VB string comparison treats Nothing as equal to "", so a Nothing folder is skipped
            ' the same way as an empty one.
            If workingFolder <> "" Then p.StartInfo.WorkingDirectory = workingFolder

            p.Start()

            If waitForExit Then
                ' WaitForExit has no timeout here, so the caller blocks until the program ends.
                p.WaitForExit()
            End If
        End Using
    End Sub
#End Region

End Module
