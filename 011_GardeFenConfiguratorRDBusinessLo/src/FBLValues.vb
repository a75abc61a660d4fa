' Converts values of the configurator's own value model (FMValue) into text for display, into
' plain .NET objects and back again, and reads named values out of XML. RD_TO_DOTNET and
' DOTNET_TO_RD mirror each other: a type name, resolved through the FMSemanticEnv, selects atomic,
' list or structure handling. Structures map to case-insensitive Hashtables, lists map to one- or
' two-dimensional arrays, and each element or field goes through a recursive call. Expected
' failures are reported through the ByRef ResultItem, which the list loops check after every
' element. Unexpected exceptions go to VBNetUtility.ErrHandlerRaise, and the function then falls
' through to its final Nothing or empty-string return. ExpandTaggedFMValues rewrites string values
' in place by evaluating their "${" expressions.
Imports System.Collections.Generic
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDAppContext
Imports System.Reflection
Imports GardeFen.VisualBasic.Utility
Imports System.Collections.Specialized

''' <summary>
''' Holds only Shared members and keeps no state of its own.
''' </summary>
Public Class FBLValues

    ''' <summary>
    ''' Builds a short display text from the value's subtype: an atomic value shows its own text, a
    ''' structure shows its field count, and a list shows its element count. A subtype matching none
    ''' of these cases leaves the result as an empty string.
    ''' </summary>
    Public Shared Function ToUIString(ByVal val As FMValue) As String
        Try
            Dim resultStr As String = ""

            ' Checked before SubType is read, so a missing value yields a marker text instead of
            ' an exception.
            If val Is Nothing Then Return "(nothing)"

10:             Select Case val.SubType
                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.atomicType

                    Dim ValStr As String = ""
20:                     If val.Base.IsEmpty Then
                        ' An empty atomic value is shown as the word "empty" rather than its
                        ' possibly blank UI text.
                        ValStr = "empty"
                    Else
                        ValStr = val.ToUIString
                    End If

                    resultStr = ValStr


                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structureType

30:                     resultStr = "structure with " & val.Structure.FieldCount & " fields"

                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.listType

40:                     Select Case val.List.Count
                        ' The counts 0 and 1 are split out so that one item reads "1 element",
                        ' while a list of 3 reads "3 elements".
                        Case 0
                            resultStr = "0 elements"
                        Case 1
                            resultStr = "1 element"
                        Case Else
                            resultStr = (val.List.Count).ToString & " elements"
                    End Select

            End Select

            Return resultStr

        Catch ex As Exception
            ' If the handler returns instead of throwing, control reaches the empty-string return
            ' below.
            VBNetUtility.ErrHandlerRaise(ex)

        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Turns each child node of namedValues into one SFMNamedValue, filled by
    ''' BLFMValues.GetSFMNamedValueFromNode, and keeps the document order. An XmlException sets
    ''' result to a failure and returns Nothing. On success result is left untouched.
    ''' </summary>
    Public Shared Function ReadNamedValuesFromXML(ByVal semEnv As FMSemanticEnv, ByVal namedValues As Xml.XmlNode,
                                                  ByRef result As ResultItem) As SFMNamedValue()
        Try
            Dim namedValuesList As New ArrayList
            Dim nval As SFMNamedValue

100:            For Each cNode As Xml.XmlNode In namedValues.ChildNodes
                ' Only nodes of type Whitespace are skipped, so formatting between elements does
                ' not produce empty named values.
                If cNode.NodeType = Xml.XmlNodeType.Whitespace Then Continue For
110:                nval = New SFMNamedValue
120:                BLFMValues.GetSFMNamedValueFromNode(semEnv, cNode, nval)
130:                namedValuesList.Add(nval)
            Next

            ' ToArray(Type) builds an array typed as SFMNamedValue(), which is what makes the
            ' DirectCast valid. A node without children gives an empty array, not Nothing.
            Return DirectCast(namedValuesList.ToArray(GetType(SFMNamedValue)), SFMNamedValue())

        Catch ex As Xml.XmlException
            result = ResultItem.Fail(ex.Message)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' The lower-cased typeNameRD picks the conversion. "" and "fmvalue" hand the value back
    ''' unchanged. "structure" gives a Hashtable, and "structurelist" or "structure[]" give a
    ''' Hashtable array. Any other name is resolved to an FMType whose subtype drives the final
    ''' Select. paramType, when given, decides numeric target types for atomics and the array shape
    ''' for lists.
    ''' </summary>
    Public Shared Function RD_TO_DOTNET(ByVal value As FMValue, ByVal typeNameRD As String,
                                        ByVal paramType As Type, ByVal semEnv As FMSemanticEnv,
                                        ByRef result As ResultItem) As Object

        Try
            ' paramType is only passed if parametercall, output variable or returnvalue from func

