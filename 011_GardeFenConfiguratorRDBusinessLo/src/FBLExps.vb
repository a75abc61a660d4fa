Imports System.Text.RegularExpressions
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports GardeFen.VisualBasic.Utility

Imports GardeFen.Configurator.RDFoundationModel
Imports G = GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext

''' <summary>
''' Evaluates expressions and constants against an expected type. Failures come back through the
''' ByRef ResultItem rather than as exceptions. Constants go through EvalConst, expressions
''' through Check and then the EL engine.
''' </summary>
Public Class FBLExps


    ''' <summary>
    ''' EvalBoolExpNoClone
    ''' </summary>
    ''' <param name="SemEnv"></param>
    ''' <param name="RunEnv"></param>
    ''' <remarks></remarks>
    Public Shared Function EvalBoolExpNoClone( _
                                ByVal oFMExp As SFMExp, _
                                ByVal SemEnv As FMSemanticEnv, _
                                ByVal RunEnv As FMRuntimeEnv, _
                                ByRef resultItem As ResultItem) As FMValue

        ' This local is passed in the UseTypeCache position, so the call uses the type cache.
        ' The leading False is the isByVal argument, which is why the result is not cloned.
        Dim isByVal As Boolean = True

        Dim oFMV As FMValue = _
            EvalExpr(False, oFMExp, SemEnv.Boolean, isByVal, SemEnv, RunEnv, resultItem)

        If resultItem.IsFail Then
            ' An E$ boolean that fails becomes a notification and yields False. EvalExpr is
            ' called directly here, so Eval's prefix handling is skipped, and Check strips the
            ' E$ itself.
            If oFMExp.Text.StartsWith("E$") Then
                resultItem = ResultItem.Notify(resultItem.Msg)
                Return FMValue.NewBoolean(False)
            End If
        End If

        Return oFMV

    End Function

    ''' <summary>
    ''' DoEvalExp
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' The ByVal flag determines the evaluation of return variables:
    ''' if ByVal, a new value is always created, if ByRef the return value is returned directly (only for variables).
    '''  
    ''' This means that by default variables which have [CopyByRef = true] (i.e. are e.g. arguments)
    ''' are copied while other variables are returned directly (one gets the global else a copy on the stack (which differ in the [uid]!!!)).
    ''' 
    ''' Constants are evaluated (on ByVal and ByRef !) - i.e. ctypes are evaluated -, except a structure without a type.
    ''' Expressions are always evaluated.
    '''  
    ''' IMPORTANT: In a Raise an ctypes has to be copied due to the fact that it
    ''' will be changed on some places - i.e. it is a kind of a raising type.
    ''' This check is done in Rule.DoExecute.
    ''' </remarks>
    Public Shared Function Eval( _
                    ByVal isByVal As Boolean, _
                    ByVal oFMExp As SFMExp, _
                    ByVal expectedType As FMType, _
                    ByVal SemEnv As FMSemanticEnv, _
                    ByVal RunEnv As FMRuntimeEnv, _
                    ByRef resultItem As ResultItem) As FMValue

        If isByVal Then
            RD_DEBUG(">>> Start Eval (ByVal): %1", 3, oFMExp.GetCompleteStringFromExp)
        Else
            RD_DEBUG(">>> Start Eval (ByRef): %1", 3, oFMExp.GetCompleteStringFromExp)
        End If

        Try
            ' --- Check for special expression type --------- 
15:             If oFMExp.Text.Length >= 2 _
                            AndAlso (oFMExp.Text.Substring(1, 1) = "$") Then

                ' A second character "$" marks a prefixed form, e.g. "C$abc" gives type "C$"
                ' and body "abc". An unknown prefix such as "X$" falls through to the ExpType
                ' dispatch with its full text.
                Dim exprType As String
                Dim evalExp As String
20:                 exprType = oFMExp.Text.Substring(0, 2)
25:                 evalExp = _
                    IIfStr(oFMExp.Text.Length > 2, oFMExp.Text.Substring(2), "")

                Select Case exprType

                    Case "C$"  ' i.e. C$cconst - constants
30:                         Return Eval(isByVal, SFMExp.NewConstant(evalExp), expectedType, _
                                                        SemEnv, RunEnv, resultItem)

                    Case "F$" ' i.e. F$exp
35:                         Return Eval(isByVal, SFMExp.NewExpression(evalExp), expectedType, _
                                                        SemEnv, RunEnv, resultItem)

                    Case "V$"  ' i.e. V$VarNam - local variables
40:                         Return Eval(isByVal, SFMExp.NewVarRef(evalExp), expectedType, _
                                                        SemEnv, RunEnv, resultItem)

                    ' A T$ result is always a string, whatever expectedType asks for.
                    Case "T$" ' eval tagged constant
45:                         Return _
                            FMValue.NewString(EvalTaggedConst(evalExp, SemEnv, RunEnv, resultItem))

                    ' An E$ failure is swallowed: result is reset to Ok and an empty value of
                    ' the expected type is returned instead.
                    Case "E$"
                        Dim oFMV As FMValue = Nothing
50:                         oFMV = Eval(isByVal, SFMExp.NewExpression(evalExp), expectedType, _
                                                        SemEnv, RunEnv, resultItem)
                        If resultItem.IsFail Then
                            resultItem = ResultItem.Ok
55:                             Return FMType.GetEmptyFMValue(expectedType, SemEnv)
                        End If
                        Return oFMV

                End Select

            End If


60:             Select Case oFMExp.ExpType

                ' The keyword NOTHING clears a structure, list or base value and reports Ok
                ' with a message. It is checked before any parsing.
                Case G.Enumerate.E_EXP_TYPE.CONST
65:                     If Not expectedType Is Nothing AndAlso _
                       expectedType.subType = G.Enumerate.TypeRD.E_SUBTYPE.STRUCTURE Then
70:                         If IsSameString(oFMExp.Text, "NOTHING", True) Then
                            resultItem = ResultItem.Ok("Structure cleared.")
75:                             Return FMType.GetEmptyFMValue(expectedType, SemEnv)
                        End If
                    End If
80:                     If Not expectedType Is Nothing AndAlso _
                       expectedType.subType = G.Enumerate.TypeRD.E_SUBTYPE.LIST Then
85:                         If IsSameString(oFMExp.Text, "NOTHING", True) Then
                            resultItem = ResultItem.Ok("List cleared.")
90:                             Return FMType.GetEmptyFMValue(expectedType, SemEnv)
                        End If
                    End If
                    ' ---------------- elemental value -----
95:                     If Not expectedType Is Nothing AndAlso _
                       expectedType.subType = G.Enumerate.TypeRD.E_SUBTYPE.BASE Then
100:                        If IsSameString(oFMExp.Text, "NOTHING", True) Then

                            resultItem = ResultItem.Ok("Value cleared.")
                            ' ---- set the GC once before running:
102:                            If expectedType.IsBaseType(G.Enumerate.TypeRD.E_BASETYPE.UNDEF) Then
                                ' The collection runs only when the expected base type is
                                ' UNDEF.
                                InteropUtility.GarbageCollect()
                            End If

105:                            Return FMType.GetEmptyFMValue(expectedType, SemEnv)

                        End If
110:                        Select Case expectedType.baseType
                            Case G.Enumerate.TypeRD.E_BASETYPE.NUMBER, G.Enumerate.TypeRD.E_BASETYPE.TEXT
                        End Select
                    End If

200:                    Return EvalConst( _
                                    oFMExp.Text, expectedType, SemEnv, resultItem)

                ' Expressions are checked here with the type cache off.
                Case G.Enumerate.E_EXP_TYPE.BOOL_EXP, G.Enumerate.E_EXP_TYPE.VAL_EXP

300:                    Return EvalExpr( _
                                        isByVal, oFMExp, expectedType, False, _
                                        SemEnv, RunEnv, resultItem)
            End Select

        Catch ex As Exception
            ErrHandlerRaise(ex, "")

        Finally
            RD_DEBUG("<<< End Eval", 3)
        End Try

        ' Reached after a handled exception or for an expression type not listed above.
        Return Nothing

    End Function

    Public Shared Function EvalBool(ByVal oFMExp As SFMExp, _
                                    ByVal SemEnv As FMSemanticEnv, ByVal RunEnv As FMRuntimeEnv) As Boolean
        Dim resItem As ResultItem = ResultItem.Ok
        Dim oFMValue As FMValue = Nothing

        ' --- if it is a constant handle only constants --
        If oFMExp.IsConstant Then
            ' A constant condition is converted directly, without checking or evaluation.
            Return oFMExp.ToBool
        End If
        ' --- handle empty condition: 
        If oFMExp.IsEmptyExpression Then
            ' An empty condition and any evaluation failure both count as False, and the
            ' failure is not reported to the caller.
            Return False
        End If
        oFMValue = Eval(True, oFMExp, SemEnv.Boolean, SemEnv, RunEnv, resItem)
        If resItem.IsFail Then
            Return False
        End If
        ' --- handle empty value:
        If oFMValue Is Nothing Then
            Return False
        End If

        Return oFMValue.Base.GetBool
    End Function

    ''' <summary>
    ''' Same rules as the overload above, but the failure stays visible in resItem.
    ''' </summary>
    Public Shared Function EvalBool(ByVal oFMExp As SFMExp, _
                                          ByVal SemEnv As FMSemanticEnv, ByVal RunEnv As FMRuntimeEnv, _
                                          ByRef resItem As ResultItem) As Boolean
        Dim oFMValue As FMValue = Nothing

        ' --- if it is a constant handle only constants --
        If oFMExp.IsConstant Then
            Return oFMExp.ToBool
        End If
        ' --- handle empty condition: 
        If oFMExp.IsEmptyExpression Then
            Return False
        End If
        oFMValue = Eval(True, oFMExp, SemEnv.Boolean, SemEnv, RunEnv, resItem)
        If resItem.IsFail Then
            Return False
        End If
        ' --- handle empty value:
        If oFMValue Is Nothing Then
            Return False
        End If

        Return oFMValue.Base.GetBool
    End Function

    Public Shared Function EvalString(ByVal oFMExp As SFMExp, _
                                        ByVal SemEnv As FMSemanticEnv, ByVal RunEnv As FMRuntimeEnv) As String
        Dim resItem As ResultItem = ResultItem.Ok
        Dim oFMValue As FMValue = Nothing

        ' --- if it is a constant handle only constants --
        If oFMExp.IsConstant Then
            ' A constant is returned as its raw text, neither trimmed nor converted.
            Return oFMExp.Text
        End If
        oFMValue = Eval(True, oFMExp, SemEnv.String, SemEnv, RunEnv, resItem)
        If resItem.IsFail Then
            Return ""
        End If
        ' --- handle empty value:
        If oFMValue Is Nothing Then
            Return ""
        End If

        Return oFMValue.ToString
    End Function

    Public Shared Function EvalString(ByVal oFMExp As SFMExp, _
                                      ByVal SemEnv As FMSemanticEnv, ByVal RunEnv As FMRuntimeEnv, _
                                      ByRef resItem As ResultItem) As String
        Dim oFMValue As FMValue = Nothing

        ' --- if it is a constant handle only constants --
        If oFMExp.IsConstant Then
            Return oFMExp.Text
        End If
        oFMValue = Eval(True, oFMExp, SemEnv.String, SemEnv, RunEnv, resItem)
        If resItem.IsFail Then
            Return ""
        End If
        ' --- handle empty value:
        If oFMValue Is Nothing Then
            Return ""
        End If

        Return oFMValue.ToString
    End Function

    ''' <summary>
    ''' NOTE: Constants with tags {} are created as LIST.
    ''' </summary>
    ''' <param name="sConst"></param>
    ''' <param name="expectedType"></param>
    ''' <param name="SemEnv"></param>
    ''' <param name="resultItem"></param>
    ''' <remarks></remarks>
    Public Shared Function EvalConst( _
                            ByVal sConst As String, _
                            ByVal expectedType As FMType, _
                            ByVal SemEnv As FMSemanticEnv, _
                            ByRef resultItem As ResultItem) As FMValue

        Try
            If sConst Is Nothing Then
                sConst = ""
            End If

            ' --- handle non defined types
            ' -------- create empty constant based on Type:
            Dim defined As Boolean = Not expectedType Is Nothing

            ' An empty constant yields an empty value of the expected type. Untyped, it yields
            ' an empty UNDEF base value.
            If sConst = "" Then
                If defined Then
                    Return SemEnv.GetEmptyFMValue(expectedType)
                Else
                    Return FMValue.EmptyBaseValue(G.Enumerate.TypeRD.E_BASETYPE.UNDEF)
                End If
            End If

            ' ----- trim the const (doesn't apply for texts !
            ' ----- because may contain intended leading/trailing spaces
            If Not defined Then
                ' Only untyped constants are trimmed. A typed text keeps its leading and
                ' trailing spaces.
                sConst = sConst.Trim
            End If

            ' ----------- handle constants without Tags:
            ' ----- if it is a number, it MUST be a NUMBER
            If defined Then
