' Process and environment helpers for Windows, built on .NET process APIs plus kernel32 calls for
' ToolHelp snapshots, system error text and launching a process under other credentials. The
' parent and child lookups walk one process snapshot, compare parent IDs and always close the
' snapshot handle. The kill helpers all go through Process.Kill and swallow exceptions, so callers
' learn little about failures. Several Boolean functions rely on Visual Basic returning False by
' default when no Return runs, which is why the BC42105 and BC42106 warnings are turned off around
' them.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text


Public Module SysUtility
    ''' <summary>
    ''' Flag values passed to CreateProcessWithLogonW and STARTUPINFO by ShellWithCredential; only
    ''' NORMAL_PRIORITY_CLASS, STARTF_USESHOWWINDOW and SW_SHOW are used here.
    ''' </summary>
    Public Const NORMAL_PRIORITY_CLASS As Integer = &H20
    Public Const STARTF_USESHOWWINDOW As Integer = &H1
    Public Const LOGON_WITH_PROFILE As Integer = &H1

    Public Const SW_HIDE As Short = 0
    Public Const SW_SHOW As Short = 5

    ' The CharSet must match the CharSet of the corresponding PInvoke signature
    <StructLayout(LayoutKind.Sequential)>
    Public Structure STARTUPINFO
        Public cb As Integer
        Public lpReserved As String
        Public lpDesktop As String
        Public lpTitle As String
        Public dwX As Integer
        Public dwY As Integer
        Public dwXSize As Integer
        Public dwYSize As Integer
        Public dwXCountChars As Integer
        Public dwYCountChars As Integer
        Public dwFillAttribute As Integer
        Public dwFlags As Integer
        Public wShowWindow As Short
        Public cbReserved2 As Short
        Public lpReserved2 As IntPtr
        Public hStdInput As IntPtr
        Public hStdOutput As IntPtr
        Public hStdError As IntPtr
    End Structure

    ' The CharSet must match the CharSet of the corresponding PInvoke signature
    <StructLayout(LayoutKind.Sequential)>
    Public Structure PROCESS_INFORMATION
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public dwProcessId As Integer
        Public dwThreadId As Integer
    End Structure


    Public Function GetAssemblyExecutionPath() As String
        Dim DS As String = "/"
        Dim tmp As String = Reflection.Assembly.GetExecutingAssembly().CodeBase
        If tmp.Substring(0, 5).ToLowerInvariant = "file:" Then tmp = tmp.Substring(5)
        Do Until tmp.Substring(0, 1) <> DS
            tmp = tmp.Substring(1)
        Loop

        tmp = tmp.Replace(DS, "\")

        Return VBNetUtility.Path2Dir(tmp)


    End Function

    ''' <summary>
    ''' Same conversion as GetAssemblyExecutionPath, but for the entry assembly, and returns the
    ''' full file path rather than passing it to Path2Dir.
    ''' </summary>
    Public Function GetProcessExecutionFile() As String
        Dim DS As String = "/"
        Dim tmp As String = Reflection.Assembly.GetEntryAssembly.GetName.CodeBase
        If tmp.Substring(0, 5).ToLowerInvariant = "file:" Then tmp = tmp.Substring(5)
        Do Until tmp.Substring(0, 1) <> DS
            tmp = tmp.Substring(1)
        Loop

        tmp = tmp.Replace(DS, "\")

        Return tmp


    End Function

    Public Function GetProcessExecutionPath() As String
        Dim tmp As String = GetProcessExecutionFile()
        Return VBNetUtility.Path2Dir(tmp)
    End Function

    ''' <summary>
    ''' Process.GetProcessById throws when no process has that ID, so this turns that case, and any
    ''' other exception, into Nothing.
    ''' </summary>
    Public Function SafeGetProcessById(ByVal pId As Integer) As Process
        Try
            Return Process.GetProcessById(pId)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    'Get the Parent Process
    Public Function GetParentProcess(ByVal pId As Integer) As Process
        Dim parentProcessID As Integer
        Dim processId As Integer

        If pId > 0 Then
            processId = pId
        Else
            processId = Process.GetCurrentProcess.Id
        End If

        ' TH32CS_SNAPPROCESS asks for a snapshot of all processes; the second argument is ignored
        ' for that flag.
        Dim SnapShot_Handle As IntPtr = CreateToolhelp32Snapshot(TH32CS_SNAPPROCESS, 0)
        If SnapShot_Handle = IntPtr.Zero Then
            Return Nothing
        End If

        Dim ProcEntry As New PROCESSENTRY32
        ' dwSize must hold the structure size before Process32First, or the call fails.
        ProcEntry.dwSize = Marshal.SizeOf(GetType(PROCESSENTRY32))

        If Process32First(SnapShot_Handle, ProcEntry) = False Then
            API_Process.CloseHandle(SnapShot_Handle)
            Return Nothing
        End If

        ' Stops at the first entry that yields a nonzero parent ID or at the end of the snapshot,
        ' so a parent ID of 0 is treated as no parent.
        Do
            If processId = ProcEntry.th32ProcessID Then
                parentProcessID = ProcEntry.th32ParentProcessID
            End If
        Loop Until parentProcessID <> 0 Or Process32Next(SnapShot_Handle, ProcEntry) = False
        API_Process.CloseHandle(SnapShot_Handle)

        If parentProcessID > 0 Then
            ' The parent may have exited since the snapshot, in which case SafeGetProcessById
            ' gives Nothing.
            Return SafeGetProcessById(parentProcessID)
        End If

        Return Nothing

    End Function

    Public Function GetFirstChildProcess(ByVal pId As Integer) As Process
        Dim FirstChildProcessID As Integer
        Dim processId As Integer

        Try

            ' Unlike GetParentProcess, a pId of zero or less does not fall back to the current
            ' process and simply returns Nothing.
            If pId > 0 Then
                processId = pId
            Else
                Return Nothing
            End If

            Dim SnapShot_Handle As IntPtr = CreateToolhelp32Snapshot(TH32CS_SNAPPROCESS, 0)
            If SnapShot_Handle = IntPtr.Zero Then
                Return Nothing
            End If

            Dim ProcEntry As New PROCESSENTRY32
            ProcEntry.dwSize = Marshal.SizeOf(GetType(PROCESSENTRY32))

            If Process32First(SnapShot_Handle, ProcEntry) = False Then
                API_Process.CloseHandle(SnapShot_Handle)
                Return Nothing
            End If

            ' The child is the first match in snapshot order, not necessarily the oldest; any
            ' exception, including one from GetProcessById when the child has already exited, ends
            ' in the Catch and returns Nothing.
            Do
                If processId = ProcEntry.th32ParentProcessID Then
                    FirstChildProcessID = ProcEntry.th32ProcessID
                End If
            Loop Until FirstChildProcessID <> 0 Or Process32Next(SnapShot_Handle, ProcEntry) = False
            API_Process.CloseHandle(SnapShot_Handle)

            If FirstChildProcessID > 0 Then
                Return System.Diagnostics.Process.GetProcessById(FirstChildProcessID)
            End If

            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Shared by both snapshot walks as the process-list flag.
    ''' </summary>
    Private TH32CS_SNAPPROCESS As UInt32 = &H2
    Public Structure PROCESSENTRY32
        Dim dwSize As Integer
        Dim cntUsage As Integer
        Dim th32ProcessID As Integer
        Dim th32DefaultHeapID As IntPtr
        Dim th32ModuleID As Integer
        Dim cntThreads As Integer
        Dim th32ParentProcessID As Integer
        Dim pcPriClassBase As Integer
        Dim dwFlags As Integer
        ''' <summary>
        ''' Holds the executable name as a fixed buffer of 260 characters inline in the structure,
        ''' matching the native layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Dim szExeFile As String
    End Structure

    Public Declare Function CreateToolhelp32Snapshot Lib "kernel32.dll" (ByVal dwFlags As UInt32, ByVal th32ProcessID As UInt32) As IntPtr
    Public Declare Function Process32First Lib "kernel32.dll" (ByVal hSnapshot As IntPtr, ByRef lppe As PROCESSENTRY32) As Boolean
    Public Declare Function Process32Next Lib "kernel32.dll" (ByVal hSnapshot As IntPtr, ByRef lppe As PROCESSENTRY32) As Boolean


    <DllImport("kernel32.dll", EntryPoint:="FormatMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Function FormatMessage(ByVal dwFlags As Format_Message_Flags, ByVal _
    lpSource As Integer, ByVal dwMessageId As Integer, ByVal dwLanguageId As _
    Integer, ByVal lpBuffer As StringBuilder, ByVal nSize As Integer, _
    ByVal Arguments As Integer) As Integer
    End Function

    Public Enum Format_Message_Flags As Integer
        FORMAT_MESSAGE_ALLOCATE_BUFFER = &H100
        FORMAT_MESSAGE_IGNORE_INSERTS = &H200
        FORMAT_MESSAGE_FROM_STRING = &H400
        FORMAT_MESSAGE_FROM_HMODULE = &H800
        FORMAT_MESSAGE_FROM_SYSTEM = &H1000
        FORMAT_MESSAGE_ARGUMENT_ARRAY = &H2000
    End Enum
    ''' <summary>
    ''' Passed as the StringBuilder capacity and as nSize, so messages are cut to this length.
    ''' </summary>
    Private Const MAX_MESSAGE_LENGTH As Integer = 512 '-- this is the buffer size, so dont make it too big, or this wont work

#Disable Warning BC42105, BC42106 'Tutti i percorsi di codice che terminano con Function non restituiscono un valore per cui verrà restituito il valore predefinito.
    ''' <summary>
    ''' The first query fixes how many kills are allowed; each round re-queries, kills the first
    ''' match and waits 200 ms. For example, with 3 matches it kills at most 3 times, even if new
    ''' ones appear. Returns True once a kill has been tried, otherwise False.
    ''' </summary>
    Public Function KillProcessZombie(ByVal ProcName As String) As Boolean
        Dim Procs() As Process
        Dim ProcNumber As Integer = -1
        Do
            Procs = Process.GetProcessesByName(ProcName)
            If ProcNumber = -1 Then ProcNumber = Procs.Length
            If Procs.Length > 0 And ProcNumber > 0 Then
                SafeKillProcess(Procs(0))
                Threading.Thread.Sleep(200)
                KillProcessZombie = True
                ProcNumber -= 1
            Else
                Exit Do
            End If
        Loop

    End Function

    Public Function IsProcessRunning(ByVal ProcName As String) As Boolean
        Dim Procs() As Process = New Process() {}
        ' GetProcessesByName expects the name without extension, so "App.EXE" becomes "app" before
        ' the query.
        ProcName = ProcName.ToLowerInvariant.Replace(".exe", "")
        Try
            ' If the query throws, Procs stays the empty array and the function returns False.
            Procs = Process.GetProcessesByName(ProcName)
        Catch ex As Exception

        End Try

        If Procs.Length > 0 Then Return True
    End Function

    Public Function IsProcessRunning(ByVal pid As Integer) As Boolean
        Dim proc As Process = Nothing
        Try
            ' Any exception, such as for an ID with no running process, leaves proc as Nothing and
            ' gives False.
            proc = Process.GetProcessById(pid)
        Catch ex As Exception

        End Try

        If proc IsNot Nothing Then Return True
    End Function

#Enable Warning BC42105, BC42106 ' Tutti i percorsi di codice che terminano con Function non restituiscono un valore per cui verrà restituito il valore predefinito.
    ''' <summary>
    ''' ProcObj is ByRef so the caller's variable is cleared after a successful Kill; if Kill
    ''' throws, it keeps its value.
    ''' </summary>
    Public Sub SafeKillProcess(ByRef ProcObj As System.Diagnostics.Process)
        Try
            If ProcObj Is Nothing Then Exit Sub
            ProcObj.Kill()
            ProcObj = Nothing

        Catch ex As Exception

        End Try
    End Sub

    Public Sub KillApp(ByVal name As String)
        Try
            Dim myProcess() As Process = Process.GetProcesses()
            For Each prc As Process In myProcess
                Try
                    ' Reading MainModule can throw for processes this one may not inspect, so the
                    ' inner Try skips those and goes on with the rest; the name test ignores case,
                    ' so "Notepad.exe" matches "notepad.exe".
                    If String.Compare(prc.MainModule.ModuleName, name, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                        prc.Kill()
                    End If

                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub

    Public Function PrevInstanceRunning() As Boolean
        ' The list includes this process, so an upper bound above 0 means at least two processes
        ' with this name; for example two matches give UBound 1 and True.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        End If

        Return False
    End Function

    Public Function IsRunning64bit() As Boolean
        ' Reports the bitness of the current process, not of Windows; IsRunningOnX64 does the same
        ' test through Marshal.SizeOf.
        If IntPtr.Size = 8 Then
            Return True
        End If
        Return False
    End Function

    Public Function IsInteractive() As Boolean
        Return System.Environment.UserInteractive()
    End Function

    Public ReadOnly Property IsRunningOnX64() As Boolean
        Get
            Dim bitness As Integer = Marshal.SizeOf(GetType(IntPtr)) * 8
            Return bitness = 64
        End Get
    End Property

    Private _ISWindowsX64 As Boolean?
    Public ReadOnly Property ISWindowsX64 As Boolean
        Get
            ' Computed once and cached in the nullable field.
            If Not _ISWindowsX64.HasValue Then
                Try
                    Dim iswow64 As String = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITEW6432")
                    ' PROCESSOR_ARCHITEW6432 is set only for a 32-bit process under WOW64, so
                    ' either that variable or an 8-byte pointer means 64-bit Windows.
                    _ISWindowsX64 = Not String.IsNullOrEmpty(iswow64) OrElse IntPtr.Size = 8
                Catch ex As Exception
                    _ISWindowsX64 = False
                End Try
            End If
            Return _ISWindowsX64.Value
        End Get
    End Property

    Public Function GetSysTempPath() As String
        Return Path.GetTempPath
    End Function

    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub


    'http://www.windowsdevcenter.com/pub/a/oreilly/windows/news/freels_0601.html?page=last#errorhandlers
    Public Function GetAPIErrorMessageDescription(ByVal ApiErrNumber As Integer) As String
        Dim sRtn As String
        Dim sBuff As New System.Text.StringBuilder(MAX_MESSAGE_LENGTH)
        Dim lRtn As Integer
        ' FROM_SYSTEM looks the code up in the system message table, and language 0 lets Windows
        ' choose the language; the return value is the number of characters written, with 0
        ' meaning failure.
        lRtn = FormatMessage(Format_Message_Flags.FORMAT_MESSAGE_FROM_SYSTEM, 0, ApiErrNumber, 0, sBuff, sBuff.Capacity, 0)
        If lRtn > 0 Then
            sRtn = sBuff.ToString
        Else
            ' Falls back to the number itself, for example "error 5".
            sRtn = "error " & CStr(ApiErrNumber)
        End If
        Return sRtn
    End Function

    'https://www.codeproject.com/Articles/1009717/Create-New-Process-as-Logged-on-User-from-a-Window
    'Return True if the function succeeds; otherwise,
    'call Marshal.GetLastWin32Error to get the error code.
    'The handle returned in the PROCESS_INFORMATION structure
    'must be closed via a call to CloseHandle when no longer needed.
    Public Function ShellWithCredential(ByVal strCmdLine As String,
                                        ByVal strCurrentDirectory As String,
                                        ByVal strUsername As String,
                                        ByVal strDomain As String,
                                        ByVal strPassword As String) As Boolean

        Dim ret As Integer
        Dim ProcInfo As New PROCESS_INFORMATION
        Dim startUpInfo As New STARTUPINFO

        ' cb must equal the structure size, and STARTF_USESHOWWINDOW makes wShowWindow take
        ' effect, so the new window is shown.
        startUpInfo.cb = Marshal.SizeOf(startUpInfo)
        startUpInfo.dwFlags = STARTF_USESHOWWINDOW
        startUpInfo.wShowWindow = SW_SHOW

        ' A value of 0 leaves LOGON_WITH_PROFILE unset, so the user's profile is not loaded.
        Dim logonFlags As Integer = 0
        ' The application name is Nothing, so the first token of strCmdLine names the program to
        ' run.
        ret = API_Process.CreateProcessWithLogonW(strUsername,
                                      strDomain,
                                      strPassword,
                                      logonFlags,
                                      Nothing,
                                      strCmdLine,
                                      NORMAL_PRIORITY_CLASS,
                                      IntPtr.Zero,
                                      strCurrentDirectory,
                                      startUpInfo,
                                      ProcInfo)

        ' A nonzero result is success; both handles are closed at once, so the caller gets only
        ' the Boolean and no process handle.
        If Not ret = 0 Then
            API_Process.CloseHandle(ProcInfo.hThread)
            API_Process.CloseHandle(ProcInfo.hProcess)
            Return True
        Else
            Return False
        End If
    End Function
End Module

#Enable Warning BC42105, BC42106 ' Tutti i percorsi di codice che terminano con Function non restituiscono un valore per cui verrà restituito il valore predefinito.
