' Models one type in the configurator's type system and converts between such types, .NET types
' and values. Each instance is a base type, a list or a structure: base types carry an E_BASETYPE,
' lists carry the name of their item type, and internal types get a generated name instead of a
' caller-supplied one. Instances come only from the shared New*Type factories, which call the
' private constructor; UI input settings are then filled in through the Set* members. The shared
' helpers resolve type names through an FMSemanticEnv, recursing into list item types and
' structure fields. They map .NET types or names to E_BASETYPE, map a type name to a .NET type,
' build empty FMValues, and check conversion and operator compatibility. Failures either go to
' VBNetUtility.ErrHandlerRaise or come back as a failed ResultItem through a ByRef argument.
Option Strict On

Imports System.Collections.Generic
Imports Newtonsoft.Json
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.VisualBasic.Utility

''' <summary>
''' The constructor is private, so the shared NewBaseType, NewListType, NewStructureType and
''' NewTypeFromValueTemplate functions are the only way to create an FMType.
''' </summary>
Public Class FMType : Inherits FMElement

    ''' <summary>
    ''' For internal types this holds a generated "type_" identifier rather than anything the caller
    ''' passed, so it is unique but not readable; FormattedUITypeName gives the display text
    ''' instead.
    ''' </summary>
    Private m_Name As String
    ''' <summary>
    ''' Assigned by the constructor only for the BaseType subtype. List and structure types keep the
    ''' enum's default member unless SetBaseType or SetType is called, and CanConvertFromTo and
    ''' CheckOperatorCompatibleType test this field for FMValue before they look at the subtype.
    ''' </summary>
    Private m_eBaseType As TypeRD.E_BASETYPE
    ''' <summary>
    ''' Name of the element type, looked up through FMSemanticEnv.LookupType when lists are
    ''' converted, compared or turned into empty values; the constructor fills it only for the List
    ''' subtype.
    ''' </summary>
    Private m_ItemListTypeName As String
    Private m_InheritTypeName As String
    Private m_HasArrayType As Boolean
    Private m_eSubType As TypeRD.E_SUBTYPE
    ''' <summary>
    ''' Created with defaults by the constructor, so SetUM, SetUI, SetIsEditable and SetIsRequired
    ''' can write into it right after construction.
    ''' </summary>
    Private m_InputType As SFMUIInputType
    ''' <summary>
    ''' Left Nothing by the constructor; SetValidationType, SetValExp, SetMinExp and SetMaxExp write
    ''' into it, so SetInputValidation has to be called before any of them.
    ''' </summary>
    Private m_InputValidation As SFMUIInputValidation
    ''' <summary>
    ''' Left Nothing by the constructor; SetPromptExp and SetImageExp write into it, so
    ''' SetInputSupport has to be called first.
    ''' </summary>
    Private m_InputSupport As SFMUIInputSupport
    ''' <summary>
    ''' Created empty in the constructor and replaceable as a whole through SetTypeValues.
    ''' </summary>
    Private m_TypeValues As FMTypeValues
    Private m_IsInternal As Boolean
    Private m_IsGenericType As Boolean

    Public ReadOnly Property IsInternal() As Boolean
        Get
            Return m_IsInternal
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get

    End Property

    ''' <summary>
    ''' Runs check first, so an internal type must be given an empty name and a public type a
    ''' non-empty one. An internal type then discards the argument and gets a fresh generated name:
    ''' SetName("", True) stores "type_" followed by a unique id, while SetName("Point", False)
    ''' stores "Point". Because VB compares Nothing equal to "", a Nothing name counts as empty
    ''' here.
    ''' </summary>
    Public Sub SetName(name As String, isInternal As Boolean)
        check(name, isInternal)
        If isInternal Then
            m_Name = GetGUID()
        Else
            m_Name = name
        End If

        m_IsInternal = isInternal
    End Sub


    ''' <summary>
    ''' Picks the text shown to the user. A base type shows the description of its E_BASETYPE, and a
    ''' named list or structure shows its own name. An internal list or structure has only a
    ''' generated name, so it shows the description of its subtype instead. Any other internal case
    ''' falls through to String.Empty.
    ''' </summary>
    Public ReadOnly Property FormattedUITypeName() As String
        Get
            If IsBaseType Then
                'base type
                Return Support.GetDescriptionFromEnum(Me.baseType)
            Else
                If IsInternal Then
                    Select Case subType
                        Case TypeRD.E_SUBTYPE.List, TypeRD.E_SUBTYPE.Structure

                            Return Support.GetDescriptionFromEnum(Me.subType)
                        Case TypeRD.E_SUBTYPE.BaseType
                            Return Support.GetDescriptionFromEnum(Me.baseType)
                    End Select

                Else
                    Return Name
                End If
            End If
            Return String.Empty
        End Get
    End Property


    Public ReadOnly Property InputType() As SFMUIInputType
        Get
            Return m_InputType
        End Get
    End Property

    ''' <summary>
    ''' A write-only counterpart of InputType, so the setter is used as an assignment, e.g.
    ''' t.SetInputType = x. SetInputValidation and SetInputSupport below follow the same pattern.
    ''' </summary>
    Public WriteOnly Property SetInputType As SFMUIInputType
        Set(value As SFMUIInputType)
            m_InputType = value
        End Set
    End Property


    Public ReadOnly Property InputValidation() As SFMUIInputValidation
        Get
            Return m_InputValidation
        End Get
    End Property

    Public WriteOnly Property SetInputValidation As SFMUIInputValidation
        Set(value As SFMUIInputValidation)
            m_InputValidation = value
        End Set
    End Property

    Public ReadOnly Property InputSupport() As SFMUIInputSupport
        Get
            Return m_InputSupport
        End Get
    End Property

    Public WriteOnly Property SetInputSupport As SFMUIInputSupport
        Set(value As SFMUIInputSupport)
            m_InputSupport = value
        End Set
    End Property


    ''' <summary>
    ''' True for every base type, including FMValue (variant) and the matrix and list base types;
    ''' only list and structure subtypes give False.
    ''' </summary>
    Public ReadOnly Property IsBaseType() As Boolean
        Get
            Return (Me.subType = TypeRD.E_SUBTYPE.BaseType)
        End Get
    End Property

    ''' <summary>
    ''' The empty BaseType case lets base types fall through to the comparison, so the result is
    ''' True only when the subtype is BaseType and the stored base type equals eBaseType.
    ''' </summary>
    Public ReadOnly Property IsBaseType(ByVal eBaseType As TypeRD.E_BASETYPE) As Boolean
        Get

            Select Case Me.subType
                Case TypeRD.E_SUBTYPE.BaseType
                Case Else
                    Return False
            End Select

            If Me.baseType = eBaseType Then
            Else
                Return False
            End If


            Return True
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as the overload above: a non-base subtype returns False at once, and a base
    ''' type returns True only for String.
    ''' </summary>
    Public ReadOnly Property IsString() As Boolean
        Get

            Select Case Me.subType
                Case TypeRD.E_SUBTYPE.BaseType
                Case Else
                    Return False
            End Select

            Select Case Me.baseType
                Case TypeRD.E_BASETYPE.String : Return True
                Case Else
                    Return False
            End Select


        End Get
    End Property

    Public ReadOnly Property isStructure() As Boolean
        Get
            Return (Me.subType = TypeRD.E_SUBTYPE.Structure)
        End Get
    End Property

    Public ReadOnly Property isList() As Boolean
        Get
            Return (Me.subType = TypeRD.E_SUBTYPE.List)
        End Get
    End Property

    ''' <summary>
    ''' A variant is a BaseType whose base type is FMValue. List and structure types return False
    ''' even if their stored base type happens to be FMValue.
    ''' </summary>
    Public ReadOnly Property isVariant() As Boolean
        Get

            Select Case Me.subType
                Case TypeRD.E_SUBTYPE.BaseType
                Case Else
                    Return False
            End Select

            Select Case Me.baseType
                Case TypeRD.E_BASETYPE.FMValue
                Case Else
                    Return False
            End Select

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Used where a value may be either a list or an untyped FMValue.
    ''' </summary>
    Public ReadOnly Property isListOrVariant() As Boolean
        Get

            If (Me.isList = True) Then
                Return True
            ElseIf (Me.isVariant = True) Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Both flags must hold: a list that is not marked generic, or a generic type that is not a
    ''' list, gives False.
    ''' </summary>
    Public ReadOnly Property isGenericList() As Boolean
        Get
            If Me.IsGenericType = False Then Return False
            If Me.isList() = False Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Generic structures are what IsSubStructureType accepts without comparing fields.
    ''' </summary>
    Public ReadOnly Property isGenericStructure() As Boolean
        Get
            If Me.IsGenericType = False Then Return False
            If Me.isStructure() = False Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The subtype is stored before the check, so passing BaseType throws only after m_eSubType has
    ''' already changed; base types must be set through the two-argument overload.
    ''' </summary>
    Public Sub SetType(ByVal subType As TypeRD.E_SUBTYPE)

        SetSubType(subType)

        If (subType = TypeRD.E_SUBTYPE.BaseType) Then
            Throw New System.Exception("BaseType without Type")
        End If
    End Sub

    ''' <summary>
    ''' Writes the subtype and the base type without cross-checking them, so a list or structure can
    ''' be given a base type here even though the constructor never sets one for those subtypes.
    ''' </summary>
    Public Sub SetType(ByVal subType As TypeRD.E_SUBTYPE, ByVal baseType As TypeRD.E_BASETYPE)

        SetSubType(subType)

        SetBaseType(baseType)

    End Sub

    Public ReadOnly Property baseType() As TypeRD.E_BASETYPE
        Get
            Return m_eBaseType
        End Get
    End Property

    Public ReadOnly Property typeValues() As FMTypeValues
        Get
            Return m_TypeValues
        End Get
    End Property

    Public Sub SetTypeValues(typeValues As FMTypeValues)
        m_TypeValues = typeValues
    End Sub

    Public Sub SetBaseType(ByVal value As TypeRD.E_BASETYPE)
        m_eBaseType = value
    End Sub


    Public ReadOnly Property subType() As TypeRD.E_SUBTYPE
        Get
            Return m_eSubType
        End Get
    End Property

    Public Sub SetSubType(ByVal value As TypeRD.E_SUBTYPE)
        m_eSubType = value
    End Sub

    Public ReadOnly Property ItemListTypeName() As String
        Get
            Return m_ItemListTypeName
        End Get
    End Property

    Public Sub SetItemListTypeName(ByVal value As String)
        m_ItemListTypeName = value
    End Sub


    Public ReadOnly Property InheritTypeName() As String
        Get
            Return m_InheritTypeName
        End Get
    End Property

    Public Sub SetInheritTypeName(ByVal value As String)
        m_InheritTypeName = value
    End Sub

    Public ReadOnly Property HasArrayType() As Boolean
        Get
            Return m_HasArrayType
        End Get
    End Property
    Public Sub SetHasArrayType(ByVal value As Boolean)
        m_HasArrayType = value
    End Sub


    Public ReadOnly Property IsGenericType() As Boolean
        Get
            Return m_IsGenericType
        End Get
    End Property
    Public Sub SetIsGenericType(ByVal value As Boolean)
        m_IsGenericType = value
    End Sub


    ''' <summary>
    ''' Defaults isInternal to False, so name must be non-empty or check raises.
    ''' </summary>
    Public Shared Function NewBaseType(name As String, eBaseType As TypeRD.E_BASETYPE) As FMType
        Return NewBaseType(name, False, eBaseType)
    End Function

    ''' <summary>
    ''' Wraps the constructor. An exception is handed to ErrHandlerRaise, and if that call returns,
    ''' the factory returns Nothing.
    ''' </summary>
    Public Shared Function NewBaseType(name As String, isInternal As Boolean, eBaseType As TypeRD.E_BASETYPE) As FMType

        Try

            Return New FMType(name, isInternal, TypeRD.E_SUBTYPE.BaseType, eBaseType, "")

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function


    Public Shared Function NewStructureType(name As String) As FMType
        Return NewStructureType(name, False)
    End Function

    Public Shared Function NewStructureType(name As String, isInternal As Boolean) As FMType

        Try
            ' The String base type passed here is ignored, because the constructor assigns
            ' m_eBaseType only in the BaseType case.
            Return New FMType(name, isInternal, TypeRD.E_SUBTYPE.Structure, TypeRD.E_BASETYPE.String, "")

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Shared Function NewListType(name As String, itemListTypeName As String) As FMType
        Return NewListType(name, False, itemListTypeName)
    End Function

    Public Shared Function NewListType(name As String, isInternal As Boolean, itemListTypeName As String) As FMType

        Try
            ' As with structures, the base type argument is ignored; only itemListTypeName is
            ' stored for lists.
            Return New FMType(name, isInternal, TypeRD.E_SUBTYPE.List, TypeRD.E_BASETYPE.String, itemListTypeName)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds a type description from an existing value, using the value's type name and its base
    ''' type or item type. A Nothing value yields a public String base type named "unknown". A
    ''' subtype outside the three handled cases returns Nothing.
    ''' </summary>
    Public Shared Function NewTypeFromValueTemplate(ByVal value As FMValue) As FMType
        If value Is Nothing Then
            Return FMType.NewBaseType("unknown", False, TypeRD.E_BASETYPE.String)
        End If
        Select Case value.SubType
            Case TypeRD.E_SUBTYPE.BaseType
                Return FMType.NewBaseType(value.TypeName, value.Base.BaseType)
            Case TypeRD.E_SUBTYPE.List
                Return FMType.NewListType(value.TypeName, value.List.ItemListTypeName)
            Case TypeRD.E_SUBTYPE.Structure
                Return FMType.NewStructureType(value.TypeName)
        End Select
        Return Nothing
    End Function


    ''' <summary>
    ''' Order matters: m_TypeValues is created first, then the name is validated and set, then the
    ''' subtype, and then only the field relevant to that subtype. Last, a default input type is
    ''' built from the constants False, True and True, UI type None and an empty string.
    ''' </summary>
    Private Sub New(name As String, isInternal As Boolean, eSubType As TypeRD.E_SUBTYPE, eBaseType As TypeRD.E_BASETYPE, sItemListTypeName As String)
        m_TypeValues = New FMTypeValues

        SetName(name, isInternal)
        m_eSubType = eSubType

        Select Case eSubType

            Case TypeRD.E_SUBTYPE.BaseType
                m_eBaseType = eBaseType

            Case TypeRD.E_SUBTYPE.List
                m_ItemListTypeName = sItemListTypeName

            Case TypeRD.E_SUBTYPE.Structure
        End Select

        m_InputType = New SFMUIInputType(SFMExp.FalseConstant(), SFMExp.TrueConstant(), SFMExp.TrueConstant(), TypeRD.E_UIType.None, "")
    End Sub

    ''' <summary>
    ''' Enforces the naming rule behind SetName: internal types must arrive with an empty name,
    ''' public types with a non-empty one. A violation throws, and the throw is caught right here
    ''' and passed to ErrHandlerRaise.
    ''' </summary>
    Private Sub check(name As String, isInternal As Boolean)

        Try
10:             If isInternal = True Then
                If name <> "" Then
                    Throw New System.Exception("Internal Type don't have name. Contact GardeFen.")
                End If
            End If

20:             If isInternal = False Then
                If name = "" Then
                    Throw New System.Exception("Type Name cannot be empty. Contact GardeFen.")
                End If
            End If

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Maps a .NET type to E_BASETYPE in stages. It unwraps by-ref types, maps scalars by TypeCode,
    ''' then 2D rectangular arrays, then one-dimensional arrays, then jagged arrays, and last falls
    ''' back to matching the type's name. For example, Integer(,) has rank 2 and Int32 elements and
    ''' gives IntegerMatrix2D. String()() is not rank 2, and its element is itself an array of
    ''' String, so it gives StringMatrix2D. Double() gives DoubleList.
    ''' </summary>
    Public Shared Function DotNetType2BaseType(ByVal oDotNetType As System.Type) As TypeRD.E_BASETYPE
        Try
