Option Explicit On

Imports System.Text

Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.VisualBasic.Utility.VBNetUtility

'**************************************************************************
' SECTION ** FMVALUE: <Value for FMTypes>
'**************************************************************************
<Serializable()>
Public Class FMValue

    Inherits FMElement

    ''' <summary>
    ''' Selects which payload field is meaningful; the accessors and every Select Case in this class
    ''' read only the payload that matches it, and the Init methods set the subtype and the payload
    ''' together.
    ''' </summary>
    Private m_eSubType As E_SUBTYPE
    ''' <summary>
    ''' Scalar payload, set by InitBase and the InitAs methods; a value built as a structure or list
    ''' leaves it Nothing, so callers must check SubType before using Base.
    ''' </summary>
    Private m_oBaseValue As BaseValue
    Private m_oStructValue As StructureValue
    Private m_oListValue As ListValue
    ''' <summary>
    ''' Declared type name; InitBase fills it from FMSemanticEnv when no name is given, while the
    ''' Init overloads that take an existing payload object leave it unchanged.
    ''' </summary>
    Private m_TypeName As String
    ''' <summary>
    ''' When set on a source value, _CopyFrom makes the target share this value's payload object
    ''' instead of copying its content.
    ''' </summary>
    Private m_CopyByRef As Boolean

    ' Defined custom types super-type is always VARIANT (201)
    '
    Public ReadOnly Property IsVariant() As Boolean
        Get
            ' Only a base value can be a variant; structures and lists always report False here.
            If SubType = E_SUBTYPE.SUBT_BASE Then
                If CType(Base.BaseType, TypeRD.E_BASETYPE) = TypeRD.E_BASETYPE.T_VARIANT Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property

    '**************************************************************************
    ' PROPERTY X:
    ' True when no structure field, list item or value exists in it
    '**************************************************************************

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' A base value is empty when its explicit empty flag is set, a list when it has no
            ' items, and a structure when every non-Nothing field is empty, so a structure with no
            ' fields counts as empty; any other subtype falls out of the Select and returns False.
            Select Case SubType
                Case E_SUBTYPE.SUBT_BASE
                    Return Base.IsEmpty
                Case E_SUBTYPE.SUBT_LIST
                    Return List.IsEmpty
                Case E_SUBTYPE.SUBT_STRUCTURE
                    Return Me.Structure.IsEmpty
            End Select
        End Get
    End Property

    '**************************************************************************
    ' PROPERTY X.X
    '**************************************************************************
    Public ReadOnly Property IsEmptyStringValue() As Boolean
        Get
            ' Structures and lists are never an empty string; for a base value an empty value of
            ' any base type also counts, since BaseValue.IsEmptyString returns True whenever the
            ' value is empty.
            If SubType <> E_SUBTYPE.SUBT_BASE Then Return False
            Return Base.IsEmptyString
        End Get
    End Property

    '**************************************************************************
    ' PROPERTY X.X
    '**************************************************************************
    Public ReadOnly Property IsEmptyOrDefault() As Boolean
        Get
            ' A base value counts as default when it is empty, False, numeric zero or an empty
            ' string; for example integer 0 and boolean False both return True, while 5 falls
            ' through to IsEmpty and returns False. Structures and lists use IsEmpty only; the
            ' compressed InitStructure overloads rely on this to drop fields.
            Select Case SubType
                Case E_SUBTYPE.SUBT_BASE
                    If Base.IsEmpty Then Return True
                    If Base.IsFalseBoolean Then Return True
                    If Base.IsZeroNumeric Then Return True
                    If Base.IsEmptyString Then Return True

                Case E_SUBTYPE.SUBT_LIST
                Case E_SUBTYPE.SUBT_STRUCTURE
            End Select
            Return IsEmpty
        End Get
    End Property

    '**************************************************************************
    ' PROPERTY X.X
    '**************************************************************************
    Public ReadOnly Property IsNullOrEmpty() As Boolean
        Get
            ' Unlike IsEmptyOrDefault, zero and False count as real values here; only an empty
            ' value or an empty string returns True for a base value.
            Select Case SubType
                Case E_SUBTYPE.SUBT_BASE
                    If Base.IsEmpty Then Return True
                    If Base.IsEmptyString Then Return True

                Case E_SUBTYPE.SUBT_LIST
                Case E_SUBTYPE.SUBT_STRUCTURE
            End Select
            Return IsEmpty
        End Get
    End Property

    '**************************************************************************
    ' PROPERTY HasValue:
    ' True when any structure field or list item exists in it.
    ' Use this property on FMValues with structured types (List, Structure)
    '**************************************************************************
    Public ReadOnly Property HasValue() As Boolean
        Get
            ' For a base value both empty and empty-string values mean no value; a list needs at
            ' least one item and a structure needs at least one field whose own HasValue is True,
            ' checked recursively.
            Select Case SubType
                Case E_SUBTYPE.SUBT_BASE
                    Return Base.HasValue
                Case E_SUBTYPE.SUBT_LIST
                    Return List.HasValue
                Case E_SUBTYPE.SUBT_STRUCTURE
                    Return Me.Structure.HasValue
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Default string representation or value type.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' Any exception from rendering is swallowed and turned into an empty string, so ToString
        ' never throws.
        Try
            Return ValueAsString()
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Renders multi-line, not for UI, so the 1024 limit has no effect; the culture reaches only
    ''' base values, because lists and structures format their items with fixed cultures.
    ''' </summary>
    Public Overloads Function ToString(ByVal Culture As String) As String
        Try
            Return ValueAsString(False, False, 1024, Culture)
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Single-line rendering: tables separate rows with " | " and structures separate fields with
    ''' "|".
    ''' </summary>
    Public Function ToInlineString() As String
        Try
            Return ValueAsString(InLine:=True)
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Unlike the other ToString variants this does not catch exceptions; it renders inline and
    ''' truncates long output for display.
    ''' </summary>
    Public Function ToUIString(Optional ByVal maxchar As Integer = 1024, Optional ByVal Culture As String = "") As String
        Return ValueAsString(True, True, maxchar, Culture)
    End Function

    Public Function ValueAsString() As String
        Return ValueAsString(False)
    End Function

    ''' <summary>
    ''' Dispatches on the subtype; only base values receive the culture, and maxchar matters only
    ''' when ForUI is True.
    ''' </summary>
    Public Function ValueAsString(ByVal InLine As Boolean,
                                  Optional ByVal ForUI As Boolean = False,
                                  Optional ByVal maxchar As Integer = 1024,
                                  Optional ByVal Culture As String = "") As String

        Select Case SubType
            Case E_SUBTYPE.SUBT_BASE
                Return BaseAsString(ForUI, maxchar, Culture)
            Case E_SUBTYPE.SUBT_LIST
                Return ListAsString(InLine, ForUI, maxchar)
            Case E_SUBTYPE.SUBT_STRUCTURE
                Return StructureAsString(InLine, ForUI, maxchar)
        End Select
        Return String.Empty
    End Function

    '**************************************************************************
    ' METHOD X: ValueAsString
    '
    '**************************************************************************
    Private Function BaseAsString(Optional ByVal ForUI As Boolean = False,
                                  Optional ByVal maxchar As Integer = 128,
                                  Optional ByVal Culture As String = "") As String

        ' For UI the text is cut to maxchar with a right ellipsis; otherwise the full string
        ' passes through CSafeStr.
        If ForUI Then
            Return VBNetUtility.StringUtil.TrimWithRightEllipsis(Base.GetStr(Culture), maxchar, True)
        Else
            Return VBNetUtility.CSafeStr(Base.GetStr(Culture))
        End If
    End Function

    Private Function ListAsString(ByVal inline As Boolean,
                                  Optional ByVal ForUI As Boolean = False,
                                  Optional ByVal maxchar As Integer = 256) As String

        ' The item type name, lowercased, chooses the layout: scalar item types render as a VECTOR
        ' or quoted LIST, array item types as a MATRIX or TABLE, and any other item type uses the
        ' generic recursive form below; a .NET String[] array therefore renders as a quoted LIST.
        Select Case (List.ItemListTypeName.ToLowerInvariant)
            Case "string"
                Return VectorAsString(False, ForUI, maxchar)
            Case "string[]"
                Return TableAsString(False, inline, ForUI, maxchar)
            Case "integer"
                Return VectorAsString(True, ForUI, maxchar)
            Case "integer[]"
                Return TableAsString(True, inline, ForUI, maxchar)
            Case "double"
                Return VectorAsString(True, ForUI, maxchar, "INV")
            Case "double[]"
                Return TableAsString(True, inline, ForUI, maxchar)
            Case Else
                ' Generic form: each item renders recursively with an invariant culture and its
                ' own 1024 limit, and count tracks the items still to come so separators go only
                ' between items; three items a, b, c give "LIST { a , b , c}".
                Dim br As New StringBuilder("LIST { ")
                Dim lval As FMValue
                Dim count As Integer = List.Count
                For Each lval In List.AllValues
                    br.Append(lval.ValueAsString(inline, ForUI, 1024, "INV"))
                    count -= 1
                    If count > 0 Then br.Append(" , ")
                    If ForUI Then
                        ' When the UI text passes maxchar the loop stops and notes how many items
                        ' were not rendered, since count has already been decreased for the item
                        ' just appended.
                        If br.Length > maxchar Then
                            br.Append(" ... (" & count & " items) ")
                            Exit For
                        End If
                    End If
                Next
                br.Append("}")
                ' Nested multi-line values such as structures would break an inline rendering, so
                ' their CRLF pairs are replaced with "|".
                If inline Then br.Replace(ChrW(13) & ChrW(10), "|")
                Return br.ToString
        End Select
    End Function

    ''' <summary>
    ''' Numeric vectors print bare numbers and string lists quote each item; integers 1 and 2 give
    ''' "VECTOR { 1, 2 }" and strings a and b give "LIST { \"a\", \"b\" }".
    ''' </summary>
    Private Function VectorAsString(ByVal bNumeric As Boolean, Optional ByVal ForUI As Boolean = False, Optional ByVal maxchar As Integer = 256, Optional ByVal Culture As String = "") As String
        Dim sbret As New StringBuilder
        Dim sb As New StringBuilder

        ' Add opening dimension bracket
        '
        If bNumeric Then sbret.Append("VECTOR { ") Else sbret.Append("LIST { ")

        ' Retrieve items
        '
        Dim i As Integer
        Dim lval As FMValue
        Dim count As Integer = List.AllValues.Count
        For i = 0 To count - 1
            lval = List.AllValues.Item(i)
            If bNumeric Then
                ' Numbers render with an empty culture and any comma becomes a dot, so a decimal
                ' comma from the culture cannot be mistaken for the item separator.
                sb.Append(lval.ValueAsString(InLine:=True, ForUI:=ForUI, Culture:="").Replace(",", "."))
            Else
                ' Each string item is wrapped in double quotes, and embedded double quotes are
                ' replaced with \' so they cannot close the quoting.
                sb.Append(ChrW(34)).Append(lval.ValueAsString(InLine:=True, ForUI:=ForUI, Culture:=Culture).Replace(ChrW(34), "\'")).Append(ChrW(34))
            End If
            If i < count - 1 Then sb.Append(", ")

            ' Check for UI max char to trigger row skipping
            '
            If ForUI = True Then
                ' For UI the loop stops once the text passes maxchar; this note reports the total
                ' item count rather than the number left.
                If sb.Length > maxchar Then
                    sb.Append(" ... (" & count & " items)")
                    Exit For
                End If
            End If
        Next

        ' Add closing dimension bracket
        '
        sbret.Append(sb).Append(" }")
        Return sbret.ToString
    End Function

    ''' <summary>
    ''' Every item must itself be a list holding one row; integers [[1,2],[3,4]] render inline as
    ''' "MATRIX { 1, 2 | 3, 4 }" and multi-line as "MATRIX { " then one line per row ("1, 2 ", "3, 4
    ''' ") followed by "}".
    ''' </summary>
    Private Function TableAsString(ByVal bNumeric As Boolean, ByVal inLine As Boolean, Optional ByVal ForUI As Boolean = False, Optional ByVal maxchar As Integer = 256) As String
        Dim sb As New StringBuilder
        ' In multi-line mode the header ends with a line break so that each row starts on its own
        ' line.
        If bNumeric Then sb.Append("MATRIX { " & IIfStr(inLine, "", Environment.NewLine)) Else sb.Append("TABLE { " & IIfStr(inLine, "", Environment.NewLine))
        Dim rval As FMValue
        Dim lval As FMValue
        Dim rcount As Integer = List.AllValues.Count
        For Each rval In List.AllValues
            rcount -= 1
            Dim vecsb As New StringBuilder
            ' colCount counts down the cells of this row so ", " goes between cells, while the
            ' last cell is followed by " | " inline when more rows follow, or by a single space
            ' otherwise.
            Dim colCount As Integer = rval.List.AllValues.Count
            For Each lval In rval.List.AllValues
                colCount -= 1
                If bNumeric Then
                    vecsb.Append(lval.ValueAsString(InLine:=True, ForUI:=ForUI, Culture:="").Replace(",", "."))
                Else
                    vecsb.Append(ChrW(34) & lval.ValueAsString(InLine:=True, ForUI:=ForUI, Culture:="").Replace(ChrW(34), "\'") & ChrW(34))
                End If
                If colCount > 0 Then
                    vecsb.Append(", ")
                Else
                    If inLine = True And rcount > 0 Then
                        vecsb.Append(" | ")
                    Else
                        vecsb.Append(" ")
                    End If
                End If
            Next
            If inLine = False Then vecsb.Append(Environment.NewLine)
            sb.Append(vecsb)

            ' Check for UI max char to trigger row skipping
            '
            If ForUI = True Then
                If sb.Length > maxchar Then
                    ' rcount was decreased before this row was appended, so rcount + 1 counts this
                    ' row together with the rows not yet rendered.
                    sb.Append(" ... (" & (rcount + 1) & " rows) ")
                    Exit For
                End If
            End If
        Next
        sb.Append("}")
        Return sb.ToString
    End Function

    '**************************************************************************
    ' METHOD X: ValueAsString
    '
    '**************************************************************************
    Private Function StructureAsString(ByVal inLine As Boolean, Optional ByVal ForUI As Boolean = False, Optional ByVal maxchar As Integer = 128) As String
        ' Fields render as name=value, for example "STRUCTURE { a=1|b=x }" inline, or one field
        ' per line followed by " }" in multi-line mode; nested values get half of maxchar at each
        ' level, which limits how far deep values can grow in UI text.
        Dim br As New StringBuilder("STRUCTURE { ")
        If inLine = False Then br.Append(Environment.NewLine)
        Dim cnt As Integer = Me.Structure.FieldCount
        For Each fld As String In Me.Structure.AllFieldNames
            cnt -= 1
            Dim vval As FMValue = Me.Structure(fld)
            Dim strval As String = ""
            ' A field that holds Nothing renders as "name=" with an empty value instead of
            ' failing.
            If Not (vval Is Nothing) Then strval = vval.ValueAsString(inLine, ForUI, maxchar \ 2, "INV")
            br.Append(fld).Append("=").Append(strval)
            If inLine Then
                If cnt > 0 Then br.Append("|")
            Else
                br.Append(Environment.NewLine)
            End If
        Next
        br.Append(" }")
        Return br.ToString
    End Function

    '**************************************************************************
    ' PROPERTY X: TypeNameAsString
    '
    '**************************************************************************
    Public ReadOnly Property TypeNameAsString() As String
        Get
            ' Base values report the description of their base type enum rather than m_TypeName,
            ' so a custom named base type shows its underlying kind; structures and lists return
            ' the declared type name.
            If IsBaseType Then
                Return EnumUtility.GetDescriptionFromEnum(Me.Base.BaseType)
            Else
                Return m_TypeName
            End If
        End Get
    End Property

    '**************************************************************************
    ' FUNCTION X: UnwrapVariant
    '
    '**************************************************************************
    Public Function UnwrapVariant() As FMValue
        ' Unwraps only one level; an empty variant yields the shared EMPTY_VARIANT_VALUE instance
        ' from BaseValue rather than Nothing.
        If Me.IsVariant Then
            Return Me.Base.GetVariant()
        Else
            Return Me
        End If
    End Function

    '**************************************************************************
    ' FUNCTION X: GetBaseUntypedObject
    '
    '**************************************************************************
    Public Function GetBaseUntypedObject() As Object
        ' Returns the raw stored object (the per-type default when empty) for base values, and
        ' Nothing for structures and lists even when they sit inside a variant.
        Dim lval As FMValue = Me.UnwrapVariant
        If lval.IsBaseType Then Return lval.Base.UntypedGet()
        Return Nothing
    End Function

    '**************************************************************************
    ' PROPERTY <value>.Base: Base errorResults value representation
    '
    '**************************************************************************
    Public ReadOnly Property Base() As BaseValue
        Get
            ' Nothing unless this value is a base value.
            Return m_oBaseValue
        End Get
    End Property

    ''' <summary>
    ''' Nothing unless this value is a structure.
    ''' </summary>
    Public ReadOnly Property [Structure]() As StructureValue
        Get
            Return m_oStructValue
        End Get
    End Property

    ''' <summary>
    ''' Nothing unless this value is a list.
    ''' </summary>
    Public ReadOnly Property List() As ListValue
        Get
            Return m_oListValue
        End Get
    End Property

    Public ReadOnly Property SubType() As E_SUBTYPE
        Get
            Return m_eSubType
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            Return m_TypeName
        End Get
    End Property

    Public ReadOnly Property IsBaseType() As Boolean
        Get
            ' The getter falls off its end for other subtypes, which returns the Boolean default
            ' False.
            If m_eSubType = E_SUBTYPE.SUBT_BASE Then Return True
        End Get
    End Property

    ''' <summary>
    ''' True only for a base value whose base type equals the requested one.
    ''' </summary>
    Public ReadOnly Property IsBaseType(ByVal eBaseType As TypeRD.E_BASETYPE) As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_BASE Then Return False
            If Me.Base.BaseType <> eBaseType Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns False by default for non-list subtypes.
    ''' </summary>
    Public ReadOnly Property IsListType() As Boolean
        Get
            If m_eSubType = E_SUBTYPE.SUBT_LIST Then Return True
        End Get
    End Property

    '**************************************************************************
    ' BOOL X: HasSameTypeOf
    '
    ' TRUE for same E_SUBTYPE of same value type. 
    ' For base type, also the base element type must match.
    ' For LIST types, the type of items.
    ' For structures, the structure compatibility.
    '**************************************************************************
    Public ReadOnly Property HasSameTypeOf(ByVal val As FMValue) As Boolean
        Get
            ' Nothing never matches and differing subtypes never match; base values need the same
            ' base type, lists the same item type name as judged by IsSameString, and structures
            ' use the looser HasSameStructureOf check.
            If val Is Nothing Then Return False
            If Me.SubType <> val.SubType Then Return False
            Select Case Me.SubType
                Case E_SUBTYPE.SUBT_BASE : Return Me.Base.BaseType = val.Base.BaseType
                Case E_SUBTYPE.SUBT_LIST : Return VBNetUtility.IsSameString(Me.List.ItemListTypeName, val.List.ItemListTypeName, True)
                Case E_SUBTYPE.SUBT_STRUCTURE : Return HasSameStructureOf(val)
            End Select
        End Get
    End Property

    Public ReadOnly Property IsStructureType() As Boolean
        Get
            If m_eSubType = E_SUBTYPE.SUBT_STRUCTURE Then Return True
        End Get
    End Property

    ''' <summary>
    ''' True only for a base value of string type; a list of strings returns False.
    ''' </summary>
    Public ReadOnly Property IsStringType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_BASE Then Return False
            If Base.BaseType <> TypeRD.E_BASETYPE.T_STRING Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Decided by the declared item type name, lowercased, so "String" also matches; the items
    ''' themselves are not inspected.
    ''' </summary>
    Public ReadOnly Property IsStringListType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_LIST Then Return False
            If List.ItemListTypeName.ToLowerInvariant() <> "string" Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Matches lists whose item type name is "string[]" in any letter case, which ListAsString
    ''' renders as a TABLE.
    ''' </summary>
    Public ReadOnly Property IsStringTableType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_LIST Then Return False
            If List.ItemListTypeName.ToLowerInvariant() <> "string[]" Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Matches lists whose item type name is "double[]" in any letter case, which ListAsString
    ''' renders as a MATRIX.
    ''' </summary>
    Public ReadOnly Property IsDoubleMatrixType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_LIST Then Return False
            If List.ItemListTypeName.ToLowerInvariant() <> "double[]" Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Integer and double base values are numeric; dates and booleans are not.
    ''' </summary>
    Public ReadOnly Property IsNumericType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_BASE Then Return False
            Return Base.IsNumericType
        End Get
    End Property

    ''' <summary>
    ''' True only for a base value whose base type is date.
    ''' </summary>
    Public ReadOnly Property IsDateType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_BASE Then Return False
            Return Base.IsDateType
        End Get
    End Property

    ''' <summary>
    ''' Decided by the first item, unwrapped from a variant, rather than by the declared item type;
    ''' an empty list returns False.
    ''' </summary>
    Public ReadOnly Property IsListOfStructureType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_LIST Then Return False
            Return List.IsListOfStructures()
        End Get
    End Property

    ''' <summary>
    ''' Any item type name ending in "[]" counts as a table, whatever its element type.
    ''' </summary>
    Public ReadOnly Property IsSimpleTableType() As Boolean
        Get
            If m_eSubType <> E_SUBTYPE.SUBT_LIST Then Return False
            Return List.ItemListTypeName.EndsWith("[]")
        End Get
    End Property

    '**************************************************************************
    ' Internal initializers
    '
    '**************************************************************************
    Private Sub InitAsString(ByVal sValue As String)
        ' A Nothing argument leaves the string value empty instead of holding an empty string;
        ' EmptyString relies on this.
        m_TypeName = "string"
        m_eSubType = E_SUBTYPE.SUBT_BASE
        m_oBaseValue = New BaseValue(TypeRD.E_BASETYPE.T_STRING)
        ' Nothing is kept distinct from "" here: Nothing gives an empty value, while "" goes
        ' through Set and becomes a non-empty empty string.
        If sValue Is Nothing Then
            m_oBaseValue.ClearValue()
        Else
            m_oBaseValue.Set(sValue)
        End If
    End Sub

    ''' <summary>
    ''' Integer to integer goes through InternalSet, which stores the value unchanged and marks it
    ''' non-empty.
    ''' </summary>
    Private Sub InitAsInteger(ByVal iValue As Integer)
        m_TypeName = "integer"
        m_eSubType = E_SUBTYPE.SUBT_BASE
        m_oBaseValue = New BaseValue(TypeRD.E_BASETYPE.T_INTEGER)
        m_oBaseValue.Set(iValue)
    End Sub

    ''' <summary>
    ''' Double to double is stored through CDbl in InternalSet and marked non-empty.
    ''' </summary>
    Private Sub InitAsDouble(ByVal dValue As Double)
        m_TypeName = "double"
        m_eSubType = E_SUBTYPE.SUBT_BASE
        m_oBaseValue = New BaseValue(TypeRD.E_BASETYPE.T_DOUBLE)
        m_oBaseValue.Set(dValue)
    End Sub

    Private Sub InitAsBoolean(ByVal bValue As Boolean)
        m_TypeName = "boolean"
        m_eSubType = E_SUBTYPE.SUBT_BASE
        m_oBaseValue = New BaseValue(TypeRD.E_BASETYPE.T_BOOLEAN)
        m_oBaseValue.Set(bValue)
    End Sub

    ''' <summary>
    ''' A nullable boolean without a value becomes an empty boolean, which GetBool later reads as
    ''' False.
    ''' </summary>
    Private Sub InitAsBoolean(ByVal bValue As Boolean?)
        m_TypeName = "boolean"
        m_eSubType = E_SUBTYPE.SUBT_BASE
        m_oBaseValue = New BaseValue(TypeRD.E_BASETYPE.T_BOOLEAN)
        If bValue.HasValue Then
            m_oBaseValue.Set(bValue.Value)
        Else
            m_oBaseValue.ClearValue()
        End If
    End Sub

    ''' <summary>
    ''' Adopts the given BaseValue object itself, so this value and the source share one payload;
    ''' m_TypeName keeps its previous value.
    ''' </summary>
    Private Sub InitBase(ByVal NewBaseValue As BaseValue)
        m_eSubType = E_SUBTYPE.SUBT_BASE
        m_oBaseValue = NewBaseValue
    End Sub

    ''' <summary>
    ''' Builds a base value from an untyped object, converting it to eBaseType;
    ''' ForceInvariantCulture changes only how date strings and date objects are parsed.
    ''' </summary>
    Private Sub InitBase(ByVal typeName As String, ByVal oValue As Object, ByVal eBaseType As TypeRD.E_BASETYPE, ByVal ForceInvariantCulture As Boolean)
        Try
            ' An empty type name falls back to the predefined name that FMSemanticEnv gives for
            ' the base type.
            If typeName = "" Then
5:                  m_TypeName = FMSemanticEnv.GetPredefinedBaseTypeName(eBaseType)
            Else
8:                  m_TypeName = typeName
            End If
10:             m_eSubType = E_SUBTYPE.SUBT_BASE
20:             m_oBaseValue = New BaseValue(eBaseType)
100:            If oValue Is Nothing Then
                ' Nothing makes an empty value of the requested type: Clear dispatches on the
                ' subtype just set and marks the new BaseValue empty.
                Clear()
                Return
            End If
110:            Select Case eBaseType
                ' Date input: an empty string or a result equal to Date.MinValue becomes an empty
                ' date, strings go through SmartParseDate with flags chosen by
                ' ForceInvariantCulture, and other objects through CSafeDate.
                Case TypeRD.E_BASETYPE.T_DATE
                    Dim dt As Date
                    ' Only string input is parsed as text; Date objects and other types go to
                    ' CSafeDate.
                    If TypeOf oValue Is String Then
                        If oValue = "" Then
                            m_oBaseValue.InternalSet(Nothing, TypeRD.E_BASETYPE.T_DATE, "")
                            Return
                        End If
                        Dim s As String = CStr(oValue)
                        If ForceInvariantCulture Then
                            dt = VBNetUtility.SmartParseDate(s, False, True)
                        Else
                            dt = VBNetUtility.SmartParseDate(s, True, True)
                        End If
                    Else
                        dt = VBNetUtility.CSafeDate(oValue, ForceInvariantCulture)
                    End If
                    ' Date.MinValue doubles as the empty marker, so a parse that yields it leaves
                    ' the date empty rather than holding that date.
                    If dt = Date.MinValue Then
                        m_oBaseValue.InternalSet(Nothing, TypeRD.E_BASETYPE.T_DATE, "")
                    Else
                        m_oBaseValue.InternalSet(dt, TypeRD.E_BASETYPE.T_DATE, "")
                    End If

                ' An empty string gives an empty double; any other object is converted with
                ' CSafeDbl before being stored.
                Case TypeRD.E_BASETYPE.T_DOUBLE
                    If TypeOf oValue Is String AndAlso oValue = "" Then
130:                        m_oBaseValue.InternalSet(Nothing, TypeRD.E_BASETYPE.T_DOUBLE, "")
                    Else
135:                        m_oBaseValue.InternalSet(VBNetUtility.CSafeDbl(oValue), TypeRD.E_BASETYPE.T_DOUBLE, "")
                    End If

                ' Integers go through the untyped InternalSet, which picks the source type from
                ' the object's .NET type; a Double 2.5 becomes 2 through CInt rounding to even,
                ' and a string is parsed with CParseInt.
                Case TypeRD.E_BASETYPE.T_INTEGER
140:                    m_oBaseValue.InternalSet(oValue, "")

                ' Any object becomes a string through CSafeStr.
                Case TypeRD.E_BASETYPE.T_STRING
150:                    m_oBaseValue.InternalSet(VBNetUtility.CSafeStr(oValue), TypeRD.E_BASETYPE.T_STRING, "")

                ' A three-state enum is kept for InternalSet to map through BoolOrTHREESTATE,
                ' where TS_UNDEF becomes False rather than empty; other objects go through
                ' CSafeBool.
                Case TypeRD.E_BASETYPE.T_BOOLEAN
160:                    If TypeOf oValue Is E_THREESTATE_VALUE Then
170:                        m_oBaseValue.InternalSet(oValue, TypeRD.E_BASETYPE.T_BOOLEAN, "")
                    Else
180:                        m_oBaseValue.Set(VBNetUtility.CSafeBool(oValue))
                    End If

                ' A variant keeps an FMValue payload as given; any other object is wrapped as a
                ' string FMValue, so an integer 5 becomes a variant holding the string "5".
                Case TypeRD.E_BASETYPE.T_VARIANT
                    If TypeOf oValue Is FMValue Then
190:                        m_oBaseValue.InternalSet(oValue, TypeRD.E_BASETYPE.T_VARIANT, "")
                    Else
200:                        m_oBaseValue.InternalSet(New FMValue("", oValue, TypeRD.E_BASETYPE.T_STRING), TypeRD.E_BASETYPE.T_VARIANT, "")
                    End If
            End Select
        Catch ex As ArithmeticException
            ' Arithmetic errors, including overflow, are rethrown as RDExecException with a fixed
            ' exception id and the original message.
            Throw New VBNetUtility.RDExecException(CType(1199, VBNetUtility.RDExecException.ExceptionId), ex.Message, ex.InnerException)
        Catch ex As VBNetUtility.RDExecException
            Throw ex
        Catch ex As Exception
            ' Errors other than arithmetic ones and RDExecException are passed to ErrHandlerRaise.
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adopts the given StructureValue object itself, shared with whoever else holds it; m_TypeName
    ''' is not changed.
    ''' </summary>
    Private Sub InitStructure(ByVal NewStructureValue As StructureValue)
        m_eSubType = E_SUBTYPE.SUBT_STRUCTURE
        m_oStructValue = NewStructureValue
    End Sub

    ''' <summary>
    ''' Starts a structure with no fields; fields are added later through Structure.AddField.
    ''' </summary>
    Private Sub InitStructure(ByVal typeName As String)
        m_TypeName = typeName
        m_eSubType = E_SUBTYPE.SUBT_STRUCTURE
        m_oStructValue = New StructureValue()
    End Sub

    ''' <summary>
    ''' Names and values are paired by index, so fieldsValue needs at least as many entries as
    ''' fieldsName; Nothing values are allowed, and a duplicate name, compared case-insensitively,
    ''' throws from the dictionary's Add.
    ''' </summary>
    Private Sub InitStructure(ByVal typeName As String, ByVal fieldsName() As String, ByVal fieldsValue() As FMValue)
        m_TypeName = typeName
        m_eSubType = E_SUBTYPE.SUBT_STRUCTURE
        m_oStructValue = New StructureValue()
        ' Adds through the untyped IDictionary view so that the pairs go straight into the field
        ' dictionary.
        For ix As Integer = 0 To fieldsName.Length - 1
            m_oStructValue.InternalHashTable.Add(fieldsName(ix), fieldsValue(ix))
        Next
    End Sub

    ''' <summary>
    ''' With Compressed set, fields whose value is empty or default, such as 0, False or "", are
    ''' left out of the structure entirely, so every value must be non-Nothing to be tested.
    ''' </summary>
    Private Sub InitStructure(ByVal typeName As String, ByVal fieldsName() As String, ByVal fieldsValue() As FMValue, ByVal Compressed As Boolean)
        m_TypeName = typeName
        m_eSubType = E_SUBTYPE.SUBT_STRUCTURE
        m_oStructValue = New StructureValue()
        For ix As Integer = 0 To fieldsName.Length - 1
            ' Without Compressed every pair is added unchanged.
            If Compressed Then
                If fieldsValue(ix).IsEmptyOrDefault Then Continue For
            End If
            m_oStructValue.InternalHashTable.Add(fieldsName(ix), fieldsValue(ix))
        Next
    End Sub

    ''' <summary>
    ''' Same pairing rules as the array overload: a value list shorter than the name list fails, and
    ''' duplicate names throw.
    ''' </summary>
    Private Sub InitStructure(ByVal typeName As String, ByVal fieldsName As List(Of String), ByVal fieldsValue As List(Of FMValue))
        m_TypeName = typeName
        m_eSubType = E_SUBTYPE.SUBT_STRUCTURE
        m_oStructValue = New StructureValue()
        For ix As Integer = 0 To fieldsName.Count - 1
            m_oStructValue.InternalHashTable.Add(fieldsName(ix), fieldsValue(ix))
        Next
    End Sub

    ''' <summary>
    ''' Compressed drops empty or default values exactly as the array overload does.
    ''' </summary>
    Private Sub InitStructure(ByVal typeName As String, ByVal fieldsName As List(Of String), ByVal fieldsValue As List(Of FMValue), ByVal Compressed As Boolean)
        m_TypeName = typeName
        m_eSubType = E_SUBTYPE.SUBT_STRUCTURE
        m_oStructValue = New StructureValue()
        For ix As Integer = 0 To fieldsName.Count - 1
            If Compressed Then
                If fieldsValue(ix).IsEmptyOrDefault Then Continue For
            End If
            m_oStructValue.InternalHashTable.Add(fieldsName(ix), fieldsValue(ix))
        Next
    End Sub

    ''' <summary>
    ''' Adopts the given ListValue object itself; with PreserveItemListType the item type name this
    ''' value already had is written back onto the adopted list, and since that object is shared the
    ''' source list is retyped too.
    ''' </summary>
    Private Sub InitList(ByVal NewListValue As ListValue, ByVal PreserveItemListType As Boolean)
        m_eSubType = E_SUBTYPE.SUBT_LIST
        Dim itemTypeName As String = NewListValue.ItemListTypeName
        ' The subtype was just set to list, so this reads the previous list's item type before
        ' m_oListValue is replaced below; the order of these lines matters.
        If PreserveItemListType AndAlso IsListType Then itemTypeName = List.ItemListTypeName
        m_oListValue = NewListValue
        m_oListValue.SetItemListTypeName(itemTypeName)
    End Sub

    ''' <summary>
    ''' Starts an empty list with the default capacity and no key index.
    ''' </summary>
    Private Sub InitList(ByVal typeName As String, ByVal listItemTypeName As String)
        m_TypeName = typeName
        m_eSubType = E_SUBTYPE.SUBT_LIST
        m_oListValue = New ListValue(listItemTypeName)
    End Sub

    ''' <summary>
    ''' Preallocates both the item list and the index table with the given capacity; the index stays
    ''' inactive until a key field is chosen.
    ''' </summary>
    Private Sub InitList(ByVal typeName As String, ByVal listItemTypeName As String, ByVal capacity As Integer)
        m_TypeName = typeName
        m_eSubType = E_SUBTYPE.SUBT_LIST
        m_oListValue = New ListValue(listItemTypeName, capacity)
    End Sub

    ''' <summary>
    ''' BaseValue keeps one scalar as an untyped object plus its declared base type and an explicit
    ''' empty flag that is kept apart from the stored object; reads of an empty value return
    ''' per-type defaults, and all conversions into the declared type go through InternalSet.
    ''' </summary>
    <Serializable()>
    Public Class BaseValue

        '**************************************************************************
        ' UNTYPED VALUES: Untyped Value representation for variant types
        ' 
        '**************************************************************************
        Private Shared ReadOnly EMPTY_BOOL_VALUE As Boolean = False
        ''' <summary>
        ''' Defaults that UntypedGet returns for empty values, one per base type, so empty reads
        ''' never return Nothing.
        ''' </summary>
        Private Shared ReadOnly EMPTY_STRING_VALUE As String = ""
        Private Shared ReadOnly EMPTY_DOUBLE_VALUE As Double = 0
        Private Shared ReadOnly EMPTY_INTEGER_VALUE As Integer = 0
        Private Shared ReadOnly EMPTY_DATE_VALUE As Date = Date.MinValue
        ''' <summary>
        ''' One shared instance returned for every empty variant; a caller that changes the FMValue
        ''' read from an empty variant changes what all other empty variants return.
        ''' </summary>
        Private Shared ReadOnly EMPTY_VARIANT_VALUE As FMValue = FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_STRING)
        ''' <summary>
        ''' Holds an object already converted to the declared base type, or an FMValue when the type
        ''' is variant.
        ''' </summary>
        Private m_oVal As Object
        ''' <summary>
        ''' Fixed at construction; only CloneOf changes it afterwards.
        ''' </summary>
        Private m_eBaseType As TypeRD.E_BASETYPE
        ''' <summary>
        ''' Independent of m_oVal: a value can be empty while m_oVal holds a default (such as after
        ''' an empty string is set on a double), or non-empty while m_oVal is Nothing (after
        ''' DefaultValue).
        ''' </summary>
        Private m_isEmpty As Boolean

        '**************************************************************************
        ' Method X: ClearValue
        '
        '**************************************************************************
        Public Sub ClearValue()
            ' Clears both the object and the flag, so later reads return the per-type defaults.
            m_oVal = Nothing
            m_isEmpty = True
        End Sub

        ''' <summary>
        ''' Leaves a value that counts as present but holds Nothing; readers that pass m_oVal to
        ''' converters receive Nothing.
        ''' </summary>
        Public Sub DefaultValue()
            m_oVal = Nothing
            m_isEmpty = False
        End Sub

        '**************************************************************************
        ' FUNCTION X: Clone
        '
        '**************************************************************************
        Public Function Clone() As BaseValue
            ' Copies the base type, the empty flag and the UntypedGet result, so an empty source
            ' stores its per-type default while staying empty; a variant's FMValue payload is
            ' shared, not cloned.
            Return New BaseValue(BaseType, IsEmpty, UntypedGet())
        End Function

        '**************************************************************************
        ' SUBROUTINE X: CloneOf
        '
        '**************************************************************************
        Public Sub CloneOf(ByVal base As BaseValue)
            ' Takes the source's base type as well as its value, so this value can change type; an
            ' empty source leaves m_oVal Nothing.
            m_eBaseType = base.BaseType
            If base.IsEmpty Then
                m_isEmpty = True
                m_oVal = Nothing
            Else
                m_isEmpty = False
                m_oVal = base.UntypedGet()
            End If
        End Sub

        '**************************************************************************
        ' PROPERTY X: HasValue
        '
        '**************************************************************************
        Public ReadOnly Property HasValue() As Boolean
            Get
                ' Empty values and empty strings both count as having no value; integer 0 or False
                ' still count as values.
                If IsEmpty Then Return False
                If IsEmptyString Then Return False
                Return True
            End Get
        End Property

        '**************************************************************************
        ' PROPERTY <value>.Base.IsEmpty: True if the base value is empty
        '
        '**************************************************************************
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return m_isEmpty
            End Get
        End Property
        ''' <summary>
        ''' Friend so that the FMValue constructor taking a BaseValue can restore the source's empty
        ''' flag after InitBase has set a default.
        ''' </summary>
        Friend Sub SetIsEmpty(ByVal isEmpty As Boolean)
            m_isEmpty = isEmpty
        End Sub

        '**************************************************************************
        ' PROPERTY X: IsNumericType
        '
        '**************************************************************************
        Public ReadOnly Property IsNumericType() As Boolean
            Get
                ' Only integer and double count as numeric.
                Select Case m_eBaseType
                    Case TypeRD.E_BASETYPE.T_INTEGER, TypeRD.E_BASETYPE.T_DOUBLE
                        Return True
                End Select
                Return False
            End Get
        End Property

        Public ReadOnly Property IsDateType() As Boolean
            Get
                Select Case m_eBaseType
                    Case TypeRD.E_BASETYPE.T_DATE
                        Return True
                End Select
                Return False
            End Get
        End Property

        '**************************************************************************
        ' FUNCTION X: IsEmptyString
        '
        '**************************************************************************
        Public ReadOnly Property IsEmptyString() As Boolean
            Get
                ' Any empty value counts as an empty string whatever its type; for example an
                ' empty integer returns True while integer 0 returns False, and a non-empty string
                ' is tested for Nothing or "".
                If Me.IsEmpty Then Return True
                If m_eBaseType = TypeRD.E_BASETYPE.T_STRING Then
                    Return String.IsNullOrEmpty(CStr(m_oVal))
                Else
                    Return False
                End If
            End Get
        End Property

        '**************************************************************************
        ' FUNCTION X: IsFalseBoolean
        '
        '**************************************************************************
        Public ReadOnly Property IsFalseBoolean() As Boolean
            Get
                ' Non-booleans return False; an empty boolean reads as False through GetBool and
                ' returns True, and a True value falls off the getter, which returns False.
                If m_eBaseType <> TypeRD.E_BASETYPE.T_BOOLEAN Then Return False
                If Me.GetBool() = False Then Return True
            End Get
        End Property

        '**************************************************************************
        ' FUNCTION X: IsTrueBoolean
        '
        '**************************************************************************
        Public ReadOnly Property IsTrueBoolean() As Boolean
            Get
                ' Only a boolean that reads True returns True; an empty boolean reads False and so
                ' returns False.
                If m_eBaseType <> TypeRD.E_BASETYPE.T_BOOLEAN Then Return False
                If Me.GetBool() = True Then Return True
            End Get
        End Property

        '**************************************************************************
        ' FUNCTION X: IsZeroNumeric
        '
        '**************************************************************************
        Public ReadOnly Property IsZeroNumeric() As Boolean
            Get
                ' An empty integer or double reads 0 through its getter and so counts as zero;
                ' other types return False.
                Select Case m_eBaseType
                    Case TypeRD.E_BASETYPE.T_DOUBLE
                        Return (Me.GetDbl = 0)
                    Case TypeRD.E_BASETYPE.T_INTEGER
                        Return (Me.GetInt = 0)
                End Select
                Return False
            End Get
        End Property

        '**************************************************************************
        ' FUNCTION X: UntypedGet
        '
        '**************************************************************************
        Public Function UntypedGet() As Object
            ' For example an empty double returns 0.0 and an empty date Date.MinValue; a non-empty
            ' value returns the stored object unchanged.
            If IsEmpty Then
                Select Case m_eBaseType
                    Case TypeRD.E_BASETYPE.T_DATE : Return EMPTY_DATE_VALUE
                    Case TypeRD.E_BASETYPE.T_DOUBLE : Return EMPTY_DOUBLE_VALUE
                    Case TypeRD.E_BASETYPE.T_INTEGER : Return EMPTY_INTEGER_VALUE
                    Case TypeRD.E_BASETYPE.T_STRING : Return EMPTY_STRING_VALUE
                    Case TypeRD.E_BASETYPE.T_BOOLEAN : Return EMPTY_BOOL_VALUE
                    Case TypeRD.E_BASETYPE.T_VARIANT : Return EMPTY_VARIANT_VALUE
                End Select
            End If
            Return m_oVal
        End Function

        '**************************************************************************
        ' FUNCTION X: GetStrXml
        '
        '**************************************************************************
        Public Function GetStrXml() As String
            ' Empty values give ""; dates use the invariant culture and everything else goes
            ' through GetStr("INV").
            If IsEmpty Then Return EMPTY_STRING_VALUE
            Select Case BaseType
                Case TypeRD.E_BASETYPE.T_DATE : Return GetDate().ToString(Globalization.CultureInfo.InvariantCulture)
                Case TypeRD.E_BASETYPE.T_STRING
                    If String.IsNullOrEmpty(UntypedGet) Then Return EMPTY_STRING_VALUE
                    ' Strings longer than 8 * 1024 * 1024 = 8,388,608 characters are replaced with
                    ' a fixed marker instead of their text.
                    If CStr(m_oVal).Length > (8I * 1024I * 1024I) Then Return "#RD_STRING_TOO_MUCH_BIG#"
            End Select
            Return GetStr("INV")
        End Function

        '**************************************************************************
        ' FUNCTION X: GetStrDate
        '
        '**************************************************************************
        Public Function GetStrDate(ByVal Format As String) As String
            ' An empty value gives "" even before the type check; a non-empty non-date value
            ' throws.
            If IsEmpty Then Return EMPTY_STRING_VALUE
            If Me.IsDateType = False Then Throw New Exception("GetStrDate called without a date type")
            Return VBNetUtility.DateToStringEx(Me.GetDate(), Format)
        End Function

        '** FUNCTION X: GetStr **
        ' ** With UI Format **
        Public Function GetStr() As String
            ' Uses an empty culture name, which GetCultureInfo resolves.
            Return GetStr("")
        End Function

        ''' <summary>
        ''' Formats the stored value as text in the given culture, returning "" for any empty value.
        ''' </summary>
        Public Function GetStr(ByVal Culture As String) As String
            If IsEmpty Then Return EMPTY_STRING_VALUE
            Select Case BaseType
                Case TypeRD.E_BASETYPE.T_STRING
                    Return CStr(m_oVal)
                Case TypeRD.E_BASETYPE.T_DATE
                    Dim dt As Date = GetDate()
                    ' A date with midnight time prints only its short date pattern ("d") in the
                    ' given culture; any other time prints the full default date and time form.
                    If dt.Hour = 0 AndAlso dt.Minute = 0 AndAlso dt.Second = 0 Then
                        Return dt.ToString("d", VBNetUtility.GetCultureInfo(Culture))
                    Else
                        Return dt.ToString(VBNetUtility.GetCultureInfo(Culture))
                    End If
                ' Booleans print the descriptions of the three-state enum's TS_TRUE or TS_FALSE,
                ' not "True" or "False".
                Case TypeRD.E_BASETYPE.T_BOOLEAN
                    If CBool(m_oVal) = True Then Return EnumUtility.GetDescriptionFromEnum(E_THREESTATE_VALUE.TS_TRUE)
                    Return EnumUtility.GetDescriptionFromEnum(E_THREESTATE_VALUE.TS_FALSE)
                ' A variant prints its nested FMValue through ValueAsString, or ToString for any
                ' other object; a Nothing payload falls through to the conversion below.
                Case TypeRD.E_BASETYPE.T_VARIANT
                    If m_oVal IsNot Nothing Then
                        If TypeOf (m_oVal) Is FMValue Then
                            Return DirectCast(m_oVal, FMValue).ValueAsString()
                        End If
                        Return m_oVal.ToString
                    End If
                Case TypeRD.E_BASETYPE.T_INTEGER
                    Return CSafeStr(m_oVal)
                Case TypeRD.E_BASETYPE.T_DOUBLE
                    Return CSafeDbl(m_oVal).ToString(VBNetUtility.GetCultureInfo(Culture))
            End Select
            ' Reached only by a non-empty variant whose payload is Nothing, as left by
            ' DefaultValue; converting it through a temporary string value clears that value, so
            ' the result is "".
            Dim v As FMValue = FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_STRING)
            v.Base.Set(Me)
            Return CStr(v.Base.UntypedGet())
        End Function

        '** FUNCTION X: GetBool **
        Public Function GetBool() As Boolean
            ' An empty value reads False; booleans return their value, variants read their nested
            ' value, and integers and doubles pass through CSafeBool.
            If IsEmpty Then Return EMPTY_BOOL_VALUE
            Select Case BaseType
                Case TypeRD.E_BASETYPE.T_BOOLEAN
                    Return CBool(m_oVal)
                Case TypeRD.E_BASETYPE.T_VARIANT
                    If m_oVal IsNot Nothing Then
                        If TypeOf (m_oVal) Is FMValue Then
                            Return DirectCast(m_oVal, FMValue).Base.GetBool()
                        End If
                        Return CSafeBool(m_oVal.ToString)
                    End If
                ' A non-empty string is converted by setting it into a temporary boolean value,
                ' whose InternalSet applies CSafeBool.
                Case TypeRD.E_BASETYPE.T_STRING
                    If IsEmptyString Then Return False
                    ' Here for performance: use temp variable
                    Dim valbool As New FMValue("", Nothing, TypeRD.E_BASETYPE.T_BOOLEAN)
                    valbool.Base.Set(Me)
                    Return CSafeBool(valbool.Base.UntypedGet())
            End Select
            Return CSafeBool(m_oVal)
        End Function

        '** FUNCTION X: GetDate **
        Public Function GetDate() As Date
            ' An empty value reads Date.MinValue; variants read their nested value.
            If IsEmpty Then Return EMPTY_DATE_VALUE
            Select Case BaseType
                Case TypeRD.E_BASETYPE.T_DATE
                    Return CSafeDate(m_oVal)
                Case TypeRD.E_BASETYPE.T_VARIANT
                    If m_oVal IsNot Nothing Then
                        If TypeOf (m_oVal) Is FMValue Then
                            Return DirectCast(m_oVal, FMValue).Base.GetDate()
                        End If
                        Return CSafeDate(m_oVal.ToString)
                    End If
                ' A string is parsed by setting it into a temporary date value; text that
                ' SmartParseDate rejects raises an RDExecException.
                Case TypeRD.E_BASETYPE.T_STRING
                    ' Here for performance: use temp variable
                    Dim valdate As New FMValue("", Nothing, TypeRD.E_BASETYPE.T_DATE)
                    valdate.Base.Set(Me)
                    Return CSafeDate(valdate.Base.UntypedGet())
            End Select
            Return CSafeDate(m_oVal)
        End Function

        '** FUNCTION X: GetInt **
        Public Function GetInt() As Integer
            ' An empty value reads 0; variants read their nested value and doubles go through
            ' CSafeInt.
            If IsEmpty Then Return EMPTY_INTEGER_VALUE
            Select Case BaseType
                Case TypeRD.E_BASETYPE.T_INTEGER
                    Return CInt(m_oVal)
                Case TypeRD.E_BASETYPE.T_VARIANT
                    If m_oVal IsNot Nothing Then
                        If TypeOf (m_oVal) Is FMValue Then
                            Return DirectCast(m_oVal, FMValue).Base.GetInt()
                        End If
                        Return CSafeInt(m_oVal.ToString)
                    End If
                ' A string is parsed by setting it into a temporary integer value; text outside
                ' the Int32 range raises an RDExecException naming the range.
                Case TypeRD.E_BASETYPE.T_STRING
                    ' Here for performance: use temp variable
                    Dim valint As New FMValue("", Nothing, TypeRD.E_BASETYPE.T_INTEGER)
                    valint.Base.Set(Me)
                    Return CSafeInt(valint.Base.UntypedGet())
            End Select
            Return CSafeInt(m_oVal)
        End Function

        '** FUNCTION X: GetNum **
        Public Function GetDbl() As Double
            ' An empty value reads 0.0; variants read their nested value and integers go through
            ' CSafeDbl.
            If IsEmpty Then Return EMPTY_DOUBLE_VALUE
            Select Case BaseType
                Case TypeRD.E_BASETYPE.T_DOUBLE
                    Return CDbl(m_oVal)
                Case TypeRD.E_BASETYPE.T_VARIANT
                    If m_oVal IsNot Nothing Then
                        If TypeOf (m_oVal) Is FMValue Then
                            Return DirectCast(m_oVal, FMValue).Base.GetDbl()
                        End If
                        Return CSafeDbl(m_oVal.ToString)
                    End If
                ' A string is converted by setting it into a temporary double value, which tries
                ' CSafeDbl, then Val when that gives 0, and gives NaN if parsing throws.
                Case TypeRD.E_BASETYPE.T_STRING
                    ' Here for performance: use temp variable
                    Dim valdbl As New FMValue("", Nothing, TypeRD.E_BASETYPE.T_DOUBLE)
                    valdbl.Base.Set(Me)
                    Return CSafeDbl(valdbl.Base.UntypedGet())
            End Select
            Return CSafeDbl(m_oVal)
        End Function

        ''' <summary>
        ''' Meant for variants: an empty variant returns the shared empty string FMValue, and a
        ''' stored object that is not an FMValue makes DirectCast throw InvalidCastException.
        ''' </summary>
        Public Function GetVariant() As FMValue
            Return DirectCast(Me.UntypedGet, FMValue)
        End Function

        '** GETBYTES **
        Public Function GetBytes() As Byte()
            ' Serializes m_oVal with CryptUtility.ObjectToByteArray and keeps only the bytes after
            ' a type-dependent prefix: for strings the prefix length is fixed, while for double,
            ' integer, date and boolean it is measured from the end, so the returned array has 9,
            ' 5, 9 and 3 elements respectively; other types keep an array as long as the buffer.
            Dim cbuf(0) As Byte
            Dim buffer() As Byte = CryptUtility.ObjectToByteArray(m_oVal)
            Dim basebytes As Integer
            Select Case Me.BaseType
                Case TypeRD.E_BASETYPE.T_STRING : basebytes = 23
                Case TypeRD.E_BASETYPE.T_DOUBLE : basebytes = buffer.Length - (4 + 1 + 4)
                Case TypeRD.E_BASETYPE.T_INTEGER : basebytes = buffer.Length - (0 + 1 + 4)
                Case TypeRD.E_BASETYPE.T_DATE : basebytes = buffer.Length - (4 + 1 + 4)
                Case TypeRD.E_BASETYPE.T_BOOLEAN : basebytes = buffer.Length - (0 + 1 + 2)
                Case Else : basebytes = 0
            End Select
            Dim bytelen As Integer = buffer.Length - basebytes
            ' A buffer shorter than the prefix returns the single zero byte allocated at the
            ' start.
            If bytelen < 0 Then
                Return cbuf
            End If
            ReDim cbuf(bytelen - 1)
            Array.Copy(buffer, basebytes, cbuf, 0, bytelen - 1)
            Return cbuf
        End Function

        '** SUB X: SET **
        Public Sub [Set](ByVal val As Date)
            ' Only the date overload catches errors, passing them to ErrHandlerRaise; the other
            ' overloads let InternalSet's RDExecException propagate.
            Try
                InternalSet(val, TypeRD.E_BASETYPE.T_DATE)
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' Each typed overload passes its .NET type as the source type, so the conversion into this
        ''' value's declared type happens in InternalSet.
        ''' </summary>
        Public Sub [Set](ByVal val As Double)
            InternalSet(val, TypeRD.E_BASETYPE.T_DOUBLE)
        End Sub

        Public Sub [Set](ByVal val As String)
            InternalSet(val, TypeRD.E_BASETYPE.T_STRING)
        End Sub

        Public Sub [Set](ByVal val As String, ByVal CustomFormat As String)
            InternalSet(val, TypeRD.E_BASETYPE.T_STRING, CustomFormat)
        End Sub

        Public Sub [Set](ByVal val As Integer)
            InternalSet(val, TypeRD.E_BASETYPE.T_INTEGER)
        End Sub

        Public Sub [Set](ByVal val As Boolean)
            InternalSet(val, TypeRD.E_BASETYPE.T_BOOLEAN)
        End Sub

        Public Sub [Set](ByVal val As BaseValue)
            ' An empty source clears this value instead of storing the source's default; otherwise
            ' its value is converted into this value's own type, for example "42" from a string
            ' source becomes 42 in an integer target.
            If (val.IsEmpty) Then
                Me.ClearValue()
                Return
            End If
            InternalSet(val.UntypedGet(), val.BaseType)
        End Sub

        Public Sub [Set](ByVal val As FMValue)
            ' The variant source type is never consulted here, because InternalSet handles FMValue
            ' objects before it looks at the source type.
            InternalSet(val, TypeRD.E_BASETYPE.T_VARIANT)
        End Sub

        '** SUB X: SET **
        Public Sub InternalSet(ByVal o As Object, ByVal FromType As TypeRD.E_BASETYPE, Optional ByVal CustomFormat As String = "")

            ' Converts o, whose kind FromType describes, into this value's own base type; every
            ' error is rethrown as an RDExecException carrying only the message, and the value
            ' becomes non-empty only when the end of the Try is reached.
            Try

                ' Handle null and empty objects
                ' =============================
                If (o Is Nothing OrElse o Is DBNull.Value) Then
                    ' Nothing and DBNull both clear the value rather than failing.
                    ClearValue()
                    Return
                End If

                ' Handle FMVALUE objects
                ' ======================
                If TypeOf o Is FMValue Then
                    ' FMValue input is handled before the source type is considered.
                    Dim vval As FMValue = DirectCast(o, FMValue)
                    ' A nested variant is unwrapped one level before being stored or converted.
                    If vval.IsVariant Then vval = vval.Base.GetVariant()
                    ' A variant target keeps the FMValue reference itself, not a copy.
                    If Me.BaseType = TypeRD.E_BASETYPE.T_VARIANT Then
                        m_oVal = vval
                        m_isEmpty = False
                        Return
                    End If
                    ' A base FMValue is converted using its own base type as the source type; a
                    ' structure or list cannot go into a base value and throws below.
                    If vval.IsBaseType Then
                        Me.InternalSet(vval.Base.UntypedGet, vval.Base.BaseType, CustomFormat)
                        Return
                    End If
                    ' incompatible type for assignement of structured value to base value.
                    Throw New Exception("(19) InternalSet: Cannot assign a structured type into a base value: '" & vval.ToString)
                End If

                ' Handle untyped values
                ' =====================