5:              If typeNameRD = "" Then Return value

10:             Dim typeNameRDLow As String = typeNameRD.ToLowerInvariant

15:             If typeNameRDLow = "fmvalue" Then Return value

20:             If value.IsVariant Then value = value.Base.GetVariant

            ' Every branch that does not return assigns typ, so the Select below never sees it as
            ' Nothing.
            Dim typ As FMType = Nothing

30:             If typeNameRDLow = "structure" Then
35:                 If value.SubType = GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.atomicType Then
                    ' An atomic value that is empty or only blanks counts as an empty structure,
                    ' so it becomes an empty Hashtable instead of failing the structure check.
                    If value.Base.IsEmpty Or value.Base.GetStr().Trim() = "" Then
                        Return CollectionsUtil.CreateCaseInsensitiveHashtable()
                    End If
                End If
                If value.SubType <> GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structureType Then
                    result = ResultItem.Fail("Parameter not of structure type")
                    Return Nothing
                End If
                ' Case-insensitive, so .NET code can read a field as "Name" or "name". Two field
                ' names differing only in case would make Add throw.
                Dim [structure] As Hashtable = CollectionsUtil.CreateCaseInsensitiveHashtable
40:                 For Each FieldName As String In value.Structure.AllFieldNames
42:                     Dim fieldValue As FMValue = value.Structure.FieldValue(FieldName)
                    ' Nested structures recurse with "structure", while other fields recurse with
                    ' their own type name, so list and atomic fields go through the type lookup.
                    ' The result is not checked here, so a field whose conversion fails is stored
                    ' as Nothing and the loop goes on.
                    Select Case fieldValue.SubType
                        Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structureType
44:                             [structure].Add(FieldName, RD_TO_DOTNET(fieldValue, "structure", Nothing, semEnv, result))
                        Case Else
46:                             [structure].Add(FieldName, RD_TO_DOTNET(fieldValue, fieldValue.TypeName, Nothing, semEnv, result))
                    End Select
                Next
                Return [structure]
        

            ElseIf typeNameRDLow = "structurelist" Or typeNameRDLow = "structure[]" Then
                ' Return an array of hashtables for RD structurelist
                If value.IsEmpty OrElse value.IsEmptyStringValue Then Return Nothing
                ' Convert single structures into array of structure
                If value.IsStructureType Then
                    ' A lone structure is wrapped in a one-element array, so callers always
                    ' receive an array for this type name.
                    Dim structureSingle(0) As Hashtable
                    structureSingle(0) = DirectCast(RD_TO_DOTNET(value, "structure", Nothing, semEnv, result), Hashtable)
                    Return structureSingle
                End If
                ' Besides a single structure, only a list whose items are all structures is
                ' accepted.
                If value.IsListType = False OrElse value.List.IsListOfStructures = False Then
                    result = ResultItem.Fail("Parameter not of list of structure type")
                    Return Nothing
                End If
                ' VB declares arrays by upper bound, so a Count of 3 gives indices 0 to 2.
                Dim structuresArray(value.List.Count - 1) As Hashtable
                Dim idx As Integer = 0
                ' Each list item is converted exactly as the single-structure branch above
                ' converts a structure, and the result fills the next slot in list order.
                For Each fieldValue As FMValue In value.List.AllValues
                    Dim [structure] As Hashtable = CollectionsUtil.CreateCaseInsensitiveHashtable
                    For Each FieldName As String In fieldValue.Structure.AllFieldNames
                        Dim ffieldValue As FMValue = fieldValue.Structure.FieldValue(FieldName)
                        Select Case ffieldValue.SubType
                            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structureType
                                [structure].Add(FieldName, RD_TO_DOTNET(ffieldValue, "structure", Nothing, semEnv, result))
                            Case Else
                                [structure].Add(FieldName, RD_TO_DOTNET(ffieldValue, ffieldValue.TypeName, Nothing, semEnv, result))
                        End Select
                    Next
                    structuresArray(idx) = [structure]
                    idx += 1
                Next
                Return structuresArray
        

                ' Lookup TypeName
            Else
