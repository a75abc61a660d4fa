' Defines the model elements behind a related-field relationship and several engine directives.
' FMRelProfile copies a parent and a child PNode into nodes it owns, and holds the UI input type,
' validation, support, initial value, set-field value, forced-set value and an options expression
' for that relationship. Its option queries read a cached options string, which is loaded from the
' options expression only when that expression is constant. A PNode identifies one end of the
' relationship by field, variant, profile, node type and expression. FMRPInitialValue wraps the
' initial-value expression. FMListAdd, FMListRemove, FMExitProcess, FMRemarks, FMCallFunction and
' FMFunction are data holders for list edits, flow breaks, remarks and function calls or
' definitions.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports System.ComponentModel
Imports System.CodeDom.Compiler


' Used by UI to show properties
<Serializable()>
Public Class FMRelProfile
    Inherits FMElement

    ''' <summary>
    ''' Each member except TAG_NOTHING maps, in IsTag, to a parenthesized marker in the options
    ''' string. The _STR and _INT members carry a value after "=", and they are the only members
    ''' that DecodeTagStr and DecodeTagInt accept.
    ''' </summary>
    Public Enum REL_OPTIONS
        ''' <summary>
        ''' TAG_NOTHING has no marker in IsTag, so it reaches Case Else and always reports False.
        ''' </summary>
        TAG_NOTHING = 0
        TAG_FORCEFIRSTVALUE
        TAG_SELFIRSTVALUE
        TAG_SELVALUEIDX_INT                     ' uses VBNetUtility.DecodeTagInStringInt
        TAG_SORT
        TAG_SORTD
        TAG_NODUPLICATES
        TAG_FORCEDSETVALUE
        TAG_ALPHANUM
        TAG_ALPHABETIC
        TAG_NUMERIC
        TAG_USECHECKBUTTON
        TAG_CHECKLABEL_STR                      ' uses VBNetUtility.DecodeTagInString
        TAG_REQMSG_STR                          ' uses VBNetUtility.DecodeTagInString
        TAG_VALMSG_STR                          ' uses VBNetUtility.DecodeTagInString
        TAG_SIDEPROMPT
        TAG_MULTISELECT
        TAG_SELECTEDFIRST
        TAG_ERRORPROTECTED
        TAG_COLUMNS_INT                         ' uses VBNetUtility.DecodeTagInStringInt
        TAG_EXPTEMPLATE
        TAG_PRESELBYPROMPT
        TAG_FORCESINGLEVALUE
    End Enum


    ''' <summary>
    ''' One end of a relationship. CheckEquals defines its identity by node type, field, variant,
    ''' profile and expression. InternalType, Tag and HasChildren are kept beside that identity but
    ''' are never compared.
    ''' </summary>
    Public Class PNode
        Private m_FieldName As String
        Private m_VariantName As String
        Private m_Expression As SFMExp
        Private m_ProfileName As String
        Private m_NodeType As E_PNODE_TYPE
        Private m_InternalType As FMType
        ''' <summary>
        ''' Neither Set overload touches Tag, so a node filled from another node keeps its own tag
        ''' rather than the source's.
        ''' </summary>
        Private m_Tag As String = ""
        ''' <summary>
        ''' Set does not copy this field either, so a node copied through Set(PNode) starts at
        ''' UNKNOWN whatever the source held.
        ''' </summary>
        Public HasChildren As E_HASCHILDREN = E_HASCHILDREN.UNKNOWN        ' filled in by the engine

        Public Enum E_HASCHILDREN
            UNKNOWN = 0
            YES = 1
            NO = 2
        End Enum

        ''' <summary>
        ''' The placeholder expression built first is overwritten by Set with the argument. A
        ''' Nothing expression argument therefore leaves Expression as Nothing.
        ''' </summary>
        Public Sub New(ByVal fieldName As String, ByVal variantName As String, ByVal expression As SFMExp, ByVal profileName As String,
                       ByVal pnode_type As E_PNODE_TYPE, ByVal internalType As FMType)
            MyBase.New()
            m_Expression = New SFMExp("", 0)
            Me.Set(fieldName, variantName, expression, profileName, pnode_type, internalType)
        End Sub

        ''' <summary>
        ''' Copy constructor. It goes through Set(PNode), so a Nothing source gives a node with
        ''' empty strings, a Nothing expression and type, and the zero value of E_PNODE_TYPE.
        ''' </summary>
        Public Sub New(pNodeFrom As PNode)
            MyBase.New()
            Me.Set(pNodeFrom)
        End Sub

        Public Sub [Set](pNodeFrom As PNode)
            If pNodeFrom Is Nothing Then
                ' Passing Nothing for the E_PNODE_TYPE parameter gives that enum its zero value,
                ' which is the language default for an enum.
                Me.Set("", "", Nothing, "", Nothing, Nothing)
            Else
                ' This reads the source's private fields directly, which VB allows within the same
                ' class. Only the six identity and type values are transferred.
                Me.Set(pNodeFrom.m_FieldName, pNodeFrom.m_VariantName, pNodeFrom.m_Expression, pNodeFrom.m_ProfileName, pNodeFrom.m_NodeType, pNodeFrom.m_InternalType)
            End If
        End Sub

        ''' <summary>
        ''' Overwrites all six core values together. The last parameter, whatever its name, is what
        ''' InternalType returns afterwards.
        ''' </summary>
        Public Sub [Set](ByVal fieldName As String, ByVal variantName As String, ByVal expression As SFMExp, ByVal profileName As String,
                         ByVal pnode_type As E_PNODE_TYPE, ByVal pnodeFrom As FMType)
            m_FieldName = fieldName
            m_VariantName = variantName
            m_Expression = expression
            m_ProfileName = profileName
            m_NodeType = pnode_type
            m_InternalType = pnodeFrom
        End Sub

        ''' <summary>
        ''' The checks run in order and the first mismatch returns False. Example: two nodes with
        ''' equal field, variant and profile but different NodeType fail at the second check and
        ''' never reach the expression comparison.
        ''' </summary>
        Public Function CheckEquals(ByVal p As PNode) As Boolean
            If p Is Nothing Then
                Return False
            ElseIf Not p.NodeType = m_NodeType Then
                Return False
            ElseIf Not p.FieldName = m_FieldName Then
                Return False
            ElseIf Not p.VariantName = m_VariantName Then
                Return False
            ElseIf Not p.ProfileName = m_ProfileName Then
                Return False
            ElseIf Not p.Expression.CheckEquals(Expression) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' The field name must match exactly, but the variant only has to contain sBaseVariantName
        ''' as a substring, since InStr returns a 1-based position or 0. Example: variant
        ''' "COLOR_RED" with base "COLOR" gives True. When the field matches but the substring is
        ''' absent, no Return runs and the function yields its default, False.
        ''' </summary>
        Public Function CheckSameFieldContainVariant(ByVal sFieldname As String, ByVal sBaseVariantName As String) As Boolean
            If Not sFieldname = FieldName Then
                Return False
            ElseIf InStr(m_VariantName, sBaseVariantName) > 0 Then
                Return True
            End If
        End Function

        Public ReadOnly Property ProfileName As String
            Get
                Return m_ProfileName
            End Get
        End Property

        Public ReadOnly Property FieldName As String
            Get
                Return m_FieldName
            End Get
        End Property

        Public ReadOnly Property VariantName As String
            Get
                Return m_VariantName
            End Get
        End Property

        Public ReadOnly Property Expression As SFMExp
            Get
                Return m_Expression
            End Get
        End Property

        Public ReadOnly Property NodeType As E_PNODE_TYPE
            Get
                Return m_NodeType
            End Get
        End Property

        Public ReadOnly Property InternalType As FMType
            Get
                Return m_InternalType
            End Get
        End Property

        ''' <summary>
        ''' Replaces the expression after construction. Because CheckEquals compares expressions,
        ''' this changes which nodes compare equal.
        ''' </summary>
        Public Sub SetExpression(newExp As SFMExp)
            m_Expression = newExp
        End Sub

        ''' <summary>
        ''' The profile name is part of CheckEquals, so renaming changes equality with other nodes.
        ''' </summary>
        Public Sub SetProfileName(ByVal NewProfileName As String)
            m_ProfileName = NewProfileName
        End Sub

        ''' <summary>
        ''' Free-form string carried with the node. It takes no part in equality or in Set copies.
        ''' </summary>
        Public Property Tag As String
            Get
                Return m_Tag
            End Get
            Set(value As String)
                m_Tag = value
            End Set
        End Property

    End Class