5:              If oDotNetType.IsByRef Then
                ' A by-ref parameter type such as String& is replaced by its element type String,
                ' so ByRef method parameters map the same way as plain ones.
                If oDotNetType.HasElementType Then
                    oDotNetType = oDotNetType.GetElementType() 'get e_threestate_value from e_threestate_value&
                End If
            End If

10:             If Not oDotNetType.IsArray Then


20:                 Select Case System.Type.GetTypeCode(oDotNetType)
                    Case System.TypeCode.String : Return TypeRD.E_BASETYPE.String

                    Case System.TypeCode.Boolean : Return TypeRD.E_BASETYPE.Boolean


                    ' Floating-point and decimal types all collapse to Double, and every signed
                    ' and unsigned integer width collapses to Integer, so Decimal or UInt64 values
                    ' lose their distinction here.
                    Case System.TypeCode.Single, System.TypeCode.Double, TypeCode.Decimal : Return TypeRD.E_BASETYPE.Double
                    Case System.TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64 : Return TypeRD.E_BASETYPE.Integer

                    ' A single Char is treated as a String.
                    Case System.TypeCode.Char : Return TypeRD.E_BASETYPE.String

                    Case System.TypeCode.DateTime : Return TypeRD.E_BASETYPE.Date
                    ' Reached for TypeCode.Object and other unlisted codes. FMValue and
                    ' FMRuntimeEnv are recognised by type identity; anything else skips the array
                    ' stages and goes to the name-based fallback.
                    Case Else

