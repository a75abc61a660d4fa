' Keeps an ordered list of key/object entries that acts as a scoped symbol table: later entries
' shadow earlier ones with the same key, and lookups ignore case. EnterScope records the current
' entry count on a stack, and LeaveScope pops it and removes every entry added since, so calls
' must be paired and nested. Get and ContainsKey consult a case-insensitive key-to-index cache
' before scanning the list. Add points the cache at the appended entry, while AddWithGlobalScope
' points it at index 0 after shifting every cached index and nonzero scope mark. EnterScope clears
' the cache, as does any LeaveScope that removes entries.
#Region " Imports "

Imports System.Collections
Imports System.Collections.Specialized
Imports GardeFen.VisualBasic.Utility.VBNetUtility

#End Region

''' <summary>
''' Its constructor is Friend, so instances come only from subclasses such as FMSymbolTable.
''' </summary>
Public MustInherit Class FMTable

#Region " Private Class TableEntry "
    ''' <summary>
    ''' Immutable key/object pair; the key is stored exactly as given, and case is handled only at
    ''' lookup.
    ''' </summary>
    Private Class TableEntry

        Public Sub New(ByVal sKey As String, ByVal oObj As Object)
            m_key = sKey
            m_obj = oObj
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return Me.m_key
            End Get
        End Property

        Public ReadOnly Property Obj() As Object
            Get
                Return m_obj
            End Get
        End Property

        Private ReadOnly m_key As String
        Private ReadOnly m_obj As Object
    End Class
#End Region

#Region " private variables "
    ' Class-level Constants
    Private Const FMTable_Size_Def As Integer = 256

    ''' <summary>
    ''' Entries in insertion order; a higher index is a more recent entry and wins lookups for its
    ''' key.
    ''' </summary>
    Private ReadOnly m_table As ArrayList 'FMTable.TableEntry
    ''' <summary>
    ''' Each value is the table count at the matching EnterScope, which is the index where that
    ''' scope's first entry goes.
    ''' </summary>
    Private ReadOnly m_scopeStack As Stack ' of Integers
    ''' <summary>
    ''' Maps a key to the index of the entry lookups should return, case-insensitively, so 'Foo' and
    ''' 'FOO' share one slot; a missing key still falls back to scanning m_table.
    ''' </summary>
    Private ReadOnly m_KeyCache As Hashtable ' of Integers, Stores the Index location

#End Region

    Friend Sub New()
        MyBase.New()
        ' These are initial capacities only; both collections grow as needed.
        m_table = New ArrayList(FMTable_Size_Def)
        m_scopeStack = New Stack
        m_KeyCache = CollectionsUtil.CreateCaseInsensitiveHashtable(FMTable_Size_Def)
    End Sub

    ''' <summary>
    ''' Returns the object of the most recent entry whose key matches ignoring case, or Nothing for
    ''' a null or absent key. A cache hit is used without comparing keys; on a miss the scan runs
    ''' from the last entry back, so the newest shadowing entry is found first and its index is
    ''' cached. E.g. entries [x→1, y→2, X→3]: Get("x") checks index 2 first, matches X, caches 2 and
    ''' returns 3.
    ''' </summary>
    Friend Function [Get](ByVal key As String) As Object
#If DEBUG Then
        Dim sCurMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim sErrMsg As String = ""
#End If
        Try
            Dim t As FMTable.TableEntry
            Dim i As Integer

            If key Is Nothing Then Return Nothing

            'Check the cache
10:             If m_KeyCache.ContainsKey(key) Then
20:                 i = CType(m_KeyCache.Item(key), Integer)
#If DEBUG Then
                ' Debug-only check that the cached index still lies inside the table.
                If i < 0 OrElse i >= m_table.Count Then
                    sErrMsg = "Corrupt table cache!"
                    Throw New Exception(sErrMsg & " Key= " & key & " Obj not found in symboltable.")
                End If
#End If
30:                 t = CType(m_table.Item(i), FMTable.TableEntry)
                Return t.Obj
            End If