60:                 If typeNameRDLow = "variant" Then
                    ' The type is built from the value itself, so a variant always passes the
                    ' subtype comparison.
                    typ = FMType.NewTypeFromValueTemplate(value)

                ElseIf typeNameRDLow = "boolean?" Then
                    ' "boolean?" maps to the environment's Boolean type. The Nullable(Of Boolean)
                    ' case further down then handles an empty value.
                    typ = semEnv.Boolean()


                Else
100:                    typ = semEnv.LookupType(typeNameRD)
                    ' An unknown type name fails with the name in the message.
                    If typ Is Nothing Then
                        result = ResultItem.Fail("Type " + typeNameRD + " not found")
                        Return Nothing
                    End If
150:                    If value.SubType <> typ.subType Then
                        ' The message names both subtypes through their enum descriptions.
                        result = ResultItem.Fail(GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(value.SubType) & " don't match " & GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(typ.subType))
                        Return Nothing
                    End If
                End If
            End If

200:            Select Case typ.subType

                ' Precedence: a matching paramType type code wins, then an exact type-name match
                ' returns the raw value, then Nullable(Of Boolean). Anything else is rebuilt under
                ' the target type so its base type does the conversion.
                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.atomicType
                    ' First use paramtype if set
210:                    If Not paramType Is Nothing Then

                        ' A ByRef parameter is reported as a reference type, and its element type
                        ' is the declared type underneath.
                        If paramType.IsByRef AndAlso paramType.HasElementType Then paramType = paramType.GetElementType()

                        ' Type codes not listed here, such as String, Decimal, Object and
                        ' Nullable, fall through to the checks that follow.
                        Select Case System.Type.GetTypeCode(paramType)
                            Case TypeCode.Double
                                Return value.Base.GetDbl()
                            Case TypeCode.Single
                                ' Single has no getter of its own, so the double is narrowed with
                                ' CSng.
                                Return CSng(value.Base.GetDbl())
                            ' GetTypeCode reports an enum as its underlying integral code, so enum
                            ' parameters also land in this case.
                            Case TypeCode.Byte,
                                 TypeCode.Int16, TypeCode.UInt16,
                                 TypeCode.Int32, TypeCode.UInt32, TypeCode.SByte,
                                 TypeCode.Int64, TypeCode.UInt64
                                ' All integral parameter types take GetInt's result, converted
                                ' to the declared type here (to its underlying type for an enum).
                                Return Convert.ChangeType(value.Base.GetInt(), System.Type.GetTypeCode(paramType))

                            Case TypeCode.Boolean
                                Return value.Base.GetBool()

                            Case TypeCode.DateTime
                                ' An empty date is returned as Nothing instead of a DateTime.
                                If value.IsEmpty Then Return Nothing
                                Return value.Base.GetDate()
                        End Select

                    End If
220:                    If String.CompareOrdinal(typ.Name, value.TypeName) = 0 Then
                        ' On an exact name match, empty dates again map to Nothing, while other
                        ' empty atomics return whatever UntypedGet yields.
                        If value.IsDateType Then
                            If value.IsEmpty Then Return Nothing
                        End If
225:                        Return value.Base.UntypedGet()
                    End If

                    ' ParamType Nullable(Of Boolean) and then we have %none% 
                    If paramType IsNot Nothing AndAlso Nullable.GetUnderlyingType(paramType) Is GetType(Boolean) Then
                        ' Type.GetTypeCode reports Nullable(Of Boolean) as Object, which is why
                        ' that type arrives here and not in the Select above. An empty value
                        ' returns the nullable without a value.
                        Dim nbool As New Nullable(Of Boolean)
                        If value.IsEmpty = False Then
                            nbool = value.Base.GetBool()
                        End If
                        Return nbool
                    End If

                    ' If not exact match get untyped object from another base type
250:                    Dim compVal As New FMValue(typ.Name, value.Base.UntypedGet(), typ.baseType)
260:                    Return compVal.Base.UntypedGet()

                ' The element type comes from the item type name unless paramType supplies an
                ' array, whose element type then wins. A rank-2 array gets a rectangular fill, and
                ' every other rank falls through to the one-dimensional array.
                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.listType