30:                         If (oDotNetType Is GetType(FMValue)) Then
                            Return TypeRD.E_BASETYPE.FMValue
                        End If

40:                         If (oDotNetType Is GetType(FMRuntimeEnv)) Then
                            Return TypeRD.E_BASETYPE.FMRuntimeEnv
                        End If

                        GoTo new_type

                End Select
            End If

            'array

            If oDotNetType.GetArrayRank = 2 Then
                ' Element types not listed here, such as Byte, leave the Select without a return.
                ' They then drop into the one-dimensional stage below, which reads the same
                ' element type and sends it on to the name fallback.
                Select Case System.Type.GetTypeCode(oDotNetType.GetElementType())

                    Case System.TypeCode.String
                        Return TypeRD.E_BASETYPE.StringMatrix2D

                    Case System.TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64
                        Return TypeRD.E_BASETYPE.IntegerMatrix2D

                    Case System.TypeCode.Single, TypeCode.Double
                        Return TypeRD.E_BASETYPE.DoubleMatrix2D

                    Case System.TypeCode.Boolean
                        Return TypeRD.E_BASETYPE.BooleanMatrix2D

                    Case System.TypeCode.DateTime
                        Return TypeRD.E_BASETYPE.DateMatrix2D

                End Select

            End If

50:             If Not oDotNetType.GetElementType().IsArray Then

