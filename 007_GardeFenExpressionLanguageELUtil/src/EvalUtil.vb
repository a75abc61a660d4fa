' Implements the runtime meaning of the expression language's operators, literals, variable and
' field access, indexing and function calls. Each is a Shared function that takes the runtime env
' first and returns a new FMValue. Operands are first unwrapped from variants and then dispatched
' on base type: integer pairs stay integer, numeric mixes go through Double, and anything else
' falls back to late-bound .NET operators on the raw values. EvalFunc handles list-scanning and
' process-information built-ins in place, evaluating an expression string per list item inside
' paired scopes opened on both the semantic and the runtime environment. Every other function is
' bound by reflection, with arguments and return values marshalled between FMValue and .NET
' arrays.
#Region "Imports directives"
Imports System.Reflection
Imports GardeFen.ExpressionLanguage.Common
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD
Imports GardeFen.VisualBasic.Utility.EnumUtility
Imports GardeFen.ExpressionLanguage.BasicFunctions
#End Region

''' <summary>
''' Every member is Shared and keeps nothing between calls, so all state lives in the FMRuntimeEnv
''' and FMSemanticEnv passed in. Operators that ignore env still take it as their first parameter.
''' </summary>
Public Class EvalUtil

#Region "Unary Operations"

''' <summary>
''' Unary plus
''' </summary>
''' <param name="env">The runtime env</param>
''' <param name="a">Single operand</param>
''' <returns>FMValue</returns>
Public Shared Function EvalUnaryPlus(env As FMRuntimeEnv, a As FMValue) As FMValue
  ' Variants are unwrapped first so the operator sees the stored value's own base type. The result
  ' is tagged with that same base type, because unary plus leaves it unchanged.
  a = a.UnwrapVariant()
  ' The operator is applied late-bound to the raw .NET value, so the value's runtime type decides
  ' what the sign operator does.
  Dim r As Object = +a.Base.UntypedGet()
  Return New FMValue("", r, a.Base.BaseType)
End Function
''' <summary>
''' Negates the raw value late-bound and tags the result with the operand's original base type, as
''' EvalUnaryPlus does.
''' </summary>
Public Shared Function EvalUnaryMinus(env As FMRuntimeEnv, a As FMValue) As FMValue
  a = a.UnwrapVariant()
  Dim r As Object = -a.Base.UntypedGet()
  Return New FMValue("", r, a.Base.BaseType)
End Function

#End Region

#Region "Binary Operations"

