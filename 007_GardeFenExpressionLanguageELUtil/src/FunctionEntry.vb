' Describes one function of the expression language: its name, description, category, return type,
' argument names and types, and for ordinary entries the .NET type and method name that implement
' it. The two constructors fill the read-only fields, and the short one marks the entry special,
' while the flags and LicenseLevel are set afterwards through their properties. NameWithArgs,
' NameWithArgsEx and Signature turn the argument arrays and the optional and paramarray flags into
' display text, with Signature building on NameWithArgsEx and ReturnTypeAsString.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate

Public Class FunctionEntry

#Region "Special Functions Name Constants"
    ''' <summary>
    ''' Names of the special functions as they are written in expressions.
    ''' </summary>
    Public Const COUNT_FUNC_NAME As String = "Count"
    Public Const COUNTBYEXP_FUNC_NAME As String = "CountByExp"
    Public Const EXISTBYEXP_FUNC_NAME As String = "ExistByExp"
    Public Const INDEXOF_FUNC_NAME As String = "IndexOf"
    Public Const INDEXOFBYEXP_FUNC_NAME As String = "IndexOfByExp"
    Public Const INDEXESOFBYEXP_FUNC_NAME As String = "IndexesOfByExp"
    Public Const FILTERBYEXP_FUNC_NAME As String = "FilterByExp"
    Public Const EXECONVALUES_FUNC_NAME As String = "ExecOnValues"
    Public Const CONTAINS_FUNC_NAME As String = "Contains"
    Public Const EVAL_FUNC_NAME As String = "Eval"
    Public Const IIF_FUNC_NAME As String = "IIF"
    Public Const ISSYSTEMPROCESS_FUNC_NAME As String = "IsSystemProcess"
    Public Const ISSUBPROCESS_FUNC_NAME As String = "IsSubProcess"
    Public Const ISMAINPROCESS_FUNC_NAME As String = "IsMainProcess"
    Public Const ISDEBUGMODE_FUNC_NAME As String = "IsDebugMode"
    Public Const PROCPATH_FUNC_NAME As String = "ProcPath"
    Public Const PROCNAME_FUNC_NAME As String = "ProcName"
    Public Const PROCFILE_FUNC_NAME As String = "ProcFile"
    Public Const WEBROOTPATH_FUNC_NAME As String = "WebRootPath"
    Public Const WEBCSSPATH_FUNC_NAME As String = "WebCssPath"
    Public Const WEBIMAGESPATH_FUNC_NAME As String = "WebImagesPath"
    Public Const WEBTEMPLATESPATH_FUNC_NAME As String = "WebTemplatesPath"
    Public Const EDMPATH_FUNC_NAME As String = "EdmPath"
    Public Const CONTEXTID_FUNC_NAME As String = "ContextId"
    Public Const PROCLOG_FUNC_NAME As String = "ProcLog"
    Public Const PROCSPOOL_FUNC_NAME As String = "ProcSpool"

    Public Const WEBPLAYERURL_FUNC_NAME As String = "WebPlayerUrl"
    Public Const ISRASMODE_FUNC_NAME As String = "IsRasMode"
    Public Const WEBUSERAGENT_FUNC_NAME As String = "WebUserAgent"

    Public Const CALL_FUNC_NAME As String = "Call"

#End Region


    ''' <summary>
    ''' When true, both argument texts end with "..." after the last named argument.
    ''' </summary>
    Private m_HasParamarray As Boolean
    Public Property HasParamarray() As Boolean
        Get
            Return m_HasParamarray
        End Get
        Set(ByVal value As Boolean)
            m_HasParamarray = value
        End Set
    End Property

    ''' <summary>
    ''' When true, only the last named argument is shown in square brackets, so it marks that one
    ''' argument as optional.
    ''' </summary>
    Private m_HasOptionalParam As Boolean
    Public Property HasOptionalParam() As Boolean
        Get
            Return m_HasOptionalParam
        End Get
        Set(ByVal value As Boolean)
            m_HasOptionalParam = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; no member of this class reads it.
    ''' </summary>
    Private m_HasRuntimeEnv As Boolean
    Public Property HasRuntimeEnv() As Boolean
        Get
            Return m_HasRuntimeEnv
        End Get
        Set(ByVal value As Boolean)
            m_HasRuntimeEnv = value
        End Set
    End Property

    ''' <summary>
    ''' The read-only fields below are assigned only by the constructors.
    ''' </summary>
    Private ReadOnly m_Name As String
    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' Builds "Name(a, b)" from the argument names alone, without types. The List constructor
    ''' throws on a Nothing array, so ArgsName must be set here, unlike in NameWithArgsEx. Example:
    ''' names {"list", "value"} with both flags on give "Count(list, [value], ...)".
    ''' </summary>
    Public ReadOnly Property NameWithArgs() As String
        Get
            Dim params As New List(Of String)(m_ArgsName)
            If m_HasOptionalParam Then
                ' With an empty argument array this index is -1 and throws, so the optional flag
                ' needs at least one argument.
                params(params.Count - 1) = "[" & params(params.Count - 1) & "]"
            End If
            If m_HasParamarray Then
                params.Add("...")
            End If
            Return m_Name & "(" & Join(params.ToArray, ", ") & ")"
        End Get
    End Property

    ''' <summary>
    ''' Like NameWithArgs, but each name is followed by " as " and the description of its type. When
    ''' ArgsName is Nothing the result is just "Name()" and both flags are ignored. When ArgsType is
    ''' Nothing every type reads "unknown"; otherwise it must have at least as many items as
    ''' ArgsName.
    ''' </summary>
    Public ReadOnly Property NameWithArgsEx() As String
        Get
            Dim params As New List(Of String)
            If Not m_ArgsName Is Nothing Then
                For i As Integer = 0 To m_ArgsName.Length - 1
                    If Not m_ArgsType Is Nothing Then
                        ' Types are matched to names by index, so the two arrays are parallel.
                        params.Add(m_ArgsName(i) & " as " & Support.GetDescriptionFromEnum(m_ArgsType(i)))
                    Else
                        params.Add(m_ArgsName(i) & " as " & "unknown")
                    End If
                Next
                If m_HasOptionalParam Then
                    params(params.Count - 1) = "[" & params(params.Count - 1) & "]"
                End If
                If m_HasParamarray Then
                    params.Add("...")
                End If
            End If
            Return m_Name & "(" & Join(params.ToArray, ", ") & ")"
        End Get
    End Property
    ''' <summary>
    ''' Return type text, a space, then the typed argument list, e.g. "&lt;return type&gt; Name(x as
    ''' &lt;type&gt;)".
    ''' </summary>
    Public ReadOnly Property Signature() As String
        Get
            Return ReturnTypeAsString & " " & NameWithArgsEx
        End Get
    End Property

    ''' <summary>
    ''' Object model elements have no fixed enum description, so their type name comes from the
    ''' stored ReturnTypeName. For special entries that field is never set, so it stays Nothing.
    ''' Every other return type uses the enum's description text.
    ''' </summary>
    Public ReadOnly Property ReturnTypeAsString() As String
        Get
            Select Case m_ReturnType
                Case TypeRD.E_BASETYPE.ObjectModelElement
                    Return m_ReturnTypeName
                Case Else
            End Select
            Return Support.GetDescriptionFromEnum(m_ReturnType)
        End Get
    End Property

    Private ReadOnly m_ReturnTypeName As String
    Public ReadOnly Property ReturnTypeName() As String
        Get
            Return m_ReturnTypeName
        End Get
    End Property

    Private ReadOnly m_Description As String
    Public ReadOnly Property Description() As String
        Get
            Return m_Description
        End Get
    End Property

    Private ReadOnly m_Category As String
    Public ReadOnly Property Category() As String
        Get
            Return m_Category
        End Get
    End Property

    Private ReadOnly m_MethodClassType As System.Type
    Public ReadOnly Property MethodClassType() As System.Type
        Get
            Return m_MethodClassType
        End Get
    End Property

    Private ReadOnly m_MethodName As String
    Public ReadOnly Property MethodName() As String
        Get
            Return m_MethodName
        End Get
    End Property

    Private ReadOnly m_ReturnType As TypeRD.E_BASETYPE
    Public ReadOnly Property ReturnType() As TypeRD.E_BASETYPE
        Get
            Return m_ReturnType
        End Get
    End Property

    Private ReadOnly m_ArgsName() As String
    Public ReadOnly Property ArgsName() As String()
        Get
            Return m_ArgsName
        End Get
    End Property

    ''' <summary>
    ''' Parallel to m_ArgsName: item i holds the type of argument i.
    ''' </summary>
    Private ReadOnly m_ArgsType() As TypeRD.E_BASETYPE

    Public ReadOnly Property ArgsType() As TypeRD.E_BASETYPE()
        Get
            Return m_ArgsType
        End Get
    End Property

    Private ReadOnly m_IsSpecial As Boolean
    Public ReadOnly Property IsSpecial() As Boolean
        Get
            Return m_IsSpecial
        End Get
    End Property

    ''' <summary>
    ''' Only stored and returned here; nothing in this class checks it.
    ''' </summary>
    Private m_LicenseLevel As Integer

    Public Property LicenseLevel() As Integer
        Get
            Return m_LicenseLevel
        End Get
        Set(ByVal value As Integer)
            m_LicenseLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Constructor for ordinary entries: records the implementing class type and method name and
    ''' leaves IsSpecial False. The arrays are stored as passed, so later changes by the caller show
    ''' through ArgsName and ArgsType.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal description As String, ByVal category As String, ByVal returnType As TypeRD.E_BASETYPE, ByVal argsName() As String, _
                   ByVal argsType() As TypeRD.E_BASETYPE, ByVal methodClassType As System.Type, ByVal methodName As String, ByVal returnTypeName As String)
        m_Name = name
        m_Description = description
        m_Category = category
        m_ReturnType = returnType
        m_ArgsName = argsName
        m_ArgsType = argsType
        m_MethodClassType = methodClassType
        m_MethodName = methodName
        m_ReturnTypeName = returnTypeName
        m_IsSpecial = False
    End Sub

    ''' <summary>
    ''' Constructor for special entries: MethodClassType, MethodName and ReturnTypeName stay Nothing
    ''' and IsSpecial is True.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal description As String, ByVal category As String, ByVal returnType As TypeRD.E_BASETYPE, ByVal argsName() As String, _
                   ByVal argsType() As TypeRD.E_BASETYPE)
        m_Name = name
        m_Description = description
        m_Category = category
        m_ReturnType = returnType
        m_ArgsName = argsName
        m_ArgsType = argsType
        m_IsSpecial = True
    End Sub
End Class
