Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

Public Module API_ShellExecute

	Public Const SW_SHOWNORMAL As Integer = 1
	Public Const SW_SHOWMAXIMIZED As Integer = 3
	Public Const SW_SHOWDEFAULT As Integer = 10

       'Flags for lpExecInfo.fMask
       Friend Const SEE_MASK_INVOKEIDLIST As Integer = &HC

       ''' <summary>
       ''' With this flag hProcess receives the started process handle, which the caller must
       ''' close.
       ''' </summary>
       Friend Const SEE_MASK_NOCLOSEPROCESS As Integer = &H40
       Friend Const SEE_MASK_FLAG_NO_UI As Integer = &H400

       ''' <summary>
       ''' As a wait time, -1 (&amp;HFFFFFFFF unsigned) means the wait never times out.
       ''' </summary>
       Friend Const INFINITE As Integer = -&H1

       Structure SHELLEXECUTEINFO
           ''' <summary>
           ''' Must equal the structure's unmanaged size,
           ''' Marshal.SizeOf(GetType(SHELLEXECUTEINFO)), or the call fails.
           ''' </summary>
           Dim cbSize As Integer 'Set to Len(lpExecInfo)
           Dim fMask As Integer  'Flags
           Dim hwnd As IntPtr  'Handle for error messages
           ''' <summary>
           ''' LPTStr follows the Auto declaration, so strings use the character set of the chosen
           ''' entry point.
           ''' </summary>
           <MarshalAs(UnmanagedType.LPTStr)> Public lpVerb As String 'Operation to be executed (Open, Print, Explore, Find)
           <MarshalAs(UnmanagedType.LPTStr)> Public lpFile As String 'File to be executed (exe,btm,scm,txt etc.)
           <MarshalAs(UnmanagedType.LPTStr)> Public lpParameters As String 'Parameter line to be passed
           <MarshalAs(UnmanagedType.LPTStr)> Public lpDirectory As String 'Path of file to be executed
           Dim nShow As Integer  'Method of viewing the operation (Hide, Maximise, Minimise etc)
           Dim hInstApp As IntPtr  'Internal use by Windows - Handle of the returned application
           Dim lpIDList As IntPtr  'Not used
           <MarshalAs(UnmanagedType.LPTStr)> Public lpClass As String 'Not used
           Dim hkeyClass As IntPtr  'Not used
           Dim dwHotKey As Integer  'Not used
           Dim hIcon As IntPtr  'Not used
           ''' <summary>
           ''' Stays zero when no new process was started, even with SEE_MASK_NOCLOSEPROCESS set.
           ''' </summary>
           Dim hProcess As IntPtr  'Handle of the process to be executed
       End Structure

       ' Run a Shell program, e.g. myprog.scm 
       Friend Declare Ansi Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer


       ' Run a Shell program, e.g. myprog.scm 
       Friend Declare Auto Function ShellExecuteEx Lib "Shell32" (ByRef lpExecInfo As SHELLEXECUTEINFO) As Boolean
   End Module
