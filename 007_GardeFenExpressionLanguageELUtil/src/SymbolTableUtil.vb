' Builds, once per process, a case-insensitive table that maps each function name of the
' expression language to a FunctionEntry holding its description, category, return type, argument
' names and types, flags and license level. The shared constructor fills the table in three
' passes. The first adds public static methods of RDBasicFunctions found by reflection, and the
' second adds public static methods of "RD"-prefixed classes in an optional CustomFunctions.dll.
' The third adds a fixed set of entries built by hand. Reflected methods go through AddFunction,
' which turns a method's attributes and parameters into an entry. After construction, semantic
' lookup, runtime lookup, the function listing and the XML export all read this same shared table.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELRDBasicFunctions
Imports GardeFen.VisualBasic.Utility

''' <summary>
''' Holds only shared state, and the instance constructor has an empty body, so all registration
''' happens in the shared constructor before any member is first used.
''' </summary>
Public Class SymbolTableUtil

    ''' <summary>
    ''' Maps a function name to its FunctionEntry using OrdinalIgnoreCase, so "count" and "COUNT"
    ''' are the same key, and adding a name that differs only in case throws like any other
    ''' duplicate.
    ''' </summary>
    Private Shared ReadOnly m_SymFunctions As Hashtable
    ''' <summary>
    ''' Instances of the extension classes created from CustomFunctions.dll, kept for the life of
    ''' the process; it stays Nothing when no extension class is found.
    ''' </summary>
    Private Shared m_CustomLibs As List(Of Object)

    Public Sub New(ByVal LightPlayerMode As Boolean)

    End Sub

    ''' <summary>
    ''' Runs once before the class is first used. Basic functions are registered before extension
    ''' functions, so an extension method whose name matches a basic function is rejected inside
    ''' AddFunction and the basic entry is kept.
    ''' </summary>
    Shared Sub New()
        Try
10:         m_SymFunctions = New Hashtable(512, StringComparer.OrdinalIgnoreCase)

20:         AddRDBasicFunctions()

25:         AddRDCustomFunctions(AppDomain.CurrentDomain.BaseDirectory)
30:         ' System module functions
            ' The hand-built entries below are added straight to the Hashtable and are not guarded
            ' one by one. If a reflected or extension function already holds one of these names,
            ' Add throws and control jumps to the catch at the end. Every registration after that
            ' point in this list is then skipped.
            AddCountFunction()
            AddCountByExpFunction()
            AddExistByExpFunction()
            AddIndexOfFunction()
            AddIndexOfByExpFunction()
            AddIndexesOfByExpFunction()
            AddFilterByExpFunction()
            AddExecOnValuesFunction()
            AddContainsFunction()
            AddEvalFunction()
            AddCallFunction()
            AddIsSystemProcessFunction()
            AddIsSubprocessFunction()
            AddIsMainprocessFunction()
            AddIsDebugModeFunction()
            AddIsRasModeFunction()

40:         AddProcPathFunction()
            AddProcNameFunction()
            AddProcFileFunction()
            AddWebRootPathFunction()
            AddWebCssPathFunction()
            AddWebImagesPathFunction()
            AddWebTemplatesPathFunction()
            AddEdmPathFunction()

50:         ' Misc module functions
            AddIIFFunction()

            ' Process, web and trace module functions
            AddContextIdFunction()
            AddWebPlayerUrlFunction()
            AddWebUserAgentFunction()
            AddProcLogFunction()
            AddProcSpoolFunction()