#Region "Members"
    ''' <summary>
    ''' Not ReadOnly because SetParent may replace the whole object. The constructors instead copy
    ''' values into the node created by the private constructor.
    ''' </summary>
    Private m_PNodeParent As PNode
    ''' <summary>
    ''' ReadOnly, so the profile always keeps the child node made in the private constructor. Only
    ''' its contents change, through Set or the PNode mutators.
    ''' </summary>
    Private ReadOnly m_PNodeChild As PNode
    Private m_TypeName As String
    Private m_IsDynamic As Boolean
    Private m_Note As String                               ' used to hold error messages of property
    ''' <summary>
    ''' This default keeps InitialValue non-Nothing. The full constructor also guards its argument
    ''' for the same reason.
    ''' </summary>
    Private m_InitialValue As New FMRPInitialValue(New SFMExp("", E_EXP_TYPE.NOTHING))           ' default init to avoid nothing
    ''' <summary>
    ''' These three defaults are replaced by every public constructor, with either arguments or
    ''' copies.
    ''' </summary>
    Private m_SetFieldValue As New SFMExp("", E_EXP_TYPE.NOTHING)
    Private m_ForcedSetValue As New SFMExp("", E_EXP_TYPE.NOTHING)
    Private m_SetOptions As New SFMExp("", E_EXP_TYPE.NOTHING)
    ' UI Type
    Private m_InputType As SFMUIInputType
    ' UI validations
    Private m_InputValidation As SFMUIInputValidation
    ' UI support
    Private m_InputSupport As SFMUIInputSupport

    ' UI Set Field Options
    Private m_ActiveOptions As String