60:                 Select Case System.Type.GetTypeCode(oDotNetType.GetElementType())
                    ' Handles arrays whose element is not itself an array, which covers
                    ' one-dimensional arrays and unmatched 2D element types. Single and Double
                    ' become DoubleList, String becomes StringList, and so on.
                    Case System.TypeCode.String : Return TypeRD.E_BASETYPE.StringList
                    Case System.TypeCode.Single, TypeCode.Double : Return TypeRD.E_BASETYPE.DoubleList
                    Case System.TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64 : Return TypeRD.E_BASETYPE.IntegerList
                    Case System.TypeCode.DateTime : Return TypeRD.E_BASETYPE.DateList
                    Case System.TypeCode.Boolean : Return TypeRD.E_BASETYPE.BooleanList

                    ' An FMValue array maps to FMValue itself, not to a list; other element types,
                    ' for example Byte(), go to the name fallback.
                    Case Else
70:                         If (oDotNetType.GetElementType() Is GetType(FMValue)) Then
                            Return TypeRD.E_BASETYPE.FMValue
                        End If

                        GoTo new_type
                End Select

            End If

            'array vector

            ' oDotNetType = String[][]
80:             Select Case System.Type.GetTypeCode(oDotNetType.GetElementType().GetElementType())

                ' Jagged arrays: the element of the element decides the matrix kind, so Double()()
                ' gives DoubleMatrix2D, just as Double(,) does above. Unmatched inner types
                ' continue into the name fallback.
                Case System.TypeCode.String
                    Return TypeRD.E_BASETYPE.StringMatrix2D

                Case System.TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64
                    Return TypeRD.E_BASETYPE.IntegerMatrix2D

                Case System.TypeCode.Single, TypeCode.Double
                    Return TypeRD.E_BASETYPE.DoubleMatrix2D

                Case System.TypeCode.DateTime
                    Return TypeRD.E_BASETYPE.DateMatrix2D

                Case System.TypeCode.Boolean
                    Return TypeRD.E_BASETYPE.BooleanMatrix2D

            End Select


' Name-based fallback, reached by GoTo and by falling through the array stages. Type.Name carries
' no namespace, so System.Object arrives as "Object" and, after lowercasing, matches "object",
' which maps to FMValue.
new_type:
90:
            ' Matching is case-insensitive because of ToLowerInvariant. Names such as "structure"
            ' and "structurelist" map to FMValue, so structure-like .NET types are handled as
            ' variants.
            Dim typeName As String = oDotNetType.Name.Replace("System.", "")
100:            Select Case typeName.ToLowerInvariant

                Case "object", "object[]", "fmvalue", "fmvalue[]" : Return TypeRD.E_BASETYPE.FMValue
                Case "structure", "structure[]" : Return TypeRD.E_BASETYPE.FMValue
                Case "structurelist" : Return TypeRD.E_BASETYPE.FMValue

                Case "fmruntimeenv" : Return TypeRD.E_BASETYPE.FMRuntimeEnv

                Case "string" : Return TypeRD.E_BASETYPE.String
                Case "double", "single" : Return TypeRD.E_BASETYPE.Double
                Case "boolean", "e_threestate_value" : Return TypeRD.E_BASETYPE.Boolean
                Case "integer", "int32", "short", "int16", "long", "int64" : Return TypeRD.E_BASETYPE.Integer

                Case "string[]" : Return TypeRD.E_BASETYPE.StringList
                Case "string[][]" : Return TypeRD.E_BASETYPE.StringMatrix2D
                Case "double[]", "single[]" : Return TypeRD.E_BASETYPE.DoubleList
                Case "double[][]", "single[][]" : Return TypeRD.E_BASETYPE.DoubleMatrix2D
                Case "integer[]", "int32[]", "short[]", "int16[]", "long[]", "int64[]" : Return TypeRD.E_BASETYPE.IntegerList
                Case "integer[][]", "int32[][]", "short[][]", "int16[][]", "long[][]", "int64[][]" : Return TypeRD.E_BASETYPE.IntegerMatrix2D
                Case "date", "datetime" : Return TypeRD.E_BASETYPE.Date
                Case "date[]", "datetime[]" : Return TypeRD.E_BASETYPE.DateList
                Case "date[][]", "datetime[][]" : Return TypeRD.E_BASETYPE.DateMatrix2D
                Case "boolean[]" : Return TypeRD.E_BASETYPE.BooleanList
                Case "boolean[][]" : Return TypeRD.E_BASETYPE.BooleanMatrix2D


                ' When no name matches, the type is compared by identity against known CLR types
                ' and a few by-ref forms fetched with System.Type.GetType. E_THREESTATE_VALUE maps
                ' to Boolean.
                Case Else
