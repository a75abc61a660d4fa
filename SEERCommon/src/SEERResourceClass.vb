Imports System.IO
Imports System.Text

''' <summary>
''' UI strings of the SEER tools. Each string table (e.g. "SpurGear.drx") is a plain UTF-8 text file
''' in the folder of registry key SEER_DIGITAL_TOOLS: one "id&lt;TAB&gt;text" a line, blank lines and
''' lines starting with "#" skipped; in the text "\n", "\t" and "\\" stand for a line break, a tab
''' and a backslash. A handle names a table once loaded; 0 means the table was not found.
''' </summary>
Public Class SEERResourceClass
    Implements IDisposable

    Private Shared ReadOnly mTables As New Dictionary(Of Long, Dictionary(Of Integer, String))
    Private Shared ReadOnly mHandles As New Dictionary(Of String, Long)(StringComparer.Ordinal)

    Private mPassword As String
    Private cResoFileName As String

    ' The callers pass the password; it is kept as given.
    Public Sub New(ByVal Password As String, ByVal ResourceFileName As String)
        mPassword = Password
        cResoFileName = ResourceFileName
    End Sub

    '***************************************************************************
    ' Loads the table and returns its path, setting lHandle; "" and 0 when the
    ' table is not there.
    '***************************************************************************
    Public Function ReadResourceString(ByRef lHandle As Long) As String
        Dim lFileName As String = TableFile()
        lHandle = LoadTable(lFileName)
        If lHandle = 0 Then Return ""
        Return lFileName
    End Function

    '***************************************************************************
    ' The text of an id of the table behind the handle, "" when there is none.
    '***************************************************************************
    Public Function LoadResourceString(ByVal lHandle As Long, ByVal ResourceId As Integer) As String
        Dim lTable As Dictionary(Of Integer, String) = Nothing
        Dim lText As String = Nothing
        SyncLock mTables
            If mTables.TryGetValue(lHandle, lTable) AndAlso lTable.TryGetValue(ResourceId, lText) Then Return lText
        End SyncLock
        Return ""
    End Function

    '***************************************************************************
    ' The handle of the table, 0 when it is not there.
    '***************************************************************************
    Public Function GetResourceHandle() As Long
        Return LoadTable(TableFile())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        GC.SuppressFinalize(Me)
    End Sub

    Private Function TableFile() As String
        Dim lReg As New SEERRegistryClass(mPassword)
        Return Path.Combine(lReg.ReadRegistryKey(SEERRegistryClass.RegistryKeyString.SEER_DIGITAL_TOOLS), FileUtils.LocalPath(cResoFileName))
    End Function

    Private Shared Function LoadTable(ByVal FileName As String) As Long
        SyncLock mTables
            Dim lHandle As Long
            If mHandles.TryGetValue(FileName, lHandle) Then Return lHandle
            If Not File.Exists(FileName) Then Return 0
            Dim lTable As New Dictionary(Of Integer, String)
            For Each lLine As String In File.ReadAllLines(FileName, Encoding.UTF8)
                If lLine.Trim() = "" OrElse lLine.TrimStart().StartsWith("#") Then Continue For
                Dim lTab As Integer = lLine.IndexOf(ControlChars.Tab)
                Dim lId As Integer
                If lTab > 0 AndAlso Integer.TryParse(lLine.Substring(0, lTab).Trim(), lId) Then
                    lTable(lId) = Unescape(lLine.Substring(lTab + 1))
                End If
            Next
            lHandle = mTables.Count + 1
            mTables(lHandle) = lTable
            mHandles(FileName) = lHandle
            Return lHandle
        End SyncLock
    End Function

    Private Shared Function Unescape(ByVal Text As String) As String
        If Not Text.Contains("\") Then Return Text
        Dim lResult As New StringBuilder(Text.Length)
        Dim i As Integer = 0
        While i < Text.Length
            Dim c As Char = Text(i)
            If c = "\"c AndAlso i + 1 < Text.Length Then
                Select Case Text(i + 1)
                    Case "n"c : lResult.Append(vbCrLf) : i += 2 : Continue While
                    Case "t"c : lResult.Append(ControlChars.Tab) : i += 2 : Continue While
                    Case "\"c : lResult.Append("\"c) : i += 2 : Continue While
                End Select
            End If
            lResult.Append(c)
            i += 1
        End While
        Return lResult.ToString()
    End Function

End Class
