Imports System.IO
Imports BRIDAVEX.Base

''' <summary>
''' The organizer configuration of a document and its hand-over to an external program through the
''' clipboard. The configuration is kept in the document's organizer buffer (the file
''' &lt;document&gt;.org), which is stored coded. The coding of that buffer is not part of this
''' build: DecodeBuffer and CodeBuffer report failure, so a document counts as having no loaded
''' configuration and only the basic data (file and drawing attributes) is handed over.
''' The clipboard text holds one line per item: name, value and text separated by tabs; the first
''' line is FILE and the document path.
''' </summary>
Public Class OrganizerReader
    Private m_Buffer As Byte()
    Private m_Decoded As Boolean
    Private m_Header As DataTable = NewTable()
    Private m_HeaderSecond As DataTable = NewTable()
    Private m_ClpbText As String = ""

    Private Shared Function NewTable() As DataTable
        Dim t As New DataTable("DrawingHeader")
        t.Columns.Add("Name", GetType(String))
        t.Columns.Add("Value", GetType(String))
        t.Columns.Add("Text", GetType(String))
        Return t
    End Function

    Public Function ConfigIsLoadedDecoded(ByVal second As Boolean) As Boolean
        Return m_Decoded
    End Function

    ''' <summary>Reads the coded buffer of the document; False when it has none.</summary>
    Public Function LoadFromFile(ByVal doc As FileDocument, ByVal second As Boolean) As Boolean
        Dim org As String = doc.FilePath & ".org"
        If Not FileServer.FileExists(org) Then Return False
        m_Buffer = File.ReadAllBytes(org.Replace("\"c, Path.DirectorySeparatorChar))
        m_Decoded = False
        Return True
    End Function

    ''' <summary>The buffer's coding is not part of this build; the buffer stays coded.</summary>
    Public Function DecodeBuffer(ByVal second As Boolean) As Boolean
        m_Decoded = False
        Return False
    End Function

    ''' <summary>The buffer's coding is not part of this build; nothing can be coded for saving.</summary>
    Public Function CodeBuffer() As Boolean
        Return False
    End Function

    ''' <summary>Nothing is loaded from a buffer that is not decoded.</summary>
    Public Sub LoadFromBuffer(ByVal full As Boolean)
    End Sub

    Public Sub SaveToBuffer(ByVal second As Boolean)
    End Sub

    ''' <summary>Saving needs a coded buffer, which this build cannot make, so it reports failure.</summary>
    Public Function SaveToFile(ByVal doc As FileDocument, ByVal overwrite As Boolean, ByVal writeOutOfDateFlag As Boolean) As Boolean
        Return False
    End Function

    Public Sub CopyBufferToSecondOne()
        m_HeaderSecond = m_Header.Copy()
    End Sub

    Public ReadOnly Property DrawingHeaderSecond As DataTable
        Get
            Return m_HeaderSecond
        End Get
    End Property

    Public ReadOnly Property ItemsCountSecond As Integer
        Get
            Return m_HeaderSecond.Rows.Count
        End Get
    End Property

    ''' <summary>Puts the document path and the items on the clipboard.</summary>
    Public Sub SaveToClpb(ByVal filePath As String)
        Dim sb As New System.Text.StringBuilder
        sb.Append("FILE" & vbTab & filePath & vbTab & "" & vbCrLf)
        For Each r As DataRow In m_Header.Rows
            sb.Append(r(0) & vbTab & r(1) & vbTab & r(2) & vbCrLf)
        Next
        m_ClpbText = sb.ToString
        Clipboard.SetText(m_ClpbText)
    End Sub

    ''' <summary>Reads the items the external program left on the clipboard (the FILE line aside).</summary>
    Public Sub LoadFromClpb()
        m_HeaderSecond = NewTable()
        Dim text As String = If(Clipboard.ContainsText(), Clipboard.GetText(), "")
        For Each line As String In text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim f As String() = line.Split(CChar(vbTab))
            If f(0) = "FILE" Then Continue For
            m_HeaderSecond.Rows.Add(f(0), If(f.Length > 1, f(1), ""), If(f.Length > 2, f(2), ""))
        Next
    End Sub

    ''' <summary>True when the items read back differ from the ones handed over.</summary>
    Public Function IsClpbChanged() As Boolean
        If m_HeaderSecond.Rows.Count <> m_Header.Rows.Count Then Return True
        For i As Integer = 0 To m_Header.Rows.Count - 1
            For c As Integer = 0 To 2
                If CStr(m_Header.Rows(i)(c)) <> CStr(m_HeaderSecond.Rows(i)(c)) Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>Takes over the items read back.</summary>
    Public Sub CompareBuffers(ByVal a As Boolean, ByVal b As Boolean, ByVal c As Boolean)
        m_Header = m_HeaderSecond.Copy()
    End Sub
End Class
