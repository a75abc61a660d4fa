' Reads and writes INI files through the Windows profile API, routing every call through
' ProfileRead or ProfileWrite. Those two run the native function and, when kernel32 or the entry
' point is missing, parse or rewrite the file directly with the same return conventions. The list
' readers start with a space-filled buffer and retry with a larger one while the result comes back
' as buffer length minus 2. They then split the null-separated text into trimmed entries. ReadINI
' passes a one-character default as a marker so it can tell an absent key from an empty value,
' then checks whether the file exists or is locked.
#Region " Imports "

Imports System.Collections.Generic
Imports System.Runtime.InteropServices

#End Region

Public Class IniManager

#Region " Windows API "

    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms724339(v=vs.85).aspx
    Private Declare Unicode Function GetPrivateProfileStringW Lib "kernel32.dll" _
        (ByVal lpAppName As String,
         ByVal lpKeyName As String,
         ByVal lpDefault As String,
         ByVal lpReturnedString As String,
         ByVal nSize As Integer,
         ByVal lpFileName As String) As Integer

    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms724339(v=vs.85).aspx
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" _
        (ByVal lpAppName As String,
         ByVal lpKeyName As String,
         ByVal lpDefault As String,
         ByVal lpReturnedString As String,
         ByVal nSize As Integer,
         ByVal lpFileName As String) As Integer

    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms724353(v=vs.85).aspx
    Private Declare Unicode Function WritePrivateProfileStringW Lib "kernel32.dll" _
        (ByVal lpAppName As String,
         ByVal lpKeyName As String,
         ByVal lpString As String,
         ByVal lpFileName As String) As Integer

    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms724353(v=vs.85).aspx
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" _
        (ByVal lpAppName As String,
         ByVal lpKeyName As String,
         ByVal lpString As String,
         ByVal lpFileName As String) As Integer

    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms724348(v=vs.85).aspx
    Private Declare Ansi Function GetPrivateProfileSection Lib "kernel32.dll" Alias "GetPrivateProfileSectionA" _
        (ByVal lpAppName As String,
         ByVal lpReturnedString As String,
         ByVal nSize As Integer,
         ByVal lpFileName As String) As Integer

    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms724348(v=vs.85).aspx
    Private Declare Unicode Function GetPrivateProfileSectionW Lib "kernel32.dll" _
        (ByVal lpAppName As String,
         ByVal lpReturnedString As String,
         ByVal nSize As Integer,
         ByVal lpFileName As String) As Integer

    'https://msdn.microsoft.com/en-us/library/windows/desktop/ms724350(v=vs.85).aspx
    Private Declare Ansi Function GetPrivateProfileSectionNames Lib "kernel32.dll" Alias "GetPrivateProfileSectionNamesA" _
        (ByVal ReturnBuffer As String,
         ByVal nSize As Integer,
         ByVal FileName As String) As Integer