100:                Select Case Me.BaseType

                    ' Date target: only dates and strings are accepted as sources.
                    Case TypeRD.E_BASETYPE.T_DATE

                        Select Case FromType
                            ' A date source is stored without conversion.
                            Case TypeRD.E_BASETYPE.T_DATE
200:                                m_oVal = o
                            ' Strings are trimmed first, so whitespace-only text clears the date
                            ' instead of failing.
                            Case TypeRD.E_BASETYPE.T_STRING ' Here we store date in our format dd/mm/yyyy or more if TIME
                                Dim dv As String = CType(o, String).Trim()
300:                                If dv = "" Then
                                    Me.ClearValue() : Return
                                End If
                                ' A custom format is parsed with StringToDateEx; otherwise
                                ' SmartParseDate is used; either failure becomes an exception that
                                ' quotes the text.
                                If CustomFormat <> "" Then
                                    Try
                                        m_oVal = VBNetUtility.StringToDateEx(dv, CustomFormat)
                                    Catch ex As Exception
                                        Throw New Exception("(18) Cannot convert string to date: '" & dv & "' using format: " & CustomFormat)
                                    End Try
                                Else
                                    Try
                                        m_oVal = VBNetUtility.SmartParseDate(dv, True, True)
                                    Catch ex As Exception
                                        Throw New Exception("(11) Cannot convert string to date: " & dv)
                                    End Try
                                End If
                            ' Integer, double, boolean and variant sources cannot become dates.
                            Case Else
                                Throw New Exception("(3) Invalid type conversion from " & FromType.ToString & " to " & Me.BaseType.ToString & " (value:" & CSafeStr(o) & ")")
                        End Select

                    ' Double target: accepts double, integer and string sources.
                    Case TypeRD.E_BASETYPE.T_DOUBLE