10:                 If expectedType.IsBaseType(G.Enumerate.TypeRD.E_BASETYPE.NUMBER) Then
                    ' Decimal comma and blanks are normalised, e.g. "1 234,5" becomes
                    ' "1234.5". Number constants never parse braces.
                    sConst = sConst.Replace(",", ".").Replace(" ", "")
                    GoTo NO_TAGS
                End If
                ' ----- if it is a type, it can be any type
                ' ----- except NUMBER (see above):
20:                 If expectedType.IsBaseType Then
                    ' Every other base type is taken literally as well, so braces in a
                    ' base-typed constant are not parsed.
                    GoTo NO_TAGS
                End If
            End If

            ' --- handle structures without Tags: ---
            ' -------- STRUCTURE: same constant syntax as LIST
            ' -------- without semicolon: blank spaces are a separator
            ' -------- only for a numeric struct
            ' --------  astart checking records length : added from version 9.0.1
            ' ----------------------------------------------------------------------

            If defined AndAlso expectedType.isStructure Then
30:                 Return EvalConst_Structure(sConst, expectedType, SemEnv, resultItem)
            End If

            ' ---- EXPLICIT LIST SYNTAX: now starting with LIST keyword: ---------------
            ' ---- must not contain {a;b;c;} tags - checked inside methods -------------
            ' ---- ** copied from previous version : added from version 9.0.1