110:                    If oDotNetType Is GetType(System.String) OrElse oDotNetType Is System.Type.GetType("System.String&") Then Return TypeRD.E_BASETYPE.String
                    If oDotNetType Is GetType(System.Double) OrElse oDotNetType Is System.Type.GetType("System.Double&") Then
120:                        Return TypeRD.E_BASETYPE.Double
                    End If

                    If oDotNetType Is GetType(System.Boolean) OrElse oDotNetType Is System.Type.GetType("System.Boolean&") Then
130:                        Return TypeRD.E_BASETYPE.Boolean
                    End If

                    If oDotNetType Is GetType(E_THREESTATE_VALUE) Then
135:                        Return TypeRD.E_BASETYPE.Boolean
                    End If

                    If oDotNetType Is GetType(System.DateTime) OrElse oDotNetType Is System.Type.GetType("System.Date&") Then
140:                        Return TypeRD.E_BASETYPE.Date
                    End If

                    If oDotNetType Is GetType(Integer) OrElse oDotNetType Is System.Type.GetType("System.Integer&") Or _
                                                        oDotNetType Is GetType(System.Int32) OrElse oDotNetType Is System.Type.GetType("System.Int32&") Then
150:                        Return TypeRD.E_BASETYPE.Integer
                    End If


                    If oDotNetType Is GetType(System.Int16) OrElse oDotNetType Is System.Type.GetType("System.Short&") Then
160:                        Return TypeRD.E_BASETYPE.Integer
                    End If

            End Select
200:            Throw New Exception("Unable to convert from .Net type " & oDotNetType.ToString)

        Catch ex As Exception
            ' A type that passes every stage unmatched reaches the explicit Throw naming
            ' oDotNetType, and that exception, like any other here, goes to ErrHandlerRaise.
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Name-based variant of the mapping, matched case-insensitively. Beyond the names above, it
    ''' accepts C#-style "int", rectangular "[,]" suffixes, "variant", and the keywords "list",
    ''' "structure" and "fmtypename". For example, "Int[,]" becomes "int[,]" and gives
    ''' IntegerMatrix2D, and "FMTypeName" gives RDType. A Nothing name fails at ToLowerInvariant,
    ''' and that exception goes to ErrHandlerRaise.
    ''' </summary>
    Public Shared Function DotNetType2BaseType(ByVal sDotNetTypeName As String) As TypeRD.E_BASETYPE
        Try


            Select Case sDotNetTypeName.ToLowerInvariant

                Case "string" : Return TypeRD.E_BASETYPE.String
                Case "double", "single" : Return TypeRD.E_BASETYPE.Double
                Case "boolean", "e_threestate_value" : Return TypeRD.E_BASETYPE.Boolean
                Case "integer", "int", "int32", "short", "int16", "long", "int64" : Return TypeRD.E_BASETYPE.Integer
                Case "string[]" : Return TypeRD.E_BASETYPE.StringList
                Case "string[][]", "string[,]" : Return TypeRD.E_BASETYPE.StringMatrix2D
                Case "double[]", "single[]" : Return TypeRD.E_BASETYPE.DoubleList
                Case "double[][]", "single[][]", "double[,]", "single[,]" : Return TypeRD.E_BASETYPE.DoubleMatrix2D
                Case "integer[]", "int[]", "int32[]", "short[]", "int16[]", "long[]", "int64[]" : Return TypeRD.E_BASETYPE.IntegerList
                Case "integer[][]", "int[][]", "int32[][]", "short[][]", "int16[][]", "long[][]", "int64[][]", "integer[,]", "int[,]", "int32[,]", "short[,]", "int16[,]", "long[,]", "int64[,]" : Return TypeRD.E_BASETYPE.IntegerMatrix2D
                Case "variant" : Return TypeRD.E_BASETYPE.FMValue
                Case "date", "datetime" : Return TypeRD.E_BASETYPE.Date
                Case "date[]", "datetime[]" : Return TypeRD.E_BASETYPE.DateList
                Case "date[][]", "datetime[][]", "date[,]", "datetime[,]" : Return TypeRD.E_BASETYPE.DateMatrix2D
                Case "boolean[]" : Return TypeRD.E_BASETYPE.BooleanList
                Case "boolean[][]", "boolean[,]" : Return TypeRD.E_BASETYPE.BooleanMatrix2D
                Case "list" : Return TypeRD.E_BASETYPE.List
                Case "structure" : Return TypeRD.E_BASETYPE.Structure
                Case "fmvalue" : Return TypeRD.E_BASETYPE.FMValue
                Case "fmtypename" : Return TypeRD.E_BASETYPE.RDType
            End Select


        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

    End Function

    ''' <summary>
    ''' Resolves typeName through semEnv and returns the matching .NET type. Base types map to
    ''' String, Integer, Double, Boolean or DateTime, FMValue maps to Object, and structures map to
    ''' Hashtable. A list recurses on its item type, so a list of Integer yields Integer(), and a
    ''' list of lists of Double yields Double()(). An undefined name or an unmappable base type sets
    ''' result to Fail and returns Nothing.
    ''' </summary>
    Public Shared Function RD_TO_DOTNET(ByVal typeName As String, ByVal semEnv As FMSemanticEnv, ByRef result As ResultItem) As System.Type
        Try
