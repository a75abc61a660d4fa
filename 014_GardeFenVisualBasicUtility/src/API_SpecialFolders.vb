' Declares the shell calls and folder identifiers that turn a special folder into a file-system
' path. SHGetSpecialFolderLocation returns S_OK and an item ID list for an identifier,
' SHGetPathFromIDList writes that list's path into a caller buffer, and CoTaskMemFree then frees
' the list.
Option Strict On
Option Explicit On

Public Module API_SpecialFolders

	Public Enum E_SF_CSIDL
		SF_CSIDL_DESKTOP = &H0

		SF_CSIDL_INTERNET
		SF_CSIDL_PROGRAMS
		SF_CSIDL_CONTROLS
		SF_CSIDL_PRINTERS
		SF_CSIDL_PERSONAL
		SF_CSIDL_FAVORITES
		SF_CSIDL_STARTUP
		SF_CSIDL_RECENT
		SF_CSIDL_SENDTO
		SF_CSIDL_BITBUCKET
		SF_CSIDL_STARTMENU
		''' <summary>
		''' The explicit value skips 12 to 15, and the following members count up from 16, so
		''' SF_CSIDL_DRIVES is 17 and SF_CSIDL_ADMINTOOLS ends at 48 (&amp;H30).
		''' </summary>
		SF_CSIDL_DESKTOPDIRECTORY = &H10
		SF_CSIDL_DRIVES
		SF_CSIDL_NETWORK
		SF_CSIDL_NETHOOD
		SF_CSIDL_FONTS
		SF_CSIDL_TEMPLATES
		SF_CSIDL_COMMON_STARTMENU
		SF_CSIDL_COMMON_PROGRAMS
		SF_CSIDL_COMMON_STARTUP
		SF_CSIDL_COMMON_DESKTOPDIRECTORY
		SF_CSIDL_APPDATA
		SF_CSIDL_PRINTHOOD
		SF_CSIDL_LOCAL_APPDATA
		SF_CSIDL_ALTSTARTUP
		SF_CSIDL_COMMON_ALTSTARTUP
		SF_CSIDL_COMMON_FAVORITES
		SF_CSIDL_INTERNET_CACHE
           SF_CSIDL_COOKIES
           SF_CSIDL_HISTORY
           SF_CSIDL_COMMON_APPDATA
           SF_CSIDL_WINDOWS
           SF_CSIDL_SYSTEM
           SF_CSIDL_PROGRAM_FILES
           SF_CSIDL_MYPICTURES
           SF_CSIDL_PROFILE
           SF_CSIDL_SYSTEMX86
           SF_CSIDL_PROGRAM_FILESX86
           SF_CSIDL_PROGRAM_FILES_COMMON
           SF_CSIDL_PROGRAM_FILES_COMMONX86
           SF_CSIDL_COMMON_TEMPLATES
           SF_CSIDL_COMMON_DOCUMENTS
           SF_CSIDL_COMMON_ADMINTOOLS
           SF_CSIDL_ADMINTOOLS
       End Enum

       Friend Const CSIDL_FLAG_MASK As Short = &HFF00S

       Friend Const SHGFP_TYPE_CURRENT As Short = 0
       Friend Const SHGFP_TYPE_DEFAULT As Short = 1

       Friend Const MAX_PATH As Integer = &H104
       Friend Const S_OK As Short = 0

       ''' <summary>
       ''' pszPath is a ByVal String that the call fills in place, so it must first be padded to
       ''' MAX_PATH (260) characters and then cut at its first null.
       ''' </summary>
       Friend Declare Function SHGetPathFromIDList Lib "shell32" Alias "SHGetPathFromIDListA" (ByVal pidl As IntPtr, ByVal pszPath As String) As Integer
       Friend Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As IntPtr) As Integer

       ' Purpose : Frees IMalloc objects
       Friend Declare Sub CoTaskMemFree Lib "ole32" (ByVal pv As IntPtr)
   End Module