35:             If sConst.StartsWith("{") Then
                Dim typeDef As String = "LIST"
                If Not expectedType Is Nothing Then
                    ' Expected items of double or integer make a leading "{" a vector.
                    Select Case expectedType.ItemListTypeName
                        Case "double", "integer" ' Double[] or Integer[]
                            typeDef = "VECTOR"
                    End Select
                End If
                Select Case typeDef
                    Case "VECTOR"
                    Case Else
                        ' Without a double quote, a digit anywhere turns the constant into a
                        ' vector. Untyped, "{1;2;3}" gives IntegerList and "{1.5;2}" gives
                        ' DoubleList, a "." deciding.
                        If Not IsTagInString(sConst, """") Then
                            If IsRegExpMatching(sConst, "[0-9]", False) Then
                                typeDef = "VECTOR"
                                If expectedType Is Nothing Then
                                    If Not IsTagInString(sConst, ".") Then
                                        expectedType = SemEnv.IntegerList
                                    Else
                                        expectedType = SemEnv.DoubleList
                                    End If
                                End If
                            End If
                        End If
                End Select

                ' The keyword is prepended so the dispatch below handles "{1;2}" as "VECTOR
                ' {1;2}".
                sConst = typeDef & " " & sConst
            End If


            ' Keywords are matched only at the start and only when both braces are present.
            If sConst.Contains("{") AndAlso sConst.Contains("}") Then
40:                 If sConst.StartsWith("LIST") Then
45:                     Return EvalConst_List(sConst, expectedType, resultItem)
                End If
                If sConst.StartsWith("VECTOR") Then
50:                     Return EvalConst_Vector(sConst, expectedType, resultItem)
                End If
                If sConst.StartsWith("MATRIX") Then
55:                     Return EvalConst_Matrix(sConst, expectedType, resultItem)
                End If
                If sConst.StartsWith("TABLE") Then
60:                     Return EvalConst_Table(sConst, expectedType, resultItem)
                End If
                If sConst.StartsWith("STRUCTURE") Then
65:                     Return EvalConst_Structure(sConst, expectedType, SemEnv, resultItem)
                End If
            End If

            ' --- handle implicit definition by expectedType:
            If Not expectedType Is Nothing AndAlso expectedType.IsList Then
                ' Item types ending in "[]" make a two-level constant: numeric ones a matrix,
                ' others a table. A typed list without braces fails in the list parsers with a
                ' missing-bracket message.
                If expectedType.ItemListTypeName.Contains("[]") Then
                    Select Case expectedType.ItemListTypeName.ToLowerInvariant
                        Case "double[]", "integer[]" ' Double[] or Integer[]
70:                             Return EvalConst_Matrix(sConst, expectedType, resultItem)
                        Case Else
72:                             Return EvalConst_Table(sConst, expectedType, resultItem)
                    End Select
                End If
74:                 Return EvalConst_List(sConst, expectedType, resultItem)
            End If

' Also reached by untyped text with no leading "{" or keyword, which becomes a String value.
NO_TAGS:
            ' --- treat const here without Tags {} 
            resultItem = ResultItem.Ok

            ' --- handle undefined Types:
80:             If Not defined Then expectedType = SemEnv.String

100:            Return New FMValue(expectedType.Name, sConst, expectedType.baseType)


        Catch ex As VBNetUtility.RDExecException
            ' Execution errors become a failed result. Any other exception goes to the error
            ' handler, and both return Nothing.
            resultItem = ResultItem.Fail(ex.Message)

        Catch ex As Exception
            ErrHandlerRaise(ex, "")

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' EvalConst_List
    ''' </summary>
    ''' <param name="sConst">constant LIST to be evaluated</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' FORMAT of a valid LIST constant:
    ''' 'this is my list :={ abc, 'def, '23}
    ''' include an optional separator between two items
    ''' each item can be a constant expression
    ''' </remarks>
    Private Shared Function EvalConst_List(ByVal sConst As String, _
                                           ByVal expectedType As FMType, _
                                           ByRef resultItem As ResultItem) As FMValue

        ' An untyped call is allowed. A typed one must be a list type.
        Try
            If Not expectedType Is Nothing Then
                ' ---- if the expected type is not a LIST:
                If Not expectedType.IsList Then
                    resultItem = ResultItem.Fail("Expected type is not a LIST.")
                    Return Nothing
                End If
            End If

            ' --- get value type of the List item
            Dim itemBType As String = "string" ' default
            ' Only double and integer items are converted. Every other item type is stored as
            ' strings.
            If Not expectedType Is Nothing Then
                Select Case expectedType.ItemListTypeName
                    Case "double" ' ItemListTypeName is the single item in LIST<x>
                        itemBType = "double"
                    Case "integer"
                        itemBType = "integer"
                End Select
            End If

            ' e.g. a double list is "double[]" with item type "double".
            Dim listTypeName As String = itemBType & "[]" ' List is always a one dimension array.
            Dim fmValueList As FMValue = FMValue.EmptyListValue(listTypeName, itemBType)

            ' ---- empty LIST
            If sConst = "" Then
                Return fmValueList ' NOTE IT IS AN EMPTY LIST (i.e. .IsEmpty = True)
            End If

            ' --- Check for tags:
            If Not IsTagInString(sConst, "{") Then
                resultItem = ResultItem.Fail("Missing LIST start bracket {")
                Return Nothing
            End If
            If Not IsTagInString(sConst, "}") Then
                resultItem = ResultItem.Fail("Missing LIST end bracket }")
                Return Nothing
            End If

            Dim lcList As String = ExtractStrBetweenChars(sConst, "{", "}")
            ' --- Reg.Exp Tokenizer: (Include separator ,;\n\r to set apart items)
            '      NO = assumes ' interpreted as string delimiters - used for strings
            '      YES = assumes ' interpreted as comments  - used for numeric values

            Dim item As String


            lcList = lcList.Trim
            Dim SwComment As Boolean = False

            ' Multiline lists split on line breaks and "|,;" only, so items may hold blanks,
            ' and " '" starts a trailing comment. Single-line lists also split on blanks.
            If lcList.Contains(ChrW(13)) Or lcList.Contains(ChrW(10)) Then
                ' CR LF is replaced first so a Windows line break gives one separator, not
                ' two.
                lcList = lcList.Replace(ChrW(13) & ChrW(10), "§")
                lcList = lcList.Replace(ChrW(10), "§")
                lcList = lcList.Replace(ChrW(13), "§")
                lcList = StringUtil.TokenizeBySep(lcList, "|,;".ToCharArray, "§"c)
                SwComment = True
            Else
                lcList = StringUtil.TokenizeBySep(lcList, " |,;".ToCharArray, "§"c)
            End If

            ' Each backslash-apostrophe pair becomes a double quote before the items are
            ' unquoted.
            lcList = lcList.Trim.Replace("\'", """")
            For Each item In lcList.Split("§"c)
                ' remember to set apart also comments ' here below:
                If SwComment Then
                    ' Only an apostrophe preceded by a blank starts a comment, so a leading
                    ' apostrophe is kept.
                    Dim p As Integer = item.IndexOf(" '")
                    If p >= 0 Then
                        item = item.Substring(0, p)
                    End If
                End If

                item = item.Trim

                ' Quoted items lose their quotes, and a doubled double quote inside collapses
                ' to one.
                If StringUtil.IsQuoted(item) Then
                    item = StringUtil.RemoveQuote(item.Trim).Replace("""""", """")
                End If
                Select Case itemBType
                    Case "double"
                        fmValueList.List.Add(FMValue.NewDouble(CSafeDbl(item)))
                    Case "integer"
                        fmValueList.List.Add(FMValue.NewInteger(CSafeInt(item)))
                    Case Else
                        fmValueList.List.Add(FMValue.NewString(item))
                End Select
            Next

            resultItem = ResultItem.Ok
            Return fmValueList

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Only double quotes are rejected. Item conversion still follows the expected type, so an
    ''' untyped VECTOR keyword gives string items.
    ''' </summary>
    Private Shared Function EvalConst_Vector(ByVal sConst As String, _
                    ByVal expectedType As FMType, ByRef resultItem As ResultItem) As FMValue

        If IsTagInString(sConst, """") Then
            resultItem = ResultItem.Fail("VECTOR constants must contain only numeric values.")
            Return Nothing
        End If

        Return EvalConst_List(sConst, expectedType, resultItem)

    End Function


    ''' <summary>
    ''' EvalConst_Table
    ''' </summary>
    ''' <param name="sConst"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function EvalConst_Table( _
                            ByVal sConst As String, _
                            ByVal expectedType As FMType, _
                            ByRef resultItem As ResultItem) As FMValue

        ' Rows are split on line breaks only. Each row is parsed as an untyped single-line
        ' list, so cells are strings and the value is always "string[][]".
        Try

            ' ----- Check if the expected type is a LIST
            If Not expectedType Is Nothing AndAlso Not expectedType.IsList Then
                resultItem = ResultItem.Fail("Expected type is not a TABLE.")
                Return Nothing
            End If

            Dim fmValueTable As FMValue = _
                    FMValue.EmptyListValue("string[][]", "string[]")

            ' ---- empty TABLE
            If sConst = "" Then
                Return fmValueTable ' NOTE IT IS AN EMPTY TABLE (i.e. .IsEmpty = True)
            End If

            ' ------ Check for tagged constant value
            If Not IsTagInString(sConst, "{") Then
                resultItem = ResultItem.Fail("Missing LIST start bracket {")
                Return Nothing
            End If
            If Not IsTagInString(sConst, "}") Then
                resultItem = ResultItem.Fail("Missing LIST end bracket }")
                Return Nothing
            End If

            Dim lcList As String = ExtractStrBetweenChars(sConst, "{", "}")
            lcList = lcList.Trim
            lcList = lcList.Replace(ChrW(13) & ChrW(10), "§")
            lcList = lcList.Replace(ChrW(10), "§")
            lcList = lcList.Replace(ChrW(13), "§")

            ' --- Tokenize according CR/LF:
            Dim term As String
            Dim fmValueItem As FMValue
            For Each term In lcList.Split("§"c)
                term = term.Trim.Replace(Environment.NewLine, "")
                ' Inside a row, blanks, "|", "," and ";" separate cells.
                fmValueItem = EvalConst_List("{" & term & "}", Nothing, resultItem)
                ' The first row that fails aborts the whole table.
                If resultItem.IsFail Then Return Nothing
                fmValueTable.List.Add(fmValueItem)
            Next

            resultItem = ResultItem.Ok
            Return fmValueTable

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rejects double quotes, then builds the same "string[][]" value as a table.
    ''' </summary>
    Private Shared Function EvalConst_Matrix(ByVal sConst As String, _
            ByVal expectedType As FMType, ByRef resultItem As ResultItem) As FMValue

        If IsTagInString(sConst, """") Then
            resultItem = ResultItem.Fail("MATRIX constants must contain only numeric values.")
            Return Nothing
        End If

        Return EvalConst_Table(sConst, expectedType, resultItem)

    End Function

    ''' <summary>
    ''' EvalConst_Structure
    ''' </summary>
    ''' <param name="sConst"></param>
    ''' <param name="expectedType"></param>
    ''' <param name="resultItem"></param>
    ''' <remarks>
    ''' STRUCTURE is similar to a List
    ''' Case 1 expected Type is not known
    ''' Case 2 expected Type is known
    ''' </remarks>
    Private Shared Function EvalConst_Structure( _
                                ByVal sConst As String, _
                                ByVal expectedType As FMType, _
                                ByVal SemEnv As FMSemanticEnv, _
                                ByRef resultItem As ResultItem) As FMValue

        ' Typed: only the type's declared fields may be assigned. Untyped: fields are created
        ' on first use.
        Try
            Dim lcList As String
            Dim varName As String
            Dim key As String
            Dim value As String

            Dim fmValueStruct As FMValue

            Dim htVariables As New Hashtable

            Dim SwTypeDef As Boolean = True

            If expectedType Is Nothing Then
                SwTypeDef = False
            End If

            If SwTypeDef Then
                If Not expectedType.IsStructure Then
                    resultItem = ResultItem.Fail("Expected type is not a STRUCTURE.")
                    Return Nothing
                End If
            End If

            If SwTypeDef Then
                ' Starting from the type's empty value supplies the field list that the
                ' Contains check below relies on.
                fmValueStruct = FMType.GetEmptyFMValue(expectedType, SemEnv)
            Else
                ' undefined (i.e. implicide defined)
                fmValueStruct = FMValue.EmptyStructureValue("tmpStructureType")
            End If

            ' ---- empty STRUCTURE
            If sConst = "" Then
                Return fmValueStruct ' NOTE IT IS AN EMPTY STRUCTURE (i.e. .IsEmpty = True)
            End If

            ' --- Check for tags:
            If Not IsTagInString(sConst, "{") Then
                resultItem = ResultItem.Fail("Missing STRUCTURE start bracket {")
                Return Nothing
            End If
            If Not IsTagInString(sConst, "}") Then
                resultItem = ResultItem.Fail("Missing STRUCTURE end bracket }")
                Return Nothing
            End If

            ' NOTE: Blanks and / , ; have to be used as field separators.
            lcList = ExtractStrWideFromTo(sConst, "{", "}") ' i.e. excludes the tags
            lcList = lcList.Trim

            ' --- Reg.Exp Tokenizer: (Include separator , to set apart items)
            '  NO = assumes ' interpreted as string delimiters - used for strings
            '  YES = assumes ' interpreted as comments  - used for numeric values

            If lcList.Contains(ChrW(13)) Or lcList.Contains(ChrW(10)) Then
                lcList = lcList.Replace(ChrW(13) & ChrW(10), "§")
                lcList = lcList.Replace(ChrW(10), "§")
                lcList = lcList.Replace(ChrW(13), "§")
            Else
                lcList = StringUtil.TokenizeBySep(lcList, " |,;".ToCharArray, "§"c)
            End If

            ' Multiline constants split fields on line breaks only, so a value may contain
            ' blanks. On one line, blanks and "|,;" split fields.
            For Each varName In lcList.Split("§"c)
                varName = varName.Trim ' Dictionary needs synch with RuntimeEnv
                If Not IsTagInString(varName, "=") Then
                    resultItem = ResultItem.Fail("Missing '=' in structure field (" & varName & ")")
                    Return Nothing
                End If

                ' The split keeps at most two parts, so "a=b=c" gives key "a" and value "b=c".
                ' The key is trimmed, the value is not.
                key = varName.Split("=".ToCharArray, 2)(0).Trim
                value = varName.Split("=".ToCharArray, 2)(1)

                key = StringUtil.RemoveQuote(key)

                If SwTypeDef Then
                    If Not fmValueStruct.Structure.Contains(key) Then
                        resultItem = ResultItem.Fail("Missing field into structure to assign: " & key)
                        Return Nothing
                    End If
                Else ' undefined type (implicite STRUCTURE):
                    ' New implicit fields start as empty strings.
                    If Not fmValueStruct.Structure.Contains(key) Then
                        fmValueStruct.Structure.AddField(key, FMValue.NewString(""))
                    End If
                End If

                value = StringUtil.RemoveQuote(value)
                ' --- Check type:

                Select Case fmValueStruct.Structure.FieldValue(key).Base.BaseType
                    ' For UNDEF fields NOTHING clears the value. Anything else is set as
                    ' given.
                    Case G.Enumerate.TypeRD.E_BASETYPE.UNDEF
                        If IsSameString(value, "NOTHING", True) Then
                            fmValueStruct.Structure.FieldValue(key).Base.ClearValue()
                            Continue For
                        End If
                    Case G.Enumerate.TypeRD.E_BASETYPE.TEXT, G.Enumerate.TypeRD.E_BASETYPE.NUMBER
                        If IsSameString(value, "NOTHING", True) Then
                            fmValueStruct.Structure.FieldValue(key).Base.ClearValue()
                            Continue For
                        End If
                        If fmValueStruct.Structure.FieldValue(key).Base.BaseType = G.Enumerate.TypeRD.E_BASETYPE.NUMBER _
                                AndAlso Not VBNetUtility.IsNumeric(value) Then
                            resultItem = ResultItem.Fail( _
                                    "This structure field cannot be converted to a numeric value: " & varName)
                            Return Nothing
                        End If
                    ' A non-base field is cleared whole on NOTHING. Otherwise its base value
                    ' is set from the text.
                    Case Else
                        If IsSameString(value, "NOTHING", True) Then
                            fmValueStruct.Structure.FieldValue(key).Clear()
                            Continue For
                        End If

                End Select

                fmValueStruct.Structure.FieldValue(key).Base.Set(value)

            Next

            resultItem = ResultItem.Ok
            Return fmValueStruct

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Eval an expression
    ''' </summary>
    ''' <param name="isByVal"></param>
    ''' <param name="expr"></param>
    ''' <param name="expectedType">
    ''' if nothing or empty then it is inferred.</param>
    ''' <param name="UseTypeCache">see semenv.check.</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' The ByVal flag determines the evaluation of constants:
    ''' if ByVal, a new value is always created, if ByRef the value is returned directly;
    ''' this is true also for RHS variables other types than base types (i.e. not numbers or texts).
    ''' </remarks>
    Private Shared Function EvalExpr( _
                        ByVal isByVal As Boolean, _
                        ByVal expr As SFMExp, _
                        ByVal expectedType As FMType, _
                        ByVal UseTypeCache As Boolean, _
                        ByVal semEnv As FMSemanticEnv, _
                        ByVal runEnv As FMRuntimeEnv, _
                        ByRef resultItem As ResultItem) As FMValue

        Try
            ' Constants must go through EvalConst. Reaching here with one is a failure.
            If expr.ExpType = G.Enumerate.E_EXP_TYPE.CONST Then
10:                 resultItem = ResultItem.Fail("Constant cannot be evaluated! Conctact GardeFen.")
                Return Nothing
            End If

            ' ---- Discard empty expressions
15:             If expr.Text <> "" Then
                ' A text starting with an apostrophe and containing no line feed is a one-line
                ' comment and yields an empty value. A multiline one goes on to be checked.
                If expr.Text.StartsWith("'") Then
20:                     If expr.Text.IndexOf(ChrW(10)) <= 0 Then ' i.e. single line comment - empty expression
                        If expectedType Is Nothing Then
30:                             Return FMType.GetEmptyFMValue(semEnv.String, semEnv)
                        Else
40:                             Return FMType.GetEmptyFMValue(expectedType, semEnv)
                        End If
                    End If
                End If
            End If

100:            If expr.ExpType = G.Enumerate.E_EXP_TYPE.VAL_EXP Then

                ' --- manage empty expressions:
                If expr.Text = "" Then

                    ' --- handle undefined expected type:
110:                    If (expectedType Is Nothing) Then

                        ' An empty untyped value expression yields an empty string and Ok.
                        resultItem = ResultItem.Ok
                        ' FIX: set String instead of undefined
                        ' no more supported !
                        Return FMValue.NewString("")

                    Else
                        ' ----- check if it is an ElementalType (e.g. text, number, bool) --
115:                        If expectedType.IsBaseType(G.Enumerate.TypeRD.E_BASETYPE.UNDEF) Then
                            ' An UNDEF expected type also yields an empty string instead of an
                            ' UNDEF value.
                            resultItem = ResultItem.Ok
                            ' FIX: The special undefined type should never appear
                            Return FMValue.NewString("")
                        End If

                        ' -------------------------------------------------------------------------
120:                        If expectedType.subType = G.Enumerate.TypeRD.E_SUBTYPE.LIST Then
125:                            Return FMType.GetEmptyFMValue(expectedType, semEnv)

                        Else

                            ' ---- handle single STRUCTURE:
                            Return FMType.GetEmptyFMValue(expectedType, semEnv)

                        End If
                    End If
                End If

            End If

            Dim exp As Object = Nothing
            Dim [type] As FMType = Nothing

150:            If expr.ExpType = G.Enumerate.E_EXP_TYPE.BOOL_EXP Then

                ' ---- Manage empty expressions:
                If expr.Text = "" Then

                    ' --- handle undefined expected type:
                    If (expectedType Is Nothing) Then
                        ' we can't use a default because may not be Boolean
152:                        Return FMType.GetEmptyFMValue(semEnv.String, semEnv)
                    Else
154:                        Return FMType.GetEmptyFMValue(expectedType, semEnv)
                    End If
                End If

            End If

            ' --- Expression is not empty here - values non empty

            ' --- check expression: return type:
200:            [type] = Check(expr, semEnv, UseTypeCache, exp, resultItem)
            ' A check failure stops here, so the expression never runs.
            If resultItem.IsFail Then
                Return Nothing
            End If

            ' --- manages val_exp 
            ' if it is a val_exp with expectedType undefined then set it to Type()
210:            If expectedType Is Nothing AndAlso expr.ExpType = G.Enumerate.E_EXP_TYPE.VAL_EXP Then
                ' Only VAL_EXP takes the checked type. An untyped BOOL_EXP keeps Nothing and
                ' so skips both the conversion check and the cast.
                expectedType = [type]
            End If

            ' --- check if can be converted to the expectedType
220:            If Not expectedType Is Nothing Then ' can be nothing only for VariableDeclaration
                ' The conversion is checked before the expression runs, so an incompatible
                ' type fails without evaluating anything.
                FMType.CanConvertFromTo([type], expectedType, semEnv, resultItem)
                If resultItem.IsFail Then
                    Return Nothing
                End If
            End If

            ' --- create EL instance for Eval:
            Dim el As New GardeFen.ExpressionLanguage.ELLogic.EL
230:            resultItem = ResultItem.Ok
            Dim oFMValue As FMValue = Nothing

            Try
                ' !!! here the expression is run actually
500:                oFMValue = el.Eval(exp, runEnv)
            Catch ex As Exception
                ' Runtime errors are returned as a failed result with the exception message,
                ' not raised.
                resultItem = ResultItem.Fail(ex.Message)
                Return Nothing
            End Try

            ' A run that produces no value is a failure.
            If oFMValue Is Nothing Then
                resultItem = ResultItem.Fail("Cannot evaluate expression " & expr.Text)
                Return Nothing
            End If

            ' ---- convert VARIANT to a defined type
            ' ----- value is different from type (check it at runtime!!!)

510:            If [type].isVariant AndAlso Not expectedType Is Nothing Then

                ' A variant's real type is known only after running. If its runtime type name
                ' is unknown to the semantic environment, the value falls through to the cast
                ' below.
                Dim tmpType As FMType = semEnv.LookupType(oFMValue.TypeName)
                If Not tmpType Is Nothing Then

520:                    If IsSameString(oFMValue.TypeName, expectedType.Name, True) Then
                        GoTo RETURN_DIRECT
                    End If
                    ' Any list value satisfies any list expected type here, whatever its item
                    ' type, so items are not converted.
                    If expectedType.IsList AndAlso oFMValue.IsListType Then
                        ' ---- same base type Deprecated (it should be always a different list)
                        GoTo RETURN_DIRECT
                    End If
                    If expectedType.IsStructure AndAlso oFMValue.IsStructureType Then
                        GoTo RETURN_DIRECT
                    End If
                    ' OLD TO CHECK (first command above):
                    If expectedType.isVariant Then
                        GoTo RETURN_DIRECT
                    End If
                    ' OK: below a copy of oFMValue (++!):
                End If
            End If

            ' if it is an ELLogicFunction such as IsMemberOf
            ' that returns a VarRef (in a Structure Return value)
            ' or any other wrong returned VarRef
610:            If Not expectedType Is Nothing AndAlso Not [type] Is Nothing Then
620:                If expectedType.isStructure And [type].isStructure Then
                    ' Structure to structure skips the cast even when the type names differ,
                    ' so fields are not converted to the expected type.
                    GoTo RETURN_DIRECT
                End If
            End If

            ' ---------------- do the cast if needed---------------------
650:            If Not expectedType Is Nothing AndAlso _
               Not IsSameString(expectedType.Name, [type].Name, True) Then
                ' NOTE: this is an explicit type checking:

                Dim oResult As FMValue
660:                oResult = FMType.GetEmptyFMValue(expectedType, semEnv)
670:                oResult.CopyFrom(oFMValue, semEnv, resultItem)
                If resultItem.IsFail Then
                    Return Nothing
                Else
                    Return oResult
                End If
            End If

RETURN_DIRECT:
            ' Only a value that is not flagged CopyByRef is cloned, and only on a ByVal call.
            ' A CopyByRef value is returned as the same instance even on ByVal.
            If isByVal AndAlso Not oFMValue.CopyByRef Then
700:                Return oFMValue.Clone
            Else
710:                Return oFMValue
            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' note: the sub has direct access to WS.Variables
    ''' </summary>
    ''' <param name="TaggedConst">tagged const [...${exp}...];
    ''' tags can be either ' or "" (mixed is allowed).</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' tags can be either ' or "" (mixed is allowed).
    ''' used for displaying exception messages.
    ''' recursive ?
    ''' </remarks>
    Public Shared Function EvalTaggedConst( _
                                ByVal TaggedConst As String, _
                                ByVal SemEnv As FMSemanticEnv, _
                                ByVal RunEnv As FMRuntimeEnv, _
                                ByRef resultItem As ResultItem) As String
        ' The pattern stops at the first "}", so "Size ${a+1} mm" evaluates "a+1", and an
        ' expression containing "}" is cut short. Each part is evaluated untyped and ByVal.
        Try
            If TaggedConst.Contains("${") Then

                Dim regExExpr As Regex
                Dim matches As MatchCollection
10:                 regExExpr = New Regex("\$\{(?<varExp>.+?)\}", RegexOptions.None)

20:                 matches = regExExpr.Matches(TaggedConst)

                ' Matches are collected before any replacement, so a substituted value that
                ' itself contains ${...} is not expanded again.
                If Not matches Is Nothing Then

30:                     For Each regMatch As Match In matches

                        Dim oFMV As FMValue = Nothing
                        Dim sVar As String

35:                         sVar = _
                            regMatch.Value.Substring(2, regMatch.Value.Length - 3)

40:                         oFMV = _
                            Eval(True, SFMExp.NewExpression(sVar), Nothing, SemEnv, RunEnv, _
                                    resultItem)
                        If resultItem.IsFail Then
                            ' On the first failing part, the text is returned with the earlier
                            ' parts already substituted and the rest left as written.
                            Return TaggedConst
                        End If

                        ' ----- NOTE can be used on Bools but only if expression evaluates to a bool
50:                         TaggedConst = _
                            TaggedConst.Replace(regMatch.Value, oFMV.ToString)

                    Next

                End If
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        ' ---- Return the tagged const:
        Return TaggedConst

    End Function

    ''' <summary>
    ''' FBLExps.ExtractTaggedExps
    ''' </summary>
    ''' <param name="TaggedConst"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' NOTE: return an unchecked array of expressions coded in tags; no syntax check is done
    ''' </remarks>
    Public Shared Function ExtractTaggedExps(ByVal TaggedConst As String) As String()

        ' Lists the ${...} bodies in order of appearance, duplicates kept, without evaluating
        ' them. Text without "${" gives an empty array.
        Dim ar As New List(Of String)

        Try

            If TaggedConst.Contains("${") Then

                Dim regExExpr As Regex
                Dim matches As MatchCollection
10:                 regExExpr = New Regex("\$\{(?<varExp>.+?)\}", RegexOptions.None)

20:                 matches = regExExpr.Matches(TaggedConst)

                If Not matches Is Nothing Then

30:                     For Each regMatch As Match In matches

                        Dim oFMV As FMValue = Nothing
                        Dim sVar As String

35:                         sVar = _
                            regMatch.Value.Substring(2, regMatch.Value.Length - 3)

40:                         ar.Add(sVar)

                    Next

                End If
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        ' ---- Return an array of expressions:
        Return ar.ToArray

    End Function

    ''' <summary>
    ''' EvalDirect
    ''' </summary>
    ''' <param name="expr">an expressions, just a string.
    ''' Compatibile with the old GardeFen.
    ''' </param>
    ''' <param name="semEnv"></param>
    ''' <param name="runEnv"></param>
    ''' <returns></returns>
    Public Shared Function EvalDirect(ByVal expr As String, _
                                    ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv) As FMValue

        ' Goes straight to the EL engine, with none of the type checking, conversion or
        ' cloning done in EvalExpr.
        Return GardeFen.ExpressionLanguage.ELLogic.EL.EvalDirect(expr, semEnv, runEnv)
    End Function

    Public Shared Function Check(ByVal exp As SFMExp, ByVal semEnv As FMSemanticEnv, _
                                    ByVal UseTypeCache As Boolean, _
                                    ByRef oAST As Object, _
                                    ByRef result As ResultItem) As FMType
        Try
            Dim el As GardeFen.ExpressionLanguage.ELLogic.EL
            Dim [Type] As FMType
            Dim elError As GardeFen.ExpressionLanguage.ELLogic.ELErrorManager
            Dim tmpExp As String

100:            el = New GardeFen.ExpressionLanguage.ELLogic.EL
            [Type] = Nothing
            '... create ELError instance for Eval: ---
110:            elError = New GardeFen.ExpressionLanguage.ELLogic.ELErrorManager
120:            tmpExp = exp.Text
            ' ----- NOTE: Dictionary does not work in ELLogic.ExpressionLanguage! (Includes RD Assembly)
            Try
                Dim swVAR As Boolean = False
130:                Select Case exp.ExpType
                    Case G.Enumerate.E_EXP_TYPE.CONST
                        Return Nothing
                    ' A C$ boolean returns Nothing with result untouched, so callers see no
                    ' failure and no type.
                    Case G.Enumerate.E_EXP_TYPE.BOOL_EXP
220:                        If tmpExp.StartsWith("C$") Then
                            Return Nothing ' Type is unknown.
                        End If
225:                        If tmpExp.StartsWith("T$") Then
                            Dim ar As String() = {}
230:                            ar = ExtractTaggedExps(tmpExp.Substring(2))
235:                            For Each item As String In ar
240:                                [Type] = el.SemanticCheck(item, semEnv, False, UseTypeCache, elError, oAST)
                                If Not elError.ELError Is Nothing Then
                                    result = ResultItem.Fail(item & " --> " & elError.ELError.Message & _
                                                            " at line  " & elError.ELError.Line.ToString _
                                                            & " col " & elError.ELError.Col.ToString)
                                    Return Nothing
                                End If
                            Next
                            ' For T$ the type of the last embedded expression is returned.
                            ' With no ${...} parts it stays Nothing.
                            Return [Type]
                        End If
250:                        If tmpExp.StartsWith("E$") OrElse tmpExp.StartsWith("F$") Then
                            ' The prefix is stripped before checking, so "E$x" and "F$x" are
                            ' checked as "x".
                            tmpExp = tmpExp.Substring(2)
                        End If
255:                        If tmpExp.StartsWith("V$") Then
                            swVAR = True
                        Else
                            Exit Select
                        End If
                        Exit Select
                    ' Value expressions are always checked in variable mode. Boolean
                    ' expressions use it only when the text, after any E$/F$ strip, starts
                    ' with V$.
                    Case G.Enumerate.E_EXP_TYPE.VAL_EXP
                        swVAR = True
                End Select
                ' --- check for Types inference when using Variables or functions
270:                [Type] = el.SemanticCheck(tmpExp, semEnv, swVAR, _
                                            UseTypeCache, elError, oAST)
            Catch ex As Exception
                ' An exception during checking only clears the type. The result fails only if
                ' the error manager recorded an error, otherwise Nothing is returned with
                ' result unchanged.
                [Type] = Nothing
            End Try

300:            If Not elError.ELError Is Nothing Then
                result = ResultItem.Fail(tmpExp & " --> " & elError.ELError.Message & _
                                        " at line  " & elError.ELError.Line.ToString _
                                        & " col " & elError.ELError.Col.ToString)
                Return Nothing
            Else
                Return [Type]
            End If

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Constants and empty text pass without checking. The check runs with the cache off, and
    ''' the AST is discarded because Nothing is passed to the ByRef argument.
    ''' </summary>
    Public Shared Function SemanticCheck(ByVal exp As SFMExp, ByVal semEnv As FMSemanticEnv, _
                                         ByRef result As ResultItem) As Boolean
        ' ---- constants pass test:
        result = ResultItem.Ok
        If exp.IsConstant Then
            Return True
        End If
        If exp.Text = "" Then
            Return True
        End If
        Check(exp, semEnv, False, Nothing, result)
        Return Not result.IsFail
    End Function

End Class