100:
            Dim type As FMType = semEnv.LookupType(typeName)

            If type Is Nothing Then
                result = ResultItem.Fail(typeName & " not defined")
                Return Nothing
            End If
200:            Select Case type.subType
                Case TypeRD.E_SUBTYPE.BaseType

300:                    Select Case type.baseType
                        Case TypeRD.E_BASETYPE.String
320:                            Return GetType(System.String)

                        Case TypeRD.E_BASETYPE.Integer
340:                            Return GetType(Integer)

                        Case TypeRD.E_BASETYPE.Double
360:                            Return GetType(System.Double)

                        Case TypeRD.E_BASETYPE.Boolean
380:                            Return GetType(System.Boolean)

                        Case TypeRD.E_BASETYPE.Date
400:                            Return GetType(System.DateTime)


                        Case TypeRD.E_BASETYPE.FMValue
410:                            Return GetType(System.Object)

                        Case Else

                            result = ResultItem.Fail(
                                "Unable to convert type " & typeName & " to DotNet Type")

                            Return Nothing
                    End Select
                    'End base type
                Case TypeRD.E_SUBTYPE.Structure
500:                    Return GetType(System.Collections.Hashtable)

                Case TypeRD.E_SUBTYPE.List
600:
                    ' The same result variable is passed down, so a failure deep inside nested
                    ' item types is visible here and stops the outer call.
                    Dim base_type As System.Type = RD_TO_DOTNET(type.ItemListTypeName, semEnv, result)

620:                    If result.IsFail Then Return Nothing

                    ' is array
640:
                    ' A zero-length array is created only to obtain the one-dimensional array type
                    ' of base_type through GetType.
                    Dim x As Object = System.Array.CreateInstance(base_type, 0)
