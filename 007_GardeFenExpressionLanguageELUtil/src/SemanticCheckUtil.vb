' Performs semantic type checks on expression-language AST nodes: each shared function takes the
' semantic environment and the node under check, resolves or validates FMType values through the
' environment's lookups, and returns the resulting type. Every failure is raised as an
' RDSemanticException carrying the node's line, column and the length of its ANTLR CommonAST text,
' so the error can be placed in the source. CheckFunction is the main path: it resolves the
' function entry, checks each actual argument by position (with special rules for list built-ins
' and paramarrays), enforces the argument count and then picks the return type. The class keeps no
' state of its own; all context comes from the env passed in.
Imports antlr.collections
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELCommon
Imports GardeFen.VisualBasic.Utility


Public Class SemanticCheckUtil

    ''' <summary>
    ''' Returns the type FMType.CheckOperatorCompatibleType computes for operands a and b. The
    ''' shared ResultItem starts as Ok and is marked failed by the callee; on failure its message is
    ''' rethrown as a located semantic exception, so a value is returned only when the pair is
    ''' compatible.
    ''' </summary>
    Public Shared Function CheckOperatorCompatibleType(ByVal env As FMSemanticEnv, ByVal node As RDAST, ByVal a As FMType, ByVal b As FMType) As FMType

        Dim R As ResultItem = ResultItem.Ok()
        ' Assigning to the function name sets the return value; the failure test below decides
        ' whether it is ever returned.
        CheckOperatorCompatibleType = FMType.CheckOperatorCompatibleType(a, b, env, R)
        If R.IsFail Then
            Throw New RDSemanticException(R.Msg, "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If

    End Function

    ''' <summary>
    ''' Checks that type a can be converted to type b and returns b, the target type; the result of
    ''' the underlying conversion check is discarded and only the ResultItem state matters.
    ''' </summary>
    Public Shared Function CanConvertFromTo(ByVal env As FMSemanticEnv, ByVal node As RDAST, ByVal a As FMType, ByVal b As FMType) As FMType

        Dim R As ResultItem = ResultItem.Ok()
        FMType.CanConvertFromTo(a, b, env, R)
        If R.IsFail Then
            Throw New RDSemanticException(R.Msg, "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If
        Return b
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''
    '   0---> IndexExpr
    '   
    Public Shared Function CheckIndexOp(ByVal env As FMSemanticEnv, ByVal node As RDAST, ByVal a As FMType, ByVal b As FMType) As FMType

        ' The index type is checked first: only numeric or string indexes pass, whatever the
        ' indexed type is.
        If Not (b.IsBaseType(GlobalsRD.Enumerate.TypeRD.E_BASETYPE.E_NUM) OrElse b.IsBaseType(GlobalsRD.Enumerate.TypeRD.E_BASETYPE.E_STRING)) Then
            Throw New RDSemanticException("Index can be of integer or string type only, found " + b.baseType.ToString(), "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If

        ' A non-list target passes only when it is a variant, and then the result is the
        ' environment's variant type, since the item type cannot be known.
        If a.subType <> GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST Then
            'check for variant
            If a.IsBaseType(GlobalsRD.Enumerate.TypeRD.E_BASETYPE.E_VARIANT) Then

                Return env.Variant()
            Else
                Throw New RDSemanticException("requested " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
            End If
        End If

        ' For a list the result is its element type, found by the list's item type name; for
        ' example, indexing a list whose ItemListTypeName names a numeric type yields that numeric
        ' type.
        Return env.LookupType(a.ItemListTypeName)
    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' check function call
    Public Shared Function CheckFunction(ByVal env As FMSemanticEnv, ByVal node As RDAST, ByVal funcName As String, ByVal argsType As ArrayList) As FMType

        Try
10:
            Dim funcInfo As FunctionEntry = SymbolTableUtil.FunctionLookup(env, funcName)

            If funcInfo Is Nothing Then
                Throw New RDSemanticException("Function " + funcName + " not defined", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
            End If

            ' count is the position of the current actual argument and, after the loop, the number
            ' of arguments checked.
            Dim count As Integer = 0
20:
            ' itemType carries the element type of a list first argument from position 0 to
            ' position 1 for the list built-ins.
            Dim itemType As FMType = Nothing
30:
            Dim nArgs As Integer = argsType.Count
            ' nFormalArgs is the number of declared parameter names, which also indexes ArgsType.
            Dim nFormalArgs As Integer = funcInfo.ArgsName.GetLength(0)
40:
            For Each fType As FMType In argsType

50:
                ' Without a paramarray or optional parameter there can be no more actuals than
                ' formals; with nFormalArgs = 2 the third argument (count 2 > 1) raises "too many
                ' parameters".
                If Not funcInfo.HasParamarray AndAlso Not funcInfo.HasOptionalParam Then
                    'number of args must be <= of number of formal parameters
                    If count > nFormalArgs - 1 Then
                        Throw New RDSemanticException("Function " + funcName + " too many parameters", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                    End If
                End If

60:
                ' Special functions skip the formal-type checks of the other branch and apply
                ' their own rule per position; positions with no rule pass unchecked.
                If funcInfo.IsSpecial Then
                    'special processing for functions inside expressions
70:
                    ' Matching is done on the registered entry name, upper-cased on both sides, so
                    ' the comparison ignores case.
                    Select Case funcInfo.Name.ToUpperInvariant()
                        ' build-in function, having a list as first argument
                        Case "Count".ToUpperInvariant()
                            ' Count only constrains its first argument, which must be a list or a
                            ' variant.
                            If count = 0 Then
                                If Not fType.isListOrVariant Then
                                    Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                End If
                            End If
80:
                        Case "IndexOf".ToUpperInvariant()
                            Select Case count
                                Case 0
                                    If Not fType.isListOrVariant Then
                                        Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If

                                    ' The element type is saved so the next argument can be
                                    ' checked against it.
                                    itemType = env.LookupType(fType.ItemListTypeName)

                                Case 1
                                    ' If the list's element type did not resolve, the second
                                    ' argument cannot be checked and the call is rejected.
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If

                                    ' The searched value must convert to the list's element type.
                                    CanConvertFromTo(env, node, fType, itemType)
                            End Select
82:
                        ' For the ByExp built-ins the second argument is only accepted once the
                        ' element type is known; its own type is not compared with it here.
                        Case "IndexOfByExp".ToUpperInvariant()
                            Select Case count
                                Case 0
                                    If Not fType.isListOrVariant Then
                                        Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                    itemType = env.LookupType(fType.ItemListTypeName)
                                Case 1
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                            End Select
83:
                            ' build-in function, having a list as first argument

                        Case "IndexesOfByExp".ToUpperInvariant()
                            Select Case count
                                Case 0
                                    If Not fType.isListOrVariant Then
                                        Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                    itemType = env.LookupType(fType.ItemListTypeName)
                                Case 1
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                            End Select
84:
                            ' build-in function, having a list as first argument

                        Case "FilterByExp".ToUpperInvariant()
                            Select Case count
                                Case 0
                                    If Not fType.isListOrVariant Then
                                        Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                    itemType = env.LookupType(fType.ItemListTypeName)
                                Case 1
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                            End Select
85:
                        Case "CountByExp".ToUpperInvariant()
                            Select Case count
                                Case 0
                                    If Not fType.isListOrVariant Then
                                        Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                    itemType = env.LookupType(fType.ItemListTypeName)
                                Case 1
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                            End Select
86:

                        Case "ExistByExp".ToUpperInvariant()
                            Select Case count
                                Case 0
                                    If Not fType.isListOrVariant Then
                                        Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                    itemType = env.LookupType(fType.ItemListTypeName)
                                Case 1
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                            End Select
88:
                        ' ExecOnValues takes a list or structure as its first argument; only lists
                        ' need a resolvable element type, and the value in itemType is not used
                        ' again in this case.
                        Case "ExecOnValues".ToUpperInvariant()
                            If count = 0 Then
                                If Not (fType.isList Or fType.isStructure) Then
                                    Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected list or structure type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                End If

                                If fType.isList Then
                                    itemType = env.LookupType(fType.ItemListTypeName)
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                End If
                            End If

90:

                        ' Contains follows the IndexOf rule: list or variant first, then a value
                        ' convertible to the element type.
                        Case "Contains".ToUpperInvariant()
                            Select Case count
                                Case 0
                                    If Not fType.isListOrVariant Then
                                        Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + GlobalsRD.Enumerate.Support.GetDescriptionFromEnum(GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.E_LIST) + " type )", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                    itemType = env.LookupType(fType.ItemListTypeName)
                                Case 1
                                    If itemType Is Nothing Then
                                        Throw New RDSemanticException("Unable to find item list type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                                    End If
                                    CanConvertFromTo(env, node, fType, itemType)
                            End Select
                    End Select
100:
                Else
                    ' With a paramarray the last formal absorbs every actual at position
                    ' nFormalArgs - 1 or later; with nFormalArgs = 3, the arguments at positions
                    ' 2, 3 and onward all land here.
                    If funcInfo.HasParamarray AndAlso count >= nFormalArgs - 1 Then
110:
                        ' PARAM ARRAY:
                        ' variant paramarray type name
                        Dim ptp As FMType = env.LookupType(funcInfo.ArgsType(nFormalArgs - 1))
                        ' ptp is the declared paramarray type and pta its element type, which
                        ' becomes the variant type when the paramarray is declared as a variant.
                        Dim pta As FMType = env.LookupType(ptp.ItemListTypeName)
                        If ptp.IsBaseType Then
                            If ptp.baseType = GlobalsRD.Enumerate.TypeRD.E_BASETYPE.E_VARIANT Then
                                pta = env.Variant()
                            End If
                        End If

120:
                        ' Only the last actual argument may fill the paramarray as a whole: if it
                        ' is not a base type and is compatible with the paramarray type, control
                        ' jumps to return-type selection, skipping the count increment and the
                        ' missing-argument checks. Any exception from that attempt is discarded
                        ' and the argument falls through to the per-element check.
                        If count = nArgs - 1 Then
                            Try
                                If Not fType.IsBaseType Then
                                    CheckOperatorCompatibleType(env, node, fType, ptp)
                                    GoTo 500
                                End If
                            Catch ex As Exception
                            End Try
                        End If

130:

                        Try
                            ' Outside that case a list is rejected, since each argument must be a
                            ' single element of the paramarray.
                            If fType.isList Then
                                Throw New RDSemanticException("Function: " + funcName + " paramarray type mismatch (found " + fType.Name + " expected " + ptp.Name + ")", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                            End If
140:
                            ' Each element must be compatible with the paramarray's element type;
                            ' a failure is reported again with a message naming the paramarray's
                            ' item type name.
                            CheckOperatorCompatibleType(env, node, fType, pta)
                        Catch ex As RDSemanticException
                            Throw New RDSemanticException("Function: " + funcName + " paramarray type mismatch (found " + fType.Name + " expected " + ptp.ItemListTypeName + ")", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                        End Try
                    Else
                        Dim ft As FMType = Nothing

                        Try
                            ' 20/01/2016: added variant case
350:
                            ' A formal declared as variant accepts any actual type, so no lookup
                            ' or comparison is made.
                            Select Case funcInfo.ArgsType(count)
                                Case GlobalsRD.Enumerate.TypeRD.E_BASETYPE.E_VARIANT
                                    Exit Select
                                Case Else
360:
                                    ft = env.LookupType(funcInfo.ArgsType(count))
370:
                                    ' A non-variant formal is resolved by its declared type and
                                    ' compared with the actual; a mismatch is reported again with
                                    ' the parameter name and both type names.
                                    CheckOperatorCompatibleType(env, node, fType, ft)
                            End Select
                        Catch ex As RDSemanticException

                            Throw New RDSemanticException("Function: " + funcName + " parameter " + funcInfo.ArgsName(count) + " type mismatch (found " + fType.Name + " expected " + ft.Name + ")", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                        End Try
                    End If
                End If

                ' count advances only after the argument passed its checks, so after the loop it
                ' equals the number of actual arguments.
                count += 1
            Next

            'check for optional argument
            If funcInfo.HasOptionalParam Then
400:
                ' With optional parameters, every formal but the last must be supplied; with
                ' nFormalArgs = 3, one argument (count 1 < 2) reports ArgsName(1) as missing.
                If count < nFormalArgs - 1 Then
                    Throw New RDSemanticException("Function: " + funcName + " missing " + funcInfo.ArgsName(count) + " parameter", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                End If
            Else
                If funcInfo.HasParamarray Then
405:
                    ' A paramarray may receive no elements, so the same rule applies: all formals
                    ' but the last are required.
                    If count < nFormalArgs - 1 Then
                        Throw New RDSemanticException("Function: " + funcName + " missing " + funcInfo.ArgsName(count) + " parameter", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                    End If
                Else
410:
                    ' Without optional parameters or a paramarray the count must match exactly;
                    ' the first formal not supplied is the one named in the error.
                    If count < nFormalArgs Then
                        Throw New RDSemanticException("Function: " + funcName + " missing " + funcInfo.ArgsName(count) + " parameter", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                    End If
                End If

            End If

500:
            ' Return-type selection, also reached by the paramarray jump above.
            Select Case funcInfo.Name.ToUpperInvariant()
                Case "IIf".ToUpperInvariant()
                    ' IIf takes its result type from the argument at position 1 instead of a
                    ' declared return type.
                    Return CType(argsType.Item(1), FMType)
                Case Else
510:
                    ' A class return type is resolved by its declared type name and must exist;
                    ' any other return kind is resolved straight from the return type value.
                    If funcInfo.ReturnType = GlobalsRD.Enumerate.TypeRD.E_BASETYPE.E_CLASS Then
                        Dim rType As FMType = env.LookupType(funcInfo.ReturnTypeName)
                        If rType Is Nothing Then
                            Throw New RDSemanticException("Function: " + funcName + " unknown return type " + funcInfo.ReturnTypeName, "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
                        Else
                            Return rType
                        End If
                    Else
520:
                        Return env.LookupType(funcInfo.ReturnType)
                    End If
            End Select

        Catch rde As RDSemanticException
            ' Semantic errors already carry their location, so they are rethrown as they are
            ' rather than passed to the general handler.
            Throw

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing


    End Function

    'check field
    Public Shared Function CheckField(ByVal env As FMSemanticEnv, ByVal node As RDAST, ByVal oType As FMType, ByVal field As String) As FMType
        If oType Is Nothing Then
            Throw New RDSemanticException("Field: " + field + " have missing type", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If

        ' A field name starting with a brace has every brace removed before lookup, so "{61}" is
        ' looked up as "61".
        If field.StartsWith("{") Then field = field.Replace("{", "").Replace("}", "")  'ex: _{61}

        Dim fType As FMType = env.LookupFieldType(oType.Name, field)
        If fType Is Nothing Then
            Throw New RDSemanticException("Field: " + field + " not defined", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If

        Return fType
    End Function

    'check var
    Public Shared Function CheckVar(ByVal env As FMSemanticEnv, ByVal node As RDAST, ByVal sVar As String) As FMType
        Dim vType As FMType = Nothing
        Dim v As FMVar = Nothing

        v = env.LookupVar(sVar)

        If Not v Is Nothing Then
            vType = env.LookupType(v.TypeName)
        End If

        ' An unknown variable and a variable whose type name does not resolve give the same "not
        ' defined" error.
        If vType Is Nothing Then
            Throw New RDSemanticException("Var: " + sVar + " not defined", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If

        Return vType
    End Function

    ' check Self
    Public Shared Function CheckSelf(ByVal env As FMSemanticEnv, ByVal node As RDAST) As FMType

        If env.LookupMeVar() Is Nothing Then
            Throw New RDSemanticException("Self reference not allowed here", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If
        Return env.LookupMeVar()
    End Function

    ' check SelfIdx
    Public Shared Function CheckSelfIdx(ByVal env As FMSemanticEnv, ByVal node As RDAST) As FMType

        If env.LookupIndexVar() Is Nothing Then
            Throw New RDSemanticException("Self index reference not allowed here", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If
        Return env.LookupIndexVar()
    End Function

    ' check parent
    Public Shared Function CheckParent(ByVal env As FMSemanticEnv, ByVal node As RDAST) As FMType
        If env.LookupParentVar() Is Nothing Then
            Throw New RDSemanticException("Parent reference not allowed here", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If
        Return env.LookupParentVar()
    End Function

    ' check root
    Public Shared Function CheckRoot(ByVal env As FMSemanticEnv, ByVal node As RDAST) As FMType

        If env.LookupRootVar() Is Nothing Then
            Throw New RDSemanticException("Root reference not allowed here", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If
        Return env.LookupRootVar()
    End Function

    ' check Param
    Public Shared Function CheckParam(ByVal env As FMSemanticEnv, ByVal node As RDAST) As FMType

        If env.LookupParamVar() Is Nothing Then
            Throw New RDSemanticException("Param reference not allowed here", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If
        Return env.LookupParamVar()
    End Function

    ' stop if expression is not a reference
    Public Shared Sub StopIfRef(ByVal restrictToReference As Boolean, ByVal node As RDAST)

        If restrictToReference Then
            Throw New RDSemanticException("Invalid Var Reference", "", node.getLine(), node.getCol(), CType(node, antlr.CommonAST).getText().Length)
        End If

    End Sub

End Class