#End Region

    ''' <summary>
    ''' Returns True when ReadINISectionNames finds at least one section and
    ''' VBNetUtility.IsSameString matches one of them with Section; a file yielding no section names
    ''' gives False.
    ''' </summary>
    Public Shared Function HasSection(ByVal IniFile As String, ByVal Section As String) As Boolean

        ' Placeholder only; ReadINISectionNames replaces the array through ByRef.
        Dim Sections(0) As String
        Dim RetVal As Integer = ReadINISectionNames(IniFile, Sections)

        If (RetVal <= 0) Then Return False

        For Each aSection As String In Sections
            If VBNetUtility.IsSameString(Section, aSection, True) Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Fills sections with the non-empty trimmed section names in file order and returns their
    ''' count.
    ''' </summary>
    Public Shared Function ReadINISectionNames(ByVal IniFile As String, ByRef sections() As String) As Integer

        Dim RetVal As Integer
        Dim Buffersize As Integer = 200
        Dim Returned As String = Space(Buffersize)

Retry:
        ' A result of exactly buffer length - 2 means the names were cut off, so the buffer grows
        ' and the call repeats: 200 chars, then 400 (Buffersize becomes 400), then 800, then 1600,
        ' each step adding the doubled Buffersize.
        RetVal = ProfileRead(Nothing, Nothing, Nothing, Returned, IniFile, Function() GetPrivateProfileSectionNames(Returned, Len(Returned), IniFile))
        If RetVal = Len(Returned) - 2 Then
            Returned = Space(Len(Returned) + Buffersize)
            Buffersize = Buffersize * 2
            GoTo Retry
        End If

        ' Names arrive separated by null chars and followed by padding, so pieces that are empty
        ' after Trim are dropped.
        Dim sSplit() As String = Split(Returned, vbNullChar)
        Dim lstSections As New List(Of String)(UBound(sSplit) + 1)

        For Each _row As String In sSplit
            _row = Trim(_row & "")
            If String.IsNullOrEmpty(_row) Then Continue For
            lstSections.Add(_row)
        Next

        sections = lstSections.ToArray()
        Return lstSections.Count

    End Function

    ''' <summary>
    ''' Returns the count of key=value lines in section and fills keys with their keys in file
    ''' order, read through the ANSI section call.
    ''' </summary>
    Public Shared Function ReadINISectionKeys(ByVal iniFile As String,
                                              ByVal section As String,
                                              ByRef keys() As String) As Integer

        Dim RetVal As Integer
        Dim Buffersize As Integer = 200
        Dim Returned As String = Space(Buffersize)

Retry:
        ' On truncation the buffer grows by a fixed 200 chars per retry (200, 400, 600, ...),
        ' since Buffersize is never changed here.
        RetVal = ProfileRead(section, Nothing, Nothing, Returned, iniFile, Function() GetPrivateProfileSection(section, Returned, Len(Returned), iniFile))
        If RetVal = Len(Returned) - 2 Then
            Returned = Space(Len(Returned) + Buffersize)
            GoTo Retry
        End If

        Dim _List() As String = Split(Returned, vbNullChar)
        Dim lstKeys As New List(Of String)(UBound(_List) + 1)
        Dim _key As String
        Dim posEQ As Integer

        For Each _row As String In _List

            _row = Trim(_row & "")
            If String.IsNullOrEmpty(_row) Then Continue For
            ' Lines beginning with ; are treated as comments; lines with no = or with nothing
            ' before it are skipped as well.
            If _row.StartsWith(";") Then Continue For

            ' InStr is 1-based, so posEQ - 1 is the length of the text before the first =, e.g. 1
            ' for "a=b"; spaces before the = stay part of that text.
            posEQ = InStr(1, _row, "=")

            If posEQ <= 0 Then Continue For

            _key = StringsUtil.Left(_row, posEQ - 1)
            If _key = "" Then Continue For
            lstKeys.Add(_key)

        Next

        keys = lstKeys.ToArray()

        Return lstKeys.Count

    End Function

    ''' <summary>
    ''' Like ReadINISectionKeys, but uses the Unicode section call and also collects the text after
    ''' the first = as the value, so keys(i) pairs with vals(i).
    ''' </summary>
    Public Shared Function ReadINISectionKeysAndVals(ByVal iniFile As String,
                                                     ByVal section As String,
                                                     ByRef keys() As String,
                                                     ByRef vals() As String) As Integer
        Dim RetVal As Integer
        Dim Buffersize As Integer = 8192
        Dim Returned As String = Space(Buffersize)

Retry:
        ' On truncation the buffer doubles per retry: 8192, 16384, 32768, ...
        RetVal = ProfileRead(section, Nothing, Nothing, Returned, iniFile, Function() GetPrivateProfileSectionW(section, Returned, Len(Returned), iniFile))
        If RetVal = Len(Returned) - 2 Then
            Buffersize = Buffersize * 2
            Returned = Space(Buffersize)
            GoTo Retry
        End If

        Dim _List() As String = Split(Returned, vbNullChar)
        Dim lstKeys As New List(Of String)(UBound(_List) + 1)
        Dim lstVals As New List(Of String)(UBound(_List) + 1)
        Dim _key As String
        Dim posEQ As Integer

        For Each _row As String In _List

            _row = Trim(_row & "")
            If String.IsNullOrEmpty(_row) Then Continue For
            If _row.StartsWith(";") Then Continue For

            posEQ = InStr(1, _row, "=")

            If posEQ <= 0 Then Continue For

            ' Unlike ReadINISectionKeys, an empty key is kept so keys and vals always have the
            ' same length; Mid takes everything after the first =, so "a=b=c" yields key "a" and
            ' value "b=c".
            _key = StringsUtil.Left(_row, posEQ - 1)
            lstKeys.Add(_key)
            lstVals.Add(Mid(_row, posEQ + 1))

        Next

        keys = lstKeys.ToArray()
        vals = lstVals.ToArray()

        Return lstKeys.Count

    End Function

    ''' <summary>
    ''' Returns the value of Key in Section, or "" when the key is absent or empty; throws when an
    ''' absent key coincides with a missing or locked file.
    ''' </summary>
    Public Shared Function ReadINI(ByVal IniFile As String,
                                   ByVal Section As String,
                                   ByVal Key As String) As String

        Dim RetVal As Integer
        Dim Returned As String = New String(vbNullChar, 4096)
        Dim Bufferedsize As Integer = 4096
        Dim ErrNum As Integer
        ' Passed as the default so that a result of exactly this one char marks a key that was not
        ' found, distinguishing it from a stored empty value, which gives RetVal 0.
        Dim defval As String = Chr(127)

        RetVal = ProfileRead(Section, Key, defval, Returned, IniFile, Function() GetPrivateProfileStringW(Section, Key, defval, Returned, Bufferedsize, IniFile))
        ErrNum = Marshal.GetLastWin32Error()

        ' RetVal is the count of chars copied: above 1 is a real value, 0 an empty value, and 1 is
        ' either the marker or a genuine one-char value, which the Else branch returns.
        If RetVal > 1 Then
            Return Returned.TrimEnd(vbNullChar)
        ElseIf RetVal = 0 Then
            Return ""
        ElseIf RetVal = 1 AndAlso Returned.TrimEnd(vbNullChar) = Chr(127) Then
            ' Existence is checked before the lock, so a missing file reports "not found" rather
            ' than "access denied".
            If Not VBNetUtility.FileExist(IniFile) Then Throw New Exception("INI file not found: " & IniFile)
            SysUtility.Sleep(10)
            If VBNetUtility.IsFileLocked(IniFile, 0) Then Throw New Exception("INI File access denied: " & IniFile)
            Return ""
        Else
            Return Returned.TrimEnd(vbNullChar)
        End If

    End Function

    ''' <summary>
    ''' Same lookup as the 3-argument overload, but returns DefVal for an absent key and retries on
    ''' failure. Each exception is swallowed while recNum is above 0, recNum drops by 1 and the loop
    ''' waits 100 ms. Up to 10 failures are therefore retried and the 11th is rethrown.
    ''' </summary>
    Public Shared Function ReadINI(ByVal IniFile As String,
                                   ByVal Section As String,
                                   ByVal Key As String,
                                   ByVal DefVal As String) As String

        Dim recNum As Integer = 10

        Do

            Try
                Dim RetVal As Integer
                Dim Returned As String = New String(vbNullChar, 4096)
                Dim Bufferedsize As Integer = 4096
                Dim ErrNum As Integer
                Dim missingVal As String = Chr(127)

                RetVal = ProfileRead(Section, Key, missingVal, Returned, IniFile, Function() GetPrivateProfileStringW(Section, Key, missingVal, Returned, Bufferedsize, IniFile))
                ErrNum = Marshal.GetLastWin32Error()

                If RetVal > 1 Then
                    Return Returned.TrimEnd(vbNullChar)
                ElseIf RetVal = 0 Then
                    Return ""
                ElseIf RetVal = 1 AndAlso Returned.TrimEnd(vbNullChar) = Chr(127) Then
                    ' A missing file zeroes recNum, so its exception fails the retry filter and is
                    ' rethrown at once; a locked file goes through the retry path.
                    If Not VBNetUtility.FileExist(IniFile) Then recNum = 0 : Throw New Exception("INI file not found: " & IniFile)
                    If VBNetUtility.IsFileLocked(IniFile, 0) Then Throw New Exception("INI File access denied: " & IniFile)
                    Return DefVal
                Else
                    Return Returned.TrimEnd(vbNullChar)
                End If

            Catch ex As Exception When recNum > 0

                ' Any exception raised in the Try is retried here, including file I/O errors from
                ' the fallback path in ProfileRead.
                recNum -= 1
                SysUtility.Sleep(100)

            Catch ex As Exception
                Throw ex
            End Try

        Loop

    End Function

    ''' <summary>
    ''' Returns the native call's result, or 1 from the fallback; there, Nothing for Value removes
    ''' the key and Nothing for Key removes the whole section.
    ''' </summary>
    Public Shared Function WriteINI(ByVal IniFile As String,
                                    ByVal Section As String,
                                    ByVal Key As String,
                                    ByVal Value As String) As Integer

        Dim RetVal As Integer

        RetVal = ProfileWrite(Section, Key, Value, IniFile, Function() WritePrivateProfileStringW(Section, Key, Value, IniFile))

        Return RetVal

    End Function