40:             For i = m_table.Count - 1 To 0 Step -1
50:                 t = CType(m_table.Item(i), FMTable.TableEntry)
70:                 If String.Equals(key, t.Key, StringComparison.InvariantCultureIgnoreCase) Then
                    SyncLock m_KeyCache.SyncRoot
                        ' Rechecked inside the lock because Hashtable.Add throws when the key is
                        ' already present.
                        If Not m_KeyCache.ContainsKey(key) Then
                            'Add to cache
80:                             m_KeyCache.Add(key, i)
                        End If
                    End SyncLock
                    Return t.Obj
                End If
            Next


        Catch exp As Exception
#If DEBUG Then
            sErrMsg &= sCurMethod & " " & exp.Message
#End If
            ErrHandlerRaise(exp, "")
        End Try
        'If it comes to this point, then there is a problem
        Return Nothing
    End Function

    ''' <summary>
    ''' Appends the entry even when the key already exists, so the new one shadows the old until a
    ''' LeaveScope removes it, and points the cache at the new index. A null key raises an exception
    ''' that is handed to ErrHandlerRaise.
    ''' </summary>
    Friend Sub Add(ByVal key As String, ByVal itm As Object)
#If DEBUG Then
        Dim sCurMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim sErrMsg As String = ""
#End If
        Try
10:             If key Is Nothing Then
                Throw New Exception("key of table is nothing!")
            End If
20:             Dim t As New FMTable.TableEntry(key, itm)

30:             Dim i As Integer = m_table.Add(t)

35:             If Not m_KeyCache.ContainsKey(key) Then
                'The * Purpose * of this method is to add to the table
                'Add to cache - new symbol no earlier symbol of name exists
40:                 m_KeyCache.Add(key, i)
            Else
50:                 m_KeyCache.Item(key) = i
            End If
        Catch exp As Exception
#If DEBUG Then
            sErrMsg &= sCurMethod & " (No of entries= " & m_table.Count & ") " & exp.Message
#End If
            ErrHandlerRaise(exp, "")
        End Try
    End Sub

    ''' <summary>
    ''' With ReplaceLast False, an empty table, or a last entry with a different key, this is a
    ''' plain Add. Otherwise the last entry is overwritten in place, so the count and every index
    ''' stay the same and the cache and scope marks need no update. E.g. keys [a, b] plus (b, v,
    ''' True) gives [a, b→v]; plus (a, v, True) gives [a, b, a→v].
    ''' </summary>
    Friend Sub Add(ByVal key As String, ByVal itm As Object, ByVal ReplaceLast As Boolean)
#If DEBUG Then
        Dim sCurMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim sErrMsg As String = ""
#End If
        Try
10:             If key Is Nothing Then
                Throw New Exception("key of table is nothing!")
            End If

20:             If Not ReplaceLast Then
                Me.Add(key, itm)
                Return
            End If
            'Add to the symboltable if table is empty or if
            'preceeding symbol name is not the same
30:             If m_table.Count = 0 Then
                Me.Add(key, itm)
                Return
            End If
40:             If CType(m_table.Item(m_table.Count - 1), FMTable.TableEntry).Key <> key Then
                ' This uses the <> operator rather than the case-insensitive comparison of the
                ' lookups, so case handling here follows the Option Compare setting.
                Me.Add(key, itm)
                Return
            End If

50:             Dim t As New FMTable.TableEntry(key, itm)

            'Purpose of this method is to replace the last entry in the table - Check shall done before calling
60:             m_table.Item(m_table.Count - 1) = t
        Catch exp As Exception
#If DEBUG Then
            sErrMsg &= sCurMethod & " (No of entries= " & m_table.Count & ") " & exp.Message
#End If
            ErrHandlerRaise(exp, "")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the entry at index 0, below every scope whose mark is above zero, so leaving those
    ''' scopes never removes it. All existing entries shift up by one, so cached indexes and scope
    ''' marks are shifted to match before the key is cached at 0.
    ''' </summary>
    Friend Sub AddWithGlobalScope(ByVal key As String, ByVal itm As Object)
#If DEBUG Then
        Dim sCurMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim sErrMsg As String = ""
