Imports System.IO

''' <summary>
''' The folders of the SEER tools (string tables, templates, databases, help). Each key is read
''' from the settings file SEER.settings in the SEER folder beside this library ("Key=folder" a
''' line; a relative folder is taken from that SEER folder). A key that the file does not name
''' falls back to its default folder there (Strings for the string tables, Templates for the others).
''' </summary>
Public Class SEERRegistryClass

    Public Enum RegistryKeyString
        SEER_DIGITAL_TOOLS
        TemplateFilesDirectory
        Template_Directory
        DefaultPath
        HomeDirectory
        Install_Dir
        SEERInstallLocation
        SeerDirectory
        ApplicationPath
        SEERAppDataPath
        SEERIOTEMPLATES
        ActiveTemplatePath
        GeneralStartTopPlusDataDir
        DataTransferPath
    End Enum

    Public Const SettingsFileName As String = "SEER.settings"

    Private mPassword As String

    ' The callers pass the password; it is kept as given.
    Public Sub New(ByVal Password As String)
        mPassword = Password
    End Sub

    '***************************************************************************
    ' Returns the folder the key names, without a trailing separator.
    '***************************************************************************
    Public Function ReadRegistryKey(ByVal Key As RegistryKeyString) As String
        Dim lDefault As String
        If Key = RegistryKeyString.SEER_DIGITAL_TOOLS Then
            lDefault = "Strings"
        Else
            lDefault = "Templates"
        End If
        Return ReadSetting(Key.ToString(), lDefault)
    End Function

    ''' <summary>The SEER folder beside the library (in the output folder of the suite).</summary>
    Friend Shared Function SeerFolder() As String
        Return Path.Combine(Path.GetDirectoryName(GetType(SEERRegistryClass).Assembly.Location), "SEER")
    End Function

    ''' <summary>
    ''' A folder setting of SEER.settings by name, or DefaultFolder (relative to the SEER
    ''' folder) when the file or the name is missing.
    ''' </summary>
    Friend Shared Function ReadSetting(ByVal Name As String, ByVal DefaultFolder As String) As String
        Dim lValue As String = DefaultFolder
        Dim lFile As String = Path.Combine(SeerFolder(), SettingsFileName)
        If File.Exists(lFile) Then
            For Each lLine As String In File.ReadAllLines(lFile)
                Dim lTrim As String = lLine.Trim()
                If lTrim = "" OrElse lTrim.StartsWith("#") Then Continue For
                Dim lPos As Integer = lTrim.IndexOf("="c)
                If lPos > 0 AndAlso String.Equals(lTrim.Substring(0, lPos).Trim(), Name, StringComparison.OrdinalIgnoreCase) Then
                    lValue = lTrim.Substring(lPos + 1).Trim()
                    Exit For
                End If
            Next
        End If
        lValue = FileUtils.LocalPath(lValue)
        If Not Path.IsPathRooted(lValue) Then lValue = Path.Combine(SeerFolder(), lValue)
        Return lValue.TrimEnd(Path.DirectorySeparatorChar)
    End Function

End Class