300:                    Dim itemListDOTNetType As Type = FMType.RD_TO_DOTNET(typ.ItemListTypeName, semEnv, result)
                    If result.IsFail Then Return Nothing
310:                    If Not paramType Is Nothing Then

                        If paramType.IsByRef AndAlso paramType.HasElementType Then paramType = paramType.GetElementType()

                        ' Once a parameter type is known, only .NET arrays can take a list.
                        If Not paramType.IsArray Then
                            result = ResultItem.Fail("cannot marshall " + typeNameRD + " to nonarray .Net type " + paramType.FullName)
                            Return Nothing
                        End If
                        ' Dimension of 2 or more
315:                        itemListDOTNetType = paramType.GetElementType

320:                        If paramType.GetArrayRank = 2 Then

                            ' The second dimension is taken from the first row alone. For example,
                            ' the list [[1,2,3],[4,5,6]] gives a 2 by 3 array, and each cell is
                            ' converted with the item type name stripped of "[]".
                            Dim dim1Size As Integer = value.List.Count
                            If dim1Size = 0 Then
                                ' An empty outer list gives a 0 by 0 array instead of reading a
                                ' first row that does not exist.
                                Return System.Array.CreateInstance(itemListDOTNetType, 0, 0)
                            End If
                            Dim dim2Size As Integer = value.List.Item(0).List.Count

330:                            Dim newarray As Array = System.Array.CreateInstance(itemListDOTNetType, dim1Size, dim2Size)
                            For idx1 As Integer = 0 To dim1Size - 1
                                Dim oneDse As FMValue = value.List.Item(idx1)
                                For idx2 As Integer = 0 To dim2Size - 1
340:                                    Dim obj1d As Object = RD_TO_DOTNET(oneDse.List.Item(idx2), typ.ItemListTypeName.Replace("[]", ""),
                                                                        paramType.GetElementType, semEnv, result)

                                    ' The first failing cell aborts the whole array.
                                    If result.IsFail Then Return Nothing
350:                                    newarray.SetValue(obj1d, idx1, idx2)
                                Next
                            Next

                            ' Returned here so the rank-2 case does not fall into the
                            ' one-dimensional code.
                            Return newarray

                        End If


                    End If

400:                    Dim newArr As Array = System.Array.CreateInstance(itemListDOTNetType, value.List.Count)
410:                    For idx As Integer = 0 To value.List.Count - 1
420:                        Dim obj As Object = RD_TO_DOTNET(value.List.Item(idx), typ.ItemListTypeName, itemListDOTNetType,
                                                          semEnv, result)
                        ' As in the 2-D case, one failing element discards the whole array.
                        If result.IsFail Then Return Nothing
430:                        newArr(idx) = obj
                    Next

                    Return newArr
                ' For the name "bom" the structure is returned as value.Clone() instead of a
                ' Hashtable. Any other structure type is re-entered with "structure".
                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structureType
                    ' Return a clone of RD structure BOM
500:                    If typeNameRDLow = "bom" Then Return value.Clone()
510:                    Return RD_TO_DOTNET(value, "structure", Nothing, semEnv, result)    ' nested structures

            End Select

        Catch ex As Exception
            ' If the handler returns, the function ends with Nothing.
            VBNetUtility.ErrHandlerRaise(ex)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Mirror of RD_TO_DOTNET. It resolves typeNameRD, then wraps atomics with the type's base
    ''' type, builds lists from arrays or enumerables, and fills a structure from a Hashtable. An
    ''' existing FMValue is passed back unchanged, and a Nothing input becomes the type's empty
    ''' value.
    ''' </summary>
    Public Shared Function DOTNET_TO_RD(ByVal valueDOTNET As Object, ByVal typeNameRD As String,
                                        ByVal semEnv As FMSemanticEnv,
                                        ByRef result As ResultItem) As FMValue
        Try

10:             If typeNameRD = "" Then Return DirectCast(valueDOTNET, FMValue)

12:             Dim typeNameRDLow As String = typeNameRD.ToLowerInvariant

15:             If typeNameRDLow = "fmvalue" Then Return DirectCast(valueDOTNET, FMValue)