#End If
        Try
10:             If key Is Nothing Then
                Throw New Exception("key of table is nothing!")
            End If

20:             Dim t As New FMTable.TableEntry(key, itm)
30:             m_table.Insert(0, t)
            SyncLock m_KeyCache.SyncRoot
                Dim sCurKey As String
                ' Keys are copied first because assigning through the Hashtable indexer while
                ' enumerating its Keys collection would invalidate the enumerator.
                Dim lstKeys As New ArrayList(m_KeyCache.Keys)
40:                 For Each sCurKey In lstKeys
#If DEBUG Then
                    sErrMsg = "Key exists in cache? " & m_KeyCache.ContainsKey(sCurKey) & " LN= 142."
#End If
50:                     m_KeyCache.Item(sCurKey) = CType(m_KeyCache.Item(sCurKey), Integer) + 1
                Next
            End SyncLock

            ' Moving the marks into tmpScopeStack reverses them and moving them back restores
            ' the order. Every mark past index 0 moves up by one with the entries it points at; a
            ' mark of 0 keeps its value, so the new entry belongs to the scope starting there.
            ' E.g. bottom-to-top [0, 5, 9] becomes [0, 6, 10] and [2, 5] becomes [3, 6].
            Dim tmpScopeStack As New Stack
            '1. Get scope stack into tmpScopeStack
            '2. Add the code for updating the table private member
60:             While (m_scopeStack.Count > 0)
                Dim iMark As Integer = CType(m_scopeStack.Pop, Integer)
                If iMark > 0 Then
70:                     tmpScopeStack.Push(iMark + 1)
                Else
                    'a scope starting at the first entry, so do not increment the value
80:                     tmpScopeStack.Push(iMark)
                End If
            End While
            '3. Rebuild the original stack
            While (tmpScopeStack.Count > 0)
90:                 m_scopeStack.Push(CType(tmpScopeStack.Pop, Integer))
            End While

            ' Caching index 0 makes Get and ContainsKey resolve this key to the new front entry,
            ' even if a later entry has the same key, until the cache is next cleared.
            SyncLock m_KeyCache.SyncRoot
100:                If Not m_KeyCache.ContainsKey(key) Then
                    'The * Purpose * of this method is to add to the table
                    'Add to cache - new symbol no earlier symbol of name exists
110:                    m_KeyCache.Add(key, 0)
                Else
120:                    m_KeyCache.Item(key) = 0
                End If
            End SyncLock
        Catch exp As Exception
#If DEBUG Then
            sErrMsg &= sCurMethod & " (No of entries= " & m_table.Count & ") " & exp.Message
