' Provides list and structure functions for the expression language: filtering, removing,
' matching, summing, indexing, and reading or assigning structure fields. Each function first
' checks the subtype of its FMValue arguments and throws a plain Exception with a descriptive
' message on a mismatch. Most functions that build a result work on a Clone of the input;
' SetStruct in list mode and ListCreateIndexByField act on the list passed in. Option Compare Text
' makes every string comparison and Like pattern in this file case-insensitive, so field masks
' such as "cost*" also match "COSTx", and "nothing" counts as the NOTHING keyword.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System
Imports System.Environment
Imports System.io
Imports System.Collections
Imports ExcelDataReader

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports clsDBLink = GardeFen.Configurator.RDFoundationModel.DBLink

Partial Public Class RDBasicFunctions

    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Lists")>
    <System.ComponentModel.Description("Remove from List the item element if exist, options: (EQFIELD=field1,..,fieldN)")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.PROFESSIONAL)> _
    Public Shared Function ListRemove(ByVal list As FMValue, ByVal item As FMValue, Optional ByVal options As String = "") As FMValue
        ' A variant wrapper is unwrapped to its underlying value first, so a list held in a
        ' variant is accepted like a plain list.
        If list.IsVariant Then list = list.Base.GetVariant
        If Not list.IsListType Then Throw New Exception("ListRemove(): First parameter not of list type")
        ' Type names are compared after ToLowerInvariant, so an item typed "Part" is accepted for
        ' a list of "PART" items.
        If list.List.ItemListTypeName.ToLowerInvariant <> item.TypeName.ToLowerInvariant Then Throw New Exception("ListRemove(): item do not have the same type of list items")

        ' An empty list needs no filtering and is returned as a clone, which also skips the
        ' EQFIELD parsing below.
        If (list.List.Count = 0) Then Return list.Clone()

        '--- Generate empty clone
        Dim res As FMValue = FMValue.EmptyListValue(list.TypeName, list.List.ItemListTypeName)

        ' s_eqfield is passed to DecodeTagInString to receive the content of the EQFIELD tag; it
        ' stays empty when options carry no such tag.
        Dim s_eqfield As String = ""
        DecodeTagInString(options, "(EQFIELD=", s_eqfield)

        Dim arr_eqfield As String() = {}
        ' For options "(EQFIELD=id,code)" the array becomes {"id","code"}; no trimming is done, so
        ' a space after a comma stays part of the field name.
        If s_eqfield <> "" Then arr_eqfield = s_eqfield.Split(",")

        '--- Copy element not equal to item passed
        For Each it As FMValue In list.List.AllValues
            ' Elements are kept in their original order, and every element that EqualTo reports as
            ' equal to item under the field array is dropped, not only the first one.
            If Not it.EqualTo(item, arr_eqfield) Then
                res.List.Add(it)
            End If
        Next

        Return res
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Lists")>
    <System.ComponentModel.Description("Return a list with all values that are present in both List1 and List2 in any order, options: (EQFIELD=field1,..,fieldN)")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.PROFESSIONAL)> _
    Public Shared Function ListMatch(ByVal list1 As FMValue, ByVal list2 As FMValue, Optional ByVal options As String = "") As FMValue
        ' Unlike ListRemove, variants are not unwrapped here and the item types of the two lists
        ' are not compared.
        If Not list1.IsListType Then Throw New Exception("ListMatch(): First parameter not of list type")
        If Not list2.IsListType Then Throw New Exception("ListMatch(): Second parameter not of list type")

        If (list1.List.Count = 0) Then Return list1.Clone()
        ' If list2 is empty its clone is returned, so the result then carries list2's type rather
        ' than list1's.
        If (list2.List.Count = 0) Then Return list2.Clone()

        '--- Generate empty clone
        Dim res As FMValue = FMValue.EmptyListValue(list1.TypeName, list1.List.ItemListTypeName)

        Dim s_eqfield As String = ""
        DecodeTagInString(options, "(EQFIELD=", s_eqfield)

        Dim arr_eqfield As String() = {}
        If s_eqfield <> "" Then arr_eqfield = s_eqfield.Split(",")

        For Each it As FMValue In list1.List.AllValues
            Dim foundit As FMValue = list2.List.FindValueByContent(it)
            ' An element of list1 is kept when FindValueByContent finds a match in list2 under the
            ' EQFIELD fields; list1 order is kept and duplicates in list1 all stay in the result.
            If list2.List.FindValueByContent(it, arr_eqfield) Is Nothing Then Continue For
            res.List.Add(it)
        Next

        Return res
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Lists")>
    <System.ComponentModel.Description("Return the sum of data from a numeric list or table, column is ignored for numeric lists, use (to=-1) to sum all elements, column can contain a column index or a field name")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.PROFESSIONAL)> _
    Public Shared Function DataSum(ByVal Data As FMValue, ByVal iFrom As Integer, ByVal iTo As Integer, ByVal column As String) As Double

        ' The function name serves as the accumulator, so the early return on an empty list yields
        ' 0.
        DataSum = 0.0
        If Not Data.IsListType Then Throw New Exception("DataSum(): First parameter must be of list or table type")
        If Data.List.Count = 0 Then Return DataSum

        ' The bounds checks run before negative values are mapped, so -1 passes them and then
        ' means "last row" for iTo and "first row" for iFrom.
        If iTo >= Data.List.Count Then Throw New Exception("DataSum(): iTo parameter is out of bound.")
        If iFrom >= Data.List.Count Then Throw New Exception("DataSum(): iFrom parameter is out of bound.")

        ' With 5 rows, iFrom=-1 and iTo=-1 sum rows 0 to 4; iFrom=3 and iTo=1 run the loop zero
        ' times and return 0.
        If iTo < 0 Then iTo = Data.List.Count - 1
        If iFrom < 0 Then iFrom = 0

        ' The subtype of the first element picks the mode for all rows, so every row is read the
        ' same way as row 0.
        Select Case Data.List(0).SubType
            Case TypeRD.E_SUBTYPE.BASE_TYPE                              ' We are accumulating rows of simple data
                For row As Integer = iFrom To iTo
                    DataSum += Data.List(row).Base.GetDbl
                Next
            Case TypeRD.E_SUBTYPE.STRUCTURE_TYPE
                If column = "" Then Throw New Exception("DataSum(): column parameter must contain a field name for list of structures.")
                ' The field name is checked on the first element only; later rows are read by
                ' FieldValue without a check.
                If Not Data.List(0).Structure.Contains(column) Then Throw New Exception("DataSum(): column parameter contains an unknown field name: " & column)
                For row As Integer = iFrom To iTo
                    DataSum += Data.List(row).Structure.FieldValue(column).Base.GetDbl
                Next
            Case TypeRD.E_SUBTYPE.LIST_TYPE
                If column = "" Then Throw New Exception("DataSum(): column parameter must contain a 0-based index for selecteding a column.")
                ' In the list-of-lists mode the column is read as a 0-based index, for example "2"
                ' sums the third item of each inner list.
                Dim column_index As Integer = CSafeInt(column)
                If column_index >= Data.List(0).List.Count Then Throw New Exception("DataSum(): column parameter is out of bound.")
                ' A negative index is clamped to column 0 after the upper-bound check against the
                ' first row's length.
                If column_index < 0 Then column_index = 0

                For row As Integer = iFrom To iTo
                    DataSum += Data.List(row).List(column_index).Base.GetDbl
                Next
            Case Else
                Throw New Exception("DataSum(): Unknown list item structure.")

        End Select

    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Assign structure field in a list with a single value or array value (or NOTHING special keyword)")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.PROFESSIONAL)> _
    Public Shared Function SetListField(ByVal list As FMValue, ByVal field As String, ByVal value As FMValue) As FMValue
        ' The argument list itself is not changed: fields are written on the elements of the clone
        ' assigned to SetListField.
        If Not list.IsListType Then Throw New Exception("SetListField: Argument is not of list type")
        Dim IsListMode As Boolean
        If value.IsListType Then
            IsListMode = True
            ' In list mode element i of value is written to element i of the list, so both must
            ' have the same count.
            If value.List.Count <> list.List.Count Then Throw New Exception("SetListField: list and value must have the same number of elements")
        End If
        Dim IsClearMode As Boolean
        ' The literal NOTHING, compared case-insensitively under Option Compare Text, switches to
        ' clearing the field instead of assigning.
        If value.IsBaseType AndAlso value.ToString = "NOTHING" Then IsClearMode = True

        SetListField = list.Clone
        For iElement As Integer = 0 To SetListField.List.Count - 1
            Dim ev As FMValue = SetListField.List(iElement)
            ' Structure, field presence and type compatibility are checked on the first element
            ' only, before anything is written to it.
            If iElement = 0 Then
                If Not ev.IsStructureType Then Throw New Exception("SetListField: list elements must be of structure type")
                If Not ev.Structure.Contains(field) Then Throw New Exception("SetListField: list elements must have field: " & field)
                If IsListMode Then
                    ' In list mode the type check uses value.List(0) as representative of all
                    ' values.
                    If Not ev.Structure.FieldValue(field).HasSameStructureOf(value.List(0)) Then Throw New Exception("SetListField: Mismatch type for element assignements (list value mode)")
                Else
                    If Not ev.Structure.FieldValue(field).HasSameStructureOf(value) Then Throw New Exception("SetListField: Mismatch type for element assignements (single value mode)")
                End If
            End If
            If IsListMode Then
                ' Each assigned value is a Clone, so the value argument is not shared with the
                ' stored fields.
                ev.Structure.AddField(field, value.List(iElement).Clone)
            Else
                If IsClearMode Then
                    ' Clear mode empties the existing field value in place instead of replacing
                    ' it.
                    ev.Structure.FieldValue(field).Clear()
                Else
                    ev.Structure.AddField(field, value.Clone)
                End If
            End If
        Next
        Return SetListField
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Lists")>
    <System.ComponentModel.Description("Return a decimated list where a filter is applied to a specific field in order to reduce the total elements count, ? * willcard accepted.")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.PROFESSIONAL)> _
    Public Shared Function FilterByFieldValue(ByVal list As FMValue, ByVal field As String, ByVal value As FMValue) As FMValue
        If list.SubType <> TypeRD.E_SUBTYPE.LIST_TYPE Then Throw New Exception("Only list values are accepted")
        ' An empty list is returned as the same object, not a clone.
        If list.List.Count = 0 Then Return list
        ' Only the first element is checked for structure type and field presence; the rest are
        ' assumed alike.
        If Not list.List(0).IsStructureType Then Throw New Exception("Only list of structured types are accepted")
        If Not list.List(0).Structure.Contains(field) Then Throw New Exception("Unknown or undefined field name: " & field)

        FilterByFieldValue = list.Clone
        ' The loop runs from the last index down to 0 so RemoveAt never shifts an element that has
        ' not been visited yet.
        For iElement As Integer = FilterByFieldValue.List.Count - 1 To 0 Step -1
            Dim ev As FMValue = FilterByFieldValue.List(iElement)
            Dim fv As FMValue = ev.Structure.FieldValue(field)
            ' EqualTo is called with True as its second argument; an element is removed when its
            ' field value does not match value.
            If Not fv.EqualTo(value, True) Then
                FilterByFieldValue.List.RemoveAt(iElement)
            End If
        Next
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Lists")>
    <System.ComponentModel.Description("Create an index for a specific field on a list of structures and return all available keys, this allow the use of a string index instead of a numeric index in arrays. Use empty field name to clear existing index")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.PROFESSIONAL)> _
    Public Shared Function ListCreateIndexByField(ByVal list As FMValue, ByVal field As String) As String()
        If list.SubType <> TypeRD.E_SUBTYPE.LIST_TYPE Then Throw New Exception("Only list values are accepted")
        ' Checks run only when the list has elements; an empty list goes straight to
        ' SetupHashTableForField.
        If list.List.Count > 0 Then
            If Not list.List(0).IsStructureType Then Throw New Exception("Only list of structured types are accepted")
            ' An empty field name skips the field check and is passed on unchanged to
            ' SetupHashTableForField.
            If field <> "" Then
                If Not list.List(0).Structure.Contains(field) Then Throw New Exception("Unknown or undefined field name: " & field)
            End If
        End If
        ' SetupHashTableForField is called on the list passed in, not on a clone, so the argument
        ' keeps the resulting hash table.
        Return list.List.SetupHashTableForField(field, True).ToArray
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Lists")>
    <System.ComponentModel.Description("Create an index for a specific field on a list of structures and return all available keys, this allow the use of a string index instead of a numeric index in arrays.")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.PROFESSIONAL)> _
    Public Shared Function ListGetActiveIndexFieldName(ByVal list As FMValue) As String
        If list.SubType <> TypeRD.E_SUBTYPE.LIST_TYPE Then Throw New Exception("Only list values are accepted")
        ' Returns the field of the index built by ListCreateIndexByField, or "" when the list has
        ' no hash table.
        If list.List.HasHashTable Then
            Return list.List.HashTableField
        End If
        Return ""
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Returns a string array containing all field names of the given structure")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)>
    Public Shared Function FieldNames(ByVal struct As FMValue) As String()
        If struct Is Nothing Then Throw New Exception("FieldNames: Missing structure argument")
        If struct.SubType <> TypeRD.E_SUBTYPE.STRUCTURE_TYPE Then Throw New Exception("FieldNames: Argument is not of structure type")
        Dim list As New ArrayList()
        Dim s As String
        ' Names are added in the order AllFieldNames yields them; the ArrayList is then turned
        ' into a typed String array.
        For Each s In struct.Structure.AllFieldNames
            list.Add(s)
        Next s
        Return CType(list.ToArray(GetType(String)), String())
    End Function
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Returns a string array containing structure field names filtered by patterns like a*,b* or tags like (DB_IGNORE), (EMPTY), (FILLED), (VALUE=<regexp>)")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function FieldNamesEx(ByVal struct As FMValue, ByVal FieldList As String, ByVal env As FMRuntimeEnv) As String()
        If struct Is Nothing Then Throw New Exception("FieldNames: Missing structure argument")
        If struct.SubType <> TypeRD.E_SUBTYPE.STRUCTURE_TYPE Then Throw New Exception("FieldNames: Argument is not of structure type")
        ' FieldList is split on commas without trimming; each token is either a parenthesised tag
        ' or a Like pattern.
        Dim parray As String() = FieldList.Split(",")
        Dim list As New ArrayList()
        Dim s As String = ""
        Dim SemEnv As FMSemanticEnv = env.GetSemanticEnv
        ' For each field the patterns are tried in order, and Exit For stops at the first match,
        ' so each field name is added at most once.
        For Each s In struct.Structure.AllFieldNames
            For Each p As String In parray
                ' A token in parentheses is a tag; for example "(EMPTY),cost*" selects empty
                ' fields plus any field starting with cost.
                If p.StartsWith("(") AndAlso p.EndsWith(")") Then
                    Dim fvalue As FMValue = struct.Structure.FieldValue(s)
                    If IsTagInString(p, "(EMPTY)") Then
                        If (Not fvalue.HasValue) Then
                            list.Add(s)
                            Exit For
                        End If
                    End If
                    If IsTagInString(p, "(FILLED)") Then
                        If (fvalue.HasValue) Then
                            list.Add(s)
                            Exit For
                        End If
                    End If
                    Dim fvalue_match As String = ""
                    ' DecodeTagInString returns True when the token holds a VALUE= tag and fills
                    ' fvalue_match with the regular expression, which is then matched against the
                    ' field's string form.
                    If (DecodeTagInString(p, "(VALUE=", fvalue_match)) Then
                        If (IsRegExpMatch(fvalue.ToString, fvalue_match)) Then
                            list.Add(s)
                            Exit For
                        End If
                    End If
                    ' A tag not handled above is looked up in the options of the field's semantic
                    ' definition, for example a field declared with (DB_IGNORE); fields with no
                    ' definition are skipped here.
                    Dim field As FMField = SemEnv.LookupField(struct.TypeName, s)
                    If (Not field Is Nothing) Then
                        If IsTagInString(field.Options, p) Then
                            ' add if the field has some specified option like (DB_IGNORE) 
                            list.Add(s)
                            Exit For
                        End If
                    End If
                Else
                    ' A plain token is a VB Like pattern: * and ? are wildcards, and the match
                    ' ignores case.
                    If s Like p Then
                        list.Add(s)
                        Exit For
                    End If
                End If
            Next p
        Next s
        Return CType(list.ToArray(GetType(String)), String())
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Returns a string array containing all field values of the given structure, optionally override current culture like en-US, use INV for invariant culture")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function FieldValues(ByVal struct As FMValue, Optional ByVal Culture As String = "") As String()
        If struct Is Nothing Then Throw New Exception("FieldValues: Missing structure argument")
        If struct.SubType <> TypeRD.E_SUBTYPE.STRUCTURE_TYPE Then Throw New Exception("FieldValues: Argument is not of structure type")
        Dim list As New ArrayList()
        Dim s As String
        Dim content As String
        Dim it As FMValue
        For Each s In struct.Structure.AllFieldNames
            it = struct.Structure.FieldValue(s)
            ' Only base-type fields yield a string; the first list or structure field met stops
            ' the whole call with an exception.
            Select Case it.SubType
                Case TypeRD.E_SUBTYPE.LIST_TYPE
                    Throw New Exception("FieldValues: Field " & s & " is a list, cannot extract value")
                Case TypeRD.E_SUBTYPE.STRUCTURE_TYPE
                    Throw New Exception("FieldValues: Field " & s & " is a structure, cannot extract value")
                Case Else
                    ' Culture is passed to GetStr, where an empty string uses the default culture;
                    ' per the attribute, INV selects the invariant culture.
                    content = it.Base.GetStr(Culture)
                    list.Add(content)
            End Select
        Next s
        Return CType(list.ToArray(GetType(String)), String())
    End Function
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Returns a string array containing structure field values filtered by a comma delimeted field list (willcard accepted)")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function FieldValuesEx(ByVal struct As FMValue, ByVal FieldList As String, Optional ByVal Culture As String = "") As String()
        If struct Is Nothing Then Throw New Exception("FieldValuesEx: Missing structure argument")
        If struct.SubType <> TypeRD.E_SUBTYPE.STRUCTURE_TYPE Then Throw New Exception("FieldValuesEx: Argument is not of structure type")
        ' Patterns are split on commas and not trimmed, so "a*, b*" tests " b*" with a leading
        ' space.
        Dim parray As String() = FieldList.Split(",")
        Dim list As New ArrayList()
        For Each s As String In struct.Structure.AllFieldNames
            For Each p As String In parray
                ' Exit For after a match makes each field contribute one value even if several
                ' patterns match it; results follow field order, not pattern order.
                If s Like p Then
                    Dim it As FMValue = struct.Structure.FieldValue(s)
                    Dim content As String
                    Select Case it.SubType
                        Case TypeRD.E_SUBTYPE.LIST_TYPE
                            Throw New Exception("FieldValuesEx: Field " & s & " is a list, cannot extract value")
                        Case TypeRD.E_SUBTYPE.STRUCTURE_TYPE
                            Throw New Exception("FieldValuesEx: Field " & s & " is a structure, cannot extract value")
                        Case Else
                            content = it.Base.GetStr(Culture)
                            list.Add(content)
                    End Select
                    Exit For
                End If
            Next p
        Next s
        Return CType(list.ToArray(GetType(String)), String())
    End Function
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Returns the value associated to a field of the given structure")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function FieldValue(ByVal struct As FMValue, ByVal field As String) As FMValue
        If struct Is Nothing Then Throw New Exception("FieldValue: Missing structure argument")
        If struct.SubType <> TypeRD.E_SUBTYPE.STRUCTURE_TYPE Then Throw New Exception("FieldValue: Argument is not of structure type")
        ' An unknown field raises an exception instead of returning an empty value.
        If Not struct.Structure.Contains(field) Then Throw New Exception("FieldValue: Field " & field & " is unknown")
        Dim globalfield As FMValue = struct.Structure.FieldValue(field)
        ' A Clone of the field value is returned rather than the stored FMValue.
        Return globalfield.Clone
    End Function
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Returns true if the field exist on the given structure")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function FieldExist(ByVal struct As FMValue, ByVal field As String) As Boolean
        If struct Is Nothing Then Throw New Exception("FieldExist: Missing structure argument")
        If struct.SubType <> TypeRD.E_SUBTYPE.STRUCTURE_TYPE Then Throw New Exception("FieldExist: Argument is not of structure type")
        Return struct.Structure.Contains(field)
    End Function
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Returns the name of the next field on the given structure with offset distance (1=next, -1=prev)")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function FieldNext(ByVal struct As FMValue, ByVal field As String, ByVal offset As Integer) As String
        If struct Is Nothing Then Throw New Exception("FieldNext: Missing structure argument")
        If struct.SubType <> TypeRD.E_SUBTYPE.STRUCTURE_TYPE Then Throw New Exception("FieldNext: Argument is not of structure type")
        Dim names As String() = struct.Structure.FieldNameArray
        Dim p As String = ""
        For i As Integer = 0 To names.Length - 1
            p = names(i)
            ' field is used as a Like pattern, so the first field name matching it,
            ' case-insensitively, is the anchor.
            If p Like field Then
                ' With fields a,b,c: field "b" and offset 1 gives "c", offset -2 gives position -1
                ' and so returns "".
                Dim pos As Integer = i + offset
                If pos < 0 Then Return ""
                If pos >= names.Length Then Return ""
                Return names(pos)
            End If
        Next
        ' "" is returned both when nothing matches and when the offset leaves the array.
        Return ""
    End Function
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Assign a structure with value taken from a string array matching a comma delimited field list like (a,b,c), index matching if FieldList is empty")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function FillStruct(ByVal struct As FMValue, ByVal ValueArray As FMValue, ByVal FieldList As String) As FMValue
        If struct Is Nothing Then Throw New Exception("FillStruct: Missing struct argument")
        If Not struct.IsStructureType Then Throw New Exception("FillStruct: Argument struct is not of structure type")
        If Not ValueArray.IsListType Then Throw New Exception("FillStruct: Argument ValueArray must be of list type")

        Dim clone As FMValue = struct.Clone
        ' An empty value array returns the clone unchanged, and then the names in FieldList are
        ' not checked.
        If ValueArray.List.Count = 0 Then Return clone

        Dim names As List(Of String)
        If FieldList = "" Then
            ' With an empty FieldList all fields are used in structure order, so value i goes to
            ' the i-th field.
            names = struct.Structure.FieldNameList
        Else
            names = New List(Of String)(FieldList.Split(","))
        End If

        Dim fi As Integer = 0
        For Each name As String In names
            ' Every listed name must exist, even the ones beyond the number of values, or the call
            ' throws.
            If Not struct.Structure.Contains(name) Then Throw New Exception("FillStruct: missing field with name " & name)
            ' For FieldList "x,y,z" and values [1,2], x gets 1, y gets 2 and z keeps its value;
            ' values beyond the name count are ignored.
            If fi < ValueArray.List.Count Then
                Dim v As FMValue = ValueArray.List(fi)
                clone.Structure.SetField(name, v)
            End If
            fi += 1
        Next

        Return clone
    End Function
    '-----------------------------------------------------------------------
    <System.ComponentModel.Category("Data/Structures")>
    <System.ComponentModel.Description("Assign one or more structure fields with a single value (or NOTHING special keyword) giving a fieldmask filter containing willcards (like cost*)")>
    <Configurator.RDAppContext.LicenseLevelAttribute(Configurator.RDAppContext.GlobalsRD.RDLicenseLevelEnum.ENTERPRISE)> _
    Public Shared Function SetStruct(ByVal struct As FMValue, ByVal fieldmask As String, ByVal fieldvalue As FMValue) As FMValue
        If struct Is Nothing Then Throw New Exception("SetStruct: Missing struct argument")
        ' An empty mask becomes "*" so every field is selected.
        If fieldmask = "" Then fieldmask = "*"

        ' IsSameString is called with True on the string form of fieldvalue, and its result
        ' enables clear mode for NOTHING.
        Dim IsClearMode As Boolean = GardeFen.VisualBasic.Utility.VBNetUtility.IsSameString(fieldvalue.ToString, "NOTHING", True)

        Select Case struct.SubType
            ' A structure falls through the Select to the clone-and-assign code below.
            Case TypeRD.E_SUBTYPE.STRUCTURE_TYPE
            Case TypeRD.E_SUBTYPE.LIST_TYPE
                For idx As Integer = 0 To struct.List.Count - 1
                    Dim it As FMValue = struct.List(idx)
                    Try
                        ' Each element is replaced by the clone returned from the recursive call,
                        ' so the list passed in is changed in place and returned as the same
                        ' object.
                        struct.List.SetItem(idx, SetStruct(it, fieldmask, fieldvalue))
                    Catch ex As Exception
                        Throw ex
                    End Try
                Next
                Return struct
            Case Else
                Throw New Exception("SetStruct: Argument is not of structure or list of structure type")
        End Select

        Dim clone As FMValue = struct.Clone

        ' Field names are read from the original structure, but every write goes to the clone.
        For Each name As String In struct.Structure.AllFieldNames
            If name Like fieldmask Then
                If IsClearMode Then
                    clone.Structure.FieldValue(name).Clear()
                Else
                    ' The assignment path follows the subtype of fieldvalue; any other subtype
                    ' leaves the matched field unchanged.
                    Select Case fieldvalue.SubType
                        Case TypeRD.E_SUBTYPE.BASE_TYPE
                            clone.Structure.FieldValue(name).Base.Set(fieldvalue)
                        Case TypeRD.E_SUBTYPE.LIST_TYPE
                            clone.Structure.FieldValue(name).List.Set(fieldvalue)
                        Case TypeRD.E_SUBTYPE.STRUCTURE_TYPE
                            clone.Structure.FieldValue(name).Structure.Set(fieldvalue)
                    End Select
                End If
            End If
        Next
        Return clone
    End Function

End Class