#End Region


#Region "Constructor"

    ''' <summary>
    ''' Private, so every profile comes through a public constructor, which calls this first. It
    ''' creates owned, empty parent and child nodes so that the public constructors can fill them
    ''' through Set rather than storing the caller's objects.
    ''' </summary>
    Private Sub New()
        MyBase.New()
        m_PNodeChild = New PNode("", "", Nothing, "", Nothing, Nothing)
        m_PNodeParent = New PNode("", "", Nothing, "", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Full constructor. The node values are copied into owned nodes, while the UI objects and
    ''' expressions are stored as passed. Only initialValue is replaced when it is Nothing.
    ''' </summary>
    Public Sub New(ByVal pNodeParent As PNode, ByVal pNodeChild As PNode, ByVal inputType As SFMUIInputType, ByVal inputValidation As SFMUIInputValidation,
               ByVal inputSupport As SFMUIInputSupport, ByVal initialValue As FMRPInitialValue, ByVal setFieldValue As SFMExp, ByVal forcedSetValue As SFMExp, ByVal setOptions As SFMExp)
        Me.New()
        ' Because Set copies values, later SetProfileName or SetExpression calls on the caller's
        ' node objects do not reach this profile's nodes.
        m_PNodeParent.Set(pNodeParent)
        m_PNodeChild.Set(pNodeChild)
        m_InputType = inputType
        m_InputValidation = inputValidation
        m_InputSupport = inputSupport
        If initialValue Is Nothing Then                           ' avoid nothing
            m_InitialValue = New FMRPInitialValue(New SFMExp("", E_EXP_TYPE.NOTHING))
        Else
            m_InitialValue = initialValue
        End If
        m_SetFieldValue = setFieldValue
        m_ForcedSetValue = forcedSetValue
        m_SetOptions = setOptions
    End Sub

    ' use this constructor when modifying an element on the GUI, passing an existing related element
    Public Sub New(ByVal pNodeParent As PNode, ByVal pNodeChild As PNode, ByVal oldFMRelProfile As FMRelProfile)
        ' Same node copying as the full constructor. The rest is taken from an existing profile,
        ' or defaults are used when there is none.
        Me.New()
        m_PNodeParent.Set(pNodeParent)
        m_PNodeChild.Set(pNodeChild)

        If Not oldFMRelProfile Is Nothing Then
            ' The three UI objects are taken as the old profile's properties return them. The
            ' expressions below are rebuilt through SFMExp constructors.
            m_InputType = oldFMRelProfile.InputType
            m_InputValidation = oldFMRelProfile.InputValidation
            m_InputSupport = oldFMRelProfile.InputSupport
            ' The old initial value is read through its Exp and rewrapped, so this profile gets
            ' its own FMRPInitialValue.
            m_InitialValue = New FMRPInitialValue(New SFMExp(oldFMRelProfile.InitialValue.Exp))
            m_SetFieldValue = New SFMExp(oldFMRelProfile.SetFieldValue)
            m_ForcedSetValue = New SFMExp(oldFMRelProfile.forcedSetValue)
            m_SetOptions = New SFMExp(oldFMRelProfile.SetOptions)
        Else                                                                            ' use defaults
            ' The default input type is built from three constant expressions and the
            ' DEFAULT_UNDEF UI type.
            m_InputType = New SFMUIInputType(SFMExp.FalseConstant, SFMExp.TrueConstant, SFMExp.TrueConstant, TypeRD.E_UIType.DEFAULT_UNDEF, "")
            ' Validation and support stay Nothing here. The methods that write through CopyFrom or
            ' Set properties on these objects need the objects assigned first.
            m_InputValidation = Nothing
            m_InputSupport = Nothing
            m_InitialValue = New FMRPInitialValue(SFMExp.EmptyConstant)
            m_SetFieldValue = SFMExp.EmptyConstant
            m_ForcedSetValue = SFMExp.EmptyConstant
            m_SetOptions = SFMExp.EmptyConstant
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Stays Nothing until SetTypeName is called. No constructor sets it.
    ''' </summary>
    Public ReadOnly Property TypeName As String
        Get
            Return m_TypeName
        End Get
    End Property

    Public Property Note As String
        Get
            Return m_Note
        End Get
        Set(value As String)
            m_Note = value
        End Set
    End Property

    Public Property IsDynamic As Boolean
        Get
            Return m_IsDynamic
        End Get
        Set(value As Boolean)
            m_IsDynamic = value
        End Set
    End Property

    ' used for determing if new related works (we have to allow first level new relateds always)
    Public ReadOnly Property IsFirstLevel As Boolean
        Get
            ' Every constructor creates a parent node, so Nothing is only seen after
            ' SetParent(Nothing). That case counts as first level.
            If m_PNodeParent Is Nothing Then
                Return True
            End If
            ' Example: a parent with NodeType BASE_FIELD gives True, and a parent of any other
            ' node type gives False.
            If m_PNodeParent.NodeType = E_PNODE_TYPE.BASE_FIELD Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property PNodeChild As PNode
        Get
            ' Returns the owned node itself, so mutators called on it, such as SetExpression,
            ' change this profile's child.
            Return m_PNodeChild
        End Get
    End Property

    Public ReadOnly Property PNodeParent As PNode
        Get
            Return m_PNodeParent
        End Get
    End Property

    Public ReadOnly Property InputType As SFMUIInputType
        Get
            Return m_InputType
        End Get
    End Property

    Public ReadOnly Property InputValidation As SFMUIInputValidation
        Get
            Return m_InputValidation
        End Get
    End Property

    Public ReadOnly Property InputSupport As SFMUIInputSupport
        Get
            Return m_InputSupport
        End Get
    End Property

