Imports GardeFen.Configurator.RDAppContext
Imports System.Math
Imports GardeFen.VisualBasic.Utility.VBNetUtility

''' <summary>
''' The semantic environment for type, variable and functions is used to verify
''' the semantic of an expression at compile time
''' </summary>
''' <remarks></remarks>
Public Class FMSemanticEnv
    'contains the object your are editing
    'like current part, current activity, current document
    Private Const ME_TAG As String = "me_tag"
    'contains the current parent object
    'the obect that contains the object your are editing
    Private Const PARENT_TAG As String = "parent_tag"
    'Contains the root object, something like the
    'current profile or the current table.
    Private Const ROOT_TAG As String = "root_tag"
    'Contains the current bill od material , the selected part
    'semantic environment the same thing as Local and Global step.
    Private Const BOM_TAG As String = "bom_tag"
    'Contains the part value
    Private Const PARAM_TAG As String = "param_tag"
    'Contains the my index inside collection
    'idx is exactly the same as index but the compiler doesn't like the word index is sees it as a start of instruction
    Private Const INDEX_TAG As String = "idx_tag"
    'Simulates the fact that we could push and pop scope of variable
    Private ReadOnly m_MeParentRootBomTable As FMSymbolTable
    'Contains the list of the variable defined in your context
    Private ReadOnly m_VarsTable As FMSymbolTable

    'Contains the type defined in your context
    Private ReadOnly m_TypesTable As FMSymbolTable

    'Contains the field defined for a given structure type
    Private ReadOnly m_FieldsTable As FMSymbolTable

    'Contains the list of fields per profiles
    Private ReadOnly m_ProfilesTable As FMSymbolTable

    'Contains the list of functions exposed in your context
    Private ReadOnly m_FunctionsTable As FMSymbolTable

    Private m_IsSick As Boolean
    Private m_LastCompileStatus As String
    Private m_MeDescription As String

    Public ReadOnly Property MeDescription() As String
        Get
            Return m_MeDescription
        End Get
    End Property

    Public Sub New()
        Try
            'create a new empty environment
            m_MeParentRootBomTable = New FMSymbolTable
            m_VarsTable = New FMSymbolTable
            m_TypesTable = New FMSymbolTable
            m_FieldsTable = New FMSymbolTable
            m_ProfilesTable = New FMSymbolTable
            m_FunctionsTable = New FMSymbolTable

            'Add base type into the type system
            ManageBaseType()

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The accessors such as [String]() and IntegerTable() look up names registered here, so a
    ''' type removed from this list makes its accessor return Nothing.
    ''' </summary>
    Private Sub ManageBaseType()
        Dim nLocal = 0
        Try
            'Add a String Type
            nLocal = 10
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EString, Enumerate.TypeRD.E_UIType.TextBox)
            'Add a Integer Type
            nLocal = 20
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EInteger, Enumerate.TypeRD.E_UIType.TextBox)
            'Add a Double
            nLocal = 30
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EDouble, Enumerate.TypeRD.E_UIType.TextBox)
            'Add A Boolean Type
            nLocal = 40
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EBoolean, Enumerate.TypeRD.E_UIType.CheckBox)
            'Add Date Type
            nLocal = 50
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EDate, Enumerate.TypeRD.E_UIType.Calendar)
            'Add a Structure Type
            nLocal = 60
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EStructure, Enumerate.TypeRD.E_UIType.TextBox)
            'Add a List Type
            nLocal = 70
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EList, Enumerate.TypeRD.E_UIType.TextBox)
            'Add a variant type
            nLocal = 80
            CreatePredefinedType(Enumerate.TypeRD.E_BASETYPE.EVariant, Enumerate.TypeRD.E_UIType.TextBox)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' These names are the keys the type table uses for the predefined types. The five listed
    ''' cases are fixed lowercase names. Every other base type, such as structure, list and
    ''' variant, is named by its enum description.
    ''' </summary>
    Public Shared Function GetPredefinedBaseTypeName(ByVal eBaseType As Enumerate.TypeRD.E_BASETYPE) As String
        Select Case eBaseType
            Case Enumerate.TypeRD.E_BASETYPE.EString
                Return "string"
            Case Enumerate.TypeRD.E_BASETYPE.EInteger
                Return "integer"
            Case Enumerate.TypeRD.E_BASETYPE.EDouble
                Return "double"
            Case Enumerate.TypeRD.E_BASETYPE.EBoolean
                Return "boolean"
            Case Enumerate.TypeRD.E_BASETYPE.EDate
                Return "date"
            Case Else
                Return Enumerate.Support.GetDescriptionFromEnum(eBaseType)
        End Select
    End Function

    ''' <summary>
    ''' Registers one predefined type. Plain base types get three entries: integer gives
    ''' "integer", "integer[]" and "integer[][]". Structure gives "structure" and "structure[]",
    ''' both generic. List gives a single generic "list" whose elements are "variant". Variant
    ''' gives only "variant", with no list forms.
    ''' </summary>
    Private Sub CreatePredefinedType(ByVal eBaseType As Enumerate.TypeRD.E_BASETYPE, ByVal eUIType As Enumerate.TypeRD.E_UIType)
        Dim nLocal = 0
        Try
            nLocal = 10
            Dim strTypeName As String = GetPredefinedBaseTypeName(eBaseType)

            nLocal = 20
            Dim baseType As FMType
            Dim arrayBaseType As FMType
            Dim nestedArrayBaseType As FMType

            ' Structure and list leave early because they do not get the TextBox input type or
            ' the nested list forms that plain base types get.
            If eBaseType = Enumerate.TypeRD.E_BASETYPE.EStructure Then
                Dim structureType As FMType = FMType.NewStructureType(strTypeName)
                structureType.SetIsGenericType(True)
                ' Puts it in the table
                AddType(structureType)

                nLocal = 25
                ' Creates an arrayTYpe based on it and added it to the type system
                Dim listStructureType As FMType = FMType.NewListType(strTypeName + "[]", False, strTypeName)
                listStructureType.SetIsGenericType(True)
                AddType(listStructureType)
                Exit Sub
            End If

            nLocal = 30
            If eBaseType = Enumerate.TypeRD.E_BASETYPE.EList Then
                Dim variantArray = FMType.NewListType(strTypeName, "variant")
                variantArray.SetIsGenericType(True)
                AddType(variantArray)
                Exit Sub
            End If

            nLocal = 100
            'puts the type in the Type Table
            baseType = FMType.NewBaseType(strTypeName, False, eBaseType)
            ' Plain base types share one input type. Only the UI control differs: Boolean gets
            ' a CheckBox, Date a Calendar, and the others a TextBox.
            baseType.SetInputType = New SFMUIInputType(SFMExp.FalseConstant, SFMExp.TrueConstant, SFMExp.TrueConstant, _
                                            eUIType, "")

            AddType(baseType)

            ' Variant leaves here, after being added, so "variant[]" and "variant[][]" are
            ' never created by this method.
            Select Case eBaseType
                Case Enumerate.TypeRD.E_BASETYPE.EVariant
                    'Variant is automaticaly a genric type
                    baseType.SetIsGenericType(True)
                    Exit Sub
            End Select

            nLocal = 200
            'Puts the array type in the Type Table
            arrayBaseType = FMType.NewListType(strTypeName + "[]", False, baseType.Name)
            'The value is an array of the previously defined base type
            AddType(arrayBaseType)

            nLocal = 300
            'puts the a table (array of array ) of the type in the typeTable
            nestedArrayBaseType = FMType.NewListType(arrayBaseType.Name + "[]", False, arrayBaseType.Name)
            'The value could be any list of the previously define type
            AddType(nestedArrayBaseType)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ' Base Type utility function
    Public Function [String]() As FMType
        ' Static locals in an instance method are kept per instance. The first non-Nothing
        ' result is cached for the life of this environment. A type with the same name added
        ' later in an inner scope does not replace it. A Nothing result is not cached, so the
        ' lookup repeats until the type exists.
        Static m_String As FMType

        '1-get the type
        If m_String Is Nothing Then
            m_String = Me.LookupType("string")
        End If

        'return the type
        Return m_String
    End Function

    Public Function StringList() As FMType
        Static m_StringList As FMType

        '1-get the type
        If m_StringList Is Nothing Then
            m_StringList = Me.LookupType("string[]")
        End If

        'return the type
        Return m_StringList
    End Function
    Public Function StringTable() As FMType
        Static m_StringTable As FMType

        '1-get the type
        If m_StringTable Is Nothing Then
            m_StringTable = Me.LookupType("string[][]")
        End If

        'return the type
        Return m_StringTable
    End Function
    Public Function [Integer]() As FMType
        Static m_Integer As FMType
        '1-get the type
        If m_Integer Is Nothing Then
            m_Integer = Me.LookupType("integer")
        End If
        'return the type
        Return m_Integer
    End Function

    Public Function IntegerList() As FMType
        Static m_IntegerList As FMType

        '1-get the type
        If m_IntegerList Is Nothing Then
            m_IntegerList = Me.LookupType("integer[]")
        End If

        'return the type
        Return m_IntegerList
    End Function
    Public Function IntegerTable() As FMType
        Static m_IntegerTable As FMType

        '1-get the type
        If m_IntegerTable Is Nothing Then
            m_IntegerTable = Me.LookupType("integer[][]")
        End If

        'return the type
        Return m_IntegerTable
    End Function
    Public Function [Double]() As FMType
        Static m_Double As FMType
        '1-get the type
        If m_Double Is Nothing Then
            m_Double = Me.LookupType("double")
        End If
        'return the type
        Return m_Double
    End Function

    Public Function DoubleList() As FMType
        Static m_DoubleList As FMType

        '1-get the type
        If m_DoubleList Is Nothing Then
            m_DoubleList = Me.LookupType("double[]")
        End If

        'return the type
        Return m_DoubleList
    End Function
    Public Function DoubleTable() As FMType
        Static m_DoubleTable As FMType

        '1-get the type
        If m_DoubleTable Is Nothing Then
            m_DoubleTable = Me.LookupType("double[][]")
        End If

        'return the type
        Return m_DoubleTable
    End Function
    Public Function [Boolean]() As FMType
        Static m_Boolean As FMType

        '1-get the type
        If m_Boolean Is Nothing Then
            m_Boolean = Me.LookupType("boolean")
        End If

        'return the type
        Return m_Boolean
    End Function

    Public Function BooleanList() As FMType
        Static m_BooleanList As FMType

        '1-get the type
        If m_BooleanList Is Nothing Then
            m_BooleanList = Me.LookupType("boolean[]")
        End If

        'return the type
        Return m_BooleanList
    End Function

    Public Function [Date]() As FMType
        Static m_Date As FMType

        '1-get the type
        If m_Date Is Nothing Then
            m_Date = Me.LookupType("date")
        End If

        'return the type
        Return m_Date
    End Function

    Public Function [Structure]() As FMType
        Static m_Structure As FMType

        '1-get the type
        If m_Structure Is Nothing Then
            ' Relies on the description of E_BASETYPE.EStructure being "structure".
            ' CreatePredefinedType registers this type under that description.
            m_Structure = Me.LookupType("structure")
        End If

        'return the type
        Return m_Structure
    End Function

    Public Function List() As FMType
        Static m_GenericList As FMType

        '1-get the type
        If m_GenericList Is Nothing Then
            ' Relies on the description of E_BASETYPE.EList being "list", the name
            ' CreatePredefinedType registers.
            m_GenericList = Me.LookupType("list")
        End If

        'return the type
        Return m_GenericList
    End Function

    Public Function [Variant]() As FMType
        Static m_Variant As FMType

        '1-get the type
        If m_Variant Is Nothing Then
            ' Relies on the description of E_BASETYPE.EVariant being "variant", the name
            ' CreatePredefinedType registers.
            m_Variant = Me.LookupType("variant")
        End If

        'return the type
        Return m_Variant
    End Function

    'Add a new variable in the environment
    Public Sub AddVar(ByVal var As FMVar)
        Try
            ' A variable without a name is stored under the empty key. LookupVar returns
            ' Nothing for "" and AllVarInScope skips empty keys, so such a variable cannot be
            ' reached by name.
            If var.Name Is Nothing Then
                'use an empty key when the variable has no name
                m_VarsTable.Add("", var)
            Else
                m_VarsTable.Add(var.Name, var)
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Look for a variable in the symbol table
    Public Function LookupVar(ByVal varName As String) As FMVar
        Dim nLocal As Integer
        Try
            ' In VB a Nothing string equals "", so both an empty and a Nothing name return
            ' Nothing without touching the table.
            If varName = "" Then
                Return Nothing
            End If

            nLocal = 10
            Return m_VarsTable.Get(varName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    'Che if variable exist in the semantic tree
    Public Function ExistVar(ByVal varName As String) As Boolean
        Dim nLocal As Integer
        Try
            nLocal = 10
            Return m_VarsTable.ContainsKey(varName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return False
    End Function

    'return all the variable that are actually in scope
    Public Function AllVarInScope(ByVal excludeInternalPrefix As Boolean) As FMVar()
        Dim nLocal As Integer
        Try
            'return the variable that are accessible to the
            'leave of the current scope
            Dim varList As New ArrayList
            nLocal = 10
            For Each k As String In m_VarsTable.AllUniqueScopeKeys()
                If String.IsNullOrEmpty(k) Then
                    Continue For
                End If

                nLocal = 30
                If (Not excludeInternalPrefix) OrElse _
                    Not k.StartsWith("_____RD_____INTERNAL_____RD_____") Then

                    Dim oVar As FMVar = Me.LookupVar(k)
                    If oVar Is Nothing Then
                        Continue For
                    End If

                    nLocal = 45
                    varList.Add(oVar)
                End If
            Next

            nLocal = 50
            Return varList.ToArray(GetType(FMVar))

        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        ' Reached only if ErrHandlerRaise returns after an exception. Callers then get
        ' Nothing, not an empty array.
        Return Nothing
    End Function

    Public Function VarExistInScope(VarName As String) As Boolean
        For Each k As String In m_VarsTable.AllUniqueScopeKeys()
            ' Compares case-insensitively, whatever comparison the table's own ContainsKey
            ' uses, so ExistVar and this method can disagree on case.
            If String.Compare(VarName, k, True) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function AllVariableNames() As String()
        Return m_VarsTable.AllUniqueScopeKeys
    End Function
    Public Function AllVariableNamesByType(TypeName As String) As String()
        Dim Result As New List(Of String)

        For Each k As String In m_VarsTable.AllUniqueScopeKeys()
            Dim oVar As FMVar = LookupVar(k)
            If oVar Is Nothing Then
                Continue For
            End If
            ' Both sides are lowercased, so this Like match ignores case whatever the Option
            ' Compare setting. A TypeName of "string*" matches variables typed "String" and
            ' "string[]".
            If oVar.TypeName.ToLowerInvariant Like TypeName.ToLowerInvariant Then
                Result.Add(k)
            End If
        Next
        Return Result.ToArray
    End Function

    ''' <summary>
    ''' With withOutInternalType False, the array holds every type in table order. With True, it
    ''' is shrunk to the non-internal count. If all types are internal, ReDim Preserve to -1
    ''' yields an empty array, not Nothing.
    ''' </summary>
    Public Function AllTypesName(withOutInternalType As Boolean) As String()
        Dim idx As Integer
        Dim nLocal As Integer
        Try
            Dim allTypes() As Object
            Dim ReturnValue() As String
            idx = 0
            nLocal = 100
            allTypes = m_TypesTable.AllValues

            ReDim ReturnValue(allTypes.Length - 1)
            For i As Integer = 0 To allTypes.Length - 1
                nLocal = 300
                Dim type As FMType = allTypes(i)
                nLocal = 350
                If withOutInternalType Then
                    If Not type.IsInternal Then
                        ReturnValue(idx) = type.Name
                        idx += 1
                    End If
                Else
                    ReturnValue(i) = type.Name
                End If
            Next

            If withOutInternalType Then
                nLocal = 400
                ' idx is the number of names kept. When idx is 0, the bound -1 gives a
                ' zero-length array.
                ReDim Preserve ReturnValue(idx - 1)
            End If
            nLocal = 500

            Return ReturnValue
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Only types whose isStructure is True are returned. A List is used, so no trimming is
    ''' needed.
    ''' </summary>
    Public Function AllStructureTypesName(withOutInternalType As Boolean) As String()
        Dim nLocal As Integer
        Try
            nLocal = 10
            Dim allTypes() As Object = m_TypesTable.AllValues
            Dim ReturnValue As New List(Of String)

            nLocal = 20
            For i As Integer = 0 To allTypes.Length - 1
                nLocal = 30
                Dim type As FMType = allTypes(i)

                nLocal = 40
                'is for structure
                If Not type.isStructure Then
                    Continue For
                End If

                nLocal = 50
                If withOutInternalType = True AndAlso type.IsInternal = True Then
                    Continue For
                End If

                nLocal = 60
                ReturnValue.Add(type.Name)
            Next
            nLocal = 70
            Return ReturnValue.ToArray
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns every type in the table, list and structure types included. Only the internal
    ''' filter applies. The array is always trimmed to the number kept, so an empty table gives
    ''' a zero-length array.
    ''' </summary>
    Public Function AllBaseTypes(withOutInternalType As Boolean) As FMType()
        Dim idx As Integer
        Dim nLocal As Integer
        Try
            Dim allTypes() As Object
            Dim ReturnValue() As FMType
            idx = 0
            nLocal = 100
            allTypes = m_TypesTable.AllValues

            ReDim ReturnValue(allTypes.Length - 1)
            For i As Integer = 0 To allTypes.Length - 1
                nLocal = 300
                Dim type As FMType = allTypes(i)
                nLocal = 350
                If withOutInternalType Then
                    If Not type.IsInternal Then
                        ReturnValue(idx) = type
                        idx += 1
                    End If
                Else
                    ReturnValue(idx) = type
                    idx += 1
                End If
            Next

            nLocal = 400
            ReDim Preserve ReturnValue(idx - 1)
            nLocal = 500

            Return ReturnValue
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    Public Function AllProfileNames() As String()
        Dim nLocal As Integer
        Try
            nLocal = 10
            Dim arrResult() As Object = m_ProfilesTable.AllValues
            Dim aNames(arrResult.Length - 1) As String

            nLocal = 30
            For i As Integer = 0 To arrResult.Length - 1
                nLocal = 40
                ' DirectCast requires every value in the profile table to be an FMProfile. Any
                ' other value throws and goes to ErrHandlerRaise.
                aNames(i) = DirectCast(arrResult(i), FMProfile).Name
            Next
            nLocal = 50

            Return aNames
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    Public Function AllProfiles() As FMProfile()
        Dim nLocal As Integer
        Try
            nLocal = 10
            Dim arrResult() As Object = m_ProfilesTable.AllValues
            Dim aprofiles(arrResult.Length - 1) As FMProfile

            nLocal = 30
            For i As Integer = 0 To arrResult.Length - 1
                nLocal = 40
                aprofiles(i) = DirectCast(arrResult(i), FMProfile)
            Next
            nLocal = 50

            Return aprofiles
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    'add a type into the context
    Public Sub AddType(ByVal type As FMType)
        Dim nLocal As Integer
        Try
            ' The type is stored under its name even when the name is empty. The automatic
            ' list type below is only created for a non-empty name.
            Dim typeName As String = CSafeStr(type.Name)

            'Add the type in the type environment
            'add also the some field
            nLocal = 10
            m_TypesTable.Add(typeName, type)

            nLocal = 20
            'manage array
            If typeName <> "" AndAlso type.HasArrayType Then
                Dim arrayTypeName As String = typeName & "[]"
                nLocal = 30
                Dim arrayType As FMType = FMType.NewListType(arrayTypeName, False, typeName)
                nLocal = 40
                m_TypesTable.Add(arrayTypeName, arrayType)
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Looups a type in the type system our the type system of our environment 
    Public Function LookupType(ByVal typeName As String) As FMType
        Dim nLocal As Integer
        Try
            If typeName = "" Then
                Return Nothing
            End If

            nLocal = 10
            Return m_TypesTable.Get(typeName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    ' Add a wildcat version of lookupType
    '   Returns a list of matching types
    Public Function LookupMatchingTypes(ByVal typeNameWithWillcard As String) As FMType()
        Dim nLocal As Integer
        Dim foundTypes As New List(Of FMType)
        Try
            'Treat the case we have been asked for a Empty type
            If typeNameWithWillcard = "" Then
                GoTo NormalExit
            End If

            nLocal = 10
            ' Manage a special case we have multiple type indicator ( separated by comma ============== 
            ' note that no white space is allually supported if defind the user should use the
            ' explicit text :  "And" "Or" "Not"
            If typeNameWithWillcard.Contains(",") Then
                nLocal = 20
                Dim multiHolder() As String
                multiHolder = typeNameWithWillcard.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                For Each multiName As String In multiHolder
                    nLocal = 30
                    ' A part never contains a comma after the split, so the recursion is only
                    ' one level deep.
                    foundTypes.AddRange(LookupMatchingTypes(multiName))
                Next
                GoTo NormalExit
            End If

            ' check the expected type is not simply what we need ( no wilcard )============== 

            Dim selectedType As FMType
            nLocal = 50
            ' The exact lookup runs first so that a plain name such as "integer[]" is found
            ' directly. Like treats "[" and "]" as a character list, so brackets in a pattern
            ' would not match the brackets in a list type name.
            If Not StringUtil.HasWillcards(typeNameWithWillcard) Then
                nLocal = 60
                selectedType = m_TypesTable.Get(typeNameWithWillcard)
                ' If we found that name add it and continue
                If selectedType IsNot Nothing Then
                    nLocal = 70
                    foundTypes.Add(selectedType)
                    GoTo NormalExit
                End If
            End If

            ' We have willcard in the pattern and we didn't found a single non wilcard match try them
            nLocal = 80
            ' Like compares with the file's Option Compare setting, which defaults to
            ' case-sensitive. Every key that matches is added, so "integer*" yields "integer",
            ' "integer[]" and "integer[][]".
            For Each key As String In m_TypesTable.AllKeys
                If key Like typeNameWithWillcard Then
                    nLocal = 90
                    foundTypes.Add(LookupType(key))
                End If
            Next
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

NormalExit:
        nLocal = 100
        Return foundTypes.ToArray
    End Function

    'Looups a type in the type system our the type system of our environment
    Public Function LookupType(ByVal eBaseType As Enumerate.TypeRD.E_BASETYPE) As FMType
        Dim nLocal As Integer
        Try
            'Treat the case we have been asked for a base type
            nLocal = 10
            ' Goes through the enum description, not GetPredefinedBaseTypeName. For string,
            ' integer, double, boolean and date, the registered type is found only if the
            ' description matches the lowercase name under the table's key comparison.
            Return LookupType(Enumerate.Support.GetDescriptionFromEnum(eBaseType))
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    'Return true if type is defined int type name
    Public Function ExistType(ByVal typeName As String) As Boolean
        If typeName = "" Then
            Return False
        End If

        'return true if the type was previously defined
        Return m_TypesTable.ContainsKey(typeName)
    End Function

    ' Add the same funtion but able to parse the above wilder card pattern
    'Return true if type is defined int type name
    Public Function ExistTypeEx(ByVal typeName As String, UseWillcard As Boolean) As Boolean
        Dim nLocal As Integer
        Try
            If typeName = "" Then
                Return False
            End If

            nLocal = 10
            ' Manage a special case we have multiple types
            If typeName.Contains(",") Then
                Dim multiHolder() As String
                multiHolder = typeName.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                For Each multiName As String In multiHolder
                    ' In thi use case the multiple types name are separated by a comma so space have to be kept
                    nLocal = 20
                    If ExistTypeEx(multiName, UseWillcard) = False Then
                        Return False
                    End If
                Next
                Return True
            End If

            '------------------------------------------------------------
            ' Here we have mono type holder type
            '------------------------------------------------------------
            If UseWillcard = False Then
                nLocal = 30
                Return Me.ExistType(typeName)
            End If

            '------------------------------------------------------------
            ' Here we have mono type pattern holder type ( with willcard )
            '------------------------------------------------------------
            nLocal = 40
            ' In wildcard mode a plain name is also run through Like, so a name with brackets
            ' such as "string[]" can fail here even though ExistType finds it.
            For Each key As String In m_TypesTable.AllKeys
                nLocal = 50
                If key Like typeName Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

    End Function

    ' Return true if the type is a struct
    Public Function IsStructuredType(ByVal typeName As String) As Boolean
        ' If ErrHandlerRaise returns after an exception, the function ends without Return and
        ' yields False.
        Try
            If typeName = "" Then
                Return False
            End If

            Dim ftype As FMType = LookupType(typeName)
            If ftype Is Nothing Then
                Return False
            End If

            Return ftype.isStructure
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    ' Return true if the type is a list
    Public Function IsListType(ByVal typeName As String) As Boolean
        Try
            If typeName = "" Then
                Return False
            End If

            Dim ftype As FMType = LookupType(typeName)
            If ftype Is Nothing Then
                Return False
            End If

            Return ftype.isList
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    'Ask a type if it is a base type or no
    Function IsBaseType(ByVal typeName As String) As Boolean
        Try
            If typeName = "" Then
                Return False
            End If

            Dim ftype As FMType = LookupType(typeName)
            If ftype Is Nothing Then
                Return False
            End If

            Return ftype.IsBaseType
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function
    'Ask a type if it is a base type or no
    Function IsBaseType(ByVal typeName As String, ByVal eBaseType As Enumerate.TypeRD.E_BASETYPE) As Boolean
        ' Empty and unknown type names give False before the base type is tested.
        Try
            If typeName = "" Then
                Return False
            End If

            Dim ftype As FMType = LookupType(typeName)
            If ftype Is Nothing Then
                Return False
            End If

            Return ftype.IsBaseType AndAlso ftype.baseType = eBaseType
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function


    'add a field into the structured type
    Public Sub AddField(ByVal typeName As String, ByVal field As FMField)
        AddField(typeName, field, False)
    End Sub

    ''' <summary>
    ''' A field list is keyed by type name and uses a ListDictionary with
    ''' CaseInsensitiveComparer. Field names are therefore unique regardless of case, and fields
    ''' enumerate in the order they were added. A replaced field keeps its position.
    ''' </summary>
    Public Sub AddField(ByVal typeName As String, ByVal field As FMField, ByVal DontReplace As Boolean)
        Dim nLocal As Integer
        Try
            If typeName Is Nothing Then
                typeName = ""
            End If

            'Get the list of field for a given type
            Dim fields As IDictionary
            nLocal = 100

            ' With DontReplace True, a new field list holding only this field is added under
            ' typeName, even when one already exists. Otherwise the existing list is updated
            ' in place.
            If m_FieldsTable.ContainsKey(typeName) = False OrElse DontReplace = True Then
                nLocal = 150
                fields = New System.Collections.Specialized.ListDictionary(New System.Collections.CaseInsensitiveComparer)

                nLocal = 180
                m_FieldsTable.Add(typeName, fields)
                fields.Add(field.Name, field)
            Else
                nLocal = 200
                fields = CType(m_FieldsTable.Get(typeName), IDictionary)
                ' "Width" and "width" count as the same field here, so the later definition
                ' overwrites the earlier one.
                If fields.Contains(field.Name) Then
                    'de already exist replace it
                    fields(field.Name) = field
                Else
                    'add it at the end of the list
                    fields.Add(field.Name, field)
                End If
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike AddField, a field whose name is already present is not replaced.
    ''' ListDictionary.Add throws on a duplicate key, and the exception goes to ErrHandlerRaise.
    ''' </summary>
    Public Sub AddFieldWithGlobalScope(ByVal typeName As String, ByVal field As FMField)
        Dim nLocal As Integer
        Try
            If typeName Is Nothing Then
                typeName = ""
            End If

            'Get the list of field for a given type
            Dim fields As IDictionary
            nLocal = 100

            If m_FieldsTable.ContainsKey(typeName) = False Then
                nLocal = 150
                fields = New System.Collections.Specialized.ListDictionary(New System.Collections.CaseInsensitiveComparer)

                nLocal = 180
                ' The new field list goes through AddWithGlobalScope, while AddField uses Add.
                m_FieldsTable.AddWithGlobalScope(typeName, fields)
            Else
                nLocal = 200
                fields = CType(m_FieldsTable.Get(typeName), IDictionary)
            End If
            fields.Add(field.Name, field)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'remove a field from the structured type
    Public Sub RemoveField(ByVal typeName As String, ByVal field As FMField)
        Dim nLocal As Integer
        Try
            If typeName Is Nothing Then
                typeName = ""
            End If

            'Get the list of field for a given type
            nLocal = 10
            ' Removing from an unknown type or an absent field is a silent no-op.
            If m_FieldsTable.ContainsKey(typeName) = False Then
                Return
            End If

            nLocal = 20
            Dim fields As IDictionary = CType(m_FieldsTable.Get(typeName), IDictionary)
            nLocal = 30
            If fields.Contains(field.Name) = False Then
                Return
            End If
            nLocal = 40
            'remove the field from the list of field
            fields.Remove(field.Name)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Sub RemoveField(ByVal typeName As String, ByVal fieldName As String)
        Dim nLocal As Integer
        Try
            If typeName Is Nothing Then
                typeName = ""
            End If

            'Get the list of field for a given type
            nLocal = 10
            If m_FieldsTable.ContainsKey(typeName) = False Then
                Return
            End If

            nLocal = 20
            Dim fields As IDictionary = CType(m_FieldsTable.Get(typeName), IDictionary)
            nLocal = 30
            If fields.Contains(fieldName) = False Then
                Return
            End If
            nLocal = 40
            'remove the field from the list of field
            fields.Remove(fieldName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Look if the field is available in our definition
    Public Function LookupField(ByVal typeName As String, ByVal fieldName As String) As FMField
        Dim nLocal As Integer
        Try
            'Get the list of field for a given type
            nLocal = 100
            Dim fields As IDictionary = CType(m_FieldsTable.Get(typeName), IDictionary)
            nLocal = 150
            If fields Is Nothing Then
                Return Nothing
            End If

            nLocal = 200
            ' The IDictionary indexer of a ListDictionary returns Nothing for a missing key,
            ' so an unknown field gives Nothing without an exception.
            Return CType(fields(fieldName), FMField)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    Public Function LookupFields(ByVal typeName As String) As FMField()
        Dim nLocal As Integer
        Try
            Dim foundField = New List(Of FMField)
            nLocal = 100
            Dim fields As IDictionary = CType(m_FieldsTable.Get(typeName), IDictionary)
            nLocal = 110
            If fields Is Nothing Then
                Return foundField.ToArray
            End If

            nLocal = 120
            For Each oField As FMField In fields.Values
                nLocal = 130
                foundField.Add(oField)
            Next
            nLocal = 200

            Return foundField.ToArray
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function


    Public Function LookupFields(ByVal type As FMType) As FMField()
        Dim nLocal As Integer
        Try
            Dim foundField = New List(Of FMField)
            ' Only structure types have fields here. Nothing, base types and list types give
            ' an empty array.
            If type Is Nothing OrElse type.isStructure = False Then
                Return foundField.ToArray
            End If

            nLocal = 100
            Dim fields As IDictionary = CType(m_FieldsTable.Get(type.Name), IDictionary)
            nLocal = 110
            If fields Is Nothing Then
                Return foundField.ToArray
            End If

            nLocal = 120
            For Each oField As FMField In fields.Values
                nLocal = 130
                foundField.Add(oField)
            Next
            nLocal = 200

            Return foundField.ToArray
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Precondition: typeName must have a field list. This method has no Nothing check, so
    ''' callers should confirm with LookupFieldsCount or ExistField first. The copy uses
    ''' OrdinalIgnoreCase so lookups stay case-insensitive, as in the source list.
    ''' </summary>
    Public Function LookupFieldsDict(ByVal typeName As String) As Dictionary(Of String, FMField)
        Dim nLocal As Integer
        Try
            nLocal = 10
            Dim fieldsDic As IDictionary = CType(m_FieldsTable.Get(typeName), IDictionary)
            nLocal = 20
            Dim fields As New Dictionary(Of String, FMField)(fieldsDic.Count, StringComparer.OrdinalIgnoreCase)
            nLocal = 30
            For Each oField As FMField In fieldsDic.Values
                nLocal = 40
                fields.Add(oField.Name, oField)
            Next
            nLocal = 50
            Return fields
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    Public Function LookupFieldNames(ByVal typeName As String) As String()
        Dim nLocal As Integer
        Try
            'Get the list of field for a given type
            nLocal = 100
            Dim fields As IDictionary = CType(m_FieldsTable.Get(typeName), IDictionary)
            nLocal = 110
            If fields Is Nothing Then
                Return New String() {}
            End If

            nLocal = 120
            Dim aNames As New List(Of String)

            nLocal = 130
            ' Goes through LookupFields so the names come out in the same insertion order as
            ' the fields.
            For Each oField As FMField In Me.LookupFields(typeName)
                nLocal = 140
                aNames.Add(oField.Name)
            Next
            nLocal = 200
            Return aNames.ToArray
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 both for a type without fields and, if ErrHandlerRaise returns, after an
    ''' exception, since a Function with no Return yields Integer's default.
    ''' </summary>
    Public Function LookupFieldsCount(ByVal typeName As String) As Integer
        Dim nLocal As Integer
        Try
            'Get the list of field for a given type
            nLocal = 100
            Dim fields As IDictionary = CType(m_FieldsTable.Get(typeName), IDictionary)
            nLocal = 150
            If fields Is Nothing Then
                Return 0
            End If

            nLocal = 200
            Return fields.Count
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    'Do a full lookup of a field lookup type in the main type symbol
    ' table and all secondary containion symbol table
    Public Function LookupFieldType(ByVal typeName As String, _
                                    ByVal fieldName As String) As FMType
        Dim nLocal As Integer
        Try
            'Look if the field is available in our definition
            nLocal = 10
            ' A field whose TypeName is not registered yields Nothing, the same as a missing
            ' field.
            Dim field As FMField = LookupField(typeName, fieldName)
            nLocal = 20
            If field Is Nothing Then
                Return Nothing
            End If

            nLocal = 30
            Return LookupType(field.TypeName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    Public Function ExistField(ByVal typeName As String, ByVal fieldName As String) As Boolean
        Dim nLocal As Integer
        Try
            nLocal = 10
            Dim field As FMField = LookupField(typeName, fieldName)
            nLocal = 20
            If field Is Nothing Then
                Return False
            End If

            Return True
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return False
    End Function

    'Add a new profile into the semantic env
    Public Sub AddProfile(ByVal profile As FMProfile)
        Try
            m_ProfilesTable.Add(profile.Name, profile)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Look for a profile in the semantic env
    Public Function LookupProfile(ByVal profileName As String) As FMProfile
        Dim nLocal As Integer
        Try
            nLocal = 10
            Return m_ProfilesTable.Get(profileName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function


    Public Function ExistProfile(ByVal profileName As String) As Boolean
        Dim nLocal As Integer
        Try
            nLocal = 10
            Return m_ProfilesTable.ContainsKey(profileName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return False
    End Function

    'Add a functions to your semantic tree
    Public Sub AddFunction(ByVal func As FMFunction)
        Try
            ' A function name the table already knows is ignored, so the first registration
            ' stays.
            If m_FunctionsTable.ContainsKey(func.FuncName) Then
                Return
            End If

            m_FunctionsTable.Add(func.FuncName, func)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Lookup a function in the sematic stack
    Public Function LookupFunction(ByVal funcName As String) As FMFunction
        Dim nLocal As Integer
        Try
            nLocal = 10
            Return CType(m_FunctionsTable.Get(funcName), FMFunction)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    'Lookup a function in the sematic stack
    Public Function ExistFunction(ByVal funcName As String) As Boolean
        Dim nLocal As Integer
        Try
            nLocal = 10
            Return m_FunctionsTable.ContainsKey(funcName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return False
    End Function

    Public Function AllFunctionNames() As String()
        Dim nLocal As Integer
        Try
            nLocal = 10
            Dim arrResult() As Object = m_FunctionsTable.AllValues
            Dim aNames(arrResult.Length - 1) As String

            nLocal = 30
            For i As Integer = 0 To arrResult.Length - 1
                nLocal = 40
                aNames(i) = DirectCast(arrResult(i), FMFunction).FuncName
            Next
            nLocal = 50

            Return aNames
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    'Put the Me value into the table
    Public Sub AddMeVar(ByVal type As FMType)
        Try
            ' A Nothing type is ignored, so the previous me type and description stay in
            ' place.
            If type Is Nothing Then
                Return
            End If

            ' The me, parent, root, bom, param and idx types live in their own table under
            ' fixed tags, so these tags never clash with user variable names.
            m_MeParentRootBomTable.Add(ME_TAG, type)
            ' This overload always clears the description. Use the three-argument overload to
            ' keep one.
            m_MeDescription = ""
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Sub AddMeVar(ByVal type As FMType, ReplaceLast As Boolean, Description As String)
        Try
            If type Is Nothing Then
                Return
            End If

            m_MeParentRootBomTable.Add(ME_TAG, type, ReplaceLast)
            ' The description is set even when ReplaceLast is False, so MeDescription always
            ' belongs to the most recent call.
            m_MeDescription = Description
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Put the index type (idx) into the table
    Public Sub AddIndexVar(ByVal type As FMType)
        Try
            If type Is Nothing Then
                Return
            End If
            m_MeParentRootBomTable.Add(INDEX_TAG, type)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Sub AddIndexVar(ByVal type As FMType, ReplaceLast As Boolean)
        Try
            If type Is Nothing Then
                Return
            End If
            m_MeParentRootBomTable.Add(INDEX_TAG, type, ReplaceLast)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Put the parent value into the table
    Public Sub AddParentVar(ByVal type As FMType)
        Try
            If type Is Nothing Then
                Return
            End If

            m_MeParentRootBomTable.Add(PARENT_TAG, type)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub


    'Put the root value into the table
    Public Sub AddRootVar(ByVal type As FMType)
        Try
            If type Is Nothing Then
                Return
            End If
            m_MeParentRootBomTable.Add(ROOT_TAG, type)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Put the Bom value into the table
    Public Sub AddBomVar(ByVal type As FMType)
        Try
            If type Is Nothing Then
                Return
            End If
            m_MeParentRootBomTable.Add(BOM_TAG, type)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Put the param value into the table
    Public Sub AddParamVar(ByVal type As FMType)
        Try
            If type Is Nothing Then
                Return
            End If
            m_MeParentRootBomTable.Add(PARAM_TAG, type)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Look for the me instance in the semantic tree
    Public Function LookupMeVar() As FMType
        ' TryCast gives Nothing both when the tag is absent and when the stored value is not
        ' an FMType.
        Return TryCast(m_MeParentRootBomTable.Get(ME_TAG), FMType)
    End Function

    'Return the type of the element if we are in a list or
    Public Function LookupIndexVar() As FMType
        Return TryCast(m_MeParentRootBomTable.Get(INDEX_TAG), FMType)
    End Function

    'Look for the parent instance in the semantic tree
    Public Function LookupParentVar() As FMType
        Return TryCast(m_MeParentRootBomTable.Get(PARENT_TAG), FMType)
    End Function

    'Look for the root instance in the semantic tree
    Public Function LookupRootVar() As FMType
        Return TryCast(m_MeParentRootBomTable.Get(ROOT_TAG), FMType)
    End Function

    'Look for the bom instance in the semantic tree
    Public Function LookupBomVar() As FMType
        Return TryCast(m_MeParentRootBomTable.Get(BOM_TAG), FMType)
    End Function

    'Look for the param instance in the semantic tree
    Public Function LookupParamVar() As FMType
        Return TryCast(m_MeParentRootBomTable.Get(PARAM_TAG), FMType)
    End Function

    'Open a new semantic scope
    Public Sub EnterScope()
        Try
            ' All six tables are entered together so they stay at the same depth. Each
            ' EnterScope must be matched by one LeaveScope. If a call throws partway, the
            ' later tables are not entered.
            m_MeParentRootBomTable.EnterScope()
            m_VarsTable.EnterScope()
            m_TypesTable.EnterScope()
            m_FieldsTable.EnterScope()
            m_ProfilesTable.EnterScope()
            m_FunctionsTable.EnterScope()
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'leave the actual semantic scope
    Public Sub LeaveScope()
        Try
            ' Leaves the six tables in the same order EnterScope entered them. Must stay
            ' paired with EnterScope so no table is left a level off.
            m_MeParentRootBomTable.LeaveScope()
            m_VarsTable.LeaveScope()
            m_TypesTable.LeaveScope()
            m_FieldsTable.LeaveScope()
            m_ProfilesTable.LeaveScope()
            m_FunctionsTable.LeaveScope()
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    'Allocate a new instance of a specific
    'fmtype.... This object have the default value
    'of an uninitialiazed type with structure and list recursivly
    ' initialised
    '
    ' empty means that non generated required value are setted to =EMPTY
    ' with Info has special id information
    Public Function GetEmptyFMValue(ByVal type As FMType) As FMValue
        ' The False flag asks FMType for empty values: required values that would be generated
        ' are left unset. Structures and lists are initialised recursively.
        Return FMType.GetEmptyFMValue(type, Me, False)
    End Function

    'Allocate a new instance of a specific
    Public Function GetEmptyFMValue(ByVal type As String) As FMValue
        ' An unknown type name is passed on as Nothing. The result then depends on how
        ' FMType.GetEmptyFMValue handles Nothing.
        Return FMType.GetEmptyFMValue(LookupType(type), Me, False)
    End Function

    'Allocate a new instance of a specific default value
    'of an uninitialiazed type with structure and list recursivly
    ' initialised

    ' Default mean that the value requested is auto generated ( ID for instance )
    ' is by default generated
    Public Function GetDefaultFMValue(ByVal type As FMType) As FMValue
        Return FMType.GetEmptyFMValue(type, Me, True)
    End Function

    Public Function GetDefaultFMValue(ByVal type As String) As FMValue
        Return FMType.GetEmptyFMValue(LookupType(type), Me, True)

    End Function
    Public Sub SetCompilerStatus(result As GardeFen.Configurator.RDAppContext.ResultItem)
        ' A failed result marks the environment sick and keeps its message. Success clears
        ' both, so the status always reflects only the last compile.
        If result.IsFail Then
            m_IsSick = True
            m_LastCompileStatus = result.Msg("Generic compiler error, try process checker.")
        Else
            m_IsSick = False
            m_LastCompileStatus = ""
        End If
    End Sub
    Public ReadOnly Property IsSick As Boolean
        Get
            Return m_IsSick
        End Get
    End Property

    Public ReadOnly Property LastCompileStatus As String
        Get
            Return m_LastCompileStatus
        End Get
    End Property

End Class
