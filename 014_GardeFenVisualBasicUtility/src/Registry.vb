' Reads and writes named registry values under a subkey path. One set of public overloads targets
' HKEY_CURRENT_USER, a parallel HKLM set targets HKEY_LOCAL_MACHINE, and further helpers read from
' classes root or from any hive and view. The typed overloads pass a Boolean hive choice to the
' private _ReadSetting or _WriteSetting, which open the subkey and hand back the caller's default
' whenever the subkey or value is missing. Reads open keys read-only, while writes open the key
' writable and create it if it is absent. Each call opens and closes its own keys, so calls share
' no state.
Imports Microsoft.Win32
Public Class Registry
    ''' <summary>
    ''' Opens the base key for the requested hive and registry view, then the subkey read-only. If
    ''' the subkey is absent, DefValue comes back unchanged; otherwise the result is whatever
    ''' GetValue yields. The result is an untyped Object that the caller must convert.
    ''' </summary>
    Public Shared Function ReadSettingEx(ByVal hive As Microsoft.Win32.RegistryHive, ByVal view As Microsoft.Win32.RegistryView, ByVal SectionName As String, ByVal KeyName As String, ByVal DefValue As Object) As Object
        Dim value As Object
        Dim h As RegistryKey
        Dim hsub As RegistryKey

        value = Nothing
        h = RegistryKey.OpenBaseKey(hive, view)
        If h Is Nothing Then
            Return DefValue
        End If

        hsub = h.OpenSubKey(SectionName, False)
        If hsub Is Nothing Then
            Return DefValue
        End If

        ' GetValue returns DefValue itself when KeyName is not present under the subkey, so a
        ' missing value and a missing subkey look the same to the caller.
        value = hsub.GetValue(KeyName, DefValue)
        hsub.Close()
        h.Close()

        Return value
    End Function

    ''' <summary>
    ''' CType converts whatever was stored to String; for example, a DWORD value of 42 comes back as
    ''' the text "42".
    ''' </summary>
    Public Shared Function ReadSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal DefValue As String) As String
        Return CType(_ReadSetting(False, _
                                  SectionName, KeyName, DefValue), String)
    End Function

    Public Shared Function ReadSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                           ByVal DefValue As String) As String
        Return CType(_ReadSetting(True, _
                                  SectionName, KeyName, DefValue), String)
    End Function

    Public Shared Function ReadSettingHKCR(ByVal SectionName As String, ByVal KeyName As String, _
                                           ByVal DefValue As String) As String
        Return CType(_ReadSettingCR(SectionName, KeyName, DefValue), String)
    End Function

    ''' <summary>
    ''' CType converts the stored object to Integer, so a string value "42" also reads as 42. Text
    ''' that is not numeric makes the conversion throw InvalidCastException instead of returning
    ''' DefValue.
    ''' </summary>
    Public Shared Function ReadSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal DefValue As Integer) As Integer
        Return CType(_ReadSetting(False, _
                                  SectionName, KeyName, DefValue), Integer)
    End Function

    Public Shared Function ReadSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                           ByVal DefValue As Integer) As Integer
        Return CType(_ReadSetting(True, _
                                  SectionName, KeyName, DefValue), Integer)
    End Function

    ''' <summary>
    ''' WriteSetting stores a Double as text, because SetValue only maps Int32 to a DWORD. CType
    ''' parses that text back here, so 1.5 round-trips through the string "1.5".
    ''' </summary>
    Public Shared Function ReadSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal DefValue As Double) As Double
        Return CType(_ReadSetting(False, _
                                  SectionName, KeyName, DefValue), Double)
    End Function

    Public Shared Function ReadSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                           ByVal DefValue As Double) As Double
        Return CType(_ReadSetting(True, _
                                  SectionName, KeyName, DefValue), Double)
    End Function

    ''' <summary>
    ''' A Boolean is written as the text "True" or "False", and CType turns that text back into the
    ''' Boolean.
    ''' </summary>
    Public Shared Function ReadSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal DefValue As Boolean) As Boolean
        Return CType(_ReadSetting(False, _
                                  SectionName, KeyName, DefValue), Boolean)
    End Function

    Public Shared Function ReadSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                           ByVal DefValue As Boolean) As Boolean
        Return CType(_ReadSetting(True, _
                                  SectionName, KeyName, DefValue), Boolean)
    End Function


    Public Shared Sub WriteSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                   ByVal KeyValue As String)
        ' SetValue refuses a Nothing value, so a Nothing string is stored as an empty string
        ' instead.
        If KeyValue Is Nothing Then KeyValue = ""
        _WriteSetting(False, _
                      SectionName, KeyName, KeyValue)
    End Sub

    Public Shared Sub WriteSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal KeyValue As String)
        If KeyValue Is Nothing Then KeyValue = ""
        _WriteSetting(True, _
                      SectionName, KeyName, KeyValue)
    End Sub

    ''' <summary>
    ''' SetValue infers the value kind from the object's type, so an Integer lands as a REG_DWORD
    ''' rather than text.
    ''' </summary>
    Public Shared Sub WriteSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                   ByVal KeyValue As Integer)
        _WriteSetting(False, _
                      SectionName, KeyName, KeyValue)
    End Sub

    Public Shared Sub WriteSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal KeyValue As Integer)
        _WriteSetting(True, _
                      SectionName, KeyName, KeyValue)
    End Sub

    Public Shared Sub WriteSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                   ByVal KeyValue As Double)
        _WriteSetting(False, _
                      SectionName, KeyName, KeyValue)
    End Sub

    Public Shared Sub WriteSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal KeyValue As Double)
        _WriteSetting(True, _
                      SectionName, KeyName, KeyValue)
    End Sub

    Public Shared Sub WriteSetting(ByVal SectionName As String, ByVal KeyName As String, _
                                   ByVal KeyValue As Boolean)
        _WriteSetting(False, _
                      SectionName, KeyName, KeyValue)
    End Sub

    Public Shared Sub WriteSettingHKLM(ByVal SectionName As String, ByVal KeyName As String, _
                                       ByVal KeyValue As Boolean)
        _WriteSetting(True, _
                      SectionName, KeyName, KeyValue)
    End Sub

    ''' <summary>
    ''' Shared reader behind every typed overload: bHKLM True reads HKEY_LOCAL_MACHINE and False
    ''' reads HKEY_CURRENT_USER. The key is closed only on the path where it was actually opened.
    ''' </summary>
    Private Shared Function _ReadSetting(ByVal bHKLM As Boolean, _
                                         ByVal SectionName As String, _
                                         ByVal KeyName As String, ByVal DefValue As Object) As Object
        Dim value As Object

        Dim h As RegistryKey
        Dim sSection As String

        sSection = SectionName
        If bHKLM Then
            h = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sSection, False)
        Else
            h = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sSection, False)
        End If
        If h Is Nothing Then
            value = DefValue
        Else
            ' A missing value name yields DefValue, the same result as a missing subkey.
            value = h.GetValue(KeyName, DefValue)
            h.Close()
        End If

        Return value
    End Function

    ''' <summary>
    ''' Same lookup as _ReadSetting, but rooted at HKEY_CLASSES_ROOT, the branch that holds file
    ''' associations and class registrations.
    ''' </summary>
    Private Shared Function _ReadSettingCR _
        (ByVal SectionName As String, _
        ByVal KeyName As String, ByVal DefValue As Object) As Object
        Dim value As Object

        Dim h As RegistryKey
        Dim sSection As String

        sSection = SectionName
        h = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sSection, False)
        If h Is Nothing Then
            value = DefValue
        Else
            value = h.GetValue(KeyName, DefValue)
            h.Close()
        End If

        Return value
    End Function

    ''' <summary>
    ''' Opening with True requests write access. A Nothing result means the subkey is absent, so
    ''' CreateSubKey builds the whole path and returns it opened for writing.
    ''' </summary>
    Private Shared Sub _WriteSetting(ByVal bHKLM As Boolean, _
                                     ByVal SectionName As String, _
                                     ByVal KeyName As String, ByVal KeyValue As Object)
        Dim h As RegistryKey
        Dim sSection As String

        sSection = SectionName
        If bHKLM Then
            h = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sSection, True)
            If h Is Nothing Then
                h = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sSection)
            End If
        Else
            h = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sSection, True)
            If h Is Nothing Then
                h = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(sSection)
            End If
        End If
        ' SetValue creates KeyName or overwrites an existing value of that name.
        h.SetValue(KeyName, KeyValue)
        h.Close()
    End Sub

    ''' <summary>
    ''' Returns the immediate child key names of section. The result is an empty array when the
    ''' section does not exist, and also when any exception occurs, because the Catch swallows it
    ''' and execution falls through to the final Return. Finally closes the key on both the normal
    ''' and the exceptional path.
    ''' </summary>
    Public Shared Function ReadSubKeys(ByVal bHKLM As Boolean, ByVal section As String) As String()
        Dim key As RegistryKey = Nothing
        Try
            If bHKLM Then
                key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(section, False)
            Else
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(section, False)
            End If
            If key Is Nothing Then Return New String() {}
            Return key.GetSubKeyNames
        Catch e As Exception
        Finally
            If Not key Is Nothing Then
                key.Close()
            End If
        End Try
        Return New String() {}
    End Function

End Class