#Region "Get/Set Commands"

    ''' <summary>
    ''' Never Nothing after construction, unless a caller replaces the wrapper's Exp with Nothing.
    ''' SetInitialValue always builds a fresh wrapper.
    ''' </summary>
    Public ReadOnly Property InitialValue As FMRPInitialValue
        Get
            Return m_InitialValue
        End Get
    End Property

    Public Sub SetTypeName(ByVal typeName As String)
        m_TypeName = typeName
    End Sub

    Public Sub SetInitialValue(ByVal value As String, ByVal expType As E_EXP_TYPE)
        ' Replaces the wrapper rather than editing it, so code still holding the previous wrapper
        ' keeps the old expression.
        m_InitialValue = New FMRPInitialValue(New SFMExp(value, expType))
    End Sub

    ''' <summary>
    ''' Unlike the constructor's handling of the initial value, this setter stores any value,
    ''' including Nothing.
    ''' </summary>
    Public Property SetFieldValue As SFMExp
        Get
            Return m_SetFieldValue
        End Get
        Set(value As SFMExp)
            m_SetFieldValue = value
        End Set
    End Property

    ''' <summary>
    ''' Its text is also tested by isTagFORCEDSETVALUE, so changing it can switch that flag on.
    ''' </summary>
    Public Property forcedSetValue As SFMExp
        Get
            Return m_ForcedSetValue
        End Get
        Set(value As SFMExp)
            m_ForcedSetValue = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this after RelOptions has been read does not refresh the cached options string. The
    ''' getter reloads only while the cache is Nothing.
    ''' </summary>
    Public Property SetOptions As SFMExp
        Get
            Return m_SetOptions
        End Get
        Set(value As SFMExp)
            m_SetOptions = value
        End Set
    End Property

#End Region

#Region "Public Functions"

    ' whenever the view changes, the status must be use with preserve the internal parent representation - do not call directly
    Public Sub SetParent(parentNode As PNode)
        ' Unlike the constructors, this stores the caller's object itself, so later changes made
        ' through that reference are seen by this profile.
        m_PNodeParent = parentNode
    End Sub

    ' options can only be read/modified on constants
    Public Property RelOptions As String
        Get
            ' Lazy load of the cache. If the options expression is not constant, the cache stays
            ' Nothing and each read tries again. Assigning Nothing through the setter re-enables
            ' this load.
            If m_ActiveOptions Is Nothing Then         ' payload events don't copy it and goi directly to fields value
                If m_SetOptions.IsConstant Then
                    ' Example: constant options text "(SORT)(COLUMNS=" followed by a number
                    ' becomes the cached string, and every IsTag and Decode call searches it from
                    ' then on.
                    m_ActiveOptions = m_SetOptions.Text
                End If
            End If
            Return m_ActiveOptions
        End Get
        Set(value As String)
            m_ActiveOptions = value
        End Set
    End Property

    ' the option tags must be specific
    Public Function IsTag(eTag As REL_OPTIONS) As Boolean
        Select Case eTag
            Case REL_OPTIONS.TAG_ALPHABETIC
                Return VBNetUtility.IsTagInString(RelOptions, "(ALPHABETIC)")
            Case REL_OPTIONS.TAG_ALPHANUM
                Return VBNetUtility.IsTagInString(RelOptions, "(ALPHANUM)")
            Case REL_OPTIONS.TAG_CHECKLABEL_STR
                Return VBNetUtility.IsTagInString(RelOptions, "(CHECKLABEL=")
            Case REL_OPTIONS.TAG_COLUMNS_INT
                Return VBNetUtility.IsTagInString(RelOptions, "(COLUMNS=")
            Case REL_OPTIONS.TAG_ERRORPROTECTED
                Return VBNetUtility.IsTagInString(RelOptions, "(ERRORPROTECTED)")
            Case REL_OPTIONS.TAG_EXPTEMPLATE
                Return VBNetUtility.IsTagInString(RelOptions, "(EXPTEMPLATE)")
            Case REL_OPTIONS.TAG_FORCEDSETVALUE
                Return VBNetUtility.IsTagInString(RelOptions, "(FORCEDSETVALUE)")
            Case REL_OPTIONS.TAG_FORCEFIRSTVALUE
                Return VBNetUtility.IsTagInString(RelOptions, "(FORCEFIRSTVALUE)")
            Case REL_OPTIONS.TAG_FORCESINGLEVALUE
                Return VBNetUtility.IsTagInString(RelOptions, "(FORCESINGLEVALUE)")
            Case REL_OPTIONS.TAG_MULTISELECT
                Return VBNetUtility.IsTagInString(RelOptions, "(MULTISELECT)")
            Case REL_OPTIONS.TAG_NODUPLICATES
                Return VBNetUtility.IsTagInString(RelOptions, "(NODUPLICATES)")
            Case REL_OPTIONS.TAG_NUMERIC
                Return VBNetUtility.IsTagInString(RelOptions, "(NUMERIC)")
            Case REL_OPTIONS.TAG_REQMSG_STR
                Return VBNetUtility.IsTagInString(RelOptions, "(REQMSG=")
            Case REL_OPTIONS.TAG_SELECTEDFIRST
                Return VBNetUtility.IsTagInString(RelOptions, "(SELECTEDFIRST)")
            Case REL_OPTIONS.TAG_SELFIRSTVALUE
                Return VBNetUtility.IsTagInString(RelOptions, "(SELFIRSTVALUE)")
            Case REL_OPTIONS.TAG_SELVALUEIDX_INT
                Return VBNetUtility.IsTagInString(RelOptions, "(SELVALUEIDX=")
            Case REL_OPTIONS.TAG_SIDEPROMPT
                Return VBNetUtility.IsTagInString(RelOptions, "(SIDEPROMPT)")
            Case REL_OPTIONS.TAG_SORT
                Return VBNetUtility.IsTagInString(RelOptions, "(SORT)")
            Case REL_OPTIONS.TAG_SORTD
                Return VBNetUtility.IsTagInString(RelOptions, "(SORTD)")
            Case REL_OPTIONS.TAG_USECHECKBUTTON
                Return VBNetUtility.IsTagInString(RelOptions, "(USECHECKBUTTON)")
            Case REL_OPTIONS.TAG_VALMSG_STR
                Return VBNetUtility.IsTagInString(RelOptions, "(VALMSG=")
            Case REL_OPTIONS.TAG_PRESELBYPROMPT
                Return VBNetUtility.IsTagInString(RelOptions, "(PRESELBYPROMPT)")
            Case Else
                Return False
        End Select
    End Function

    ' decodes Options string tag and get its string value.
    Public Function DecodeTagStr(eTag As REL_OPTIONS, ByRef Value As String) As Boolean
        Select Case eTag
            Case REL_OPTIONS.TAG_CHECKLABEL_STR
                Return VBNetUtility.DecodeTagInString(RelOptions, "(CHECKLABEL=", Value)
            Case REL_OPTIONS.TAG_REQMSG_STR
                Return VBNetUtility.DecodeTagInString(RelOptions, "(REQMSG=", Value)
            Case REL_OPTIONS.TAG_VALMSG_STR
                Return VBNetUtility.DecodeTagInString(RelOptions, "(VALMSG=", Value)
            Case Else
                Throw New Exception("Invalid enum for DecodeTagStr: " & eTag.ToString)
        End Select
    End Function

    ' decodes Options string tag and get its integer %value.
    Public Function DecodeTagInt(eTag As REL_OPTIONS, ByRef Value As Integer) As Boolean
        Select Case eTag
            Case REL_OPTIONS.TAG_SELVALUEIDX_INT
                Return VBNetUtility.DecodeTagInStringInt(RelOptions, "(SELVALUEIDX=", Value)
            Case REL_OPTIONS.TAG_COLUMNS_INT
                Return VBNetUtility.DecodeTagInStringInt(RelOptions, "(COLUMNS=", Value)
            Case Else
                Throw New Exception("Invalid enum for DecodeTagInt: " & eTag.ToString())
        End Select
    End Function

    ' tag-to-boolean attributes for uses in the code
    Public ReadOnly Property isTagFORCEFIRSTVALUE As Boolean
        Get
            ' This and the similar properties below are shorthand for IsTag with one fixed member,
            ' so each read searches the options string again.
            Return IsTag(REL_OPTIONS.TAG_FORCEFIRSTVALUE)
        End Get
    End Property

    Public ReadOnly Property isTagFORCESINGLEVALUE As Boolean
        Get
            Return IsTag(REL_OPTIONS.TAG_FORCESINGLEVALUE)
        End Get
    End Property

    Public ReadOnly Property isTagSELFIRSTVALUE As Boolean
        Get
            Return IsTag(REL_OPTIONS.TAG_SELFIRSTVALUE)
        End Get
    End Property

    Public ReadOnly Property isTagPRESELBYPROMPT As Boolean
        Get
            Return IsTag(REL_OPTIONS.TAG_PRESELBYPROMPT)
        End Get
    End Property

    Public ReadOnly Property isTagFORCEDSETVALUE As Boolean
        Get
            ' Either source enables the flag. When CSafeBool reports the forced-set expression's
            ' text as true, the options string is not consulted.
            If CSafeBool(forcedSetValue.Text) Then
                Return True
            End If
            Return IsTag(REL_OPTIONS.TAG_FORCEDSETVALUE)                  ' legacy
        End Get
    End Property

    Public ReadOnly Property isTagERRORPROTECTED As Boolean
        Get
            Return IsTag(REL_OPTIONS.TAG_ERRORPROTECTED)
        End Get
    End Property

    '-----------------------------------------------------------

    Public Function UseInputType() As Boolean
        ' Only a child of type VARIANT_FIELD takes an input type. If ErrHandlerRaise returns
        ' without throwing, the function falls through to its default, False.
        Try
            Select Case PNodeChild.NodeType
                Case E_PNODE_TYPE.VARIANT_FIELD
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

    End Function

    Public Sub SetInputType(uiInputType As SFMUIInputType)
        ' Copies into the existing input type object instead of replacing it, so other holders of
        ' that same object see the change.
        m_InputType.CopyFrom(uiInputType)
    End Sub

    ''' <summary>
    ''' This and the next four methods forward one value into the current input type object through
    ''' its Set properties.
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

    Public Sub SetIsVisible(value As SFMExp)
        m_InputType.SetIsVisible = value
    End Sub

    Public Sub SetIsRequired(value As SFMExp)
        m_InputType.SetIsRequired = value
    End Sub

    Public Function UseInputSupport() As Boolean
        Try
            ' Input support applies to VARIANT_FIELD and VARIANT_RELATED children, which is one
            ' type more than input type and validation allow.
            Select Case PNodeChild.NodeType
                Case E_PNODE_TYPE.VARIANT_FIELD, E_PNODE_TYPE.VARIANT_RELATED
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Function

    Public Sub SetInputSupport(uiInputSupport As SFMUIInputSupport)
        ' Copies into the existing support object, which must be present. The default path of the
        ' old-profile constructor leaves it Nothing.
        m_InputSupport.CopyFrom(uiInputSupport)
    End Sub

    ''' <summary>
    ''' This and the next three methods assign one expression on the current support object.
    ''' </summary>
    Public Sub SetPromptExp(ByVal exp As SFMExp)
        m_InputSupport.SetPromptExp = exp
    End Sub

    Public Sub SetImageExp(ByVal exp As SFMExp)
        m_InputSupport.SetImageExp = exp
    End Sub

    Public Sub SetTooltipExp(ByVal exp As SFMExp)
        m_InputSupport.SetTooltipExp = exp
    End Sub

    Public Sub SetStyleExp(ByVal exp As SFMExp)
        m_InputSupport.SetStyleExp = exp
    End Sub

    Public Function UseInputValidation() As Boolean
        ' Validation follows the same rule as the input type, so it applies only to VARIANT_FIELD
        ' children.
        Return UseInputType()
    End Function

    Public Sub SetInputValidation(uiInputValidation As SFMUIInputValidation)
        ' Copies into the existing validation object, which must be present, as with
        ' SetInputSupport.
        m_InputValidation.CopyFrom(uiInputValidation)
    End Sub

    ''' <summary>
    ''' This and the next three methods assign one property on the current validation object.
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

#End Region

End Class


' enclosed class to hold request for initial value, used in forcefirst
Public Class FMRPInitialValue
    ''' <summary>
    ''' Stores the expression as given, including Nothing. FMRelProfile is what guarantees the
    ''' wrapper itself is never Nothing.
    ''' </summary>
    Public Sub New(exp As SFMExp)
        m_exp = exp
    End Sub

    Public Property Exp As SFMExp
        Get
            Return m_exp
        End Get
        Set(value As SFMExp)
            m_exp = value
        End Set
    End Property

    ' value to assign if none found in data
    Private m_exp As SFMExp                      ' should only be constant
End Class


' Enclosed class to use for the detail to update the model with modifications
Public Class FMListAdd
    Inherits FMElement

    Private m_ListRef As String                            ' name of the list being affected
    Private m_ValueToAdd As SFMExp
    Private m_PosToAdd As SFMExp                      ' '-1' for end, '0' for beginning
    Private m_Indirect As Boolean                          ' this is being used to create a new copy and then add it to the list (still as an FMALT)

    Public ReadOnly Property ListRef As String              ' may indicate value add or just Posrem
        Get
            Return m_ListRef
        End Get
    End Property

    Public Sub SetListRef(value As String)
        m_ListRef = value
    End Sub

    ''' <summary>
    ''' Stores all four values as given, with no checks on the list name, value or position.
    ''' </summary>
    Public Sub New(ByVal sListRef As String, ByVal valueToAdd As SFMExp, ByVal posToAdd As SFMExp, Indirect As Boolean)
        m_ListRef = sListRef
        m_ValueToAdd = valueToAdd
        m_PosToAdd = posToAdd
        m_Indirect = Indirect
    End Sub

    Public Property ValueToAdd() As SFMExp
        Get
            Return m_ValueToAdd
        End Get
        Set(value As SFMExp)
            m_ValueToAdd = value
        End Set
    End Property

    Public Property PosToAdd() As SFMExp
        Get
            Return m_PosToAdd
        End Get
        Set(value As SFMExp)
            m_PosToAdd = value
        End Set
    End Property

    Public ReadOnly Property Indirect As Boolean
        Get
            Return m_Indirect
        End Get
    End Property

    Public Sub SetIndirect(value As Boolean)
        m_Indirect = value
    End Sub

