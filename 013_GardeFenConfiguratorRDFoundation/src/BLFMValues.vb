' Converts configurator values (FMValue, named through SFMNamedValue) to and from XML elements,
' and to and from a flat JSON object text. Writing goes through CreateNodeNamedValue, which
' recurses through structures and lists and tags each element with a TypeRD attribute. Structure
' and list elements also get a subtype attribute. GetFMValueFromNode reverses this. It uses the
' subtype attribute, or, when that is absent, whether the element has child elements, and it can
' resolve the TypeRD name through a semantic environment. On the JSON side, FromJSONHash builds
' either a list of key/value structures or a list of two-item lists, and ToJSONHash turns those
' same two shapes back into object text. Most failures are passed to VBNetUtility.ErrHandlerRaise
' rather than thrown, while FromJSONHash rethrows them wrapped.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Text
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate

Public Class BLFMValues

  ''' <summary>
  ''' Builds one XML element for a named value, recursing into structure fields and list items so
  ''' the whole value tree becomes one subtree created in oXmlDOM but not attached to it. The
  ''' element name is the value name passed through XmlConvert.EncodeName, so names that are not
  ''' valid XML names still produce an element, and the reader decodes them back. listItemName, when
  ''' non-empty, renames the items of this list only; nested calls omit it, so deeper lists name
  ''' their items after their ItemListTypeName. OnlyBaseType is passed down to every level.
  ''' </summary>
  Public Shared Function CreateNodeNamedValue(ByVal oXmlDOM As Xml.XmlDocument, ByVal namedValue As SFMNamedValue, Optional ByVal listItemName As String = "", Optional ByVal OnlyBaseType As Boolean = False) As System.Xml.XmlElement
    Dim _Position As Int32
    Try 
      ' A named value with no value is rejected before anything is written, so the error names the
      ' parameter that lacks it.
      If ( namedValue.Value Is Nothing ) Then Throw New Exception( "Missing named value for parameter: "& namedValue.Name )

      ' A variant is replaced by the value it currently holds, keeping the same name, so the
      ' subtype switch below sees the concrete value rather than the variant wrapper.
      If namedValue.Value.IsVariant Then 
        _Position = 50
        namedValue = New SFMNamedValue( namedValue.Name, namedValue.Value.Base.GetVariant())
      End If

      _Position = 100
      ' The subtype description is written only on structure and list elements. Base elements
      ' carry none, and the reader treats a missing attribute as base unless child elements are
      ' present.
      Dim bSubType As String = Support.GetDescriptionFromEnum(namedValue.Value.SubType)
        Dim itemNode As System.Xml.XmlElement = Nothing
        _Position = 150
        Select Case namedValue.Value.SubType
        Case TypeRD.E_SUBTYPE.Base
          _Position = 160
          itemNode = oXmlDOM.CreateElement(Xml.XmlConvert.EncodeName(namedValue.Name))
          itemNode.InnerText = namedValue.Value.Base.GetStrXml()
            _Position = 170

          ' Setting IsEmpty makes the element serialize as a self-closing tag with no text. No
          ' IsEmpty attribute is written, so on reading the value is recognised as empty from its
          ' blank inner text.
          If ( namedValue.Value.Base.IsEmpty ) Then
            itemNode.IsEmpty = True
          Else
            If ( namedValue.Value.Base.BaseType = TypeRD.E_BASETYPE.String) Then
              _Position = 180
              ' Only non-empty strings get xml:space="preserve", which asks XML processors to keep
              ' the text's whitespace as written, for example a value made of two spaces.
              If ( itemNode.InnerText.Length > 0 ) Then 
                itemNode.SetAttribute( "xml:space", "preserve")
              End If
            End If
          End If

            ' With OnlyBaseType, TypeRD holds only the base type's description instead of the full
            ' type name, and the reader then uses that description as the type name.
            If OnlyBaseType Then
              _Position = 200
              itemNode.SetAttribute("TypeRD", Support.GetDescriptionFromEnum(namedValue.Value.Base.BaseType))
            Else
                _Position = 210
                itemNode.SetAttribute("TypeRD", namedValue.Value.TypeName)
            End If
            _Position = 300
          Case TypeRD.E_SUBTYPE.Structure
            itemNode = oXmlDOM.CreateElement(Xml.XmlConvert.EncodeName(namedValue.Name))
            itemNode.SetAttribute(DM.TYPE.SUBTYPE, bSubType)
            itemNode.SetAttribute("TypeRD", namedValue.Value.TypeName)

            _Position = 320
          ' Each field becomes a child element named after the field, in AllFieldNames order; the
          ' reader rebuilds the structure from child elements in document order.
          For Each fieldName As String In namedValue.Value.Structure.AllFieldNames
            _Position = 330
            Dim fieldvalue As FMValue = namedValue.Value.Structure(fieldName)
            _Position = 340  
            Dim fieldNode As System.Xml.XmlElement = CreateNodeNamedValue(oXmlDOM, New SFMNamedValue(fieldName, fieldvalue), , OnlyBaseType)
            _Position = 350  
            itemNode.AppendChild(fieldNode)
          Next
            _Position = 400
          Case TypeRD.E_SUBTYPE.List
            itemNode = oXmlDOM.CreateElement(Xml.XmlConvert.EncodeName(namedValue.Name))
            itemNode.SetAttribute(DM.TYPE.SUBTYPE, bSubType)
            itemNode.SetAttribute("TypeRD", namedValue.Value.TypeName)
            itemNode.SetAttribute("ItemListTypeName", namedValue.Value.List.ItemListTypeName)

            Dim arrOfList As ArrayList = New ArrayList()
            _Position = 420
            ' Each item becomes a child element with a pos attribute holding its zero-based index,
            ' e.g. pos="0", pos="1". The reader ignores both pos and the item element names and
            ' keeps document order instead.
            For intPos As Int32 = 0 To namedValue.Value.List.Count - 1
              _Position = 430  
              Dim itemValue As FMValue = namedValue.Value.List.Item( intPos)
              Dim ItemListName As String
              If listItemName <> "" Then
                ItemListName = listItemName
              Else
                ItemListName = namedValue.Value.List.ItemListTypeName
              End If
              _Position = 440  
              Dim itemListNode As System.Xml.XmlElement = CreateNodeNamedValue(oXmlDOM, New SFMNamedValue(ItemListName, itemValue), , OnlyBaseType)
              itemListNode.SetAttribute("pos", intPos.ToString())
              _Position = 450  
              itemNode.AppendChild(itemListNode)
            Next
          ' Any other subtype stops the build; the exception goes to the handler below and the
          ' function returns Nothing.
          Case Else
            Throw New Exception("Unknown subtype detected: " & namedValue.Value.SubType.ToString())
        End Select

        Return itemNode

    Catch ex As Exception
      Call VBNetUtility.ErrHandlerRaise(ex, "")
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Rebuilds an FMValue from an element in the form CreateNodeNamedValue writes, recursing through
  ''' child elements. Returns Nothing for a null node or after a handled failure. semEnv may be
  ''' Nothing, in which case base values are typed from the TypeRD name alone.
  ''' </summary>
  Private Shared Function GetFMValueFromNode(ByVal semEnv As FMSemanticEnv, xmlNode As Xml.XmlNode) As FMValue
    Try
      If xmlNode Is Nothing Then Return Nothing
      Dim tmpAttribute As System.Xml.XmlAttribute
      Dim valueSubType as TypeRD.E_SUBTYPE
      Dim _Position As Int32 

      _Position = 100
      ' The attribute holds the enum description written by CreateNodeNamedValue and is turned
      ' back into the enum with GetEnumFromDescription.
      tmpAttribute = xmlNode.Attributes(DM.TYPE.SUBTYPE)
      If ( tmpAttribute IsNot Nothing) Then
        valueSubType = Support.GetEnumFromDescription(valueSubType.GetType,tmpAttribute.Value)
      Else
          _Position = 110
        'For backward compatibility
        valueSubType = TypeRD.E_SUBTYPE.Base
        ' Without the attribute, any child element means a structure, and otherwise the value is
        ' base. Lists written by CreateNodeNamedValue always carry the attribute, so they never
        ' reach this fallback.
        For Each xmlChildNode As Xml.XmlNode In xmlNode.ChildNodes
          If ( xmlChildNode.NodeType = Xml.XmlNodeType.Element ) Then
            _Position = 120
            valueSubType = TypeRD.E_SUBTYPE.Structure
            Exit For
          End If
        Next
      End If

      _Position = 170
      tmpAttribute = xmlNode.Attributes("TypeRD")

      _Position = 180
      Dim valueType As String  
      ' A missing TypeRD attribute leaves the type name empty, and that empty name is passed on to
      ' the lookup and constructors.
      If ( tmpAttribute IsNot Nothing ) Then
        valueType = tmpAttribute.Value
      Else
        valueType = ""
      End If
      
      Select Case valueSubType
      Case TypeRD.E_SUBTYPE.Base
        tmpAttribute = xmlNode.Attributes("IsEmpty")

        _Position = 190
        _Position = 200
        Dim empty As Boolean
        ' An explicit IsEmpty attribute wins. Otherwise empty inner text marks the value empty,
        ' which matches the self-closing tags written for empty base values; text such as "0" is
        ' not empty here.
        If tmpAttribute IsNot Nothing Then
          empty = VBNetUtility.CSafeBool(tmpAttribute.Value)
        Else
          empty = false
          If ( xmlNode.InnerText = "" ) Then
            empty = true
          End If 
        End If 
        
        Dim semType As FMType = Nothing
        _Position = 210
        ' When the semantic environment knows the type name, its base type drives the parse of the
        ' text; otherwise the name and text go to NewBaseValueFromNamedType.
        If Not semEnv Is Nothing Then
          semType = semEnv.LookupType(valueType)
        End If

        Dim baseValue As FMValue
        If semType Is Nothing Then
          _Position = 220
          baseValue = FMValue.NewBaseValueFromNamedType(valueType, xmlNode.InnerText)
        Else
          _Position = 230
          baseValue = New FMValue(valueType, xmlNode.InnerText, semType.baseType, True)
        End If
        ' SetIsEmpty is called only for empty values, so a non-empty value keeps whatever
        ' emptiness its constructor gave it.
        If ( empty ) Then
          baseValue.Base.SetIsEmpty(empty)
        End If

        Return baseValue

      Case TypeRD.E_SUBTYPE.Structure
        Dim fieldNames As New List(Of String)
        Dim fieldvalues As New List(Of FMValue)

        ' Every child except whitespace nodes becomes a field, with its XML name decoded back to
        ' the field name. fieldNames and fieldvalues stay index-aligned for the FMValue
        ' constructor.
        For Each node As Xml.XmlNode In xmlNode.ChildNodes
          If (node.NodeType = Xml.XmlNodeType.Whitespace) Then
            ' Skip, it comes with applyXml
          Else
            _Position = 250
            fieldNames.Add(Xml.XmlConvert.DecodeName(node.Name))
            _Position = 260
            fieldvalues.Add(BLFMValues.GetFMValueFromNode(semEnv, node))
          End If
        Next

        _Position = 300
        Dim structValue As New FMValue(valueType, fieldNames, fieldvalues)
        Return structValue

      Case TypeRD.E_SUBTYPE.List
        _Position = 400
        ' Lists require ItemListTypeName; without it the read fails instead of guessing the item
        ' type.
        tmpAttribute = xmlNode.Attributes("ItemListTypeName")
        Dim itemListTypeName As String
        If ( tmpAttribute IsNot Nothing) Then
          itemListTypeName = tmpAttribute.Value
        Else
          _Position = 500
          Throw New Exception("BLFMValues.GetFMValueFromNode: itemListTypeName is empty")
        End If

        _Position = 600
        Dim listValue As FMValue = FMValue.EmptyListValue(valueType, itemListTypeName)

        'Gets the children of the node containing the list
        _Position = 620
        ' Items are appended in document order and the pos attribute is not consulted, so
        ' reordered elements change the item order.
        For Each listNode As Xml.XmlNode In xmlNode.ChildNodes
          If (listNode.NodeType = Xml.XmlNodeType.Whitespace) Then
            ' Skip, it comes with applyXml
          Else
            Dim listItemValue As FMValue = GetFMValueFromNode(semEnv, listNode)
            listValue.List.Add(listItemValue)
          End If
        Next
        Return listValue
    End Select

 Catch ex As Exception
      Call VBNetUtility.ErrHandlerRaise( ex, "")
    End Try

    ' Reached after a handled failure, or for a subtype outside the three cases above.
    Return Nothing
  End Function 

  ''' <summary>
  ''' Turns an array of named values into unattached elements of dom, one per value in array order.
  ''' An XmlException reaching this level is reported through result and Nothing is returned; result
  ''' is assigned only on that path.
  ''' </summary>
  Public Shared Function NamedValuesToXML(ByVal namedValues As SFMNamedValue(), ByVal dom As Xml.XmlDocument, ByRef result As RDAppContext.ResultItem) As Xml.XmlNode()
