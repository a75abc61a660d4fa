Option Strict On
Option Explicit On

Public Module HashTableUtility

#Region "Hashtable creation and read"

	''' <summary>
	''' Creates a case insensitive hashtable 
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	''' <history>
	'''     [Modified]  17-Feb-2006
	''' </history>
	Public Function CaseInsensitiveHashTable() As Hashtable
		' Keys compare ignoring case, culture-invariant, so "Name" and "NAME" are one entry.
		Return (New Hashtable(System.StringComparer.InvariantCultureIgnoreCase))
	End Function

	''' <summary>
	''' This function read the fields of the Hash table and returns then in the string form 
	''' </summary>
	''' <returns>retuns the fields in the Hash table as Emma field list style</returns>
	''' <remarks></remarks>
	Public Function HashTableToFieldList(ByVal Hash As Hashtable) As String
		' Order follows Hashtable enumeration, not insertion. It only pairs with
		' HashTableToValueList when both run on the same unchanged table. Keys must be strings. An
		' empty table gives "".
		Dim FieldList As String = ""
		Dim Field As String
		Dim HashCount As Integer
		Dim FieldCount As Integer
		HashCount = Hash.Count
		For Each Field In Hash.Keys
			FieldCount += 1
			' The separator goes only between items. Three keys give "a|b|c".
			FieldList = FieldList & Field & CStr(IIf(FieldCount < HashCount, "|", ""))
		Next
		Return (FieldList)
	End Function
	''' <summary>
	''' This function reads the values of the Hash table and returns them in a list
	''' </summary>
	''' <returns>Returns the fields in the Hash table as an Emma field list and value list styles.</returns>
	''' <remarks></remarks>
	Public Function HashTableToValueList(ByVal Hash As Hashtable) As String
		Dim FieldList As String = ""
		Dim Field As String
		Dim HashCount As Integer
		Dim FieldCount As Integer
		HashCount = Hash.Count
		For Each Field In (New ArrayList(Hash.Keys))
			FieldCount += 1
			FieldList = FieldList & CSafeStr(Hash.Item(Field)) & CStr(IIf(FieldCount < HashCount, "|", ""))
		Next
		Return (FieldList)
	End Function

    ''' <summary>
    ''' This function reads the passed in Field and Value data into the passed in hash table.
    ''' It uses the passed in Hashtable if there is one, else creates a new hash table and populates it with
    ''' field and value data.
    ''' </summary>
    ''' <param name="FieldList">Fields in EMMA Style as separated by "|"</param>
    ''' <param name="ValueList">Values for the fields as separated by "|"</param>
    ''' <param name="Hash">Hash Table to be populated</param>
    ''' <returns>Number of fields copied into the Hash table</returns>
    ''' <remarks></remarks>
    Public Function FieldAndValueToHashTable(ByVal FieldList As String, ByVal ValueList As String, ByRef Hash As Hashtable) As Integer
        ' A key or value containing "|" splits into extra entries, so the lists only round-trip
        ' without it.
        Return (FieldAndValueToHashTable(FieldList.Split("|"c), ValueList.Split("|"c), Hash))
    End Function

    ' This function reads the passed in Field and Value data into the passed in hash table.
    ' It uses the passed in Hashtable if there is one, else creates a new hash table and populates it with
    ' field and value data.
    '
    ' FieldList = Fields in EMMA Style as separated by "|", ValueList = Values for the fields as separated by "|",
    ' Hash = Hash Table to be populated
    Public Function FieldAndValueToHashTable(ByVal FieldArray As String(), ByVal ValueArray As String(), ByRef Hash As Hashtable) As Integer
        Dim i As Integer
        ' Hash must already exist and is filled in place. ValueArray needs at least as many
        ' entries as FieldArray, and extra values are ignored. With a duplicate field the last
        ' value wins, yet the returned count includes every duplicate.
        For i = 0 To FieldArray.Length - 1
            If (Hash.ContainsKey(FieldArray(i))) Then
                Hash(FieldArray(i)) = ValueArray(i)
            Else
                Hash.Add(FieldArray(i), ValueArray(i))
            End If
        Next i

        Return (FieldArray.Length)
    End Function

    ''' <summary>
    ''' This function reads a hash table and returns a field and values array
    ''' </summary>
    ''' <param name="Hash">Hash Table</param>
    ''' <param name="FieldArray">Field array output (this is dynamically allocated</param>
    ''' <param name="ValueArray">An array containing the values in Hash table</param>
    ''' <returns>Number of fields in the hash table</returns>
    ''' <remarks></remarks>
    Public Function HashTableToFieldAndValueArrays(ByVal Hash As Hashtable, ByRef FieldArray() As String, ByRef ValueArray() As String) As Integer
        Dim count As Integer = Hash.Keys.Count
        Dim i As Integer = 0
        ' For an empty table, ReDim to -1 yields zero-length arrays and the result is 0.
        ReDim FieldArray(count - 1)
        ReDim ValueArray(count - 1)
        ' Keys must be strings, otherwise CopyTo into a String array throws.
        Hash.Keys.CopyTo(FieldArray, 0)
        For Each s As String In FieldArray
            ValueArray(i) = CSafeStr(Hash(s))
            i += 1
        Next
        Return (count)
    End Function

    ''' <summary>
    ''' Returns a string based on a given field name in a hashtable
    ''' </summary>
    ''' <param name="Hash"></param>
    ''' <param name="fieldName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SafeGetStrValue(ByVal Hash As Hashtable, ByVal fieldName As String) As String
        ' Nothing means the key is absent.
        If (Hash.ContainsKey(fieldName)) Then Return CSafeStr(Hash.Item(fieldName))
        Return Nothing
    End Function

    Public Function SafeGetBoolValue(ByVal Hash As Hashtable, ByVal fieldName As String) As Boolean?
        ' A Nothing result means the key is absent. A present key always yields a value.
        If (Hash.ContainsKey(fieldName)) Then Return CSafeBool(Hash.Item(fieldName))
        Return Nothing
    End Function
    Public Function SafeGetIntValue(ByVal Hash As Hashtable, ByVal fieldName As String) As Integer?
        If (Hash.ContainsKey(fieldName)) Then Return CSafeInt(Hash.Item(fieldName))
        Return Nothing
    End Function
    Public Function SafeGetDblValue(ByVal Hash As Hashtable, ByVal fieldName As String) As Double?
        If (Hash.ContainsKey(fieldName)) Then Return CSafeDbl(Hash.Item(fieldName))
        Return Nothing
    End Function

    Public Sub AddOrUpdateValue(ByVal Hash As Hashtable, ByVal fieldName As String, ByVal value As Object)
        If (Hash.ContainsKey(fieldName)) Then
            Hash.Item(fieldName) = value
        Else
            Hash.Add(fieldName, value)
        End If
    End Sub

    Public Function SafeGetStrListValue(ByVal Hash As Hashtable, ByVal fieldName As String) As List(Of String)
        Dim lst As List(Of String)
        If (Hash.ContainsKey(fieldName)) Then
            Dim o As Object = Hash.Item(fieldName)
            ' Only a String() value is converted. Any other type returns Nothing, just as a
            ' missing key does.
            If (TypeOf (o) Is String()) Then
                Dim listobj As String() = CType(o, String())
                lst = New List(Of String)(listobj)
                Return lst
            End If
        End If
        Return Nothing
    End Function

#End Region


End Module