End Class


' Enclosed class to use for the detail to update the model with modifications
Public Class FMListRemove
    Inherits FMElement

    Private m_ListRef As String                            ' name of the list being affected
    Private m_PosToRemove As SFMExp                        ' value or variable containing the position to be removed.  Only this or the removeExpr should be used
    Private m_RemoveExpr As SFMExp                         ' used to select which datanode to remove, based on runtime values.  Only this or the posToRemmove should be used
    Private m_RemoveValue As SFMExp                        ' name of a list member to be delete, if more than one member has the same name it will be deleted.  Only one between this or posToRemmove or removeExpr should be used
    Private m_RemoveDataRef As String                      ' reference of a data node to remove
    Private m_Indirect As Boolean

    Public ReadOnly Property ListRef As String
        Get
            Return m_ListRef
        End Get
    End Property

    Public Sub SetListRef(value As String)
        m_ListRef = value
    End Sub

    ''' <summary>
    ''' All the removal selectors are stored as passed. Nothing here enforces the one-selector rule
    ''' described on the fields.
    ''' </summary>
    Public Sub New(ByVal sListRef As String, ByVal posToRemove As SFMExp, ByVal removeExpr As SFMExp, ByVal removeValue As SFMExp, ByVal removeDataRef As String, Indirect As Boolean)
        m_ListRef = sListRef
        m_PosToRemove = posToRemove
        m_RemoveExpr = removeExpr
        m_RemoveValue = removeValue
        m_RemoveDataRef = removeDataRef
        m_Indirect = Indirect
    End Sub

    Public Property PosToRemove() As SFMExp
        Get
            Return m_PosToRemove
        End Get
        Set(ByVal value As SFMExp)
            m_PosToRemove = value
        End Set
    End Property

    Public Property RemoveExpr() As SFMExp
        Get
            Return m_RemoveExpr
        End Get
        Set(ByVal value As SFMExp)
            m_RemoveExpr = value
        End Set
    End Property

    Public Property RemoveValue() As SFMExp
        Get
            Return m_RemoveValue
        End Get
        Set(ByVal value As SFMExp)
            m_RemoveValue = value
        End Set
    End Property

    Public ReadOnly Property RemoveDataRef As String
        Get
            Return m_RemoveDataRef
        End Get
    End Property

    Public Sub SetRemoveDataRef(value As String)
        m_RemoveDataRef = value
    End Sub

    Public ReadOnly Property Indirect As Boolean
        Get
            Return m_Indirect
        End Get
    End Property

    Public Sub SetIndirect(value As Boolean)
        m_Indirect = value
    End Sub

