' Library functions for the expression language that sort plain arrays, move one field's values
' between typed arrays and lists of structured FMValue items, split strings, index and search
' lists without throwing, filter string arrays by wildcard patterns, and build or reshape lists.
' Most FMValue functions first check that the argument is a list, then validate only the first
' item's structure and field name before looping over all items. The reshaping functions work on
' the result of Clone() and return that rather than the argument. Option Compare Text makes the =
' and Like operators in this file case-insensitive.
Option Compare Text
Imports GardeFen.ExpressionLanguage.ELCompiler
Imports GardeFen.ExpressionLanguage.ELRDConstraintFixedList
Imports GardeFen.Configurator.RDFoundationModel
Imports System.ComponentModel
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.ExpressionLanguage
Imports System.Windows.Forms.Design
Imports System.Windows.Forms
Imports GardeFen.ExpressionLanguage.ELRDConstraintFormat
Imports ExcelDataReader
Imports System.Text
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports System.Text.RegularExpressions

Partial Public Class RDBasicFunctions

   ''' <summary>
   ''' Array.Sort orders the caller's array itself, and the same array object is returned.
   ''' Descending is done by reversing the ascending result, so {3, 1, 2} with True becomes {3, 2,
   ''' 1}.
   ''' </summary>
   <Description("Sort a given list of doubles in ascending or descending order (True=Big numbers first)"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function SortListDbl(DblList As Double(), Descending As Boolean) As Double()
      Array.Sort(DblList)
      If (Descending) Then Array.Reverse(DblList)
      Return DblList
   End Function

   ''' <summary>
   ''' Same sort-then-reverse approach as SortListDbl, applied to the passed string array and
   ''' returning that same array; Array.Sort here uses the default string comparer rather than
   ''' Option Compare Text.
   ''' </summary>
   <Description("Sort a given list of strings in ascending or descending order (True=From Z to A)"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function SortListStr(StrList As String(), Descending As Boolean) As String()
      Array.Sort(StrList)
      If (Descending) Then Array.Reverse(StrList)
      Return StrList
   End Function

   'Convert Field string into acc/dec and field name
   Private Shared Function stripFieldName(ByVal [field] As String, replaceSpace As Boolean, Optional ByRef [order] As String = Nothing) As String
      ' Splits a field spec such as "Price desc" into the field name "Price" and the direction
      ' word "desc". Optionally, spaces are replaced so "Unit Price asc" yields "Unit___Price"
      ' with order "asc".
      Dim gx As System.Text.RegularExpressions.Match
      [field] = [field].Trim()
      ' order is reset first so a spec without a direction reports Nothing rather than a value
      ' left over from the caller.
      [order] = Nothing

      ' Check if the string contains asc/desc with the following rexeg
      gx = Regex.Match([field], "^(?<field>.+) (asc|ascending|desc|descending)$")
      ' Groups(1) is the unnamed direction group, because .NET numbers unnamed groups before named
      ' ones. Regex ignores Option Compare Text, so "Price DESC" does not match and is kept whole.
      If gx.Success Then
         [field] = gx.Groups("field").Value
         [order] = gx.Groups.Item(1).Value
      End If

      ' Replacement happens after the direction is removed, so only spaces inside the name itself
      ' become "___".
      If replaceSpace AndAlso [field].Contains(" ") Then [field] = [field].Replace(" ", "___")

      Return [field]
   End Function

   'Check if the Field string has asc/desc
   Private Shared Function hasDirectionInfo(ByVal [field] As String) As Boolean
      ' A direction counts only when preceded by a space, so "Class" does not match "asc".
      ' EndsWith is unaffected by Option Compare Text.
      Return [field].EndsWith(" asc") OrElse [field].EndsWith(" desc") OrElse [field].EndsWith(" ascending") OrElse [field].EndsWith(" descending")
   End Function

   ''' <summary>
   ''' Only the first item is checked for being a structure with the field; every item is then read
   ''' with FieldValue and converted with ValueAsString, in list order. An empty list gives an empty
   ''' array.
   ''' </summary>
   <Description("Extract a string array of content from a list of structures giving a field name"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function StrArrayFromListOfStructs(list As FMValue, ByVal [field] As String) As String()

      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count > 0 Then
         Dim vfirst As FMValue = list.List.Item(0)
         If vfirst.IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
         If vfirst.Structure.Contains([field]) = False Then Throw New Exception("Field " & [field] & " is unknown")
         Dim sb As New List(Of String)
         For Each v As FMValue In list.List.AllValues
            sb.Add(v.Structure.FieldValue([field]).ValueAsString)
         Next
         Return sb.ToArray
      End If
      Return New String() {}
   End Function

   ''' <summary>
   ''' Writes values(i) into the field of item i, for i from 0 to Count - 1. values must have at
   ''' least Count entries, and extra entries are ignored. The list argument itself is returned, and
   ''' an empty list comes back unchanged without checking the field.
   ''' </summary>
   <Description("Inject a string array of content to a list of structures giving a field name"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function StrArrayToListOfStructs(list As FMValue, ByVal [field] As String, ByVal values As String()) As FMValue

      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count = 0 Then Return list
      Dim vfirst As FMValue = list.List.Item(0)
      If vfirst.IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
      If vfirst.Structure.Contains([field]) = False Then Throw New Exception("Field " & [field] & " is unknown")

      For cnt As Integer = 0 To list.List.Count - 1
         list.List(cnt).Structure.SetField([field], FMValue.NewString(values(cnt)))
      Next
      Return list
   End Function

   ''' <summary>
   ''' Same validation and traversal as StrArrayFromListOfStructs, but each field value is converted
   ''' through Base.GetDbl.
   ''' </summary>
   <Description("Extract a double array of content from a list of structures giving a field name"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function DblArrayFromListOfStructs(list As FMValue, ByVal [field] As String) As Double()

      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count > 0 Then
         Dim vfirst As FMValue = list.List.Item(0)
         If vfirst.IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
         If vfirst.Structure.Contains([field]) = False Then Throw New Exception("Field " & [field] & " is unknown")
         Dim sb As New List(Of Double)
         For Each v As FMValue In list.List.AllValues
            sb.Add(v.Structure.FieldValue([field]).Base.GetDbl)
         Next
         Return sb.ToArray
      End If
      Return New Double() {}
   End Function

   ''' <summary>
   ''' Index-aligned write like StrArrayToListOfStructs, wrapping each double with
   ''' FMValue.NewDouble.
   ''' </summary>
   <Description("Inject a double array of content to a list of structures giving a field name"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function DblArrayToListOfStructs(list As FMValue, ByVal [field] As String, ByVal values As Double()) As FMValue

      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count = 0 Then Return list
      Dim vfirst As FMValue = list.List.Item(0)
      If vfirst.IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
      If vfirst.Structure.Contains([field]) = False Then Throw New Exception("Field " & [field] & " is unknown")

      For cnt As Integer = 0 To list.List.Count - 1
         list.List(cnt).Structure.SetField([field], FMValue.NewDouble(values(cnt)))
      Next
      Return list
   End Function

   ''' <summary>
   ''' Same as the other extractors, reading each field through Base.GetInt.
   ''' </summary>
   <Description("Extract a integer array of content from a list of structures giving a field name"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function IntArrayFromListOfStructs(list As FMValue, ByVal [field] As String) As Integer()

      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count > 0 Then
         Dim vfirst As FMValue = list.List.Item(0)
         If vfirst.IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
         If vfirst.Structure.Contains([field]) = False Then Throw New Exception("Field " & [field] & " is unknown")
         Dim sb As New List(Of Integer)
         For Each v As FMValue In list.List.AllValues
            sb.Add(v.Structure.FieldValue([field]).Base.GetInt)
         Next
         Return sb.ToArray
      End If
      Return New Integer() {}
   End Function

   ''' <summary>
   ''' Index-aligned write like the other injectors, wrapping each integer with FMValue.NewInteger.
   ''' </summary>
   <Description("Inject a integer array of content to a list of structures giving a field name"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function IntArrayToListOfStructs(list As FMValue, ByVal [field] As String, ByVal values As Integer()) As FMValue

      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count = 0 Then Return list
      Dim vfirst As FMValue = list.List.Item(0)
      If vfirst.IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
      If vfirst.Structure.Contains([field]) = False Then Throw New Exception("Field " & [field] & " is unknown")

      For cnt As Integer = 0 To list.List.Count - 1
         list.List(cnt).Structure.SetField([field], FMValue.NewInteger(values(cnt)))
      Next
      Return list
   End Function

   <Description("Split a string into a list of tokens divided by a separator, Options: (LIMIT=xx)(TRIM)(LADDER)(NOEMPTY)"), Category("Data/Lists"), LicenseLevel(1)>
   Public Shared Function SplitStr(str As String, sep As String, options As String) As String()
      Dim tagvalue As String = "", limitvalue As Integer = 0, ls() As String = New String() {}
      ' Reads the number after "(LIMIT=" into limitvalue. When that leaves zero or less, -1 is
      ' passed to Split so every token is returned.
      Call DecodeTagInStringInt(options, "(LIMIT=", limitvalue)
      Dim withTrim As Boolean = IsTagInString(options, "(TRIM)")
      Dim noEmpty As Boolean = IsTagInString(options, "(NOEMPTY)")
      Dim ladder As Boolean = IsTagInString(options, "(LADDER)")

      If limitvalue > 0 Then
         ' With a limit, the last token holds the unsplit rest, e.g. "a,b,c" with LIMIT=2 gives
         ' {"a", "b,c"}. CompareMethod.Text also matches the separator regardless of case.
         ls = Split(str, sep, limitvalue, CompareMethod.Text)
      Else
         ls = Split(str, sep, -1, CompareMethod.Text)
      End If

      ' Trimming runs before NOEMPTY so tokens made only of spaces are dropped too. For "a, ,b"
      ' with (TRIM)(NOEMPTY), the result is {"a", "b"}.
      If withTrim Then
         For cnt As Integer = 0 To (ls.Length - 1)
            ls(cnt) = Trim(ls(cnt))
         Next
      End If
      If noEmpty Then
         ' <> uses text comparison here, so only zero-length strings are removed.
         ls = (From x In ls Where x <> "").ToArray
      End If

      ' LADDER replaces each token with the running prefix built from the already trimmed and
      ' filtered tokens, so {"a","b","c"} becomes {"a","a,b","a,b,c"} for sep ",".
      If ladder Then
         For cnt As Integer = 1 To (ls.Length - 1)
            ls(cnt) = ls(cnt - 1) & sep & ls(cnt)
         Next
      End If

      Return ls
   End Function

   <Description("Return the value of an indexed list of items without errors if index is out of bound"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function SafeListItem(list As FMValue, index As Integer, defvalue As FMValue) As FMValue
      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      ' A missing or empty-string default is replaced by an empty structure that has the first
      ' item's field names, or no field names when the list is empty.
      If defvalue Is Nothing OrElse defvalue.IsEmptyStringValue Then
         ' The type name comes from ItemListTypeName. The field names are taken from the first
         ' item, or are empty when there are no items.
         defvalue = FMValue.EmptyStructureValue(list.List.ItemListTypeName, If(list.List.Count = 0, New String() {}, list.List.Item(0).Structure.FieldNameArray))
      End If

      ' Indexes at or beyond Count and negative indexes both yield the default. With 3 items,
      ' index 3 or -1 returns defvalue and index 2 returns the last item.
      If index >= list.List.Count Or list.List.Count = 0 Then
         Return defvalue
      ElseIf index < 0 Then
         Return defvalue
      Else
         Return list.List.Item(index)
      End If
   End Function

   <Description("Return the field value of an indexed list of structured items without errors if index is out of bound"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function SafeListItemFieldValue(list As FMValue, index As Integer, ByVal [field] As String, defvalue As FMValue) As FMValue
      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      ' Default is built the same way as in SafeListItem.
      If defvalue Is Nothing OrElse defvalue.IsEmptyStringValue Then
         defvalue = FMValue.EmptyStructureValue(list.List.ItemListTypeName, If(list.List.Count = 0, New String() {}, list.List.Item(0).Structure.FieldNameArray))
      End If

      If index >= list.List.Count Or list.List.Count = 0 Then
         Return defvalue
      ElseIf index < 0 Then
         Return defvalue
      Else
         ' The structure check uses the first item, but the field check is made on the requested
         ' item, so an item without the field raises an exception instead of returning the
         ' default.
         If list.List.Item(0).IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
         If list.List.Item(index).Structure.Contains([field]) = False Then Throw New Exception("Unknown or undefined field name: " & [field])
         Return list.List.Item(index).Structure.FieldValue([field])
      End If
   End Function

   ''' <summary>
   ''' An empty list gives an empty structure with no field names. A miss on a non-empty list gives
   ''' an empty structure carrying the first item's field names.
   ''' </summary>
   <Description("Return the first item from a list of structured items where field match a given value (wildcard not supported)"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListFindByFieldValue(list As FMValue, ByVal [field] As String, value As FMValue) As FMValue
      Dim v As FMValue
      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count = 0 Then Return FMValue.EmptyStructureValue(list.List.ItemListTypeName, New String() {})
      If list.List.Item(0).IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
      If list.List.Item(0).Structure.Contains([field]) = False Then Throw New Exception("Unknown or undefined field name: " & [field])
      ' String values are looked up through the list's key table, which is first set up on the
      ' given field. Other values are compared item by item with EqualTo, and the first match in
      ' list order is returned.
      If value.IsStringType Then
         list.List.SafeSetupHashTableForField([field])
         v = list.List.Item(value.ToString)
         If Not v Is Nothing Then Return v
      Else
         For Each cvalue As FMValue In list.List.AllValues
            Dim cv As FMValue = cvalue.Structure.FieldValue([field])
            If cv.EqualTo(value, False) Then Return cvalue
         Next
      End If
      Return FMValue.EmptyStructureValue(list.List.ItemListTypeName, list.List.Item(0).Structure.FieldNameArray)
   End Function

   ''' <summary>
   ''' Returns -1 for an empty list; otherwise the index comes from the key table set up on the
   ''' field, as in ListFindByFieldValue's string branch.
   ''' </summary>
   <Description("Return the item index from a list of structured items where field match a given value"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function IndexOfByFieldValue(list As FMValue, ByVal [field] As String, value As String) As Integer

      If Not list.SubType = Enumerate.TypeRD.E_SUBTYPE.List Then Throw New Exception("Only list values are accepted")
      If list.List.Count = 0 Then Return -1
      Dim vfirst As FMValue = list.List.Item(0)
      If vfirst.IsStructureType = False Then Throw New Exception("Only list of structured types are accepted")
      If vfirst.Structure.Contains([field]) = False Then Throw New Exception("Unknown or undefined field name: " & [field])
      list.List.SafeSetupHashTableForField([field])
      Return list.List.ItemIndexByKey(value)

   End Function

   ''' <summary>
   ''' Stops at the first item that IsLike matches; an empty array returns False.
   ''' </summary>
   <Description("Returns true if the list of strings contains a matching item value, wildcards are accepted"), Category("Data/Lists"), LicenseLevel(1)>
   Public Shared Function ListStrContains(StrList As String(), MatchValue As String) As Boolean
      For Each c As String In StrList
         If IsLike(c, MatchValue) Then Return True
      Next
      Return False
   End Function

   ''' <summary>
   ''' Uses the VB Like operator (*, ?, #, [ ] patterns) on lowercased copies. For {"Alpha","beta"}
   ''' and "B*", the result is 1. A leading ^ has no special meaning here.
   ''' </summary>
   <Description("Returns the index of the first maching item in the list of strings, -1 if not found, wildcards * and ? are accepted"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListStrIndexOf(StrList As String(), MatchValue As String) As Integer
      Dim ix As Integer = 0
      For Each c As String In StrList
         If c.ToLowerInvariant Like MatchValue.ToLowerInvariant Then Return ix
         ix = ix + 1
      Next
      Return -1
   End Function

   <Description("Returns a list of all the index of maching items in the list of strings, wildcards and regexp are accepted, use ^ as NOT operator (ie. ^* detect all empty values)"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListStrAllIndexOf(StrList As String(), MatchValue As String) As Integer()
      Dim l As New List(Of Integer), ix As Integer = 0, NOT_search As Boolean
      ' A leading ^ is removed and turns the test into "does not match", so "^A*" collects the
      ' indexes of items IsLike does not match with "A*".
      If MatchValue.StartsWith("^") Then
         NOT_search = True
         MatchValue = MatchValue.Substring(1)
      End If
      For Each c As String In StrList
         If NOT_search Then
            If Not IsLike(c, MatchValue) Then l.Add(ix)
         Else
            If IsLike(c, MatchValue) Then l.Add(ix)
         End If
         ix = ix + 1
      Next
      Return l.ToArray
   End Function

   <Description("Returns a sublist of the maching items in the list of strings, wildcards are accepted, pipe | accepted, use ^ as NOT operator (ie ^A* remove items starting with A"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListStrFilter(StrList As String(), MatchValue As String) As String()
      Dim l As New List(Of String)
      ' Each pipe-separated pattern is flagged as negative when it starts with ^, and the ^ is
      ' removed before matching.
      Dim matches As String() = MatchValue.Split("|"c)
      Dim Not_search(UBound(matches)) As Boolean
      For cnt As Integer = 0 To UBound(matches)
         If matches(cnt).StartsWith("^") Then
            Not_search(cnt) = True
            matches(cnt) = matches(cnt).Substring(1)
         End If
      Next
      ' A string is dropped as soon as any negative pattern matches it. Otherwise it is kept if a
      ' positive pattern matches or if any negative pattern exists, since a negative pattern sets
      ' ok. With "A*|^Ab*", "Abc" is dropped, while "Xy" is kept because of the negative pattern.
      For Each c As String In StrList
         Dim ok As Boolean = False
         For mcnt As Integer = 0 To UBound(matches)
            If Not_search(mcnt) Then
               ok = True
               If IsLike(c, matches(mcnt)) Then GoTo tonext
            Else
               If IsLike(c, matches(mcnt)) Then ok = True
            End If
         Next
         If ok Then l.Add(c)
' The label sits before Next, so the GoTo skips the Add and goes on to the next string.
tonext:
      Next
      Return l.ToArray
   End Function

   <Description("Returns a list filled with a predefined structured item value up to desider number of items"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function NewListOfStructs(value As FMValue, items As Integer) As FMValue
      ' Adds value.Clone() once per count, so each item comes from its own Clone call. A count of
      ' zero or less leaves the loop unrun and returns an empty list. The list's own type name is
      ' passed as "".
      If value.IsStructureType = False Then Throw New Exception("Item must be of structure type")
      Dim l As FMValue = FMValue.EmptyListValue("", value.TypeName)
      For cnt As Integer = 1 To items
         l.List.Add(value.Clone)
      Next
      Return l
   End Function

   ''' <summary>
   ''' Reverses the list returned by Clone, not the argument, and returns it.
   ''' </summary>
   <Description("Returns the same list where all elements are reversed in order, first become last"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListReverse(list As FMValue) As FMValue
      If list.IsListType = False Then Throw New Exception("Item must be of list type")
      Dim l As FMValue = list.Clone
      l.List.Reverse()
      Return l
   End Function

   ''' <summary>
   ''' Shuffles the cloned list through its Randomize method and returns the clone.
   ''' </summary>
   <Description("Returns the same list where all elements are randomized (index randomization)"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListRandomize(list As FMValue) As FMValue
      If list.IsListType = False Then Throw New Exception("Item must be of list type")
      Dim l As FMValue = list.Clone
      l.List.Randomize()
      Return l
   End Function

   ''' <summary>
   ''' The empty check returns the clone before Distinct is called on the list.
   ''' </summary>
   <Description("Returns the same list where all duplicate elements are removed"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListDistinct(list As FMValue) As FMValue
      If list.IsListType = False Then Throw New Exception("Item must be of list type")
      Dim l As FMValue = list.Clone
      If l.List.Count = 0 Then Return l
      l.List.Distinct()
      Return l
   End Function

   ''' <summary>
   ''' EQFIELD is split on commas into the field names used for equality. QTYFIELD and SUMQTY are
   ''' passed to the same Distinct overload, e.g. "(EQFIELD=Code)(QTYFIELD=Qty)(SUMQTY)".
   ''' </summary>
   <Description("Returns the same list without duplicated elements with options: (EQFIELD=Field1,...,FieldN) (QTYFIELD=Qty) (SUMQTY)"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListDistinctEx(list As FMValue, Optional options As String = "") As FMValue
      Dim value As String = ""
      If list.IsListType = False Then Throw New Exception("Item must be of list type")
      Dim l As FMValue = list.Clone
      If l.List.Count = 0 Then Return l
      DecodeTagInString(options, "(EQFIELD=", value)
      Dim comparand As String() = New String() {}
      If value <> "" Then comparand = value.Split(",")
      Dim qtyfield As String = ""
      DecodeTagInString(options, "(QTYFIELD=", qtyfield)
      Dim sumqty As Boolean = IsTagInString(options, "(SUMQTY)")
      l.List.Distinct(comparand, qtyfield, sumqty)
      Return l
   End Function

   ''' <summary>
   ''' Delegates to the list's own ListDupIndexes; the options text is not passed on.
   ''' </summary>
   <Description("Returns a vector of index that point to duplicate list values"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListDupIndexes(list As FMValue, Optional options As String = "") As Integer()
      If list.IsListType = False Then Throw New Exception("Item must be of list type")
      Return list.List.ListDupIndexes
   End Function

   ''' <summary>
   ''' An empty list returns an empty list value named ItemListTypeName &amp; "[]" rather than an
   ''' item. Otherwise it returns a clone of item 0.
   ''' </summary>
   <Description("Returns the first element of a generic list"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function FirstOf(list As FMValue) As FMValue
      If list.IsListType = False Then Throw New Exception("Item must be of list type")
      If list.List.Count = 0 Then Return FMValue.EmptyListValue(list.List.ItemListTypeName & "[]", list.List.ItemListTypeName)
      Return list.List.Item(0).Clone()
   End Function

   ''' <summary>
   ''' Same empty-list result as FirstOf; otherwise it returns a clone of the item at Count - 1.
   ''' </summary>
   <Description("Returns the last element of a generic list"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function LastOf(list As FMValue) As FMValue
      If list.IsListType = False Then Throw New Exception("Item must be of list type")
      If list.List.Count = 0 Then Return FMValue.EmptyListValue(list.List.ItemListTypeName & "[]", list.List.ItemListTypeName)
      Return list.List.Item(list.List.Count - 1).Clone()
   End Function

   <Description("Join two generic list returning a list with the sum of all elements, options: (DISTINCT) (EQFIELD=field1,..,fieldN) (QTYFIELD=Qty) (SUMQTY)"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListJoin(list1 As FMValue, list2 As FMValue, Optional options As String = "") As FMValue
      If list1.IsListType = False Then Throw New Exception("ListJoin(): First parameter not of list type")
      If list2.IsListType = False Then Throw New Exception("ListJoin(): Second parameter not of list type")
      Dim rl As FMValue = list1.Clone
      Dim distinct As Boolean = IsTagInString(options, "(DISTINCT)")
      rl.List.AppendList(list2.Clone.List)
      If distinct Then
         Return ListDistinctEx(rl, options)
      Else
         Return rl
      End If
   End Function

   <Description("Crop a list returning a sublist using 0-based from/to index, use to=-1 for end of the list"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListCrop(list As FMValue, fromIndex As Integer, toIndex As Integer) As FMValue
      If list.IsListType = False Then Throw New Exception("ListCrop(): First parameter not of list type")
      ' The from/to order check is skipped when toIndex is -1, because -1 is only turned into the
      ' last index after the empty-list return.
      If fromIndex > toIndex And toIndex <> -1 Then Throw New Exception("ListCrop(): 'From' index must be lower or equal than 'To' index")
      If list.List.Count = 0 Then Return list.Clone()
      ' With 5 items, from 2 and to -1 become 2 and 4, giving items 2, 3 and 4.
      If toIndex = -1 Then toIndex = list.List.Count - 1
      If fromIndex > list.List.Count - 1 Then Throw New Exception("ListCrop(): 'From' index out of bound")
      If toIndex > list.List.Count - 1 Then Throw New Exception("ListCrop(): 'To' index out of bound")
      Dim r As FMValue = FMValue.EmptyListValue(list.TypeName, list.List.ItemListTypeName)
      For cnt As Integer = fromIndex To toIndex
         ' Items are added as Item returns them, without the Clone used by FirstOf and LastOf.
         r.List.Add(list.List.Item(cnt))
      Next
      Return r
   End Function

   <Description("Remove from List1 all elements that are present in List2, options: (EQFIELD=field1,..,fieldN) Use #0..#N for index, #T for fulltext hash"), Category("Data/Lists"), LicenseLevel(2)>
   Public Shared Function ListDiff(list1 As FMValue, list2 As FMValue, Optional options As String = "") As FMValue
      If list1.IsListType = False Then Throw New Exception("ListDiff(): First parameter not of list type")
      If list2.IsListType = False Then Throw New Exception("ListDiff(): Second parameter not of list type")
      ' When either list is empty, nothing can be removed, so a clone of list1 is returned.
      If list1.List.Count = 0 OrElse list2.List.Count = 0 Then Return list1.Clone()
      Dim r As FMValue = FMValue.EmptyListValue(list1.TypeName, list1.List.ItemListTypeName)
      Dim value As String = ""
      DecodeTagInString(options, "(EQFIELD=", value)
      Dim comparand As String() = New String() {}
      ' EQFIELD names, split on commas, tell FindValueByContent which fields to compare. Without
      ' them, an empty array is passed.
      If value <> "" Then comparand = value.Split(",")
      ' list1's order is kept; an item is copied to the result only when FindValueByContent finds
      ' no counterpart for it in list2.
      For Each item As FMValue In list1.List.AllValues
         Dim match As FMValue = list2.List.FindValueByContent(item, comparand)
         If match Is Nothing Then
            r.List.Add(item)
         End If
      Next
      Return r
   End Function

End Class
