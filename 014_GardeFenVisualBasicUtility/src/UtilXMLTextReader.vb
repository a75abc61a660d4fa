' Helpers for forward-only parsing with an XmlReader. They move the reader to the next element,
' child element or end tag, read an element's text, and read attributes with defaults or typed
' conversion. XmlAttributes and XmlAttribute form a name/value list that ReadAllXmlAttributes
' fills. The seek and move helpers report failure by returning False, and set OutErrMsg when input
' runs out or a name is unexpected.
Imports System.Xml
Imports System.Collections

Public Module UtilXMLTextReader

    ''' <summary>
    ''' Keeps insertion order and allows duplicate names; each lookup scans linearly and uses the
    ''' first equal name.
    ''' </summary>
    Public Class XmlAttributes
        Implements ICollection

        Private m_Attributes As ArrayList = New ArrayList

        Public Sub Add(ByVal Attr As XmlAttribute)
            Me.m_Attributes.Add(Attr)
        End Sub

        Public Sub Add(Name As String, Value As String)
            Me.m_Attributes.Add(New XmlAttribute(Name, Value))
        End Sub

        Public Function Exist(Name As String) As Boolean
            Dim XmlAttr As XmlAttribute
            For Each XmlAttr In Me.m_Attributes
                If XmlAttr.Name = Name Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function AttributeValue(ByVal Name As String) As String
            Dim XmlAttr As XmlAttribute
            For Each XmlAttr In Me.m_Attributes
                If XmlAttr.Name = Name Then
                    Return XmlAttr.Value
                End If
            Next
            ' A missing attribute and an empty value both give ""; Exist tells them apart.
            Return ""
        End Function

        Public Function ItemByName(ByVal Name As String) As XmlAttribute
            Dim XmlAttr As XmlAttribute
            For Each XmlAttr In Me.m_Attributes
                If XmlAttr.Name = Name Then
                    Return XmlAttr
                End If
            Next
            Return Nothing
        End Function

        Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
            Me.m_Attributes.CopyTo(array, index)
        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
            Get
                Return Me.m_Attributes.Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                Return Me.m_Attributes.IsSynchronized
            End Get
        End Property

        Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
            Get
                Return Me.m_Attributes.SyncRoot
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.m_Attributes.GetEnumerator()
        End Function

        ''' <summary>
        ''' a=1 and b=2 build "a=1§b=2§", the trailing § is cut, and the split yields {"a=1",
        ''' "b=2"}; an empty collection yields one empty string.
        ''' </summary>
        ReadOnly Property DataDump As String()
            Get
                Dim str As String = ""

                For Each XmlAttr As XmlAttribute In Me
                    str = str & XmlAttr.Name & "=" & XmlAttr.Value & "§"
                Next

                If str.EndsWith("§") Then str = str.Substring(0, str.Length - 1)

                Return str.Split("§"c)

            End Get
        End Property

    End Class

    Public Class XmlAttribute
        Public Name As String
        Public Value As String
        Public Tag As String

        Public Sub New(ByVal Name As String, ByVal Value As String)
            Me.Name = Name
            Me.Value = Value
            Tag = ""
        End Sub
    End Class

    Public Function GetElementText(reader As System.Xml.XmlReader) As String

        Try

10:
            ' Precondition: the reader sits on a start element.
            If reader.NodeType <> Xml.XmlNodeType.Element Then
                Throw New Exception("Expected an XmlNodeType.Element")
            End If

15:
            ' <a/> gives "" without moving the reader.
            If reader.IsEmptyElement Then Return ""

            reader.Read()

            Dim strRet As String

            Select Case reader.NodeType
                Case Xml.XmlNodeType.Text, Xml.XmlNodeType.CDATA
                    strRet = reader.Value
                    ' Moves past the text, so for simple content the reader ends on the element's
                    ' end tag.
                    reader.Read()
                Case Xml.XmlNodeType.EndElement
                    strRet = ""
                Case Else
                    ' Any other first child, such as a nested element, comment or whitespace node,
                    ' is an error.
                    Throw New Exception("Not handled: " & reader.NodeType)
            End Select

            Return strRet

        Catch ex As Exception
            ' If the handler returns, the function gives "".
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Each overload returns DefaultValue only for an absent attribute; a present one, even empty,
    ''' is converted. The default's type picks the overload, e.g. 0 selects Int32 and 0L selects
    ''' Int64.
    ''' </summary>
    Public Function SafeGetAttribute(reader As Xml.XmlReader, AttributeName As String, DefaultValue As String) As String
        Dim str As String
        str = reader.GetAttribute(AttributeName)
        If str Is Nothing Then
            Return DefaultValue
        Else
            Return str
        End If
    End Function

    Public Function SafeGetAttribute(reader As Xml.XmlReader, AttributeName As String, DefaultValue As Boolean) As Boolean
        Dim str As String
        str = reader.GetAttribute(AttributeName)
        If str Is Nothing Then
            Return DefaultValue
        Else
            Return VBNetUtility.Str2Bool(str)
        End If
    End Function

    Public Function SafeGetAttributeEnum(reader As Xml.XmlReader, AttributeName As String, EnumType As Type, DefaultValue As System.Enum) As System.Enum
        Dim str As String
        str = reader.GetAttribute(AttributeName)
        If str Is Nothing Then
            Return DefaultValue
        Else
            ' Enum.Parse accepts a member name or a numeric string and throws otherwise, so an
            ' unknown value raises rather than falling back.
            Return [Enum].Parse(EnumType, str)
        End If
    End Function

    Public Function SafeGetAttribute(reader As Xml.XmlReader, AttributeName As String, DefaultValue As Int32) As Int32
        Dim str As String
        str = reader.GetAttribute(AttributeName)
        If str Is Nothing Then
            Return DefaultValue
        Else
            Return VBNetUtility.CSafeInt(str)
        End If
    End Function

    Public Function SafeGetAttribute(reader As Xml.XmlReader, AttributeName As String, DefaultValue As Int64) As Int64
        Dim str As String
        str = reader.GetAttribute(AttributeName)
        If str Is Nothing Then
            Return DefaultValue
        Else
            Return VBNetUtility.CSafeLng(str)
        End If
    End Function

    Public Function SafeGetAttribute(reader As Xml.XmlReader, AttributeName As String, DefaultValue As Date) As Date
        Dim str As String
        str = reader.GetAttribute(AttributeName)
        If str Is Nothing Then
            Return DefaultValue
        Else
            Return VBNetUtility.CSafeDate(str)
        End If
    End Function

    Public Function PeekAttributeExist(reader As Xml.XmlReader, AttributeName As String) As Boolean
        Dim sVal As String = ""
        Try
            sVal = reader.GetAttribute(AttributeName)
            ' Present but empty counts as existing; an exception from the reader counts as absent.
            If sVal Is Nothing Then Return False
        Catch
            Return False
        End Try
        Return True
    End Function

    Public Function SeekToNextElement(reader As Xml.XmlReader, sElementName As String, ByRef OutErrMsg As String) As Boolean
        ' Always reads at least once, so an element the reader is already on is skipped.
        Do
            If Not reader.Read() Then
                If sElementName <> "" Then
                    OutErrMsg = "Expected element " & sElementName & " not found"
                Else
                    OutErrMsg = "Expected xml elements, nothing found"
                End If
                Return False
            End If
            If reader.NodeType = XmlNodeType.Element Then Exit Do
        Loop
        If sElementName <> "" Then
            If reader.Name <> sElementName Then
                OutErrMsg = "Expecting element " & sElementName & ", found element " & reader.Name
                Return False
            End If
        End If
        Return True
    End Function

    Public Function SeekToNextEndElement(reader As Xml.XmlReader, ByRef OutErrMsg As String) As Boolean
        Do
            If Not reader.Read() Then
                OutErrMsg = "Expected end element not found"
                Return False
            End If
            ' Stops at the first end tag of any name; <a/> has no end tag and is passed over.
            If reader.NodeType = XmlNodeType.EndElement Then Exit Do
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Called first on the parent start tag, then again after the caller has consumed each child.
    ''' On &lt;items&gt;&lt;item&gt;x&lt;/item&gt;&lt;/items&gt;, the first call returns True with
    ''' "item". After GetElementText leaves the reader on &lt;/item&gt;, the next call reaches
    ''' &lt;/items&gt; and returns False. A normal end leaves OutErrMsg untouched; only running out
    ''' of input sets it.
    ''' </summary>
    Public Function MoveToNextChildElement(reader As Xml.XmlReader, sParentElementName As String, ByRef FoundElementName As String, ByRef OutErrMsg As String) As Boolean

        If reader.NodeType = XmlNodeType.Element Then
            If reader.Name = sParentElementName Then
                ' An empty parent like <items/> has no end tag, so this returns before reading.
                If reader.IsEmptyElement Then
                    Return False
                End If
            End If
        End If

        If Not reader.Read() Then
            OutErrMsg = "Expected start element not found"
            Return False
        End If

        If reader.NodeType = XmlNodeType.EndElement Then
            If reader.Name = sParentElementName Then
                Return False
            End If
        End If

        Do
            If reader.NodeType = XmlNodeType.Element Then
                FoundElementName = reader.Name
                Return True
            End If

            If reader.NodeType = XmlNodeType.EndElement Then
                If reader.Name = sParentElementName Then
                    Return False
                End If
            End If

            If Not reader.Read() Then
                OutErrMsg = "Expected start element not found"
                Return False
            End If

        Loop

    End Function

    Public Function ReadAllXmlAttributes(reader As Xml.XmlReader) As XmlAttributes
        Dim bOk As Boolean
        Dim LstAttributes As New XmlAttributes
        bOk = reader.MoveToFirstAttribute
        ' MoveToNextAttribute does not move when it returns False, so the reader ends on the last
        ' attribute, or on the element if there were none.
        Do While bOk
            LstAttributes.Add(reader.Name, reader.Value)
            bOk = reader.MoveToNextAttribute
        Loop
        Return LstAttributes
    End Function

End Module