20:             If TypeOf (valueDOTNET) Is FMValue Then Return DirectCast(valueDOTNET, FMValue)
            
            ' It could be a structureType
30:             Dim typ As FMType = semEnv.LookupType(typeNameRD)
40:             If typ Is Nothing Then
                ' Unlike RD_TO_DOTNET, there is no special name such as "structure" or "variant"
                ' here, so every type name must resolve.
                result = ResultItem.Fail("type " & typeNameRD & " not found")
                Return Nothing
            End If

50:             If TypeOf (valueDOTNET) Is Hashtable Then
                ' A Hashtable meant for a variant jumps straight to the structure build, skipping
                ' the Nothing check and the subtype dispatch.
                If typ.isVariant Then GoTo convertHash
60:                 If typ.isStructure = False Then
                    ' A Hashtable can only come back as a structure or a variant.
                    result = ResultItem.Fail("Need a structure type for return value instead of type " + typeNameRD)
                    Return Nothing
                End If
            End If

            ' Could be null which results in an empty structure
100:            If valueDOTNET Is Nothing Then Return FMType.GetEmptyFMValue(typ, semEnv)


200:            Select Case typ.subType
                ' The FMValue constructor receives the target base type and takes care of the
                ' conversion from the .NET value.
                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.atomicType
320:                    Dim val As New FMValue(typ.Name, valueDOTNET, typ.baseType)
                    Return val


                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.listType
                    Dim valDOTNetType As Type = valueDOTNET.GetType

                    If valDOTNetType.IsByRef AndAlso valDOTNetType.HasElementType Then valDOTNetType = valDOTNetType.GetElementType()

400:                    If valDOTNetType.IsArray = False Then
                        ' Non-array collections, such as an ArrayList, are walked item by item
                        ' with the list's item type name.
                        If GetType(System.Collections.IEnumerable).IsAssignableFrom(valDOTNetType) Then
                            Dim lVal As FMValue = FMType.GetEmptyFMValue(typ, semEnv)
                            For Each valComp As Object In CType(valueDOTNET, System.Collections.IEnumerable)
                                Dim item As FMValue = DOTNET_TO_RD(valComp, typ.ItemListTypeName, semEnv, result)
                                ' The first failing item abandons the whole list.
                                If result.IsFail Then Return Nothing
                                lVal.List.Add(item)
                            Next
                            Return lVal
                        Else
                            result = ResultItem.Fail("unable to convert to list")
                            Return Nothing
                        End If
                    End If


                    ' A rank-2 array becomes a list of row lists, the reverse of the rank-2 path
                    ' in RD_TO_DOTNET.
                    If valDOTNetType.GetArrayRank = 2 Then ' Two dimension array

                        Dim arr2d As Array = DirectCast(valueDOTNET, Array)
                        Dim lVal As FMValue = FMType.GetEmptyFMValue(typ, semEnv)
                        Dim dim1Size As Integer = arr2d.GetLength(0)
                        Dim dim2Size As Integer = arr2d.GetLength(1)
                        ' The row item type is the outer item type name with "[]" removed, and
                        ' each cell is converted to it.
                        Dim dim2Type As String = lVal.List.ItemListTypeName.Replace("[]", "")
                        For idx1 As Integer = 0 To dim1Size - 1
                            ' Each row list is created empty with the outer item type name and
                            ' filled cell by cell.
                            Dim lValInner As FMValue = FMValue.EmptyListValue(lVal.List.ItemListTypeName, dim2Type)
                            For idx2 As Integer = 0 To dim2Size - 1
                                Dim item As FMValue = DOTNET_TO_RD(arr2d(idx1, idx2), dim2Type, semEnv, result)
                                If result.IsFail Then Return Nothing
                                lValInner.List.Add(item)
                            Next
                            lVal.List.Add(lValInner)
                        Next
                        Return lVal
                    End If

420:                    Dim arr As Array = DirectCast(valueDOTNET, Array)
440:                    Dim lVal2 As FMValue = FMType.GetEmptyFMValue(typ, semEnv)
460:                    For Each valComp As Object In arr
                        ' One-dimensional arrays keep their element order in the resulting list.
                        Dim item As FMValue = DOTNET_TO_RD(valComp, typ.ItemListTypeName, semEnv, result)
                        If result.IsFail Then Return Nothing
                        lVal2.List.Add(item)
                    Next
                    Return lVal2

                Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.structureType
                    ' Structures share the Hashtable build with variants.
                    GoTo convertHash

                Case Else
                    ' Other subtypes return Nothing without setting result.
                    Return Nothing
            End Select


            ' Compared with result structures as Hashtable

