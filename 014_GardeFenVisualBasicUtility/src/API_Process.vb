' Declares the Win32 calls and constants used to start, watch and release processes from managed
' code. A process can be started under other credentials or opened by id for query access, then
' polled for its exit code or waited on, and its handle closed afterwards.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

Module API_Process

       ' Process Handle Access Flags 
       Friend Const PROCESS_QUERY_INFORMATION As Short = &H400S

       ' Process Handle "Still Running" Flags 
       Friend Const STATUS_PENDING As Integer = &H103

       ' API Function Declares 
       Friend Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
       ''' <summary>
       ''' While the process is still running, lpExitCode comes back as STATUS_PENDING rather than
       ''' as a real exit code.
       ''' </summary>
       Friend Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Integer, ByRef lpExitCode As Integer) As Integer

       Friend Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer
       Friend Declare Function GetModuleFileName Lib "kernel32" Alias "GetModuleFileNameA" (ByVal hModule As Integer, ByVal lpFileName As String, ByVal nSize As Integer) As Integer
       Friend Declare Unicode Function CreateProcessWithLogonW Lib "Advapi32" (ByVal lpUsername As String, ByVal lpDomain As String, ByVal _
        lpPassword As String, ByVal dwLogonFlags As Integer, ByVal lpApplicationName As String, ByVal _
        lpCommandLine As String, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As IntPtr, ByVal _
        lpCurrentDirectory As String, ByRef si As SysUtility.STARTUPINFO, ByRef pi As SysUtility.PROCESS_INFORMATION) As Integer

       Friend Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer


   End Module