#Region " Profile API where kernel32 is missing (Mono) "

    ''' <summary>
    ''' Runs the profile API call; where kernel32 is missing, reads the file itself the same way:
    ''' section Nothing gives the section names, key Nothing the lines of the section, otherwise
    ''' the key's value or def. The result goes into returned, null-separated and null-padded to
    ''' its length, and the count of characters is returned (buffer length - 2 when cut off).
    ''' </summary>
    Private Shared Function ProfileRead(ByVal section As String, ByVal key As String, ByVal def As String,
                                        ByRef returned As String, ByVal iniFile As String,
                                        ByVal nativeCall As Func(Of Integer)) As Integer
        ' Only a missing DLL or entry point switches to the managed parser; any other exception
        ' from the native call propagates to the caller.
        Try
            Return nativeCall()
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
        End Try

        Dim items As New List(Of String)
        Dim found As Boolean = False
        Dim current As String = Nothing
        ' A missing file leaves items empty, so a key lookup yields def and a list lookup yields
        ' an empty string, the same as an empty section.
        If IO.File.Exists(iniFile) Then
            For Each rawLine As String In IO.File.ReadAllLines(iniFile)
                Dim line As String = rawLine.Trim()
                If line = "" Then Continue For
                ' Section headers update current; with section Nothing each header name is
                ' collected and every other line is ignored.
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    current = line.Substring(1, line.Length - 2).Trim()
                    If section Is Nothing Then items.Add(current)
                    Continue For
                End If
                ' Lines before the first header or in other sections are skipped; section names
                ' compare case-insensitively.
                If section Is Nothing OrElse current Is Nothing OrElse Not String.Equals(current, section, StringComparison.OrdinalIgnoreCase) Then Continue For
                ' With key Nothing every trimmed line of the section is collected, comments
                ' included; the callers filter ; lines and split at =.
                If key Is Nothing Then
                    items.Add(line)
                ElseIf Not found AndAlso line.Contains("=") AndAlso String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    items.Add(line.Substring(line.IndexOf("="c) + 1).Trim())
                    found = True
                End If
            Next
        End If

        Dim content As String
        If key Is Nothing Then
            ' Lists end with one extra null, giving the double null that terminates the native
            ' list format; an empty list stays "".
            content = String.Join(vbNullChar, items) & If(items.Count > 0, vbNullChar, "")
        Else
            ' A missing key returns def, so ReadINI still sees its one-char marker with a count of
            ' 1.
            content = If(found, items(0), If(def, ""))
        End If
        Dim size As Integer = Len(returned)
        ' Mirrors the native truncation signal. With size 200 and 250 chars of content, returned
        ' holds the first 198 chars plus 2 nulls and 198 is returned, which the list readers
        ' detect as Len(Returned) - 2. Content of exactly 198 chars also returns 198 below, so it
        ' triggers a retry too.
        If content.Length > size - 2 Then
            returned = content.Substring(0, Math.Max(size - 2, 0)) & New String(vbNullChar, Math.Min(size, 2))
            Return Math.Max(size - 2, 0)
        End If
        returned = content & New String(vbNullChar, size - content.Length)
        Return content.Length
    End Function

    ''' <summary>
    ''' Runs the profile API write; where kernel32 is missing, sets the key in the file itself
    ''' (value Nothing removes the key, key Nothing the whole section). Returns 1.
    ''' </summary>
    Private Shared Function ProfileWrite(ByVal section As String, ByVal key As String, ByVal value As String,
                                         ByVal iniFile As String, ByVal nativeCall As Func(Of Integer)) As Integer
        Try
            Return nativeCall()
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
        End Try

        Dim lines As New List(Of String)
        If IO.File.Exists(iniFile) Then lines.AddRange(IO.File.ReadAllLines(iniFile))
        ' sectionStart is the header of the first matching section and sectionEnd the next header
        ' after it, or lines.Count when the section runs to the end; a later section with the same
        ' name is not touched.
        Dim sectionStart As Integer = -1
        Dim sectionEnd As Integer = lines.Count
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                If sectionStart >= 0 Then sectionEnd = i : Exit For
                If String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase) Then sectionStart = i
            End If
        Next

        If key Is Nothing Then
            ' Removes the header and every line up to the next header, blanks and comments
            ' included; the file is rewritten below even when no section matched.
            If sectionStart >= 0 Then lines.RemoveRange(sectionStart, sectionEnd - sectionStart)
        Else
            If sectionStart < 0 Then
                ' Removing a key from a section that does not exist returns without writing the
                ' file; otherwise the new section is appended at the end.
                If value Is Nothing Then Return 1
                lines.Add("[" & section & "]")
                sectionStart = lines.Count - 1
                sectionEnd = lines.Count
            End If
            Dim keyLine As Integer = -1
            For i As Integer = sectionStart + 1 To sectionEnd - 1
                Dim line As String = lines(i)
                If line.Contains("=") AndAlso String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then keyLine = i : Exit For
            Next
            If value Is Nothing Then
                If keyLine >= 0 Then lines.RemoveAt(keyLine)
            ElseIf keyLine >= 0 Then
                ' The replaced line is written as key=value, dropping any spaces around the = and
                ' using the key's spelling as passed.
                lines(keyLine) = key & "=" & value
            Else
                ' New keys go after the section's last non-blank line, so blank separators before
                ' the next header stay in place: for [A], x=1, "", [B] the insert lands at index
                ' 2, giving [A], x=1, y=2, "", [B].
                Dim insertAt As Integer = sectionEnd
                While insertAt - 1 > sectionStart AndAlso lines(insertAt - 1).Trim() = ""
                    insertAt -= 1
                End While
                lines.Insert(insertAt, key & "=" & value)
            End If
        End If
        IO.File.WriteAllLines(iniFile, lines)
        Return 1
    End Function

#End Region

End Class
