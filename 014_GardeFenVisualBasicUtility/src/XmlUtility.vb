' Helpers for reading, writing, creating and deleting attributes and child elements on DOM nodes,
' returning defaults or Nothing rather than failing when something is absent. Child elements are
' looked up with SelectSingleNode, so ElementName is an XPath expression and only the first match
' is read, written or removed. New elements and attributes are built through the node's
' OwnerDocument with no namespace, and elements are appended as the last child. TrimCData and the
' two indenting functions turn values and XML into cleaned or formatted text.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Text
Imports System.Xml.XPath
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization

Public Module XmlUtility

    '\\檢查Attribute是否存在
    Public Function SafeAttributeExist(ByVal node As XmlNode, ByVal AttributeName As String) As Boolean
        Dim oAttr As System.Xml.XmlAttribute
        ' The node must be an element; Attributes is Nothing for other node types.
        oAttr = node.Attributes(AttributeName)
        If oAttr Is Nothing Then
            Return False
        End If
        Return True
    End Function

    '\\讀取指定element的attribute值，若該attribute不存在，則回傳DefValue
    'I: AttributeName - attribute名稱
    'I: DefValue - 若該attribute不存在，則回傳DefValue。若不供指定，則為空字串。
    Public Function SafeReadAttribute(ByVal node As XmlNode, ByVal AttributeName As String, Optional ByVal DefValue As String = "") As String
        Dim oAttr As System.Xml.XmlAttribute
        oAttr = node.Attributes(AttributeName)
        If oAttr Is Nothing Then
            Return DefValue
        End If
        Return oAttr.Value.ToString()
    End Function

    '\\寫入指定element的attribute值，若該attribute不存在，則新增。
    Public Sub SafeWriteAttribute(ByVal node As XmlNode, ByVal AttributeName As String, ByVal Value As String)
        Dim oAttr As System.Xml.XmlAttribute
        oAttr = node.Attributes(AttributeName)
        If oAttr Is Nothing Then
            oAttr = node.OwnerDocument.CreateAttribute(AttributeName)
            node.Attributes.Append(oAttr)
        End If
        ' An existing attribute is overwritten in place and keeps its position.
        oAttr.Value = Value
    End Sub

    Public Sub SafeAddAttribute(ByVal oXmlNode As XmlNode, ByVal sAttributeName As String, ByVal sAttributeValue As String)
        Dim oAttr As System.Xml.XmlAttribute

        ' An empty or Nothing value leaves any existing attribute of that name untouched instead
        ' of clearing it.
        If sAttributeValue = "" Then Exit Sub

        oAttr = oXmlNode.OwnerDocument.CreateAttribute(sAttributeName)
        oAttr.Value = sAttributeValue
        ' SetNamedItem replaces an existing attribute with the same name, so no duplicates arise.
        oXmlNode.Attributes.SetNamedItem(oAttr)
    End Sub  'SafeAddAttribute

    '\\檢查Element節點是否存在
    Public Function SafeSubElementExist(ByVal node As XmlNode, ByVal ElementName As String) As Boolean
        Dim oElem As XmlNode
        oElem = node.SelectSingleNode(ElementName)
        If oElem Is Nothing Then
            Return False
        End If
        Return True
    End Function

    '\\強制新增節點，不管該節點是否已存在
    Public Function SafeCreateSubElementNode(ByVal node As XmlNode, ByVal ElementName As String) As XmlNode
        Dim subnode As XmlNode

        ' A same-named element is appended even if one exists, so repeated calls create siblings,
        ' and the lookup helpers will only ever find the first.
        subnode = node.OwnerDocument.CreateNode(XmlNodeType.Element, ElementName, "")
        node.AppendChild(subnode)
        Return subnode
    End Function

    '\\讀取指定的element，若該element不存在，則會自動創建
    '\\I: node - element
    '\\I: ElementName - 欲讀取的element
    '\\I: CreateIfNotExist - 若element不存在，是否自動創建(True - 創建，False - 不創建)
    '\\O: 傳回讀取到的element節點。
    Public Function SafeReadSubElementNode(ByVal node As XmlNode, ByVal ElementName As String, Optional ByVal CreateIfNotExist As Boolean = False) As XmlNode
        Dim oElem As XmlNode
        oElem = node.SelectSingleNode(ElementName)
        ' With CreateIfNotExist False a missing element returns Nothing, which callers must check.
        If oElem Is Nothing Then
            If CreateIfNotExist = True Then
                oElem = node.OwnerDocument.CreateNode(XmlNodeType.Element, ElementName, "")
                node.AppendChild(oElem)
            End If
        End If
        Return oElem
    End Function

    Public Function SafeReadSubElementText(ByVal node As XmlNode, ByVal ElementName As String, Optional ByVal DefValue As String = "") As String
        Dim oElem As XmlNode
        oElem = node.SelectSingleNode(ElementName)
        If oElem Is Nothing Then
            Return DefValue
        End If
        ' InnerText joins the text of all descendants, not just direct text children.
        Return oElem.InnerText
    End Function

    Public Function SafeWriteSubElementText(ByVal node As XmlNode, ByVal ElementName As String, ByVal Value As String, Optional ByVal UseCDATA As Boolean = False) As XmlNode
        Dim oElem As XmlNode
        oElem = node.SelectSingleNode(ElementName)
        If oElem Is Nothing Then
            oElem = node.OwnerDocument.CreateNode(XmlNodeType.Element, ElementName, "")
            node.AppendChild(oElem)
        End If
        If UseCDATA = True Then
            ' Setting InnerXml replaces all existing children with one CDATA section, so markup
            ' characters in Value are kept without escaping.
            oElem.InnerXml = "<![CDATA[" & Value & "]]>" '\\強制用CDATA的方式儲存
        Else
            ' InnerText escapes markup and replaces every existing child with a single text node.
            oElem.InnerText = Value
        End If
        Return oElem
    End Function

    Public Sub SafeDeleteSubElementNode(ByVal node As XmlNode, ByVal ElementName As String)
        Dim oElem As XmlNode
        oElem = node.SelectSingleNode(ElementName)
        If oElem Is Nothing Then
            Exit Sub
        End If
        ' RemoveChild needs the match to be a direct child of node, so ElementName should name a
        ' child rather than a deeper path.
        node.RemoveChild(oElem)
    End Sub

    Public Function TrimCData(ByVal value As String) As String
        Dim iCurIdx As Integer
        Dim firstNonSpacePos As Integer = 0
        Dim lastNonSpacePos As Integer
        Dim StrCopyLen As Integer
        Dim sChar As String

        ' firstNonSpacePos ends as the index of the last leading tab, space, CR or LF, or 0 if
        ' there is none.
        For iCurIdx = 1 To Len(value)
            sChar = Mid(value, iCurIdx, 1)
            If sChar = vbTab Or sChar = " " Or sChar = vbCr Or sChar = vbLf Then
                firstNonSpacePos = iCurIdx
            Else
                Exit For
            End If
        Next

        '尋找最後一個非空白的char
        lastNonSpacePos = Len(value) + 1
        ' lastNonSpacePos ends as the index of the first trailing whitespace character, or Len + 1
        ' if there is none.
        For iCurIdx = Len(value) To 1 Step -1
            sChar = Mid(value, iCurIdx, 1)
            If sChar = vbTab Or sChar = " " Or sChar = vbCr Or sChar = vbLf Then
                lastNonSpacePos = iCurIdx
            Else
                Exit For
            End If
        Next
        ' For "  ab" & vbLf (length 5): first = 2, last = 5, length = 4 - 3 + 1 = 2, giving "ab".
        ' For an all-whitespace or empty value the length is 0 or less, so "" is returned.
        StrCopyLen = (lastNonSpacePos - 1) - (firstNonSpacePos + 1) + 1

        If StrCopyLen > 0 Then
            Return Mid(value, firstNonSpacePos + 1, StrCopyLen)
        Else
            Return ""
        End If

    End Function

    Public Function XmlNodeToIndentedString(ByVal oXmlNode As XmlNode) As String
        Dim oStrWriter As StringWriter = New StringWriter
        Dim xmltw As XmlTextWriter

        ' The output uses two spaces per nesting level.
        xmltw = New XmlTextWriter(oStrWriter)
        xmltw.Formatting = Formatting.Indented
        xmltw.Indentation = 2
        xmltw.IndentChar = Chr(32)
        oXmlNode.WriteTo(xmltw)
        ' Flush and Close push buffered output into the StringWriter before it is read.
        xmltw.Flush()
        xmltw.Close()

        Return oStrWriter.ToString()
    End Function

    Public Function IndentXml(ByVal xml As String) As String
        ' An empty options string selects four spaces per level.
        Return IndentXml(xml, "")
    End Function

    '\\將xmlstring內容重新Indent排過，讓xml更漂亮一些
    '\\手動設定Indentation及IndentChar，讓產生出來的檔案使用TAB空白或4格空白
    '\\Indentation 指定要在每個層級輸出的縮排字元數。預設值為 2。
    '\\IndentChar 指定將在輸出中縮排時使用的縮排字元，預設值為空格字元。
    '\\(TAB)
    '\\自動排版方式，加入Tab+4空白選項
    Public Function IndentXml(ByVal xml As String, ByVal options As String) As String
        Dim memoryStream As MemoryStream = New MemoryStream
        Dim writer As XmlTextWriter = New XmlTextWriter(memoryStream, Encoding.Unicode)
        Dim document As XmlDocument = New XmlDocument()
        Dim UseTab As Boolean
        Dim r As StreamReader

        ' If IsTagInString finds "(TAB)" in options, each level is indented by one tab; otherwise
        ' by four spaces.
        UseTab = VBNetUtility.IsTagInString(options, "(TAB)")
        Try
            document.LoadXml(xml)
            writer.Formatting = Formatting.Indented

            '\\自動排版方式，加入Tab+4空白選項
            If UseTab = True Then
                writer.Indentation = 1
                writer.IndentChar = Char.Parse(vbTab)
            Else
                writer.Indentation = 4
                writer.IndentChar = Chr(32)
            End If
            ' WriteContentTo writes the document's children without an enclosing node.
            document.WriteContentTo(writer)
            writer.Flush()
            ' The stream is rewound so the reader starts at the first byte written.
            memoryStream.Seek(0, SeekOrigin.Begin)
            r = New StreamReader(memoryStream)
            Return r.ReadToEnd()
        Catch ex As Exception
            ' Any failure, including malformed or empty input, yields an empty string instead of
            ' an exception, so callers cannot tell an error from empty output.
            Return String.Empty
        End Try
    End Function

End Module
