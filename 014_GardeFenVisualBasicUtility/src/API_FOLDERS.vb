' Declares kernel32 calls that turn a path into its 8.3 short form or back into its long form.
' Each call writes into a buffer the caller allocates and passes that buffer's size in characters
' as cchBuffer.
Imports System.Runtime.InteropServices
Imports System.Text

Public Module API_FOLDERS
    Public Declare Function GetShortPathName Lib "Kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' The StringBuilder overloads let the callee fill the buffer, so give the StringBuilder a
    ''' capacity of at least cchBuffer.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetShortPathName", CharSet:=CharSet.Auto, SetLastError:=True)>
    Friend Function GetShortPathName(
        ByVal lpszLongPath As String,
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpszShortPath As StringBuilder,
        <MarshalAs(UnmanagedType.U4)> ByVal cchBuffer As Integer) As Integer
    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetLongPathName", CharSet:=CharSet.Auto, SetLastError:=True)>
    Friend Function GetLongPathName(
    ByVal lpszShortPath As String,
    <MarshalAs(UnmanagedType.LPTStr)> ByVal lpszLongPath As StringBuilder,
    <MarshalAs(UnmanagedType.U4)> ByVal cchBuffer As Integer) As Integer
    End Function

End Module