400:                        Select Case FromType
                            Case TypeRD.E_BASETYPE.T_DOUBLE
420:                                m_oVal = CDbl(o)
                            ' Integers widen to double without loss.
                            Case TypeRD.E_BASETYPE.T_INTEGER
440:                                m_oVal = CType(o, Double)
                            ' An empty string leaves the value empty with 0 stored, and exits
                            ' before the non-empty flag is set at the end.
                            Case TypeRD.E_BASETYPE.T_STRING
                                If CType(o, String) = "" Then
                                    m_oVal = EMPTY_DOUBLE_VALUE
                                    m_isEmpty = True
                                    Exit Sub
                                End If
                                Try
                                    ' NOTE: Microsoft parsing fails sometime (Bug on MS Platform)
                                    m_oVal = CSafeDbl(o)
                                    ' A result of 0 is read again with VB Val, which parses the
                                    ' leading numeric part using "." as the decimal point; input
                                    ' that really is "0" still ends as 0.
                                    If (m_oVal = 0) Then
                                        m_oVal = Val(o)
                                    End If
                                Catch ex As Exception
                                    ' A parse exception stores NaN instead of raising an error.
                                    m_oVal = Double.NaN
                                End Try
460:
                            ' Date and boolean sources cannot become doubles.
                            Case Else
480:                                Throw New Exception("(4) Invalid type conversion from " & FromType.ToString & " to " & Me.BaseType.ToString & " (value:" & CSafeStr(o) & ")")
                        End Select
500:

                    ' Integer target: accepts double, integer and string sources.
                    Case TypeRD.E_BASETYPE.T_INTEGER
                        Select Case FromType
                            ' CInt rounds to the nearest integer with ties to even, so 2.5 becomes
                            ' 2 and 3.5 becomes 4; values outside the Int32 range raise
                            ' OverflowException, which the outer Catch turns into an
                            ' RDExecException.
                            Case TypeRD.E_BASETYPE.T_DOUBLE
520:                                m_oVal = CInt(o)
                            Case TypeRD.E_BASETYPE.T_INTEGER
540:                                m_oVal = o
                            ' An empty string leaves the value empty with 0 stored and skips the
                            ' non-empty flag.
                            Case TypeRD.E_BASETYPE.T_STRING
                                Dim vali As String = CType(o, String)
                                If vali = "" Then
                                    m_oVal = EMPTY_INTEGER_VALUE
                                    m_isEmpty = True
                                    Exit Sub
                                End If
                                Try
                                    ' Only overflow gets its own message naming the Int32 range;
                                    ' other parse errors reach the outer Catch with their own
                                    ' message.
                                    m_oVal = VBNetUtility.CParseInt(vali)
                                Catch Ex As System.OverflowException
                                    Throw New Exception("(7) Overflow: Integer values are limited from " & Int32.MinValue & " to " & Int32.MaxValue & " (value:" & vali & ")")
                                End Try
                            ' Date and boolean sources cannot become integers.
                            Case Else
                                Throw New Exception("(5) Invalid type conversion from " & FromType.ToString & " to " & Me.BaseType.ToString & " (value:" & CSafeStr(o) & ")")
                        End Select
600:

                    ' String target: dates, numbers, strings and booleans are turned into text.
                    Case TypeRD.E_BASETYPE.T_STRING
                        Select Case FromType
                            ' Date.MinValue becomes an empty string that is still marked
                            ' non-empty; midnight dates print as the short date and other dates in
                            ' full, both in the current culture.
                            Case TypeRD.E_BASETYPE.T_DATE
                                Dim dt As Date = CDate(o)
                                If dt = Date.MinValue Then
605:                                    m_oVal = ""
                                Else
                                    If dt.Hour = 0 AndAlso dt.Minute = 0 AndAlso dt.Second = 0 Then
610:                                        m_oVal = dt.ToShortDateString()
                                    Else
615:                                        m_oVal = dt.ToString(Globalization.CultureInfo.CurrentCulture)
                                    End If
                                End If
                            ' Numbers become text with CStr, which uses the current culture.
                            Case TypeRD.E_BASETYPE.T_INTEGER, TypeRD.E_BASETYPE.T_DOUBLE
620:                                m_oVal = CStr(o)
                            Case TypeRD.E_BASETYPE.T_STRING
                                m_oVal = o
                            ' Three-state values map through BoolOrTHREESTATE before CStr, so
                            ' TS_UNDEF becomes the text of False.
                            Case TypeRD.E_BASETYPE.T_BOOLEAN
630:                                m_oVal = CStr(BoolOrTHREESTATE(o))
                            ' A variant source whose object is not an FMValue cannot become a
                            ' string.
                            Case Else
640:                                Throw New Exception("(6) Invalid type conversion from " & FromType.ToString & " to " & Me.BaseType.ToString & " (value:" & CSafeStr(o) & ")")
                        End Select
700:

                    ' Boolean target: booleans, strings and numbers are accepted.
                    Case TypeRD.E_BASETYPE.T_BOOLEAN
                        Select Case FromType
                            ' Booleans and three-state values are stored as Boolean, with only
                            ' TS_TRUE giving True.
                            Case TypeRD.E_BASETYPE.T_BOOLEAN
710:                                m_oVal = BoolOrTHREESTATE(o)
                            ' Strings are interpreted by CSafeBool.
                            Case TypeRD.E_BASETYPE.T_STRING
730:                                m_oVal = CSafeBool(o)
                            Case TypeRD.E_BASETYPE.T_DOUBLE, TypeRD.E_BASETYPE.T_INTEGER
                                m_oVal = CSafeBool(o)
                            ' Dates and variants cannot become booleans.
                            Case Else
