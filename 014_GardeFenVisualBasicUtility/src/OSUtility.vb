Imports System
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Security.Permissions
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.IO
Imports System.Windows.Forms
Imports VBNetUtility

Public Module OSUtility

    Private Const TOKEN_QUERY As UInt32 = &H8
    Private Const INT_SIZE As Integer = 4

    <DllImport("kernel32.dll")>
    Private Function GetCurrentProcess() As IntPtr
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Function OpenProcessToken(ProcessHandle As IntPtr, DesiredAccess As UInt32, ByRef TokenHandle As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Function GetTokenInformation(TokenHandle As IntPtr, TokenInformationClass As TOKEN_INFO_CLASS, TokenInformation As IntPtr, TokenInformationLength As Int32, ByRef ReturnLength As UInt32) As Boolean
    End Function

    Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0
    Private Const LOGON32_LOGON_INTERACTIVE As Integer = 2
    Private Const LOGON32_LOGON_NEW_CREDENTIALS As Integer = 9

    ' LogonUserA Declaration
    Public Declare Ansi Function LogonUserA Lib "advapi32.dll" (ByVal lpszUsername As String, ByVal lpszDomain As String, ByVal lpszPassword As String, ByVal dwLogonType As Int32, ByVal dwLogonProvider As Int32, ByRef phToken As IntPtr) As Integer
    Public Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr, ByVal ImpersonationLevel As Integer, ByRef DuplicateTokenHandle As IntPtr) As Integer
    Public Declare Auto Function RevertToSelf Lib "advapi32.dll" () As Long

    ''' <summary> Enumeration of Windows Process' privileges </summary>
    Private Enum TOKEN_INFO_CLASS
        TokenUser = 1
        TokenGroups
        TokenPrivileges
        TokenOwner
        TokenPrimaryGroup
        TokenDefaultDacl
        TokenSource
        TokenType
        TokenImpersonationLevel
        TokenStatistics
        TokenRestrictedSids
        TokenSessionId
        TokenGroupsAndPrivileges
        TokenSessionReference
        TokenSandBoxInert
        TokenAuditPolicy
        TokenOrigin
        TokenElevationType
        TokenLinkedToken
        TokenElevation
        TokenHasRestrictions
        TokenAccessInformation
        TokenVirtualizationAllowed
        TokenVirtualizationEnabled
        TokenIntegrityLevel
        TokenUIAccess
        TokenMandatoryPolicy
        TokenLogonSid
        MaxTokenInfoClass
    End Enum

    Private Enum TOKEN_ELEVATION_TYPE
        TokenElevationTypeDefault = 1
        TokenElevationTypeFull
        TokenElevationTypeLimited
    End Enum


    ''' <summary>Obtain the Version of the Operating System</summary>
    Public Function GetOsVersionString() As String
        Return Environment.OSVersion.VersionString
    End Function

    ''' <summary>Check if OS is 6.0* and higher (Windows Vista or higher)</summary>
    Public Function IsRunningOnWinVistaOrAbove() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If os.Major >= 6 And os.Minor >= 0 Then Return True
    End Function

    ''' <summary>Check if OS is 6.2* and higher (Windows 8 or higher)</summary>
    Public Function IsRunningOnWin8OrAbove() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If (os.Major = 6 And os.Minor >= 2) Or os.Major > 6 Then Return True
    End Function


    ''' <summary>Check if OS is 6.2* (Windows 8)</summary>
    Public Function IsRunningOnWin8() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If os.Major = 6 And os.Minor = 2 Then Return True
    End Function

    ''' <summary>Check if OS is 6.1* (Windows 7)</summary>
    Public Function IsRunningOnWin7() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If os.Major = 6 And os.Minor = 1 Then Return True
    End Function

    ''' <summary>Check if OS is 6.0* (Windows Vista)</summary>
    Public Function IsRunningOnWinVista() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If os.Major = 6 And os.Minor = 0 Then Return True
    End Function

    ''' <summary>Check if OS is 5.1.* (Windows XP)</summary>
    Public Function IsRunningOnWinXP() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If os.Major = 5 And os.Minor > 0 Then Return True
    End Function

    ''' <summary>Check if OS is 5.0* (Windows 2000)</summary>
    Public Function IsRunningOnWin2k() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If os.Major = 5 And os.Minor = 0 Then Return True
    End Function

    ''' <summary>Check if OS is lower-equal 4.* (WinNT)</summary>
    Public Function IsRunningOnWinNT() As Boolean
        Dim os As Version = Environment.OSVersion.Version
        If os.Major <= 4 And os.Minor = 0 Then Return True
    End Function

    ''' <summary>Check if the current user is an Administrator</summary>
    Public Function IsRunningAsAdministrator() As Boolean
        Dim wI As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim wP As WindowsPrincipal = New WindowsPrincipal(wI)
        Return wP.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>Check if the current user have elevated privileges</summary>
    Public Function IsRunningElevated() As Boolean
        Dim ret As IntPtr
        Dim firstAccess As Boolean
        Dim elevationType As TOKEN_ELEVATION_TYPE
        Dim returnLength As UInt32
        If Environment.OSVersion.Version.Major > 5 Then
            Try
                Dim buffer As IntPtr = Marshal.AllocHGlobal(INT_SIZE)
                OpenProcessToken(GetCurrentProcess(), TOKEN_QUERY, ret)
                GetTokenInformation(ret, TOKEN_INFO_CLASS.TokenElevationType,
                                    buffer, INT_SIZE, returnLength)
                elevationType = CType(Marshal.ReadInt32(buffer), TOKEN_ELEVATION_TYPE)
                Marshal.FreeHGlobal(buffer)
                If Not ret.Equals(IntPtr.Zero) Then API_Process.CloseHandle(ret)
                firstAccess = elevationType = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull OrElse
                              (elevationType = TOKEN_ELEVATION_TYPE.TokenElevationTypeDefault AndAlso IsRunningAsAdministrator())
            Catch ex As Exception
                firstAccess = False
            End Try
        Else
            firstAccess = IsRunningAsAdministrator()
        End If
        Return firstAccess
    End Function

    ''' <summary>
    ''' Get the Administrative Status
    ''' </summary>
    ''' <returns><c>Low privileged user,</c><c>Administrator</c>, or <c>Administrator, Not Elevated</c></returns>
    Public Function GetAdministratorStatusText() As String
        If Not IsRunningAsAdministrator() Then
            Return "Low privileged user"
        Else
            If IsRunningElevated() Then
                Return "Administrator"
            Else
                Return "Administrator, Not Elevated"
            End If
        End If
    End Function

    ''' <summary>Restart the Current Application with Elevated Privileges (from low-privileged user)</summary>
    ''' <param name="KillMyself">If False, execute the elevated version and stay in memory</param>
    Public Sub RestartElevated(ByVal KillMyself As Boolean, ByVal ExtraFlags As String)
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
        startInfo.UseShellExecute = True
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = Application.ExecutablePath
        startInfo.Arguments = ExtraFlags
        startInfo.Verb = "runas"
        Try
            Dim p As Process = Process.Start(startInfo)
        Catch ex As Win32Exception
            'If cancelled, do nothing
            Return
        End Try
        If KillMyself Then Application.Exit()
    End Sub

    ''' <summary>Run a Process as an "Elevated Process" from a low-privileged user</summary>
    ''' <param name="ExecutablePath">Path of executable</param>
    ''' <param name="ExtraFlags">Extra Parameters</param>
    ''' <param name="WaitForTermination">If True, wait for process termination</param>
    Public Function StartElevated(ByVal ExecutablePath As String, ByVal ExtraFlags As String, ByVal WaitForTermination As Boolean) As Boolean
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
        startInfo.UseShellExecute = True
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = ExecutablePath
        startInfo.Arguments = ExtraFlags
        startInfo.Verb = "runas"
        Try
            Using p As Process = Process.Start(startInfo)
                If WaitForTermination Then p.WaitForExit()
            End Using
            Return True
        Catch ex As Win32Exception
            'If cancelled, abort.
            Return False
        End Try
    End Function

    ''' <summary><b>Impersonate a Windows User</b>, depending by given credentials</summary>
    ''' <param name="user">The Username</param>
    ''' <param name="domain">The Domain (or ComputerName)</param>
    ''' <param name="pass">The Password</param>
    Public Function Impersonate(ByVal user As String, ByVal domain As String, ByVal pass As String) As WindowsImpersonationContext
        Dim ImpersonateCtx As WindowsImpersonationContext = Nothing
        Dim tokenHandle As IntPtr = IntPtr.Zero
        Dim newId As WindowsIdentity = Nothing
        If LogonUserA(user, domain, pass, LOGON32_LOGON_NEW_CREDENTIALS, LOGON32_PROVIDER_DEFAULT, tokenHandle) <> 0 Then
            newId = New WindowsIdentity(tokenHandle)
            ImpersonateCtx = newId.Impersonate()
            API_Process.CloseHandle(tokenHandle)
        End If
        Return ImpersonateCtx
    End Function

    ''' <summary><b>Impersonates a valid Windows User</b>, depending by given credentials. Return a Impersonation Context.</summary>
    ''' <param name="user">The Username</param>
    ''' <param name="domain">The Domain (or ComputerName)</param>
    ''' <param name="password">The Password</param>
    ''' <returns>The <see cref="System.Security.Principal.WindowsImpersonationContext"></see> object that can be used to undo the Impersonation Process</returns>
    ''' <remarks>This function does NOT require IsRunningElevated</remarks>
    Public Function ImpersonateValidUserAndSetThreadPrincipal(ByVal user As String, ByVal domain As String, ByVal password As String) As WindowsImpersonationContext

        Dim ImpersonateCtx As WindowsImpersonationContext = Nothing
        Dim newId As WindowsIdentity
        Dim tokenHandle As New IntPtr(0)
        Dim dupeTokenHandle As New IntPtr(0)

        Try
            ' Revert to self is used to revert to the security context of the self, that is the windows service account,
            ' since default security context of a thread may be different.
            If RevertToSelf() <> 0L Then

                ' LOGON32_PROVIDER_DEFAULT=0, and LOGON32_LOGON_INTERACTIVE=2
                If LogonUserA(user, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, tokenHandle) <> 0 Then

                    If DuplicateToken(tokenHandle, LOGON32_LOGON_INTERACTIVE, dupeTokenHandle) <> 0 Then

                        ' Use the token handle returned by LogonUser.
                        newId = New WindowsIdentity(dupeTokenHandle)
                        ImpersonateCtx = newId.Impersonate
                        ' This is to fix impersonation issue for Windows Thread Pool threads.
                        ' Otherwise, system.Environment.Username will return NT AUTHORITY\SYSTEM
                        ' also. The impersonated account is not carried on the thread pool threads.

                        Dim myid As IIdentity = New WindowsIdentity(tokenHandle, "NTLM", WindowsAccountType.Normal, True)
                        Dim impersonatedAccount As New WindowsPrincipal(DirectCast(myid, WindowsIdentity))
                        System.Threading.Thread.CurrentPrincipal = impersonatedAccount

                    Else
                        Throw New RDExecException("Impersonation: User do not have privileges to impersonate other users: " + user)
                    End If

                Else
                    Throw New RDExecException("Impersonation: User login failed: " + user)
                End If

            End If

        Catch ex As System.Exception
            Throw ex
        Finally
            If Not dupeTokenHandle.Equals(IntPtr.Zero) Then API_Process.CloseHandle(dupeTokenHandle)
            If Not tokenHandle.Equals(IntPtr.Zero) Then API_Process.CloseHandle(tokenHandle)
        End Try

        Return ImpersonateCtx

    End Function

    ''' <summary>Undo Impersonalization</summary>
    ''' <param name="impersonationContext">The context returned by Impersonate functions</param>
    ''' <param name="RestoreThreadPrincipal">Restore previous identity information</param>
    ''' <remarks>This function does NOT require IsRunningElevated</remarks>
    Public Sub UndoImpersonate(ByVal impersonationContext As WindowsImpersonationContext, ByVal RestoreThreadPrincipal As Boolean)
        If impersonationContext IsNot Nothing Then
            impersonationContext.Undo()
        End If
        If RestoreThreadPrincipal Then
            Try
                Dim myid As WindowsPrincipal = New WindowsPrincipal(WindowsIdentity.GetCurrent)
                System.Threading.Thread.CurrentPrincipal = myid
            Catch ex As System.Exception
                Throw New RDExecException("Impersonation: Cannot restore current principal.")
            End Try
        End If
    End Sub

End Module
