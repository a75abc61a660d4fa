''' <summary>
''' Declares the Win32 entry points, constants and structures that the rest of the program uses for
''' file copy, move and shell copy operations, for reading file timestamps, for INI profile access
''' and for the folder-browse dialog. Every string-taking declaration binds the ANSI ("A") form of
''' the function, so strings are marshaled as ANSI. The timestamp functions share the FILETIME and
''' SYSTEMTIME structures defined in API_Time. No state is kept, and callers fill buffers and
''' structures and pass them in.
''' </summary>
Public Module API_FILES
  ''' <summary>
  ''' A nonzero bFailIfExists makes the copy fail when the target already exists, and a nonzero
  ''' result means success.
  ''' </summary>
  Public Declare Function API_CopyFile Lib "kernel32" Alias "CopyFileA" (ByVal fileone As String, ByVal filetwo As String, ByVal bFailIfExists As Integer) As Integer
  Public Declare Function API_MoveFile Lib "kernel32" Alias "MoveFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String) As Integer
  ''' <summary>
  ''' As a hex literal this is a negative Integer in VB, but it passes the intended high-bit mask to
  ''' dwDesiredAccess.
  ''' </summary>
  Friend Const GENERIC_READ As Integer = &H80000000
  Friend Const FILE_SHARE_READ As Short = &H1
  Friend Const FILE_SHARE_WRITE As Short = &H2
  Friend Const OPEN_EXISTING As Short = 3

  ''' <summary>
  ''' CreateFile returns -1 on failure, and this Short widens to -1 when compared with its Integer
  ''' result.
  ''' </summary>
  Friend Const INVALID_HANDLE_VALUE As Short = -1

  Friend Const FOF_NOCONFIRMATION As Integer = &H10
  Friend Const FOF_CREATEPROGRESSDLG As Integer = &H0
  Friend Const FOF_FILESONLY As Integer = &H80

  Friend Const FO_COPY As Integer = &H2

  ''' <summary>
  ''' The security and template arguments are plain Integers, so callers pass 0 to mean none.
  ''' </summary>
  Friend Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal NoSecurity As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
  Friend Declare Function GetFileTime Lib "kernel32" Alias "GetFileTime" (ByVal hFile As Integer, ByRef lpCreationTime As API_Time.FILETIME, ByRef lpLastAccessTime As API_Time.FILETIME, ByRef lpLastWriteTime As API_Time.FILETIME) As Integer

  ''' <summary>
  ''' The result is UTC unless the FILETIME was first passed through FileTimeToLocalFileTime below.
  ''' </summary>
  Friend Declare Function FileTimeToSystemTime Lib "kernel32" (ByRef lpFileTime As API_Time.FILETIME, ByRef lpSystemTime As API_Time.SYSTEMTIME) As Integer
  Friend Declare Function FileTimeToLocalFileTime Lib "kernel32" (ByRef lpFileTime As API_Time.FILETIME, ByRef lpLocalFileTime As API_Time.FILETIME) As Integer

  Friend Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

  ''' <summary>
  ''' pFrom and pTo are lists that must end with two null characters, so callers append an extra
  ''' vbNullChar.
  ''' </summary>
  Friend Structure SHFILEOPSTRUCT
    Dim hwnd As IntPtr
    Dim wFunc As Integer
    Dim pFrom As String
    Dim pTo As String
    Dim fFlags As Integer
    Dim fAnyOperationsAborted As Integer
    Dim hNameMappings As Integer
    Dim lpszProgressTitle As String
  End Structure
End Module

Module API_INI
  ''' <summary>
  ''' The result is written into lpReturnedString, so the caller must pre-size that string to nSize,
  ''' and the return value is the number of characters copied.
  ''' </summary>
  Friend Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
  Friend Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
  ''' <summary>
  ''' Section names come back null-separated, with a double null at the end.
  ''' </summary>
  Friend Declare Function GetPrivateProfileSectionNames Lib "kernel32" Alias "GetPrivateProfileSectionNamesA" (ByVal ReturnBuffer As String, ByVal nSize As Integer, ByVal FileName As String) As Integer
  Friend Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
  Friend Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
End Module

Module API_Browse

  ''' <summary>
  ''' The result is a PIDL held as an Integer, which is zero when the user cancels.
  ''' </summary>
  Friend Declare Function SHBrowseForFolder Lib "shell32.dll" Alias "SHBrowseForFolderA" (ByRef lpBrowseInfo As BROWSEINFO) As Integer

  Friend Const BIF_RETURNONLYFSDIRS As Short = 1
  Friend Const BIF_USENEWUI As Short = 64

  Friend Const CSIDL_NETWORK As Short = 18

  Friend Structure BROWSEINFO
    Dim hOwner As Integer
    Dim pidlRoot As Integer
    Dim pszDisplayName As String
    Dim lpszTitle As String
    Dim ulFlags As Integer
    Dim lpfn As Integer
    Dim lParam As Integer
    Dim iImage As Integer
  End Structure
End Module