End Class


''' <summary>
''' Describes a flow break: what to leave, with what status and message, and which group is targeted
''' when a group is exited.
''' </summary>
Public Class FMExitProcess
    Inherits FMElement

    ''' <summary>
    ''' No member has an explicit value, so the values follow declaration order from
    ''' BREAKTYPE_EXITPROCESS = 0 to BREAKTYPE_EXITFUNCTION = 4. Reordering the members changes
    ''' these numbers, and each Description gives the text name.
    ''' </summary>
    Public Enum E_BREAKTYPE                  ' the order really matters
        <Description("EXIT_PROCESS")> BREAKTYPE_EXITPROCESS
        <Description("EXIT_GROUP")> BREAKTYPE_EXITGROUP           ' designated group
        <Description("NEXT_ITERATION")> BREAKTYPE_EXITITERATION   ' next iteration of current loop/for each
        <Description("EXIT_LOOP")> BREAKTYPE_EXITLOOP             ' current loop
        <Description("EXIT_FUNCTION")> BREAKTYPE_EXITFUNCTION
    End Enum

    ''' <summary>
    ''' Values are explicit, so reordering these members keeps SUCCESS at 0 and FAILURE at 1.
    ''' </summary>
    Public Enum E_EXITSTATUS
        <Description("SUCCESS")> EXITSTATUS_SUCCESS = 0
        <Description("FAILURE")> EXITSTATUS_FAILURE = 1
    End Enum

    Private m_BreakType As E_BREAKTYPE            ' exit loop is just a special case of exit grouptype
    Private m_ExitStatus As E_EXITSTATUS
    Private m_ExitMessage As String
    Private m_TargetGroup As String               ' name of the group when exiting a group

    Public Property BreakType As E_BREAKTYPE
        Get
            Return m_BreakType
        End Get
        Set(value As E_BREAKTYPE)
            m_BreakType = value
        End Set
    End Property

    Public Property ExitStatus As E_EXITSTATUS
        Get
            Return m_ExitStatus
        End Get
        Set(value As E_EXITSTATUS)
            m_ExitStatus = value
        End Set
    End Property

    Public ReadOnly Property ExitMessage As String
        Get
            Return m_ExitMessage
        End Get
    End Property

    Public Sub SetExitMessage(msg As String)
        m_ExitMessage = msg
    End Sub

    Public ReadOnly Property TargetGroup As String
        Get
            Return m_TargetGroup
        End Get
    End Property

    Public Sub SetTargetGroup(name As String)
        m_TargetGroup = name
    End Sub

    ''' <summary>
    ''' Stores all four values unchecked. TargetGroup is meaningful for group exits but is accepted
    ''' for every break type.
    ''' </summary>
    Public Sub New(ByVal eBreakType As E_BREAKTYPE, ByVal eExitStatus As E_EXITSTATUS, ByVal sExitMessage As String, ByVal sTargetGroup As String)
        m_BreakType = eBreakType
        m_ExitStatus = eExitStatus
        m_ExitMessage = sExitMessage
        m_TargetGroup = sTargetGroup
    End Sub

