Imports System.IO
Imports System.Text

''' <summary>
''' The last inputs of each calculator in each design standard, kept per user so that a new design
''' starts from them. They are stored in LastCommands.txt in the user's application-data folder
''' under SEER, one "standard:command id&lt;TAB&gt;data" a line ("command id&lt;TAB&gt;data" while no
''' standard is set; "\n", "\t", "\\" in the data stand for line break, tab and
''' backslash).
''' </summary>
Public Class SEERIOProperties

    Public Enum CommandType
        CommandNewModel = 2
    End Enum

    ''' <summary>The store file; settable so that a session can keep its own.</summary>
    Public Shared StoreFile As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SEER"), "LastCommands.txt")

    ''' <summary>The design standard (1 ANSI, 2 ISO, 3 DIN, 4 JIS) of the calculator being started,
    ''' set by its caller (the add-in) beside the calculator's own; 0 while none is set.</summary>
    Public Shared Standard As Short

    '***************************************************************************
    ' Keeps the inputs of a command, replacing the ones kept before.
    '***************************************************************************
    Public Sub Save_LastCommand(ByVal Data As String, ByVal CommandId As Integer)
        Dim lAll As Dictionary(Of String, String) = ReadStore()
        lAll(Key(CommandId)) = If(Data, "")
        Directory.CreateDirectory(Path.GetDirectoryName(StoreFile))
        Dim lText As New StringBuilder
        For Each lPair As KeyValuePair(Of String, String) In lAll
            lText.Append(lPair.Key).Append(ControlChars.Tab).Append(Escape(lPair.Value)).Append(ControlChars.Lf)
        Next
        File.WriteAllText(StoreFile, lText.ToString(), Encoding.UTF8)
    End Sub

    '***************************************************************************
    ' Gives the inputs kept for a command; Found and the result tell whether
    ' there were any.
    '***************************************************************************
    Public Function Get_LastCommand(ByRef Data As Object, ByVal CommandId As Integer, ByRef Found As Boolean) As Boolean
        Dim lText As String = Nothing
        Found = ReadStore().TryGetValue(Key(CommandId), lText)
        If Found Then Data = lText
        Return Found
    End Function

    Private Shared Function Key(ByVal CommandId As Integer) As String
        Return If(Standard = 0, "", Standard & ":") & CommandId
    End Function

    Private Shared Function ReadStore() As Dictionary(Of String, String)
        Dim lAll As New Dictionary(Of String, String)
        If File.Exists(StoreFile) Then
            For Each lLine As String In File.ReadAllLines(StoreFile, Encoding.UTF8)
                Dim lTab As Integer = lLine.IndexOf(ControlChars.Tab)
                If lTab > 0 Then lAll(lLine.Substring(0, lTab)) = Unescape(lLine.Substring(lTab + 1))
            Next
        End If
        Return lAll
    End Function

    Private Shared Function Escape(ByVal Text As String) As String
        Return Text.Replace("\", "\\").Replace(ControlChars.Tab, "\t").Replace(vbCr, "").Replace(ControlChars.Lf, "\n")
    End Function

    Private Shared Function Unescape(ByVal Text As String) As String
        Dim lResult As New StringBuilder(Text.Length)
        Dim i As Integer = 0
        While i < Text.Length
            If Text(i) = "\"c AndAlso i + 1 < Text.Length Then
                Select Case Text(i + 1)
                    Case "n"c : lResult.Append(vbCrLf) : i += 2 : Continue While
                    Case "t"c : lResult.Append(ControlChars.Tab) : i += 2 : Continue While
                    Case "\"c : lResult.Append("\"c) : i += 2 : Continue While
                End Select
            End If
            lResult.Append(Text(i))
            i += 1
        End While
        Return lResult.ToString()
    End Function

End Class
