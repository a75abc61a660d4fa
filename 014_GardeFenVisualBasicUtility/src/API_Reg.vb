Option Strict On
Option Explicit On 
Public Module API_Reg

       ''' <summary>
       ''' Only the first member is set and the rest count up, so HKEY_CURRENT_USER is
       ''' &amp;H80000001 and HKEY_DYN_DATA is &amp;H80000006. Inserting or reordering members
       ''' shifts every later value.
       ''' </summary>
       Public Enum REG_HKEYS
           ''' <summary> Class definition store </summary>
           HKEY_CLASSES_ROOT = &H80000000
           ''' <summary> Current user store </summary>
           HKEY_CURRENT_USER
           ''' <summary> Local machine store </summary>
           HKEY_LOCAL_MACHINE
           HKEY_USERS
           ''' <summary> Windows NT only-performance data </summary>
           HKEY_PERFORMANCE_DATA
           ''' <summary> NT only-current hardware profile </summary>
           HKEY_CURRENT_CONFIG
           ''' <summary> NT only-dynamic data </summary>
           HKEY_DYN_DATA
       End Enum

       Private Const KEY_ALL_ACCESS As Integer = &H3F 'Desired storage access.
       Private Const REG_OPTION_NON_VOLATILE As Integer = 0 'Value stored on disk.
       ''' <summary>
       ''' Rights combine with Or: &amp;H1 Or &amp;H8 = &amp;H9 allows reading values and listing
       ''' subkeys.
       ''' </summary>
       Private Const KEY_QUERY_VALUE As Short = &H1S 'Need query value permission

       Private Const KEY_ENUMERATE_SUB_KEYS As Short = &H8S 'Need enumerate subkeys/query info permission
   End Module