End Class

Public Class FMRemarks
    Inherits FMElement
    ' nothing added yet, remark is stored in the base class
End Class

' Designed to cover everything currently available flagged (internal) as RD_CALLFUNCTION
Public Class FMCallFunction
    Inherits FMElement
    ''' <summary>
    ''' Every part of the call is held as an expression, unlike FMFunction, which keeps plain
    ''' strings.
    ''' </summary>
    Private m_FuncName As SFMExp
    Private m_FuncInputExp As SFMExp
    Private m_FuncResultExp As SFMExp
    Private m_Options As SFMExp

    Public ReadOnly Property FuncName As SFMExp
        Get
            Return m_FuncName
        End Get
    End Property
    Public Sub SetFuncName(value As SFMExp)
        m_FuncName = value
    End Sub
    Public ReadOnly Property FuncInputExp As SFMExp
        Get
            Return m_FuncInputExp
        End Get
    End Property
    Public Sub SetFuncInputExp(value As SFMExp)
        m_FuncInputExp = value
    End Sub
    Public ReadOnly Property FuncResultExp As SFMExp
        Get
            Return m_FuncResultExp
        End Get
    End Property
    ''' <summary>
    ''' Stores the expression as given, without the PROP_NAME conversion that the constructor
    ''' applies.
    ''' </summary>
    Public Sub SetFuncResultExp(value As SFMExp)
        m_FuncResultExp = value
    End Sub
    Public ReadOnly Property Options As SFMExp
        Get
            Return m_Options
        End Get
    End Property
    Public Sub SetOptions(value As SFMExp)
        m_Options = value
    End Sub

    Public Sub New(funcName As SFMExp, funcInputExp As SFMExp, funcResultExp As SFMExp, options As SFMExp)

        m_FuncName = funcName
        m_FuncInputExp = funcInputExp
        ' The result expression is passed through ChangeExpType with PROP_NAME and the returned
        ' expression is stored. funcResultExp must therefore not be Nothing, because a method is
        ' called on it.
        m_FuncResultExp = funcResultExp.ChangeExpType(E_EXP_TYPE.PROP_NAME)
        m_Options = options
    End Sub