''' <summary>
''' String concatenation wins as soon as either side is a string, so a number added to a string is
''' joined as text rather than summed. Otherwise integer pairs stay Integer, numeric mixes become
''' Double, and other types use the late-bound + of their raw values.
''' </summary>
Public Shared Function EvalPlus(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  Dim r As Object = Nothing
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  Dim bIsAstring As Boolean = a.IsBaseType(E_BASETYPE.T_STR),
      bIsbString As Boolean = b.IsBaseType(E_BASETYPE.T_STR)
  If bIsAstring Or bIsbString Then
    ' Esclusivamente stringa, manteniamo il padding trailing
    r = a.Base.GetStr("INV") + b.Base.GetStr("INV")
  Else
    ' Integer plus Integer is computed in Integer. Under VB's default overflow checking, a sum
    ' beyond Integer range raises OverflowException instead of widening.
    If a.Base.BaseType = E_BASETYPE.T_INTE And b.Base.BaseType = E_BASETYPE.T_INTE Then
      ' C'è solo interi, effettuiamo l'operazione in intero
      Dim ri As Integer = a.Base.GetInt() + b.Base.GetInt()
      Return New FMValue("", ri, E_BASETYPE.T_INTE)
    ElseIf a.Base.IsNumericType AndAlso b.Base.IsNumericType Then
      'C'è almeno un real, convertiamo in real
      Dim rd As Double = CDec(a.Base.GetDbl()) + CDec(b.Base.GetDbl())
      ' The sum was formed in Decimal before being stored as Double, so 0.1 + 0.2 gives exactly
      ' 0.3 instead of 0.30000000000000004. An operand beyond Decimal range (about 7.9E28) makes
      ' CDec throw OverflowException.
      Return New FMValue("", rd, E_BASETYPE.T_DOUB)
    Else
      ' Neither side is a string and they are not both numeric, as with dates or other raw types.
      ' The late-bound + of the underlying .NET values decides, and a type pair it does not
      ' support throws at runtime.
      r = a.Base.UntypedGet() + b.Base.UntypedGet()
    End If
  End If
  ' The result's base type is derived from the .NET type the late-bound operation produced. Only
  ' the string and fallback branches reach this line.
  Return New FMValue("", r, FMType.DotNetType2BaseType(r.GetType()))
End Function
''' <summary>
''' Booleans are turned into Doubles before dispatch, so a boolean operand takes the numeric
''' branches. Unlike EvalPlus there is no string branch, so strings reach the late-bound
''' subtraction.
''' </summary>
Public Shared Function EvalMinus(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  Dim r As Object = Nothing
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
  If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  ' Integer minus Integer stays Integer, with the same overflow behaviour as the sum in EvalPlus.
  If a.Base.BaseType = E_BASETYPE.T_INTE And b.Base.BaseType = E_BASETYPE.T_INTE Then
    ' C'è solo interi, effettuiamo l'operazione in intero
    Dim ri As Integer = a.Base.GetInt() - b.Base.GetInt()
    Return New FMValue("", ri, E_BASETYPE.T_INTE)
  ElseIf (a.Base.IsNumericType) AndAlso (b.Base.IsNumericType) Then
    'C'è almeno un real, convertiamo in real
    Dim rd As Double = CDec(a.Base.GetDbl()) - CDec(b.Base.GetDbl())
    ' The difference was computed in Decimal, so 0.3 - 0.1 gives exactly 0.2 rather than
    ' 0.19999999999999998.
    Return New FMValue("", rd, E_BASETYPE.T_DOUB)
  ElseIf (a.IsBaseType(E_BASETYPE.T_DATE)) And (b.IsBaseType(E_BASETYPE.T_DATE)) Then
    '13:58 31/05/2010 , gestione sottrazione tra date (b)
    Dim r2 As TimeSpan = a.Base.UntypedGet() - b.Base.UntypedGet()
    ' Date minus date is returned as total seconds in a Double, e.g. 10:01:30 minus 10:00:00 on
    ' the same day gives 90.0. This branch is reached only when neither numeric branch above
    ' matched.
    Return New FMValue("", r2.TotalSeconds, E_BASETYPE.T_DOUB)
  Else
    ' Any other pair is subtracted by the late-bound operator on the raw values, and the result
    ' type is read back from the .NET result.
    r = a.Base.UntypedGet() - b.Base.UntypedGet()
  End If
  Return New FMValue("", r, FMType.DotNetType2BaseType(r.GetType()))
End Function
''' <summary>
''' Booleans become Doubles first. Four branches then separate Double × Double, Integer × Integer, a
''' mix involving a Double, and everything else.
''' </summary>
Public Shared Function EvalStar(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  Dim r As Object
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
  If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  If a.IsBaseType(E_BASETYPE.T_DOUB) AndAlso b.IsBaseType(E_BASETYPE.T_DOUB) Then
    Dim rLsw As Double
    Try
      ' Multiplying in Decimal keeps short decimal fractions exact, e.g. 0.1 × 3 gives 0.3. When
      ' an operand or the product exceeds Decimal range (e.g. 1E20 × 1E20), CDec or the
      ' multiplication throws and the plain Double product is used instead.
      rLsw = CDec(a.Base.GetDbl()) * CDec(b.Base.GetDbl())
    Catch ex As Exception
      rLsw = (a.Base.GetDbl() * b.Base.GetDbl())
    End Try
    Return FMValue.NewDouble(rLsw)
  ElseIf (a.IsBaseType(E_BASETYPE.T_INTE) AndAlso b.IsBaseType(E_BASETYPE.T_INTE)) Then
    ' Both factors are widened to Long before multiplying, so the product of two Integers cannot
    ' overflow here. For example, 50000 × 50000 = 2,500,000,000 exceeds Integer.MaxValue and takes
    ' the branch below.
    Dim rI As Long = CLng(a.Base.GetInt()) * CLng(b.Base.GetInt())
    If rI > Integer.MaxValue Or rI < Integer.MinValue Then
      'Overflow, promuoviamo il risultato a Long
      Return New FMValue("", rI, E_BASETYPE.T_DOUB)
    Else
      ' Products inside Integer range are narrowed back and stay Integer, e.g. 300 × 4 = 1200.
      Return New FMValue("", CInt(rI), E_BASETYPE.T_INTE)
    End If
  ElseIf (a.IsBaseType(E_BASETYPE.T_DOUB) OrElse (b.IsBaseType(E_BASETYPE.T_DOUB))) Then
    ' A Double times an Integer is multiplied directly in Double, without the Decimal step used
    ' when both sides are Double.
    Dim rLsw As Double = a.Base.GetDbl() * b.Base.GetDbl()
    Return FMValue.NewDouble(rLsw)
  Else
    ' Non-numeric pairs fall to the late-bound * of the raw values.
    r = a.Base.UntypedGet() * b.Base.UntypedGet()
  End If
  Return New FMValue("", r, FMType.DotNetType2BaseType(r.GetType()))
End Function
''' <summary>
''' Booleans become Doubles. Division by zero is then intercepted for Integer and Double dividends,
''' only a Double ÷ Double pair goes through Decimal, and everything else uses the late-bound /
''' operator.
''' </summary>
Public Shared Function EvalDiv(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  Dim r As Object
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
  If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  ' Division by zero never throws for Integer or Double dividends: it returns the largest value of
  ' the dividend's type carrying the dividend's sign. So 5 / 0 gives Integer.MaxValue, -2.5 / 0.0
  ' gives -Double.MaxValue, and 0 / 0 gives 0.
  If (b.Base.IsNumericType) Then
    If b.Base.UntypedGet() = 0 Then
      Dim s = Math.Sign(a.Base.GetDbl())
      If (a.IsBaseType(E_BASETYPE.T_INTE)) Then Return FMValue.NewInteger(s * Integer.MaxValue)
      ' A dividend of any other base type skips both returns and continues to the general division
      ' below.
      If (a.IsBaseType(E_BASETYPE.T_DOUB)) Then Return FMValue.NewDouble(s * Double.MaxValue)
    End If
  End If
  ' Only Double ÷ Double goes through Decimal. An Integer with a Double, or two Integers, use the
  ' late-bound / below.
  If a.Base.BaseType = E_BASETYPE.T_DOUB AndAlso b.Base.BaseType = E_BASETYPE.T_DOUB Then
    Dim rLsw As Double
    Try
      ' Decimal division keeps results such as 0.3 / 0.1 exactly 3 instead of 2.9999999999999996.
      ' When a value is outside Decimal range, the Double quotient in the Catch is used.
      rLsw = CDec(a.Base.GetDbl()) / CDec(b.Base.GetDbl())
    Catch ex As Exception
      rLsw = a.Base.GetDbl() / b.Base.GetDbl()
    End Try
    Return FMValue.NewDouble(rLsw)
  Else
    ' VB's / yields a floating result even for two Integers, so 7 / 2 gives 3.5, and the base type
    ' derived below follows that result.
    r = a.Base.UntypedGet() / b.Base.UntypedGet()
  End If
  Return New FMValue("", r, FMType.DotNetType2BaseType(r.GetType()))
End Function
''' <summary>
''' Exponentiation is left to the late-bound ^ operator, which in VB yields a Double, so 2 ^ 3
''' returns 8.0 typed from the .NET result. There is no integer-preserving branch here.
''' </summary>
Public Shared Function EvalExp(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
  If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  Dim r = a.Base.UntypedGet() ^ b.Base.UntypedGet()
  Return New FMValue("", r, FMType.DotNetType2BaseType(r.GetType()))
End Function

#End Region

#Region "Literals"

''' <summary>
''' Integer.Parse follows the current culture. Text outside Integer range, such as "3000000000",
''' throws OverflowException, and non-numeric text throws FormatException, instead of producing a
''' value.
''' </summary>
Public Shared Function EvalIntegerLiteral(env As FMRuntimeEnv, literal As String) As FMValue
  Return FMValue.NewInteger(Integer.Parse(literal))
End Function
''' <summary>
''' "Tizio""Caio"" Paperino"
''' </summary>
''' <param name="env"></param>
''' <param name="literal">La stringa, comprensiva di apici</param>
''' <returns>String</returns>
Public Shared Function EvalStringLiteral(env As FMRuntimeEnv, literal As String) As FMValue
  Dim result As String
  Dim sSearch As String = Chr(34)
  Dim sRepl As String = Chr(34) + Chr(34)
  ' The first and last characters are taken to be the enclosing quotes and dropped, then each
  ' doubled quote inside becomes a single one. So the source text "a""b" yields a"b. A literal
  ' shorter than two characters makes Substring throw ArgumentOutOfRangeException.
  result = literal.Substring(1, literal.Length - 2)
  If result.Contains(sRepl) Then result = result.Replace(sRepl, sSearch)
  Return FMValue.NewString(result)
End Function
''' <summary>
''' Real literals are converted by CSafeDbl rather than Double.Parse, so separator handling and
''' malformed text are governed by that helper.
''' </summary>
Public Shared Function EvalRealLiteral(env As FMRuntimeEnv, literal As String) As FMValue
  Return FMValue.NewDouble(CSafeDbl(literal))
End Function
Public Shared Function EvalBooleanLiteral(env As FMRuntimeEnv, bValue As Boolean) As FMValue
  Return FMValue.NewBoolean(bValue)
End Function

#End Region

#Region "Comparisons"

''' <summary>
''' Booleans are turned into Doubles only when at least one operand is numeric, so a boolean
''' compared with a number is compared numerically. Two booleans, or a boolean and a string, reach
''' the late-bound operator unchanged.
''' </summary>
Public Shared Function EvalLessThan(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  ' If this is a numeric comparison, normalize operands to Double
  If (a.Base.IsNumericType) OrElse (b.Base.IsNumericType) Then
    If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
    If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  End If
  ' For non-numeric operands, the late-bound < of the raw .NET values decides the order, so its
  ' rules for strings and dates apply.
  Dim r As Boolean = a.Base.UntypedGet() < b.Base.UntypedGet()
  Return FMValue.NewBoolean(r)
End Function
''' <summary>
''' Same normalization as EvalLessThan, with the late-bound &gt; deciding.
''' </summary>
Public Shared Function EvalGreaterThan(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  ' If this is a numeric comparison, normalize operands to Double
  If (a.Base.IsNumericType) OrElse (b.Base.IsNumericType) Then
    If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
    If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  End If
  Dim r As Boolean = a.Base.UntypedGet() > b.Base.UntypedGet()
  Return FMValue.NewBoolean(r)
End Function
''' <summary>
''' Same normalization as EvalLessThan, with the late-bound &lt;= deciding.
''' </summary>
Public Shared Function EvalLessThanOrEqual(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  ' If this is a numeric comparison, normalize operands to Double
  If (a.Base.IsNumericType) OrElse (b.Base.IsNumericType) Then
    If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
    If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  End If
  Dim r As Boolean = a.Base.UntypedGet() <= b.Base.UntypedGet()
  Return FMValue.NewBoolean(r)
End Function
''' <summary>
''' Same normalization as EvalLessThan, with the late-bound &gt;= deciding.
''' </summary>
Public Shared Function EvalGreaterThanOrEqual(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  ' If this is a numeric comparison, normalize operands to Double
  If (a.Base.IsNumericType) OrElse (b.Base.IsNumericType) Then
    If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
    If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
  End If
  Dim r As Boolean = a.Base.UntypedGet() >= b.Base.UntypedGet()
  Return FMValue.NewBoolean(r)
End Function
''' <summary>
''' Two structures, or two lists, are compared by their own EqualTo. A structure against a list, or
''' against a single value, goes to the base-value path below.
''' </summary>
Public Shared Function EvalEqual(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsStructureType And b.IsStructureType Then
    Return FMValue.NewBoolean(a.Structure.EqualTo(b.Structure))
  ElseIf a.IsListType And b.IsListType Then
    Return FMValue.NewBoolean(a.List.EqualTo(b.List))
  Else
    ' If this is a numeric comparison, normalize operands to Double
    If (a.Base.IsNumericType) OrElse (b.Base.IsNumericType) Then
      If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
      If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
    End If
    ' Single values are compared through the base value's EqualTo after boolean normalization, so
    ' the rules for mixed-type operands are those of that method.
    Dim r As Boolean = a.Base.EqualTo(b.Base)
    Return FMValue.NewBoolean(r)
  End If
End Function
''' <summary>
''' Exact negation of EvalEqual on every path, with the same structure, list and boolean handling.
''' </summary>
Public Shared Function EvalNotEqual(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsStructureType And b.IsStructureType Then
    Return FMValue.NewBoolean(Not a.Structure.EqualTo(b.Structure))
  ElseIf a.IsListType And b.IsListType Then
    Return FMValue.NewBoolean(Not a.List.EqualTo(b.List))
  Else
    ' If this is a numeric comparison, normalize operands to Double
    If (a.Base.IsNumericType) OrElse (b.Base.IsNumericType) Then
      If a.IsBaseType(E_BASETYPE.T_BOOL) Then a = FMValue.NewDouble(CDbl(a.Base.GetDbl()))
      If b.IsBaseType(E_BASETYPE.T_BOOL) Then b = FMValue.NewDouble(CDbl(b.Base.GetDbl()))
    End If
    Dim r As Boolean = Not a.Base.EqualTo(b.Base)
    Return FMValue.NewBoolean(r)
  End If
End Function
''' <summary>
''' Compare two values 
''' </summary>
''' <returns>-1 if A precedes B, 0 if A=B, 1 if A follows B</returns>
Public Shared Function CompareValues(a As FMValue, b As FMValue, env As FMRuntimeEnv) As Integer
  ' Takes env last, unlike the evaluators. Equality is tested first and greater-than second, so
  ' one comparison costs up to two evaluations. A pair that is neither equal nor greater,
  ' including values that cannot be ordered, returns -1: 3 vs 3 gives 0, 5 vs 2 gives 1, 2 vs 5
  ' gives -1.
  Dim bEqual As Boolean = EvalEqual(env, a, b).Base.GetBool()
  If bEqual Then Return 0
  Dim bGt As Boolean = EvalGreaterThan(env, a, b).Base.GetBool()
  If bGt Then Return 1
  Return -1
End Function
#End Region

#Region "Logical operations"

''' <summary>
''' Logical/Bitwise and
''' </summary>
''' <param name="env"></param>
''' <param name="a"></param>
''' <param name="b"></param>
''' <returns></returns>
Public Shared Function EvalLogicalAnd(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  ' Two Integers are combined bit by bit, e.g. 6 And 3 = 2. Any other pair, including an Integer
  ' with a Boolean, is read as booleans through GetBool and yields a Boolean.
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsBaseType(E_BASETYPE.T_INTE) AndAlso b.IsBaseType(E_BASETYPE.T_INTE) Then
    Return FMValue.NewInteger(a.Base.GetInt() And b.Base.GetInt())
  Else
    ' Both operands are already evaluated values, so AndAlso only skips reading b's boolean, not
    ' computing b's expression.
    Dim r As Boolean = ((a.Base.GetBool()) AndAlso (b.Base.GetBool()))
    Return FMValue.NewBoolean(r)
  End If
End Function
''' <summary>
''' Logical/Bitwise or
''' </summary>
''' <param name="env"></param>
''' <param name="a"></param>
''' <param name="b"></param>
''' <returns></returns>
Public Shared Function EvalLogicalOr(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  ' Two Integers are combined bitwise, e.g. 6 Or 3 = 7. Otherwise the result is a Boolean from
  ' GetBool on both sides, and OrElse skips reading b once a is true.
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsBaseType(E_BASETYPE.T_INTE) AndAlso b.IsBaseType(E_BASETYPE.T_INTE) Then
    Return FMValue.NewInteger(a.Base.GetInt() Or b.Base.GetInt())
  Else
    Dim r As Boolean = ((a.Base.GetBool()) OrElse (b.Base.GetBool()))
    Return FMValue.NewBoolean(r)
  End If
End Function
''' <summary>
''' Logical/Bitwise xor
''' </summary>
''' <param name="env"></param>
''' <param name="a"></param>
''' <param name="b"></param>
''' <returns></returns>
Public Shared Function EvalLogicalXOr(env As FMRuntimeEnv, a As FMValue, b As FMValue) As FMValue
  ' Two Integers are combined bitwise, e.g. 6 Xor 3 = 5. Otherwise the result is the Xor of the
  ' two GetBool results.
  a = a.UnwrapVariant() : b = b.UnwrapVariant()
  If a.IsBaseType(E_BASETYPE.T_INTE) AndAlso b.IsBaseType(E_BASETYPE.T_INTE) Then
    Return FMValue.NewInteger(a.Base.GetInt() Xor b.Base.GetInt())
  Else
    Dim r As Boolean = ((a.Base.GetBool()) Xor (b.Base.GetBool()))
    Return FMValue.NewBoolean(r)
  End If
End Function
''' <summary>
''' Logical/Bitwise not
''' </summary>
''' <param name="env"></param>
''' <param name="a"></param>
''' <returns></returns>
Public Shared Function EvalLogicalNot(env As FMRuntimeEnv, a As FMValue) As FMValue
  a = a.UnwrapVariant()
  ' An Integer is complemented bit by bit, so Not 0 = -1 and Not 5 = -6 rather than a boolean
  ' negation. Any other type goes through GetBool.
  If a.IsBaseType(E_BASETYPE.T_INTE) Then
    Return FMValue.NewInteger(Not a.Base.GetInt())
  Else
    Dim r As Boolean = Not (a.Base.GetBool())
    Return FMValue.NewBoolean(r)
  End If
End Function


#End Region

#Region "Fields. indexing, variables"

''' <summary>
''' Evaluate a field
''' </summary>
''' <param name="env"></param>
''' <param name="oVal">FMValue del parent</param>
''' <returns>FMValue</returns>
''' <remarks></remarks>
Public Shared Function EvalField(env As FMRuntimeEnv, oVal As FMValue, sFieldName As String) As FMValue
  ' A missing parent structure is reported together with the field name, instead of failing later
  ' on a null reference.
  If oVal Is Nothing Then
    Throw New Exception("Structure is missing while evaluating field: " + sFieldName)
  End If
  ' Names written in braces are unwrapped, e.g. "{Total}" becomes "Total". This happens only when
  ' the name begins with a brace, and then every brace in it is removed, not just the outer pair.
  If sFieldName.StartsWith("{") Then sFieldName = sFieldName.Replace("{", "").Replace("}", "")
  ' A missing field throws instead of returning Nothing, so a successful call always yields the
  ' field's value.
  If Not oVal.Structure.Contains(sFieldName) Then
    Throw New Exception("Field not found: " + sFieldName)
  End If
  Return oVal.Structure.FieldValue(sFieldName)
End Function

''' <summary>
''' A name declared in the semantic env with the Rule role is recomputed on every read by calling
''' the rule through env.Call. Every other name, and every name when there is no semantic env, is
''' read straight from the runtime env.
''' </summary>
Public Shared Function EvalVar(env As FMRuntimeEnv, varName As String) As FMValue
  Dim r As FMValue

  Dim sm = env.GetSemanticEnv()
  If sm IsNot Nothing Then
    Dim v = sm.LookupVar(varName)
    If v IsNot Nothing Then
      'se ha ruolo rule lo chiamo, altrimenti ritorno il valore della variabile:
      'cosi la "call" supporta tutti i tipi di argomenti, non solo i rule!
      If v.Role = FMVar.E_VAR_ROLE.Rule Then
        Dim sEvalMsg As String = ""
        'si chiama la funzione per calcolare la regola...
        r = env.Call(varName, Nothing, "", sEvalMsg)
        If sEvalMsg <> "" Then
          Throw New RDExecException("Rule [" & varName & "]: " & sEvalMsg)
        End If
        If r Is Nothing Then
          Throw New RDExecException("Rule [" & varName & "]: Cannot calculate value.")
        End If
        'aggiorno il valore della variabile associata alla regola
        Dim rv As FMValue = env.GetVar(varName)
        ' When the runtime env also holds a variable of the rule's name, the computed value is
        ' copied into it and OnRuleUpdate is raised, so plain reads and listeners see the fresh
        ' value. A failed copy throws with the copy's message.
        If rv IsNot Nothing Then
          Dim ri = ResultItem.Ok()
          rv.CopyFrom(r, "*", env.GetSemanticEnv(), ri)
          If ri.IsFail Then
            Throw New RDExecException("Rule [" & varName & "]: " & ri.Msg)
          End If
          env.OnRuleUpdate(varName, rv)
        End If
        'se c'era stato un errore nel calcolo della regola verrà propagato tramite la variabile il cui valore verrà messo a null
        'e le cui istruzioni falliranno "on error".
        Return r
      End If
    End If
  End If
  ' Non-rule variables come straight from the runtime env, so an unknown name yields whatever
  ' GetVar returns for it.
  r = env.GetVar(varName)
  Return r
End Function

''' <summary>
''' Index operator
''' </summary>
''' <param name="env"></param>
''' <param name="listValue">List to apply the index to</param>
''' <param name="index">FMValue of index</param>
''' <returns>FMValue</returns>
''' <remarks></remarks>
Public Shared Function EvalIndexOp(env As FMRuntimeEnv, listValue As FMValue, index As FMValue) As FMValue
  ' Only list values can be indexed. The index's base type then chooses between lookup by position
  ' and lookup by key.
  If Not listValue.IsListType Then Throw New Exception("Value is not a list, cannot apply index.")
  Dim sIndex As String
  Select Case index.Base.BaseType
    Case E_BASETYPE.T_STR
      sIndex = index.Base.GetStr()
      ' A string that reads as an integer is used as a position, so "2" and 2 address the same
      ' item. Any other string goes to the list's string indexer as a key.
      If IsInteger(sIndex) Then
        Return listValue.List(CSafeInt(sIndex))
      Else
        Return listValue.List(sIndex)
      End If
    Case E_BASETYPE.T_INTE
      Return listValue.List(index.Base.GetInt())
    Case E_BASETYPE.T_DOUB
      ' Doubles are truncated toward zero with Fix, so 2.9 selects position 2 and -1.5 selects -1.
      ' Range checking is left to the list indexer.
      Return listValue.List(CInt(Fix(index.Base.GetDbl())))
    Case Else
      ' Booleans, dates and other types are rejected, with the offending base type named in the
      ' message.
      Throw New Exception("Index can be of integer, double or string type only, found " +
                          index.Base.BaseType.ToString())
  End Select
End Function

''' <summary>
''' EvalSelf, EvalSelfIdx, EvalParent, EvalRoot and EvalParam return the env's current Me, index,
''' parent, root and parameter variables. Inside the by-expression scans in EvalFunc, Me and the
''' index are the item and position set for each iteration.
''' </summary>
Public Shared Function EvalSelf(env As FMRuntimeEnv) As FMValue
  Return env.GetMeVar()
End Function
Public Shared Function EvalSelfIdx(env As FMRuntimeEnv) As FMValue
  Return env.GetIndexVar()
End Function
Public Shared Function EvalParent(env As FMRuntimeEnv) As FMValue
  Return env.GetParentVar()
End Function
Public Shared Function EvalRoot(env As FMRuntimeEnv) As FMValue
  Return env.GetRootVar()
End Function
Public Shared Function EvalParam(env As FMRuntimeEnv) As FMValue
  Return env.GetParamVar()
End Function

#End Region

#Region "Function call"

''' <summary>
''' Evaluate a function call, using RDBasic information associated with corresponding STAO's METHOD node
''' </summary>
''' <param name="env">The FMRuntimeEnv</param>
''' <param name="funcName">The name of the function to call</param>
''' <param name="argsValue">ArrayList of FMValue args</param>
''' <returns>FMValue</returns>
Public Shared Function EvalFunc(env As FMRuntimeEnv, funcName As String, argsValue As ArrayList) As FMValue

  'Step 1: Lookup functionName
  'Prendiamo in considerazione le funzioni speciali (manteniamo il case-sensitive)
10:   Dim f As FunctionEntry = SymbolTableUtil.FunctionLookup(env, funcName)

20:   If f.IsSpecial Then
    ' f comes from SymbolTableUtil.FunctionLookup. Special built-ins are matched by name ignoring
    ' case and handled entirely here, returning before any reflection binding; a special name with
    ' no Case below continues to the reflection path. Arguments arrive already evaluated in
    ' argsValue and their count is not checked here, so a missing one surfaces as an
    ' ArgumentOutOfRangeException from the ArrayList.
    Select Case f.Name.ToUpperInvariant()
      Case "COUNT".ToUpperInvariant()
        Dim listValue = CType(argsValue(0), FMValue)
        ' Count returns the number of items in the list passed as the first argument.
        Return FMValue.NewInteger(listValue.List.Count)
      ' CountByExp(list, exprString) evaluates the expression text once per item, with Me bound to
      ' the item and the index to its position, and counts the items that give True. An evaluation
      ' error or a non-boolean result aborts the whole count with an exception.
      Case "CountByExp".ToUpperInvariant()
        'Aggiunta funzione CountByExp, mod 14/10/08 v.1.8c
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Dim matchCondition As FMValue = CType(argsValue(1), FMValue)
        Dim sm As FMSemanticEnv = env.GetSemanticEnv()
        If sm Is Nothing Then
          Throw New Exception("CountByExp(): Missing semantic environment")
        End If

        If Not listValue.IsListType Then Throw New Exception("CountByExp(): First argument must be of list type")
        If Not matchCondition.IsBaseType(E_BASETYPE.T_STR) Then Throw New Exception(
          "CountByExp(): Matching boolean expression must be specified as a string value")

        Dim sExp As String = matchCondition.Base.GetStr()
        Dim res As FMValue, s As String
        Dim counter As Integer = 0
        ' The item type is resolved first so the expression can be checked against it: the
        ' semantic scope declares Me with that type, and the index as Integer, before any
        ' evaluation.
        Dim itemType As FMType = sm.LookupType(listValue.List.ItemListTypeName)
        If itemType Is Nothing Then Throw New Exception(
          "CountByExp(): Unable to retrieve list item type")
        ' Both environments enter a scope together and leave it together in Finally, so the Me and
        ' index variables of the scan never leak into the caller, even when evaluation throws. The
        ' argument checks all run before the scopes open, so their exceptions leave nothing to
        ' close.
        sm.EnterScope()
        sm.AddMeVar(itemType)
        sm.AddIndexVar(sm.Integer())

        env.EnterScope()
        ' Me and the index are declared in the new runtime scope with no value and False, and each
        ' iteration then reassigns them with True.
        env.AddMeVar(Nothing, False)
        env.AddIndexVar(Nothing, False)
        Try

          Dim idx As Integer = 0
          For Each value As FMValue In listValue.List.AllValues
            env.AddMeVar(value, True)
            env.AddIndexVar(FMValue.NewInteger(idx), True)
            s = ""
            res = env.Eval(sExp, s)
            If s <> "" Then Throw New Exception("CountByExp(): Expression matching failed: " + s)
            If Not res.IsBaseType(E_BASETYPE.T_BOOL) Then Throw New Exception(
              "CountByExp(): Expression matching must return a boolean value")
            If res.Base.GetBool Then counter += 1
            idx += 1
          Next
          ' An empty list returns 0 without evaluating the expression at all.
          Return FMValue.NewInteger("", counter)
        Catch ex As Exception
          Throw ex
        Finally
          env.LeaveScope()
          sm.LeaveScope()

        End Try

      ' ExistByExp runs the same scan as CountByExp but returns True at the first item whose
      ' expression is True, so later items are never evaluated. An empty list, or no match,
      ' returns False.
      Case "ExistByExp".ToUpperInvariant()
        'Aggiunta funzione ExistByExp, mod 16/04/10 v.1.15b
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Dim matchCondition As FMValue = CType(argsValue(1), FMValue)
        Dim sm As FMSemanticEnv = env.GetSemanticEnv()
        If sm Is Nothing Then
          Throw New Exception("ExistByExp(): Missing semantic environment")
        End If

        If Not listValue.IsListType Then Throw New Exception("ExistByExp(): First argument must be of list type")
        If Not matchCondition.IsBaseType(E_BASETYPE.T_STR) Then Throw New Exception(
          "ExistByExp(): Matching boolean expression must be specified as a string value")

        Dim sExp As String = matchCondition.Base.GetStr()
        Dim res As FMValue, s As String
        Dim itemType As FMType = sm.LookupType(listValue.List.ItemListTypeName)
        If itemType Is Nothing Then Throw New Exception(
          "ExistByExp(): Unable to retrieve list item type")
        sm.EnterScope()
        sm.AddMeVar(itemType)
        sm.AddIndexVar(sm.Integer())

        env.EnterScope()
        env.AddMeVar(Nothing, False)
        env.AddIndexVar(Nothing, False)
        Try

          Dim idx As Integer = 0
          For Each value As FMValue In listValue.List.AllValues
            env.AddMeVar(value, True)
            env.AddIndexVar(FMValue.NewInteger(idx), True)
            s = ""
            res = env.Eval(sExp, s)
            If s <> "" Then Throw New Exception("ExistByExp(): Expression matching failed: " + s)
            If Not res.IsBaseType(E_BASETYPE.T_BOOL) Then Throw New Exception(
              "ExistByExp(): Expression matching must return a boolean value")
            If res.Base.GetBool Then
              Return FMValue.NewBoolean(True)
            End If
            idx += 1
          Next
          Return FMValue.NewBoolean(False)
        Catch ex As Exception
          Throw ex
        Finally
          env.LeaveScope()
          sm.LeaveScope()

        End Try


      ' IndexOf delegates to the list's own IndexOf with the second argument's FMValue, so
      ' equality follows that method.
      Case "IndexOf".ToUpperInvariant()
        'Aggiunto 09/05/2012 v.2.1.2c
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Return FMValue.NewInteger("", listValue.List.IndexOf(CType(argsValue(1), FMValue)))
      ' IndexOfByExp(list, exprString, start) returns the position of the first item whose
      ' expression is True, or -1 when none matches. A start of exactly -1 selects a parallel scan
      ' of the whole list; any other start selects a sequential scan from that position.
      Case "IndexOfByExp".ToUpperInvariant()
        '15:16 16/04/2010 , v.1.15b Aggiunta la funzione IndexOfByExp
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Dim matchCondition As FMValue = CType(argsValue(1), FMValue)
        Dim startIdx As FMValue = CType(argsValue(2), FMValue)
        Dim sm As FMSemanticEnv = env.GetSemanticEnv()
        If sm Is Nothing Then
          Throw New Exception("IndexOfByExp(): Missing semantic environment")
        End If

        If Not listValue.IsListType Then Throw New Exception("IndexOfByExp(): First argument must be of list type")
        If Not matchCondition.IsBaseType(E_BASETYPE.T_STR) Then Throw New Exception(
          "IndexOfByExp(): Matching boolean expression must be specified as a string value")
        If Not startIdx.IsBaseType(E_BASETYPE.T_INTE) Then Throw New Exception(
          "IndexOfByExp(): Starting index must be integer type")
        Dim i As Integer = startIdx.Base.GetInt()

        Dim sExp As String = matchCondition.Base.GetStr()
        Dim res As FMValue, s As String
        Dim fms As Integer = -1

        Dim itemType As FMType = sm.LookupType(listValue.List.ItemListTypeName)
        If itemType Is Nothing Then Throw New Exception(
          "IndexOfByExp(): Unable to retrieve list item type")
        sm.EnterScope()
        sm.AddMeVar(itemType)
        sm.AddIndexVar(sm.Integer())

        env.EnterScope()
        env.AddMeVar(Nothing, False)
        env.AddIndexVar(Nothing, False)

        ' -1 is a mode switch, not a position: it triggers Parallel.For over 0 to Count-1. A start
        ' below -1 is clamped to 0 in the sequential branch.
        If i = -1 Then
          i = 0
          'LAUNCH PARALLEL
          '***************
          Dim maxIdx As Integer = listValue.List.AllValues.Count
          Dim firstExp As Integer = -1
          env.AddMeVar(Nothing, True)
          s = ""
          Try
            ' UseThreadMeValue is switched on only around the parallel loop, where several
            ' iterations set Me and the index concurrently, and is switched back off in Finally.
            env.UseThreadMeValue = True
            Dim loopResult = System.Threading.Tasks.Parallel.For(
              i, maxIdx,
              Sub(index, state)
                ' Iterations above the lowest index that called Break return at once. Iterations
                ' already running check again after evaluating, so a later result is discarded.
                If state.ShouldExitCurrentIteration Then Return
                Dim value As FMValue = listValue.List(index)
                Dim s1 As String = ""
                Dim res1 As FMValue = Nothing
                env.AddMeVar(value, True)
                env.AddIndexVar(FMValue.NewInteger(index), True)
                ' Each iteration collects its error in its own s1. Only the shared s is examined
                ' after the loop, and when several iterations fail at once it holds one of their
                ' messages.
                res1 = env.EvalDirect(sExp, s1)

                If state.ShouldExitCurrentIteration Then
                  Return
                End If
                If s1 <> "" Then
                  s = "IndexOfByExp-Parallel(): Expression matching failed: " + s1
                  state.Break()
                Else
                  If Not res1.IsBaseType(E_BASETYPE.T_BOOL) Then
                    s = "IndexOfByExp-Parallel(): Expression matching must return a boolean value"
                    state.Break()
                  Else
                    If res1.Base.GetBool Then
                      ' Break still runs the lower indices, so the loop's lowest break is the
                      ' first match.
                      state.Break()
                    End If
                  End If
                End If

              End Sub)
            ' A failure message takes precedence over a match: the exception is thrown even if
            ' some index matched.
            If s <> "" Then Throw New Exception(s)
            ' Stays -1 when no item matches.
            If loopResult.LowestBreakIteration.HasValue Then firstExp = CInt(loopResult.LowestBreakIteration.Value)
          Catch ex As Exception
            Throw ex
          Finally
            env.UseThreadMeValue = False
            env.LeaveScope()
            sm.LeaveScope()
          End Try
          ' With matches at positions 3 and 7, iteration 7 may break first, but index 3 still runs
          ' and breaks too, so LowestBreakIteration and the result are 3.
          Return FMValue.NewInteger("", firstExp)
        Else
          '*************************************************
          If i < 0 Then i = 0
          s = ""
          Dim x As FMValue
          Dim bFirst As Boolean = True
          Try

            ' Scanning stops at the first True. Only the first evaluated result is type-checked,
            ' so later results go straight to GetBool. A start at or beyond Count skips the loop
            ' and returns -1.
            For i = i To listValue.List.AllValues.Count - 1
              x = listValue.List(i)
              env.AddMeVar(x, True)
              env.AddIndexVar(FMValue.NewInteger(i), True)
              res = env.EvalDirect(sExp, s)
              If Not s = "" Then Throw New Exception("IndexOfByExp(): Expression matching failed: " + s)
              If bFirst Then
                bFirst = False
                If Not res.IsBaseType(E_BASETYPE.T_BOOL) Then Throw New Exception(
                  "IndexOfByExp(): Expression matching must return a boolean value")
              End If

              If res.Base.GetBool Then
                fms = i
                Exit For
              End If
            Next
          Catch ex As Exception
            Throw ex
          Finally
            env.LeaveScope()
            sm.LeaveScope()

          End Try
          Return FMValue.NewInteger(fms)
        End If

      ' IndexesOfByExp returns an Integer[] list of every matching position. It uses the same
      ' start rule as IndexOfByExp: -1 scans in parallel, anything else scans sequentially from
      ' the clamped start.
      Case "IndexesOfByExp".ToUpperInvariant()
        'Aggiunto 15/06/2010 v.1.15c
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Dim matchCondition As FMValue = CType(argsValue(1), FMValue)
        Dim startIdx As FMValue = CType(argsValue(2), FMValue)
        Dim sm As FMSemanticEnv = env.GetSemanticEnv()
        If sm Is Nothing Then
          Throw New Exception("IndexesOfByExp(): Missing semantic environment")
        End If

        If Not listValue.IsListType Then Throw New Exception("IndexesOfByExp(): First argument must be of list type")
        If Not matchCondition.IsBaseType(E_BASETYPE.T_STR) Then Throw New Exception(
          "IndexesOfByExp(): Matching boolean expression must be specified as a string value")
        If Not startIdx.IsBaseType(E_BASETYPE.T_INTE) Then Throw New Exception(
          "IndexesOfByExp(): Starting index must be integer type")
        Dim i As Integer = startIdx.Base.GetInt()

        Dim sExp As String = matchCondition.Base.GetStr()
        Dim res As FMValue, s As String
        Dim fms As FMValue = FMValue.EmptyListValue("Integer[]", "Integer")

        Dim itemType As FMType = sm.LookupType(listValue.List.ItemListTypeName)
        If itemType Is Nothing Then Throw New Exception(
          "IndexesOfByExp(): Unable to retrieve list item type")
        sm.EnterScope()
        sm.AddMeVar(itemType)
        sm.AddIndexVar(sm.Integer())

        env.EnterScope()
        env.AddMeVar(Nothing, False)
        env.AddIndexVar(Nothing, False)

        If i = -1 Then
          i = 0
          'LAUNCH PARALLEL
          '***************
          Dim maxIdx As Integer = listValue.List.AllValues.Count
          s = ""
          Try
            env.UseThreadMeValue = True

            System.Threading.Tasks.Parallel.For(
              i, maxIdx,
              Sub(index, state)
                ' Stop, unlike Break, ends the loop without finishing lower indices. That is
                ' enough here, because any error discards the whole result.
                If state.IsStopped Then Return
                Dim value As FMValue = listValue.List(index)
                Dim s1 As String = ""
                Dim res1 As FMValue = Nothing
                env.AddMeVar(value, True)
                env.AddIndexVar(FMValue.NewInteger(index), True)
                res1 = env.EvalDirect(sExp, s1)
                If s1 <> "" Then
                  s = "IndexesOfByExp-Parallel(): Expression matching failed: " + s1
                  state.Stop()
                Else
                  If Not res1.IsBaseType(E_BASETYPE.T_BOOL) Then
                    s = "IndexesOfByExp-Parallel(): Expression matching must return a boolean value"
                    state.Stop()
                  Else
                    If res1.Base.GetBool() Then
                      ' Iterations append concurrently, so each Add is locked and the indices come
                      ' out in completion order; with matches at 2 and 5 the result can be [5, 2].
                      SyncLock fms
                        fms.List.Add(FMValue.NewInteger(index))
                      End SyncLock
                    End If
                  End If
                End If
              End Sub)
            If s <> "" Then Throw New Exception(s)
          Catch ex As Exception
            Throw ex
          Finally
            env.UseThreadMeValue = False
            env.LeaveScope()
            sm.LeaveScope()
          End Try
          Return fms
        Else
          '*************************************************
          If i < 0 Then i = 0
          s = ""
          Dim bFirst As Boolean = True
          Try

            For i = i To listValue.List.AllValues.Count - 1

              Dim value As FMValue = listValue.List(i)

              env.AddMeVar(value, True)
              env.AddIndexVar(FMValue.NewInteger(i), True)
              res = env.EvalDirect(sExp, s)
              If Not s = "" Then Throw New Exception("IndexesOfByExp(): Expression matching failed: " + s)
              If bFirst Then
                bFirst = False
                If Not res.IsBaseType(E_BASETYPE.T_BOOL) Then Throw New Exception(
                  "IndexesOfByExp(): Expression matching must return a boolean value")
              End If

              ' Sequential mode appends in ascending order, so matches at 2 and 5 give [2, 5].
              If res.Base.GetBool Then fms.List.Add(FMValue.NewInteger(i))
            Next
          Catch ex As Exception
            Throw ex
          Finally
            env.LeaveScope()
            sm.LeaveScope()

          End Try
          Return fms
        End If

      ' FilterByExp(list, exprString, options) returns a new list of the items whose expression is
      ' True. With (ITEMBYEXP) it instead collects the expression result of every visited item.
      ' (INDEXLIST=name) limits the scan to the positions held in that integer list variable, and
      ' (PARALLEL) spreads the scan over threads.
      Case "FilterByExp".ToUpperInvariant()
        'Aggiunta funzione FilterByExp, mod 12/01/10,  v.1.14b
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Dim matchCondition As FMValue = CType(argsValue(1), FMValue)
        Dim options As FMValue = CType(argsValue(2), FMValue)
        Dim sm As FMSemanticEnv = env.GetSemanticEnv()
        If sm Is Nothing Then
          Throw New Exception("FilterByExp(): Missing semantic environment")
        End If

        If Not listValue.IsListType Then Throw New Exception("FilterByExp(): First argument must be of list type")
        If Not matchCondition.IsBaseType(E_BASETYPE.T_STR) Then Throw New Exception(
          "FilterByExp(): Matching boolean expression must be specified as a string value")
        If Not options.IsBaseType(E_BASETYPE.T_STR) Then Throw New Exception(
          "FilterByExp(): Options must be string type")

        Dim bSqlLike As Boolean
        Dim bUseIdxList As Boolean, idxList As List(Of Integer)
        Dim sListTag As String
        Dim opts As String = options.Base.GetStr()
        Dim sExp As String = matchCondition.Base.GetStr()
        Dim s As String = ""
        Dim i As Integer = 0

        Dim lst2 As FMValue
        Dim ths As FMValue
        ' In (ITEMBYEXP) mode the expression need not be boolean: whatever it returns is collected
        ' as is.
        bSqlLike = IsTagInString(opts, "(ITEMBYEXP)")

        sListTag = ""
        bUseIdxList = DecodeTagInString(opts, "(INDEXLIST=", sListTag)
        Dim itemType As FMType = sm.LookupType(listValue.List.ItemListTypeName)
        If itemType Is Nothing Then Throw New Exception("FilterByExp(): Unable to retrieve list item type")
        idxList = New List(Of Integer)()
        '1) determinazione lista degli indici
        If bUseIdxList Then
          ' The index-list variable is read from the runtime env and must be a list whose item
          ' type name is "integer", in any letter case. Positions outside the list are never
          ' visited, and duplicated positions still add an item only once, because the scan walks
          ' the list and asks Contains.
          Dim vIdxArr As FMValue = env.GetVar(sListTag)
          If vIdxArr Is Nothing OrElse Not vIdxArr.IsListType OrElse
              Not (vIdxArr.List.ItemListTypeName.ToLowerInvariant() = "integer") Then
            Throw New Exception(String.Format("FilterByExp(): [{0}] must be defined as an integer array variable",
               sListTag))
          End If

          For Each vIdx As FMValue In vIdxArr.List.AllValues
            Dim iIdx As Integer = vIdx.Base.GetInt()
            idxList.Add(iIdx)
          Next
        End If

        '2) determinazione lista dei risultati


        ths = Nothing
        ' Filtered items keep the input list's type names. Collected expression results, which can
        ' be of any type, go into a list typed with the generic tmpList and tmpSubItem names.
        If bSqlLike Then ths = FMValue.EmptyListValue("tmpList", "tmpSubItem") Else ths = FMValue.EmptyListValue(listValue.TypeName, listValue.List.ItemListTypeName)
        ' Unlike the other scans, both scopes are entered before the mode is chosen, and each
        ' branch's Finally closes them.
        sm.EnterScope()
        sm.AddMeVar(itemType)
        sm.AddIndexVar(sm.Integer())
        env.EnterScope()
        env.AddMeVar(Nothing, False)
        env.AddIndexVar(Nothing, False)
        If IsTagInString(opts, "(PARALLEL)") Then
          'LANCIO PARALLEL E VELOCITY POWERED WITH LOOKING
          '***********************************************
          Dim maxIdx As Integer = listValue.List.AllValues.Count

          Try
            env.UseThreadMeValue = True
            System.Threading.Tasks.Parallel.For(
              0, maxIdx,
              Sub(index, state)
                ' Stop ends the loop early on the first error; whatever was collected is dropped,
                ' because the call then throws.
                If state.IsStopped Then Return
                Dim value As FMValue = listValue.List(index)
                Dim s1 As String = ""
                Dim res1 As FMValue = Nothing
                If bUseIdxList Then
                  ' Positions absent from the index list return before Me is set or the expression
                  ' is evaluated.
                  If Not idxList.Contains(index) Then
                    Return
                  End If
                End If
                env.AddMeVar(value, True)
                env.AddIndexVar(FMValue.NewInteger(index), True)
                res1 = env.Eval(sExp, s1)
                If s1 <> "" Then
                  s = "FilterByExp-Parallel(): Expression matching failed: " + s1
                  state.Stop()
                Else
                  If bSqlLike Then
                    ' Results are added under a lock as iterations finish, so in parallel mode the
                    ' output order need not follow list order.
                    SyncLock ths
                      ths.List.Add(res1)
                    End SyncLock
                  Else
                    If Not res1.IsBaseType(E_BASETYPE.T_BOOL) Then
                      s = "FilterByExp-Parallel(): Expression matching must return a boolean value"
                      state.Stop()
                    Else
                      If res1.Base.GetBool() Then
                        SyncLock ths
                          ths.List.Add(value)
                        End SyncLock
                      End If
                    End If
                  End If
                End If
              End Sub)
            If s <> "" Then Throw New Exception(s)
          Catch ex As Exception
            Throw ex
          Finally
            env.UseThreadMeValue = False
            env.LeaveScope()
            sm.LeaveScope()
          End Try

        Else
          'SCANDIONE NORMALE MINIMAL WITH LOOKING
          '***************************************
          Try
            ' The sequential scan preserves list order in the result.
            For i = 0 To listValue.List.Count - 1
              If bUseIdxList Then
                If Not idxList.Contains(i) Then
                  Continue For
                End If
              End If
              Dim value As FMValue = listValue.List(i)
              env.AddMeVar(value, True)
              env.AddIndexVar(FMValue.NewInteger(i), True)
              s = ""
              lst2 = env.Eval(sExp, s)
              If Not s = "" Then
                Throw New Exception("FilterByExp(): Expression matching failed: " + s)
              Else
                If bSqlLike Then
                  ths.List.Add(lst2)
                Else
                  If Not lst2.IsBaseType(E_BASETYPE.T_BOOL) Then
                    Throw New Exception("FilterByExp(): Expression matching must return a boolean value")
                  Else
                    If lst2.Base.GetBool() Then
                      ths.List.Add(value)
                    End If
                  End If
                End If
              End If
            Next
          Catch ex As Exception
            Throw ex
          Finally
            env.LeaveScope()
            sm.LeaveScope()

          End Try
        End If
        Return ths

      ' ExecOnValues(value, exprString, options) evaluates the expression for each list item, or
      ' for each selected field of a structure, and returns a new value holding the results in
      ' place of the originals. The results are written into a freshly built list or a clone of
      ' the structure.
      Case "ExecOnValues".ToUpperInvariant()
        'Aggiunta funzione ExecOnValues, 18/02/2010,  v.1.15
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Dim matchCondition As FMValue = CType(argsValue(1), FMValue)
        Dim options As FMValue = CType(argsValue(2), FMValue)
        Dim sm As FMSemanticEnv = env.GetSemanticEnv()
        If sm Is Nothing Then
          Throw New Exception("ExecOnValues(): Missing semantic environment")
        End If

        If Not (listValue.IsListType Or listValue.IsStructureType) Then Throw New Exception(
          "ExecOnValues(): First argument must be of list or structure type")
        If Not matchCondition.IsBaseType(E_BASETYPE.T_STR) Then Throw New Exception(
          "ExecOnValues(): Exec expression must be specified as a string value")

        ' The options are read with ToString rather than GetStr. (PARALLEL) applies only to lists;
        ' (TYPE=...) and (FIELD=...) apply only to structures.
        Dim sOptions As String = options.ToString()
        Dim bEnableParallel As Boolean = IsTagInString(sOptions, "(PARALLEL)")
        Dim sExp As String = matchCondition.Base.GetStr()
        Dim res As FMValue, s As String
        Dim firstErr = ResultItem.Ok()
        If (listValue.IsListType) Then
          'CASE 1 : LIST PROCESSING (Diagnosi + Prestazioni)
          '************************
          Dim itemType As FMType = sm.LookupType(listValue.List.ItemListTypeName)
          If itemType Is Nothing Then Throw New Exception(
            "ExecOnValues(): Unable to retrieve list item type")
          sm.EnterScope()
          sm.AddMeVar(itemType)
          sm.AddIndexVar(sm.Integer())

          env.EnterScope()
          env.AddMeVar(Nothing, False)
          env.AddIndexVar(Nothing, False)
          Dim maxIdx As Integer = listValue.List.Count
          ' The output is pre-sized to the input's item count with empty values. Each iteration
          ' copies its result into its own slot, so the parallel run keeps list order without
          ' locking.
          Dim retListValue As FMValue = listValue.CloneAsListOfEmptyValues(maxIdx, sm)
          s = ""
          If bEnableParallel Then
            'LANCIO PARALLEL 
            '***************

            Try
              env.UseThreadMeValue = True
              System.Threading.Tasks.Parallel.For(
                0, maxIdx,
                Sub(index, state)
                  If state.IsStopped Then Return
                  Dim idname As FMValue = listValue.List(index)
                  Dim exRes As FMValue = Nothing
                  Dim s1 As String = ""
                  env.AddMeVar(idname, True)
                  env.AddIndexVar(FMValue.NewInteger(index), True)
                  exRes = env.EvalDirect(sExp, s1)

                  ' Iterations that were already running check IsStopped again after evaluating,
                  ' so a stopped loop does not copy further results.
                  If state.IsStopped Then
                    Return
                  End If
                  If s1 <> "" Then
                    s = "ExecOnValues-Parallel(): Expression failed: " + s1
                    state.Stop()
                  Else
                    ' CopyFrom checks the result against the slot's item type. firstErr is shared
                    ' by all iterations, so once one copy fails the loop stops and the whole call
                    ' throws.
                    retListValue.List(index).CopyFrom(exRes, sm, firstErr)
                    If firstErr.IsFail Then
                      s = "ExecOnValues-Parallel(): Expression must return a compatible listitem type"
                      state.Stop()
                    End If
                  End If

                End Sub)
              If s <> "" Then Throw New Exception(s)
            Catch ex As Exception
              Throw ex
            Finally
              env.UseThreadMeValue = False
              env.LeaveScope()
              sm.LeaveScope()
            End Try

          Else
            'SCANDIONE NORMALE
            '*****************
            Try
              ' The sequential path reuses the shared s across iterations, so any message left by
              ' one evaluation ends the loop.
              For i As Integer = 0 To maxIdx - 1
                Dim idname As FMValue = listValue.List(i)
                env.AddMeVar(idname, True)
                env.AddIndexVar(FMValue.NewInteger(i), True)
                Dim exRes As FMValue = env.EvalDirect(sExp, s)
                If s <> "" Then
                  Throw New Exception("ExecOnValues(): Expression failed: " + s)
                End If
                retListValue.List(i).CopyFrom(exRes, sm, firstErr)
                If firstErr.IsFail Then
                  Throw New Exception("ExecOnValues(): Expression must return a compatible listitem type")
                End If

              Next
            Catch ex As Exception
              Throw ex
            Finally
              env.LeaveScope()
              sm.LeaveScope()

            End Try
          End If
          Return retListValue

        Else
          'CASE 2: STRUCTURE PROCESSING
          '****************************
          Dim frags As New List(Of String)(), fields As New List(Of String)()
          ' Filters are lower-cased and split on commas or pipes, e.g.
          ' "(FIELD=Width,height|Depth)" keeps width, height and depth. Field names and type names
          ' are lower-cased before matching too, so case is ignored.
          If sOptions <> "" Then
            Dim sVal As String = ""
            If DecodeTagInString(sOptions, "(TYPE=", sVal) Then
              frags.AddRange(sVal.ToLowerInvariant().Split(",|".ToCharArray()))
            End If

            sVal = ""
            If DecodeTagInString(sOptions, "(FIELD=", sVal) Then
              fields.AddRange(sVal.ToLowerInvariant().Split(",|".ToCharArray()))
            End If
          End If
          Dim retw As FMValue = listValue.Clone()
          sm.EnterScope()
          env.EnterScope()
          Dim res2 As FMValue, s3 As String
          Try

            ' Fields missing from a FIELD= list, or whose type name is missing from a TYPE= list,
            ' are skipped and keep their cloned value. An empty filter list places no restriction.
            For Each fn In listValue.Structure.AllFieldNames()
              If fields.Count > 0 Then
                If Not fields.Contains(fn.ToLowerInvariant()) Then Continue For
              End If

              res2 = listValue.Structure.FieldValue(fn)
              If frags.Count > 0 Then
                If Not frags.Contains(res2.TypeNameAsString.ToLowerInvariant()) Then Continue For
              End If
              ' For each field, Me is re-declared in the semantic scope with that field's own type
              ' and bound to the field value at runtime. The same expression text is thus checked
              ' against differing field types in turn, always sequentially.
              sm.AddMeVar(sm.LookupType(res2.TypeName))

              env.AddMeVar(res2)
              s3 = ""
              res = env.Eval(sExp, s3)
              If s3 <> "" Then
                Throw New Exception("ExecOnValues(): Expression failed: " + s3)
              End If
              ' Results go into the clone's field of the same name, so the returned structure has
              ' the same shape as the input.
              retw.Structure.FieldValue(fn).CopyFrom(res, sm, firstErr)
              If firstErr.IsFail Then
                Throw New Exception("ExecOnValues(): Expression must return a compatible fieldvalue type")

              End If
            Next

            Return retw
          Catch ex As Exception
            Throw ex
          Finally
            env.LeaveScope()
            sm.LeaveScope()

          End Try
        End If
      ' Contains delegates to the list's Contains with the second argument's FMValue.
      Case "Contains".ToUpperInvariant()
        Dim listValue As FMValue = CType(argsValue(0), FMValue)
        Dim sItem As FMValue = CType(argsValue(1), FMValue)
        Return FMValue.NewBoolean(listValue.List.Contains(sItem))
      ' Eval evaluates the expression text in the first argument in the current environment. An
      ' error message or a Nothing result becomes an exception prefixed with EVAL().
      Case "Eval".ToUpperInvariant()
        Dim funcArg0 As FMValue = CType(argsValue(0), FMValue)
        If funcArg0.Base.BaseType <> E_BASETYPE.T_STR Then Throw New Exception(
          "EVAL(): Is required a single string parameter as input!")
        Dim se As String = ""
        Dim retValue As FMValue = env.Eval(funcArg0.Base.GetStr(), se)
        If se <> "" Then Throw New Exception("EVAL(): " + se)
        If retValue Is Nothing Then Throw New Exception("EVAL(): Cannot evaluate in this context")
        Return retValue
      ' Call passes three things to env.Call: the function name, the second argument unchanged,
      ' and an optional third argument read with ToString (an empty string when absent). The
      ' second argument must be present.
      Case "Call".ToUpperInvariant()
        Dim funcArg0 As FMValue = CType(argsValue(0), FMValue)
        If funcArg0.Base.BaseType <> E_BASETYPE.T_STR Then Throw New Exception(
          "CALL(): Function name parameter required as input!")
        Dim funcArg1 As FMValue = CType(argsValue(1), FMValue)
        Dim funcArg2 As FMValue = FMValue.NewString("")
        If argsValue.Count > 2 Then funcArg2 = CType(argsValue(2), FMValue)
        Dim retValue As FMValue = Nothing
        Dim se As String = ""
        retValue = env.Call(funcArg0.ToString(), funcArg1, funcArg2.ToString(), se)
        If se <> "" Then Throw New Exception("CALL(): " + se)
        If retValue Is Nothing Then Throw New Exception("CALL(): Cannot call in this context")
        Return retValue
      ' Both branches arrive already evaluated, since they are ordinary arguments, so IIF chooses
      ' a value but does not avoid computing the other. The condition must be a single Boolean,
      ' and the chosen branch is returned as a clone rather than as the argument itself.
      Case "IIF".ToUpperInvariant()
        'Aggiunto 17/07/08  v.1.8b
        Dim cond As FMValue = CType(argsValue(0), FMValue)
        If cond.SubType <> E_SUBTYPE.S_SINGLEVALUE Then
          Throw New Exception("IIF(): First expression must return a single boolean value")
        End If
        If cond.Base.BaseType <> E_BASETYPE.T_BOOL Then
          Throw New Exception("IIF(): First expression is not of boolean type")
        End If
        Dim retValue As FMValue
        If (cond.Base.GetBool()) Then retValue = CType(argsValue(1), FMValue).Clone() Else retValue = CType(argsValue(2), FMValue).Clone()
        Return retValue

      ' This group reports facts about the running process, taken from the runtime env with no
      ' arguments. IsMainProcess is the negation of IsSubProcess.
      Case "IsSystemProcess".ToUpperInvariant()
        '14:36 06/11/2009
        Dim bv As Boolean = env.GetCurrentProcIsSystem
        Return FMValue.NewBoolean(bv)

      Case "IsSubProcess".ToUpperInvariant()
        '14:45 06/11/2009
        Dim bv As Boolean = env.GetCurrentProcIsSub
        Return FMValue.NewBoolean(bv)
      Case "IsMainProcess".ToUpperInvariant()
        '14:45 06/11/2009
        Dim bv As Boolean = Not env.GetCurrentProcIsSub
        Return FMValue.NewBoolean(bv)
      Case "IsDebugMode".ToUpperInvariant()
        '14:36 06/11/2009
        Dim bv As Boolean = env.GetCurrentProcIsDebug
        Return FMValue.NewBoolean(bv)
      ' ProcPath passes the path through ValidateDir, and ProcSpool derives a directory from the
      ' log file path with Path2Dir. The other getters return the env's value as it is.
      Case "ProcPath".ToUpperInvariant()
        'Aggiunto 07/10/2010
        Dim bv As String = ValidateDir(env.GetCurrentProcPath())
        Return FMValue.NewString(bv)
      Case "ProcName".ToUpperInvariant()
        'Aggiunto 07/10/2010
        Dim bv As String = env.GetCurrentProcName()
        Return FMValue.NewString(bv)
      Case "ProcFile".ToUpperInvariant()
        'Aggiunto 07/10/2010
        Dim bv As String = env.GetCurrentProcFile()
        Return FMValue.NewString(bv)
      Case "ContextId".ToUpperInvariant()
        'Aggiunto 07/10/2010
        Dim bv As String = env.GetCurrentProcContextId()
        Return FMValue.NewString(bv)
      Case "ProcLog".ToUpperInvariant()
        'Aggiunto 07/10/2010
        Dim bv As String = env.GetCurrentProcLogFile()
        Return FMValue.NewString(bv)
      Case "ProcSpool".ToUpperInvariant()
        'Aggiunto 07/10/2010
        Dim bv As String = Path2Dir(env.GetCurrentProcLogFile())
        Return FMValue.NewString(bv)
      Case "WebPlayerUrl".ToUpperInvariant()
        'Aggiunto 14/09/2012
        Dim bv As String = env.GetCurrentProcWebPlayerUrl()
        Return FMValue.NewString(bv)
      Case "IsRasMode".ToUpperInvariant()
        'Aggiunto 08/05/2013
        Dim bv As Boolean = env.GetCurrentProcIsRas()
        Return FMValue.NewBoolean(bv)
      Case "WebUserAgent".ToUpperInvariant()
        'Aggiunto 17/10/2014
        If env.GetCurrentProcIsSystem() Then Return FMValue.NewString("SystemProcess")
        Dim bv As String = env.GetUserAgent()
        Return FMValue.NewString(bv)

    End Select
  End If

  'Step 2:
  ' - if function matching our params is not found, throw error;
  ' - if F.HasParamarray then try a binding using the types specified in the ParamArray
  ' - else, traslate the F params to RDBasic, I.e.:  2:E_BASETYPES.T_INTE --> 2%
  'Late binding of function arguments, using Type.InvokeMember

  'Global Defines
100:  Dim bf As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.DeclaredOnly _
    Or BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.Static
  ' Every function not handled above is called as a public static method of f.MethodClassType,
  ' matched by name ignoring case, through the default binder and with no target instance. f
  ' supplies the declared argument base types, and their count is the expected argument count.
  Dim binder As Binder = Nothing
  Dim target As Object = Nothing
  'We create an argument array for the function call based on the function proto
  Dim args As E_BASETYPE() = f.ArgsType
  Dim argCount As Object = args.Length
  Dim actualArgCount As Integer = argsValue.Count

  ' Extra arguments are an error only when the function has no ParamArray. Fewer arguments pass
  ' this check, leaving unfilled slots Nothing unless the optional-parameter step below applies.
  If (Not f.HasParamarray) AndAlso (actualArgCount > argCount) Then
    Throw New Exception("Too many argument passed to function: Expected " + argCount.ToString() + " Args.")
  End If
  ' A ParamArray function gets one slot per argument passed, so the binder can fill the array.
  Dim fargs As Object() = Array.CreateInstance(GetType(Object), If(f.HasParamarray, Math.Max(CInt(argCount), actualArgCount), CInt(argCount)))
  ' Example: a function declared as (String, Integer ParamArray) called with "x", 1, 2, 3 gets
  ' fargs of length max(2, 4) = 4. Without a ParamArray, fargs has exactly the declared length.
  Dim k As Integer

300:  For k = 0 To actualArgCount - 1
200:    If f.HasParamarray AndAlso (k = argCount - 1) Then
      ' At the ParamArray position, passing exactly the declared count with a list as the last
      ' argument sends that list to be marshalled as the whole array. Otherwise each remaining
      ' argument is bound on its own.
      Dim currValue As FMValue = CType(argsValue(k), FMValue)
      If (argsValue.Count = argCount) AndAlso (currValue.SubType = E_SUBTYPE.S_LIST) Then
        'Special handling for "last" ParamArray element when a "real" array is passed
        GoTo copy
      End If
      'Last argument is a paramarray, create temp args type array
      ReDim Preserve args(0 To fargs.Length - 1)
      ' args is widened to fargs.Length, and every slot from the ParamArray position on gets the
      ' array's element type. In the example above, args becomes String, Integer, Integer,
      ' Integer, so 1, 2 and 3 are each converted to Integer. An unlisted element type falls back
      ' to String, and T_DATT maps to Variant.
      Dim kk As Integer
      For kk = k To args.Length - 1
        'update actauls of paramarray with proper type
        Select Case f.ArgsType(k)
          Case E_BASETYPE.T_DOUB_A : args(kk) = E_BASETYPE.T_DOUB
          Case E_BASETYPE.T_INTE_A : args(kk) = E_BASETYPE.T_INTE
          Case E_BASETYPE.T_STR_A : args(kk) = E_BASETYPE.T_STR
          Case E_BASETYPE.T_DATE_A : args(kk) = E_BASETYPE.T_DATE
          Case E_BASETYPE.T_BOOL_A : args(kk) = E_BASETYPE.T_BOOL
          Case E_BASETYPE.T_VARIANT : args(kk) = E_BASETYPE.T_VARIANT
          Case E_BASETYPE.T_DATT 'CASE ANOMALO
            args(kk) = E_BASETYPE.T_VARIANT
          Case Else
            args(kk) = E_BASETYPE.T_STR
        End Select
      Next
    End If
copy:
    ' Each argument is converted by its target base type. Variant targets take the unwrapped
    ' variant value or the FMValue itself; single values are converted to the target type;
    ' structures pass as FMValue; lists become .NET arrays.
    Dim rt As E_BASETYPE = args(k)
    Dim a As FMValue = CType(argsValue(k), FMValue)
    If rt = E_BASETYPE.T_VARIANT Then
      If a.IsVariant Then
        fargs(k) = a.Base.GetVariant()
      Else
        fargs(k) = a
      End If
    Else
      Select Case a.SubType
        Case E_SUBTYPE.S_SINGLEVALUE
          If a.Base.BaseType <> args(k) Then
            'Attempt simple promotion...
            Dim v1 As FMValue = FMValue.EmptyBaseValue(args(k))
            Dim ri = ResultItem.Ok()
            v1.CopyFrom(a, env.GetSemanticEnv(), ri)
            If ri.IsFail Then Throw New Exception(ri.Msg)
            fargs(k) = v1.Base.UntypedGet()
          Else
            fargs(k) = a.Base.UntypedGet()
          End If
        Case E_SUBTYPE.S_STRUCTURE
          fargs(k) = a
        Case E_SUBTYPE.S_LIST
          ' Lists are marshalled by their lower-cased type name. Each accepted name requires a
          ' compatible declared type and produces a newly filled .NET array, so changes the
          ' function makes to that array are not seen in the FMValue list.
          Select Case a.TypeName.ToLowerInvariant()
            Case "integer[][]"
              ' integer[][] is accepted for integer or double jagged targets but is always built
              ' as Double()(), e.g. [[1,2],[3]] arrives as {{1.0, 2.0}, {3.0}}.
              If (rt <> E_BASETYPE.T_INTE_A_A) And (rt <> E_BASETYPE.T_DOUB_A_A) Then Throw New Exception(
                "Cannot marshall integer[][] to function: " + f.Name + "()")
              Dim outList(0 To (a.List.Count - 1))() As Double
              Dim j, jj, ie As Integer
              For j = 0 To a.List.Count - 1 Step 1
                ie = a.List(j).List.Count - 1
                ReDim outList(j)(0 To ie)
                For jj = 0 To ie Step 1
                  outList(j)(jj) = CType(a.List(j).List(jj).Base.UntypedGet(), Double)
                Next
              Next
              fargs(k) = outList
            Case "double[][]"
              If (rt <> E_BASETYPE.T_DOUB_A_A) Then Throw New Exception(
                "Cannot marshall double[][] to function: " + f.Name + "()")
              Dim outList(0 To (a.List.Count - 1))() As Double
              Dim j, jj, ie As Integer
              For j = 0 To a.List.Count - 1 Step 1
                ie = a.List(j).List.Count - 1
                ReDim outList(j)(0 To ie)
                For jj = 0 To ie Step 1
                  outList(j)(jj) = CType(a.List(j).List(jj).Base.UntypedGet(), Double)
                Next
              Next
              fargs(k) = outList
            Case "string[][]"
              If (rt <> E_BASETYPE.T_STR_A_A) Then Throw New Exception(
                "Cannot marshall string[][] to function: " + f.Name + "()")
              Dim outList(0 To (a.List.Count - 1))() As String
              Dim j, jj, ie As Integer
              For j = 0 To a.List.Count - 1 Step 1
                ie = a.List(j).List.Count - 1
                ReDim outList(j)(0 To ie)
                For jj = 0 To ie Step 1
                  outList(j)(jj) = CType(a.List(j).List(jj).Base.UntypedGet(), String)
                Next
              Next
              fargs(k) = outList
            Case "integer[]"
              ' integer[] likewise always becomes a Double() array, even for an Integer array
              ' target.
              If (rt <> E_BASETYPE.T_INTE_A) And (rt <> E_BASETYPE.T_DOUB_A) Then Throw New Exception(
                "Cannot marshall integer[] to function: " + f.Name + "()")
              Dim outList As Double()
              ReDim outList(0 To (a.List.Count - 1))
              Dim i As Integer
              For i = 0 To a.List.Count - 1 Step 1
                outList(i) = CType(a.List(i).Base.UntypedGet(), Double)
              Next
              fargs(k) = outList
            Case "double[]"
              If (rt <> E_BASETYPE.T_DOUB_A) Then
                Throw New Exception("Cannot marshall argument double[] to " & GetDescriptionFromEnum(CType(rt,
                                    [Enum])) & " into RDBasic function: " + f.Name + "()")
              End If
              Dim outList As Double()
              ReDim outList(0 To (a.List.Count - 1))
              Dim i As Integer
              For i = 0 To a.List.Count - 1 Step 1
                outList(i) = CType(a.List(i).Base.UntypedGet(), Double)
              Next
              fargs(k) = outList
            Case "string[]"
              If (rt <> E_BASETYPE.T_STR_A) Then Throw New Exception(
                "Cannot marshall string[] to function: " + f.Name + "()")
              Dim outList As String()
              ReDim outList(0 To (a.List.Count - 1))
              Dim i As Integer
              For i = 0 To a.List.Count - 1 Step 1
                outList(i) = CType(a.List(i).Base.UntypedGet(), String)
              Next
              fargs(k) = outList
            ' Both the date[] and datetime[] list names map to a Date() array.
            Case "date[]", "datetime[]"
              If (rt <> E_BASETYPE.T_DATE_A) Then Throw New Exception(
                "Cannot marshall argument date[] to " & GetDescriptionFromEnum(CType(rt,
                                    [Enum])) & " into RDBasic function: " + f.Name + "()")
              Dim outList As Date()
              ReDim outList(0 To (a.List.Count - 1))
              Dim i As Integer
              For i = 0 To a.List.Count - 1 Step 1
                outList(i) = CType(a.List(i).Base.UntypedGet(), Date)
              Next
              fargs(k) = outList
            Case Else
              'Default assumption: string[][]...
              If a.List.ItemListTypeName.ToLowerInvariant() = "string[]" Then
                Dim outList(0 To (a.List.Count - 1))() As String
                Dim j, jj, ie As Integer
                For j = 0 To a.List.Count - 1 Step 1
                  ie = a.List(j).List.Count - 1
                  ReDim outList(j)(0 To ie)
                  For jj = 0 To ie Step 1
                    outList(j)(jj) = a.List(j).List(jj).ToString()
                  Next
                Next
                fargs(k) = outList
              Else
                Throw New Exception("Can't marshall LIST subtype: " + a.TypeName + " for function " + f.Name + "()")
              End If

          End Select
      End Select
    End If
  Next
  'Step 3: if needed, set missing optional parameters in GardeFen function
  If (f.HasOptionalParam) AndAlso (actualArgCount < argCount) Then
    ' Only the last declared slot is set to Type.Missing, and OptionalParamBinding lets the binder
    ' supply that parameter's default value.
    fargs(argCount - 1) = Type.Missing
    bf = bf Or BindingFlags.OptionalParamBinding
  End If

  If f.HasRuntimeEnv Then
    ' A function that takes the runtime env receives it as one extra argument after the declared
    ' parameters, at index argCount, so a two-parameter function gets fargs(2) = env.
    ReDim Preserve fargs(0 To CInt(argCount)) 'makes space for runtime env
    fargs(CInt(argCount)) = env
  End If

  'Step 4: invoke function via Type.InvokeMember
  Dim mt As Type
  Dim ret As Object
400:  Try
    mt = f.MethodClassType
    ' Static, case-insensitive lookup by the registered method name, with the default binder
    ' choosing an overload from the runtime types in fargs.
    ret = mt.InvokeMember(f.MethodName, bf, binder, target, fargs)
  Catch ex As Exception
    Dim msgErr As String
    ' Exceptions thrown inside the invoked method arrive wrapped in a TargetInvocationException,
    ' so the inner message is preferred. The new exception's message starts with f.Name followed
    ' by "(): ", and it keeps the caught exception as its InnerException.
    If Not (ex.InnerException Is Nothing) Then
      msgErr = ex.InnerException.Message()
    Else
      msgErr = ex.Message
    End If
    Throw New Exception(f.Name + "(): " + msgErr, ex)
  End Try
  'Step 5: marshall back retvalue
500:  Select Case f.ReturnType
    ' Void functions, and every scalar return type, leave the Select without returning. The final
    ' Return then wraps the raw result, or Nothing, with the declared return type rather than the
    ' .NET type of the value.
    Case E_BASETYPE.T_VOID  'Restituisce nothing
    Case E_BASETYPE.T_STR_A_A  'string[][]
      ' Array results are copied element by element into new FMValue lists whose type names match
      ' the declared return type. A returned value that is not an array of the expected element
      ' type fails in the casts.
      Dim ar As Array = CType(ret, Array)
      Dim rtl As FMValue = FMValue.EmptyListValue("string[][]", "string[]")
510:      For Each subarray In ar
        Dim _ar As Array = CType(subarray, Array)
        Dim rtlx As FMValue = FMValue.EmptyListValue("string[]", "string")
        For Each element In _ar
          Dim rtlxv As FMValue = FMValue.NewString(CType(element, String))
          rtlx.List.Add(rtlxv)
        Next
        rtl.List.Add(rtlx)
      Next
      Return rtl
    Case E_BASETYPE.T_DOUB_A_A  'double[][]
      Dim ar As Array = CType(ret, Array)
      Dim rtl As FMValue = FMValue.EmptyListValue("double[][]", "double[]")
520:      For Each subarray In ar
        Dim _ar As Array = CType(subarray, Array)
        Dim rtlx As FMValue = FMValue.EmptyListValue("double[]", "double")
        For Each element In _ar
          Dim rtlxv As FMValue = FMValue.NewDouble(CType(element, Double))
          rtlx.List.Add(rtlxv)
        Next
        rtl.List.Add(rtlx)
      Next
      Return rtl
    Case E_BASETYPE.T_INTE_A_A  'integer[][]
      Dim ar As Array = CType(ret, Array)
      Dim rtl As FMValue = FMValue.EmptyListValue("integer[][]", "integer[]")
530:      For Each subarray In ar
        Dim _ar As Array = CType(subarray, Array)
        Dim rtlx As FMValue = FMValue.EmptyListValue("integer[]", "integer")
        For Each element In _ar
          Dim rtlxv As FMValue = FMValue.NewInteger(CType(element, Integer))
          rtlx.List.Add(rtlxv)
        Next
        rtl.List.Add(rtlx)
      Next
      Return rtl
    Case E_BASETYPE.T_STR_A  'string[]
      Dim ar As Array = CType(ret, Array)
      Dim rtl As FMValue = FMValue.EmptyListValue("string[]", "string")
540:      For Each element In ar
        Dim rtlxv As FMValue = FMValue.NewString(CType(element, String))
        rtl.List.Add(rtlxv)
      Next
      Return rtl
    Case E_BASETYPE.T_DOUB_A  'double[]
      Dim ar As Array = CType(ret, Array)
      Dim rtl As FMValue = FMValue.EmptyListValue("double[]", "double")
550:      For Each element In ar
        Dim rtlxv As FMValue = FMValue.NewDouble(CType(element, Double))
        rtl.List.Add(rtlxv)
      Next
      Return rtl
    Case E_BASETYPE.T_INTE_A  'integer[]
      Dim ar As Array = CType(ret, Array)
      Dim rtl As FMValue = FMValue.EmptyListValue("integer[]", "integer")
560:      For Each element In ar
        Dim rtlxv As FMValue = FMValue.NewInteger(CType(element, Integer))
        rtl.List.Add(rtlxv)
      Next
      Return rtl
    Case E_BASETYPE.T_DATE_A  'date[]
      Dim ar As Array = CType(ret, Array)
      Dim rtl As FMValue = FMValue.EmptyListValue("date[]", "date")
570:      For Each element In ar
        Dim rtlxv As FMValue = FMValue.NewDate(CType(element, Date))
        rtl.List.Add(rtlxv)
      Next
      Return rtl
    Case E_BASETYPE.T_RUNV
      ' T_RUNV and T_USER functions already return FMValue objects, which are passed back as they
      ' are.
      Return CType(ret, FMValue)
    Case E_BASETYPE.T_USER
      Return CType(ret, FMValue)
  End Select
600:  Return New FMValue("", ret, f.ReturnType)

End Function

#End Region

End Class