convertHash:
500:            If TypeOf (valueDOTNET) Is Hashtable Then

510:                Dim newVal As FMValue = Nothing
520:                Dim valueTable As Hashtable = DirectCast(valueDOTNET, Hashtable)
530:                Dim fieldNames As New ArrayList(valueTable.Keys())
                ' For a variant or generic structure, the keys of the Hashtable itself define the
                ' fields. For a declared structure, the type's empty value is the template, and
                ' keys it does not contain are ignored by the Contains test below.
                If typ.isVariant OrElse typ.isGenericStructure Then
                    newVal = FMValue.EmptyStructureValue("tmpStruct", DirectCast(fieldNames.ToArray(GetType(String)), String()))
                Else
                    newVal = FMType.GetEmptyFMValue(typ, semEnv)
                End If

540:                For Each fieldName As String In fieldNames
545:                    If newVal.Structure.Contains(fieldName) Then
550:                        Dim newFieldValue As FMValue = newVal.Structure.FieldValue(fieldName)
555:                        Dim fieldDOTNETValue As Object = valueTable.Item(fieldName)

                        ' A field with no value yet is added from the .NET value via
                        ' FromDotNetObject. A null .NET value is added as an empty string value.
                        If newFieldValue Is Nothing Then
                            If fieldDOTNETValue Is Nothing Then
560:                                newVal.Structure.AddField(fieldName, FMValue.EmptyBaseValue(GlobalsRD.Enumerate.TypeRD.E_BASETYPE.tString))
                            Else
565:                                newVal.Structure.AddField(fieldName, FMValue.FromDotNetObject(fieldDOTNETValue))
                            End If
                            Continue For
                        End If
570:                        Dim fieldTypeNameRD As String = newFieldValue.TypeName
575:                        Dim toTypeValue As FMValue = DOTNET_TO_RD(fieldDOTNETValue, fieldTypeNameRD, semEnv, result)
                        ' The field name is appended to the failure message, for example "
                        ' Field=Color", so nested failures can be located.
                        If result.IsFail Then
                            result.AppendMsgTail(" Field=" & fieldName)
                            Return Nothing
                        End If
580:                        newFieldValue.CopyFrom(toTypeValue, semEnv, result)
                        ' CopyFrom writes the converted value into the template's own field
                        ' object, so the field stays the one defined by newVal's type.
                        If result.IsFail Then
                            result.AppendMsgTail(" Field=" & fieldName)
                            Return Nothing
                        End If
                    End If
                Next

                Return newVal
            End If

            ' Reached when a structure or variant target receives something other than a
            ' Hashtable.
            result = ResultItem.Fail("Cannot marshall back type " + valueDOTNET.GetType().Name + " to structure")

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex)

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Works in place on the given values. Only values with a string base type that contain "${"
    ''' are evaluated through FBLExps.EvalTaggedConst, and the result replaces the value. The first
    ''' failure stops the loop, so earlier values stay expanded and later ones stay untouched.
    ''' </summary>
    Public Shared Sub ExpandTaggedFMValues(ByVal vals As FMValue(), ByVal SemEnv As FMSemanticEnv,
                                           ByVal RunEnv As FMRuntimeEnv, ByRef resultItem As ResultItem)
        For Each fmv As FMValue In vals
            If fmv.IsBaseType(GlobalsRD.Enumerate.TypeRD.E_BASETYPE.tString) Then

                Dim strVal As String = fmv.ToString
                Dim expandedVal As String = ""

                ' If value contains "${" then we eval it as it is an expression with reference to some variable
                If strVal.Contains("${") Then
                    expandedVal = FBLExps.EvalTaggedConst(strVal, SemEnv, RunEnv, resultItem)
                    If resultItem.IsFail Then Return
                    ' The expanded text overwrites the base value inside the caller's own array
                    ' element.
                    fmv.Base.[Set](expandedVal)
                End If

            End If
        Next

    End Sub


End Class
