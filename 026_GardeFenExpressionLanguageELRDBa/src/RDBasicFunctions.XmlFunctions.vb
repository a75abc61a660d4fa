' Provides shared XML helpers for the expression language: reading fragments, elements or children
' by XPath, editing a document (append, replace, set, add attribute, remove), building elements
' from attribute strings or structured values, checking that text parses and applying XSLT. Each
' editing function parses the whole string into a fresh XmlDocument with whitespace preserved,
' resolves the XPath with a namespace manager built from that document, changes the selected node
' and returns the document as a string again, so nothing is shared between calls. The read
' functions use the lighter read-only XPathDocument instead. XmlCreateElementByStruct recurses
' through structures and lists, and relies on XmlWrap and XmlFragment to nest or unwrap its own
' output. Option Compare Text makes the = and <> string tests here ignore case.
Option Compare Text

Imports System.ComponentModel
Imports System.Data.Common
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Xsl
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Math
Imports System.Security.Cryptography

Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.VisualBasic.Utility

Imports ExcelDataReader

Partial Public Class RDBasicFunctions

#Region " XML Functions "
    '-----------------------------------------------------------------------' 
    '                        XML FUNCTIONS
    '-----------------------------------------------------------------------'

    <Category("Query/XML"), Description("Extract a fragment from XML string using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlFragment(ByVal xmldata As String, ByVal xpath As String) As String
        ' Parses into a read-only XPathDocument; malformed XML or a bad expression reaches the
        ' caller as an exception, never as an empty result.
        Try
            Dim reader As New StringReader(xmldata)
            Dim doc As New XPathDocument(reader)
            Dim navigator As XPathNavigator = doc.CreateNavigator()
            ' The expression is compiled against this navigator by CompileXPathWithNamespace; its
            ' ReturnType is what the check below relies on.
            Dim xpx As XPathExpression = CompileXPathWithNamespace(navigator, xpath)
            Dim result As Object = navigator.Evaluate(xpx)
            ' The type check runs after Evaluate, so an expression such as count(//a), which
            ' yields a number, is rejected here rather than cast to an iterator.
            If xpx.ReturnType <> XPathResultType.NodeSet Then Throw New Exception("XPath must select an element node")
            Dim iter As XPathNodeIterator = CType(result, XPathNodeIterator)
            ' Count works on a clone, so the iterator itself still sits before the first match and
            ' MoveNext starts from it.
            Select Case iter.Count
                Case 0
                    Return ""
                Case 1
                    iter.MoveNext()
                    Return iter.Current.OuterXml
                ' Several matches are joined with nothing between them, so two matched <a/>
                ' elements come back as both serializations back to back, which is not a
                ' single-rooted document.
                Case Else
                    Dim results As String = ""
                    While iter.MoveNext()
                        results += iter.Current.OuterXml
                    End While
                    Return results
            End Select
        Catch ex As XPathException
            Throw ex
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike XmlFragment, keeps each match separate: every node in the result set becomes one
    ''' array item holding its OuterXml, in document order, and no match gives an empty array.
    ''' </summary>
    <Category("Query/XML"), Description("Extract an array of elements from XML string using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlElements(ByVal xmldata As String, ByVal xpath As String) As String()
        Try
            Dim reader As New StringReader(xmldata)
            Dim doc As New XPathDocument(reader)
            Dim navigator As XPathNavigator = doc.CreateNavigator()
            Dim xpx As XPathExpression = CompileXPathWithNamespace(navigator, xpath)
            Dim result As Object = navigator.Evaluate(xpx)
            If xpx.ReturnType <> XPathResultType.NodeSet Then Throw New Exception("XPath must select one or more element nodes")
            Dim iter As XPathNodeIterator = CType(result, XPathNodeIterator)
            If iter.Count = 0 Then Return New String() {}
            Dim lst As New List(Of String)
            Do While iter.MoveNext()
                lst.Add(iter.Current.OuterXml)
            Loop
            Return lst.ToArray
        Catch ex As XPathException
            Throw ex
        Catch ex As System.Exception
            ' Every failure is passed on to the caller, so malformed XML and the check thrown
            ' above are told apart from no match.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Expects the XPath to match at most one node and returns that node's element children, one
    ''' per item; zero matches gives an empty array and two or more throw.
    ''' </summary>
    <Category("Query/XML"), Description("Extract all children of a single XML element string using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlChildren(ByVal xmldata As String, ByVal xpath As String) As String()
        Try
            Dim reader As New StringReader(xmldata)
            Dim doc As New XPathDocument(reader)
            Dim navigator As XPathNavigator = doc.CreateNavigator()
            Dim xpx As XPathExpression = CompileXPathWithNamespace(navigator, xpath)
            Dim result As Object = navigator.Evaluate(xpx)
            If xpx.ReturnType <> XPathResultType.NodeSet Then Throw New Exception("XPath must select an element nodes")
            Dim iter As XPathNodeIterator = CType(result, XPathNodeIterator)
            If iter.Count = 0 Then Return New String() {}
            If iter.Count > 1 Then Throw New Exception("XPath must select a single element node")
            iter.MoveNext()
            ' Only element children are taken; text, comments and processing instructions under
            ' the matched node are skipped, so <a>x<b/></a> yields just <b/>.
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            If iter.Count = 0 Then Return New String() {}
            Dim lst As New List(Of String)
            Do While iter.MoveNext()
                lst.Add(iter.Current.OuterXml)
            Loop

            Return lst.ToArray
        Catch ex As XPathException
            Throw ex
        Catch ex As System.Exception
            ' A malformed document, a non node-set XPath and a multiple match all reach the
            ' caller as errors.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Adds the fragment at the end of the first node the XPath selects and returns the whole
    ''' document as a string.
    ''' </summary>
    <Category("Query/XML"), Description("Append a fragment to XML string as child of a node using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlAppend(ByVal xmldata As String, ByVal xpath As String, ByVal xmlfragment As String) As String
        Try
            ' Caricamento documento
            Dim xmlDoc As New XmlDocument
            ' Keeping the original whitespace means the returned string differs from the input
            ' only where the node was changed.
            xmlDoc.PreserveWhitespace = True
            xmlDoc.LoadXml(xmldata)
            ' Prefixed names in the XPath are resolved through this manager; without one,
            ' SelectSingleNode rejects any prefix it cannot map.
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            ' Only the first match is used even when the XPath selects several nodes.
            Dim elementNode As XmlNode = xmlDoc.SelectSingleNode(xpath, [nameSpace])

            If elementNode Is Nothing Then
                Throw New Exception("xpath has not selected any entity: " + xpath)
            End If

            ' Reading InnerXml serializes the current children and setting it parses them again
            ' with the fragment added, so the fragment must be well formed in this element's
            ' context and the old child node objects are replaced by new ones.
            elementNode.InnerXml += xmlfragment

            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Puts the input under a new element named by element and returns the result indented.
    ''' </summary>
    <Category("Query/XML"), Description("Wrap xml as InnerXml of a new root element")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlWrap(ByVal xmldata As String, ByVal element As String) As String
        Try
            ' Input starting with <? carries a declaration or processing instruction, which cannot
            ' sit inside an element, so it is parsed as a document; other input is joined as text
            ' and may hold several top-level elements.
            If xmldata.StartsWith("<?") Then
                Dim xmlDoc As New XmlDocument
                xmlDoc.LoadXml(xmldata)
                Dim parent = xmlDoc.CreateElement(element)
                ' AppendChild moves the old root out of the document into the new element;
                ' RemoveAll then drops what is left at top level, such as the declaration, before
                ' the new element becomes the root.
                parent.AppendChild(xmlDoc.DocumentElement)
                xmlDoc.RemoveAll()
                xmlDoc.AppendChild(parent)
                Return XmlUtility.IndentXml(xmlDoc.InnerXml)
            Else
                ' No parsing happens here: with element 'List' and input '<a/><a/>' the text
                ' handed to IndentXml is '<List><a/><a/></List>'.
                Return XmlUtility.IndentXml("<" + element + ">" + xmldata + "</" + element + ">")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Swaps the first node the XPath selects for the first node read from the fragment.
    ''' </summary>
    <Category("Query/XML"), Description("Replace an xml node using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlReplace(ByVal xmldata As String, ByVal xpath As String, ByVal xmlfragment As String) As String
        Try
            ' Caricamento documento
            Dim xmlDoc As New XmlDocument
            xmlDoc.PreserveWhitespace = True

            xmlDoc.LoadXml(xmldata)
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            Dim elementNode As XmlNode = xmlDoc.SelectSingleNode(xpath, [nameSpace])
            If elementNode Is Nothing Then Throw New Exception("xpath has not selected any entity: " + xpath)
            Dim parentNode As XmlNode
            parentNode = elementNode.ParentNode
            ' An attribute's ParentNode is Nothing, so selecting an attribute ends here; the root
            ' element passes because its parent is the document.
            If parentNode Is Nothing Then Throw New Exception("Cannot remove elements without a parent node")
            Dim newNode As XmlNode
            Dim fragmentReader As XmlReader = XmlReader.Create(New StringReader(xmlfragment))
            ' ReadNode creates the node as owned by xmlDoc, which ReplaceChild requires; only the
            ' first node the reader yields, with its subtree, is read, and anything after it in
            ' the fragment is not inserted.
            newNode = xmlDoc.ReadNode(fragmentReader)
            parentNode.ReplaceChild(newNode, elementNode)

            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Replaces everything inside the first matched node with the parsed fragment; an empty
    ''' fragment just empties it, and the node's attributes are kept.
    ''' </summary>
    <Category("Query/XML"), Description("Replace children of xml node using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlReplaceChildren(ByVal xmldata As String, ByVal xpath As String, ByVal xmlfragment As String) As String
        Try
            ' Caricamento documento
            Dim xmlDoc As New XmlDocument
            xmlDoc.PreserveWhitespace = True

            xmlDoc.LoadXml(xmldata)
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            Dim elementNode As XmlNode = xmlDoc.SelectSingleNode(xpath, [nameSpace])
            If elementNode Is Nothing Then Throw New Exception("xpath has not selected any entity: " + xpath)

            elementNode.InnerXml = xmlfragment

            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Removes every node the XPath selects, elements and attributes alike, and throws when nothing
    ''' matches.
    ''' </summary>
    <Category("Query/XML"), Description("Remove a fragment from XML string using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlRemove(ByVal xmldata As String, ByVal xpath As String) As String
        Try
            ' Caricamento documento XML
            Dim xmlDoc As New XmlDocument
            xmlDoc.PreserveWhitespace = True
            xmlDoc.LoadXml(xmldata)
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            Dim elementNode As XmlNode
            Dim parentNode As XmlNode

            Dim nodeList As XmlNodeList = xmlDoc.SelectNodes(xpath, [nameSpace])
            If nodeList Is Nothing OrElse _
                nodeList.Count = 0 Then Throw New Exception("xpath has not selected any entity: " + xpath)
            ' The selection is copied before any removal so that detaching nodes cannot disturb
            ' the enumeration of the XPath result.
            Dim nodes As New List(Of XmlNode)
            For Each selectedNode As XmlNode In nodeList
                nodes.Add(selectedNode)
            Next
            For Each elementNode In nodes
                ' Attributes have no parent node, so they are removed through their owning element
                ' instead.
                If elementNode.NodeType = XmlNodeType.Attribute Then
                    DirectCast(elementNode, XmlAttribute).OwnerElement.RemoveAttributeNode(DirectCast(elementNode, XmlAttribute))
                Else
                    parentNode = elementNode.ParentNode
                    ' A node with no parent, such as the document itself selected by '/', cannot
                    ' be removed, and the whole call then ends in an exception with no document
                    ' returned.
                    If parentNode Is Nothing Then
                        Throw New Exception("Cannot remove elements without a parent node")
                    End If
                    parentNode.RemoveChild(elementNode)
                End If
            Next
            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Empties the first matched node and returns the changed document.
    ''' </summary>
    <Category("Query/XML"), Description("Remove the content of an xml node using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlRemoveChildren(ByVal xmldata As String, ByVal xpath As String) As String
        Try
            ' Caricamento documento
            Dim xmlDoc As New XmlDocument
            xmlDoc.PreserveWhitespace = True

            xmlDoc.LoadXml(xmldata)
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            Dim elementNode As XmlNode = xmlDoc.SelectSingleNode(xpath, [nameSpace])
            If elementNode Is Nothing Then Throw New Exception("xpath has not selected any entity: " + xpath)

            ' On an element, RemoveAll clears its attributes as well as its children, so <a
            ' id='1'>x</a> loses both the id and the x.
            elementNode.RemoveAll()

            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds one element named ElementName, with attributes taken either from a structure (one per
    ''' field) or from a string such as 'color=red&amp;size=2', and returns it indented.
    ''' </summary>
    <Category("Query/XML"), Description("Create an element node as XML string assigning all attributes taken from a structured variable or urlencoded string")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlCreateElement(ByVal ElementName As String, _
                                        ByVal Attributes As FMValue, _
                                        ByVal InnerText As String) As String
        Try
            Dim useStruct As Boolean

            ' Testing data
            If Attributes Is Nothing Then Throw New Exception("attribute value is nothing")
            ' A base value is accepted only if it is a string; a list, or any other base type,
            ' throws before any XML is built.
            Select Case Attributes.SubType
                Case E_SUBTYPE.STRUCT
                    useStruct = True
                Case E_SUBTYPE.BASE
                    If Not Attributes.IsBaseType(E_BASETYPE.STR) Then
                        Throw New Exception("only structured values or simple url-ecnoded strings are permitted for attribute source")
                    End If
                    useStruct = False
                Case E_SUBTYPE.LIST
                    Throw New Exception("only structured values or simple url-ecnoded strings are permitted for attribute source")
            End Select

            ' Creazione documento
            Dim xmlDox As New XmlDocument
            Dim node As XmlNode
            node = xmlDox.CreateElement(ElementName)

            ' Check for attributes
            Dim attrName As String = ""
            Dim attrTextValue As String = ""
            If useStruct Then
                ' Each field becomes an attribute whose value is the field value's ToString text.
                For Each attrName In Attributes.Structure.AllFieldNames ' indexing attr names
                    attrTextValue = Attributes.Structure.FieldValue(attrName).ToString
                    Dim attr As XmlAttribute = xmlDox.CreateAttribute(attrName)
                    attr.Value = attrTextValue
                    node.Attributes.Append(attr)
                Next
            Else
                ' Pairs are split on & and then on =; empty segments, as from a trailing & or
                ' '&&', are skipped, and a segment without = throws.
                For Each attrNameVal As String In Attributes.Base.GetStr().Split("&"c)
                    If attrNameVal = "" Then Continue For
                    If IsTagInString(attrNameVal, "=") Then
                        ' The name is the text before the first =, the value the text after it up
                        ' to any next =; values are used as written, without decoding.
                        attrName = attrNameVal.Split("="c)(0)
                        attrTextValue = attrNameVal.Split("="c)(1)
                        Dim attr As XmlAttribute = xmlDox.CreateAttribute(attrName)
                        attr.Value = attrTextValue
                        ' Appending a name already present replaces the earlier attribute, so
                        ' 'a=1&a=2' gives a='2'.
                        node.Attributes.Append(attr)
                    Else
                        Throw New Exception("String attributes must be in url-encoded format 'Attr1=Val1&...&AttrN=ValN'")
                    End If
                Next
            End If
            ' The inner text is parsed as markup through InnerXml, so it may carry child elements
            ' and must be well formed; a < in it is read as a tag, not escaped.
            If InnerText <> "" Then node.InnerXml += InnerText
            xmlDox.AppendChild(node)

            ' Returning string
            Return XmlUtility.IndentXml(xmlDox.InnerXml)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Turns a structure into an element with one child per non-empty field, or a list of
    ''' structures into a wrapper element with one child per item, recursing for nested structures
    ''' and lists.
    ''' </summary>
    <Category("Query/XML"), Description("Create an element node as XML string assigning a structure or a list of structures as subelements. Avail.Options: none yet")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlCreateElementByStruct(ByVal Data As FMValue, _
                                        ByVal ElementName As String, _
                                        ByVal SubitemName As String, _
                                        ByVal Options As String) As String
        Try
            ' String.Replace ignores Option Compare Text and removes each case-sensitive 'Type',
            ' so a type named OrderType gives the element name Order.
            If ElementName = "" Then ElementName = Data.TypeNameAsString.Replace("Type", "")
            ' Managing list case
            Dim result As String
            ' List branch: each item is rendered with SubitemName as its element name (defaulting
            ' to the item type name minus 'Type'), the results are joined and XmlWrap puts them
            ' under ElementName.
            If Data.SubType = E_SUBTYPE.LIST Then
                result = ""
                If SubitemName = "" Then SubitemName = Data.List.ItemListTypeName.Replace("Type", "")
                For Each xData As FMValue In Data.List.AllValues
                    ' SubitemName is passed as empty for the item's own call, so lists nested
                    ' inside an item pick their own default names.
                    result += XmlCreateElementByStruct(xData, SubitemName, "", Options)
                Next
                result = XmlWrap(result, ElementName)

                Return result
            Else
                If Data.SubType <> E_SUBTYPE.STRUCT Then Throw New Exception("only structured or list of structured values are permitted for data source")
            End If

            ' Creazione documento
            Dim doc As New XmlDocument
            Dim mainElement As XmlElement
            mainElement = doc.CreateElement(ElementName)
            Dim fieldName As String = ""
            Dim fieldValueStr As String = ""

            For Each fieldName In Data.Structure.AllFieldNames ' indexing field names
                Dim fieldValue As FMValue = Data.Structure.FieldValue(fieldName)
                ' Missing and empty fields produce no element at all rather than an empty one.
                If fieldValue Is Nothing Then Continue For
                If fieldValue.IsEmpty Then Continue For
                Dim fieldElement As XmlElement = doc.CreateElement(fieldName)
                Select Case fieldValue.SubType
                    Case E_SUBTYPE.LIST
                        ' With no names given, the nested list is wrapped in an element named
                        ' after its own type, so the field element holds that wrapper, which holds
                        ' the items.
                        fieldValueStr = XmlCreateElementByStruct(fieldValue, "", "", Options)
                        fieldElement.InnerXml = fieldValueStr
                    Case E_SUBTYPE.STRUCT
                        fieldValueStr = XmlCreateElementByStruct(fieldValue, fieldName, "", Options)
                        ' The nested structure is rendered under the field's name and XmlFragment
                        ' then takes only its children, so the field element is not nested twice;
                        ' for a field Address, the rendered <Address>…</Address> adds just its
                        ' inner elements.
                        fieldElement.InnerXml = XmlFragment(fieldValueStr, "//" + fieldName + "/*")
                    Case Else
                        fieldValueStr = fieldValue.ValueAsString
                        ' A date equal to Date.MinValue is written as an empty element instead of
                        ' as its text.
                        If fieldValue.IsDateType AndAlso Not fieldValue.IsEmpty AndAlso _
                            fieldValue.Base.GetDate = Date.MinValue Then
                            fieldValueStr = ""
                        End If
                        If fieldValueStr = "" Then
                            ' IsEmpty = True serializes the element as a short tag such as <Name
                            ' />.
                            fieldElement.IsEmpty = True
                        Else
                            fieldElement.InnerText = fieldValueStr
                        End If
                End Select
                mainElement.AppendChild(fieldElement)
            Next
            doc.AppendChild(mainElement)
            Return XmlUtility.IndentXml(doc.InnerXml)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes value into the first node the XPath selects and returns the changed document.
    ''' </summary>
    <Category("Query/XML"), Description("Change a value or attribute into an xml node using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlSet(ByVal xmldata As String, ByVal xpath As String, ByVal value As String) As String
        Try
            ' Caricamento documento
            Dim xmlDoc As New XmlDocument
            xmlDoc.PreserveWhitespace = True

            xmlDoc.LoadXml(xmldata)
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            Dim elementNode As XmlNode
            elementNode = xmlDoc.SelectSingleNode(xpath, [nameSpace])
            If elementNode Is Nothing Then Throw New Exception("xpath has not selected any entity: " + xpath)

            Select Case elementNode.NodeType
                Case XmlNodeType.Element
                    ' Setting InnerText drops any child elements and leaves a single text node,
                    ' with markup characters in value escaped rather than parsed.
                    elementNode.InnerText = value
                Case XmlNodeType.Attribute
                    ' An attribute just takes the new value; text, comment and other node kinds
                    ' throw below.
                    elementNode.Value = value
                Case Else
                    Throw New Exception("xpath must select a single element or attribute")
            End Select

            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets or adds an attribute on the first element the XPath selects.
    ''' </summary>
    <Category("Query/XML"), Description("Add an attribute into an xml node using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlAddAttribute(ByVal xmldata As String, ByVal xpath As String, ByVal attribute As String, ByVal value As String) As String
        Try
            ' Caricamento documento
            Dim xmlDoc As New XmlDocument
            xmlDoc.PreserveWhitespace = True

            xmlDoc.LoadXml(xmldata)
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            Dim elementNode As XmlNode
            elementNode = xmlDoc.SelectSingleNode(xpath, [nameSpace])
            If elementNode Is Nothing Then Throw New Exception("xpath has not selected any entity: " + xpath)

            Select Case elementNode.NodeType
                ' An element falls through to the attribute handling below; every other node kind
                ' throws.
                Case XmlNodeType.Element
                Case XmlNodeType.Attribute
                    Throw New Exception("xpath must select an entity, not an attribute")
                Case Else
                    Throw New Exception("xpath must select a single element")
            End Select

            Dim attributeNode As XmlNode
            ' Looked up by qualified name: an existing attribute is updated in place, otherwise a
            ' new one is appended after those already present.
            attributeNode = elementNode.Attributes.GetNamedItem(attribute)

            If attributeNode Is Nothing Then
                xmlDoc.CreateAttribute(attribute)
                Dim attributeObj As XmlAttribute = xmlDoc.CreateAttribute(attribute)
                attributeObj.Value = value
                elementNode.Attributes.Append(attributeObj)
            Else
                DirectCast(attributeNode, XmlAttribute).Value = value
            End If

            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' True when the XPath selects at least one node; malformed XML or an invalid XPath throws
    ''' instead of returning False.
    ''' </summary>
    <Category("Query/XML"), Description("Return if xml have a selectable node using an XPath expression (see http://www.w3schools.com/xpath/)")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlHasNode(ByVal xmldata As String, ByVal xpath As String) As Boolean
        Try
            ' Caricamento documento
            Dim xmlDoc As New XmlDocument
            ' Whitespace is not preserved here because the document is never serialized back.
            xmlDoc.LoadXml(xmldata)
            Dim [nameSpace] As XmlNamespaceManager = GenerateNameSpaceManager(xmlDoc, xpath)

            Dim elementNode As XmlNode = xmlDoc.SelectSingleNode(xpath, [nameSpace])
            If elementNode Is Nothing Then Return False
            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Checks only that the text parses as XML; no schema is applied. Returns an empty string on
    ''' success and the parser's message otherwise, so empty input returns a message too.
    ''' </summary>
    <Category("Query/XML"), Description("Validate an xml string, return an error message is xml is not well formed")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlValidate(ByVal xmldata As String) As String
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xmldata)
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Either indents XML, when xsltdata is INDENT, or runs the stylesheet text in xsltdata against
    ''' XML taken from a string or a file, and returns the indented result.
    ''' </summary>
    <Category("Query/XML"), Description("Apply an XLST transformation to xml data, xmldata can be xml string or file, xsltdata can be xslt string or 'INDENT' keyword, options: (TAB) indent using tab")> _
    <LicenseLevelAttribute(3)> _
    Public Shared Function XmlApplyXslt(ByVal xmldata As String, _
                                        ByVal xsltdata As String, _
                                        ByVal options As String, _
                                        ByVal env As FMRuntimeEnv) As String
        ' Loading XML files
        Dim xmlDox As XPathDocument = Nothing
        Dim input As StringReader = Nothing
        Dim xReader As XmlReader = Nothing
        ' The INDENT test uses = under Option Compare Text, so 'indent' in any case matches as
        ' well.
        Try
            ' Indent test
10:             If xsltdata = "INDENT" Then
                ' In INDENT mode a full path is passed to ResolveFile, loaded as a file and
                ' indented with options; any other text is indented directly, without options.
                If VBNetUtility.IsFullPathName(xmldata) Then
                    ResolveFile(xmldata, env)
                    Dim xmllDoc As New XmlDocument
20:                     xmllDoc.Load(xmldata)
30:                     Return XmlUtility.IndentXml(xmllDoc.InnerXml, options)
                End If
40:                 Return XmlUtility.IndentXml(xmldata)
            End If

            ' Loading Files 
            If VBNetUtility.IsFullPathName(xmldata) Then
                ' from file
100:                xReader = XmlReader.Create(xmldata)
110:                xmlDox = New XPathDocument(xReader)
            Else
                ' from variable
120:                input = New StringReader(xmldata)
130:                xmlDox = New XPathDocument(input)
            End If
            ' Create transform and results objects.
            Dim output As New StringWriter
            ' The transform writes into this writer, which fills the StringWriter that is read
            ' back after Transform.
            Dim results As XmlTextWriter = New XmlTextWriter(output)
            ' The stylesheet is read from the xsltdata string itself, not from a file, in the
            ' Using blocks below.
            Dim xsltransform As New XslCompiledTransform

            ' Load stylesheet. 
140:            Using ReadXsut As New StringReader(xsltdata)
150:                Using xReaderXslt As XmlReader = XmlReader.Create(ReadXsut)
160:                    xsltransform.Load(xReaderXslt)
                End Using
            End Using

            ' Perform transformation.
200:            xsltransform.Transform(xmlDox, results)
210:            Return XmlUtility.IndentXml(output.ToString, options)
        Catch ex As XPathException
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' The Finally block closes whichever input reader was opened, on success and on
            ' failure alike; on any path at most one of the two is set.
            If input IsNot Nothing Then
                input.Close()
                input = Nothing
            End If
            If xReader IsNot Nothing Then
                xReader.Close()
                xReader = Nothing
            End If
        End Try
    End Function


#End Region

End Class