Dim _Position As Int32
    Try
      Dim listXmlNode As New Collections.ArrayList()

      _Position = 100
      For Each namedValue As SFMNamedValue In namedValues

        _Position = 140
        Dim itemNode As System.Xml.XmlElement = CreateNodeNamedValue(dom, namedValue)
        _Position = 160
        listXmlNode.Add(itemNode)
      Next
      _Position = 200
      ' ToArray with the element type yields a real XmlNode array that DirectCast accepts. A plain
      ' ToArray returns Object(), and this cast would then fail.
      Return DirectCast(listXmlNode.ToArray(GetType(Xml.XmlNode)), Xml.XmlNode())
    Catch ex As Xml.XmlException 
      result = RDAppContext.ResultItem.Fail( ex.Message )
    Catch ex As System.Exception 
      Call VBNetUtility.ErrHandlerRaise( ex, "")
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' Works like the array overload but takes a dictionary. Element names come from each
  ''' SFMNamedValue's Name, not from the dictionary key, and order follows the dictionary's Values
  ''' enumeration.
  ''' </summary>
  Public Shared Function NamedValuesToXML(ByVal namedValues As Generic.Dictionary(Of String, SFMNamedValue), ByVal dom As Xml.XmlDocument, ByRef result As RDAppContext.ResultItem) As Generic.List(Of Xml.XmlNode)   
    dim Position As Int32 
    Try
      Dim listItemNode As New Generic.List(Of Xml.XmlNode)()

      Position = 100
      For Each namedValue As SFMNamedValue In namedValues.Values

        Position = 140
        Dim itemNode As System.Xml.XmlElement = CreateNodeNamedValue(dom, namedValue)
        Position = 160
        listItemNode.Add(itemNode)
      Next
      Position = 200
      Return listItemNode
    Catch ex As Xml.XmlException 
      result = RDAppContext.ResultItem.Fail( ex.Message )
    Catch ex As System.Exception 
      Call VBNetUtility.ErrHandlerRaise( ex, "")
    End Try
    Return Nothing
  End Function


  ''' <summary>
  ''' Rebuilds one named value from an element, decoding the element name into the value name.
  ''' namedValue is left unchanged when xmlNode is Nothing.
  ''' </summary>
  Public Shared Sub GetSFMNamedValueFromNode(ByVal semEnv as FMSemanticEnv, xmlNode as System.Xml.XmlNode, ByRef namedValue as SFMNamedValue)
  Dim _Position As Int32 
    Try
    _Position = 100 
      If xmlNode Is Nothing Then Return

    _Position = 110 
      namedValue = New SFMNamedValue( Xml.XmlConvert.DecodeName( xmlNode.Name), GetFMValueFromNode(semEnv, xmlNode))

      Catch ex As System.Exception 
      Call VBNetUtility.ErrHandlerRaise( ex, "")
    End Try
  End Sub

  ''' <summary>
  ''' Reads a UTF-8 JSON file holding one object whose values deserialize to strings, e.g.
  ''' {"a":"x","b":"y"} gives two entries. The Finally block closes both readers whether or not
  ''' deserialization succeeds, and on failure result stays Nothing.
  ''' </summary>
  Public Shared Function GetDictionaryFromJSONFile( filename as String) as Collections.Generic.Dictionary(Of String, String)
    Dim reader As System.IO.StreamReader = Nothing
    Dim jReader As JsonTextReader = Nothing
    Dim result as Generic.Dictionary(Of String, String) = Nothing
    Dim Position As Int32 
    Try
      Position = 30
      reader = New System.IO.StreamReader( filename, Encoding.UTF8)
      Position = 40
      jReader = New JsonTextReader(reader)
      Dim jserializer = New Newtonsoft.Json.JsonSerializer()
      jserializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
      Position = 50
      result = jserializer.Deserialize(Of Generic.Dictionary(Of String, String))(jReader)
    Catch ex As Exception
      Call VBNetUtility.ErrHandlerRaise( ex, "")
    Finally
      If jReader IsNot Nothing Then
       jReader.Close()
      End If 
      If reader IsNot Nothing Then
       reader.Close()
      End If 
    End Try

    Return result
  End Function