#End If
            ErrHandlerRaise(exp, "")
        End Try
    End Sub


    ''' <summary>
    ''' Returns the objects in table order, oldest first, shadowed ones included; an empty table
    ''' gives a zero-length array because the bounds become 0 To -1.
    ''' </summary>
    Friend Function AllValues() As Object()
        Try
            Dim iIndex As Integer
            Dim objAllValues(0 To m_table.Count - 1) As Object
            For iIndex = 0 To m_table.Count - 1
                objAllValues(iIndex) = DirectCast(m_table.Item(iIndex), FMTable.TableEntry).Obj
            Next
            Return objAllValues
        Catch exp As Exception
            ErrHandlerRaise(exp, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every key in table order, duplicates included.
    ''' </summary>
    Friend Function AllKeys() As String()
        Try
            Dim result As New List(Of String)
            For Each tE As FMTable.TableEntry In m_table
                result.Add(tE.Key)
            Next
            Return result.ToArray
        Catch exp As Exception
            ErrHandlerRaise(exp, "")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns each distinct key once, at the position of its last occurrence and in table order.
    ''' Walking backwards and inserting at the front means the first sighting of a key is its newest
    ''' one. E.g. [a, b, a] gives [b, a]. ArrayList.Contains compares case-sensitively, so 'a' and
    ''' 'A' are both listed.
    ''' </summary>
    Friend Function AllUniqueScopeKeys() As String()
        Dim sCurKey As String
        Dim iIndex As Integer

        Try
            Dim result As New ArrayList
10:             For iIndex = m_table.Count - 1 To 0 Step -1
20:                 sCurKey = DirectCast(m_table.Item(iIndex), FMTable.TableEntry).Key
30:                 If Not result.Contains(sCurKey) Then
                    result.Insert(0, sCurKey)
                End If
            Next
            Return CType(result.ToArray(GetType(String)), String())
        Catch exp As Exception
            ErrHandlerRaise(exp, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' True for a cached key or, failing that, any entry whose key has the same length and matches
    ''' ignoring case; unlike Get it neither prefers newer entries nor fills the cache. If
    ''' ErrHandlerRaise returns after an exception, the function ends without a Return and so yields
    ''' False.
    ''' </summary>
    Friend Function ContainsKey(ByVal key As String) As Boolean
#If DEBUG Then
        Dim sCurMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim sErrMsg As String = ""
#End If
        Try
            Dim iIndex As Integer
            Dim t As FMTable.TableEntry

            If key Is Nothing Then Return False

            'Check the cache

10:             If m_KeyCache.ContainsKey(key) Then
                Return True
            End If

100:            For iIndex = 0 To m_table.Count - 1
110:                t = CType(m_table.Item(iIndex), FMTable.TableEntry)
                'Function should be length sensitive and case insensitive
120:                If t.Key.Length = key.Length Then
150:                    If String.Compare(t.Key, key, True) = 0 Then
                        Return True
                    End If
                End If
            Next
            Return False
        Catch exp As Exception
#If DEBUG Then
            sErrMsg &= sCurMethod & " (No of entries= " & m_table.Count & ") " & exp.Message
#End If
            ErrHandlerRaise(exp, "")
        End Try
    End Function

    ''' <summary>
    ''' Opens a scope by pushing the current count as its start index, so entries added from now on
    ''' belong to it; the cache is cleared at the same time.
    ''' </summary>
    Friend Sub EnterScope()
        SyncLock m_KeyCache.SyncRoot
            m_KeyCache.Clear()
            m_scopeStack.Push(m_table.Count)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Closes the innermost scope by popping its start index and removing every entry at or above
    ''' it, which uncovers the keys those entries shadowed. E.g. with 10 entries and a mark of 7,
    ''' indexes 7 to 9 go and 7 entries remain. Each call must pair with an EnterScope; popping an
    ''' empty stack throws InvalidOperationException, which is handed to ErrHandlerRaise.
    ''' </summary>
    Friend Sub LeaveScope()
#If DEBUG Then
        Dim sCurMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim sErrMsg As String = ""
#End If
        Try
            Dim iStartIndex As Integer
            SyncLock m_KeyCache.SyncRoot
#If DEBUG Then
                sErrMsg = "IScope Stack Size is Weird? " & m_scopeStack.Count & " At the end of LeaveScope. " & vbCrLf & "LN= 217"
                Debug.Assert(Not (m_scopeStack.Count = 0), sErrMsg)
#End If
10:                 iStartIndex = CType(m_scopeStack.Pop, Integer)
#If DEBUG Then
                Debug.Assert(iStartIndex <= m_table.Count, "LN= 225 " & (m_scopeStack.Count + 1) & vbCrLf & "Scope is Weird?")
#End If
20:                 If iStartIndex = m_table.Count Then
                    ' Nothing was added in this scope, so the table and cache are left as they
                    ' are.
                    Return
                End If
#If DEBUG Then
                Debug.Assert(iStartIndex >= 0, "iStartIndex cannot be less than zero!" & "LN= 231 " & (m_scopeStack.Count + 1))
#End If
30:                 m_table.RemoveRange(iStartIndex, m_table.Count - iStartIndex)
                'Cache is definitely invalid now
40:                 m_KeyCache.Clear()
            End SyncLock
        Catch exp As Exception
#If DEBUG Then
            sErrMsg &= sCurMethod & " (No of entries= " & m_table.Count & ") " & exp.Message
#End If
            ErrHandlerRaise(exp, "")
        End Try
    End Sub


End Class