660:                    Return x.GetType

            End Select

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The "type_" prefix marks generated names of internal types, built from a unique id supplied
    ''' by Unique.GetUniqueIDByGUID.
    ''' </summary>
    Private Shared Function GetGUID() As String
        Try
            Return "type_" & Unique.GetUniqueIDByGUID()

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' If rdType is not defined in semEnv, LookupType's result is passed on as is; for Nothing, the
    ''' overload below produces an empty String value.
    ''' </summary>
    Public Shared Function GetEmptyFMValue(ByVal rdType As String, ByVal semEnv As FMSemanticEnv) As FMValue

        Dim vType As FMType = semEnv.LookupType(rdType)

        Return GetEmptyFMValue(vType, semEnv)

    End Function

    Public Shared Function GetEmptyFMValue(ByVal type As FMType, ByVal semEnv As FMSemanticEnv) As FMValue
        Return GetEmptyFMValue(type, semEnv, False)
    End Function

    ''' <summary>
    ''' Builds a blank value of the given type. A Nothing type gives a String value: an empty string
    ''' when DefaultValues is True, otherwise an empty String base value. Base types get a value
    ''' with no payload, marked non-empty when DefaultValues is True. Lists get an empty list of
    ''' their item type. Structures get one blank field value per field from semEnv.LookupFields, in
    ''' that order.
    ''' </summary>
    Public Shared Function GetEmptyFMValue(ByVal type As FMType, ByVal semEnv As FMSemanticEnv, ByVal DefaultValues As Boolean) As FMValue

        Try

            Dim value As FMValue = Nothing

            If type Is Nothing Then
                If DefaultValues = True Then
                    Return FMValue.NewString("")
                Else
                    Return FMValue.EmptyBaseValue(TypeRD.E_BASETYPE.String)
                End If
            End If


100:            Select Case type.subType
                Case TypeRD.E_SUBTYPE.BaseType
                    'in this case, a null value
                    value = New FMValue(type.Name, Nothing, type.baseType)
                    If DefaultValues = True Then
                        value.Base.SetIsEmpty(False)
                    End If

                Case TypeRD.E_SUBTYPE.List

                    value = FMValue.EmptyListValue(type.Name, type.ItemListTypeName)

                Case TypeRD.E_SUBTYPE.Structure

400:
                    ' values and paramNames are filled in step, so index i of each describes the
                    ' same field. For a structure Point with fields X and Y of type Integer, the
                    ' result is FMValue("Point", {"X","Y"}, {blank Integer, blank Integer}).
                    Dim values As New List(Of FMValue)

                    Dim paramNames As New List(Of String)

500:                    For Each arg As FMField In semEnv.LookupFields(type.Name)
                        paramNames.Add(arg.Name)

                        ' Each field value is built through the two-argument overload, so nested
                        ' fields get DefaultValues False whatever was passed to this call, and
                        ' nested structures recurse the same way.
                        values.Add(GetEmptyFMValue(semEnv.LookupType(arg.TypeName), semEnv))

                    Next

600:                    value = New FMValue(type.Name, paramNames.ToArray(), values.ToArray())


            End Select
900:            Return value

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Decides whether a value of fromType may be assigned to toType, and reports the answer
    ''' through result. Checks run in order: a Nothing on either side fails with both names, the
    ''' same instance passes, and an FMValue base type on either side passes. Otherwise the subtype
    ''' rules below set err, and an empty err means Ok.
    ''' </summary>
    Public Shared Sub CanConvertFromTo(ByVal fromType As FMType, ByVal toType As FMType,
                                      ByVal semEnv As FMSemanticEnv, ByRef result As ResultItem)
        Try
10:
            Dim err As String = String.Empty

20:             If fromType Is Nothing Or toType Is Nothing Then
                err = "fatal error: cannot convert from/to nothing types "

                If fromType Is Nothing Then err &= "Nothing" Else err &= fromType.Name

                err &= " ---> "

                If toType Is Nothing Then err &= "Nothing" Else err &= toType.Name

                result = ResultItem.Fail(err)
                Return
            End If

            If fromType Is toType Then
                result = ResultItem.Ok()
                Return
            End If

30:             If fromType.baseType = TypeRD.E_BASETYPE.FMValue Then
                result = ResultItem.Ok()
                Return

            ElseIf toType.baseType = TypeRD.E_BASETYPE.FMValue Then
                result = ResultItem.Ok()
                Return
            End If

40:             Select Case fromType.subType

                ' Any base type converts to any other base type at this level; the base types
                ' themselves are not compared, so Date to Integer passes.
                Case TypeRD.E_SUBTYPE.BaseType
50:                     If toType.subType = TypeRD.E_SUBTYPE.BaseType Then
                        err = ""
                    Else
                        err = "invalid subType (-12)"
                    End If


                Case TypeRD.E_SUBTYPE.List
60:                     If toType.subType = TypeRD.E_SUBTYPE.List Then

                        ' Both item type names are read through .Name right away, so both must
                        ' resolve in semEnv for this branch to work.
                        Dim fromItemListType As FMType = semEnv.LookupType(fromType.ItemListTypeName)
                        Dim toItemListType As FMType = semEnv.LookupType(toType.ItemListTypeName)

                        Dim baseTypeName As String = fromItemListType.Name

                        ' If the item names differ and the source item name begins with the
                        ' target's, err stays empty and the conversion is accepted. For example,
                        ' items "PointEx" into "Point" pass this way. Every other case, same names
                        ' included, recurses on the item types and takes the nested result's
                        ' message.
                        If baseTypeName <> toItemListType.Name And
                            baseTypeName.IndexOf(toItemListType.Name) = 0 Then
                        Else

                            Dim rs As ResultItem = ResultItem.Ok()
65:                             CanConvertFromTo(fromItemListType, toItemListType, semEnv, rs)

                            err = rs.Msg
                        End If
                    ElseIf toType.subType = TypeRD.E_SUBTYPE.BaseType Then

                        ' A list can be converted to a String base type but to no other base type.
                        If toType.baseType = TypeRD.E_BASETYPE.String Then
                            err = ""
                        Else
                            err = "invalid subType (-13)"
                        End If


                    Else
                        err = "invalid subType (-14)"
                    End If

                Case TypeRD.E_SUBTYPE.Structure
70:                     If toType.subType = TypeRD.E_SUBTYPE.Structure Then
                        ' Same-named structures match at once; otherwise IsSubStructureType
                        ' decides and may set its own message in err, and the generic "different
                        ' structure types" text is used only when it did not.
                        If fromType.Name = toType.Name Then
                            err = ""
                        Else
75:                             If IsSubStructureType(semEnv, fromType, toType, err) = True Then
                                err = ""
                            Else
                                If err = "" Then err = "different structure types"
                            End If
                        End If
80:
                    ElseIf toType.subType = TypeRD.E_SUBTYPE.List Then
                        ' A structure may be assigned to any list type without further checks.
                        err = ""
                    Else
                        ' The only base type accepted for a structure is one whose name is
                        ' "string", compared case-insensitively.
                        If toType.Name.ToLowerInvariant = "string" Then
                            err = ""
                        Else
                            err = "invalid subType (-15)"
                        End If
                    End If

            End Select

            ' The final message names both types, e.g. "type error ( Point, Integer) invalid
            ' subType (-15)".
            If err <> "" Then
90:                 result = ResultItem.Fail(
                    "type error ( " & fromType.Name & ", " & toType.Name & ") " & err)
                Return

            Else
                result = ResultItem.Ok
            End If

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Loose structural match used by CanConvertFromTo. The first guard rejects only when neither
    ''' argument is a structure. A generic type on either side matches outright. Otherwise the types
    ''' match when they share at least one field name, ignoring case. For example, fields {Id, Name}
    ''' and {name, Size} share "name" and give True.
    ''' </summary>
    Private Shared Function IsSubStructureType(ByVal semEnv As FMSemanticEnv, ByVal StructureType1 As FMType,
                                       ByVal StructureType2 As FMType, ByRef OutErr As String) As Boolean


        If StructureType1.isStructure = True Or StructureType2.isStructure = True Then
        Else
            OutErr = "Arguments are not both of structure type"
            Return False
        End If

        If StructureType1.IsGenericType = True OrElse StructureType2.IsGenericType = True Then
            Return True
        End If

        Dim struc1Types As New List(Of String)
        Dim s1f As FMField
        For Each s1f In semEnv.LookupFields(StructureType1.Name)
            struc1Types.Add(s1f.Name.ToLowerInvariant)
        Next

        Dim s2f As FMField

        For Each s2f In semEnv.LookupFields(StructureType2.Name)
            If struc1Types.Contains(s2f.Name.ToLowerInvariant) = True Then
                ' one
                Return True
            End If
        Next

        OutErr = "Structure matching failure: they must share at least one field name."
        Return False
    End Function

    ''' <summary>
    ''' Returns the type that results from a binary operator on a and b, or Nothing with result set
    ''' to Fail. Base types combine as follows: Integer with Integer gives Integer. Mixing Integer
    ''' and Double gives Double, whichever side holds it. A number with a String gives String.
    ''' String with String, a number or Boolean gives String. Date or Boolean combine only with the
    ''' same base type. Structures must share a name.
    ''' </summary>
    Public Shared Function CheckOperatorCompatibleType(ByVal a As FMType, ByVal b As FMType,
                                                       ByVal semEnv As FMSemanticEnv,
                                                       ByRef result As ResultItem) As FMType

        Try

            Dim checkErr As Boolean
            Dim match_type As FMType = Nothing

            If a Is Nothing Or b Is Nothing Then
                result = ResultItem.Fail("error, cannot check nothing type (-135)")
                Return Nothing
            End If

            ' An untyped FMValue operand absorbs the other side, and a is preferred when both are
            ' FMValue.
            If a.baseType = TypeRD.E_BASETYPE.FMValue Then
                Return a
            ElseIf b.baseType = TypeRD.E_BASETYPE.FMValue Then
                Return b
            End If

            Select Case a.subType
                Case TypeRD.E_SUBTYPE.BaseType

                    If b.subType = TypeRD.E_SUBTYPE.BaseType Then

                        Select Case a.baseType
                            ' Here a is numeric. Picking b for Double and String and a for Integer
                            ' means Double + Integer yields Double (a) while Integer + Double
                            ' yields Double (b).
                            Case TypeRD.E_BASETYPE.Integer, TypeRD.E_BASETYPE.Double

                                Select Case b.baseType
                                    Case TypeRD.E_BASETYPE.String
                                        match_type = b
                                    Case TypeRD.E_BASETYPE.Double
                                        match_type = b
                                    Case TypeRD.E_BASETYPE.Integer
                                        match_type = a
                                    Case Else
                                        checkErr = True
                                End Select

                            Case TypeRD.E_BASETYPE.String

                                Select Case b.baseType
                                    Case TypeRD.E_BASETYPE.String
                                        match_type = a
                                    Case TypeRD.E_BASETYPE.Integer, TypeRD.E_BASETYPE.Double
                                        match_type = a
                                    Case TypeRD.E_BASETYPE.Boolean
                                        match_type = a
                                    Case Else
                                        checkErr = True
                                End Select

                            Case Else
                                checkErr = True

                                ' Apart from the numeric and String cases above, a pair is
                                ' accepted only when both sides have the same Date, String or
                                ' Boolean base type; mixed pairs such as Date with Boolean keep
                                ' checkErr True.
                                If a.baseType = b.baseType And
                                                                    (a.baseType = TypeRD.E_BASETYPE.Date _
                                                                    Or a.baseType = TypeRD.E_BASETYPE.String _
                                                                    Or a.baseType = TypeRD.E_BASETYPE.Boolean) Then
                                    checkErr = False
                                    match_type = a
                                End If
                        End Select

                    Else
                        checkErr = True
                    End If

                Case TypeRD.E_SUBTYPE.List

                    If b.subType = TypeRD.E_SUBTYPE.List Then
                        Dim aItemType As FMType = semEnv.LookupType(a.ItemListTypeName)
                        Dim bItemType As FMType = semEnv.LookupType(b.ItemListTypeName)

                        ' For two lists the answer is whatever the item types give, so the
                        ' returned type is the item type (e.g. Double), not a list type.
                        Return CheckOperatorCompatibleType(aItemType, bItemType,
                                                           semEnv, result)
                    Else
                        checkErr = True
                    End If

                Case TypeRD.E_SUBTYPE.Structure

                    If b.subType = TypeRD.E_SUBTYPE.Structure Then
                        If a.Name = b.Name Then
                            Return a
                        Else
                            checkErr = True
                        End If
                    Else
                        checkErr = True
                    End If
            End Select

            ' All mismatches end here with one message naming both types; match_type is returned
            ' only when no branch set checkErr.
            If checkErr Then
                result = ResultItem.Fail(
                    "(7) Type mismatch error ( " & a.Name & ", " & b.Name & ")")
                Return Nothing
            End If


            Return match_type

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' SetUM, SetUI, SetIsEditable and SetIsRequired write into the input type created by the
    ''' constructor, so they can be used right after a factory call.
    ''' </summary>
    Public Sub SetUM(value As String)
        m_InputType.SetUM = value
    End Sub

    Public Sub SetUI(value As TypeRD.E_UIType)
        m_InputType.SetUI = value
    End Sub

    Public Sub SetIsEditable(value As SFMExp)
        m_InputType.SetIsEditable = value
    End Sub

    Public Sub SetIsRequired(value As SFMExp)
        m_InputType.SetIsRequired = value
    End Sub

    ''' <summary>
    ''' SetPromptExp and SetImageExp write into m_InputSupport, which the constructor leaves
    ''' Nothing, so SetInputSupport must come first.
    ''' </summary>
    Public Sub SetPromptExp(exp As SFMExp)
        m_InputSupport.SetPromptExp = exp
    End Sub

    Public Sub SetImageExp(exp As SFMExp)
        m_InputSupport.SetImageExp = exp
    End Sub

    ''' <summary>
    ''' SetValidationType and the expression setters below write into m_InputValidation, which is
    ''' Nothing until SetInputValidation assigns it.
    ''' </summary>
    Public Sub SetValidationType(validationType As E_INPUT_VALIDATION)
        m_InputValidation.SetValidationType = validationType
    End Sub

    Public Sub SetValExp(exp As SFMExp)
        m_InputValidation.SetValExp = exp
    End Sub

    Public Sub SetMinExp(exp As SFMExp)
        m_InputValidation.SetMinExp = exp
    End Sub

    Public Sub SetMaxExp(exp As SFMExp)
        m_InputValidation.SetMaxExp = exp
    End Sub


End Class