#Region "JSON FORMAT"

  ''' <summary>
  ''' Writes a list value as JSON-like object text of string keys and values; a non-list value gives
  ''' an empty builder. Two list shapes are accepted: a string[] list of rows, using each row's
  ''' first two items, and a list of structures with key and value fields. These are the shapes
  ''' MatrixFromJSON and KeyValueStructFromJSON build.
  ''' </summary>
  Public Shared Function ToJSONHash( Value as FMValue) as StringBuilder
    Dim stringBuilder As New StringBuilder()

    Select Case Value.SubType 
      Case TypeRD.E_SUBTYPE.List
        stringBuilder.Append("{")
        Select Case Value.List.ItemListTypeName  
          Case "string[]"
            For Each itemList As FMValue in Value.List.AllValues
              ' Rows with fewer than two items are skipped and items after the second are ignored.
              ' JsonConvert.ToString quotes and escapes each string.
              If ( itemList.List.Count > 1 ) Then
                  Dim itemKey = itemList.List(0).Base.GetStr()
                  Dim itemValue = itemList.List(1).Base.GetStr()
                  stringBuilder.Append( JsonConvert.ToString(itemKey) & " : " & JsonConvert.ToString(itemValue) &
                                        " , " )
              End If 
            Next  
          Case Else
            If Value.List.IsListOfStructures Then
              Dim fields = Value.List.GetItemStructureFields
              ' Structures lacking either a key or a value field produce no pairs, which leaves an
              ' empty object.
              If Array.IndexOf( fields, "key") <> -1 AndAlso
                 Array.IndexOf( fields, "value") <> -1 Then
                For Each itemStruct as FMValue in Value.List.AllValues
                    Dim itemKey = itemStruct.Structure("key").Base.GetStr()
                    Dim itemValue = itemStruct.Structure("value").Base.GetStr()
                    stringBuilder.Append( JsonConvert.ToString(itemKey) & " : " & JsonConvert.ToString(itemValue) &
                                          " , " )
                Next 
              End If 
            End If 
        End Select
        ' Each pair ends with " , ", so the last three characters are cut once a pair was written.
        ' Example: pairs a=1 and b=2 give {"a" : "1" , "b" : "2" }. An empty list leaves just "{"
        ' (length 1), which becomes "{ }".
        If ( stringBuilder.Length > 3 ) Then 
          stringBuilder.Remove( stringBuilder.Length - 3, 3)
        End If
        stringBuilder.Append(" }")
      Case Else
    End Select

    Return stringBuilder
  End Function

  ''' <summary>
  ''' Parses a JSON object text into a list value according to mode. A mode containing (KEYVALUE)
  ''' gives key/value structures; otherwise one containing (MATRIX) gives two-item lists. KEYVALUE
  ''' is checked first, so it wins when both tags appear. Null or empty text returns an empty string
  ''' value instead of a list.
  ''' </summary>
  Public Shared Function FromJSONHash( Value as String, mode as string) as FMvalue
  Dim Result as FMValue 
  Dim reader As StringReader = Nothing
  Dim jReader As JsonTextReader = Nothing
  Dim Position As Int32 
    If String.IsNullOrEmpty(Value) Then
      Return FMValue.NewString("")
     End If

    Result = Nothing
    Try
      Try
        Position = 10
        reader = new StringReader(Value)
        Position = 20
        jReader = New JsonTextReader(reader)
      Catch ex As System.Exception 
        Throw New Exception("Cannot read value.")
      End Try

      ' The first token must open an object, so arrays or scalars at the top level are rejected;
      ' the helpers continue reading from that StartObject token.
      jReader.Read()
      if ( jReader.TokenType = JsonToken.StartObject ) Then
        If VBNetUtility.IsTagInString( mode, "(KEYVALUE)") Then
          Position = 30
          Result = KeyValueStructFromJSON( jReader)
        ElseIf VBNetUtility.IsTagInString( mode, "(MATRIX)") Then
          Position = 40
          Result = MatrixFromJSON( jReader)
        Else
          Throw New Exception("Unknown mode: "& mode)
        End If
      Else
        Throw new Exception("The JSON does not contains an object definition (ex: {...}).")
      End If
    Catch ex As System.Exception
      ' Every failure, including the mode and shape checks above, is rethrown with the "Cannot
      ' read value" prefix, so callers get one exception carrying the inner message.
      Throw New Exception("Cannot read value: "& ex.Message)
    Finally
      If jReader IsNot Nothing Then
        jReader.Close()
      End If 
      If reader IsNot Nothing Then
        reader.Close()
    End IF
    End Try

    Return Result
 End Function

  ''' <summary>
  ''' Reads array elements until the matching EndArray; the reader must be positioned on the
  ''' StartArray token. The first element fixes the list's type names: [1, 2] gives integer[] of
  ''' integer, ["a", 1] a string[] list that still receives the integer, and [] an empty string[]
  ''' list. Nested arrays and objects recurse with both levels raised by one, and each nested call
  ''' consumes its own closing token, so this loop stops only at its own EndArray.
  ''' </summary>
  Private Shared Function ListFromJSON( jReader as JsonTextReader, listLevel as Int32, structLevel as Int32) as FMValue
    Dim result as FMValue = Nothing
    Dim listCount as Int32 = 0
    Dim Position As Int32  
    Try
      Position = 10
      While jReader.Read()
        Position = 20
        if (jReader.TokenType = JsonToken.EndArray) Then
          Position = 25  
          If ( result Is Nothing ) Then
            result = FMValue.EmptyListValue("string[]", "string")
          End If
          Exit While
        End If

        Dim value As FMValue = Nothing
        Position = 30
        Select Case jReader.TokenType
          Case JsonToken.[StartArray]
            If ( result Is Nothing ) Then 
              result = FMValue.EmptyListValue("tmpList", "tmpSubList")
            End If 
            Position = 40 
            value = ListFromJSON( jReader, listLevel + 1, structLevel + 1)
          Case JsonToken.[StartObject]
            If ( result Is Nothing ) Then 
              result = FMValue.EmptyListValue("tmpList", "tmpStruct")
            End If 
            Position = 50 
            value = StructFromJSON( jReader, listLevel + 1, structLevel + 1)
          Case JsonToken.String 
            If ( result Is Nothing ) Then 
              result = FMvalue.EmptyListValue("string[]", "string")
            End If 
            Position = 60 
            value = FMValue.NewString(CStr(jReader.Value))
            
          Case JsonToken.[Float]
            If ( result Is Nothing ) Then 
              result = FMvalue.EmptyListValue("double[]", "double")
            End If 
            Position = 70 
            value = FMValue.NewDouble(CDbl(jReader.Value))
            
          Case JsonToken.Integer
            If ( result Is Nothing ) Then 
              result = FMvalue.EmptyListValue("integer[]", "integer")
            End If 
            Position = 80 
            ' Json.NET reads integers as Int64, so CInt throws for values outside the Int32 range.
            ' The exception goes to the handler with the count of items added so far.
            value = FMValue.NewInteger(CInt(jReader.Value))
            
          Case JsonToken.[Boolean]
            If ( result Is Nothing ) Then 
              result = FMvalue.EmptyListValue("boolean[]", "boolean")
            End If 
            Position = 90 
            value = FMValue.NewBoolean(CBool(jReader.Value))
            
          Case JsonToken.[Date]
            If ( result Is Nothing ) Then 
              result = FMvalue.EmptyListValue("date[]", "date")
            End If 
            Position = 100 
            value = FMValue.NewDate(CDate(jReader.Value))
            
          Case Else
            If ( result Is Nothing ) Then 
              result = FMvalue.EmptyListValue("string[]", "string")
            End If 
            Position = 110 
            value = FMValue.NewString(VBNetUtility.CSafeStr(jReader.Value))
            
       End Select
        ' A nested list read can return Nothing, e.g. when the input ends before its EndArray;
        ' nothing is added then, and only added items are counted.
        If value IsNot Nothing Then
          listCount += 1
          Position = 200 
          result.List.Add(value)
        End If

      End While
    Catch ex As System.Exception
      Call VBNetUtility.ErrHandlerRaise( ex, "ListCount="&listCount) 
    End Try
    Return result
  End Function


  ''' <summary>
  ''' Reads properties until the object's EndObject into a structure whose type name is tmpStruct
  ''' followed by structLevel, e.g. tmpStruct2 when structLevel is 2. After each property name, one
  ''' Read moves to its value; tokens that are not property names are passed over.
  ''' </summary>
  Private Shared Function StructFromJSON( jReader as JsonTextReader, listLevel as Int32, structlevel as Int32) as FMValue
    Dim result as FMValue = FMValue.EmptyStructureValue("tmpStruct"&structLevel,{})
    Dim fieldName as String = ""
    Dim Position As Int32 
    Try
      Position = 10
      While jReader.Read()

        if (jReader.TokenType = JsonToken.EndObject) Then
          Exit While
        End If

        If ( jReader.TokenType = JsonToken.PropertyName ) Then
          Position = 15
          fieldName = CStr(jReader.Value)
          
          
          Position = 20
          jReader.Read()
          
          Dim value As FMValue = Nothing
          Position = 30
          Select Case jReader.TokenType
            Case JsonToken.[StartArray]
              Position = 40  
              value = ListFromJSON( jReader, listLevel + 1, structLevel + 1)
            Case JsonToken.[StartObject]
              Position = 50 
              value = StructFromJSON( jReader, listLevel + 1, structLevel + 1)
            Case JsonToken.String
              Position = 60 
              value = FMValue.NewString(CStr(jReader.Value))
            
            Case JsonToken.[Float]
              Position = 70 
              value = FMValue.NewDouble(CDbl(jReader.Value))
            
            Case JsonToken.Integer
              Position = 80 
              value = FMValue.NewInteger(CInt(jReader.Value))
            
            Case JsonToken.[Boolean]
              Position = 90 
              value = FMValue.NewBoolean(CBool(jReader.Value))
            
            Case JsonToken.[Date]
              Position = 100 
              value = FMValue.NewDate(CDate(jReader.Value))
            
            Case Else
              Position = 110 
              value = FMValue.NewString(VBNetUtility.CSafeStr(jReader.Value))
            
         End Select
          
          If ( value IsNot Nothing ) Then
            Position = 200
            result.Structure.AddField( fieldName, value)            
          End IF
        End If
      End While
    Catch exception As System.Exception
      Call VBNetUtility.ErrHandlerRaise( exception, "Field="&fieldName)
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Turns each property of the object into a structure with key and value fields. For example,
  ''' {"a":1,"b":true} gives two structures: key "a" with integer 1, and key "b" with boolean true.
  ''' Array and object values are skipped with Skip, which moves the reader to the nested value's
  ''' end so the next Read reaches the following property. Null and other token kinds become
  ''' strings.
  ''' </summary>
  Private Shared Function KeyValueStructFromJSON( jReader as JsonTextReader) as FMValue
    Dim result As FMvalue = FMvalue.EmptyListValue("tmpList", "tmpStruct")
    Dim Position As Int32 
    Try
      Position = 10
      while ( jReader.Read())
        if ( jReader.TokenType = JsonToken.EndObject ) Then
          Exit while
        end If

        If ( jReader.TokenType = JsonToken.PropertyName ) Then
          Position = 20
          Dim vKey as FMValue = FMValue.NewString(DirectCast(jReader.Value, String))
 
          Dim vValue as FMValue = Nothing
          Position = 30
          jReader.Read()
          Select Case jReader.TokenType 
            Case JsonToken.[StartArray]
              jReader.Skip()
            Case JsonToken.[StartObject]
              jReader.Skip()
            Case JsonToken.String
              Position = 40 
              vValue = FMValue.NewString(CStr(jReader.Value))
            
            Case JsonToken.[Float]
              Position = 50 
              vValue = FMValue.NewDouble(CDbl(jReader.Value))
            
            Case JsonToken.Integer
              Position = 60 
              vValue = FMValue.NewInteger(CInt(jReader.Value))
            
            Case JsonToken.[Boolean]
              Position = 70 
              vValue = FMValue.NewBoolean(CBool(jReader.Value))
            
            Case JsonToken.[Date]
              Position = 80 
              vValue = FMValue.NewDate(CDate(jReader.Value))
            
            Case Else
              Position = 90 
              vValue = FMValue.NewString(VBNetUtility.CSafeStr(jReader.Value))
           End Select
          Position = 100
          ' vValue stays Nothing only for skipped arrays and objects, so those properties add no
          ' item.
          If vValue IsNot Nothing Then
            Dim vStruct as FMValue = FMValue.EmptyStructureValue("tmpStruct", {"key", "value"})
            Position = 110 
            vStruct.Structure.AddField( "key", vKey)
            vStruct.Structure.AddField( "value", vValue)
            Position = 120 
            result.List.Add(vStruct)            
          End If
       End If
      End While
    Catch ex as System.Exception
      Call VBNetUtility.ErrHandlerRaise( ex, "")
    End Try
    Return result
  End Function


  ''' <summary>
  ''' Walks the object the same way as KeyValueStructFromJSON, but each property becomes a two-item
  ''' list [key, value] inside a string[][] list, the row shape ToJSONHash reads back by position.
  ''' Each row is typed string[] even when its value is a number, boolean or date.
  ''' </summary>
  Private Shared Function MatrixFromJSON( jReader as JsonTextReader) as FMValue
    Dim Position As Int32 
    Dim result As FMValue = FMValue.EmptyListValue("string[][]", "string[]")
    Try
      Position = 10
      while ( jReader.Read())
        if ( jReader.TokenType = JsonToken.EndObject ) Then
          Exit while
        end If

        if ( jReader.TokenType = JsonToken.PropertyName ) Then
          Position = 20 
          Dim vKey as FMValue = FMValue.NewString(DirectCast(jReader.Value, String))

          Dim vValue As FMValue = Nothing
          Position = 25 
          jReader.Read()
          Select Case jReader.TokenType
            Case JsonToken.[StartObject], JsonToken.[StartArray]
              jReader.Skip()
            Case  JsonToken.[Boolean]
              Position = 30
              vValue = FMValue.NewBoolean(CBool(jReader.Value))
            Case JsonToken.[Date]
              Position = 40 
              vValue = FMValue.NewDate(CDate(jReader.Value))
            Case JsonToken.[Float]
              Position = 50 
              vValue = FMValue.NewDouble(CDbl(jReader.Value))
            Case JsonToken.Integer
              Position = 60 
              vValue = FMValue.NewInteger(CInt(jReader.Value))
            Case Else
              Position = 70 
              vValue = FMValue.NewString(VBNetUtility.CSafeStr(jReader.Value))
          End Select
          if ( vValue IsNot Nothing ) Then
            Dim vList As FMValue = FMValue.EmptyListValue("string[]", "string")
            Position = 100 
            vList.List.Add(vKey)
            vList.List.Add(vValue)
            Position = 110
            result.List.Add(vList)
          End If          
       End If
      End While
    Catch ex as System.Exception
      Call VBNetUtility.ErrHandlerRaise( ex, "")
    End Try
     Return result
  End Function

#End Region

End Class
