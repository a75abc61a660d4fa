' Shared helpers that take a variable-reference expression, resolve it against the semantic
' environment (types) or the runtime environment (values), and then either report its type or
' change the value it evaluates to. Each mutating method follows the same path: reject expressions
' whose ExpType is not EXP_VAR, evaluate the reference with FBLExps.Eval, stop if resultItem has
' failed, then call CopyFrom or list operations on the returned FMValue rather than storing a new
' value back through the runtime environment. Validation problems are reported through the ByRef
' ResultItem via ResultItem.Fail, while exceptions are routed to ErrHandlerRaise.
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDAppContext.ResultItem
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD


Public Class FBLVars
    ''' <summary>
    ''' Resolves the variable's declared type by TypeName in semEnv; an unknown type returns Nothing
    ''' without raising or reporting a failure, otherwise FMType.GetEmptyFMValue builds the empty
    ''' value for that type.
    ''' </summary>
    Public Shared Function GetEmptyFMValue(ByVal var As FMVar, ByVal semEnv As FMSemanticEnv) As FMValue
        Const cThisFun As String = "GetEmptyFMValue(var)"
        Dim errStep As Integer

        Try
            errStep = 10
            Dim typOfVar As FMType
            typOfVar = semEnv.LookupType(var.TypeName)
            If typOfVar Is Nothing Then
                Return Nothing
            End If

            errStep = 20
            Return FMType.GetEmptyFMValue(typOfVar, semEnv)

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function


    ''' <summary>
    ''' Reads the variable straight from the runtime environment by name, with no type lookup or
    ''' reference checks.
    ''' </summary>
    Public Shared Function GetCurrentValue(ByVal varName As String, ByVal runtimeEnv As FMRuntimeEnv) As FMValue
        Try
            Return runtimeEnv.GetVar(varName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Returns the static type of a variable reference using only the semantic environment; it
    ''' returns Nothing with a failed resultItem for a non-variable expression, an empty reference
    ''' text, or a reference FBLExps.Check cannot type.
    ''' </summary>
    Public Shared Function LookupVarRefType(ByVal expRef As SFMExp, ByVal semEnv As FMSemanticEnv, ByRef resultItem As ResultItem) As FMType
        Const cThisFun As String = "LookupVarRefType(expRef, semEnv, resultItem)"
        Dim errStep As Integer

        Try
            errStep = 50
            If expRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resultItem = ResultItem.Fail("var reference needed")
                Return Nothing
            End If

            errStep = 70
            If expRef.Text = "" Then
                resultItem = ResultItem.Fail("empty var reference")
                Return Nothing
            End If

            errStep = 100
            Dim varType As FMType
            varType = FBLExps.Check(expRef, semEnv, False, Nothing, resultItem)
            ' A failure message already set by Check is kept; the generic "unknown type" message
            ' is written only when Check returned Nothing without failing.
            If varType Is Nothing AndAlso resultItem.IsFail = False Then resultItem = ResultItem.Fail("Var reference have unknown type")
            Return varType

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Same checks as LookupVarRefType, but answers with a Boolean instead of the type.
    ''' </summary>
    Public Shared Function CheckVarRef(ByVal expRef As SFMExp, ByVal semEnv As FMSemanticEnv, ByRef resultItem As ResultItem) As Boolean
        Const cThisFun As String = "CheckVarRef(expRef, semEnv, resultItem)"
        Dim errStep As Integer

        Try
            errStep = 50
            If expRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resultItem = ResultItem.Fail("var reference needed")
                Return False
            End If

            errStep = 70
            ' Unlike LookupVarRefType, an empty reference is accepted here: the method returns
            ' True and leaves resultItem untouched.
            If expRef.Text = "" Then
                Return True
            End If

            errStep = 100
            Dim varType As FMType
            varType = FBLExps.Check(expRef, semEnv, False, Nothing, resultItem)
            If varType Is Nothing Then
                If resultItem.IsFail = False Then resultItem = ResultItem.Fail("Var reference have unknown type")
                Return False
            End If

            Return True

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Assigns by copying value into the FMValue the reference evaluates to, through CopyFrom,
    ''' rather than replacing that object.
    ''' </summary>
    Public Shared Sub SetVal(ByVal expRef As SFMExp, ByVal value As FMValue, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByRef resItem As ResultItem)
        Const cThisFun As String = "SetVal(expRef, value, semEnv, ruNEnv, resItem)"
        Dim errStep As Integer

        Try
            errStep = 10
            If expRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resItem = ResultItem.Fail("var reference needed (" & expRef.Text & ")")
                Return
            End If

            errStep = 20
            Dim x As FMValue
            x = FBLExps.Eval(False, expRef, Nothing, semEnv, runEnv, resItem)
            If resItem.IsFail Then Return

            errStep = 30
            x.CopyFrom(value, "", semEnv, resItem)

            errStep = 40
            ' When the copy fails, the reference text is prefixed onto the message, so a failure
            ' on variable total reads "total --> <original message>".
            If resItem.IsFail And expRef.ExpType = E_EXP_TYPE.EXP_VAR Then
                errStep = 50
                resItem.AppendMsgHead(expRef.Text & " --> ")
            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one field of a structure variable: the evaluated value must be a structure type and
    ''' must already contain the field, and the new value is copied into that field's existing
    ''' FMValue.
    ''' </summary>
    Public Shared Sub SetField(ByVal expRef As SFMExp, ByVal field As String, ByVal value As FMValue, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByRef resItem As ResultItem)
        Const cThisFun As String = "SetField(expRef, field, value, semEnv, runEnv, resItem)"
        Dim errStep As Integer

        Try
            errStep = 10
            If expRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resItem = ResultItem.Fail("var reference needed (" & expRef.Text & ")")
                Return
            End If

            errStep = 20
            Dim x As FMValue
            x = FBLExps.Eval(False, expRef, Nothing, semEnv, runEnv, resItem)
            If resItem.IsFail Then Return

            errStep = 30
            If x.IsStructureType = False Then
                resItem = ResultItem.Fail("reference to a structure needed (" & expRef.Text & ")")
                Return
            End If

            errStep = 40
            If x.Structure.Contains(field) = False Then
                resItem = ResultItem.Fail("reference to a missing field (" & expRef.Text & "." & field & ")")
                Return
            End If

            errStep = 50
            x.Structure.FieldValue(field).CopyFrom(value, semEnv, resItem)

            errStep = 60
            ' The prefix names both variable and field, e.g. "order.qty --> <original message>".
            If resItem.IsFail And expRef.ExpType = E_EXP_TYPE.EXP_VAR Then
                resItem.AppendMsgHead(expRef.Text & "." & field & " --> ")
            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts into a list variable. With no position, the value is appended; a non-negative
    ''' position up to Count inserts there; a position past Count first pads the list with empty
    ''' items of the list's item type. A value whose type matches the list variable's own type is
    ''' merged element by element instead of being nested as a single item.
    ''' </summary>
    Public Shared Sub AddValueToList(ByVal varRef As SFMExp, ByVal valueToAdd As FMValue, ByVal posToAdd As FMValue, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByRef resultItem As ResultItem)
        Const cThisFun As String = "AddValueToList(varRef, valueToAdd, posToAdd, semEnv, runEnv, resultItem)"
        Dim errStep As Integer

        Try
            errStep = 50
            If varRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resultItem = ResultItem.Fail("list var reference needed")
            End If

            errStep = 100
            Dim varVal As FMValue
            varVal = FBLExps.Eval(False, varRef, Nothing, semEnv, runEnv, resultItem)

            errStep = 200
            If resultItem.IsFail Then Return

            errStep = 400
            If varVal.SubType <> E_SUBTYPE.TY_LIST Then
                resultItem = ResultItem.Fail(varRef.Text & " is not " & Support.GetDescriptionFromEnum(E_SUBTYPE.TY_LIST))
                Return
            End If

            ' True when valueToAdd has the same type as the target list itself, i.e. it is a list
            ' of the same kind whose elements should be spliced in.
            Dim valueToAddIsList As Boolean = valueToAdd.HasSameTypeOf(varVal)
            If posToAdd Is Nothing Then
                ' add to tail
                If valueToAddIsList Then
                    errStep = 500
                    ' merge values
                    varVal.List.AddRange(valueToAdd.List.AllValues)
                Else
                    errStep = 510
                    varVal.List.Add(valueToAdd)
                End If
                Return
            End If

            ' int position
            Dim intPos As Integer
            intPos = posToAdd.Base.GetInt()
            If intPos < 0 Then
                errStep = 600
                resultItem = ResultItem.Fail("Position must be non negative.")
                Return
            End If
            ' Position Count is a valid insert point and acts as an append: with 3 items, position
            ' 3 adds at the end, while position 1 shifts the old items 1 and 2 one place right.
            If intPos <= varVal.List.Count Then
                If valueToAddIsList Then
                    errStep = 700
                    ' در این موقعیت ادغام می شود
                    varVal.List.InsertAt(intPos, valueToAdd.List)
                Else
                    errStep = 710
                    varVal.List.InsertAt(intPos, valueToAdd)
                End If
                Return
            End If

            ' اضافه کردن عناصر خالی
            errStep = 800
            Dim idx As Integer
            ' Padding example: with 2 items and position 5, idx runs 2 to 4 and adds three empty
            ' items, making Count 5, so the InsertAt below places the value at index 5. The item
            ' type is looked up again on each pass.
            For idx = varVal.List.Count To posToAdd.Base.GetInt() - 1
                errStep = 810
                Dim typ As FMType
                typ = semEnv.LookupType(varVal.List.ItemListTypeName)

                errStep = 820
                Dim newVal As FMValue
                newVal = FMType.GetEmptyFMValue(typ, semEnv)

                varVal.List.Add(newVal)
            Next

            If valueToAddIsList Then
                errStep = 850
                varVal.List.InsertAt(intPos, valueToAdd.List)
            Else
                errStep = 860
                varVal.List.InsertAt(intPos, valueToAdd)
            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the list element at a position, or, if the position is past the end, pads with
    ''' empty values and appends so the value lands exactly at that index. Unlike AddValueToList, a
    ''' list value is stored as a single element, never merged, and a position must always be
    ''' supplied because posToAdd.Base is read directly.
    ''' </summary>
    Public Shared Sub ReplaceValueToList(ByVal varRef As SFMExp, ByVal valueToAdd As FMValue, ByVal posToAdd As FMValue, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByRef resultItem As ResultItem)
        Const cThisFun As String = "ReplaceValueToList(varRef, valueToAdd, posToAdd, semEnv, runEnv, resultItem)"
        Dim errStep As Integer

        Try
            errStep = 50
            If varRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resultItem = ResultItem.Fail("var reference needed")
            End If

            errStep = 100
            Dim varVal As FMValue
            varVal = FBLExps.Eval(False, varRef, Nothing, semEnv, runEnv, resultItem)

            errStep = 200
            If resultItem.IsFail Then Return

            errStep = 400
            If varVal.SubType <> E_SUBTYPE.TY_LIST Then
                resultItem = ResultItem.Fail(varRef.Text & " is not " & Support.GetDescriptionFromEnum(E_SUBTYPE.TY_LIST))
                Return
            End If

            ' int position
            If posToAdd.Base.GetInt() < 0 Then
                errStep = 600
                resultItem = ResultItem.Fail("Position must be non negative.")
                Return
            End If

            ' Positions 0 to Count-1 replace in place; Count itself falls through to the padding
            ' loop, which then runs zero times and simply appends.
            If posToAdd.Base.GetInt() < varVal.List.Count Then
                errStep = 700
                varVal.List.SetItem(posToAdd.Base.GetInt(), valueToAdd)
                Return
            End If

            errStep = 800
            Dim idx As Integer
            ' Example: with 2 items and position 4, idx runs 2 and 3 to add two empty values
            ' (Count becomes 4), then the Add below puts valueToAdd at index 4. The padding type
            ' here comes from valueToAdd.TypeName.
            For idx = varVal.List.Count To posToAdd.Base.GetInt() - 1
                Dim typ As FMType
                typ = semEnv.LookupType(valueToAdd.TypeName)

                Dim newVal As FMValue
                newVal = FMType.GetEmptyFMValue(typ, semEnv)

                varVal.List.Add(newVal)

            Next
            varVal.List.Add(valueToAdd)

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes one element and returns it; a missing position means the last element. On any
    ''' failure it returns Nothing and sets resultItem.
    ''' </summary>
    Public Shared Function RemoveFromList(ByVal varRef As SFMExp, ByVal posToRemove As FMValue, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByRef resultItem As ResultItem) As FMValue
        Const cThisFun As String = "RemoveFromList(varRef, posToRemove,semEnv, runEnv, resultItem)"
        Dim errStep As Integer

        Try
            errStep = 10
            If varRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resultItem = ResultItem.Fail("list var reference needed")
            End If

            errStep = 20
            Dim varVal As FMValue
            varVal = FBLExps.Eval(False, varRef, Nothing, semEnv, runEnv, resultItem)

            errStep = 30
            If resultItem.IsFail Then Return Nothing

            errStep = 40
            If varVal.SubType <> E_SUBTYPE.TY_LIST Then
                resultItem = ResultItem.Fail(varRef.Text & " is not " & Support.GetDescriptionFromEnum(E_SUBTYPE.TY_LIST))
                Return Nothing
            End If

            errStep = 45
            Dim pos As Integer
            If posToRemove Is Nothing Then
                ' On an empty list this gives -1, which the bounds check below reports as "index
                ' -1 out of bounds".
                pos = varVal.List.Count - 1
            Else
                pos = posToRemove.Base.GetInt()
            End If

            errStep = 50
            ' Valid indexes are 0 to Count-1; with 3 items, position 3 fails with "index 3 out of
            ' bounds".
            If pos < 0 OrElse pos > varVal.List.Count - 1 Then
                resultItem = ResultItem.Fail("index " & pos & " out of bounds")
                Return Nothing
            End If

            Dim removedVal As FMValue
            removedVal = Nothing

            errStep = 60
            ' The element is read before RemoveAt so it can be handed back to the caller.
            removedVal = varVal.List.Item(pos)

            errStep = 70
            varVal.List.RemoveAt(pos)

            Return removedVal

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Removes every element for which the predicate expression removeExp evaluates to true,
    ''' binding each element as the "me" variable while it is tested, and returns the removed
    ''' elements (an empty list when nothing matches or a check fails).
    ''' </summary>
    Public Shared Function RemoveFromListByExp(ByVal varRef As SFMExp, ByVal removeExp As SFMExp, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByRef resultItem As ResultItem) As List(Of FMValue)
        Const cThisFun As String = "RemoveFromListByExp(varRef, removeExp, semEnv, runEnv, resultItem)"
        Dim errStep As Integer

        Try
            Dim removedValues As List(Of FMValue)
            removedValues = New List(Of FMValue)

            errStep = 10
            If varRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resultItem = ResultItem.Fail("list var reference needed")
                Return removedValues
            End If

            errStep = 20
            Dim varVal As FMValue
            varVal = FBLExps.Eval(False, varRef, Nothing, semEnv, runEnv, resultItem)

            If resultItem.IsFail Then Return removedValues

            errStep = 30
            If varVal.SubType <> E_SUBTYPE.TY_LIST Then
                resultItem = ResultItem.Fail(varRef.Text & " is not " & Support.GetDescriptionFromEnum(E_SUBTYPE.TY_LIST))
                Return removedValues
            End If

            Dim itemType As FMType
            itemType = Nothing
            Dim itemVal As FMValue
            itemVal = Nothing
            ' The list's item type is needed so the "me" variable can be declared in the semantic
            ' scope before the predicate is evaluated.
            itemType = semEnv.LookupType(varVal.List.ItemListTypeName)
            If itemType Is Nothing Then
                resultItem = ResultItem.Fail("Unable to retrieve list item type.")
                Return removedValues
            End If

            ' The semantic scope declares "me" with the item type once, and the runtime scope
            ' rebinds it to each element in turn; the Finally block leaves both scopes on normal
            ' exit, early Return or exception, so the environments stay balanced for later calls.
            semEnv.EnterScope()
            semEnv.AddMeVar(itemType)

            runEnv.EnterScope()
            Try
                For Each itemVal In varVal.List.AllValues
                    runEnv.AddMeVar(itemVal, True)

                    Dim evalVal As FMValue
                    ' The predicate is evaluated against the Boolean type taken from semEnv, and
                    ' its result is read with GetBool.
                    evalVal = FBLExps.Eval(True, removeExp, semEnv.Boolean(), semEnv, runEnv, resultItem)

                    ' If any predicate evaluation fails, the method returns the matches found so
                    ' far and the list itself is left unchanged, because removal happens only
                    ' after the loop.
                    If resultItem.IsFail Then Return removedValues

                    If evalVal.Base.GetBool() Then
                        removedValues.Add(itemVal)
                    End If
                Next
            Catch ex As Exception
                Throw ex
            Finally
                runEnv.LeaveScope()
                semEnv.LeaveScope()
            End Try

            Dim rmvVal As FMValue
            ' Matches are removed after the scan finishes, so the enumeration above always runs
            ' over the unmodified list.
            For Each rmvVal In removedValues
                varVal.List.Remove(rmvVal)
            Next

            Return removedValues

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Removes every element equal to removeVal, as judged by EqualTo, and returns the removed
    ''' elements; removeVal's type name must equal the list's item type name or nothing is removed.
    ''' </summary>
    Public Shared Function RemoveFromListByValue(ByVal varRef As SFMExp, ByVal removeVal As FMValue, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv, ByRef resultItem As ResultItem) As List(Of FMValue)
        Const cThisFun As String = "RemoveFromListByValue(varRef, removeVal, semEnv, runEnv, resultItem)"
        Dim errStep As Integer

        Try
            Dim removedValues As List(Of FMValue)
            removedValues = New List(Of FMValue)


            errStep = 10
            If varRef.ExpType <> E_EXP_TYPE.EXP_VAR Then
                resultItem = ResultItem.Fail("list var reference needed")
            End If


            errStep = 20
            Dim varVal As FMValue
            varVal = FBLExps.Eval(False, varRef, Nothing, semEnv, runEnv, resultItem)

            If resultItem.IsFail Then Return removedValues

            errStep = 30
            If varVal.SubType <> E_SUBTYPE.TY_LIST Then
                resultItem = ResultItem.Fail(varRef.Text & " is not " & Support.GetDescriptionFromEnum(E_SUBTYPE.TY_LIST))
                Return removedValues
            End If

            errStep = 40
            If removeVal.TypeName <> varVal.List.ItemListTypeName Then
                resultItem = ResultItem.Fail("The value to remove is not of the same type of list elements")
                Return removedValues
            End If

            Dim itemVal As FMValue
            Try
                errStep = 50
                ' Every equal element is collected, not only the first: removing 1 from [1, 2, 1]
                ' collects both 1s and leaves [2].
                For Each itemVal In varVal.List.AllValues
                    If itemVal.EqualTo(removeVal) Then
                        errStep = 60
                        removedValues.Add(itemVal)
                    End If
                Next
            Catch ex As Exception
                Throw ex
            End Try

            errStep = 70
            Dim rmvVal As FMValue
            ' As in RemoveFromListByExp, the list is changed only after the scan, so the
            ' enumeration is not disturbed by removals.
            For Each rmvVal In removedValues
                varVal.List.Remove(rmvVal)
            Next

            errStep = 80
            Return removedValues

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function


End Class