End Class

''' <summary>
''' Holds a function definition by name, input and result type names, a rule flag and an options
''' string. Each value has a read-only property with a matching Set method.
''' </summary>
Public Class FMFunction
    Inherits FMElement

    Private m_FuncName As String
    Private m_FuncInputTypeName As String
    Private m_FuncResultTypeName As String
    Private m_IsRule As Boolean
    Private m_Options As String

    Public ReadOnly Property FuncName As String
        Get
            Return m_FuncName
        End Get
    End Property
    Public Sub SetFuncName(value As String)
        m_FuncName = value
    End Sub
    Public ReadOnly Property FuncInputTypeName As String
        Get
            Return m_FuncInputTypeName
        End Get
    End Property
    Public Sub SetFuncInputTypeName(value As String)
        m_FuncInputTypeName = value
    End Sub
    Public ReadOnly Property FuncResultTypeName As String
        Get
            Return m_FuncResultTypeName
        End Get
    End Property
    Public Sub SetFuncResultTypeName(value As String)
        m_FuncResultTypeName = value
    End Sub
    Public ReadOnly Property IsRule As Boolean
        Get
            Return m_IsRule
        End Get
    End Property
    Public Sub SetIsRule(value As Boolean)
        m_IsRule = value
    End Sub
    Public ReadOnly Property Options As String
        Get
            Return m_Options
        End Get
    End Property
    Public Sub SetOptions(value As String)
        m_Options = value
    End Sub

    ''' <summary>
    ''' Stores all five values as given, with no checks.
    ''' </summary>
    Public Sub New(funcName As String, funcInputTypeName As String, funcResultTypeName As String, isRule As Boolean, sOptions As String)

        m_FuncName = funcName
        m_FuncInputTypeName = funcInputTypeName
        m_FuncResultTypeName = funcResultTypeName
        m_IsRule = isRule
        m_Options = sOptions
    End Sub

End Class
