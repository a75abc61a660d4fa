Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
''' <summary>
''' Window and file-search declarations of user32/kernel32 used by WindowsUtil, ShellUtility,
''' VBNetUtility, API_WinGDI and the callers of the other libraries.
''' </summary>
Public Module API_Win

    ''' <summary>
    ''' Values for the wCmd argument of GetWindow: first, last, next or previous window at the same
    ''' level, the owner window, or the first child.
    ''' </summary>
    Public Const GW_HWNDFIRST As Integer = 0
    Public Const GW_HWNDLAST As Integer = 1
    Public Const GW_HWNDNEXT As Integer = 2
    Public Const GW_HWNDPREV As Integer = 3
    Public Const GW_OWNER As Integer = 4
    Public Const GW_CHILD As Integer = 5

    ''' <summary>
    ''' Values for the nCmdShow argument of ShowWindow.
    ''' </summary>
    Public Const SW_HIDE As Integer = 0
    Public Const SW_SHOWNORMAL As Integer = 1
    Public Const SW_SHOWMINIMIZED As Integer = 2
    Public Const SW_SHOWMAXIMIZED As Integer = 3
    Public Const SW_SHOW As Integer = 5
    Public Const SW_RESTORE As Integer = 9

    ''' <summary>
    ''' Message ids for SendMessage. With WM_SETREDRAW, wParam 0 stops a window from repainting and
    ''' 1 lets it repaint again. WM_SYSCOMMAND takes one of the SC_ values below in wParam.
    ''' </summary>
    Public Const WM_SETREDRAW As Integer = &HB
    Public Const WM_CLOSE As Integer = &H10
    Public Const WM_SYSCOMMAND As Integer = &H112

    Public Const SC_MINIMIZE As Integer = &HF020
    Public Const SC_MAXIMIZE As Integer = &HF030
    Public Const SC_RESTORE As Integer = &HF120

    ''' <summary>
    ''' Passed as IntPtr in the hWndInsertAfter argument of SetWindowPos. The SWP_ flags make
    ''' SetWindowPos ignore the x, y, cx and cy arguments.
    ''' </summary>
    Public Const HWND_TOPMOST As Integer = -1
    Public Const HWND_NOTOPMOST As Integer = -2
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2

    ''' <summary>
    ''' Four Integers in the order of the Win32 RECT; GetWindowRect fills it ByRef, so the field
    ''' order must not change.
    ''' </summary>
    Public Structure RECTAPI
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Public Structure POINTAPI
        Public x As Integer
        Public y As Integer
    End Structure

    ''' <summary>
    ''' Mirrors the Win32 WINDOWPLACEMENT, which expects length to hold the size of the structure
    ''' before it is used.
    ''' </summary>
    Public Structure WINDOWPLACEMENT
        Public length As Integer
        Public flags As Integer
        Public showCmd As Integer
        Public ptMinPosition As POINTAPI
        Public ptMaxPosition As POINTAPI
        Public rcNormalPosition As RECTAPI
    End Structure

    ''' <summary>
    ''' Unicode layout, to match the FindFirstFileW and FindNextFileW declarations below.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure WIN32_FIND_DATA
        Public dwFileAttributes As Integer
        Public ftCreationTime As Long
        Public ftLastAccessTime As Long
        Public ftLastWriteTime As Long
        Public nFileSizeHigh As Integer
        Public nFileSizeLow As Integer
        Public dwReserved0 As Integer
        Public dwReserved1 As Integer
        ''' <summary>
        ''' ByValTStr holds the name inline as 260 characters; the alternate short name below gets
        ''' 14.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public cFileName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)>
        Public cAlternateFileName As String
    End Structure

    Public Declare Function GetDesktopWindow Lib "user32" () As IntPtr
    Public Declare Function GetForegroundWindow Lib "user32" () As IntPtr
    Public Declare Function GetTopWindow Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    Public Declare Function GetWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal wCmd As Integer) As IntPtr
    ''' <summary>
    ''' The caller passes a string buffer of at least cch (or nMaxCount) characters; the Integer
    ''' result is the number of characters written into it.
    ''' </summary>
    Public Declare Auto Function GetWindowText Lib "user32" (ByVal hwnd As IntPtr, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Auto Function GetClassName Lib "user32" (ByVal hwnd As IntPtr, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Public Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    ''' <summary>
    ''' Both wParam and lParam are declared as Integer, so any message sent through it must fit its
    ''' arguments into those two values.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
    Public Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef lpRect As RECTAPI) As Integer
    Public Declare Function ClientToScreen Lib "user32" (ByVal hwnd As IntPtr, ByRef lpPoint As POINTAPI) As Integer
    Public Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' Returns -1 when the path cannot be read, for example when the file does not exist, so test
    ''' for -1 before reading attribute bits.
    ''' </summary>
    Public Declare Auto Function GetFileAttributes Lib "kernel32" (ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Returns a search handle and fills the first match. Call FindNextFile until it returns False,
    ''' then pass the handle to FindClose. On failure the handle is INVALID_HANDLE_VALUE (-1).
    ''' </summary>
    Public Declare Unicode Function FindFirstFile Lib "kernel32" Alias "FindFirstFileW" (ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As IntPtr
    Public Declare Unicode Function FindNextFile Lib "kernel32" Alias "FindNextFileW" (ByVal hFindFile As IntPtr, ByRef lpFindFileData As WIN32_FIND_DATA) As Boolean
    Public Declare Function FindClose Lib "kernel32" (ByVal hFindFile As IntPtr) As Boolean

    ''' <summary>
    ''' Puts the window above all non-topmost windows, keeping its position and size.
    ''' </summary>
    Public Sub SetWindowTopMost(ByVal hwnd As IntPtr)
        ' The position and size zeros are ignored because of SWP_NOMOVE Or SWP_NOSIZE, so only the
        ' Z order changes.
        SetWindowPos(hwnd, New IntPtr(HWND_TOPMOST), 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

End Module