790:                                Throw New Exception("(2) Invalid type conversion from " & FromType.ToString & " to " & Me.BaseType.ToString & " (value:" & CSafeStr(o) & ")")
                        End Select

                    ' A variant target keeps an FMValue object as it is and wraps anything else as
                    ' a string FMValue made from its ToString, so the value 5 is held as the text
                    ' "5".
                    Case TypeRD.E_BASETYPE.T_VARIANT ' For variant conversion just hold the variable
                        If TypeOf o Is FMValue Then
                            m_oVal = o
                        Else
                            m_oVal = FMValue.NewString(o.ToString)
                        End If
                End Select
                ' Reached only after a branch stored a value without exiting early.
                m_isEmpty = False
            Catch ex As Exception
                Throw New VBNetUtility.RDExecException(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the source type from the object's .NET TypeCode and forwards to the typed
        ''' overload; the custom format is passed on only for strings and dates.
        ''' </summary>
        Public Sub InternalSet(ByVal o As Object, Optional ByVal CustomFormat As String = "")
            Try
                ' Handle null and empty objects
                '
                If (o Is Nothing OrElse o Is DBNull.Value) Then
                    Me.ClearValue()
                    Return
                End If

                ' An enum reports the TypeCode of its underlying type, so enums are handled as
                ' integers.
                Dim vtype As Type = o.GetType
                Select Case Type.GetTypeCode(vtype)
                    ' Single and Decimal are converted to Double first, so the typed overload only
                    ' ever sees a Double for this case.
                    Case TypeCode.Double, TypeCode.Single, TypeCode.Decimal
                        InternalSet(Convert.ToDouble(o), TypeRD.E_BASETYPE.T_DOUBLE, "")
                    Case TypeCode.Boolean
                        InternalSet(o, TypeRD.E_BASETYPE.T_BOOLEAN, "")
                    Case TypeCode.String
                        InternalSet(o, TypeRD.E_BASETYPE.T_STRING, CustomFormat)
                    Case TypeCode.DateTime
                        InternalSet(o, TypeRD.E_BASETYPE.T_DATE, CustomFormat)
                    ' Smaller integer types are passed unconverted, so an integer target can end
                    ' up holding, for example, a Byte object.
                    Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.SByte, TypeCode.UInt16, TypeCode.UInt32
                        InternalSet(o, TypeRD.E_BASETYPE.T_INTEGER, "")
                    ' 64-bit integers are narrowed with Convert.ToInt32, which throws
                    ' OverflowException outside the Int32 range; that becomes an RDExecException.
                    Case TypeCode.Int64, TypeCode.UInt64
                        InternalSet(Convert.ToInt32(o), TypeRD.E_BASETYPE.T_INTEGER, "")
                    ' Char, Object and any other TypeCode are rejected.
                    Case Else
                        ' Other types are not handled (user defined types)
                        Throw New Exception("Cannot set base type from DotNet type " & vtype.Name)
                End Select
                m_isEmpty = False
            Catch ex As Exception
                Throw New VBNetUtility.RDExecException(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Only TS_TRUE maps to True; TS_FALSE, TS_UNDEF and any other enum value map to False, and
        ''' other objects go through CBool.
        ''' </summary>
        Private Function BoolOrTHREESTATE(ByVal o As Object) As Boolean
            Try
                If TypeOf o Is E_THREESTATE_VALUE Then
                    Select Case CType(o, E_THREESTATE_VALUE)
                        Case E_THREESTATE_VALUE.TS_TRUE : Return True
                        Case E_THREESTATE_VALUE.TS_FALSE : Return False
                        Case E_THREESTATE_VALUE.TS_UNDEF : Return False
                        Case Else : Return False
                    End Select
                End If
                ' CBool failures on objects that are not booleans are passed to ErrHandlerRaise.
                Return CBool(o)
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
        End Function

        '** PROPERTY X: BaseType **
        Public ReadOnly Property BaseType() As TypeRD.E_BASETYPE
            Get
                Return m_eBaseType
            End Get
        End Property

        '** Constructors: VALDEFxxxxx (DEFAULT - EMPTY STATE - GLOBAL) and VALxxxxx (USER INITIALIZED) **
        '   - VALDEFxxxxx does NOT inherit old values
        '   - VALxxxxx does inherit old value and check if the assignement is compatible.
        Public Sub New(ByVal eBaseType As TypeRD.E_BASETYPE)
            ' A new BaseValue starts empty, so readers return the per-type default until a value
            ' is set.
            m_isEmpty = True
            m_eBaseType = eBaseType
        End Sub

        ''' <summary>
        ''' Stores the given object and flag with no conversion or check; Clone relies on this to
        ''' copy raw state.
        ''' </summary>
        Public Sub New(ByVal eBaseType As TypeRD.E_BASETYPE, ByVal isEmpty As Boolean, ByVal value As Object)
            m_eBaseType = eBaseType
            m_isEmpty = isEmpty
            m_oVal = value
        End Sub

        '
        ' METHOD X.EqualTo
        '
        Public Function EqualTo(ByVal b As BaseValue) As Boolean
            ' Two strings compare through GetStr, ignoring case with the invariant culture, so
            ' "ABC" equals "abc".
            If Me.BaseType = TypeRD.E_BASETYPE.T_STRING Then
                If b.BaseType = TypeRD.E_BASETYPE.T_STRING Then
                    Return String.Equals(Me.GetStr(), b.GetStr(), StringComparison.InvariantCultureIgnoreCase)
                End If
            End If
            ' An empty value on one side matches an empty string on the other, for example an
            ' empty integer and a string "".
            If (Me.IsEmpty AndAlso b.IsEmptyString) OrElse (b.IsEmpty AndAlso Me.IsEmptyString) Then
                Return True
            End If
            ' Otherwise compares the raw objects with VB late-bound equality, so integer 5 equals
            ' double 5.0, and an empty integer equals 0 because UntypedGet returns 0.
            Return Me.UntypedGet = b.UntypedGet
        End Function

    End Class ' FMValue.Base value

    ''' <summary>
    ''' StructureValue stores named fields in a dictionary with case-insensitive ordinal keys;
    ''' positional access and field order follow the dictionary's key enumeration, and field values
    ''' are shared FMValue references rather than copies.
    ''' </summary>
    <Serializable()>
    Public Class StructureValue

        ''' <summary>
        ''' Initial capacity of each field dictionary, including the one RemoveField builds.
        ''' </summary>
        Private Const DEF_FIELD_CAPACITY As Integer = 32
        Private m_structVal As Dictionary(Of String, FMValue)

        Public Sub New()
            ' OrdinalIgnoreCase makes "Name" and "NAME" the same field, both in lookups and when
            ' adding.
            m_structVal = New Dictionary(Of String, FMValue)(DEF_FIELD_CAPACITY, StringComparer.OrdinalIgnoreCase)
        End Sub

        '** SUB X: Clear **
        Public Sub Clear()
            ' Keeps every field name and empties the values in place: base fields become empty,
            ' lists lose their items, and nested structures are cleared recursively.
            For Each fval As FMValue In m_structVal.Values
                If fval.IsBaseType Then
                    fval.Base.ClearValue()
                ElseIf fval.IsListType Then
                    fval.List.Clear()
                ElseIf fval.IsStructureType Then
                    fval.Structure.Clear()
                Else
                    ' NOT possible - structure can only have one of these types
                End If
            Next
        End Sub

        '** PROPERTY X: FieldValue **
        Default Public ReadOnly Property FieldValue(ByVal sFieldName As String) As FMValue
            Get
                ' A missing name returns Nothing rather than throwing, so callers check for
                ' Nothing.
                If m_structVal.ContainsKey(sFieldName) Then Return m_structVal(sFieldName)
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Positional access builds a new name array on each call and takes the i-th key; an index
        ''' outside 0 to FieldCount - 1 throws.
        ''' </summary>
        Default Public ReadOnly Property FieldValue(i As Integer) As FMValue
            Get
                Return m_structVal(FieldNameArray(i))
            End Get
        End Property

        Public ReadOnly Property FieldValueAsString(ByVal sFieldName As String) As String
            Get
                ' A missing field gives an empty string; a present field renders through
                ' FMValue.ToString.
                If m_structVal.ContainsKey(sFieldName) Then Return m_structVal(sFieldName).ToString
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property FieldValueAsDouble(ByVal sFieldName As String) As Double
            Get
                ' A missing field gives 0; a present field must be a base value, since Base is
                ' read directly.
                If m_structVal.ContainsKey(sFieldName) Then Return m_structVal(sFieldName).Base.GetDbl
                Return 0
            End Get
        End Property

        Public ReadOnly Property FieldValueAsInteger(ByVal sFieldName As String) As Integer
            Get
                If m_structVal.ContainsKey(sFieldName) Then Return m_structVal(sFieldName).Base.GetInt
                Return 0
            End Get
        End Property

        Public ReadOnly Property FieldValueAsBoolean(ByVal sFieldName As String) As Boolean
            Get
                If m_structVal.ContainsKey(sFieldName) Then Return m_structVal(sFieldName).Base.GetBool
                Return False
            End Get
        End Property

        '** PROPERTY X: FieldCount **
        Public ReadOnly Property FieldCount() As Integer
            Get
                ' Counts every field, including fields whose value is Nothing.
                Return m_structVal.Count
            End Get
        End Property

        Public ReadOnly Property Contains(ByVal fieldName As String) As Boolean
            Get
                Return m_structVal.ContainsKey(fieldName)
            End Get
        End Property

        Public Function HasFields(ParamArray fieldName As String()) As Boolean
            ' With no names it reports whether any field exists; otherwise every listed name must
            ' be present, and one missing name returns False.
            If fieldName.Length = 0 Then
                Return (m_structVal.Count > 0)
            Else
                For Each fn As String In fieldName
                    If Not m_structVal.ContainsKey(fn) Then
                        Return False
                    End If
                Next
                Return True
            End If
        End Function

        ''' <summary>
        ''' Untyped view of the field dictionary that the Init methods use to add pairs directly.
        ''' </summary>
        Friend ReadOnly Property InternalHashTable() As IDictionary
            Get
                Return CType(m_structVal, IDictionary)
            End Get
        End Property

        '** SUB X: AddField **
        Public Sub AddField(ByVal FieldName As String, ByVal Value As FMValue)
            ' Replaces the value when the name exists in any letter case and adds it otherwise, so
            ' AddField never throws on duplicates.
            If Me.Contains(FieldName) Then
                m_structVal.Item(FieldName) = Value
            Else
                m_structVal.Add(FieldName, Value)
            End If
        End Sub

        Public Sub SetField(ByVal FieldName As String, ByVal Value As FMValue)
            AddField(FieldName, Value)
        End Sub

        '** SUB X: RemoveField **
        Public Sub RemoveField(ByVal FieldName As String)
            ' Rebuilds a new dictionary without the field instead of removing from the current
            ' one, so an enumeration already running over the old keys keeps walking them;
            ' _CopyFrom restarts its loop after each removal.
            If Me.Contains(FieldName) Then
                Dim fields As String() = FieldNameArray()
                Dim nst As New Dictionary(Of String, FMValue)(DEF_FIELD_CAPACITY, StringComparer.OrdinalIgnoreCase)
                For Each fld As String In fields
                    If Not String.Equals(fld, FieldName, StringComparison.OrdinalIgnoreCase) Then nst.Add(fld, m_structVal(fld))
                Next
                m_structVal = nst
            End If
        End Sub

        '** FUNCTION X: AllFields **
        Public ReadOnly Property AllFieldNames() As IEnumerable(Of String)
            Get
                ' A live view of the current dictionary's keys; adding a field while enumerating
                ' it throws.
                Return m_structVal.Keys
            End Get
        End Property

        '** FUNCTION X: AllFields **
        Public ReadOnly Property FieldNameArray() As String()
            Get
                ' A snapshot array; with no fields the declaration gives a zero-length array.
                Dim fld(m_structVal.Keys.Count - 1) As String
                m_structVal.Keys.CopyTo(fld, 0)
                Return fld
            End Get
        End Property

        '** FUNCTION X: AllFields **
        Public ReadOnly Property FieldNameList() As List(Of String)
            Get
                Dim fld As List(Of String) = New List(Of String)(m_structVal.Keys)
                Return fld
            End Get
        End Property

        '** FUNCTION X: AllValues **
        Public ReadOnly Property AllValues() As System.Collections.IEnumerable
            Get
                ' A live view of the field values, in the same order as the keys.
                Return m_structVal.Values
            End Get
        End Property

        '** FUNCTION X: AllFields **
        Public ReadOnly Property ValuesArray() As FMValue()
            Get
                Dim fval(m_structVal.Values.Count - 1) As FMValue
                m_structVal.Values.CopyTo(fval, 0)
                Return fval
            End Get
        End Property

        '** FUNCTION X: AllFields **
        Public ReadOnly Property ValuesList() As List(Of FMValue)
            Get
                Dim fld As List(Of FMValue) = New List(Of FMValue)(m_structVal.Values)
                Return fld
            End Get
        End Property

        Public ReadOnly Property ValuesAsStringArray(ByVal inline As Boolean) As String()
            Get
                ' Renders each value in FieldNameArray order; a field holding Nothing throws.
                Dim sa(m_structVal.Keys.Count - 1) As String
                Dim i As Integer = 0
                For Each fld As String In FieldNameArray()
                    sa(i) = FieldValue(fld).ValueAsString(inline)
                    i += 1
                Next
                Return sa
            End Get
        End Property

        '** FUNCTION X: AllValues **
        Public ReadOnly Property AllFieldValues() As System.Collections.IEnumerable
            Get
                Return m_structVal.Values
            End Get
        End Property

        '** SUB X: SET **
        Public Sub [Set](ByVal structval As FMValue)
            ' Only fields that already exist here are overwritten, with the source's FMValue
            ' objects shared rather than cloned; fields that exist only in the source are ignored.
            If structval.IsStructureType = False Then Throw New VBNetUtility.RDExecException("Cannot assign a non structured value to a structure")
            Dim fields As String() = FieldNameArray()
            For Each s As String In fields
                ' Fields of this structure that the source lacks keep their current values.
                If structval.Structure.Contains(s) Then
                    m_structVal(s) = structval.Structure(s)
                End If
            Next
        End Sub

        '
        ' PROPERTY X.IsEmpty
        '
        Public ReadOnly Property IsEmpty As Boolean
            Get
                ' Nothing fields are skipped, so a structure with no fields or only Nothing fields
                ' is empty.
                Dim v As FMValue
                For Each v In m_structVal.Values
                    If v Is Nothing Then Continue For
                    If Not v.IsEmpty Then Return False
                Next
                Return True
            End Get
        End Property

        '
        ' PROPERTY X.HasValue
        '
        Public ReadOnly Property HasValue() As Boolean
            Get
                ' True as soon as one non-Nothing field has a value, recursively for nested
                ' values.
                Dim v As FMValue
                For Each v In m_structVal.Values
                    If v Is Nothing Then Continue For
                    If v.HasValue Then Return True
                Next
                Return False
            End Get
        End Property

        '
        ' FUNCTION X.DataDump
        '
        Public ReadOnly Property DataDump As String()
            Get
                ' One "name=value" line per field, with Nothing fields shown as "name=(NOTHING)".
                Dim lines() As String = New String() {}
                For Each fld As String In Me.AllFieldNames
                    Dim fval As FMValue = Me.FieldValue(fld)
                    Dim str As String
                    If fval Is Nothing Then
                        str = fld & "=(NOTHING)"
                    Else
                        str = fld & "=" & fval.ValueAsString
                    End If
                    ' Grows the array by one element per field before writing the new last entry.
                    ReDim Preserve lines(lines.Length)
                    lines(lines.Length - 1) = str
                Next
                Return lines
            End Get
        End Property

        Public ReadOnly Property AllNamedValues() As List(Of SFMNamedValue)
            Get
                ' Pairs each field name with its value object; Nothing values are kept as they
                ' are.
                Dim nvals As New List(Of SFMNamedValue)
                For Each fld As String In Me.AllFieldNames
                    nvals.Add(New SFMNamedValue(fld, Me.FieldValue(fld)))
                Next
                Return nvals
            End Get
        End Property

        '
        ' FUNCTION X.ToStringDictionary
        '
        Public Function ToStringDictionary() As Dictionary(Of String, String)
            ' Keys keep case-insensitive lookup; each value is rendered with FMValue.ToString,
            ' which requires every field to be non-Nothing.
            Dim sd As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each fld As String In Me.AllFieldNames
                sd.Add(fld, Me.FieldValue(fld).ToString)
            Next
            Return sd
        End Function

        '
        ' METHOD X.EqualTo
        '
        Public Function EqualTo(ByVal b As StructureValue) As Boolean
            ' One-directional check: only this structure's fields are tested, so a structure b
            ' with extra fields still counts as equal; values are compared by their rendered
            ' strings, and any exception, such as one from a Nothing field, gives False.
            Try
                For Each fld In Me.AllFieldNames
                    If Not b.Contains(fld) Then
                        Return False
                    End If
                    ' Comparing rendered text means an integer 5 equals a string "5".
                    If Me.FieldValue(fld).ValueAsString <> b.FieldValue(fld).ValueAsString Then
                        Return False
                    End If
                Next
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

    End Class

    ''' <summary>
    ''' ListValue holds FMValue items in order, with an optional hash index from a key string to
    ''' either one item or a List(Of FMValue) of items sharing that key; m_fieldHashTable names the
    ''' key: "#T" for the whole item's text, "#n" for the n-th element of list items, or a field
    ''' name of structure items.
    ''' </summary>
    <Serializable()>
    Public Class ListValue

        '**************************************************************************
        ' PROPERTY X:
        '
        '**************************************************************************
        Private m_listValues As List(Of FMValue)
        ''' <summary>
        ''' Declared item type name; ListAsString, the type tests and the copy methods depend on it,
        ''' while the items themselves are not checked against it.
        ''' </summary>
        Private m_listItemTypeName As String
        ''' <summary>
        ''' Field names and type names of structure items, recorded from the first structure indexed
        ''' or set explicitly; Clear empties it.
        ''' </summary>
        Private ReadOnly m_listItemFields As Hashtable = Nothing
        ''' <summary>
        ''' Default capacity for the item list and for the lazily created index.
        ''' </summary>
        Private Const LIST_DEF_CAPACITY As Integer = 1000
        Private Const LIST_FLD_CAPACITY As Integer = 16

        ' Performance hashtable members
        Private m_listHashTable As Hashtable = Nothing
        ''' <summary>
        ''' Key field of the index; "" means no index is active, and HasHashTable and every index
        ''' update test for it.
        ''' </summary>
        Private m_fieldHashTable As String = ""

        '**************************************************************************
        ' X.1 Hash table setup
        '
        '**************************************************************************
        Public Sub SafeSetupHashTableForField(ByVal field As String)
            ' Creates the index table on first use and rebuilds it only when the key field
            ' changes, holding the table's lock so that concurrent callers do not rebuild it
            ' together.
            If m_listHashTable Is Nothing Then
                CreateListHashTable()
                m_fieldHashTable = ""
            End If
            ' The lock is on the index table, so it serializes only index setup, not item changes.
            SyncLock m_listHashTable.SyncRoot
                ' Returning inside SyncLock still releases the lock.
                If m_fieldHashTable = field Then Return
                SetupHashTableForField(field, False)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Rebuilds the whole index for the given key field; an empty field disables the index and
        ''' returns no keys.
        ''' </summary>
        Public Function SetupHashTableForField(ByVal field As String, ByVal ReturnKeyArray As Boolean) As List(Of String)
            If m_listHashTable Is Nothing Then CreateListHashTable()
            m_fieldHashTable = field
            m_listHashTable.Clear()
            Dim keys As New List(Of String)
            ' The field is stored before this check, so an empty field leaves HasHashTable False.
            If field = "" Then Return keys
            For Each item As FMValue In m_listValues
                UpdateHashTableForItem(item)
            Next
            ' Returns each distinct key once, since duplicate items share one entry.
            If ReturnKeyArray Then keys.AddRange(m_listHashTable.Keys.Cast(Of String)())
            Return keys
        End Function

        Public ReadOnly Property HasHashTable() As Boolean
            Get
                Return m_fieldHashTable <> ""
            End Get
        End Property

        Public ReadOnly Property HashTableField() As String
            Get
                Return m_fieldHashTable
            End Get
        End Property

        '**************************************************************************
        ' X.1
        '
        '**************************************************************************
        Private Sub UpdateHashTableForItem(ByVal item As FMValue)
            ' Values of fields may change after item addittion or update. So in this case we do not have to update the index...
            ' but at least the structure of items can change the structure (and field info) could be loaded here...
            If (item.IsStructureType AndAlso m_listItemFields.Count = 0) Then SetListItemFields(item)
            ' Item field info is recorded before this check, so it is gathered even when no index
            ' is active.
            If HasHashTable = False Then Exit Sub
            Dim skey As String = ""
            ' "#T" keys by the whole item's text, "#n" by the item's n-th list element, and any
            ' other text by that structure field's text.
            If m_fieldHashTable = "#T" Then
                skey = item.ToString()
            Else
                ' Here without the index field
                If m_fieldHashTable.StartsWith("#") Then
                    ' For example "#2" keys each list item by its element at index 2; an item with
                    ' fewer elements throws.
                    Dim ix As Integer = CType(m_fieldHashTable.Substring(1), Integer)
                    skey = item.List(ix).ToString
                Else
                    ' Each structure item must contain the key field, since a missing field
                    ' returns Nothing here.
                    skey = item.Structure(m_fieldHashTable).ToString
                End If
            End If
            ' The first item with a key is stored directly; a second one turns the entry into a
            ' list of items.
            If m_listHashTable.ContainsKey(skey) = False Then
                m_listHashTable.Add(skey, item)
            Else
                ' For example two items keyed "A" become List {first, second}; key lookups return
                ' the first.
                Dim lo As Object = m_listHashTable(skey)
                Dim flist As List(Of FMValue)
                If TypeOf lo Is FMValue Then
                    flist = New List(Of FMValue)
                    flist.Add(CType(lo, FMValue))
                    flist.Add(item)
                    m_listHashTable(skey) = flist
                Else
                    flist = CType(m_listHashTable(skey), List(Of FMValue))
                    flist.Add(item)
                End If
            End If
        End Sub

        Public Sub SetListItemFields(ByVal item As FMValue)
            ' Records each field's type name, using "string" for fields that hold Nothing.
            m_listItemFields.Clear()
            For Each fld As SFMNamedValue In item.Structure.AllNamedValues
                Dim fldtype As String = "string"
                ' Field types come from each value's TypeName.
                If fld.Value IsNot Nothing Then fldtype = fld.Value.TypeName
                m_listItemFields.Add(fld.Name, fldtype)
            Next
        End Sub

        ''' <summary>
        ''' Replaces the recorded field info with the given name-to-type pairs, such as the public
        ''' fields of an empty .NET array's element type.
        ''' </summary>
        Public Sub SetListItemFields(ByVal fieldTypes As Dictionary(Of String, String))
            m_listItemFields.Clear()
            For Each fld As String In fieldTypes.Keys
                m_listItemFields.Add(fld, fieldTypes(fld))
            Next
        End Sub

        '**************************************************************************
        ' X.1
        '
        '**************************************************************************
        Private Sub UpdateHashTableForItem(ByVal i As Integer)
            ' Indexes the item now at position i; callers have already placed it there.
            If HasHashTable = False Then Exit Sub
            Dim item As FMValue = m_listValues(i)
            UpdateHashTableForItem(item)
        End Sub
        ''' <summary>
        ''' Batch form for enumerable inputs; does nothing when no index is active.
        ''' </summary>
        Private Sub UpdateHashTableForItem(ByVal items As IEnumerable(Of FMValue))
            If HasHashTable = False Then Exit Sub
            For Each item As FMValue In items
                UpdateHashTableForItem(item)
            Next
        End Sub

        ''' <summary>
        ''' Batch form for arrays; same rule as the enumerable form.
        ''' </summary>
        Private Sub UpdateHashTableForItem(ByVal items As FMValue())
            If HasHashTable = False Then Exit Sub
            For Each item As FMValue In items
                UpdateHashTableForItem(item)
            Next
        End Sub

        Private Sub RemoveHashTableForItem(ByVal item As FMValue)
            ' The key is recomputed from the item's current content, so an item whose key field
            ' changed after indexing is not found and its old entry stays.
            If HasHashTable = False Then Exit Sub
            Dim skey As String = ""
            If m_fieldHashTable = "#T" Then
                skey = item.ToString()
            Else
                Dim indexed As Boolean
                Dim ix As Integer
                If (m_fieldHashTable.StartsWith("#")) Then
                    indexed = True : ix = CType(m_fieldHashTable.Substring(1), Integer)
                End If
                If indexed Then
                    skey = item.List(ix).ToString
                Else
                    skey = item.Structure(m_fieldHashTable).ToString
                End If
            End If
            ' A missing key is ignored.
            If m_listHashTable.ContainsKey(skey) Then
                Dim lo As Object = m_listHashTable(skey)
                ' A single entry is dropped with its key.
                If TypeOf lo Is FMValue Then
                    m_listHashTable.Remove(skey)
                Else
                    Dim flist As List(Of FMValue) = CType(lo, List(Of FMValue))
                    ' A list entry with one item left loses its key; otherwise only the given item
                    ' is removed from the list.
                    If flist.Count = 1 Then
                        m_listHashTable.Remove(skey)
                    Else
                        flist.Remove(item)
                    End If
                End If
            End If
        End Sub

        '**************************************************************************
        ' X.1
        '
        '**************************************************************************
        Private Sub ClearListHashTable()
            ' Keeps the chosen key field, so later updates fill the index again.
            If m_listHashTable IsNot Nothing Then m_listHashTable.Clear()
        End Sub
        Private Sub CreateListHashTable()
            ' Index keys ignore case using the invariant culture, so "a1" and "A1" share one
            ' entry.
            m_listHashTable = New Hashtable(LIST_DEF_CAPACITY, StringComparer.InvariantCultureIgnoreCase)
        End Sub

        '**************************************************************************
        ' X.1
        '
        '**************************************************************************
        Public Sub New(ByVal listItemTypeName As String)
            ' No index table is created until one is needed.
            m_listItemTypeName = listItemTypeName
            m_listValues = New List(Of FMValue)(LIST_DEF_CAPACITY)
            m_listItemFields = New Hashtable(LIST_FLD_CAPACITY, StringComparer.InvariantCultureIgnoreCase)
        End Sub

        ''' <summary>
        ''' Creates the index table eagerly with the given capacity, although it stays inactive
        ''' until a key field is set.
        ''' </summary>
        Public Sub New(ByVal listItemTypeName As String, ByVal capacity As Integer)
            m_listItemTypeName = listItemTypeName
            m_listValues = New List(Of FMValue)(capacity)
            m_listHashTable = New Hashtable(capacity, StringComparer.InvariantCultureIgnoreCase)
            m_listItemFields = New Hashtable(LIST_FLD_CAPACITY, StringComparer.InvariantCultureIgnoreCase)
        End Sub

        Friend Sub CopyFrom(ByVal val As ListValue, ByVal semEnv As FMSemanticEnv, ByRef resultItem As ResultItem)
            CopyFrom(val, "", semEnv, resultItem)
        End Sub

        ''' <summary>
        ''' Copies another list into this one, optionally filtering structure fields; Nothing clears
        ''' this list.
        ''' </summary>
        Friend Sub CopyFrom(ByVal val As ListValue, ByVal fieldFilter As String, ByVal semEnv As FMSemanticEnv, ByRef resultItem As ResultItem)
            ' A Nothing source is treated as an empty list.
            If (val Is Nothing) Then
                Clear()
                Exit Sub
            End If
            ' The index is emptied here and filled again item by item as values are copied.
            ClearListHashTable()
            ' When item type and count match, each existing item copies the source item in place,
            ' so item objects held elsewhere see the new values.
            If Me.ItemListTypeName = val.ItemListTypeName AndAlso m_listValues.Count = val.Count Then
                For i As Integer = 0 To val.Count - 1
                    m_listValues(i).CopyFrom(val(i), fieldFilter, semEnv, resultItem)
                    UpdateHashTableForItem(i)
                    ' Copying stops at the first failure, leaving later items unchanged.
                    If resultItem.IsFail Then Exit For
                Next
                Exit Sub
            End If

            ' Copy from a list of a different item type
            ' -----------------------------------------
            m_listValues.Clear()
            ' Otherwise the list is rebuilt from fresh empty items of this list's item type looked
            ' up in semEnv; an unknown type throws.
            m_listItemFields.Clear()
            ' The item type is looked up by this list's declared item type name.
            Dim ftype As FMType = semEnv.LookupType(ItemListTypeName)
            If ftype Is Nothing Then Throw New VBNetUtility.RDExecException("type + " & ItemListTypeName & " not defined.")
            For Each vlsrc As FMValue In val.m_listValues
                Dim vl As FMValue = FMType.GetEmptyFMValue(ftype, semEnv)
                vl.CopyFrom(vlsrc, fieldFilter, semEnv, resultItem)
                ' A failed item is not added, while items copied before it remain.
                If resultItem.IsFail Then Exit For
                m_listValues.Add(vl)
                UpdateHashTableForItem(vl)
            Next
        End Sub

        ''' <summary>
        ''' Turns a single scalar into a one-item list of this list's item type.
        ''' </summary>
        Friend Sub CopyFromBase(ByVal val As FMValue, ByVal fieldFilter As String, ByVal semEnv As FMSemanticEnv, ByRef resultItem As ResultItem)
            ' The list is cleared first, so an empty or Nothing scalar leaves an empty list.
            Clear()
            ' Empty scalars produce no item at all rather than one empty item.
            If val Is Nothing OrElse val.IsEmpty Then Exit Sub
            Dim ftype As FMType = semEnv.LookupType(ItemListTypeName)
            If ftype Is Nothing Then Throw New VBNetUtility.RDExecException("type + " & ItemListTypeName & " not defined.")
            Dim vl As FMValue = FMType.GetEmptyFMValue(ftype, semEnv)
            vl.CopyFrom(val, fieldFilter, semEnv, resultItem)
            If resultItem.IsFail Then Exit Sub
            m_listValues.Add(vl)
            UpdateHashTableForItem(vl)
        End Sub

        ''' <summary>
        ''' Each field of the source structure becomes one item, in field order, with the field
        ''' names discarded; for example {a=1, b=2} copied into a list of integer gives [1, 2].
        ''' </summary>
        Friend Sub CopyFromStructure(ByVal struct As StructureValue, ByVal semEnv As FMSemanticEnv, ByRef resultItem As ResultItem)
            Clear()
            Dim field As FMValue
            Dim fieldName As String
            Dim ftype As FMType = semEnv.LookupType(ItemListTypeName)
            If ftype Is Nothing Then Throw New VBNetUtility.RDExecException("type + " & ItemListTypeName & " not defined.")
            ' A field that fails to copy stops the loop, leaving the items added before it.
            For Each fieldName In struct.AllFieldNames
                field = struct(fieldName)
                Dim vl As FMValue = FMType.GetEmptyFMValue(ftype, semEnv)
                vl.CopyFrom(field, semEnv, resultItem)
                If resultItem.IsFail Then Exit Sub
                m_listValues.Add(vl)
                UpdateHashTableForItem(vl)
            Next
        End Sub

        ''' <summary>
        ''' Appends and indexes the item without checking it against the declared item type.
        ''' </summary>
        Public Sub Add(ByVal value As FMValue)
            m_listValues.Add(value)
            UpdateHashTableForItem(value)
        End Sub

        ''' <summary>
        ''' Appends the array items in order and indexes each one.
        ''' </summary>
        Public Sub AddRange(ByVal values() As FMValue)
            m_listValues.AddRange(values)
            UpdateHashTableForItem(values)
        End Sub

        Public Sub AddRange(ByVal values As IEnumerable(Of FMValue))
            m_listValues.AddRange(values)
            UpdateHashTableForItem(values)
        End Sub

        ''' <summary>
        ''' Appends the other list's items as shared references, not clones.
        ''' </summary>
        Public Sub AppendList(ByVal lvalue As ListValue)
            m_listValues.AddRange(lvalue.AllValues())
            UpdateHashTableForItem(CType(lvalue.AllValues, IEnumerable(Of FMValue)))
        End Sub

        ''' <summary>
        ''' Inserts and indexes the value that now sits at the given index.
        ''' </summary>
        Public Sub InsertAt(ByVal index As Integer, ByVal value As FMValue)
            m_listValues.Insert(index, value)
            UpdateHashTableForItem(index)
        End Sub

        ''' <summary>
        ''' Inserts the other list's items as shared references and indexes them.
        ''' </summary>
        Public Sub InsertAt(ByVal index As Integer, ByVal lvalue As ListValue)
            m_listValues.InsertRange(index, lvalue.AllValues())
            UpdateHashTableForItem(CType(lvalue.AllValues, IEnumerable(Of FMValue)))
        End Sub

        ''' <summary>
        ''' The item is captured before removal so that its index entry can be found afterwards.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer)
            Dim litem As FMValue = m_listValues(index)
            m_listValues.RemoveAt(index)
            RemoveHashTableForItem(litem)
        End Sub

        ''' <summary>
        ''' Removes the first matching item from the list and its entry from the index.
        ''' </summary>
        Public Sub Remove(ByVal item As FMValue)
            m_listValues.Remove(item)
            RemoveHashTableForItem(item)
        End Sub

        ''' <summary>
        ''' Replaces the items with the source list's items, shared rather than cloned.
        ''' </summary>
        Public Sub [Set](ByVal listvalue As FMValue)
            If listvalue.IsListType = False Then Throw New VBNetUtility.RDExecException("Cannot assign a non list value to a list")
            ' The source items are snapshotted first, so assigning a list value to itself does not
            ' empty its own source when this list is cleared.
            Dim srcItems As New List(Of FMValue)(listvalue.List.AllValues)
            m_listValues.Clear()
            ClearListHashTable()
            m_listValues.AddRange(srcItems)
            UpdateHashTableForItem(CType(srcItems, IEnumerable(Of FMValue)))
        End Sub

        ''' <summary>
        ''' Empties the items, the index entries and the recorded item fields, but keeps the key
        ''' field, so new items are indexed again.
        ''' </summary>
        Public Sub Clear()
            m_listValues.Clear()
            If m_listHashTable IsNot Nothing Then m_listHashTable.Clear()
            m_listItemFields.Clear()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_listValues.Count
            End Get
        End Property

        ''' <summary>
        ''' Reverses the order only; the index is unaffected because keys do not depend on position.
        ''' </summary>
        Public Sub Reverse()
            m_listValues.Reverse()
        End Sub

        ''' <summary>
        ''' Shuffles by repeatedly moving a random remaining item into a new list; the old list
        ''' object ends empty and is replaced, while the index keeps its references.
        ''' </summary>
        Public Sub Randomize()
            Dim rand As New Random(Date.Now.Millisecond)
            Dim tmplist As List(Of FMValue) = m_listValues
            Dim shuffled As New List(Of FMValue)
            Dim ix As Integer
            ' Each pass draws an index in the range 0 to Count - 1 of what remains, so every item
            ' is taken exactly once.
            While tmplist.Count > 0
                ix = rand.Next(0, tmplist.Count)
                shuffled.Add(tmplist(ix))
                tmplist.RemoveAt(ix)
            End While
            m_listValues = shuffled
        End Sub

        ''' <summary>
        ''' Removes later items whose rendered text matches an earlier one ignoring case, keeping
        ''' the first; for example ["A", "a", "b"] becomes ["A", "b"].
        ''' </summary>
        Public Sub Distinct()
            Dim strlist As New List(Of String)
            Dim veclist As New List(Of FMValue)
            Dim vl As FMValue
            Dim svl As String
            Dim ix As Integer
            For ix = 0 To m_listValues.Count - 1
                vl = m_listValues(ix)
                svl = vl.ToString
                ' Duplicates are collected first and removed after the scan, so the loop indexes
                ' are not disturbed.
                If strlist.Contains(svl.ToLowerInvariant) Then
                    ' Remove the fmvalue
                    veclist.Add(vl)
                Else
                    strlist.Add(svl.ToLowerInvariant)
                End If
            Next
            ' Remove also updates the index for each dropped item.
            For Each vl In veclist
                Remove(vl)
            Next
        End Sub

        ''' <summary>
        ''' Deduplicates structure items by the concatenated text of EqFields and optionally merges
        ''' a quantity field into the surviving item.
        ''' </summary>
        Public Sub Distinct(ByVal EqFields() As String, ByVal QtyField As String, ByVal SumExistingQtyMode As Boolean)
            ' With no equality fields and no quantity field this behaves as the plain Distinct.
            If ((EqFields Is Nothing OrElse EqFields.Length = 0) AndAlso QtyField = "") Then
                Distinct()
                Exit Sub
            End If
            ' Requires the first item to be a structure, and the fields are validated against that
            ' first item only.
            If Not Me.IsListOfStructures Then Throw New Exception("ListItem must be of structure type")
            Dim listFields As List(Of String) = New List(Of String)(Me.GetItemStructureFields)
            For Each eqFld As String In EqFields
                If Not listFields.Contains(eqFld) Then Throw New Exception("ListItem elements must contain field: " & eqFld)
            Next
            If (QtyField <> "") Then
                If Not listFields.Contains(QtyField) Then Throw New Exception("ListItem elements must contain field: " & QtyField)
            End If
            Dim QtyFieldProcess As Boolean = (QtyField <> "")
            Dim veclist As New Dictionary(Of String, FMValue)(StringComparer.OrdinalIgnoreCase)
            Dim delist As New List(Of FMValue)
            Dim val As FMValue
            Dim distComp As String
            Dim rowix As Integer
            For rowix = 0 To m_listValues.Count - 1
                val = m_listValues(rowix)
                distComp = ""
                ' The key is the field texts joined without a separator and lowercased, so the
                ' comparison ignores case.
                For Each eqFld As String In EqFields
                    distComp &= val.Structure(eqFld).ToString
                Next
                ' A repeated key marks the item for removal and, when a quantity field is set,
                ' updates the surviving item's quantity.
                If veclist.ContainsKey(distComp.ToLowerInvariant) Then
                    ' Remove the fmvalue and increase QTY - add minimal check
                    delist.Add(val)
                    ' In sum mode the quantities add, for example 2 and 5 give 7; otherwise each
                    ' duplicate adds 1 to the kept item, which starts at 1, so three equal rows
                    ' end with quantity 3.
                    If (QtyFieldProcess) Then
                        Dim oldval As FMValue = veclist(distComp.ToLowerInvariant)
                        Dim oldqty As Double = oldval.Structure(QtyField).Base.GetDbl()
                        Dim newqty As Double = val.Structure(QtyField).Base.GetDbl()
                        Dim totqty As Double
                        ' The total is written back as a double into the first item's quantity
                        ' field.
                        If (SumExistingQtyMode) Then
                            totqty = oldqty + newqty
                        Else
                            totqty = oldqty + 1
                        End If
                        oldval.Structure(QtyField).Base.Set(totqty)
                    End If
                Else
                    ' The first item with each key survives.
                    veclist.Add(distComp.ToLowerInvariant, val)
                    If (QtyFieldProcess AndAlso Not SumExistingQtyMode) Then
                        ' Set qty of 1 since unique
                        val.Structure(QtyField).Base.Set(1.0)
                    End If
                End If
            Next
            ' Removal happens after the scan so that the row indexes stay valid during it.
            For Each val In delist
                Remove(val)
            Next
        End Sub

        ''' <summary>
        ''' Returns the positions of later duplicates by rendered text ignoring case, for example
        ''' ["x", "y", "X"] gives [2].
        ''' </summary>
        Public Function ListDupIndexes() As Integer()
            Dim strlist As New List(Of String)
            Dim veclist As New List(Of Integer)
            Dim vl As FMValue
            Dim svl As String
            Dim ix As Integer
            For ix = 0 To m_listValues.Count - 1
                vl = m_listValues(ix)
                svl = vl.ToString
                If strlist.Contains(svl.ToLowerInvariant) Then
                    ' Add index to list as duplicates
                    veclist.Add(ix)
                Else
                    strlist.Add(svl.ToLowerInvariant)
                End If
            Next
            Return veclist.ToArray()
        End Function

        '** PROPERTY X: HasValue **
        Public ReadOnly Property HasValue() As Boolean
            Get
                ' A list has a value exactly when it has at least one item, whatever those items
                ' contain.
                Return (Not Me.IsEmpty)
            End Get
        End Property

        '** PROPERTY X: IsEmpty **
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                ' Empty means no items; a list of empty items is not empty.
                If (m_listValues.Count = 0) Then Return True
                Return False
            End Get
        End Property

        '** PROPERTY X: IndexOf **
        Public Function IndexOf(ByVal value As FMValue) As Integer
            ' Returns the position of the first item equal to value, or -1.
            Dim lval As FMValue
            ' STRUCTURED LIST (can contain key-field value hash table)
            If (m_listValues.Count > 0) AndAlso value.IsBaseType(TypeRD.E_BASETYPE.T_STRING) Then
                ' When structure items have an active key field and the value is a string, each
                ' item's key field is compared with FMValue.EqualTo in a linear scan; the hash
                ' table is not used.
                lval = m_listValues(0)
                ' Decided by the first item, so a list of structures is assumed to be uniform.
                If (lval.IsStructureType AndAlso m_fieldHashTable <> "") Then
                    For ix As Integer = 0 To m_listValues.Count - 1
                        Dim six As FMValue = m_listValues(ix)
                        If (six.Structure(m_fieldHashTable).EqualTo(value)) Then Return ix
                    Next
                    Return -1
                End If
            End If

            ' Otherwise the search depends on the value's subtype.
            Select Case value.SubType
                Case E_SUBTYPE.SUBT_BASE
                    For ix As Integer = 0 To m_listValues.Count - 1
                        lval = m_listValues(ix)
                        ' The search gives up at the first item that is not a base value,
                        ' returning -1 even if a later item would match.
                        If (lval.SubType <> E_SUBTYPE.SUBT_BASE) Then Return -1
                        If (lval.Base.EqualTo(value.Base)) Then Return ix
                    Next
                    Return -1
                ' Structures compare through FMValue.EqualTo, which matches on every field of the
                ' item.
                Case E_SUBTYPE.SUBT_STRUCTURE
                    For ix As Integer = 0 To m_listValues.Count - 1
                        lval = m_listValues(ix)
                        If (lval.SubType <> E_SUBTYPE.SUBT_STRUCTURE) Then Return -1
                        If (lval.EqualTo(value)) Then Return ix
                    Next
                    Return -1
                ' Lists of lists are never searched and always return -1.
                Case E_SUBTYPE.SUBT_LIST
                    ' List of list cannot be searched
                    Return -1
                ' Any other subtype returns -1.
                Case Else
                    ' E_SUBTYPE.SUBT_NULL (untyped NOTHING)
                    If (value.SubType <> E_SUBTYPE.SUBT_BASE) Then Return -1
                    Dim ix As Integer
                    For ix = 0 To m_listValues.Count - 1
                        lval = m_listValues(ix)
                        If (lval.SubType <> E_SUBTYPE.SUBT_BASE) Then Return -1
                        If (lval.Base.EqualTo(value.Base)) Then Return ix
                    Next
                    Return -1

            End Select
        End Function

        '** FUNCTION IF Contains **
        Public Function Contains(ByVal value As FMValue) As Boolean
            ' A plain membership test built on IndexOf.
            Return (Me.IndexOf(value) <> -1)
        End Function

        '** FUNCTION IF Equal to a list value **
        Public Function EqualTo(ByVal value As FMValue) As Boolean
            ' Membership rather than list equality: True when any item equals the value.
            Return FindValueByContent(value) IsNot Nothing
        End Function

        ''' <summary>
        ''' Looks an item up by its whole text, switching the index to "#T" first; this replaces any
        ''' key-field index that was active.
        ''' </summary>
        Public Function FindValueByContentHash(ByVal value As FMValue) As FMValue
            ' The index is rebuilt only when "#T" is not already the key.
            If m_fieldHashTable <> "#T" Then SafeSetupHashTableForField("#T")
            Dim skey As String = value.ToString
            If m_listHashTable.ContainsKey(skey) Then
                ' Duplicates return the first indexed item under the key.
                Return Me(skey)
            End If
            Return Nothing
        End Function

        '** FUNCTION IF Equal to a list value **
        Public Function FindValueByContent(ByVal value As FMValue) As FMValue
            ' Linear scan returning the first item for which FMValue.EqualTo is True.
            For Each vlis As FMValue In m_listValues
                If vlis.EqualTo(value) Then Return vlis
            Next
            Return Nothing
        End Function

        '** FUNCTION IF Equal to a list value **
        Public Function FindValueByContent(ByVal value As FMValue, ByVal EqFields() As String) As FMValue

            ' Without equality fields the whole value is compared.
            If EqFields Is Nothing OrElse EqFields.Length = 0 Then
                Return Me.FindValueByContent(value)
            End If
            ' "#T" as the first field switches to the whole-text hash lookup.
            If EqFields(0) = "#T" Then
                Return Me.FindValueByContentHash(value)
            End If
            ' The value must be a structure holding every equality field, otherwise
            ' RDExecException is thrown.
            If value.IsStructureType = False Then Throw New VBNetUtility.RDExecException("Value should be a structure")
            For Each eqFld As String In EqFields
                If value.Structure.Contains(eqFld) = False Then Throw New VBNetUtility.RDExecException("Value should contain equality field: " & eqFld)
            Next
            ' Every item must be a structure with all equality fields, or RDExecException is
            ' thrown.
            For Each vlis As FMValue In m_listValues
                If (vlis.IsStructureType = False) Then Throw New VBNetUtility.RDExecException("Equality Fields are allowed only for list of structures")
                For Each eqFld As String In EqFields
                    If vlis.Structure.Contains(eqFld) = False Then Throw New VBNetUtility.RDExecException("List items should contain equality field: " & eqFld)
                    ' The first mismatching field skips to the next item.
                    If vlis.Structure(eqFld).EqualTo(value.Structure(eqFld)) = False Then GoTo nextVal
                Next
                ' Reached only when every equality field matched.
                Return vlis
nextVal:
            Next
            Return Nothing
        End Function

        '** FUNCTION PUBLIC read **
        Public ReadOnly Property AllValues() As List(Of FMValue)
            Get
                ' The live internal list: changes made through it bypass the index.
                Return m_listValues
            End Get
        End Property

        '** FUNCTION PUBLIC readonly **
        Public ReadOnly Property ToStringArray() As String()
            Get
                Dim listval As New List(Of String)
                For Each ld As FMValue In Me.AllValues
                    listval.Add(ld.ToString)
                Next
                Return listval.ToArray
            End Get
        End Property

        '** FUNCTION PUBLIC **
        Public Function ToListOfStringDictionary() As List(Of Dictionary(Of String, String))
            ' Each item must be a structure, since its Structure is read directly.
            Dim lsd As New List(Of Dictionary(Of String, String))
            For Each ld As FMValue In Me.AllValues
                lsd.Add(ld.Structure.ToStringDictionary)
            Next
            Return lsd
        End Function

        '** FUNCTION PUBLIC **
        Public Function ToStringTable() As String()()
            ' Base items give one-cell rows, list items give one cell per element, and structure
            ' items give their inline field values; other subtypes give an empty row.
            Dim tbl As New List(Of String())
            For Each ld As FMValue In Me.AllValues
                Dim row As String() = New String() {}
                Select Case ld.SubType
                    Case E_SUBTYPE.SUBT_BASE
                        row = New String() {ld.ToString}
                    Case E_SUBTYPE.SUBT_LIST
                        row = ld.List.ToStringArray()
                    Case E_SUBTYPE.SUBT_STRUCTURE
                        row = ld.Structure.ValuesAsStringArray(True)
                End Select
                tbl.Add(row)
            Next
            Return tbl.ToArray
        End Function

        '** FUNCTION PUBLIC readonly ** 
        Public ReadOnly Property ItemListTypeName() As String
            Get
                ' Returned as stored; tests elsewhere lowercase it when they need to ignore case.
                Return m_listItemTypeName
            End Get
        End Property
        ''' <summary>
        ''' Friend so that InitList can retype a list it adopts.
        ''' </summary>
        Friend Sub SetItemListTypeName(ByVal typeName As String)
            m_listItemTypeName = typeName
        End Sub

        '** PROPERTY X: 
        Default Public ReadOnly Property Item(ByVal i As Integer) As FMValue
            Get
                ' Indexes outside 0 to Count - 1 throw with a message naming the index.
                If (i >= m_listValues.Count OrElse i < 0) Then
                    Throw New Exception("list out of bound while reading element " & i.ToString)
                Else
                    Return m_listValues(i)
                End If
            End Get
        End Property

        '** PROPERTY X: 
        Default Public ReadOnly Property Item(ByVal key As String) As FMValue
            Get
                ' Check for the filter condition
                '
                If key.Contains("=") Then
                    ' A "field=value" key is split at the first "=", so "code='A1'" gives field
                    ' "code" and, after RemoveQuote, value A1.
                    Dim fn As String = key.Split("=".ToCharArray, 2)(0)
                    Dim fv As String = key.Split("=".ToCharArray, 2)(1)
                    ' Key queries need structure items that contain the field, judged from the
                    ' first item.
                    If Not Me.IsListOfStructures Then
                        Throw New Exception("index query like [field=value] can be applied only to list of structures.")
                    End If
                    If Not Me.ItemHasField(fn) Then
                        Throw New Exception("index query [" & key & "] unknown field: " & fn)
                    End If
                    ' Makes the queried field the key field, rebuilding the index if it used
                    ' another one.
                    SafeSetupHashTableForField(fn)
                    fv = StringsUtil.RemoveQuote(fv)
                    ' A value that is not in the index throws with the query text.
                    If Me.HasHashTable Then
                        If Not m_listHashTable.Contains(fv) Then
                            Throw New Exception("index query [ " & key & "] value not found: " & fv)
                        End If
                    End If
                    ' The value then serves as the key for the ordinary lookup below.
                    key = fv
                End If

                ' Start initial validation.
                ' =========================
                If Not HasHashTable Then Throw New Exception("key index cannot be used for list without any (KEYFIELD=name) defined.")
                ' Duplicates return the first item under the key.
                If m_listHashTable.Contains(key) Then
                    Dim iv As Object = m_listHashTable(key)
                    If (TypeOf (iv) Is FMValue) Then
                        Return CType(iv, FMValue)
                    Else
                        Dim lv As List(Of FMValue) = CType(iv, List(Of FMValue))
                        Return lv(0)
                    End If
                Else
                    ' A missing key returns a new placeholder that is not added to the list: a
                    ' structure with the first item's field names and Nothing values, an empty
                    ' list, or a structure without fields.
                    If Me.IsListOfStructures Then
                        Return FMValue.EmptyStructureValue(Me.ItemListTypeName, m_listValues(0).Structure.FieldNameArray)
                    ElseIf Me.IsListOfLists() Then
                        Return FMValue.EmptyListValue(Me.ItemListTypeName & "[]", Me.ItemListTypeName)
                    Else
                        Return FMValue.EmptyStructureValue(Me.ItemListTypeName, New String() {})
                    End If
                End If
            End Get
        End Property

        '** PROPERTY X: 
        Public ReadOnly Property ItemAtIndex(ByVal i As Integer) As FMValue
            Get
                ' No custom bounds check; an invalid index throws ArgumentOutOfRangeException from
                ' the list.
                Return m_listValues(i)
            End Get
        End Property

        '** PROPERTY X: 
        Public ReadOnly Property ItemIndexByKey(ByVal key As String) As Integer
            Get
                ' Returns the position of the first item under the key, or -1 when the key is
                ' missing.
                If Not HasHashTable Then Throw New Exception("key index cannot be used for list without any (KEYFIELD=name) defined.")
                If m_listHashTable.Contains(key) Then
                    Dim iv As Object = m_listHashTable(key)
                    If (TypeOf (iv) Is FMValue) Then
                        Return m_listValues.IndexOf(CType(iv, FMValue))
                    Else
                        Return m_listValues.IndexOf(CType(iv, List(Of FMValue))(0))
                    End If
                Else
                    Return -1
                End If
            End Get
        End Property

        '** SUB X: 
        Public Sub SetItem(ByVal i As Integer, ByVal val As FMValue)
            ' Indexes outside 0 to Count - 1 throw with a message naming the index.
            If (i >= m_listValues.Count Or i < 0) Then
                Throw New Exception("list out of bound while writing element " & i.ToString)
            Else
                ' The old item's index entry is removed before it is overwritten, then the new
                ' item is indexed.
                RemoveHashTableForItem(m_listValues(i))
                m_listValues(i) = val
                UpdateHashTableForItem(val)
            End If
        End Sub

        '** FUNCTION X: 
        Public Function IsListOfStructures() As Boolean
            ' The first item, unwrapped from a variant, decides; an empty list returns False.
            If Me.Count = 0 Then Return False
            Dim lv As FMValue = Me.Item(0)
            ' UnwrapVariant already returns an FMValue, so the cast only restates its type.
            Return CType(lv.UnwrapVariant(), FMValue).IsStructureType
        End Function

        Public Function IsListOfLists() As Boolean
            If Me.Count = 0 Then Return False
            Dim lv As FMValue = Me.Item(0)
            Return CType(lv.UnwrapVariant(), FMValue).IsListType
        End Function

        Public Function IsListOfBases() As Boolean
            If Me.Count = 0 Then Return False
            Dim lv As FMValue = Me.Item(0)
            Return CType(lv.UnwrapVariant(), FMValue).IsBaseType
        End Function

        '** FUNCTION X: 
        Public Function IsListOfBaseTypes() As Boolean
            ' Decided by the declared item type name, which must be one of date, string, integer,
            ' double or boolean in exactly that lowercase form.
            If m_listItemTypeName = "date" Then Return True
            If m_listItemTypeName <> "string" AndAlso m_listItemTypeName <> "integer" AndAlso m_listItemTypeName <> "double" AndAlso m_listItemTypeName <> "boolean" Then Return False
            Return True
        End Function

        '** FUNCTION X: 
        Public Function GetItemStructureFields() As String()
            ' Field names of the first item, or an empty array when the list is empty or that item
            ' is not a structure.
            If Me.Count = 0 Then Return New String() {}
            Dim lv As FMValue = Me.Item(0)
            If lv.IsStructureType = False Then Return New String() {}
            Return lv.Structure.FieldNameArray
        End Function

        '** FUNCTION X: 
        Public Function ItemHasField(ByVal field As String) As Boolean
            ' Checks the first item only, ignoring the case of the field name.
            If Me.Count = 0 Then Return False
            Dim lv As FMValue = Me.Item(0)
            If lv.IsStructureType = False Then Return False
            Return lv.Structure.Contains(field)
        End Function

        '**************************************************************************
        ' X.1 EQUALTO
        '
        '**************************************************************************
        Public Function EqualTo(ByVal b As ListValue) As Boolean
            ' Lists are equal when they have the same count, the same item type name and matching
            ' item texts position by position.
            Dim lv1 As FMValue = Nothing
            Dim lv2 As FMValue = Nothing
            Try
                ' Counts are checked before types, so two empty lists are equal even when their
                ' item types differ.
                If (m_listValues.Count <> b.Count) Then Return False
                If (m_listValues.Count = 0) Then Return True
                ' Item type names are compared exactly, including letter case.
                If (Me.ItemListTypeName <> b.ItemListTypeName) Then Return False
                For ix As Integer = 0 To m_listValues.Count - 1
                    lv1 = Me.Item(ix)
                    lv2 = b.Item(ix)
                    ' Items compare by rendered text, so integer 5 matches string "5" within lists
                    ' of the same type.
                    If lv1.ToString <> lv2.ToString Then Return False
                Next
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        Public Function GetIntegerArray() As Integer()
            ' Each item must be a base value; empty items read as 0.
            Dim ls As New List(Of Integer)
            For Each val As FMValue In Me.AllValues
                ls.Add(val.Base.GetInt)
            Next
            Return ls.ToArray
        End Function

        Public Function GetDoubleArray() As Double()
            Dim ls As New List(Of Double)
            For Each val As FMValue In Me.AllValues
                ls.Add(val.Base.GetDbl)
            Next
            Return ls.ToArray
        End Function

        ''' <summary>
        ''' Works for any item subtype, since it uses each item's ToString.
        ''' </summary>
        Public Function GetStringArray() As String()
            Dim ls As New List(Of String)
            For Each val As FMValue In Me.AllValues
                ls.Add(val.ToString)
            Next
            Return ls.ToArray
        End Function

        Public Function GetBooleanArray() As Boolean()
            Dim ls As New List(Of Boolean)
            For Each val As FMValue In Me.AllValues
                ls.Add(val.Base.GetBool)
            Next
            Return ls.ToArray
        End Function

        ''' <summary>
        ''' Each item must be a list of numbers, giving one row per item.
        ''' </summary>
        Public Function GetDoubleMatrix() As Double()()
            Dim ls As New List(Of Double())
            For Each val As FMValue In Me.AllValues
                ls.Add(val.List.GetDoubleArray)
            Next
            Return ls.ToArray
        End Function

        Public Sub SetStringArray(ByVal values As String())
            ' Sets the item type before Clear, which keeps it; Add indexes each new item.
            m_listItemTypeName = "string"
            ' Clear keeps the key field, so each added item is indexed again if an index is
            ' active.
            Me.Clear()
            For Each val As String In values
                Me.Add(FMValue.NewString(val))
            Next
        End Sub

        Public Sub SetIntegerArray(ByVal values As Integer())
            m_listItemTypeName = "integer"
            Me.Clear()
            For Each val As Integer In values
                Me.Add(FMValue.NewInteger(val))
            Next
        End Sub

        Public Sub SetDoubleArray(ByVal values As Double())
            m_listItemTypeName = "double"
            Me.Clear()
            For Each val As Double In values
                Me.Add(FMValue.NewDouble(val))
            Next
        End Sub

        Public Sub SetVectorArray(ByVal values As List(Of Double()))
            ' Each row becomes a new list of type "double[]" holding doubles.
            m_listItemTypeName = "double[]"
            Me.Clear()
            For Each val As Double() In values
                Dim fm As FMValue = FMValue.EmptyListValue("double[]", "double")
                fm.List.SetDoubleArray(val.ToArray())
                Me.Add(fm)
            Next
        End Sub

        Public Sub SetTableArray(ByVal values As List(Of String()))
            ' Each row becomes a new list of type "string[]" holding strings.
            m_listItemTypeName = "string[]"
            Me.Clear()
            For Each val As String() In values
                Dim fm As FMValue = FMValue.EmptyListValue("string[]", "string")
                fm.List.SetStringArray(val.ToArray())
                Me.Add(fm)
            Next
        End Sub


    End Class ' ListBase

    '**************************************************************************
    '
    ' SECTION ** 3 FMVALUE: <Class Constructors>
    '**************************************************************************

    '**************************************************************************
    '
    ' SECT#321: <Value Constructors for base type values>
    '
    '**************************************************************************
    Public Shared Function NewDate(ByVal typeName As String, ByVal oValue As Date) As FMValue
        ' Date.MinValue becomes an empty date rather than a stored value.
        Try
            Dim v As New FMValue
            v.InitBase(typeName, oValue, TypeRD.E_BASETYPE.T_DATE, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' The type name is left empty, so InitBase uses the predefined name for dates.
    ''' </summary>
    Public Shared Function NewDate(ByVal Value As Date) As FMValue
        Try
            Dim v As New FMValue
            v.InitBase("", Value, TypeRD.E_BASETYPE.T_DATE, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Function

    Public Shared Function NewString(ByVal typeName As String, ByVal oValue As String) As FMValue
        ' Nothing becomes an empty string value through InitBase's Clear.
        Try
            Dim v As New FMValue
            v.InitBase(typeName, oValue, TypeRD.E_BASETYPE.T_STRING, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Shared Function NewString(ByVal Value As String) As FMValue
        ' Uses the direct initializer, which stores the type name "string".
        Try
            Dim v As New FMValue
            v.InitAsString(Value)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "Size: " & Value.Length)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A named double value converted through InitBase.
    ''' </summary>
    Public Shared Function NewDouble(ByVal typeName As String, ByVal oValue As Double) As FMValue
        Try
            Dim v As New FMValue
            v.InitBase(typeName, oValue, TypeRD.E_BASETYPE.T_DOUBLE, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the direct initializer, which stores the type name "double".
    ''' </summary>
    Public Shared Function NewDouble(ByVal Value As Double) As FMValue
        Try
            Dim v As New FMValue
            v.InitAsDouble(Value)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A named integer value converted through InitBase.
    ''' </summary>
    Public Shared Function NewInteger(ByVal typeName As String, ByVal oValue As Integer) As FMValue
        Try
            Dim v As New FMValue
            v.InitBase(typeName, oValue, TypeRD.E_BASETYPE.T_INTEGER, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the direct initializer, which stores the type name "integer".
    ''' </summary>
    Public Shared Function NewInteger(ByVal Value As Integer) As FMValue
        Try
            Dim v As New FMValue
            v.InitAsInteger(Value)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Shared Function NewBoolean(ByVal typeName As String, ByVal oValue As E_THREESTATE_VALUE) As FMValue
        Try
            ' TS_TRUE and TS_FALSE produce plain "boolean" values that ignore typeName; TS_UNDEF
            ' produces an empty boolean carrying the type name, and any other enum value returns
            ' Nothing.
            Select Case oValue
                Case E_THREESTATE_VALUE.TS_TRUE
                    Return FMValue.NewBoolean(True)
                Case E_THREESTATE_VALUE.TS_FALSE
                    Return FMValue.NewBoolean(False)
                ' Passing Nothing to InitBase is what leaves the boolean empty.
                Case E_THREESTATE_VALUE.TS_UNDEF
                    Dim v As New FMValue
                    v.InitBase(typeName, Nothing, TypeRD.E_BASETYPE.T_BOOLEAN, False)
                    Return v
            End Select
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Delegates with an empty type name.
    ''' </summary>
    Public Shared Function NewBoolean(ByVal Value As E_THREESTATE_VALUE) As FMValue
        Return FMValue.NewBoolean("", Value)
    End Function

    ''' <summary>
    ''' A named boolean value converted through InitBase.
    ''' </summary>
    Public Shared Function NewBoolean(ByVal typeName As String, ByVal oValue As Boolean) As FMValue
        Try
            Dim v As New FMValue
            v.InitBase(typeName, oValue, TypeRD.E_BASETYPE.T_BOOLEAN, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the direct initializer, which stores the type name "boolean".
    ''' </summary>
    Public Shared Function NewBoolean(ByVal Value As Boolean) As FMValue
        Try
            Dim v As New FMValue
            v.InitAsBoolean(Value)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A nullable boolean without a value becomes an empty boolean.
    ''' </summary>
    Public Shared Function NewBoolean(ByVal Value As Boolean?) As FMValue
        Try
            Dim v As New FMValue
            v.InitAsBoolean(Value)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The FMValue is kept as the payload, not copied.
    ''' </summary>
    Public Shared Function NewVariant(ByVal typeName As String, ByVal oValue As FMValue) As FMValue
        Try
            Dim v As New FMValue
            v.InitBase(typeName, oValue, TypeRD.E_BASETYPE.T_VARIANT, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Variant with the predefined type name.
    ''' </summary>
    Public Shared Function NewVariant(ByVal Value As FMValue) As FMValue
        Try
            Dim v As New FMValue
            v.InitBase("", Value, TypeRD.E_BASETYPE.T_VARIANT, False)
            Return v
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Shared Function NewBaseValueFromNamedType(ByVal NamedType As String, ByVal Value As Object) As FMValue
        ' Maps the type name to a base type through its enum description and converts with the
        ' invariant culture; any failure, such as an unknown name or unparsable text, returns a
        ' plain string value made from CSafeStr of the input.
        Try
            Dim v As New FMValue
            Dim type As TypeRD.E_BASETYPE = TypeRD.E_BASETYPE.T_STRING
            ' Replaces the string default set just above.
            type = CType(EnumUtility.GetEnumFromDescription(GetType(TypeRD.E_BASETYPE), NamedType), TypeRD.E_BASETYPE)
            ' The given name is kept as the value's type name.
            v.InitBase(NamedType, Value, type, True)
            Return v
        Catch ex As Exception
        End Try
        ' Fall back as string value with unknown type
        Return FMValue.NewString(CSafeStr(Value))
    End Function

    '**************************************************************************
    ' FUNCTION X: EmptyValue
    '
    '   - Create empty value of the specific basetype.
    '   - DO NOT use this function for LIST or STRUCTS. In this case is possible to initialize
    '     with (MAX) reserved records or fields to reduce reallocation.
    '     To create an EMPTY LIST, use EmptyListValue method.
    '
    '**************************************************************************
    Public Shared Function EmptyBaseValue(ByVal baseType As TypeRD.E_BASETYPE) As FMValue
        ' Carries the predefined type name and no value, so reads return the type's default.
        Dim fv As New FMValue
        fv.InitBase("", Nothing, baseType, False)
        Return fv
    End Function

    '**************************************************************************
    ' FUNCTION X:
    '
    '**************************************************************************
    Public Shared Function EmptyString() As FMValue
        ' An empty string value, not one holding "".
        Return NewString(Nothing)
    End Function

    '**************************************************************************
    ' SUB X: NewListValue
    '
    '**************************************************************************
    Public Shared Function NewListValue(ByVal typeName As String, ByVal listItemTypeName As String, ByVal values As List(Of FMValue)) As FMValue
        ' Creates a list holding the given values as shared references.
        Try
            Dim lst As New FMValue
            ' An empty item type name is taken from the first value's TypeName.
            If listItemTypeName = "" AndAlso values.Count > 0 Then listItemTypeName = values(0).TypeName
            ' A non-empty input preallocates exactly its count.
            If (values.Count > 0) Then
                lst.InitList(typeName, listItemTypeName, values.Count)
            Else
                lst.InitList(typeName, listItemTypeName)
            End If
            ' Items are added through List.Add, so an active index would be updated.
            For Each itv As FMValue In values
                lst.List.Add(itv)
            Next
            Return lst
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    '**************************************************************************
    ' SUB X: EmptyListValue
    '
    '**************************************************************************
    Public Shared Function EmptyListValue(ByVal typeName As String, ByVal listItemTypeName As String) As FMValue
        ' Empty list with the default capacity.
        Dim lst As New FMValue
        lst.InitList(typeName, listItemTypeName)
        Return lst
    End Function

    '**************************************************************************
    ' SUB X: EmptyListValue
    '
    '**************************************************************************
    Public Shared Function EmptyListValue(ByVal typeName As String, ByVal listItemTypeName As String, ByVal capacity As Integer) As FMValue
        ' Empty list preallocated to capacity.
        Dim lst As New FMValue
        lst.InitList(typeName, listItemTypeName, capacity)
        Return lst
    End Function

    '**************************************************************************
    ' SUB X: EmptyStructureValue
    '
    '**************************************************************************
    ''' <summary>
    ''' A structure of the given type without fields; fields are added with Structure.AddField.
    ''' </summary>
    Public Shared Function EmptyStructureValue(ByVal typeName As String) As FMValue
        ' A structure without fields.
        Dim valstruct As New FMValue
        valstruct.InitStructure(typeName)
        Return valstruct
    End Function

    ''' <summary>
    ''' Creates the named fields with Nothing values, to be filled through Structure.AddField.
    ''' </summary>
    Public Shared Function EmptyStructureValue(ByVal typeName As String, ByVal fieldsName() As String) As FMValue
        Dim valstruct As FMValue
        Dim fValues As FMValue()
        Try
100:            valstruct = New FMValue
            ' ReDim with Length gives one more slot than there are names; InitStructure loops over
            ' the names, so the extra slot is unused.
            ReDim fValues(fieldsName.Length)
            valstruct.InitStructure(typeName, fieldsName, fValues)
            Return valstruct
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    '**************************************************************************
    ' SUB X: EmptyStructureValue
    '
    '**************************************************************************
    Public Shared Function EmptyStructureValue(ByVal typeName As String, ByVal fieldsName As List(Of String)) As FMValue
        ' List version of the overload above; every field starts as Nothing.
        Dim valstruct As FMValue
        Dim fldsv As FMValue()
        Try
100:            valstruct = New FMValue
            ' The array is again one element longer than the name list.
            ReDim fldsv(fieldsName.Count)
            valstruct.InitStructure(typeName, fieldsName, New List(Of FMValue)(fldsv))
            Return valstruct
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    '**************************************************************************
    ' SUB X: NewStructure
    '
    '**************************************************************************
    Public Shared Function NewStructure(ByVal typeName As String, ByVal fieldsName() As String, ByVal fieldsType() As String, ByVal fieldsValue() As Object) As FMValue
        ' Builds a structure whose fields are converted from objects using named base types.
        Dim valstruct As FMValue
        Dim fValues As FMValue()
        Try
100:            valstruct = New FMValue
            ReDim fValues(fieldsName.Length)
            valstruct.InitStructure(typeName)
            For ix As Integer = 0 To fieldsName.Length - 1
                Dim fldName As String = fieldsName(ix)
                Dim fldType As String = fieldsType(ix)
                ' Fields beyond the end of fieldsValue are not added at all.
                If ix >= fieldsValue.Length Then Continue For
                ' Each value is converted by its declared type name, falling back to a string when
                ' conversion fails.
                Dim nfld As FMValue = NewBaseValueFromNamedType(fldType, fieldsValue(ix))
                valstruct.Structure.AddField(fldName, nfld)
            Next
            Return valstruct
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Converts with values filled in.
    ''' </summary>
    Public Shared Function FromDotNetObject(ByVal obj As Object) As FMValue
        Return FromDotNetObject(obj, False)
    End Function

    ''' <summary>
    ''' Create a FMValue type from a dotnet object value
    ''' </summary>
    ''' <param name="obj">Object to be converted to FMvalue</param>
    ''' <param name="EmptyValues">Retrieve empty values or the structure</param>
    ''' <pre>
    ''' Base types such as string, double, integer, date and boolean still
    ''' </pre>
    ''' <remarks></remarks>
    Public Shared Function FromDotNetObject(ByVal obj As Object, ByVal EmptyValues As Boolean) As FMValue
        ' Converts .NET scalars, arrays, generic lists and classes with public fields into
        ' FMValues; with EmptyValues set, scalars become empty values of the matching base type.
        Try
            ' Nothing and DBNull give Nothing rather than an empty FMValue.
            If obj Is Nothing OrElse obj Is DBNull.Value Then Return Nothing
            Dim vtype As Type = obj.GetType
            ' Enums report their underlying TypeCode here, so they become integers.
            Select Case Type.GetTypeCode(vtype)
                Case TypeCode.Char, TypeCode.String
                    If (EmptyValues) Then Return FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_STRING)
                    Return FMValue.NewString(CType(obj, String))
                ' Double and Decimal become doubles.
                Case TypeCode.Double, TypeCode.Decimal
                    If (EmptyValues) Then Return FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_DOUBLE)
                    Return FMValue.NewDouble(CType(obj, Double))
                Case TypeCode.Single
                    If (EmptyValues) Then Return FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_DOUBLE)
                    ' A Single is converted through Decimal and rounded to 8 decimal places before
                    ' it becomes a double.
                    Return FMValue.NewDouble(Math.Round(CDec(obj), 8))
                ' Every integer width becomes an Integer; values outside the Int32 range throw
                ' OverflowException, which goes to ErrHandlerRaise.
                Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                    If (EmptyValues) Then Return FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_INTEGER)
                    Return FMValue.NewInteger(CType(obj, Integer))
                Case TypeCode.Boolean
                    If (EmptyValues) Then Return FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_BOOLEAN)
                    Return FMValue.NewBoolean(CType(obj, Boolean))
                Case TypeCode.DateTime
                    If (EmptyValues) Then Return FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.T_DATE)
                    Return FMValue.NewDate(CType(obj, Date))
                ' Returns an FMValue with no subtype payload.
                Case TypeCode.Empty
                    Return New FMValue()
                Case Else
                    ' TYPE NOT MANAGED DIRECTLY: handled below as array, object or string
                    '
            End Select

            ' 1) ARRAY
            ' ========
            If vtype.IsArray Then
                ' An array becomes a list named after the array type, for example Int32[] with
                ' item type Int32.
                Dim pname As String = ""
                Dim iname As String = ""
                Dim pcnt As Integer = 0
                Dim elem As Type = vtype.GetElementType
                ' An array of generic lists is named by the list's element type, for example
                ' String[][] with item type String[].
                If elem.FullName.StartsWith("System.Collections.Generic.List") Then
                    Dim elist As Type = elem.GetGenericArguments(0)
                    pname = elist.Name & "[][]"
                    iname = elist.Name & "[]"
                Else
                    ' Item type names keep .NET spelling; ListAsString lowercases them, so
                    ' String[] renders as a quoted LIST.
                    pname = vtype.Name
                    iname = vtype.GetElementType.Name
                End If
                Dim uarr As Array = CType(obj, Array)
                pcnt = uarr.Length
                Dim vouter As FMValue = EmptyListValue(pname, iname)
                If EmptyValues = False Then
                    ' Items are converted recursively with values filled in.
                    For Each itobj As Object In uarr
                        vouter.List.Add(FromDotNetObject(itobj))
                    Next
                End If
                ' An empty array of a class type records the element's public field names and type
                ' names as the list's item field info.
                If uarr.Length = 0 Then
                    If vtype.GetElementType.IsClass = True Then
                        ' Specifing properties of list
                        Dim listFields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        Dim flist As Reflection.FieldInfo() = vtype.GetElementType().GetFields()
                        For Each fi As Reflection.FieldInfo In flist
                            listFields.Add(fi.Name, fi.FieldType.Name)
                        Next
                        vouter.List.SetListItemFields(listFields)
                    End If
                End If
                Return vouter
            End If

            ' 2) OBJECT
            ' =========
            If vtype.IsClass Then

                ' 2.1) LIST
                '
                If vtype.FullName.StartsWith("System.Collections.Generic.List") Then
                    ' A generic List is converted through its ToArray method and then handled as
                    ' an array; the single-argument call fills the items even when EmptyValues is
                    ' True.
                    Dim uarr1 As Array = CType(vtype.InvokeMember("ToArray", Reflection.BindingFlags.InvokeMethod, Nothing, obj, New Object() {}), Array)
                    Return FromDotNetObject(uarr1)
                End If

                ' 2.2) STRUCTURE
                '
                Dim pname1 As String = ""
                ' Other classes become structures built from their public fields only; properties
                ' are not read.
                Dim fields() As String = New String() {}
                pname1 = vtype.Name
                Dim fnames As New List(Of String)
                Dim field As Reflection.FieldInfo
                ' Fields are listed in the order reflection returns them.
                For Each field In vtype.GetFields
                    fnames.Add(field.Name)
                Next
                fields = fnames.ToArray()
                ' Creates the fields first with Nothing values, and AddField then replaces each
                ' value.
                Dim vstr As FMValue = EmptyStructureValue(pname1, fields)
                For Each fname As String In fnames
                    Dim fval As Object = Nothing
                    fval = vtype.InvokeMember(fname, Reflection.BindingFlags.GetField, Nothing, obj, New Object() {})
                    vstr.Structure.AddField(fname, FromDotNetObject(fval, EmptyValues))
                Next
                Return vstr
            End If

            ' Value types that are not handled above become their ToString text.
            Try
                Return FMValue.NewString(obj.ToString())
            Catch
            End Try
            ' Reached only when ToString itself throws.
            Throw New VBNetUtility.RDExecException("Cannot convert to FMValue the DotNet type [" & vtype.FullName & "]")
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Create an Dot Net Object from a FMValue tyep
    ''' </summary>
    ''' <param name="val"></param>
    ''' <param name="objType"></param>
    ''' <returns></returns>
    ''' <pre>
    ''' Create only CLASS type (like structure or list) by identifying System.Collections.Generic.List
    ''' too.
    ''' </pre>
    ''' <remarks></remarks>
    Public Shared Function ToDotNetObject(ByVal val As FMValue, ByVal objType As System.Type) As Object
        ' Converts an FMValue into a .NET object of objType: structures fill a new instance's
        ' members, lists fill a generic List or an array, and base values return their raw stored
        ' object.
        Dim objTarget As Object
        Dim fieldName As String = ""
        Dim valueTypeName As String = ""
        Dim fieldTypeName As String = ""
        Try
            ' Structures need a class type with a parameterless constructor.
            If val.IsStructureType Then
                If objType Is Nothing Then Throw New Exception("ToDotNetObject: ObjectType is mandatory for structured types")
                objTarget = Activator.CreateInstance(objType)
                If (objTarget Is Nothing) Then Throw New Exception("ToDotNetObject: cannot create objTarget from type " & objType.Name)
                If (Not objType.IsClass) Then Throw New Exception("ToDotNetObject: Cannot marshall structure to non-class object")
                For Each fieldName In val.Structure.AllFieldNames
                    Dim fldVal As Object = Nothing
                    Dim ptInfo As Reflection.PropertyInfo = Nothing
                    ' Public instance fields are matched first by the structure's field names;
                    ' properties are tried only when no field matches, and names matching neither
                    ' are skipped.
                    Dim fdInfo As Reflection.FieldInfo = objType.GetField(fieldName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                    If fdInfo IsNot Nothing Then
                        fieldTypeName = fdInfo.FieldType.Name
                        Dim fdv As FMValue = val.Structure(fieldName)
                        valueTypeName = fdv.TypeName
                        fldVal = ToDotNetObject(fdv, fdInfo.FieldType)
                        ' A string field receives CSafeStr of a converted value that is not
                        ' already a String.
                        If fdInfo.FieldType Is GetType(String) AndAlso fldVal.GetType IsNot GetType(String) Then fldVal = CSafeStr(fldVal)
                        objType.InvokeMember(fieldName, Reflection.BindingFlags.SetField, Nothing, objTarget, New Object() {fldVal})
                    Else
                        ' Properties receive the converted value without the string fallback used
                        ' for fields.
                        ptInfo = objType.GetProperty(fieldName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                        If ptInfo IsNot Nothing Then
                            fieldTypeName = ptInfo.PropertyType.Name
                            Dim fdv As FMValue = val.Structure(fieldName)
                            valueTypeName = fdv.TypeName
                            fldVal = ToDotNetObject(fdv, ptInfo.PropertyType)
                            objType.InvokeMember(fieldName, Reflection.BindingFlags.SetProperty, Nothing, objTarget, New Object() {fldVal})
                        Else
                            ' No member
                        End If
                    End If
                Next
                Return objTarget
            End If
        Catch ex As Exception
            ' Any failure is rethrown with the type name, field name and both type names for
            ' context.
            Dim vtype As String = val.TypeNameAsString
            Throw New Exception("Cannot convert structure field " & vtype & "." & fieldName & " from " & valueTypeName & " to " & fieldTypeName, ex)
        End Try

        ' Lists can fill a generic List(Of T) through reflection or an array of the element type;
        ' any other target type throws.
        If val.IsListType Then
            If objType Is Nothing Then Throw New Exception("ToDotNetObject: ObjectType is mandatory for list types")
            ' List can be to LisT or to Array
            If objType.FullName.StartsWith("System.Collections.Generic.List") Then
                objTarget = Activator.CreateInstance(objType)
                If (objTarget Is Nothing) Then Throw New Exception("ToDotNetObject: cannot create objTarget from type " & objType.Name)
                Dim itype As Type = objType.GetGenericArguments(0)
                ' Each item converts recursively to the list's generic argument type.
                For Each itfm As FMValue In val.List.AllValues()
                    Dim itx As Object = ToDotNetObject(itfm, itype)
                    objType.InvokeMember("Add", Reflection.BindingFlags.InvokeMethod, Nothing, objTarget, New Object() {itx})
                Next
                Return objTarget
            ElseIf objType.IsArray Then
                Dim itype As Type = objType.GetElementType()
                ' The array is sized to the item count and filled in order.
                objTarget = Array.CreateInstance(itype, val.List.AllValues.Count)
                Dim i As Integer = 0
                For Each itfm As FMValue In val.List.AllValues()
                    Dim itx As Object = ToDotNetObject(itfm, itype)
                    CType(objTarget, Array).SetValue(itx, i)
                    i += 1
                Next
                Return objTarget
            Else
                Throw New Exception("ToDotNetObject: Cannot marshall list into object not of list or array type")
            End If
        Else
            ' Base values return UntypedGet, which gives the per-type default when empty and the
            ' nested FMValue for a variant.
            objTarget = val.Base.UntypedGet()
        End If
        Return objTarget
    End Function

    '**************************************************************************
    ' SUB X: Constructors
    '
    '**************************************************************************
    ''' <summary>
    ''' Create a FMValue for a BASE type (Number, Data, Double, Boolean, Base) 
    ''' with a "Variable" like behaviour
    ''' </summary>
    ''' <param name="typeName">Custom Type name if declared, NULL If not named type.</param>
    ''' <param name="val">Initial value</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal typeName As String, ByVal val As BaseValue)
        ' Copies a BaseValue by converting its raw object; an empty source contributes its
        ' per-type default.
        Try
            InitBase(typeName, val.UntypedGet(), val.BaseType, False)
            ' InitBase marks that default as a real value, for example 0 from an empty integer, so
            ' the source's empty flag is restored here.
            Me.Base.SetIsEmpty(val.IsEmpty)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Create a FMValue for a BASE type (Number, Data, Double, Boolean, Base) 
    ''' with a "Variable" like behaviour
    ''' </summary>
    ''' <param name="typeName">Custom Type name if declared, NULL If not named type.</param>
    ''' <param name="oValue">Initial untyped value</param>
    ''' <param name="eBaseType">Casting to base type</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal typeName As String, ByVal oValue As Object, ByVal eBaseType As TypeRD.E_BASETYPE)
        ' Converts oValue to eBaseType without forcing the invariant culture.
        InitBase(typeName, oValue, eBaseType, False)
    End Sub
    ''' <summary>
    ''' Create a FMValue for a BASE type (Number, Data, Double, Boolean, Base) 
    ''' with a "Variable" like behaviour
    ''' </summary>
    ''' <param name="typeName">Custom Type name if declared, NULL If not named type.</param>
    ''' <param name="oValue">Initial untyped value</param>
    ''' <param name="eBaseType">Casting to base type</param>
    ''' <param name="ForceInvariantCulture">If true, set the
    ''' different from UI display ant value (but untyped value is invariant)</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal typeName As String, ByVal oValue As Object, ByVal eBaseType As TypeRD.E_BASETYPE, ByVal ForceInvariantCulture As Boolean)
        ' ForceInvariantCulture affects only the parsing of dates.
        InitBase(typeName, oValue, eBaseType, ForceInvariantCulture)
    End Sub

    ''' <summary>
    ''' Create a FMValue for a STRUCTURE type (Table record)
    ''' with a "Variable" like behaviour
    ''' </summary>
    ''' <param name="typeName">Custom Type name if declared, NULL If not named type.</param>
    ''' <param name="fieldsName">Vector of field names.</param>
    ''' <param name="fieldsValue">Vector of field values.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal typeName As String, ByVal fieldsName() As String, ByVal fieldsValue() As FMValue)
        ' Names and values are paired by index.
        InitStructure(typeName, fieldsName, fieldsValue)
    End Sub

    ''' <summary>
    ''' Create a FMValue for a STRUCTURE type (Table record)
    ''' with a "Variable" like behaviour
    ''' </summary>
    ''' <param name="typeName">Custom Type name if declared, NULL If not named type.</param>
    ''' <param name="fieldsName">Vector of field names.</param>
    ''' <param name="fieldsValue">Vector of field values.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal typeName As String, ByVal fieldsName As List(Of String), ByVal fieldsValue As List(Of FMValue))
        ' List form of the structure constructor.
        InitStructure(typeName, fieldsName, fieldsValue)
    End Sub

    ''' <summary>
    ''' Create a FMValue for a STRUCTURE type (Table record)
    ''' with a "Variable like behavior"
    ''' </summary>
    ''' <param name="typeName">Custom Type name if declared, NULL If not named type.</param>
    ''' <param name="fieldsName">Vector of field names.</param>
    ''' <param name="fieldsValue">Vector of field values.</param>
    ''' <param name="Compressed">It means if field values Default or Empty</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal typeName As String, ByVal fieldsName As List(Of String), ByVal fieldsValue As List(Of FMValue), ByVal Compressed As Boolean)
        ' Compressed leaves out empty or default field values.
        InitStructure(typeName, fieldsName, fieldsValue, Compressed)
    End Sub

    ''' <summary>
    ''' Base constructor for singleton pattern.
    ''' </summary>
    ''' <remarks>For internal use only.</remarks>
    Private Sub New()
        ' Only used internally for optimization as we can init
        ' the values without re-checking option parameters.
    End Sub

    '**************************************************************************
    '
    ' END SECTION ** 3XX Class Constructors
    '**************************************************************************

    '**************************************************************************
    ' SECTION ** FMVALUE(4): <Generic methods>
    '**************************************************************************

    '**************************************************************************
    ' FUNCTION X: Reset
    '
    '**************************************************************************
    Public Sub Clear()
        ' Empties the payload in place while keeping the subtype, type name and structure field
        ' names.
        Try
            Select Case m_eSubType
                Case E_SUBTYPE.SUBT_BASE
10:                     m_oBaseValue.ClearValue()
                Case E_SUBTYPE.SUBT_LIST
20:                     m_oListValue.Clear()
                Case E_SUBTYPE.SUBT_STRUCTURE
30:                     m_oStructValue.Clear()
            End Select
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    '**************************************************************************
    ' SUB X
    '
    '**************************************************************************
    Public Function CloneAsListOfEmptyValues(ByVal count As Integer, ByVal semEnv As FMSemanticEnv) As FMValue
        ' Requires a list whose item type semEnv knows; the result holds count independent clones
        ' of one empty item, for example 3 gives three separate empty items.
        Dim fv As FMValue = EmptyListValue(m_TypeName, Me.List.ItemListTypeName, count)
        Dim itemtp As FMType = semEnv.LookupType(Me.List.ItemListTypeName)
        Dim itv As FMValue = FMType.GetEmptyFMValue(itemtp, semEnv)
        ' Each item is a separate clone, so changing one does not affect the others.
        For ix As Integer = 1 To count
            fv.List.Add(itv.Clone())
        Next
        Return fv
    End Function

    '**************************************************************************
    ' FUNCTION X: 
    '
    '**************************************************************************
    Public Function Clone() As FMValue
        ' Deep copy: base values are converted again, list items and structure fields are cloned
        ' recursively, and the index and the CopyByRef flag are not carried over.
        Try

            Select Case Me.SubType

                Case E_SUBTYPE.SUBT_BASE
100:                    Return New FMValue(m_TypeName, Me.Base)

                ' The new list has no key field, so no index is active in the copy.
                Case E_SUBTYPE.SUBT_LIST
200:                    Dim vlist As FMValue = EmptyListValue(m_TypeName, List.ItemListTypeName, List.Count)
210:                    For ix As Integer = 0 To List.Count - 1
                        vlist.List.Add(List(ix).Clone)
                    Next
                    Return vlist

                ' Field names and cloned values are paired by position, and Nothing fields stay
                ' Nothing.
                Case E_SUBTYPE.SUBT_STRUCTURE
300:                    Dim slen As Integer = Me.Structure.FieldCount
                    Dim slist As List(Of String) = Me.Structure.FieldNameList
                    Dim vlist As New List(Of FMValue)(slen)
310:                    For ix As Integer = 0 To slen - 1
                        Dim flist As FMValue = Me.Structure(ix)
                        If flist Is Nothing Then
                            ' A Nothing field keeps its slot so that positions stay aligned with
                            ' the names.
                            vlist.Add(Nothing)
                        Else
                            vlist.Add(Me.Structure(ix).Clone)
                        End If
                    Next
320:                    Return New FMValue(m_TypeName, slist, vlist)
                Case Else
                    ' Should be never reached.
            End Select
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    '**************************************************************************
    ' BOOL FUNCTION X: HasSameStructureOf(ByVal val As FMValue)
    '
    '**************************************************************************
    Public Function HasSameStructureOf(ByVal sourceVal As FMValue) As Boolean
        ' Loose check used by CopyFrom before assigning: a Nothing source, base to base, list to
        ' list and structure to list all pass at once.
        Try
            ' Nothing always passes, and _CopyFrom then does nothing.
            If (sourceVal Is Nothing) Then Return True
            If sourceVal.SubType = E_SUBTYPE.SUBT_BASE AndAlso Me.SubType = E_SUBTYPE.SUBT_BASE Then Return True
            If sourceVal.SubType = E_SUBTYPE.SUBT_LIST AndAlso Me.SubType = E_SUBTYPE.SUBT_LIST Then Return True
10:             If sourceVal.SubType = E_SUBTYPE.SUBT_STRUCTURE And Me.SubType = E_SUBTYPE.SUBT_LIST Then
                If VBNetUtility.IsSameString(Me.List.ItemListTypeName, "string", True) Then
                    ' Source structure can be copied to list of string
                    Return True
                Else
                    Return True
                End If
            End If
20:             If sourceVal.SubType = E_SUBTYPE.SUBT_STRUCTURE Then
                ' A structure can go into a string base value, which will hold its text.
                If Me.SubType = E_SUBTYPE.SUBT_BASE AndAlso Me.Base.BaseType = TypeRD.E_BASETYPE.T_STRING Then
                    ' From structure to string
                    Return True
                End If
            End If
30:             If sourceVal.SubType = E_SUBTYPE.SUBT_LIST And Me.SubType = E_SUBTYPE.SUBT_BASE Then
                ' A list can go into a base value when it has exactly one item or the target is a
                ' string.
                If sourceVal.List.Count = 1 Then Return True
                If Me.Base.BaseType = TypeRD.E_BASETYPE.T_STRING Then
                    Return True
                End If
            End If

35:             If sourceVal.IsBaseType AndAlso Me.SubType = E_SUBTYPE.SUBT_LIST Then
                ' A base value can go into a list whose item type name matches its own type name,
                ' ignoring case.
                If sourceVal.TypeName.ToLowerInvariant = Me.List.ItemListTypeName.ToLowerInvariant Then Return True
            End If

40:             If sourceVal.IsVariant OrElse Me.IsVariant Then Return True

50:             If sourceVal.SubType <> Me.SubType Then Return False
            ' Subtypes still differing at this point fail, for example a structure into an
            ' integer; structures of the same subtype are compared field by field.
            Select Case Me.SubType
                Case E_SUBTYPE.SUBT_BASE : Return True
                Case E_SUBTYPE.SUBT_LIST : Return True
                Case E_SUBTYPE.SUBT_STRUCTURE
                    ' Only fields present on both sides are compared recursively, so extra fields
                    ' on either side are allowed.
                    For Each fldName As String In Me.Structure.AllFieldNames
60:                         If sourceVal.Structure.Contains(fldName) Then
70:                             If Me.Structure(fldName).HasSameStructureOf(sourceVal.Structure(fldName)) = False Then
                                Return False
                            End If
                        End If
                    Next
                    Return True
            End Select
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        ' Reached only after an error was passed to ErrHandlerRaise.
        Return False
    End Function

    '**************************************************************************
    ' BOOL FUNCTION X: EqualTo(ByVal val As FMValue)
    '
    '**************************************************************************
    Public Function EqualTo(ByVal sourceVal As FMValue) As Boolean
        ' MyClass calls this class's own overload, without wildcards, even if a derived class
        ' overrides it.
        Return MyClass.EqualTo(sourceVal, False)
    End Function

    '**************************************************************************
    ' BOOL FUNCTION X: EqualTo(ByVal val As FMValue)
    '
    '**************************************************************************
    Public Function EqualTo(ByVal sourceVal As FMValue, ByVal EqFields() As String) As Boolean
        ' Compares only the listed fields of two structures; without fields it compares whole
        ' values.
        If EqFields Is Nothing OrElse EqFields.Length = 0 Then
            Return MyClass.EqualTo(sourceVal)
        End If
        ' The source must be a structure holding every field, otherwise RDExecException is thrown.
        If sourceVal.IsStructureType = False Then Throw New VBNetUtility.RDExecException("Value should be a structure")
        For Each eqFld As String In EqFields
            If sourceVal.Structure.Contains(eqFld) = False Then Throw New VBNetUtility.RDExecException("Value should contain equality field: " & eqFld)
        Next
        ' This value must be a structure holding every field too; the first unequal field returns
        ' False.
        If Me.IsStructureType = False Then Throw New VBNetUtility.RDExecException("Equality Fields are allowed only for structures")
        For Each eqFld As String In EqFields
            If Me.Structure.Contains(eqFld) = False Then Throw New VBNetUtility.RDExecException("Structure should contain equality field: " & eqFld)
            If Me.Structure(eqFld).EqualTo(sourceVal.Structure(eqFld)) = False Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Check if two fm value are equal 
    ''' </summary>
    ''' <param name="sourceVal">FMValue element</param>
    ''' <param name="UseWillcard">If true use of WillCards to check a string, instead true equality check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EqualTo(ByVal sourceVal As FMValue, ByVal UseWillcard As Boolean) As Boolean
        ' With wildcards the source's lowercased text is a VB Like pattern, so "abc" matches "a*";
        ' characters such as ?, * and # in the source act as wildcards.
        If UseWillcard Then
            ' Both sides are lowercased, so the match ignores case.
            Return (ValueAsString().ToLowerInvariant Like sourceVal.ToString().ToLowerInvariant)
        Else
            ' Base Check
            If sourceVal.IsBaseType AndAlso Me.IsBaseType AndAlso sourceVal.Base.BaseType = Me.Base.BaseType Then
                ' Numbers and booleans of the same base type compare by value, so doubles 1.50 and
                ' 1.5 are equal; values that differ here still fall through to the text comparison
                ' below.
                Select Case sourceVal.m_oBaseValue.BaseType
                    Case TypeRD.E_BASETYPE.T_DOUBLE
                        If (sourceVal.Base.GetDbl = Me.Base.GetDbl) Then Return True
                    Case TypeRD.E_BASETYPE.T_INTEGER
                        If (sourceVal.Base.GetInt = Me.Base.GetInt) Then Return True
                    Case TypeRD.E_BASETYPE.T_BOOLEAN
                        If (sourceVal.Base.GetBool = Me.Base.GetBool) Then Return True
                End Select
            End If
            ' Structures compare on every field of this value, so the source must contain all of
            ' them or RDExecException is thrown.
            If sourceVal.IsStructureType AndAlso Me.IsStructureType Then
                Return Me.EqualTo(sourceVal, Me.Structure.FieldNameArray)
            End If
            ' Lists with different counts are unequal; equal counts fall through to comparing the
            ' full rendered texts.
            If sourceVal.IsListType AndAlso Me.IsListType Then
                ' We compare just the content...
                If sourceVal.List.Count <> Me.List.Count Then
                    Return False
                End If
            End If
            ' Compare the string representations
            Return VBNetUtility.IsSameString(Me.ValueAsString(), sourceVal.ValueAsString(), True)

        End If
    End Function

    '**************************************************************************
    ' SUB X: CopyFrom
    '
    '**************************************************************************
    ''' <summary>
    ''' Allow to pass by reference also FMVALUE.
    ''' That allow passing FMVALUE between different context
    ''' </summary>
    ''' <remarks>The permission for enabling must be explicitly </remarks>
    Public ReadOnly Property CopyByRef() As Boolean
        Get
            ' Read by _CopyFrom on the source side to decide whether the target shares this
            ' value's payload.
            Return m_CopyByRef
        End Get
    End Property

    ''' <summary>
    ''' This value is enable to "copy by reference" between execution 
    ''' context by RDEXECContext
    ''' </summary>
    ''' <param name="allow"></param>
    ''' <remarks></remarks>
    Public Sub SetCopyByRef(ByVal allow As Boolean)
        ' Set on the source value before a copy to make the target share its payload.
        m_CopyByRef = allow
    End Sub

    ''' <summary>
    ''' Copy the value and the structure of the sourceval to the current FMValue
    ''' </summary>
    ''' <param name="sourceVal">Source value to be copied into the current FMValue</param>
    ''' <param name="semEnv">Current semantic envirorment</param>
    ''' <param name="result">Result of the operation</param>
    ''' <remarks>
    ''' The two values must match their type in their structure
    ''' </remarks>
    Public Sub CopyFrom(ByVal sourceVal As FMValue, ByVal semEnv As FMSemanticEnv, ByRef result As ResultItem)
        ' Copies without a field filter.
        Me.CopyFrom(sourceVal, "", semEnv, result)
    End Sub

    ''' <summary>
    ''' Copy the value and the structure of the sourceval to the current FMValue
    ''' </summary>
    ''' <param name="sourceVal">Source value to be copied into the current FMValue</param>
    ''' <param name="semEnv">Current semantic envirorment</param>
    ''' <param name="result">Result of the operation</param>
    ''' <remarks>
    ''' The two values must match their type in their structure
    ''' </remarks>
    Public Sub CopyFrom(ByVal sourceVal As FMValue, ByVal fieldFilter As String, ByVal semEnv As FMSemanticEnv, ByRef result As ResultItem)
        ' A Nothing source or a copy onto itself does nothing and leaves result unchanged; an
        ' incompatible source sets a failed result instead of throwing.
        Try
            If (sourceVal Is Nothing) Then
                Exit Sub
            End If
            ' Copying a value onto itself is skipped.
            If (Me Is sourceVal) Then Exit Sub
10:             If Not Me.HasSameStructureOf(sourceVal) Then
                ' The message names both type names.
                result = ResultItem.Fail("Incompatible types: " & sourceVal.TypeName & " --> " & Me.TypeName)
                Exit Sub
            End If
20:             Me._CopyFrom(sourceVal, fieldFilter, semEnv, result)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copy the value and the structure of the sourceval to the current FMValue
    ''' </summary>
    ''' <param name="sourceVal">Source value to be copied into the current FMValue</param>
    ''' <param name="semEnv">Current semantic envirorment</param>
    ''' <param name="result">Result of the operation</param>
    ''' <remarks></remarks>
    Private Sub _CopyFrom(ByVal sourceVal As FMValue, ByVal fieldFilter As String, ByVal semEnv As FMSemanticEnv, ByRef result As ResultItem)
        ' Recursive worker behind CopyFrom; nested fields and items call it directly, so their
        ' compatibility is judged by the branches below rather than by HasSameStructureOf.
        Try

            If sourceVal Is Nothing Then
                Exit Sub
            End If

            ' Generic VARIANT CASE, whatever it contains is also IsVariant
            ' and can assign to variant.
            '
10:             If sourceVal.IsVariant Then
                ' A variant source is unwrapped to its FMValue payload, or to its text as a
                ' string, and copied again; nested variants unwrap one level per call.
                Dim varv As FMValue = Nothing
                varv = TryCast(sourceVal.Base.UntypedGet(), FMValue)
                ' A payload that is not an FMValue is copied as its ToString text.
                If varv Is Nothing Then varv = NewString(sourceVal.ToString())
                Me._CopyFrom(varv, fieldFilter, semEnv, result)
                Exit Sub
            End If
20:             If Me.IsVariant Then
                ' A variant target stores a clone of the source, so later changes to the source do
                ' not show through it.
                Me.Base.Set(sourceVal.Clone())
                Exit Sub
            End If

            ' When the source allows copying by reference and the subtypes match, the target
            ' shares the source's payload object instead of copying content; m_TypeName is kept.
            If sourceVal.CopyByRef AndAlso Me.SubType = sourceVal.SubType Then
                Select Case Me.SubType
                    Case E_SUBTYPE.SUBT_BASE
                        Me.InitBase(sourceVal.Base)
                    Case E_SUBTYPE.SUBT_LIST
                        ' oldlt is the source's item type, and newlt the target's own item type,
                        ' since the target is a list here.
                        Dim oldlt As String = sourceVal.List.ItemListTypeName
                        Dim newlt As String = VBNetUtility.IIfStr(Me.IsListType, Me.List.ItemListTypeName, oldlt)
                        ' The shared list is retyped to the target's item type, so the source sees
                        ' the new item type too.
                        Me.InitList(sourceVal.List, True)
                        ' When the item types differ for structure items, fields of the target
                        ' item type that an item lacks are added as empty values; since the items
                        ' are shared, the source's items gain those fields as well.
                        If Me.List.IsListOfStructures AndAlso Not VBNetUtility.IsSameString(oldlt, newlt) Then
                            ' We need to clean up the structure to match the new list item type
                            Dim ftypeOld As Dictionary(Of String, FMField) = semEnv.LookupFieldsDict(newlt)
                            ' Items are processed in parallel; each item changes only its own
                            ' field dictionary.
                            Threading.Tasks.Parallel.For(0, Me.List.Count, Sub(index, state)
                                                                               Dim itv As FMValue = Me.List.Item(index)
                                                                               For Each fn As String In ftypeOld.Keys
                                                                                   If Not itv.Structure.Contains(fn) Then itv.Structure.AddField(fn, semEnv.GetEmptyFMValue(ftypeOld(fn).TypeName))
                                                                               Next
                                                                           End Sub)
                        End If
                    ' The structure payload is shared with the source.
                    Case E_SUBTYPE.SUBT_STRUCTURE
                        Me.InitStructure(sourceVal.Structure)
                End Select
                Exit Sub
            End If

30:             Select Case Me.SubType

                ' Base target: the source's subtype chooses between conversion, list promotion and
                ' text.
                Case E_SUBTYPE.SUBT_BASE

                    Select Case sourceVal.SubType

                        Case E_SUBTYPE.SUBT_BASE
                            ' The same base type copies raw value and empty flag with CloneOf; a
                            ' different type converts through Set, so a string "7" becomes 7 in an
                            ' integer target, while a date into an integer raises an
                            ' RDExecException that ends as a failed result.
                            If Me.Base.BaseType = sourceVal.Base.BaseType Then
35:                                 Me.Base.CloneOf(sourceVal.Base)
                            Else
40:                                 Me.Base.Set(sourceVal.Base)
                            End If

                        ' A one-item list whose item is a base value is promoted to that item's
                        ' value.
                        Case E_SUBTYPE.SUBT_LIST
                            ' Automatic promotion from list (1 rank) to value (0 rank) ONLY IF the list contains 1 data => take it
50:                             If (sourceVal.List.Count = 1 AndAlso sourceVal.List.Item(0).IsBaseType()) Then
                                Me.Base.Set(sourceVal.List.Item(0).Base())
                            Else
                                ' Otherwise a string target takes the list's text, such as "LIST {
                                ' \"a\", \"b\" }"; any other target fails because the list cannot
                                ' be reduced to one value.
                                If Me.Base.BaseType = TypeRD.E_BASETYPE.T_STRING Then
                                    ' We assume that any item can be converted into a string...
                                    Me.Base.Set(sourceVal.ToString)
                                Else
                                    ' In this case we raise an error since we cannot promote automatically a list with n>1 components or
                                    ' no components....
                                    result = ResultItem.Fail("Cannot convert down one rank due to size mismatch")
                                    Exit Sub
                                End If
                            End If

                        ' A structure can only go into a string target, which holds its text;
                        ' other base types fail.
                        Case E_SUBTYPE.SUBT_STRUCTURE
60:                             If Me.Base.BaseType = TypeRD.E_BASETYPE.T_STRING Then
                                ' We assume that any item can be converted into a string...
                                Me.Base.Set(sourceVal.ToString)
                            Else
                                result = ResultItem.Fail("Cannot convert structure to base type " & Me.TypeName)
                                Exit Sub
                            End If
                    End Select

                ' List target: structures give one item per field, base values give a one-item
                ' list, and lists copy item by item.
                Case E_SUBTYPE.SUBT_LIST
                    ' Each case clears or rebuilds this list's items.
                    If (sourceVal.SubType = E_SUBTYPE.SUBT_STRUCTURE) Then
70:                         Me.List.CopyFromStructure(sourceVal.Structure(), semEnv, result)
                    ElseIf (sourceVal.SubType = E_SUBTYPE.SUBT_BASE) Then
75:                         Me.List.CopyFromBase(sourceVal, fieldFilter, semEnv, result)
                    Else
80:                         Me.List.CopyFrom(sourceVal.List, fieldFilter, semEnv, result)
                    End If
                ' Structure target: a generic "structure" type with no filter behaves as filter
                ' "*".
                Case E_SUBTYPE.SUBT_STRUCTURE
85:                     If (fieldFilter = "" AndAlso Me.TypeName = "structure") Then fieldFilter = "*"
                    ' "*" first adds the source fields this structure lacks, sharing the source's
                    ' values, and then copies as if no filter were given.
                    If (fieldFilter = "*") Then
                        ' Add missing field required from sourceval...
90:                         For Each fd As String In sourceVal.Structure.FieldNameArray
                            If Not Me.Structure.Contains(fd) Then
95:                                 Me.Structure.AddField(fd, sourceVal.Structure.FieldValue(fd))
                            End If
                        Next
                        ' After the missing fields are added, all fields are copied.
                        fieldFilter = "" ' Proceed as no fieldfilter
                    End If
' Restart point for the field loop, needed because RemoveField swaps in a new field dictionary.
Testlabel:

                    ' Structured Value
                    ' ================
100:                    For Each fldname As String In Me.Structure.AllFieldNames
                        ' A filter "a,b" copies only the listed fields; a filter "~a,b" removes
                        ' every field IsTagInList reports as not listed and copies the rest.
                        If (fieldFilter.Length > 0) Then
                            ' Skip fields not present in filter
                            If (fieldFilter.StartsWith("~")) Then
                                ' After each removal the loop restarts from the first field;
                                ' fields already checked pass the test again.
                                If Not VBNetUtility.IsTagInList(fldname, fieldFilter.Substring(1), ",") Then
                                    ' Remove fieldFiltered structure fields using ~field1,field2,... syntax
                                    If Me.Structure.Contains(fldname) Then
                                        Me.Structure.RemoveField(fldname)
                                        GoTo Testlabel
                                    End If
                                End If
                            Else
                                ' With a plain filter, unlisted fields keep their current values.
                                If Not VBNetUtility.IsTagInList(fldname, fieldFilter, ",") Then
                                    Continue For
                                End If
                            End If
                        End If
110:                        If sourceVal.Structure.Contains(fldname) Then
112:                            Dim srcVal As FMValue = sourceVal.Structure.FieldValue(fldname)
                            ' A Nothing source field is replaced by an empty value of this
                            ' structure's field type, so the target field is reset rather than
                            ' skipped.
                            If (srcVal Is Nothing) Then
115:                                srcVal = semEnv.GetEmptyFMValue(semEnv.LookupFieldType(Me.TypeName, fldname))
                            End If
120:                            Me.Structure.FieldValue(fldname)._CopyFrom(srcVal, "", semEnv, result)
                            ' The first failed field stops the copy, leaving later fields
                            ' unchanged.
                            If result.IsFail() Then Exit For
                        End If
                    Next

            End Select

        Catch ex As VBNetUtility.RDExecException
            ' Conversion errors raised as RDExecException, such as a failed date parse, become a
            ' failed result instead of an exception.
            result = ResultItem.Fail(ex.Message)
        Catch ex As Exception
            ' Other exceptions are passed to ErrHandlerRaise.
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

    End Sub

End Class ' Fm Value

'**************************************************************************
' END SECTION ** 4 FMVALUE: Class / Structures
'**************************************************************************