70:
80:
90:
100:
        Catch ex As Exception
            ' Any failure that escapes the per-method guard in AddFunction ends up here, reported
            ' with an empty context string.
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Covers the usual case, where the expression-language name and the .NET method name are the
    ''' same string.
    ''' </summary>
    Private Shared Sub AddFunction(ByVal sRDBasicFunctionName As String, ByVal oVBNETType As Type)
        AddFunction(sRDBasicFunctionName, oVBNETType, sRDBasicFunctionName)
    End Sub

    ''' <summary>
    ''' Builds one FunctionEntry from a public static method of oVBNETType and stores it under
    ''' sRDBasicFunctionName. The method is looked up by sRDBasicFunctionName, while
    ''' sVBNETMethodName is only stored in the entry. Every failure is caught and reported with
    ''' "Func=" and the name, so one bad method does not stop the caller's loop; this includes a
    ''' missing method and a duplicate name.
    ''' </summary>
    Private Shared Sub AddFunction(ByVal sRDBasicFunctionName As String, ByVal oVBNETType As Type, ByVal sVBNETMethodName As String)
        Try
10:         Dim oReflectionBindingFlag As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.InvokeMethod
            Dim oMethodInfo As MethodInfo
            ' For an overloaded name, GetMethod with binding flags throws, so those names take the
            ' retry below, which passes no flags.
            Try
20:             oMethodInfo = oVBNETType.GetMethod(sRDBasicFunctionName, oReflectionBindingFlag)
            Catch exBindingFlag As Exception
                ' see for example rd_find, where Find has overrides and .CurrentCulture, .GetMethod throws ambiguos method error, so fallback to old method, with less case sensitive binding flag
25:             oMethodInfo = oVBNETType.GetMethod(sRDBasicFunctionName)
            End Try
            ' If no public method of that name exists, oMethodInfo is Nothing and this first
            ' attribute read throws, which sends the function name to the catch below.
            Dim sFunctionDescription As String = GetDescriptionFromMethod(oMethodInfo)
            Dim sFunctionCategory As String = GetCategoryFromMethod(oMethodInfo)
            Dim iLicenseLevel As Integer = GetLicenseLevelFromMethod(oMethodInfo)
            Dim fmValueReturnTypeName As String = GetFMValueReturnTypeFromMethod(oMethodInfo)
50:         Dim eFunctionReturnType As E_BASETYPE = FMType.DotNetType2BaseType(oMethodInfo.ReturnType)
            ' A non-empty FMValueReturnType attribute overrides the reflected return type: the
            ' entry becomes _RDFMTypedValue_Type and also carries the attribute's type name.
            If fmValueReturnTypeName <> "" Then eFunctionReturnType = E_BASETYPE._RDFMTypedValue_Type
60:         Dim oPars As ParameterInfo() = oMethodInfo.GetParameters
            Dim lstParamName As New List(Of String)()
            Dim lstParamType As New List(Of E_BASETYPE)
            Dim sParName As String = ""
            Dim eParType As E_BASETYPE = E_BASETYPE._String_Type
            Dim bHasRuntimeEnv As Boolean

70:         For i As Integer = 0 To oPars.GetLength(0) - 1
                sParName = oPars(i).Name
                eParType = FMType.DotNetType2BaseType(oPars(i).ParameterType)
                ' Parameters that map to _RDFMRuntimeEnv_Type are left out of the visible argument
                ' lists and only recorded through HasRuntimeEnv. For example, a method with such a
                ' parameter followed by text As String and n As Integer yields ArgsName {"text",
                ' "n"}, two argument types, and HasRuntimeEnv True.
                If eParType = E_BASETYPE._RDFMRuntimeEnv_Type Then
                    bHasRuntimeEnv = True
                Else
                    lstParamName.Add(sParName)
                    lstParamType.Add(eParType)
                End If
            Next

80:         Dim funcEntry As New FunctionEntry(sRDBasicFunctionName, sFunctionDescription, sFunctionCategory, eFunctionReturnType, lstParamName.ToArray(), lstParamType.ToArray(), oVBNETType, sVBNETMethodName, fmValueReturnTypeName)
90:         If oPars.Length > 0 Then
                ' Only the last .NET parameter is examined. A ParamArray can only be last, and a
                ' trailing Optional marks the entry with HasOptionalParam. This index still counts
                ' a runtime environment parameter if that parameter is the last one.
                Dim par As ParameterInfo = oPars(oPars.Length - 1)
                If par.ParameterType.IsArray Then
                    Dim attrs = par.GetCustomAttributes(GetType(ParamArrayAttribute), False)
                    If attrs.Length = 1 AndAlso TypeOf attrs(0) Is ParamArrayAttribute Then
                        funcEntry.HasParamarray = True
                    End If
                End If
                If par.IsOptional Then
                    funcEntry.HasOptionalParam = True
                End If
            End If
            If bHasRuntimeEnv Then
                funcEntry.HasRuntimeEnv = True
            End If
            ' GetLicenseLevelFromMethod returns 0 when the attribute is missing, and a 0 leaves
            ' the entry's own default level untouched.
            If iLicenseLevel > 0 Then funcEntry.LicenseLevel = iLicenseLevel
100:        m_SymFunctions.Add(sRDBasicFunctionName, funcEntry)
        Catch ex As Exception
            ' Duplicate keys also land here, because Hashtable.Add throws ArgumentException when
            ' the name, ignoring case, is already present; the earlier entry is kept.
            VBNetUtility.ErrHandlerRaise(ex, "Func=" & sRDBasicFunctionName)
        End Try
    End Sub

    ''' <summary>
    ''' Registers every public static method of RDBasicFunctions that returns a value; Subs are
    ''' skipped because their return type is Void. GetMethods lists each overload separately, so an
    ''' overloaded name reaches AddFunction once per overload. The first call registers the name,
    ''' and each later call fails on the duplicate key and is reported inside AddFunction.
    ''' </summary>
    Private Shared Sub AddRDBasicFunctions()
        Dim oMethods As MethodInfo()
        Dim methodName As String = ""
        Try
10:         oMethods = GetType(RDBasicFunctions).GetMethods(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.InvokeMethod)
20:         For Each oMethod As MethodInfo In oMethods
                If oMethod.ReturnType Is GetType(Void) Then
                Else
30:                 methodName = oMethod.Name
40:                 AddFunction(methodName, GetType(RDBasicFunctions))
                End If
            Next
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads optional extension functions from CustomFunctions.dll. The file is looked for in the
    ''' folder given by EnvSettings.RD_EXTENSIONSPATH, or in extFolder when that setting is empty;
    ''' the shared constructor passes the application base directory. Each public, non-sealed class
    ''' whose name starts with "RD" is created with Activator.CreateInstance, which needs a public
    ''' parameterless constructor. Each public static method declared on that class is then
    ''' registered through AddFunction under its own name.
    ''' </summary>
    Private Shared Sub AddRDCustomFunctions(ByVal extFolder As String)
        ' Static local that keeps its value between calls. Once a load attempt stops early because
        ' there is no file, no assembly or no RD classes, any later call returns at once.
        Static k As Boolean
        Dim oMethods As MethodInfo()
        Dim methodName As String = ""
        Dim oTypeList As List(Of Type)

        Try
            If k Then
                Exit Sub
            End If
            Dim sAppName As String = ""
            Dim sExtDLLFilename As String = ""
10:         sAppName = EnvSettings.RD_EXTENSIONSPATH
            ' Example: with RD_EXTENSIONSPATH empty and a base directory of C:\App\, Path.Combine
            ' gives C:\App\CustomFunctions.dll.
            If sAppName = "" Then
15:             sAppName = extFolder
            End If
20:         sExtDLLFilename = Path.Combine(sAppName, "CustomFunctions.dll")

25:         If Not VBNetUtility.FileExist(sExtDLLFilename) Then
                k = True
                Return
            End If

            VBNetUtility.RD_DEBUG("RDBasic extension DLL found: " & sExtDLLFilename)

30:         Dim oAssembly As Assembly = Reflection.Assembly.LoadFile(sExtDLLFilename)
            ' Is it a valid ScriptEngine assembly?
            If oAssembly Is Nothing Then
                k = True
                Return
            End If

            ' Candidate classes are gathered first, so the case with no matching class can exit
            ' before m_CustomLibs is created.
            oTypeList = New List(Of Type)
35:         For Each oType As Type In oAssembly.GetTypes()
                ' If the type is a class then add this function to our list
                If oType.IsClass And oType.IsPublic And Not oType.IsSealed Then
                    ' The prefix test is case-sensitive, so a class named Rdx is skipped. The
                    ' sealed check above also excludes VB Modules and C# static classes, since
                    ' both compile as sealed types.
                    If oType.Name.StartsWith("RD") Then
                        VBNetUtility.RD_DEBUG("RDBasic class added: " & oType.Name, 2)
40:                     oTypeList.Add(oType)
                    End If
                End If
            Next

50:         If oTypeList.Count = 0 Then
                VBNetUtility.RD_DEBUG("Unable to find any public class named RD*")
                k = True
                Return
            End If

            Dim oStandardEntryPoint As Type = Nothing
60:         m_CustomLibs = New List(Of Object)

70:         For Each oStandardEntryPoint In oTypeList
                ' Create an instance of the entry point class
80:             Dim oEntryPoint As Object = Activator.CreateInstance(oStandardEntryPoint)
90:             m_CustomLibs.Add(oEntryPoint)
100:            oMethods = oEntryPoint.GetType().GetMethods(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.InvokeMethod)
                ' Unlike AddRDBasicFunctions, no Void filter is applied here, so Subs are passed
                ' to AddFunction as well. Any method whose name clashes with an already registered
                ' function is reported and skipped there.
                Dim oMethod As MethodInfo
110:            For Each oMethod In oMethods
                    methodName = oMethod.Name
120:                AddFunction(methodName, oEntryPoint.GetType())
                    VBNetUtility.RD_DEBUG("RDBasic method added: " & methodName, 2)
                Next
            Next

        Catch ex As Exception
            ' Exceptions from LoadFile, GetTypes or CreateInstance land here; functions from
            ' classes processed before the failure stay registered.
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first DescriptionAttribute declared directly on the method (inherit is False) and
    ''' returns "" when there is none.
    ''' </summary>
    Public Shared Function GetDescriptionFromMethod(ByVal oMethod As MethodInfo) As String
        Dim attrs As DescriptionAttribute() = CType(oMethod.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        If attrs.Length > 0 Then
            Return attrs(0).Description
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same pattern for CategoryAttribute; a method without one gets the category "", which becomes
    ''' its own group in the XML export.
    ''' </summary>
    Public Shared Function GetCategoryFromMethod(ByVal oMethod As MethodInfo) As String
        Dim attrs As CategoryAttribute() = CType(oMethod.GetCustomAttributes(GetType(CategoryAttribute), False), CategoryAttribute())
        If attrs.Length > 0 Then
            Return attrs(0).Category
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the TierLevel of the first LicenseLevelAttribute, or 0 when absent, which
    ''' AddFunction treats as "keep the default".
    ''' </summary>
    Public Shared Function GetLicenseLevelFromMethod(ByVal oMethod As MethodInfo) As Integer
        Dim attrs As LicenseLevelAttribute() = CType(oMethod.GetCustomAttributes(GetType(LicenseLevelAttribute), False), LicenseLevelAttribute())
        If attrs.Length > 0 Then
            Return attrs(0).TierLevel
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' String.Empty means no override, and AddFunction then keeps the return type derived from the
    ''' .NET signature.
    ''' </summary>
    Public Shared Function GetFMValueReturnTypeFromMethod(ByVal oMethod As MethodInfo) As String
        Dim attrs As FMValueReturnTypeAttribute() = CType(oMethod.GetCustomAttributes(GetType(FMValueReturnTypeAttribute), False), FMValueReturnTypeAttribute())
        If attrs.Length > 0 Then
            Return attrs(0).Typename
        Else
            Return String.Empty
        End If
    End Function

#Region "RDBasic Syntax"

#Region "System module"

    ''' <summary>
    ''' The hand-built entries start here. Unlike reflected entries, they pass no .NET type or
    ''' method name to FunctionEntry, and their argument lists are written out literally. The first
    ''' argument name is the enum's description text, so changing that description renames the
    ''' argument in signatures and in the XML export.
    ''' </summary>
    Private Shared Sub AddCountFunction()
        Dim funcEntry As New FunctionEntry("Count", "Gets the number of elements actually contained in the " + Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type), "Data/Lists", _
                                              E_BASETYPE._Number_Type, _
                                              New String() {Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type)}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type})
        m_SymFunctions.Add("Count", funcEntry)
    End Sub

    Private Shared Sub AddCountByExpFunction()
        Dim funcEntry As New FunctionEntry("CountByExp", "Return the number of elements in a list of structure that validate the boolean expression (Expression tip: ""Me.code=1"")", "Data/Lists", _
                                              E_BASETYPE._Number_Type, _
                                              New String() {Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type), "expression"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type, E_BASETYPE._String_Type})
        ' Levels set by hand in this section range from 1 to 3; Count, IndexOf and Contains set
        ' none and keep the entry default.
        funcEntry.LicenseLevel = 1
        m_SymFunctions.Add("CountByExp", funcEntry)
    End Sub

    Private Shared Sub AddExistByExpFunction()
        Dim funcEntry As New FunctionEntry("ExistByExp", "Return true if exist an elements in a list of structure that validate the boolean expression (Expression tip: ""Me.code=1"")", "Data/Lists", _
                                              E_BASETYPE._Bool_Type, _
                                              New String() {Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type), "expression"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type, E_BASETYPE._String_Type})
        funcEntry.LicenseLevel = 1
        m_SymFunctions.Add("ExistByExp", funcEntry)
    End Sub

    Private Shared Sub AddIndexOfFunction()
        Dim funcEntry As New FunctionEntry("IndexOf", "Return index position of element contained in the " + Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type) + " (starting position is 0)", "Data/Lists", _
                                              E_BASETYPE._Number_Type, _
                                              New String() {Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type), "element"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type, E_BASETYPE._String_Type})
        m_SymFunctions.Add("IndexOf", funcEntry)
    End Sub

    Private Shared Sub AddIndexOfByExpFunction()
        Dim funcEntry As New FunctionEntry("IndexOfByExp", "Return index position of the first element in a list of structure that validate the boolean expression (Expression tip: ""Me.code=1"")", "Data/Lists", _
                                              E_BASETYPE._Number_Type, _
                                              New String() {Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type), "expression", "startindex"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type, E_BASETYPE._String_Type, E_BASETYPE._Number_Type})
        ' startindex is a third, numeric argument here and in IndexesOfByExp, unlike the
        ' two-argument CountByExp and ExistByExp.
        funcEntry.LicenseLevel = 2
        m_SymFunctions.Add("IndexOfByExp", funcEntry)
    End Sub

    Private Shared Sub AddIndexesOfByExpFunction()
        Dim funcEntry As New FunctionEntry("IndexesOfByExp", "Return the list of index positions of the elements in a list of structure that validate the boolean expression (Expression tip: ""Me.code=1"")", "Data/Lists", _
                                              E_BASETYPE._List_Type, _
                                              New String() {"list", "expression", "startindex"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type, E_BASETYPE._String_Type, E_BASETYPE._Number_Type})
        funcEntry.LicenseLevel = 2
        m_SymFunctions.Add("IndexesOfByExp", funcEntry)
    End Sub

    Private Shared Sub AddFilterByExpFunction()
        ' FilterByExp types its first argument as any value (_RDFMValue_Type) rather than as a
        ' collection, and takes its options string as the third argument.
        Dim funcEntry As New FunctionEntry("FilterByExp", "Return the sublist containing only the items in the list that validate the boolean expression (Expression tip: ""Me.code=1""), See Help for advanced options (INDEXLIST=var)(ITEMBYEXP)", "Data/Lists", _
                                              E_BASETYPE._RDFMValue_Type, _
                                              New String() {"list", "expression", "options"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMValue_Type, E_BASETYPE._String_Type, E_BASETYPE._String_Type})
        funcEntry.LicenseLevel = 2
        m_SymFunctions.Add("FilterByExp", funcEntry)
    End Sub

    Private Shared Sub AddExecOnValuesFunction()
        Dim funcEntry As New FunctionEntry("ExecOnValues", "Execute a specific function on each element value (Me, Me_Idx) of a list or each field value of a structure. Expression tip: ""Me+1"", Options: (TYPE=integer,double)(PARALLEL)", "Data/Lists", _
                                              E_BASETYPE._RDFMValue_Type, _
                                              New String() {"value", "expression", "options"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type, E_BASETYPE._String_Type, E_BASETYPE._String_Type})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("ExecOnValues", funcEntry)
    End Sub

    Private Shared Sub AddContainsFunction()
        Dim funcEntry As New FunctionEntry("Contains", "Return true if element is present in " + Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type), "Data/Lists", _
                                              E_BASETYPE._Bool_Type, _
                                              New String() {Support.GetDescriptionFromEnum(E_SUBTYPE._Collection_Type), "element"}, _
                                              New E_BASETYPE() {E_BASETYPE._RDFMCollection_Type, E_BASETYPE._String_Type})
        m_SymFunctions.Add("Contains", funcEntry)
    End Sub

    Private Shared Sub AddEvalFunction()
        Dim funcEntry As New FunctionEntry("Eval", "Evaluate an RDBasic expression contained in a string variable, Use C$<constant> to evaluate a structured constant", "System", _
                                                E_BASETYPE._RDFMValue_Type, _
                                                New String() {"varname"}, _
                                                New E_BASETYPE() {E_BASETYPE._String_Type})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("Eval", funcEntry)
    End Sub

    Private Shared Sub AddCallFunction()
        ' Among the hand-built entries, only Call is marked HasOptionalParam, set through the With
        ' initializer, which marks its trailing options argument as optional.
        Dim funcEntry As New FunctionEntry("Call", "Call an RDBasic function by name with input parameter returning the result value", "System", _
                                                E_BASETYPE._RDFMValue_Type, _
                                                New String() {"funcname", "input", "options"}, _
                                                New E_BASETYPE() {E_BASETYPE._String_Type, E_BASETYPE._RDFMValue_Type, E_BASETYPE._String_Type}) With {.HasOptionalParam = True}
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("Call", funcEntry)
    End Sub
    ''' <summary>
    ''' From here through EdmPath, each entry takes no arguments, so both the name and the type
    ''' arrays are empty.
    ''' </summary>
    Private Shared Sub AddIsSystemProcessFunction()
        Dim funcEntry As New FunctionEntry("IsSystemProcess", "Return is the current process is system process (without web user interface)", "System", _
                                                E_BASETYPE._Bool_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("IsSystemProcess", funcEntry)
    End Sub
    Private Shared Sub AddIsSubprocessFunction()
        Dim funcEntry As New FunctionEntry("IsSubProcess", "Return is the current process is running as a subprocess", "System", _
                                                E_BASETYPE._Bool_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("IsSubProcess", funcEntry)
    End Sub
    Private Shared Sub AddIsMainprocessFunction()
        Dim funcEntry As New FunctionEntry("IsMainProcess", "Return is the current process is running as a main process", "System", _
                                                E_BASETYPE._Bool_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("IsMainProcess", funcEntry)
    End Sub
    Private Shared Sub AddIsDebugModeFunction()
        Dim funcEntry As New FunctionEntry("IsDebugMode", "Return is the current process is running in debug mode (designer)", "System", _
                                                E_BASETYPE._Bool_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("IsDebugMode", funcEntry)
    End Sub
    Private Shared Sub AddIsRasModeFunction()
        Dim funcEntry As New FunctionEntry("IsRasMode", "Return is the current process is running in ras mode (spawned by remote web user)", "System", _
                                                E_BASETYPE._Bool_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("IsRasMode", funcEntry)
    End Sub
    Private Shared Sub AddProcPathFunction()
        Dim funcEntry As New FunctionEntry("ProcPath", "Return the pathname of currently loaded process", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("ProcPath", funcEntry)
    End Sub
    Private Shared Sub AddProcNameFunction()
        Dim funcEntry As New FunctionEntry("ProcName", "Return the name of currently loaded process", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("ProcName", funcEntry)
    End Sub
    Private Shared Sub AddProcFileFunction()
        Dim funcEntry As New FunctionEntry("ProcFile", "Return the filename of currently loaded process", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("ProcFile", funcEntry)
    End Sub
    Private Shared Sub AddWebRootPathFunction()
        Dim funcEntry As New FunctionEntry("WebRootPath", "Return the pathname of currently configured WebPlayer root folder", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("WebRootPath", funcEntry)
    End Sub
    Private Shared Sub AddWebCssPathFunction()
        Dim funcEntry As New FunctionEntry("WebCssPath", "Return the pathname of currently configured WebPlayer css folder", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("WebCssPath", funcEntry)
    End Sub
    Private Shared Sub AddWebImagesPathFunction()
        Dim funcEntry As New FunctionEntry("WebImagesPath", "Return the pathname of currently configured WebPlayer images folder", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("WebImagesPath", funcEntry)
    End Sub
    Private Shared Sub AddWebTemplatesPathFunction()
        Dim funcEntry As New FunctionEntry("WebTemplatesPath", "Return the pathname of currently configured WebPlayer templates folder", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("WebTemplatesPath", funcEntry)
    End Sub
    Private Shared Sub AddEdmPathFunction()
        Dim funcEntry As New FunctionEntry("EdmPath", "Return the pathname of currently configured edm datasource", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("EdmPath", funcEntry)
    End Sub

#End Region

#Region "Misc module"
    ''' <summary>
    ''' Both branch values are typed _RDFMValue_Type, so either can be a value of any type, while
    ''' the condition must be _Bool_Type.
    ''' </summary>
    Private Shared Sub AddIIFFunction()
        Dim funcEntry As New FunctionEntry("IIF", "Returns 'ValIfTrue' or 'ValIfFalse' accordingly depending on 'BoolExpr' evaluation", "Misc", _
                                                E_BASETYPE._RDFMValue_Type, _
                                                New String() {"BoolExpr", "ValIfTrue", "ValIfFalse"}, _
                                                New E_BASETYPE() {E_BASETYPE._Bool_Type, E_BASETYPE._RDFMValue_Type, E_BASETYPE._RDFMValue_Type})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("IIF", funcEntry)
    End Sub

#End Region

#Region "Process module"


    ''' <summary>
    ''' Although it is placed in a different region, this entry and every later one use the "System"
    ''' category, so the XML export lists them together with the system functions.
    ''' </summary>
    Private Shared Sub AddContextIdFunction()
        Dim funcEntry As New FunctionEntry("ContextId", "Return the unique context id of this running process", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("ContextId", funcEntry)
    End Sub

    Private Shared Sub AddWebPlayerUrlFunction()
        Dim funcEntry As New FunctionEntry("WebPlayerUrl", "Return the webplayer url for reach web pages of running processes", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("WebPlayerUrl", funcEntry)
    End Sub
#End Region

#Region "Web module"

    Private Shared Sub AddWebUserAgentFunction()
        Dim funcEntry As New FunctionEntry("WebUserAgent", "Return the user agent of the local or remote attached browser", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("WebUserAgent", funcEntry)
    End Sub
#End Region

#Region "Trace module"
    Private Shared Sub AddProcLogFunction()
        Dim funcEntry As New FunctionEntry("ProcLog", "Return the process log filename of this running process", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("ProcLog", funcEntry)
    End Sub
    Private Shared Sub AddProcSpoolFunction()
        Dim funcEntry As New FunctionEntry("ProcSpool", "Return the process spooling private folder of this running process", "System", _
                                                E_BASETYPE._String_Type, _
                                                New String() {}, _
                                                New E_BASETYPE() {})
        funcEntry.LicenseLevel = 3
        m_SymFunctions.Add("ProcSpool", funcEntry)
    End Sub


#End Region

#End Region

    ''' <summary>
    ''' Writes every registered function to fileName as indented UTF-8 XML, grouped by category.
    ''' Entries are first bucketed into a SortedList keyed by category, so categories come out in
    ''' sorted key order. Within a category, functions keep the Hashtable's enumeration order, which
    ''' is not defined. Each function element holds description, signature, name_with_args,
    ''' return_type and license_level children, plus an arguments element when the function has
    ''' arguments.
    ''' </summary>
    Public Shared Sub SaveFunctionsAsXML(ByVal fileName As String)
        Dim xmlw As XmlTextWriter = Nothing
        Try
            ' Category strings are the keys, and each one maps to an ArrayList that is created the
            ' first time that category is seen.
            Dim lsCat As New SortedList
            For Each funcEntry As FunctionEntry In GetFunctions()
                If Not lsCat.Contains(funcEntry.Category) Then
                    lsCat.Add(funcEntry.Category, New ArrayList)
                End If
                CType(lsCat(funcEntry.Category), ArrayList).Add(funcEntry)
            Next

            ' XmlTextWriter creates the file or overwrites an existing one, indenting two spaces
            ' per level.
            xmlw = New XmlTextWriter(fileName, Encoding.UTF8) With {.Formatting = Formatting.Indented, .Indentation = 2, .IndentChar = " "c}
            xmlw.WriteStartDocument()
            xmlw.WriteStartElement("functions")
            xmlw.WriteAttributeString("LanguageVersion", "2014.1.2.303")

            ' The outer loop fixes the category order, and each function element repeats its
            ' category as an attribute.
            For Each sCategory As String In lsCat.Keys
                For Each funcEntry As FunctionEntry In CType(lsCat(sCategory), ArrayList)
                    xmlw.WriteStartElement("function")
                    xmlw.WriteAttributeString("name", funcEntry.Name)
                    xmlw.WriteAttributeString("category", sCategory)

                    xmlw.WriteStartElement("description")
                    xmlw.WriteString(funcEntry.Description)
                    xmlw.WriteEndElement()

                    xmlw.WriteStartElement("signature")
                    xmlw.WriteString(funcEntry.Signature)
                    xmlw.WriteEndElement()

                    xmlw.WriteStartElement("name_with_args")
                    xmlw.WriteString(funcEntry.NameWithArgs)
                    xmlw.WriteEndElement()

                    xmlw.WriteStartElement("return_type")
                    xmlw.WriteString(Support.GetDescriptionFromEnum(funcEntry.ReturnType))
                    xmlw.WriteEndElement()

                    xmlw.WriteStartElement("license_level")
                    xmlw.WriteString(funcEntry.LicenseLevel.ToString)
                    xmlw.WriteEndElement()

                    Dim argsName As String() = funcEntry.ArgsName
                    Dim argsType() As E_BASETYPE = funcEntry.ArgsType
                    ' The arguments element is written only when there is at least one argument,
                    ' so zero-argument functions such as ProcPath have none.
                    If argsName IsNot Nothing AndAlso argsName.Length > 0 Then
                        xmlw.WriteStartElement("arguments")
                        For j As Integer = 0 To argsName.Length - 1
                            xmlw.WriteStartElement("argument")
                            xmlw.WriteAttributeString("name", argsName(j))
                            ' argsType is read with the same index as argsName, so the two arrays
                            ' must be the same length; AddFunction and the hand-built entries
                            ' build them in pairs.
                            If argsType IsNot Nothing Then
                                xmlw.WriteStartElement("type")
                                xmlw.WriteString(Support.GetDescriptionFromEnum(argsType(j)))
                                xmlw.WriteEndElement()
                            End If
                            xmlw.WriteEndElement()
                        Next
                        xmlw.WriteEndElement()
                    End If


                    xmlw.WriteEndElement()
                Next
            Next


            xmlw.WriteEndElement()
            xmlw.WriteEndDocument()
            xmlw.Close()
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        Finally
            ' Releases the file when a write fails part-way; on success the writer was already
            ' closed above.
            If xmlw IsNot Nothing Then xmlw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Resolves a name for the semantic phase; the env argument is not used. The match ignores
    ''' case, and an unknown name returns Nothing, because the Hashtable indexer yields Nothing for
    ''' a missing key.
    ''' </summary>
    Public Shared Function FunctionLookup(ByVal env As FMSemanticEnv, ByVal funcName As String) As FunctionEntry
        Return CType(m_SymFunctions(funcName), FunctionEntry)
    End Function

    ''' <summary>
    ''' Same lookup for the runtime phase, so semantic checks and execution resolve a name to the
    ''' same entry.
    ''' </summary>
    Public Shared Function FunctionLookup(ByVal env As FMRuntimeEnv, ByVal funcName As String) As FunctionEntry
        Return CType(m_SymFunctions(funcName), FunctionEntry)
    End Function

    ''' <summary>
    ''' Returns the Hashtable's live Values view rather than a copy, in the table's own order;
    ''' SaveFunctionsAsXML uses it to visit every entry.
    ''' </summary>
    Public Shared Function GetFunctions() As ICollection
        Return m_SymFunctions.Values
    End Function
End Class
